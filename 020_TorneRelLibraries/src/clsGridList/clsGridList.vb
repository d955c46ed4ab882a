Namespace Global.clsGridList
    ''' <summary>
    ''' Horizontal alignment, text centred vertically.
    ''' </summary>
    Public Enum TextAlign
        Left = 0
        LeftAlign = 0
        TextAlignLefts = 0
        Center = 1
        CenterAlign = 1
        Right = 2
        RightAlign = 2
        TextAlignRight = 2
    End Enum

    ''' <summary>
    ''' A table the host paints: its Paint handler calls DrawColumns and DrawRows, its MouseMove
    ''' handler OnMouseOver. Several grids share one PictureBox, placed by TopPos and LeftPos. Rows and
    ''' columns count from 1.
    ''' </summary>
    Public Class clsGridList
        Inherits TorneRel.Libraries.StockGridView.GridListBase

        Private _gDC As Graphics
        ''' <summary>
        ''' The host's drawing surface.
        ''' </summary>
        Public Property gDC() As Graphics
            Get
                Return Me._gDC
            End Get
            Set(ByVal value As Graphics)
                Me._gDC = value
            End Set
        End Property

        ''' <summary>
        ''' The total width of the columns.
        ''' </summary>
        Public ReadOnly Property Width() As Integer
            Get
                Return Me.ColLeft(Me.m_Columns.Count) - Me.LeftPos
            End Get
        End Property

        Public Property TextAlignMatrix(ByVal Row As Integer, ByVal Col As Integer) As TextAlign
            Get
                Return Me.AlignMatrix(Row, Col)
            End Get
            Set(ByVal value As TextAlign)
                Me.AlignMatrix(Row, Col) = value
            End Set
        End Property

        ''' <summary>
        ''' The number of following rows joined to the cell.
        ''' </summary>
        Public Property MergeRowMatrix(ByVal Row As Integer, ByVal Col As Integer) As Integer
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell Is Nothing Then Return 0
                Return cell.MergeRow
            End Get
            Set(ByVal value As Integer)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.MergeRow = value
            End Set
        End Property

        Public Sub DrawColumns(ByVal g As Graphics)
            Me.PaintRows(g, True)
        End Sub

        Public Sub DrawRows(ByVal g As Graphics)
            Me.PaintRows(g, False)
        End Sub

        ''' <summary>
        ''' Raises MouseOver when (x, y) is on a cell and MouseLeave for the cell left before.
        ''' </summary>
        Public Sub OnMouseOver(ByVal x As Integer, ByVal y As Integer)
            Me.TrackMouse(x, y)
        End Sub
    End Class
End Namespace
