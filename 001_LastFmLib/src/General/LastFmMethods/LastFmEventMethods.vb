Imports LastFmLib.API20.Events
Imports LastFmLib.API20.modEnums
Imports LastFmLib.API20.Types
Imports LastFmLib.API20.Base

Namespace General.LastFmMethods

    ''' <summary>
    ''' Event wrappers apply only the shared settings before Start. None of them assigns m_session,
    ''' unlike the album and artist wrappers.
    ''' </summary>
    Public Class LastFmEventMethods

        Inherits LastFmMethodsBase

#Region "EventAttend"
        ''' <summary>
        '''     Set the attendance status for a user to an event.
        ''' 
        '''     You can only attend events with a user that has a valid lastFmSessionKey / last.fm
        ''' </summary>
        Public Function Attend(ByVal eventid As Integer, ByVal status As EventAttendanceStatus) As Boolean

            ' status picks the attendance state that is sent with eventid.
            Dim request As New EventAttend(eventid, status)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "EventGetInfo"
        ''' <summary>
        '''  Get the metadata for an event on Last.fm. Includes attendance and lineup information.
        ''' </summary>
        Public Function GetInfo(ByVal eventid As Integer) As MusicEvent

            ' eventid is the only key; attendance and lineup come back inside the returned
            ' MusicEvent.
            Dim request As New EventGetInfo(eventid)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "EventGetShouts"
        ''' <summary>
        ''' 	Get shouts in this event's shoutbox
        ''' 
        '''     Also available as an rss feed.
        ''' </summary>
        Public Function GetShouts(ByVal eventid As Integer, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As ShoutsResult

            ' page and limit default to 0 and are passed through unchanged.
            Dim request As New EventGetShouts(eventid, page, limit)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "EventShare"
        ''' <summary>
        '''     Share an event with one or more Last.fm users or other friends.
        ''' 
        '''     You can only attend events with a user that has a valid lastFmSessionKey / last.fm
        ''' </summary>
        Public Function Share(ByVal eventid As Integer, ByVal recipients As List(Of String), Optional ByVal message As String = "") As Boolean

            ' recipients and message are passed as given; nothing here checks for an empty list.
            Dim request As New EventShare(eventid, recipients, message)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "EventShout"
        ''' <summary>
        ''' 	Shout on an events shoutbox.
        ''' 
        '''     You can only shout on item as a user that has a valid last.fm session key
        ''' </summary>
        Public Function Shout(ByVal eventid As Integer, ByVal message As String) As Boolean

            ' The message is passed as given, with no length or empty check here.
            Dim request As New EventShout(eventid, message)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

    End Class
End Namespace
