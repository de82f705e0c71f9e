Namespace API10.WebRequests

    ''' <summary>
    ''' The radio handshake: logs the user in with name and password hash; on success the user's
    ''' Api10SessionId is the session it answered.
    ''' </summary>
    Public Class Handshake
        Inherits RadioWebRequest

        ''' <summary>
        ''' The caller's own user object; ParseResult sets its Api10SessionId, so the caller sees
        ''' the new session there.
        ''' </summary>
        Private m_user As TypeClasses.LastFmUser
        Private m_result As TypeClasses.HandshakeResult

        Public Sub New(ByVal user As TypeClasses.LastFmUser)
            m_user = user
            m_params("version") = "1.5.1.30182"
            m_params("platform") = "win32"
            m_params("username") = user.Username
            ' Throws NullReferenceException when PasswordHash is Nothing; HasApi10AuthData checks
            ' for that beforehand.
            m_params("passwordmd5") = user.PasswordHash.ToString
            m_params("language") = General.Settings.DefaultLangCode
        End Sub

        Public ReadOnly Property Result() As TypeClasses.HandshakeResult
            Get
                Return m_result
            End Get
        End Property

        Protected Overrides ReadOnly Property Page As String
            Get
                Return "handshake.php"
            End Get
        End Property

        Protected Overrides Function ParseResult() As Boolean
            ' A missing session value ("") and the literal FAILED both mean the login was refused;
            ' the user keeps his earlier session.
            If Value("session") = "" OrElse Value("session") = "FAILED" Then Return False
            m_user.Api10SessionId = New SupportClasses.SessionId(Value("session"))
            m_result = New TypeClasses.HandshakeResult(m_user.Api10SessionId, New Uri("http://" & Value("base_url") & Value("base_path") & "/"))
            Return True
        End Function

    End Class

End Namespace
