Namespace API20.Base

    ''' <summary>
    ''' A call that changes data for the session's user: signed, with the session key, sent as POST.
    ''' Result is what read takes from the answer's element.
    ''' </summary>
    Public MustInherit Class BaseWriteRequest(Of T)
        Inherits NamedRequest(Of T)

        Protected Sub New(ByVal method As String, ByVal read As Func(Of XElement, T))
            MyBase.New(method, read)
        End Sub

        Protected Overrides ReadOnly Property RequiresSession As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides ReadOnly Property IsWriteRequest As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A write call whose Result is True when the service answered ok.
    ''' </summary>
    Public MustInherit Class BaseWriteRequest
        Inherits BaseWriteRequest(Of Boolean)

        ''' <summary>
        ''' For a subclass that overrides MethodName.
        ''' </summary>
        Protected Sub New()
            Me.New(Nothing)
        End Sub

        ''' <summary>
        ''' A write call of the method named, e.g. "artist.addTags".
        ''' </summary>
        Protected Sub New(ByVal method As String)
            MyBase.New(method, Function(x) True)
        End Sub

        ''' <summary>
        ''' Adds a list parameter (tags, recipients) as comma separated text; Nothing is left out.
        ''' </summary>
        Protected Sub AddListParam(ByVal name As String, ByVal values As IEnumerable(Of String))
            If values IsNot Nothing Then AddParam(name, String.Join(",", values))
        End Sub

    End Class

End Namespace
