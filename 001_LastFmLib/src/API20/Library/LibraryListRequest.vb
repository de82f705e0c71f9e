Namespace API20.Library

    ''' <summary>
    ''' A page of a user's library, first the most played.
    ''' </summary>
    Public MustInherit Class LibraryListRequest(Of T)
        Inherits Base.PagedRequest(Of List(Of T))

        Protected Sub New(ByVal method As String, ByVal itemName As String, ByVal user As String, ByVal page As Integer, ByVal limit As Integer, ByVal read As Func(Of XElement, T))
            MyBase.New(method, ListOf(itemName, read), "user", user, page, limit)
        End Sub

    End Class

End Namespace
