Namespace API10.TypeClasses

    ''' <summary>
    ''' The track the radio streams to a session now.
    ''' </summary>
    Public Class MetaData

        Private m_artist As String
        Private m_track As String
        Private m_album As String
        ''' <summary>
        ''' Whole seconds, e.g. trackduration=215 gives 215; 0 when the answer had no number there.
        ''' </summary>
        Private m_duration As Integer

        ''' <summary>
        ''' Keeps the values as given; RadioMetaDataRequest passes the key=value fields of np.php,
        ''' each "" when the answer lacked it, and the duration through Val, so a missing or
        ''' non-numeric trackduration arrives as 0.
        ''' </summary>
        Public Sub New(ByVal artist As String, ByVal track As String, ByVal album As String, ByVal duration As Integer)
            m_artist = artist
            m_track = track
            m_album = album
            m_duration = duration
        End Sub

        Public ReadOnly Property Artist() As String
            Get
                Return m_artist
            End Get
        End Property

        Public ReadOnly Property Track() As String
            Get
                Return m_track
            End Get
        End Property

        Public ReadOnly Property Album() As String
            Get
                Return m_album
            End Get
        End Property

        ''' <summary>
        ''' Seconds.
        ''' </summary>
        Public ReadOnly Property Duration() As Integer
            Get
                Return m_duration
            End Get
        End Property

    End Class

End Namespace
