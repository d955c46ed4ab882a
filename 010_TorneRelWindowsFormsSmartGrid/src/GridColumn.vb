' Represents a column header cell that places itself to the right of the columns already in the
' owner and paints as part of the header strip. The constructor reads the owner's Columns
' collection to set its position and one-based Index, and takes the header colours and font from
' the owner. Painting shifts the header only horizontally by the owner's DisplayItemRect offset,
' and resize hit-testing uses the same offset. The column also keeps a list of choice strings
' parsed from a semicolon-separated source, plus an edit flag.
Option Strict On
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Drawing2D.LinearGradientMode
Imports System.Windows.Forms
Public Class GridColumn
    Inherits GridCell
    Implements IGridCell

    Dim _Items As New List(Of GridCell) 'Collection of Cells belong to this column
    ''' <summary>
    ''' Choice strings produced by SetItemListSource; Nothing until a non-empty source is given.
    ''' </summary>
    Dim _ItemsListSource As String()
    Dim _Index As Integer
    Dim _AllowEditCellText As Boolean = False
    Public ReadOnly Property ItemListSource() As String()
        Get
            Return _ItemsListSource
        End Get
    End Property
    Public Property AllowEditCellText() As Boolean
        Get
            Return _AllowEditCellText
        End Get
        Set(ByVal Value As Boolean)
            _AllowEditCellText = Value
        End Set
    End Property
    Public Property Index() As Integer
        Get
            Return _Index
        End Get
        Set(ByVal Value As Integer)
            _Index = Value
        End Set
    End Property
    Public Property Items() As List(Of GridCell)
        Get
            Return _Items
        End Get
        Set(ByVal Value As List(Of GridCell))
            _Items = Value
        End Set
    End Property
    ''' <summary>
    ''' Placement example: with a header box at X 0 and width 40, the first column gets X 40 and
    ''' Index 1. If that column is 80 wide, the next starts at X 120 with Index 2. Y is 0 and the
    ''' height matches the header box.
    ''' </summary>
    Public Sub New(ByVal parentGridTable As GridTable, ByVal Text As String, ByVal Width As Integer)
        MyBase.New(parentGridTable)

        Dim vPrevX As Long = 0
        Dim pLastColumnIndex As Integer

        If pCtrl.Columns.Count > 0 Then
            pLastColumnIndex = pCtrl.Columns.Count - 1
            vPrevX = pCtrl.Columns(pLastColumnIndex).Rect.X + pCtrl.Columns(pLastColumnIndex).Rect.Width
            Index = pCtrl.Columns.Count + 1
        Else
            vPrevX = pCtrl.HeaderBoxRect.X + pCtrl.HeaderBoxRect.Width
            Index = 1
        End If
        Me.Rect = New Rectangle(CInt(vPrevX), 0, Width, pCtrl.HeaderBoxRect.Height)
        Me.Text = Text
        MyBase.ForeColor = pCtrl.HeaderForeColor
        MyBase.TextAlign = CellStringAlignment.Center
        MyBase.FontStyle = pCtrl.HeaderFontStyle
    End Sub
    ''' <summary>
    ''' Nothing is drawn when the owner hides the column header. Only X gets the DisplayItemRect
    ''' offset, so the header stays at the top while its horizontal position follows the cells.
    ''' </summary>
    Public Sub Paint(ByVal g As Graphics) Implements IGridCell.Paint
        If pCtrl.DisplayColumnHeader Then
            Dim x As Single = 0
            Dim y As Single = 0
            Dim leftLinePen As Pen
            Dim bgColor As SolidBrush
            Dim displayRect As Rectangle
            bgColor = New SolidBrush(Me.BackColor)
            leftLinePen = New Pen(pCtrl.GridColor)
            displayRect = New Rectangle(Rect.X + pCtrl.DisplayItemRect.X, Rect.Y, Rect.Width, Rect.Height)

            g.FillRectangle(bgColor, displayRect)

            g.SmoothingMode = SmoothingMode.AntiAlias
            g.DrawRectangle(leftLinePen, displayRect)
            pCtrl.DrawCellText(g, displayRect, Me.Text, Me.FontStyle, Me.ForeColor, Me.TextAlign, "")
            ' When the index check marks this as the last column and its right edge falls short of
            ' the control width, the strip to its right is filled with the owner's back colour.
            If Me.Index + 1 = pCtrl.Columns.Count And Me.Rect.X + Me.Rect.Width < pCtrl.Width Then
                g.FillRectangle(New SolidBrush(pCtrl.BackColor), New Rectangle(Rect.Right + 1, Rect.Y, pCtrl.Width - Rect.Right + 1, Rect.Height))
            End If

        End If
    End Sub
    'don't use it
    Public Sub MouseOver(ByVal x As Integer, ByVal y As Integer)

    End Sub
    ''' <summary>
    ''' True inside a band of 5 pixels either side of the right edge, exclusive at both ends, in
    ''' control coordinates. Example: Right 120 with DisplayItemRect.X -30 accepts x from 86 to 94.
    ''' y is compared against the unshifted header rectangle.
    ''' </summary>
    Public Function ContainColumnResizeArea(ByVal x As Integer, ByVal y As Integer) As Boolean
        If y >= Rect.Y And y <= Rect.Bottom And x > Rect.Right - 5 + pCtrl.DisplayItemRect.X And x < Rect.Right + 5 + pCtrl.DisplayItemRect.X Then
            Return True
        End If
        Return False

    End Function
    ''' <summary>
    ''' Splits on semicolons, so "a;b;c" gives three entries. An empty value leaves the current list
    ''' unchanged, and any exception is discarded.
    ''' </summary>
    Public Sub SetItemListSource(ByVal Value As String)
        Try
            If Not Value = "" Then
                _ItemsListSource = Value.Split(";"c)
            End If

        Catch ex As Exception

        End Try

    End Sub
End Class
