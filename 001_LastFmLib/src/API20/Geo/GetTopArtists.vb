Namespace API20.Geo

    ''' <summary>
    ''' geo.getTopArtists: the most listened artists of a country, first the most.
    ''' </summary>
    Public Class GetTopArtists
        Inherits Base.ListRequest(Of Types.ArtistInfo)

        Public Sub New(ByVal country As String)
            MyBase.New("geo.getTopArtists", "artist", Function(x) New Types.ArtistInfo(x))
            AddParam("country", country)
        End Sub

    End Class

End Namespace
