Namespace API20.Auth

    ''' <summary>
    ''' auth.getSession: the session of the user who granted the token.
    ''' </summary>
    Public Class AuthGetSession
        Inherits AuthSessionRequest

        Public Sub New(ByVal token As Types.AuthToken, ByVal setAsCurrentSession As Boolean)
            MyBase.New(setAsCurrentSession)
            If token IsNot Nothing Then AddParam("token", token.Token)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "auth.getSession"
            End Get
        End Property

    End Class

End Namespace
