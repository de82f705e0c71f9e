' A Windows Forms dialog that guides the user through granting this application access to a
' Last.fm account and ends with a session. Clicking Start runs RestartAuth. RestartAuth obtains an
' auth token if none is held, shows the permission-granting URL and enables the clipboard and
' access-granted buttons. After granting access in a browser, the user clicks the access-granted
' button, which exchanges the stored token for a session and enables OK. The caller then reads
' Session once the dialog returns OK. The token and auth data are shared fields that tie these
' steps together.
Imports LastFmLib.API20.Interfaces
Public Class SimplePermissionGrantingDialog
    Inherits Form

    Implements ISession

#Region "Native Code"
    ''' <summary>
    ''' Used by DisableCloseX to grey out the Close item of the window's system menu.
    ''' </summary>
    Const SC_CLOSE As Integer = 61536
    Const MF_GRAYED As Integer = 1

    Private Declare Function GetSystemMenu Lib "user32" Alias "GetSystemMenu" _
   (ByVal hwnd As Long, ByVal bRevert As Long) As Long

    Private Declare Function EnableMenuItem Lib "user32" Alias "EnableMenuItem" _
   (ByVal hMenu As Long, ByVal wIDEnableItem As Long, ByVal wEnable As Long) As Long
#End Region

#Region "Parameters"
    ''' <summary>
    ''' Defaults to the product name and is inserted into the instructions text on load.
    ''' </summary>
    Private m_appname As String = Application.ProductName
    Private m_authToken As API20.Types.AuthToken
    ''' <summary>
    ''' Starts as the library-wide settings and is replaced only when the constructor receives a
    ''' non-Nothing value.
    ''' </summary>
    Private m_authdata As API20.Types.AuthData = API20.Settings20.AuthData
    Private m_session As API20.Types.Session
#End Region

#Region "Properties"
    Public Property Session As API20.Types.Session Implements API20.Interfaces.ISession.Session
        Get
            Return m_session
        End Get
        Set(value As API20.Types.Session)
            m_session = value
        End Set
    End Property

    Public Property ApplicationLogo As System.Drawing.Bitmap Implements API20.Interfaces.ISession.ApplicationLogo
        Get
            Return pbLogo.Image
        End Get
        Set(value As Drawing.Bitmap)
            pbLogo.Image = value
        End Set
    End Property

    Public Property AuthData As API20.Types.AuthData Implements API20.Interfaces.IAuthData.AuthData
        Get
            Return m_authdata
        End Get
        Set(value As API20.Types.AuthData)
            m_authdata = value
        End Set
    End Property

    Public Property ApplicationName As String
        Get
            Return m_appname
        End Get
        Set(value As String)
            m_appname = value
            ' Rewrites the instructions so a name set after loading still appears in the text.
            SetManualText(m_appname)

        End Set
    End Property
#End Region

#Region "Event handlers"
    Public Sub RestartAuth()
        ' Disables the follow-up buttons first, so they are usable only when this attempt produces
        ' a URL.
        ResetButtons()
        Dim url As Uri = API20.Types.AuthToken.GetPermissionGrantingUrl(m_authToken, m_authdata)
        ' A new token is requested only when no URL could be built and no token is held, so once a
        ' token exists, later restarts reuse it.
        If url Is Nothing AndAlso m_authToken Is Nothing Then
            Dim gettoken As New API20.Auth.AuthGetToken
            gettoken.AuthData = m_authdata
            txtLink.Text = "Getting authentication token..."
            gettoken.Start()
            ' Succeeded is read straight after Start, so the request is treated as finished when
            ' Start returns.
            If gettoken.Succeeded Then
                m_authToken = gettoken.Result
                url = API20.Types.AuthToken.GetPermissionGrantingUrl(m_authToken, m_authdata)
            Else
                MsgBox("Failed to retreive an authentication token. Please check your internet connection or try again later!", MsgBoxStyle.Exclamation, "Authentication failed")
            End If

        End If
        ' If no URL was produced, the access-granted button stays disabled, so the session request
        ' cannot run without a token.
        If Not url Is Nothing Then
            txtLink.Text = url.ToString
            cmdClipboard.Enabled = True
            cmdAccessGranted.Enabled = True
        End If
        cmdStart.Text = "Restart"

    End Sub
    Private Sub ResetButtons()
        cmdClipboard.Enabled = False
        cmdAccessGranted.Enabled = False
        ' OK stays disabled until a session has been obtained.
        cmdOK.Enabled = False
    End Sub
    Private Sub cmdButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()


    End Sub


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub PermissionGrantingDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetManualText(m_appname)
        ResetButtons()
    End Sub


    Public Sub New(Optional auth As API20.Types.AuthData = Nothing)

        ' This call is required by the designer.
        InitializeComponent()
        ' Passing Nothing keeps the default auth data from the library settings.
        If auth IsNot Nothing Then m_authdata = auth

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdClip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClipboard.Click
        Clipboard.SetText(txtLink.Text)
    End Sub
#End Region

    Private Sub DisableCloseX()
        ' A bRevert of 0 returns the window's current system menu so it can be changed in place.
        EnableMenuItem(GetSystemMenu(Me.Handle, 0), SC_CLOSE, MF_GRAYED)


    End Sub

    Private Sub SetManualText(ByVal appName As String)
        txtManual.Text = "The application needs you to grant access to your Last.fm Account in order to be able to get personal information. This you are required to do so in order to be able to use " & appName & " in a working way." & vbCrLf & "If you do not trust in this application, simply click 'Cancel' or close this window. Note: No password is stored inside the application!" & vbCrLf & "Please keep in mind that once you grant access, the application can access your account statistics until you revoke these access rights." & vbCrLf & vbCrLf & vbCrLf & "For granting access, simply click on the Start/Restart button and follow the steps below."
    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        RestartAuth()

        If cmdStart.Text.ToLower() = "start" Then
            cmdStart.Text = "Restart"

        End If
    End Sub

    Private Sub cmdAccessGranted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccessGranted.Click
        ' Uses the token held from RestartAuth, which is only reachable after a URL was shown.
        Dim gs As New API20.Auth.AuthGetSession(m_authToken, True)
        gs.AuthData = m_authdata
        gs.Start()
        If gs.Succeeded Then
            cmdOK.Enabled = True
            ' Stored through the ISession property so the caller can read it after the dialog
            ' closes with OK.
            Session = gs.Result
            MsgBox("You can now click ""OK"" to close this window.", MsgBoxStyle.Information)
        Else
            MsgBox("Failed to retreive an authentication token. Please check your internet connection or try again later!", MsgBoxStyle.Exclamation, "Authentication failed")

        End If
    End Sub
End Class
