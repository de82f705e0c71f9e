Namespace API10.TypeClasses

    ''' <summary>
    ''' The lastfm:// url of a station to tune to, e.g. from General.StationUrlBuilder.
    ''' </summary>
    Public Class StationUrl

        Private m_url As Uri

        Public Sub New(ByVal url As Uri)
            m_url = url
        End Sub

        Public ReadOnly Property Url() As Uri
            Get
                Return m_url
            End Get
        End Property

    End Class

End Namespace
