Namespace API20.Base

    ''' <summary>
    ''' A request whose answer is one element (event, shouts, members, comparison, ...): read reads it
    ''' into Result.
    ''' </summary>
    Public MustInherit Class BaseElementRequest(Of T)
        Inherits BaseRequest(Of T)

        Private m_read As Func(Of XElement, T)

        Protected Sub New(ByVal read As Func(Of XElement, T))
            m_read = read
        End Sub

        Protected Overrides Sub ParseResult(ByVal lfm As XElement)
            m_result = m_read(lfm.Elements.First)
        End Sub

    End Class

End Namespace
