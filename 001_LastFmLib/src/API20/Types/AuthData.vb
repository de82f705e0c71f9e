Namespace API20.Types

    ''' <summary>
    ''' An application's api key and secret, as Last.fm hands them out.
    ''' </summary>
    Public Class AuthData

        Private m_apiKey As String
        Private m_secret As String

        Public Sub New(ByVal apiKey As String, ByVal secret As String)
            m_apiKey = apiKey
            m_secret = secret
        End Sub

        Public ReadOnly Property ApiKey() As String
            Get
                Return m_apiKey
            End Get
        End Property

        Public ReadOnly Property Secret() As String
            Get
                Return m_secret
            End Get
        End Property

    End Class

End Namespace
