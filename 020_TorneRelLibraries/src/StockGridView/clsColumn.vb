Namespace StockGridView
    ''' <summary>
    ''' One column of a grid: its caption name and width, its data type for sorting and the sort
    ''' marker drawn in its header.
    ''' </summary>
    Public Class clsColumn
        Friend Name As String = ""
        Friend Width As Integer
        ' The alignment new cells of the column take (0 left, 1 centre, 2 right).
        Friend Align As Integer

        Private _TypeColumn As StockGridList.TypeColumnSort = StockGridList.TypeColumnSort.None
        Public Property TypeColumn() As StockGridList.TypeColumnSort
            Get
                Return Me._TypeColumn
            End Get
            Set(ByVal value As StockGridList.TypeColumnSort)
                Me._TypeColumn = value
            End Set
        End Property

        Private _DrawPolygon As Boolean
        Public Property DrawPolygon() As Boolean
            Get
                Return Me._DrawPolygon
            End Get
            Set(ByVal value As Boolean)
                Me._DrawPolygon = value
            End Set
        End Property

        Private _TypeDrawPolygon As StockGridList.TypeSort
        Public Property TypeDrawPolygon() As StockGridList.TypeSort
            Get
                Return Me._TypeDrawPolygon
            End Get
            Set(ByVal value As StockGridList.TypeSort)
                Me._TypeDrawPolygon = value
            End Set
        End Property

        Private _CanSort As Boolean = True
        Public Property CanSort() As Boolean
            Get
                Return Me._CanSort
            End Get
            Set(ByVal value As Boolean)
                Me._CanSort = value
            End Set
        End Property
    End Class
End Namespace
