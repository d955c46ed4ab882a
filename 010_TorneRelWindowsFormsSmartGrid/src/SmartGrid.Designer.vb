<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SmartGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pbWorkingArea = New System.Windows.Forms.PictureBox
        Me.VScrollbarUser = New System.Windows.Forms.VScrollBar
        Me.HScrollbarUser = New System.Windows.Forms.HScrollBar
        Me.ScrollWorker = New System.ComponentModel.BackgroundWorker
        Me.ActiveCombo = New ComboBoxMixed(Me.components)
        CType(Me.pbWorkingArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbWorkingArea
        '
        Me.pbWorkingArea.BackColor = System.Drawing.Color.White
        Me.pbWorkingArea.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbWorkingArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbWorkingArea.Location = New System.Drawing.Point(0, 0)
        Me.pbWorkingArea.Name = "pbWorkingArea"
        Me.pbWorkingArea.Size = New System.Drawing.Size(434, 277)
        Me.pbWorkingArea.TabIndex = 0
        Me.pbWorkingArea.TabStop = False
        Me.pbWorkingArea.Visible = False
        '
        'VScrollbarUser
        '
        Me.VScrollbarUser.Location = New System.Drawing.Point(119, 31)
        Me.VScrollbarUser.Name = "VScrollbarUser"
        Me.VScrollbarUser.Size = New System.Drawing.Size(14, 95)
        Me.VScrollbarUser.TabIndex = 1
        Me.VScrollbarUser.Visible = False
        '
        'HScrollbarUser
        '
        Me.HScrollbarUser.Location = New System.Drawing.Point(1, 18)
        Me.HScrollbarUser.Name = "HScrollbarUser"
        Me.HScrollbarUser.Size = New System.Drawing.Size(118, 13)
        Me.HScrollbarUser.TabIndex = 2
        Me.HScrollbarUser.Visible = False
        '
        'ScrollWorker
        '
        Me.ScrollWorker.WorkerReportsProgress = True
        Me.ScrollWorker.WorkerSupportsCancellation = True
        '
        'ActiveCombo
        '
        Me.ActiveCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ActiveCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ActiveCombo.BackColor = System.Drawing.Color.White
        Me.ActiveCombo.DropDownWidth = 100
        Me.ActiveCombo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ActiveCombo.FormattingEnabled = True
        Me.ActiveCombo.IntegralHeight = False
        Me.ActiveCombo.Location = New System.Drawing.Point(164, 10)
        Me.ActiveCombo.MaxDropDownItems = 10
        Me.ActiveCombo.Name = "ActiveCombo"
        Me.ActiveCombo.Size = New System.Drawing.Size(72, 21)
        Me.ActiveCombo.Sorted = True
        Me.ActiveCombo.TabIndex = 4
        Me.ActiveCombo.Visible = False
        '
        'SmartGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Controls.Add(Me.ActiveCombo)
        Me.Controls.Add(Me.VScrollbarUser)
        Me.Controls.Add(Me.HScrollbarUser)
        Me.Controls.Add(Me.pbWorkingArea)
        Me.Name = "SmartGrid"
        Me.Size = New System.Drawing.Size(434, 277)
        CType(Me.pbWorkingArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbWorkingArea As System.Windows.Forms.PictureBox
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents VScrollbarUser As System.Windows.Forms.VScrollBar
    Friend WithEvents HScrollbarUser As System.Windows.Forms.HScrollBar
    Friend WithEvents ScrollWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ActiveCombo As ComboBoxMixed
End Class
