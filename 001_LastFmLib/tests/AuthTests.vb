Imports System.Net
Imports LastFmLib.API20
Imports LastFmLib.API20.Types
Imports LastFmLib.General
Imports LastFmLib.General.LastFmMethods

<Collection("LastFmServer")>
Public Class AuthTests

    Public Sub New(ByVal server As ServerFixture)
    End Sub

    <Fact>
    Public Sub TokenGivesSessionOnlyOnceGranted()
        Dim auth As New LastFmAuthMethods
        Dim token As AuthToken = auth.GetToken(Nothing, Nothing)
        Assert.NotNull(token)

        Dim ungranted As New Auth.AuthGetSession(token, True)
        ungranted.AuthData = Settings20.AuthData
        ungranted.Start()
        Assert.False(ungranted.Succeeded)
        Assert.Equal(14, ungranted.ErrorCode)
        Assert.Null(ungranted.Result)

        Using wc As New WebClient
            wc.DownloadString(AuthToken.GetPermissionGrantingUrl(token, Nothing))
        End Using
        Dim session As Session = auth.GetSession(token)
        Assert.Equal("alice", session.Username)
        Assert.Same(session, Settings20.SessionManager.CurrentSession)
        Assert.Same(session, Settings20.CurrentSession)
    End Sub

    <Fact>
    Public Sub MobileSessionNeedsTheRightPassword()
        Dim auth As New LastFmAuthMethods
        Assert.Equal("bob", auth.GetMobileSession("bob", New MD5Hash("bob-pw")).Username)
        Assert.Null(auth.GetMobileSession("bob", New MD5Hash("wrong")))
    End Sub

    <Fact>
    Public Sub WrongSecretFailsTheSignature()
        Dim request As New Auth.AuthGetToken
        request.AuthData = New AuthData(ServerFixture.SeedAuth.ApiKey, "not the secret")
        request.Start()
        Assert.False(request.Succeeded)
        Assert.Equal(13, request.ErrorCode)
    End Sub

    <Fact>
    Public Sub NetworkFaultFailsWithoutThrowing()
        Dim saved As Uri = Settings.BaseHost
        Settings.BaseHost = New Uri("http://127.0.0.1:1/")
        Try
            Dim request As New Auth.AuthGetToken
            request.AuthData = ServerFixture.SeedAuth
            request.Start()
            Assert.False(request.Succeeded)
        Finally
            Settings.BaseHost = saved
        End Try
    End Sub

    <Fact>
    Public Sub MissingCacheFolderThrows()
        Assert.Throws(Of DirectoryNotFoundException)(Sub() Settings.DefaultCacheDirectory = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString))
    End Sub

End Class
