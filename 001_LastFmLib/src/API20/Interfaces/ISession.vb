Namespace API20.Interfaces

    ''' <summary>
    ''' Something that holds the auth data of an application.
    ''' </summary>
    Public Interface IAuthData
        Property AuthData As Types.AuthData
    End Interface

    ''' <summary>
    ''' Something that gets a session for an application, showing the application's logo.
    ''' </summary>
    Public Interface ISession
        Inherits IAuthData
        Property Session As Types.Session
        Property ApplicationLogo As System.Drawing.Bitmap
    End Interface

End Namespace
