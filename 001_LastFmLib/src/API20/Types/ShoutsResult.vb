Namespace API20.Types

    ''' <summary>
    ''' A shout of a shoutbox: who wrote what, when.
    ''' </summary>
    Public Class Shout

        Private m_author As String
        Private m_body As String
        Private m_date As Date

        Public Sub New(ByVal x As XElement)
            m_author = x.<author>.Value
            m_body = x.<body>.Value
            m_date = ToDate(x.<date>.Value)
        End Sub

        Public ReadOnly Property Author() As String
            Get
                Return m_author
            End Get
        End Property

        Public ReadOnly Property Body() As String
            Get
                Return m_body
            End Get
        End Property

        Public ReadOnly Property [Date]() As Date
            Get
                Return m_date
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A page of an artist's or event's shouts, newest first.
    ''' </summary>
    Public Class ShoutsResult
        Inherits PagedList(Of Shout)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x, x.<shout>, Function(s) New Shout(s))
        End Sub

    End Class

End Namespace
