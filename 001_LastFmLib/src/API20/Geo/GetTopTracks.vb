Namespace API20.Geo

    ''' <summary>
    ''' geo.getTopTracks: the most listened tracks of a country, first the most.
    ''' </summary>
    Public Class GetTopTracks
        Inherits Base.BaseListRequest(Of Types.Track)

        Public Sub New(ByVal country As String)
            MyBase.New(Function(x) New Types.Track(x))
            AddParam("country", country)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "geo.getTopTracks"
            End Get
        End Property

    End Class

End Namespace
