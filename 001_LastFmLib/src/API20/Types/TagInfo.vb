Namespace API20.Types

    ''' <summary>
    ''' A tag: its name and url, and its count where the answer gives one.
    ''' </summary>
    Public Class TagInfo
        Inherits BaseInfo

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
        End Sub

    End Class

End Namespace
