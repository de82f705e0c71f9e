Imports LastFmLib.API20.Types
Imports LastFmLib.API20.Base

Namespace General.LastFmMethods

    ''' <summary>
    ''' Sign-in calls. Unlike the album and artist wrappers, these never assign m_session, since
    ''' they are the calls that yield a session or a token.
    ''' </summary>
    Public Class LastFmAuthMethods

        Inherits LastFmMethodsBase

#Region "AuthGetMobileSession"
        ''' <summary>
        ''' 	Create a web service session for a user. Used for authenticating a user when the password can be inputted by the client software. Requires the use of an md5 hash of the user's password. Read the desktop authentication howto for more information.
        ''' </summary>
        Public Function GetMobileSession(ByVal username As String, ByVal passwordHash As MD5Hash) As Session
            ' The third argument is fixed at True for both session calls. Per the summary, the
            ' password goes in only as an MD5 hash.
            Dim request As New API20.Auth.AuthGetMobileSession(username, passwordHash, True)

            SetVariablesForRequest(request)
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "AuthGetSession"
        ''' <summary>
        ''' 	Create a web service session for a user. Used for both Web and Desktop authentication.
        ''' </summary>
        Public Function GetSession(ByVal authToken As AuthToken) As Session
            ' Per GetToken's summary, the token has to be authorised through the user's browser
            ' session before it is exchanged here.
            Dim request As New API20.Auth.AuthGetSession(authToken, True)

            SetVariablesForRequest(request)
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "AuthGetToken"
        ''' <summary>
        ''' 	Fetch an unauthorized request token for a Last.fm user account, which must then be authorised by the user's browser session.
        ''' 
        '''     Note: When it detects a request with no API Key, this method checks the digital signature contained in the optional api_sig parameter. You can use this to avoid requiring an API Key for your application, by signing your App Secret with a POST Authentication, but your application is responsible for limiting access from untrusted developers. If you want to create a client which is distributed to other "untrusted" developers (such as a mobile application, desktop application or browser plugin), you should not include your application's API key or API Secret within the client. Instead, direct developers to obtain an API key from http://www.last.fm/api, which you should require them to use when creating the client. For more information about authenticating Last.fm account with your desktop or mobile application, see the Authentication Howto. For more information about authenticating Last.fm web users, see the Web Authentication Howto.
        ''' </summary>
        Public Function GetToken(ByVal username As String, ByVal passwordHash As MD5Hash) As AuthToken

            ' Per the summary, the token this returns is unauthorised until the user approves it
            ' in a browser.
            Dim request As New API20.Auth.AuthGetToken
            SetVariablesForRequest(request)
            request.Start()

            Return request.Result

        End Function
#End Region

    End Class
End Namespace
