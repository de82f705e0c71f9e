Namespace API10.TypeClasses

    ''' <summary>
    ''' What the radio handshake answered: the session and where the radio calls go.
    ''' </summary>
    Public Class HandshakeResult

        Private m_sessionId As SupportClasses.SessionId
        Private m_baseUrl As Uri

        Public Sub New(ByVal sessionId As SupportClasses.SessionId, ByVal baseUrl As Uri)
            m_sessionId = sessionId
            m_baseUrl = baseUrl
        End Sub

        Public ReadOnly Property SessionId() As SupportClasses.SessionId
            Get
                Return m_sessionId
            End Get
        End Property

        ''' <summary>
        ''' http:// base_url base_path of the answer.
        ''' </summary>
        Public ReadOnly Property BaseUrl() As Uri
            Get
                Return m_baseUrl
            End Get
        End Property

    End Class

End Namespace
