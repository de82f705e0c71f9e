Namespace API10.Radio

    ''' <summary>
    ''' A playlist of the tuned station of a radio 1.0 session (xspf.php).
    ''' </summary>
    Public Class RadioPlaylist
        Inherits API20.Types.RadioPlaylistBase

        ''' <summary>
        ''' The radio 1.0 session whose hex digits go out as the sk parameter of xspf.php.
        ''' </summary>
        Private m_sessionId As SupportClasses.SessionId

        Public Sub New(ByVal sessionId As SupportClasses.SessionId)
            m_sessionId = sessionId
        End Sub

        Public Overrides Sub Init()
            Dim params As New Dictionary(Of String, String)
            params("sk") = m_sessionId.HexString
            params("discovery") = "0"
            params("desktop") = "1.5.1"
            ' Starts as an empty list so that when one of the three exceptions below is caught,
            ' SetTracks still gets an empty list and not Nothing.
            Dim tracks As New List(Of API20.Types.PlaylistTrack)
            Try
                ' XElement.Parse throws the XmlException when the answer is not XML.
                tracks = API20.Types.PlaylistTrack.ReadXspf(XElement.Parse(WebRequests.RadioWebRequest.Download("xspf.php", params)))
            Catch ex As Net.WebException
            Catch ex As IOException
            Catch ex As XmlException
            End Try
            SetTracks(tracks)
        End Sub

    End Class

End Namespace
