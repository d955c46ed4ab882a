<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcIndustryIndex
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.tcMarket = New System.Windows.Forms.TabControl
        Me.tpSET = New System.Windows.Forms.TabPage
        Me.Button3 = New System.Windows.Forms.Button
        Me.tpMAI = New System.Windows.Forms.TabPage
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcMarket.SuspendLayout()
        Me.tpSET.SuspendLayout()
        Me.tpMAI.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(847, 487)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = False
        Me.ToolTip1.AutomaticDelay = 1000
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.BackColor = System.Drawing.Color.White
        Me.ToolTip1.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Info guide"
        Me.ToolTip1.UseAnimation = False
        Me.ToolTip1.UseFading = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(847, 487)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'tcMarket
        '
        Me.tcMarket.Controls.Add(Me.tpSET)
        Me.tcMarket.Controls.Add(Me.tpMAI)
        Me.tcMarket.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMarket.Location = New System.Drawing.Point(0, 0)
        Me.tcMarket.Name = "tcMarket"
        Me.tcMarket.SelectedIndex = 0
        Me.tcMarket.Size = New System.Drawing.Size(861, 519)
        Me.tcMarket.TabIndex = 2
        '
        'tpSET
        '
        Me.tpSET.Controls.Add(Me.Button3)
        Me.tpSET.Controls.Add(Me.PictureBox1)
        Me.tpSET.Location = New System.Drawing.Point(4, 22)
        Me.tpSET.Name = "tpSET"
        Me.tpSET.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSET.Size = New System.Drawing.Size(853, 493)
        Me.tpSET.TabIndex = 0
        Me.tpSET.Text = "SET"
        Me.tpSET.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(132, 382)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "IVV"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'tpMAI
        '
        Me.tpMAI.Controls.Add(Me.Button2)
        Me.tpMAI.Controls.Add(Me.Button1)
        Me.tpMAI.Controls.Add(Me.PictureBox2)
        Me.tpMAI.Location = New System.Drawing.Point(4, 22)
        Me.tpMAI.Name = "tpMAI"
        Me.tpMAI.Padding = New System.Windows.Forms.Padding(3)
        Me.tpMAI.Size = New System.Drawing.Size(853, 493)
        Me.tpMAI.TabIndex = 1
        Me.tpMAI.Text = "MAI"
        Me.tpMAI.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(222, 382)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "IVM"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(140, 382)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "IM"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.tcMarket)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(861, 519)
        Me.Panel1.TabIndex = 3
        '
        'wcIndustryIndex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "wcIndustryIndex"
        Me.Size = New System.Drawing.Size(861, 519)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcMarket.ResumeLayout(False)
        Me.tpSET.ResumeLayout(False)
        Me.tpMAI.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents tcMarket As System.Windows.Forms.TabControl
    Friend WithEvents tpSET As System.Windows.Forms.TabPage
    Friend WithEvents tpMAI As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button

End Class
