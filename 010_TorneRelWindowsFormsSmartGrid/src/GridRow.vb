' Represents a row header cell that also owns the row's cells, stacking itself directly below the
' rows already in the owner. Painting draws every cell in the row first. Then, when the owner
' shows row headers, it draws the header box at the left edge, shifted only vertically by
' DisplayItemRect. ContainCell maps a control point back to grid coordinates by removing that
' offset, then finds which of the row's cells holds it.
Option Strict On
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Drawing2D.LinearGradientMode
Imports System.Windows.Forms

Public Class GridRow
    Inherits GridCell
    Implements IGridCell
    Dim _Items As New List(Of GridCell)
    Dim _Index As Integer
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
    ''' Example: with a header box at Y 0 and height 25, the first row gets Y 25 and Index 1, and
    ''' the next row starts at that row's Bottom. Width and height come from the owner's header
    ''' width and height, and the text is the one-based row number.
    ''' </summary>
    Public Sub New(ByVal parentGridTable As GridTable)
        MyBase.New(parentGridTable)
        Dim vPrevY As Long = 0
        Dim pLastRowIndex As Integer

        If pCtrl.Rows.Count > 0 Then
            pLastRowIndex = pCtrl.Rows.Count - 1
            Index = pCtrl.Rows.Count + 1
            vPrevY = pCtrl.Rows(pLastRowIndex).Rect.Bottom
        Else
            Index = 1
            vPrevY = pCtrl.HeaderBoxRect.Y + pCtrl.HeaderBoxRect.Height
        End If
        Me.Rect = New Rectangle(0, CInt(vPrevY), CInt(pCtrl.GetHeaderWidth), CInt(pCtrl.GetHeaderHeight))
        Me.Text = CStr(Index)
        MyBase.ForeColor = pCtrl.HeaderForeColor
        MyBase.TextAlign = CellStringAlignment.Right
        MyBase.FontStyle = pCtrl.HeaderFontStyle
    End Sub
    Public Sub Paint(ByVal g As Graphics) Implements IGridCell.Paint
        Dim x As Single = 0
        Dim y As Single = 0
        ' Cells are drawn before the header, so the header box ends up on top of any cell that
        ' overlaps the left edge.
        For Each rowCell As GridCell In Me.Items
            rowCell.PaintCell(g)
        Next
        If pCtrl.DisplayRowHeader Then
            Dim bgColor As SolidBrush
            Dim leftLinePen As Pen
            Dim displayRect As Rectangle
            bgColor = New SolidBrush(pCtrl.HeaderBackColor)
            leftLinePen = New Pen(pCtrl.GridColor)
            ' Only Y is shifted, which keeps the header at the left while its vertical position
            ' follows the cells.
            displayRect = New Rectangle(Rect.X, Rect.Y + pCtrl.DisplayItemRect.Y, Rect.Width, Rect.Height)
            g.FillRectangle(bgColor, displayRect)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.DrawRectangle(leftLinePen, displayRect)
            pCtrl.DrawCellText(g, displayRect, Me.Text, Me.FontStyle, Me.ForeColor, Me.TextAlign, "")
            bgColor.Dispose()
            leftLinePen.Dispose()

        End If
    End Sub
    ''' <summary>
    ''' Subtracts the paint offset to turn control coordinates into grid coordinates. Returns the
    ''' first cell whose rectangle contains the point, or Nothing when none does.
    ''' </summary>
    Public Function ContainCell(ByVal x As Integer, ByVal y As Integer) As GridCell
        Dim containedCell As GridCell = Nothing
        For Each cell As GridCell In Me.Items
            If cell.Rect.Contains(x - pCtrl.DisplayItemRect.X, y - pCtrl.DisplayItemRect.Y) Then
                containedCell = cell
                Exit For
            End If
        Next
        Return containedCell
    End Function

End Class
