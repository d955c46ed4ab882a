' Defines a single grid cell that holds text, colours, font, alignment and border settings, and
' paints itself through its owning GridTable. A new cell copies its font, colours and grid colour
' from that owner. PaintCell shifts the cell's stored rectangle by the owner's DisplayItemRect
' offset, then fills the background, draws the border and writes the text using the owner's
' drawing helpers. An anchor cell records merges as row and column merge distances, which widen
' its painted rectangle over neighbouring cells found through the owner's Rows collection. Cells
' flagged Merged are not painted. Row and column indexes are one-based.
Option Strict On
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Drawing2D.LinearGradientMode
Imports System.Windows.Forms
''' <summary>
''' Base type for data cells and for the GridRow and GridColumn headers, which reuse its rectangle,
''' text and style members.
''' </summary>
Public Class GridCell

    'Cell的排列格式
    Public Enum CellStringAlignment
        Left = 0
        Center = 1
        Right = 2
    End Enum
    ''' <summary>
    ''' Position and size in grid coordinates. The owner's DisplayItemRect offset is added only at
    ''' paint time.
    ''' </summary>
    Private _Rect As Rectangle
    Private _Text As String
    ''' <summary>
    ''' One-based: PaintCell subtracts one from these indexes to look up the owner's Rows and Items
    ''' lists.
    ''' </summary>
    Private _RowIndex As Long
    Private _ColumnIndex As Long
    Private _Font As Font
    Private _ForeColor As Color
    Private _BackColor As Color
    Private _BorderColor As Color
    Private _Border As Boolean
    Private _CellFormat As String
    Private _TextAlign As CellStringAlignment
    Private _BorderModified As Boolean
    ''' <summary>
    ''' Number of extra rows, and in the next field extra columns, that this anchor cell spans
    ''' beyond itself; zero means no merge in that direction.
    ''' </summary>
    Private _RowMergeDistance As Integer
    Private _ColumnMergeDistance As Integer
    Private _Merged As Boolean = False
    ''' <summary>
    ''' Owning grid, which supplies the default styles, the paint offset, row lookups and the shared
    ''' drawing helpers.
    ''' </summary>
    Private _pCtrl As GridTable
#Region "Cell Properties"
    Public Property TextAlign() As CellStringAlignment
        Get
            Return _TextAlign
        End Get
        Set(ByVal Value As CellStringAlignment)
            _TextAlign = Value
        End Set
    End Property
    Public Property CellFormat() As String
        Get
            Return _CellFormat
        End Get
        Set(ByVal Value As String)
            _CellFormat = Value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal Color As Color)
            _BorderColor = Color
        End Set
    End Property
    Public Property Border() As Boolean
        Get
            Return _Border
        End Get
        Set(ByVal Display As Boolean)
            _Border = Display
        End Set
    End Property
    Public Property BorderModified() As Boolean
        Get
            Return _BorderModified
        End Get
        Set(ByVal Value As Boolean)
            _BorderModified = Value
        End Set
    End Property
    Public Property BackColor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Color As Color)
            _BackColor = Color
        End Set
    End Property
    Public Property ForeColor() As Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal Color As Color)
            _ForeColor = Color
        End Set
    End Property

    Public Property FontStyle() As Font
        Get
            Return _Font
        End Get
        Set(ByVal Font As Font)
            _Font = Font
        End Set
    End Property
    Public Property ColumnIndex() As Long
        Get
            Return _ColumnIndex
        End Get
        Set(ByVal Value As Long)
            _ColumnIndex = Value
        End Set
    End Property
    Public Property RowIndex() As Long
        Get
            Return _RowIndex
        End Get
        Set(ByVal Value As Long)
            _RowIndex = Value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            _Text = Value
        End Set
    End Property
    Public Property Rect() As Rectangle
        Get
            Return _Rect
        End Get
        Set(ByVal Value As Rectangle)
            _Rect = Value
        End Set
    End Property
    Public Property pCtrl() As GridTable
        Get
            Return _pCtrl
        End Get
        Set(ByVal Value As GridTable)
            _pCtrl = Value
        End Set
    End Property
Public Property ColumnMergeDistance() As Integer
Get
          Return _ColumnMergeDistance
End Get
Set(ByVal Value As Integer)
 _ColumnMergeDistance = Value
 End Set
End Property
Public Property RowMergeDistance() As Integer
    Get
        Return _RowMergeDistance
    End Get
    Set(ByVal Value As Integer)
        _RowMergeDistance = Value
    End Set
End Property
#End Region


  ''' <summary>
  ''' A cell that anchors a merge, with either distance above zero, cannot be flagged Merged:
  ''' setting True on it stores False. This keeps an anchor from being skipped in PaintCell.
  ''' </summary>
  Public Property Merged() As Boolean
      Get
          Return _Merged
      End Get
      Set(ByVal Value As Boolean)
          If RowMergeDistance = 0 And ColumnMergeDistance = 0 Then
              _Merged = Value
          Else
              _Merged = False
          End If
      End Set
  End Property
#Region "Methods"
    ''' <summary>
    ''' Each cell starts with the owner's font, fore colour, back colour and grid colour (used as
    ''' the border colour), right-aligned text and a visible border. The owner must not be Nothing
    ''' because its properties are read at once.
    ''' </summary>
    Public Sub New(ByVal parentGridTable As GridTable)
        pCtrl = parentGridTable
        Me.FontStyle = pCtrl.FontStyle
        Me.ForeColor = pCtrl.ForeColor
        Me.TextAlign = CellStringAlignment.Right
        Me.BackColor = pCtrl.BackColor
        Me.Border = True
        Me.BorderColor = pCtrl.GridColor
    End Sub
    ''' <summary>
    ''' Cells covered by a merge draw nothing. Otherwise the cell is filled, then bordered if
    ''' enabled, then given its text, so the border and text sit on top of the fill.
    ''' </summary>
    Public Sub PaintCell(ByVal g As Graphics)
        If Not Merged Then
            Dim bgColor As SolidBrush
            'set the background of cell
            If pCtrl.ActiveRow IsNot Nothing AndAlso pCtrl.AllowFullRowSelect AndAlso pCtrl.ActiveRow.Index = RowIndex Then
                bgColor = New SolidBrush(pCtrl.FullRowSelectColor)
            Else
                bgColor = New SolidBrush(Me.BackColor)
            End If

            Dim displayCellRect As Rectangle
            ' Anchor cells stretch to the far edge of the last cell they span. Example: RowIndex 2
            ' with RowMergeDistance 2 reads Rows(3), the row numbered 4, in the same column. If
            ' Rect.Y is 40 and that cell's Bottom is 100, the painted height is 60.
            If RowMergeDistance > 0 Or ColumnMergeDistance > 0 Then
                Dim NewW, NewH As Integer
                NewW = 0
                NewH = 0
                If RowMergeDistance > 0 Then
                    Dim mergedCellRect As Rectangle = pCtrl.Rows(CInt(RowIndex + RowMergeDistance - 1)).Items(CInt(ColumnIndex - 1)).Rect
                    NewH = mergedCellRect.Bottom - Rect.Y
                Else
                    NewH = Rect.Height
                End If
                ' Width is found the same way along this row: the right edge of the cell
                ' ColumnMergeDistance columns further on, minus this cell's X.
                If ColumnMergeDistance > 0 Then
                    NewW = pCtrl.Rows(CInt(RowIndex - 1)).Items(CInt(ColumnIndex + ColumnMergeDistance - 1)).Rect.Right - Rect.X
                Else
                    NewW = Rect.Width
                End If
                ' Adds the owner's DisplayItemRect offset to map grid coordinates to control
                ' coordinates, while keeping the merged size.
                displayCellRect = New Rectangle(Rect.X + pCtrl.DisplayItemRect.X, Rect.Y + pCtrl.DisplayItemRect.Y, NewW, NewH)
            Else
                displayCellRect = New Rectangle(Rect.X + pCtrl.DisplayItemRect.X, Rect.Y + pCtrl.DisplayItemRect.Y, Rect.Width, Rect.Height)
            End If
            g.FillRectangle(bgColor, displayCellRect)
            ' A new brush is created on every paint, so it is released right after the fill.
            bgColor.Dispose()
            If Border Then
                pCtrl.DrawCellBorder(g, displayCellRect, Me.BorderColor, Me.BorderModified)
            End If
            pCtrl.DrawCellText(g, displayCellRect, Me.Text, Me.FontStyle, Me.ForeColor, Me.TextAlign, Me.CellFormat)
            If Me Is pCtrl.ActiveCell Then
            End If
        End If
    End Sub
#End Region
End Class
