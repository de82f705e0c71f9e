Namespace API20.Events

    ''' <summary>
    ''' event.getShouts: a page of the event's shoutbox, newest first.
    ''' </summary>
    Public Class EventGetShouts
        Inherits Base.BaseElementRequest(Of Types.ShoutsResult)

        Public Sub New(ByVal eventid As Integer, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New(Function(x) New Types.ShoutsResult(x))
            AddParam("event", eventid)
            AddParam("page", page)
            AddParam("limit", limit)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "event.getShouts"
            End Get
        End Property

    End Class

End Namespace
