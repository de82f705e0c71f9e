Namespace API20.Library

    ''' <summary>
    ''' A page of a user's library, first the most played.
    ''' </summary>
    Public MustInherit Class LibraryListRequest(Of T)
        Inherits Base.BaseListRequest(Of T)

        Protected Sub New(ByVal user As String, ByVal page As Integer, ByVal limit As Integer, ByVal read As Func(Of XElement, T))
            MyBase.New(read)
            AddParam("user", user)
            AddParam("page", page)
            AddParam("limit", limit)
        End Sub

    End Class

End Namespace
