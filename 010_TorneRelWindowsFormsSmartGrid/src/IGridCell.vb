' Defines a contract for grid cells that draw themselves onto a caller-supplied Graphics surface.
Imports System.Drawing
Imports System.Windows.Forms

Public Interface IGridCell
    Sub Paint(ByVal g As System.Drawing.Graphics)
End Interface
