Namespace API20.Types

    ''' <summary>
    ''' A Last.fm user as lists of users give it: name, real name, url and images.
    ''' </summary>
    Public Class UserInfo
        Inherits BaseInfo

        Private m_realName As String

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
            m_realName = x.<realname>.Value
        End Sub

        Public ReadOnly Property RealName() As String
            Get
                Return m_realName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A top fan of an artist or track; Count is the fan's weight (plays).
    ''' </summary>
    Public Class TopFan
        Inherits UserInfo

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
        End Sub

    End Class

    ''' <summary>
    ''' A page of a group's members (group.getMembers).
    ''' </summary>
    Public Class GroupMemberList
        Inherits PagedList(Of UserInfo)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x, x.<user>, Function(u) New UserInfo(u))
        End Sub

    End Class

End Namespace
