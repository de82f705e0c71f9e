Namespace API20.Types

    ''' <summary>
    ''' A tuned radio station (radio.tune): its kind, name and web page.
    ''' </summary>
    Public Class RadioStation
        Inherits API10.TypeClasses.Station

        Private m_type As String

        Public Sub New(ByVal type As String, ByVal name As String, ByVal url As String)
            MyBase.New(name, url)
            m_type = type
        End Sub

        ''' <summary>
        ''' The kind of station, e.g. "artist" or "tag".
        ''' </summary>
        Public ReadOnly Property Type() As String
            Get
                Return m_type
            End Get
        End Property

    End Class

End Namespace
