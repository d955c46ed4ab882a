' Combo box control whose constructors run designer initialization; the container overload also
' registers the control with the given container. Painting is left to the base class.
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class ComboBoxMixed
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As IContainer)
        Me.New()
        Container.Add(Me)
    End Sub 'New
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub'New
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

    End Sub 'OnPaint
End Class
