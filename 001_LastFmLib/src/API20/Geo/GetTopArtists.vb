Namespace API20.Geo

    ''' <summary>
    ''' geo.getTopArtists: the most listened artists of a country, first the most.
    ''' </summary>
    Public Class GetTopArtists
        Inherits Base.BaseListRequest(Of Types.ArtistInfo)

        Public Sub New(ByVal country As String)
            MyBase.New(Function(x) New Types.ArtistInfo(x))
            AddParam("country", country)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "geo.getTopArtists"
            End Get
        End Property

    End Class

End Namespace
