Imports System.Net
Imports System.Web

Namespace API20.Base

    ''' <summary>
    ''' One call of the Last.fm web service 2.0. A request only declares its method name, its
    ''' parameters (AddParam in its constructor), whether it needs a session, a signature or a
    ''' POST, and how it reads the answer (ParseResult). Start does the rest.
    ''' </summary>
    Public MustInherit Class BaseRequest

        Protected m_auth As Types.AuthData
        Protected m_session As Types.Session
        Protected m_succeeded As Boolean
        Protected m_errorCode As Integer
        Protected m_params As New Dictionary(Of String, String)
        ''' <summary>
        ''' Nothing for a request that takes no language; "" means Settings.DefaultLangCode.
        ''' </summary>
        Protected m_lang As String

#Region "Properties"
        Public Property AuthData() As Types.AuthData
            Get
                Return m_auth
            End Get
            Set(ByVal value As Types.AuthData)
                m_auth = value
            End Set
        End Property

        Public Property Session() As Types.Session
            Get
                Return m_session
            End Get
            Set(ByVal value As Types.Session)
                m_session = value
            End Set
        End Property

        ''' <summary>
        ''' True when the service answered status "ok". False after an error answer or a network fault.
        ''' </summary>
        Public ReadOnly Property Succeeded() As Boolean
            Get
                Return m_succeeded
            End Get
        End Property

        ''' <summary>
        ''' The service's error code of the last answer, 0 when there was none (also on a network fault).
        ''' </summary>
        Public ReadOnly Property ErrorCode() As Integer
            Get
                Return m_errorCode
            End Get
        End Property
#End Region

#Region "What a request declares"
        ''' <summary>
        ''' The method name of the service, e.g. "auth.getToken".
        ''' </summary>
        Protected MustOverride ReadOnly Property MethodName() As String

        ''' <summary>
        ''' The session key (sk) is sent, and the call is signed.
        ''' </summary>
        Protected Overridable ReadOnly Property RequiresSession() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The call carries api_sig. Every call that needs a session is signed.
        ''' </summary>
        Protected Overridable ReadOnly Property RequiresSignature() As Boolean
            Get
                Return RequiresSession
            End Get
        End Property

        ''' <summary>
        ''' The call changes data and is sent as POST; reads are sent as GET.
        ''' </summary>
        Protected Overridable ReadOnly Property IsWriteRequest() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Reads the answer; lfm is the root element of an answer with status "ok".
        ''' </summary>
        Protected Overridable Sub ParseResult(ByVal lfm As XElement)
        End Sub

        ''' <summary>
        ''' Adds a parameter; Nothing and "" are left out.
        ''' </summary>
        Protected Sub AddParam(ByVal name As String, ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then m_params(name) = value
        End Sub

        ''' <summary>
        ''' Adds a number parameter; 0 or less is left out, so the service's default applies.
        ''' </summary>
        Protected Sub AddParam(ByVal name As String, ByVal value As Integer)
            If value > 0 Then m_params(name) = CStr(value)
        End Sub

        ''' <summary>
        ''' Adds the lang parameter; an empty code means Settings.DefaultLangCode at Start.
        ''' </summary>
        Protected Sub AddLangParam(ByVal lang As String)
            m_lang = If(lang, "")
        End Sub
#End Region

        ''' <summary>
        ''' Sends the call and reads the answer. Never throws for an error answer or a network fault.
        ''' </summary>
        Public Overridable Sub Start()
            m_succeeded = False
            m_errorCode = 0

            Dim params As New Dictionary(Of String, String)(m_params)
            params("method") = MethodName
            If m_lang IsNot Nothing Then params("lang") = If(m_lang = "", General.Settings.DefaultLangCode, m_lang)
            If m_auth IsNot Nothing Then params("api_key") = m_auth.ApiKey
            If RequiresSession AndAlso m_session IsNot Nothing Then params("sk") = m_session.Key
            If RequiresSignature AndAlso m_auth IsNot Nothing Then params("api_sig") = GetSignature(params, m_auth.Secret)

            Dim lfm As XElement
            Try
                lfm = GetAnswer(String.Join("&", params.Select(Function(p) p.Key & "=" & HttpUtility.UrlEncode(p.Value, General.Settings.DefaultEncoding))))
            Catch ex As WebException
                Return
            Catch ex As IOException
                Return
            Catch ex As XmlException
                Return
            End Try

            If lfm.@status = "ok" Then
                ParseResult(lfm)
                m_succeeded = True
            ElseIf lfm.<error>.Any Then
                m_errorCode = CInt(Val(lfm.<error>.First.@code))
            End If
        End Sub

        ''' <summary>
        ''' The 2.0 signing rule: md5 of all name and value pairs sorted by name, followed by the secret.
        ''' </summary>
        Private Shared Function GetSignature(ByVal params As Dictionary(Of String, String), ByVal secret As String) As String
            Dim sb As New StringBuilder
            For Each name In params.Keys.OrderBy(Function(k) k, StringComparer.Ordinal)
                sb.Append(name).Append(params(name))
            Next
            Return New Types.MD5Hash(sb.ToString & secret).ToString
        End Function

        ''' <summary>
        ''' A web request to url that honours Settings.DefaultRequestTimeout and UserAgent.
        ''' </summary>
        Friend Shared Function CreateWebRequest(ByVal url As String) As HttpWebRequest
            Dim req As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            req.Timeout = General.Settings.DefaultRequestTimeout
            req.ReadWriteTimeout = General.Settings.DefaultRequestTimeout
            req.UserAgent = General.Settings.UserAgent
            Return req
        End Function

        ''' <summary>
        ''' Sends the encoded parameters to BaseHost/2.0/ and returns the lfm element of the answer,
        ''' also of an answer with an HTTP error status.
        ''' </summary>
        Private Function GetAnswer(ByVal query As String) As XElement
            Dim url As String = General.Settings.BaseHost.ToString & "2.0/"
            If Not IsWriteRequest Then url &= "?" & query
            Dim req As HttpWebRequest = CreateWebRequest(url)
            If IsWriteRequest Then
                Dim body As Byte() = Encoding.ASCII.GetBytes(query)
                req.Method = "POST"
                req.ContentType = "application/x-www-form-urlencoded; charset=" & General.Settings.DefaultEncoding.WebName
                req.ContentLength = body.Length
                Using s As Stream = req.GetRequestStream
                    s.Write(body, 0, body.Length)
                End Using
            End If

            Dim resp As WebResponse
            Try
                resp = req.GetResponse
            Catch ex As WebException When ex.Response IsNot Nothing
                resp = ex.Response
            End Try
            Using resp
                Using s As Stream = resp.GetResponseStream
                    Return XDocument.Load(s).Root
                End Using
            End Using
        End Function

    End Class

    ''' <summary>
    ''' A request whose answer is read into Result.
    ''' </summary>
    Public MustInherit Class BaseRequest(Of T)
        Inherits BaseRequest

        Protected m_result As T

        ''' <summary>
        ''' What ParseResult read; the type's default when the request did not succeed.
        ''' </summary>
        Public ReadOnly Property Result() As T
            Get
                Return m_result
            End Get
        End Property

    End Class

End Namespace
