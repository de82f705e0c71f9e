Imports System.Globalization

Namespace API20.Types

    ''' <summary>
    ''' Reads the plain values of the service's answers: numbers, mbids, urls, dates and images.
    ''' A value the answer lacks or that does not parse gives 0, Guid.Empty, Nothing or Date.MinValue.
    ''' </summary>
    Friend Module XmlValues

        Friend ReadOnly OpenSearchNamespace As XNamespace = "http://a9.com/-/spec/opensearch/1.1/"
        Friend ReadOnly GeoNamespace As XNamespace = "http://www.w3.org/2003/01/geo/wgs84_pos#"

        Friend Function ToInt(ByVal s As String) As Integer
            Dim i As Integer
            Integer.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, i)
            Return i
        End Function

        Friend Function ToDouble(ByVal s As String) As Double
            Dim d As Double
            Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d)
            Return d
        End Function

        Friend Function ToGuid(ByVal s As String) As Guid
            Dim g As Guid
            Guid.TryParse(s, g)
            Return g
        End Function

        Friend Function ToUri(ByVal s As String) As Uri
            Dim u As Uri = Nothing
            Uri.TryCreate(s, UriKind.Absolute, u)
            Return u
        End Function

        ''' <summary>
        ''' A date as the service writes it, e.g. "Fri, 8 Feb 2008 20:58:09" or "6 Apr 1999, 00:00".
        ''' </summary>
        Friend Function ToDate(ByVal s As String) As Date
            Dim d As Date
            If Not Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then
                Date.TryParseExact(s, {"ddd, d MMM yyyy HH:mm:ss", "ddd, d MMM yyyy", "d MMM yyyy, HH:mm"}, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d)
            End If
            Return d
        End Function

        Friend Function FromUnixTime(ByVal s As String) As Date
            Return New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(ToDouble(s))
        End Function

        Friend Function ToUnixTime(ByVal d As Date) As String
            Return CLng((d - New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds).ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The image elements of x by their size attribute (small, medium, large, extralarge, ...).
        ''' </summary>
        Friend Function ReadImages(ByVal images As IEnumerable(Of XElement), ByVal sizeAttribute As String) As Dictionary(Of String, Uri)
            Dim dict As New Dictionary(Of String, Uri)
            For Each img In images
                Dim u As Uri = ToUri(img.Value)
                If u IsNot Nothing Then dict(If(img.Attribute(sizeAttribute)?.Value, "")) = u
            Next
            Return dict
        End Function

        ''' <summary>
        ''' The artist of an album or track element: &lt;artist&gt;&lt;name&gt; in lists, plain &lt;artist&gt; text in searches.
        ''' </summary>
        Friend Function ArtistName(ByVal x As XElement) As String
            Dim xArtist As XElement = x.Element("artist")
            If xArtist Is Nothing Then Return Nothing
            If xArtist.Element("name") IsNot Nothing Then Return xArtist.Element("name").Value
            Return xArtist.Value
        End Function

    End Module

End Namespace
