Namespace API20.Groups

    ''' <summary>
    ''' group.getMembers: a page of the group's members.
    ''' </summary>
    Public Class GroupGetMembers
        Inherits Base.BaseElementRequest(Of Types.GroupMemberList)

        Public Sub New(ByVal group As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New(Function(x) New Types.GroupMemberList(x))
            AddParam("group", group)
            AddParam("page", page)
            AddParam("limit", limit)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "group.getMembers"
            End Get
        End Property

    End Class

End Namespace
