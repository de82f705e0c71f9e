Namespace API20

    Public Module modEnums

        ''' <summary>
        ''' The status of event.attend, sent as its number.
        ''' </summary>
        Public Enum EventAttendanceStatus
            Attending = 0
            MaybeAttending = 1
            NotAttending = 2
        End Enum

        ''' <summary>
        ''' What a side of tasteometer.compare is, sent as its name in lower case.
        ''' </summary>
        Public Enum TasteOMeterType
            User
            Artists
            Myspace
        End Enum

    End Module

End Namespace
