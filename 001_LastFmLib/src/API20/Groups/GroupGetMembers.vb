Namespace API20.Groups

    ''' <summary>
    ''' group.getMembers: a page of the group's members.
    ''' </summary>
    Public Class GroupGetMembers
        Inherits Base.PagedRequest(Of Types.GroupMemberList)

        Public Sub New(ByVal group As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("group.getMembers", Function(x) New Types.GroupMemberList(x), "group", group, page, limit)
        End Sub

    End Class

End Namespace
