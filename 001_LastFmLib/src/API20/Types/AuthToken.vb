Imports System.Web

Namespace API20.Types

    ''' <summary>
    ''' A request token of auth.getToken; the user grants it at the permission granting URL.
    ''' </summary>
    Public Class AuthToken

        Private m_token As String

        Public Sub New(ByVal token As String)
            m_token = token
        End Sub

        Public ReadOnly Property Token() As String
            Get
                Return m_token
            End Get
        End Property

        ''' <summary>
        ''' The page where the user grants the token, on Settings.BaseHost; Nothing while there is no
        ''' token. The api key is that of authData, or of Settings20.AuthData when it is Nothing.
        ''' </summary>
        Public Shared Function GetPermissionGrantingUrl(ByVal token As AuthToken, ByVal authData As AuthData) As Uri
            If token Is Nothing Then Return Nothing
            If authData Is Nothing Then authData = Settings20.AuthData
            Return New Uri(General.Settings.BaseHost, "api/auth/?api_key=" & HttpUtility.UrlEncode(authData.ApiKey) & "&token=" & HttpUtility.UrlEncode(token.Token))
        End Function

    End Class

End Namespace
