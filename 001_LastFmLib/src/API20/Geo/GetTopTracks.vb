Namespace API20.Geo

    ''' <summary>
    ''' geo.getTopTracks: the most listened tracks of a country, first the most.
    ''' </summary>
    Public Class GetTopTracks
        Inherits Base.ListRequest(Of Types.Track)

        Public Sub New(ByVal country As String)
            MyBase.New("geo.getTopTracks", "track", Function(x) New Types.Track(x))
            AddParam("country", country)
        End Sub

    End Class

End Namespace
