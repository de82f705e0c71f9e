Namespace API20.Auth

    ''' <summary>
    ''' auth.getMobileSession: a session from a user's name and the md5 hash of the password. The
    ''' authToken sent is md5(username + passwordHash).
    ''' </summary>
    Public Class AuthGetMobileSession
        Inherits AuthSessionRequest

        Public Sub New(ByVal username As String, ByVal passwordHash As Types.MD5Hash, ByVal setAsCurrentSession As Boolean)
            MyBase.New(setAsCurrentSession)
            AddParam("username", username)
            AddParam("authToken", New Types.MD5Hash(username & passwordHash.ToString).ToString)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "auth.getMobileSession"
            End Get
        End Property

        Protected Overrides ReadOnly Property IsWriteRequest As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

End Namespace
