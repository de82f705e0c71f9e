Namespace API20.Auth

    ''' <summary>
    ''' auth.getToken: an unauthorised request token for the application.
    ''' </summary>
    Public Class AuthGetToken
        Inherits Base.BaseRequest(Of Types.AuthToken)

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "auth.getToken"
            End Get
        End Property

        ''' <summary>
        ''' Signed although it takes no session; BaseRequest.Start adds api_sig only when AuthData
        ''' is set.
        ''' </summary>
        Protected Overrides ReadOnly Property RequiresSignature As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub ParseResult(ByVal lfm As XElement)
            ' Start calls this only after status ok; without a token element the VB Value axis
            ' gives Nothing as the token.
            m_result = New Types.AuthToken(lfm.<token>.Value)
        End Sub

    End Class

End Namespace
