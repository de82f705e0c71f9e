Namespace API10.TypeClasses

    ''' <summary>
    ''' A station the radio tuned to: its name and web page.
    ''' </summary>
    Public Class Station

        Private m_name As String
        Private m_url As String

        Public Sub New(ByVal name As String, ByVal url As String)
            m_name = name
            m_url = url
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Public ReadOnly Property Url() As String
            Get
                Return m_url
            End Get
        End Property

    End Class

End Namespace
