Namespace API10.TypeClasses

    ''' <summary>
    ''' A Last.fm user as the radio protocol 1.0 knows him: name and md5 hash of the password (the
    ''' API 1.0 auth data), and the session the handshake gave him.
    ''' </summary>
    Public Class LastFmUser

        Private m_username As String
        Private m_passwordHash As API20.Types.MD5Hash
        Private m_sessionId As SupportClasses.SessionId

        Public Sub New(ByVal username As String, ByVal passwordHash As API20.Types.MD5Hash)
            m_username = username
            m_passwordHash = passwordHash
        End Sub

        Public ReadOnly Property Username() As String
            Get
                Return m_username
            End Get
        End Property

        Public ReadOnly Property PasswordHash() As API20.Types.MD5Hash
            Get
                Return m_passwordHash
            End Get
        End Property

        ''' <summary>
        ''' Set by a successful Handshake.
        ''' </summary>
        Public Property Api10SessionId() As SupportClasses.SessionId
            Get
                Return m_sessionId
            End Get
            Set(ByVal value As SupportClasses.SessionId)
                m_sessionId = value
            End Set
        End Property

        ''' <summary>
        ''' True when the user has a name and a password hash for the handshake.
        ''' </summary>
        Public ReadOnly Property HasApi10AuthData() As Boolean
            Get
                Return Not String.IsNullOrEmpty(m_username) AndAlso m_passwordHash IsNot Nothing
            End Get
        End Property

    End Class

End Namespace
