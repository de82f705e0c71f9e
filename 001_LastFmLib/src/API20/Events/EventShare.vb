Namespace API20.Events

    ''' <summary>
    ''' event.share: recommends an event to users (names) or friends (e-mail addresses).
    ''' </summary>
    Public Class EventShare
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal eventid As Integer, ByVal recipients As List(Of String), ByVal message As String)
            AddParam("event", eventid)
            AddListParam("recipient", recipients)
            AddParam("message", message)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "event.share"
            End Get
        End Property

    End Class

End Namespace
