<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcForecast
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.BtPrevious = New System.Windows.Forms.Button
        Me.BtNext = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.ComboBox_AutoComplete = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(581, 487)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'BtPrevious
        '
        Me.BtPrevious.BackColor = System.Drawing.Color.Pink
        Me.BtPrevious.Enabled = False
        Me.BtPrevious.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtPrevious.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.BtPrevious.Location = New System.Drawing.Point(213, 48)
        Me.BtPrevious.Name = "BtPrevious"
        Me.BtPrevious.Size = New System.Drawing.Size(20, 20)
        Me.BtPrevious.TabIndex = 1
        Me.BtPrevious.Text = "<"
        Me.BtPrevious.UseCompatibleTextRendering = True
        Me.BtPrevious.UseVisualStyleBackColor = False
        '
        'BtNext
        '
        Me.BtNext.BackColor = System.Drawing.Color.Pink
        Me.BtNext.Enabled = False
        Me.BtNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.BtNext.Location = New System.Drawing.Point(288, 48)
        Me.BtNext.Name = "BtNext"
        Me.BtNext.Size = New System.Drawing.Size(20, 20)
        Me.BtNext.TabIndex = 2
        Me.BtNext.Text = ">"
        Me.BtNext.UseCompatibleTextRendering = True
        Me.BtNext.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Black
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(33, 109)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 37)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Detail"
        Me.GroupBox1.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(26, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'Timer3
        '
        Me.Timer3.Interval = 1000
        '
        'Timer4
        '
        Me.Timer4.Interval = 1000
        '
        'ComboBox_AutoComplete
        '
        Me.ComboBox_AutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_AutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_AutoComplete.FormattingEnabled = True
        Me.ComboBox_AutoComplete.Location = New System.Drawing.Point(402, 200)
        Me.ComboBox_AutoComplete.Name = "ComboBox_AutoComplete"
        Me.ComboBox_AutoComplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_AutoComplete.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(33, 448)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "DataInNew"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'wcForecast
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComboBox_AutoComplete)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtNext)
        Me.Controls.Add(Me.BtPrevious)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcForecast"
        Me.Size = New System.Drawing.Size(581, 487)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents BtPrevious As System.Windows.Forms.Button
    Friend WithEvents BtNext As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
