Namespace API20.Types

    ''' <summary>
    ''' A list in the order the service ranks it, first the highest; each item's Rank and Count say
    ''' where the answer gives them.
    ''' </summary>
    Public Class RankingList(Of T As BaseInfo)
        Inherits List(Of T)

        Public Sub New(ByVal items As IEnumerable(Of T))
            MyBase.New(items)
        End Sub

    End Class

End Namespace
