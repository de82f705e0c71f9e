Namespace API20.Events

    ''' <summary>
    ''' event.getShouts: a page of the event's shoutbox, newest first.
    ''' </summary>
    Public Class EventGetShouts
        Inherits Base.PagedRequest(Of Types.ShoutsResult)

        Public Sub New(ByVal eventid As Integer, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("event.getShouts", Function(x) New Types.ShoutsResult(x), "event", CStr(eventid), page, limit)
        End Sub

    End Class

End Namespace
