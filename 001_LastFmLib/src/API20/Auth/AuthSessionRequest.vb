Namespace API20.Auth

    ''' <summary>
    ''' The signed calls that answer a session; it becomes Settings20.CurrentSession when asked.
    ''' </summary>
    Public MustInherit Class AuthSessionRequest
        Inherits Base.BaseRequest(Of Types.Session)

        ''' <summary>
        ''' Whether a parsed session replaces Settings20.CurrentSession; set once by the
        ''' constructor.
        ''' </summary>
        Private m_setAsCurrentSession As Boolean

        Protected Sub New(ByVal setAsCurrentSession As Boolean)
            m_setAsCurrentSession = setAsCurrentSession
        End Sub

        Protected Overrides ReadOnly Property RequiresSignature As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub ParseResult(ByVal lfm As XElement)
            ' Key and name come from session/key and session/name, each Nothing when that element
            ' is missing.
            m_result = New Types.Session(lfm.<session>.<key>.Value, lfm.<session>.<name>.Value)
            ' Runs only from ParseResult, so an error answer or network fault leaves the current
            ' session in place.
            If m_setAsCurrentSession Then Settings20.CurrentSession = m_result
        End Sub

    End Class

End Namespace
