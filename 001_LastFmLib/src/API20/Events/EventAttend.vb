Namespace API20.Events

    ''' <summary>
    ''' event.attend: the session's user attends, maybe attends or does not attend an event.
    ''' </summary>
    Public Class EventAttend
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal eventid As Integer, ByVal status As modEnums.EventAttendanceStatus)
            AddParam("event", eventid)
            AddParam("status", CStr(CInt(status)))
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "event.attend"
            End Get
        End Property

    End Class

End Namespace
