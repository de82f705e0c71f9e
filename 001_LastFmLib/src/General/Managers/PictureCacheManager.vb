Namespace General.Managers

    ''' <summary>
    ''' Keeps pictures in a cache folder; the folder is made when the manager is made.
    ''' </summary>
    Public Class PictureCacheManager

        Private m_folder As String

        Public Sub New(ByVal folder As String)
            m_folder = folder
            Directory.CreateDirectory(m_folder)
        End Sub

    End Class

End Namespace
