Imports LastFmLib
Imports LastFmLib.API20
Imports LastFmLib.General
Imports LastFmLib.General.LastFmMethods

''' <summary>
''' The library's example: signs in at the Last.fm stand-in (stubs/LastFmServer) through the
''' permission granting dialog, then makes a call through General.LastFmMethods.
''' Example.exe [base host [api secret]]; the base host also comes from LASTFM_BASEHOST,
''' else http://127.0.0.1:8765/. The api key and secret are those of the stand-in's seeded application.
''' </summary>
Module Program

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        Dim strHost As String = If(args.Length > 0, args(0), Environment.GetEnvironmentVariable("LASTFM_BASEHOST"))
        If String.IsNullOrEmpty(strHost) Then strHost = "http://127.0.0.1:8765/"
        Settings.BaseHost = New Uri(strHost)
        Settings20.AuthData = New Types.AuthData("0a1b2c3d4e5f60718293a4b5c6d7e8f9", If(args.Length > 1, args(1), "f9e8d7c6b5a4938271605f4e3d2c1b0a"))

        Using dlg As New SimplePermissionGrantingDialog
            If dlg.ShowDialog() <> DialogResult.OK Then
                Console.WriteLine("No access was granted.")
                Return 1
            End If
            Console.WriteLine("Signed in as " & dlg.Session.Username)
        End Using

        ' A session for the seeded user bob, from his name and password.
        Dim bob As Types.Session = New LastFmAuthMethods().GetMobileSession("bob", New Types.MD5Hash("bob-pw"))
        Console.WriteLine("Mobile session: " & If(bob Is Nothing, "failed", bob.Username))
        Return 0
    End Function

End Module
