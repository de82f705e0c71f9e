Namespace API20.Types

    ''' <summary>
    ''' A web service session of a user: the session key (sk) and the user's name.
    ''' </summary>
    Public Class Session

        Private m_key As String
        Private m_username As String

        Public Sub New(ByVal key As String, ByVal username As String)
            m_key = key
            m_username = username
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return m_key
            End Get
        End Property

        Public ReadOnly Property Username() As String
            Get
                Return m_username
            End Get
        End Property

    End Class

End Namespace
