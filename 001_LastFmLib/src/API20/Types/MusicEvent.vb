Namespace API20.Types

    ''' <summary>
    ''' An event (concert, festival): its id, title (Name), artists with the headliner, venue and
    ''' place, start, description and attendance.
    ''' </summary>
    Public Class MusicEvent
        Inherits BaseInfo

        Private m_id As Integer
        Private m_artists As List(Of String)
        Private m_headliner As String
        Private m_venue As String
        Private m_city As String
        Private m_country As String
        ''' <summary>
        ''' Stays the default PointF, 0 for both X and Y, when the venue has no geo point element,
        ''' because the constructor only assigns it when that element is found.
        ''' </summary>
        Private m_geoPoint As PointF
        Private m_startDate As Date
        Private m_description As String
        Private m_attendance As Integer

        ''' <summary>
        ''' MyBase.New reads the shared fields first; an event element has no name, so BaseInfo
        ''' falls back to its title, which becomes Name.
        ''' </summary>
        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
            m_id = ToInt(x.<id>.Value)
            ' Gives an empty list when there is no artists element. The headliner is read
            ' separately, so it appears here only if the answer also lists it as an artist.
            m_artists = x.<artists>.<artist>.Select(Function(a) a.Value).ToList
            ' The XML axis Value gives Nothing when the element is missing, so Headliner, Venue,
            ' City, Country and Description can be Nothing.
            m_headliner = x.<artists>.<headliner>.Value
            m_venue = x.<venue>.<name>.Value
            m_city = x.<venue>.<location>.<city>.Value
            m_country = x.<venue>.<location>.<country>.Value
            Dim xPoint As XElement = x.<venue>.<location>.Elements(GeoNamespace + "point").FirstOrDefault
            ' Latitude goes to X and longitude to Y. The conversion from Double to Single keeps
            ' about seven significant digits, so 51.5073509 becomes roughly 51.50735.
            If xPoint IsNot Nothing Then m_geoPoint = New PointF(CSng(ToDouble(xPoint.Element(GeoNamespace + "lat")?.Value)), CSng(ToDouble(xPoint.Element(GeoNamespace + "long")?.Value)))
            m_startDate = ToDate(x.<startDate>.Value)
            m_description = x.<description>.Value
            m_attendance = ToInt(x.<attendance>.Value)
        End Sub

        Public ReadOnly Property Id() As Integer
            Get
                Return m_id
            End Get
        End Property

        ''' <summary>
        ''' Returns the stored list itself, so a caller's changes to it alter this event.
        ''' </summary>
        Public ReadOnly Property Artists() As List(Of String)
            Get
                Return m_artists
            End Get
        End Property

        Public ReadOnly Property Headliner() As String
            Get
                Return m_headliner
            End Get
        End Property

        ''' <summary>
        ''' The venue's name.
        ''' </summary>
        Public ReadOnly Property Venue() As String
            Get
                Return m_venue
            End Get
        End Property

        Public ReadOnly Property City() As String
            Get
                Return m_city
            End Get
        End Property

        Public ReadOnly Property Country() As String
            Get
                Return m_country
            End Get
        End Property

        ''' <summary>
        ''' The venue's place: X latitude, Y longitude.
        ''' </summary>
        Public ReadOnly Property GeoPoint() As PointF
            Get
                ' PointF is a structure, so callers get a copy, and changing it leaves the event
                ' unchanged.
                Return m_geoPoint
            End Get
        End Property

        Public ReadOnly Property StartDate() As Date
            Get
                Return m_startDate
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return m_description
            End Get
        End Property

        ''' <summary>
        ''' The number of users attending.
        ''' </summary>
        Public ReadOnly Property Attendance() As Integer
            Get
                Return m_attendance
            End Get
        End Property

    End Class

End Namespace
