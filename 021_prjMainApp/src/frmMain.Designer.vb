<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tcWidgets = New System.Windows.Forms.TabControl()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.ttColumn = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'tcWidgets
        '
        Me.tcWidgets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcWidgets.Location = New System.Drawing.Point(0, 0)
        Me.tcWidgets.Name = "tcWidgets"
        Me.tcWidgets.SelectedIndex = 0
        Me.tcWidgets.Size = New System.Drawing.Size(1000, 580)
        Me.tcWidgets.TabIndex = 0
        '
        'lstLog
        '
        Me.lstLog.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lstLog.HorizontalScrollbar = True
        Me.lstLog.Location = New System.Drawing.Point(0, 580)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(1000, 120)
        Me.lstLog.TabIndex = 1
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.KeyPreview = True
        Me.Controls.Add(Me.tcWidgets)
        Me.Controls.Add(Me.lstLog)
        Me.Name = "frmMain"
        Me.Text = "Market"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcWidgets As System.Windows.Forms.TabControl
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents ttColumn As System.Windows.Forms.ToolTip

End Class
