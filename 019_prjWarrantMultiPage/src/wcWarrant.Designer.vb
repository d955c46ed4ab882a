<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcWarrant
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Me.components IsNot Nothing Then
            Me.components.Dispose()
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
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBox_AutoComplete = New System.Windows.Forms.ComboBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.TextBox_RiskFreeRate = New System.Windows.Forms.TextBox()
        Me.TextBox_Dividend = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(860, 689)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ComboBox_AutoComplete
        '
        Me.ComboBox_AutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_AutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_AutoComplete.FormattingEnabled = True
        Me.ComboBox_AutoComplete.Location = New System.Drawing.Point(60, 93)
        Me.ComboBox_AutoComplete.Name = "ComboBox_AutoComplete"
        Me.ComboBox_AutoComplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_AutoComplete.Sorted = True
        Me.ComboBox_AutoComplete.TabIndex = 5
        Me.ComboBox_AutoComplete.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(202, 93)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox1.TabIndex = 8
        Me.ComboBox1.Visible = False
        '
        'TextBox_RiskFreeRate
        '
        Me.TextBox_RiskFreeRate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox_RiskFreeRate.Location = New System.Drawing.Point(60, 186)
        Me.TextBox_RiskFreeRate.Name = "TextBox_RiskFreeRate"
        Me.TextBox_RiskFreeRate.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_RiskFreeRate.TabIndex = 7
        Me.TextBox_RiskFreeRate.Visible = False
        '
        'TextBox_Dividend
        '
        Me.TextBox_Dividend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox_Dividend.Location = New System.Drawing.Point(60, 140)
        Me.TextBox_Dividend.Name = "TextBox_Dividend"
        Me.TextBox_Dividend.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_Dividend.TabIndex = 6
        Me.TextBox_Dividend.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 300
        '
        'wcWarrant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboBox_AutoComplete)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.TextBox_RiskFreeRate)
        Me.Controls.Add(Me.TextBox_Dividend)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcWarrant"
        Me.Size = New System.Drawing.Size(860, 689)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_RiskFreeRate As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_Dividend As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
