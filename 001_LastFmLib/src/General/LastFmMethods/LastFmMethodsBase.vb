' Base class for the Last.fm method wrappers. It holds auth data and a session, filled from
' Settings20 when constructed, and gives both to each request before that request starts.
Imports LastFmLib.API20

Namespace General.LastFmMethods
	Public Class LastFmMethodsBase

		Protected m_auth As Types.AuthData
		Public Property AuthData() As Types.AuthData
			Get
				Return m_auth
			End Get
			Set(ByVal value As Types.AuthData)
				m_auth = value
			End Set
		End Property

		Protected m_session As Types.Session
		Public Property Session() As Types.Session
			Get
				Return m_session
			End Get
			Set(ByVal value As Types.Session)
				m_session = value
			End Set
		End Property

		''' <summary>
		''' Settings20 is read only here, so later changes there do not reach an existing instance
		''' unless AuthData or Session is set.
		''' </summary>
		Public Sub New()
			m_auth = Settings20.AuthData
			m_session = Settings20.CurrentSession
		End Sub

        Protected Sub SetVariablesForRequest(ByRef request As Base.BaseRequest)
            request.AuthData = AuthData
            request.Session = Session
        End Sub
    End Class
End Namespace
