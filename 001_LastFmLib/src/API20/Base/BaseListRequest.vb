Namespace API20.Base

    ''' <summary>
    ''' A request whose answer is one list element (events, topartists, weeklyalbumchart, albums, ...):
    ''' each of its items is read into Result, in the answer's order.
    ''' </summary>
    Public MustInherit Class BaseListRequest(Of T)
        Inherits BaseElementRequest(Of List(Of T))

        Protected Sub New(ByVal readItem As Func(Of XElement, T))
            MyBase.New(Function(x) x.Elements.Select(readItem).ToList)
        End Sub

    End Class

End Namespace
