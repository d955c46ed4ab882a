''' <summary>
''' The pages of the control: each page is a ListOfWarrant shown as the grid's columns. ActivePage is the page on
''' screen and ActiveWarrant the warrant (column) being edited or loaded; it is Nothing until one is chosen.
''' </summary>
Public Class PagesCollection
    Private _ListOfWarrants As New List(Of ListOfWarrant)
    Private _ActivePage As ListOfWarrant
    Private _ActiveWarrant As Warrant

    Public ReadOnly Property ListOfWarrants() As List(Of ListOfWarrant)
        Get
            Return _ListOfWarrants
        End Get
    End Property

    Public Property ActivePage() As ListOfWarrant
        Get
            Return _ActivePage
        End Get
        Set(ByVal Value As ListOfWarrant)
            _ActivePage = Value
        End Set
    End Property

    Public Property ActiveWarrant() As Warrant
        Get
            Return _ActiveWarrant
        End Get
        Set(ByVal Value As Warrant)
            _ActiveWarrant = Value
        End Set
    End Property
End Class
