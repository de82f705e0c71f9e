Namespace API20.Events

    ''' <summary>
    ''' event.shout: a message on the event's shoutbox from the session's user.
    ''' </summary>
    Public Class EventShout
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal eventid As Integer, ByVal message As String)
            AddParam("event", eventid)
            AddParam("message", message)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "event.shout"
            End Get
        End Property

    End Class

End Namespace
