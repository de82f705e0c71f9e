Imports System.Security.Cryptography

Namespace API20.Types

    ''' <summary>
    ''' The md5 hash of a text (UTF-8) as 32 lower-case hex digits, e.g. of a user's password.
    ''' </summary>
    Public Class MD5Hash

        Private m_hash As String

        Public Sub New(ByVal text As String)
            Using md5 As MD5 = MD5.Create
                m_hash = String.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(text)).Select(Function(b) b.ToString("x2")))
            End Using
        End Sub

        Public Overrides Function ToString() As String
            Return m_hash
        End Function

    End Class

End Namespace
