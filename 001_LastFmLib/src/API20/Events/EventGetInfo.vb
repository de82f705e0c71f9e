Namespace API20.Events

    ''' <summary>
    ''' event.getInfo: an event with its lineup, venue and attendance.
    ''' </summary>
    Public Class EventGetInfo
        Inherits Base.BaseElementRequest(Of Types.MusicEvent)

        Public Sub New(ByVal eventid As Integer)
            MyBase.New(Function(x) New Types.MusicEvent(x))
            AddParam("event", eventid)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "event.getInfo"
            End Get
        End Property

    End Class

End Namespace
