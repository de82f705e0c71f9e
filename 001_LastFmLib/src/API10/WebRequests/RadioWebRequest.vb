Namespace API10.WebRequests

    ''' <summary>
    ''' A call of the radio protocol 1.0: a GET of Settings.BaseHost/radio/Page with the parameters,
    ''' answered in key=value lines. A request fills m_params in its constructor and reads the
    ''' answer in ParseResult.
    ''' </summary>
    Public MustInherit Class RadioWebRequest

        Protected m_succeeded As Boolean
        Protected m_params As New Dictionary(Of String, String)
        Private m_values As New Dictionary(Of String, String)

        ''' <summary>
        ''' True when the answer told of success. False after a failure answer or a network fault.
        ''' </summary>
        Public ReadOnly Property succeeded() As Boolean
            Get
                Return m_succeeded
            End Get
        End Property

        ''' <summary>
        ''' The page under radio/, e.g. "handshake.php".
        ''' </summary>
        Protected MustOverride ReadOnly Property Page() As String

        ''' <summary>
        ''' Reads the answer through Value; returns whether it told of success.
        ''' </summary>
        Protected MustOverride Function ParseResult() As Boolean

        ''' <summary>
        ''' A value of the answer, "" when it has none.
        ''' </summary>
        Protected Function Value(ByVal key As String) As String
            Dim strValue As String = ""
            m_values.TryGetValue(key, strValue)
            Return strValue
        End Function

        ''' <summary>
        ''' Sends the call and reads the answer. Never throws for a failure answer or a network fault.
        ''' </summary>
        Public Sub Start()
            m_succeeded = False
            m_values.Clear()
            Dim strAnswer As String
            Try
                strAnswer = Download(Page, m_params)
            Catch ex As Net.WebException
                Return
            Catch ex As IOException
                Return
            End Try
            For Each strLine As String In strAnswer.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim iEquals As Integer = strLine.IndexOf("="c)
                If iEquals > 0 Then m_values(strLine.Substring(0, iEquals)) = strLine.Substring(iEquals + 1).TrimEnd(ChrW(13))
            Next
            m_succeeded = ParseResult()
        End Sub

        ''' <summary>
        ''' The text of Settings.BaseHost/radio/page?params.
        ''' </summary>
        Friend Shared Function Download(ByVal page As String, ByVal params As Dictionary(Of String, String)) As String
            Dim url As String = General.Settings.BaseHost.ToString & "radio/" & page & "?" & String.Join("&", params.Select(Function(p) p.Key & "=" & Uri.EscapeDataString(p.Value)))
            Using resp As Net.WebResponse = API20.Base.BaseRequest.CreateWebRequest(url).GetResponse
                Using sr As New StreamReader(resp.GetResponseStream, Encoding.UTF8)
                    Return sr.ReadToEnd
                End Using
            End Using
        End Function

    End Class

End Namespace
