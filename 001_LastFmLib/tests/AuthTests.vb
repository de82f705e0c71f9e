Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports LastFmLib.API20
Imports LastFmLib.API20.Types
Imports LastFmLib.General
Imports LastFmLib.General.LastFmMethods

''' <summary>
''' Every class in the "LastFmServer" collection shares one ServerFixture, and xUnit runs them one
''' after another. That matters here because these tests change the shared Settings and Settings20
''' values and then put them back.
''' </summary>
<Collection("LastFmServer")>
Public Class AuthTests

    ''' <summary>
    ''' The fixture is taken only so that xUnit starts the server before these tests run. The
    ''' constructor does not keep it.
    ''' </summary>
    Public Sub New(ByVal server As ServerFixture)
    End Sub

    <Fact>
    Public Sub TokenGivesSessionOnlyOnceGranted()
        Dim auth As New LastFmAuthMethods
        Dim token As AuthToken = auth.GetToken(Nothing, Nothing)
        Assert.NotNull(token)

        ' The request is built by hand rather than through LastFmAuthMethods so the test can read
        ' ErrorCode. A bare request does not pick up AuthData by itself, so the next line sets it.
        Dim ungranted As New Auth.AuthGetSession(token, True)
        ungranted.AuthData = Settings20.AuthData
        ungranted.Start()
        Assert.False(ungranted.Succeeded)
        ' 14 is the code the server returns for a token that exists but that no user has granted
        ' yet.
        Assert.Equal(14, ungranted.ErrorCode)
        Assert.Null(ungranted.Result)

        Using wc As New WebClient
            ' Downloading the permission-granting URL counts as the user granting the token, so no
            ' browser is needed.
            wc.DownloadString(AuthToken.GetPermissionGrantingUrl(token, Nothing))
        End Using
        Dim session As Session = auth.GetSession(token)
        Assert.Equal("alice", session.Username)
        Assert.Same(session, Settings20.SessionManager.CurrentSession)
        ' Assert.Same shows that GetSession stores this exact Session object in both places.
        Assert.Same(session, Settings20.CurrentSession)
    End Sub

    <Fact>
    Public Sub DialogSignsInWithItsOwnAuthData()
        Dim saved As AuthData = Settings20.AuthData
        ' With the global AuthData cleared, the dialog can only sign in with the AuthData given to
        ' its constructor. Finally puts the global back for the tests that follow.
        Settings20.AuthData = Nothing
        Try
            Using dlg As New SimplePermissionGrantingDialog(ServerFixture.SeedAuth)
                ' The dialog's controls are reached through its non-public instance properties,
                ' looked up by name. If a control is renamed, GetProperty returns Nothing and this
                ' lambda throws.
                Dim part = Function(name As String) CType(GetType(SimplePermissionGrantingDialog).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dlg), Control)
                ' Button.PerformClick does nothing unless the button can be selected, so the form
                ' must be shown first.
                dlg.Show()
                CType(part("cmdStart"), Button).PerformClick()
                Using wc As New WebClient
                    wc.DownloadString(part("txtLink").Text)
                End Using

                ' The message box that follows the grant is closed as soon as it is up.
                Using tmr As New Timer With {.Interval = 100}
                    ' A WinForms Timer ticks on the UI thread. It therefore keeps firing inside
                    ' the message box's own message loop and closes every open form except the
                    ' dialog.
                    AddHandler tmr.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot dlg).ToList().ForEach(Sub(f) f.Close())
                    tmr.Start()
                    CType(part("cmdAccessGranted"), Button).PerformClick()
                End Using
                ' cmdOK is expected to be enabled only after a session has been obtained.
                Assert.True(part("cmdOK").Enabled)
                Assert.Equal("alice", dlg.Session.Username)
            End Using
        Finally
            Settings20.AuthData = saved
        End Try
    End Sub

    <Fact>
    Public Sub MobileSessionNeedsTheRightPassword()
        Dim auth As New LastFmAuthMethods
        Assert.Equal("bob", auth.GetMobileSession("bob", New MD5Hash("bob-pw")).Username)
        ' A wrong password hash makes GetMobileSession return Nothing rather than throw.
        Assert.Null(auth.GetMobileSession("bob", New MD5Hash("wrong")))
    End Sub

    <Fact>
    Public Sub WrongSecretFailsTheSignature()
        Dim request As New Auth.AuthGetToken
        request.AuthData = New AuthData(ServerFixture.SeedAuth.ApiKey, "not the secret")
        request.Start()
        Assert.False(request.Succeeded)
        ' The key is valid, but the signature was made with the wrong secret. The server rejects
        ' it with 13 before doing anything else.
        Assert.Equal(13, request.ErrorCode)
    End Sub

    <Fact>
    Public Sub NetworkFaultFailsWithoutThrowing()
        Dim saved As Uri = Settings.BaseHost
        ' Nothing listens on port 1 of the loopback address, so the connection fails at once.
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
        ' The new GUID-named folder under the temp path does not exist. Setting it throws, whereas
        ' PictureCacheManager creates its folder.
        Assert.Throws(Of DirectoryNotFoundException)(Sub() Settings.DefaultCacheDirectory = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString))
    End Sub

End Class
