Namespace API10.SupportClasses

    ''' <summary>
    ''' A session of the radio protocol 1.0, as the handshake hands it out: 32 hex digits.
    ''' </summary>
    Public Class SessionId

        Private m_hex As String

        Public Sub New(ByVal hexString As String)
            m_hex = hexString
        End Sub

        Public ReadOnly Property HexString() As String
            Get
                Return m_hex
            End Get
        End Property

    End Class

End Namespace
