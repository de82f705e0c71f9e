Namespace API20.Types

    ''' <summary>
    ''' One page of a longer list: the items with the page, the items per page, the number of pages
    ''' and of all items, from the list element's attributes (page, perPage, totalPages, total) or, in
    ''' a search, from its opensearch elements.
    ''' </summary>
    Public Class PagedList(Of T)
        Inherits List(Of T)

        Private m_page As Integer
        Private m_perPage As Integer
        Private m_totalPages As Integer
        Private m_total As Integer

        Public Sub New(ByVal x As XElement, ByVal items As IEnumerable(Of XElement), ByVal read As Func(Of XElement, T))
            MyBase.New(items.Select(read))
            Dim xTotal As XElement = x.Element(OpenSearchNamespace + "totalResults")
            If xTotal IsNot Nothing Then
                m_total = ToInt(xTotal.Value)
                m_perPage = ToInt(x.Element(OpenSearchNamespace + "itemsPerPage")?.Value)
                m_page = ToInt(x.Element(OpenSearchNamespace + "Query")?.@startPage)
                If m_perPage > 0 Then m_totalPages = (m_total + m_perPage - 1) \ m_perPage
            Else
                m_page = ToInt(x.@page)
                m_perPage = ToInt(x.@perPage)
                m_totalPages = ToInt(If(x.@totalPages, x.@totalpages))
                m_total = ToInt(x.@total)
            End If
        End Sub

        ''' <summary>
        ''' The number of this page, 1 first.
        ''' </summary>
        Public ReadOnly Property Page() As Integer
            Get
                Return m_page
            End Get
        End Property

        Public ReadOnly Property PerPage() As Integer
            Get
                Return m_perPage
            End Get
        End Property

        Public ReadOnly Property TotalPages() As Integer
            Get
                Return m_totalPages
            End Get
        End Property

        ''' <summary>
        ''' The number of items on all pages.
        ''' </summary>
        Public ReadOnly Property Total() As Integer
            Get
                Return m_total
            End Get
        End Property

    End Class

End Namespace
