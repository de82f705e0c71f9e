Namespace API20.Events

    ''' <summary>
    ''' event.getInfo: an event with its lineup, venue and attendance.
    ''' </summary>
    Public Class EventGetInfo
        Inherits Base.NamedRequest(Of Types.MusicEvent)

        Public Sub New(ByVal eventid As Integer)
            MyBase.New("event.getInfo", Function(x) New Types.MusicEvent(x))
            AddParam("event", eventid)
        End Sub

    End Class

End Namespace
