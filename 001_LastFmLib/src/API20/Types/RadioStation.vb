Namespace API20.Types

    ''' <summary>
    ''' A tuned radio station (radio.tune).
    ''' </summary>
    Public Class RadioStation

        Private m_type As String
        Private m_name As String
        Private m_url As String

        Public Sub New(ByVal type As String, ByVal name As String, ByVal url As String)
            m_type = type
            m_name = name
            m_url = url
        End Sub

        ''' <summary>
        ''' The kind of station, e.g. "artist" or "tag".
        ''' </summary>
        Public ReadOnly Property Type() As String
            Get
                Return m_type
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        ''' <summary>
        ''' The station's web page.
        ''' </summary>
        Public ReadOnly Property Url() As String
            Get
                Return m_url
            End Get
        End Property

    End Class

End Namespace
