Namespace API20.Base

    ''' <summary>
    ''' A call whose method name and how Result is read from the answer's element are given by the
    ''' subclass's constructor. With a userParam, the session user's name is sent under that name,
    ''' so that the answer holds the user's own data (plays, loved, tags).
    ''' </summary>
    Public MustInherit Class NamedRequest(Of T)
        Inherits BaseRequest(Of T)

        Private m_method As String
        Private m_read As Func(Of XElement, T)
        Private m_userParam As String

        Protected Sub New(ByVal method As String, ByVal read As Func(Of XElement, T), Optional ByVal userParam As String = Nothing)
            m_method = method
            m_read = read
            m_userParam = userParam
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return m_method
            End Get
        End Property

        Public Overrides Sub Start()
            If m_userParam IsNot Nothing AndAlso m_session IsNot Nothing Then AddParam(m_userParam, m_session.Username)
            MyBase.Start()
        End Sub

        Protected Overrides Sub ParseResult(ByVal lfm As XElement)
            m_result = m_read(lfm.Elements.FirstOrDefault)
        End Sub

        ''' <summary>
        ''' Reads the elements named itemName of the answer's element into a list.
        ''' </summary>
        Protected Shared Function ListOf(Of TItem)(ByVal itemName As String, ByVal make As Func(Of XElement, TItem)) As Func(Of XElement, List(Of TItem))
            Return Function(x) x.Elements(itemName).Select(make).ToList
        End Function

        ''' <summary>
        ''' Reads the tag elements of the answer's element into a ranked list (top tags, similar tags).
        ''' </summary>
        Protected Shared Function TagRanking() As Func(Of XElement, Types.RankingList(Of Types.TagInfo))
            Return Function(x) New Types.RankingList(Of Types.TagInfo)(x.<tag>.Select(Function(t) New Types.TagInfo(t)))
        End Function

    End Class

    ''' <summary>
    ''' A read call of one page of what the parameter name=value asks for (a search text, an
    ''' artist); a page or limit of 0 means the service's default.
    ''' </summary>
    Public MustInherit Class PagedRequest(Of T)
        Inherits NamedRequest(Of T)

        Protected Sub New(ByVal method As String, ByVal read As Func(Of XElement, T), ByVal name As String, ByVal value As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New(method, read)
            AddParam(name, value)
            AddParam("page", page)
            AddParam("limit", limit)
        End Sub

    End Class

    ''' <summary>
    ''' A read call whose answer is a list of elements named itemName, each read by make.
    ''' </summary>
    Public MustInherit Class ListRequest(Of TItem)
        Inherits NamedRequest(Of List(Of TItem))

        Protected Sub New(ByVal method As String, ByVal itemName As String, ByVal make As Func(Of XElement, TItem), Optional ByVal userParam As String = Nothing)
            MyBase.New(method, ListOf(itemName, make), userParam)
        End Sub

    End Class

    ''' <summary>
    ''' A read call whose answer is a ranked list of tags (top tags, similar tags).
    ''' </summary>
    Public MustInherit Class TagRankingRequest
        Inherits NamedRequest(Of Types.RankingList(Of Types.TagInfo))

        Protected Sub New(ByVal method As String)
            MyBase.New(method, TagRanking())
        End Sub

    End Class

End Namespace
