Namespace API20

    ''' <summary>
    ''' The library's API 2.0 settings: the application's auth data and the current session.
    ''' </summary>
    Public MustInherit Class Settings20

        Private Shared m_auth As Types.AuthData
        Private Shared m_currentSession As Types.Session

        Shared Property AuthData() As Types.AuthData
            Get
                Return m_auth
            End Get
            Set(ByVal value As Types.AuthData)
                m_auth = value
            End Set
        End Property

        ''' <summary>
        ''' The session that new method wrappers and radio clients use; the same as SessionManager.CurrentSession.
        ''' </summary>
        Shared Property CurrentSession() As Types.Session
            Get
                Return m_currentSession
            End Get
            Set(ByVal value As Types.Session)
                m_currentSession = value
            End Set
        End Property

        Public MustInherit Class SessionManager
            Shared Property CurrentSession() As Types.Session
                Get
                    Return Settings20.CurrentSession
                End Get
                Set(ByVal value As Types.Session)
                    Settings20.CurrentSession = value
                End Set
            End Property
        End Class

    End Class

End Namespace
