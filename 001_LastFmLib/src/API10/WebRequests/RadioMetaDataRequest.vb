Namespace API10.WebRequests

    ''' <summary>
    ''' np.php: what the radio streams to the session now; fails when it streams nothing.
    ''' </summary>
    Public Class RadioMetaDataRequest
        Inherits RadioWebRequest

        ''' <summary>
        ''' Nothing until a Start whose answer said streaming=true; a later failing Start keeps the
        ''' old value.
        ''' </summary>
        Private m_metaData As TypeClasses.MetaData

        Public Sub New(ByVal sessionId As SupportClasses.SessionId)
            m_params("session") = sessionId.HexString
        End Sub

        Public ReadOnly Property MetaData() As TypeClasses.MetaData
            Get
                Return m_metaData
            End Get
        End Property

        Protected Overrides ReadOnly Property Page As String
            Get
                Return "np.php"
            End Get
        End Property

        Protected Overrides Function ParseResult() As Boolean
            ' Only the exact text true counts; a missing streaming value reads as "" and fails.
            If Value("streaming") <> "true" Then Return False
            ' Val reads the leading number, e.g. "180" gives 180 and "" gives 0.
            m_metaData = New TypeClasses.MetaData(Value("artist"), Value("track"), Value("album"), CInt(Val(Value("trackduration"))))
            Return True
        End Function

    End Class

End Namespace
