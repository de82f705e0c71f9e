Namespace API20.TasteOMeter

    ''' <summary>
    ''' tasteometer.compare: how alike two sides' tastes are, and the artists they share.
    ''' </summary>
    Public Class TasteOMeterCompare
        Inherits Base.NamedRequest(Of Types.TasteOMeterResult)

        Public Sub New(ByVal token1 As Types.TasteOMeterData, ByVal token2 As Types.TasteOMeterData)
            MyBase.New("tasteometer.compare", Function(x) New Types.TasteOMeterResult(x))
            AddParam("type1", token1.Type.ToString.ToLowerInvariant)
            AddParam("value1", token1.Value)
            AddParam("type2", token2.Type.ToString.ToLowerInvariant)
            AddParam("value2", token2.Value)
        End Sub

    End Class

End Namespace
