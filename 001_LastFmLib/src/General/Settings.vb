Imports System.Text
Imports LastFmLib.General.Managers
Imports System.IO

Namespace General
''' <summary>
''' This class contains various settings for the library
''' </summary>
''' <remarks></remarks>
Public MustInherit Class Settings

    Private Shared m_baseHost As Uri = New Uri("http://ws.audioscrobbler.com/")
    Private Shared m_langCode As String = "en"
    ''' <summary>
    ''' This is the parent folder of the all-users application data folder, with a trailing
    ''' backslash.
    ''' </summary>
    Private Shared m_defaultCacheDirectory As String = Directory.GetParent(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData).FullName & "\"
    ''' <summary>
    ''' On .NET Framework, Encoding.Default is the system's ANSI code page.
    ''' </summary>
    Private Shared m_defaultEncoding As System.Text.Encoding = System.Text.Encoding.Default
    ''' <summary>
    ''' 20000 milliseconds is 20 seconds.
    ''' </summary>
    Private Shared m_timeout As Integer = 20000
    ''' <summary>
    ''' Shared fields initialize in text order, so this line must stay below the cache directory
    ''' field or it would read Nothing. Setting DefaultCacheDirectory later does not move this
    ''' manager's folder.
    ''' </summary>
    Private Shared m_pictureCacheManager As New PictureCacheManager(DefaultCacheDirectory & "\picturecache")
    Private Shared m_userAgent As String = My.Application.Info.ProductName & "/" & My.Application.Info.Version.ToString

    ''' <summary>
    ''' Gets or sets the base host for the webrequests.
    ''' Should be in the form of "http://ws.audioscrobbler.com/". (End with a slash): The actual use is "http://ws.audioscroobler.com/2.0/"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Property BaseHost() As Uri
        Get
            Return m_baseHost
        End Get
        Set(ByVal value As Uri)
            m_baseHost = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the default language ISO code for the requests
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Property DefaultLangCode() As String
        Get
            Return m_langCode
        End Get
        Set(ByVal value As String)
            m_langCode = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the default encoding for the requests.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Property DefaultEncoding() As System.Text.Encoding
        Get
            Return m_defaultEncoding
        End Get
        Set(ByVal value As System.Text.Encoding)
            m_defaultEncoding = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the default cachedir. On every cache manager the manager will create a subdirectory from this directory
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Property DefaultCacheDirectory() As String
        Get
            Return m_defaultCacheDirectory
        End Get
        Set(ByVal value As String)
            ' A missing folder or Nothing throws DirectoryNotFoundException, because
            ' Directory.Exists returns False for both.
            If Directory.Exists(value) Then
                ' Exactly one trailing backslash is ensured: "C:\cache" and "C:\cache\" both
                ' become "C:\cache\".
                m_defaultCacheDirectory = value & If(value.EndsWith("\"), "", "\")
            Else
                Throw New System.IO.DirectoryNotFoundException
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or seets the default request timeout in milliseconds.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Property DefaultRequestTimeout() As Integer
        Get
            Return m_timeout
        End Get
        Set(ByVal value As Integer)
            ' The value is stored without a range check.
            m_timeout = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the global picturemanager
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Property PictureCacheManager() As PictureCacheManager
        Get
            Return m_pictureCacheManager
        End Get
        Set(ByVal value As PictureCacheManager)
            m_pictureCacheManager = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the user agent for our library
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Property UserAgent() As String
        Get
            Return m_userAgent
        End Get
        Set(ByVal value As String)
            m_userAgent = value
        End Set
    End Property

End Class
End Namespace
