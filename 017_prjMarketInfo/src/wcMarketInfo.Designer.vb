<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcMarketInfo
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
        Me.tcMarketInfo = New System.Windows.Forms.TabControl
        Me.tpSET = New System.Windows.Forms.TabPage
        Me.tpSET50 = New System.Windows.Forms.TabPage
        Me.tpSET100 = New System.Windows.Forms.TabPage
        Me.tpMAI = New System.Windows.Forms.TabPage
        Me.tpSETHD = New System.Windows.Forms.TabPage
        Me.tpSSET = New System.Windows.Forms.TabPage
        Me.tpSETCLMV = New System.Windows.Forms.TabPage
        Me.tpSETTHSI = New System.Windows.Forms.TabPage
        Me.tpSETWB = New System.Windows.Forms.TabPage
        Me.tpSET50FF = New System.Windows.Forms.TabPage
        Me.tpSET100FF = New System.Windows.Forms.TabPage
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.tcMarketInfo.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tcMarketInfo
        '
        Me.tcMarketInfo.Controls.Add(Me.tpSET)
        Me.tcMarketInfo.Controls.Add(Me.tpSET50)
        Me.tcMarketInfo.Controls.Add(Me.tpSET100)
        Me.tcMarketInfo.Controls.Add(Me.tpMAI)
        Me.tcMarketInfo.Controls.Add(Me.tpSETHD)
        Me.tcMarketInfo.Controls.Add(Me.tpSSET)
        Me.tcMarketInfo.Controls.Add(Me.tpSETCLMV)
        Me.tcMarketInfo.Controls.Add(Me.tpSETTHSI)
        Me.tcMarketInfo.Controls.Add(Me.tpSETWB)
        Me.tcMarketInfo.Controls.Add(Me.tpSET50FF)
        Me.tcMarketInfo.Controls.Add(Me.tpSET100FF)
        Me.tcMarketInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.tcMarketInfo.Location = New System.Drawing.Point(0, 0)
        Me.tcMarketInfo.Name = "tcMarketInfo"
        Me.tcMarketInfo.SelectedIndex = 0
        Me.tcMarketInfo.Size = New System.Drawing.Size(360, 22)
        Me.tcMarketInfo.TabIndex = 0
        '
        'tpSET
        '
        Me.tpSET.Location = New System.Drawing.Point(4, 22)
        Me.tpSET.Name = "tpSET"
        Me.tpSET.Size = New System.Drawing.Size(352, 0)
        Me.tpSET.TabIndex = 0
        Me.tpSET.Text = "SET"
        Me.tpSET.UseVisualStyleBackColor = True
        '
        'tpSET50
        '
        Me.tpSET50.Location = New System.Drawing.Point(4, 22)
        Me.tpSET50.Name = "tpSET50"
        Me.tpSET50.Size = New System.Drawing.Size(352, 0)
        Me.tpSET50.TabIndex = 1
        Me.tpSET50.Text = "SET50"
        Me.tpSET50.UseVisualStyleBackColor = True
        '
        'tpSET100
        '
        Me.tpSET100.Location = New System.Drawing.Point(4, 22)
        Me.tpSET100.Name = "tpSET100"
        Me.tpSET100.Size = New System.Drawing.Size(352, 0)
        Me.tpSET100.TabIndex = 2
        Me.tpSET100.Text = "SET100"
        Me.tpSET100.UseVisualStyleBackColor = True
        '
        'tpMAI
        '
        Me.tpMAI.Location = New System.Drawing.Point(4, 22)
        Me.tpMAI.Name = "tpMAI"
        Me.tpMAI.Size = New System.Drawing.Size(352, 0)
        Me.tpMAI.TabIndex = 3
        Me.tpMAI.Text = "MAI"
        Me.tpMAI.UseVisualStyleBackColor = True
        '
        'tpSETHD
        '
        Me.tpSETHD.Location = New System.Drawing.Point(4, 22)
        Me.tpSETHD.Name = "tpSETHD"
        Me.tpSETHD.Size = New System.Drawing.Size(352, 0)
        Me.tpSETHD.TabIndex = 4
        Me.tpSETHD.Text = "SETHD"
        Me.tpSETHD.UseVisualStyleBackColor = True
        '
        'tpSSET
        '
        Me.tpSSET.Location = New System.Drawing.Point(4, 22)
        Me.tpSSET.Name = "tpSSET"
        Me.tpSSET.Size = New System.Drawing.Size(352, 0)
        Me.tpSSET.TabIndex = 5
        Me.tpSSET.Text = "SSET"
        Me.tpSSET.UseVisualStyleBackColor = True
        '
        'tpSETCLMV
        '
        Me.tpSETCLMV.Location = New System.Drawing.Point(4, 22)
        Me.tpSETCLMV.Name = "tpSETCLMV"
        Me.tpSETCLMV.Size = New System.Drawing.Size(352, 0)
        Me.tpSETCLMV.TabIndex = 6
        Me.tpSETCLMV.Text = "SETCLMV"
        Me.tpSETCLMV.UseVisualStyleBackColor = True
        '
        'tpSETTHSI
        '
        Me.tpSETTHSI.Location = New System.Drawing.Point(4, 22)
        Me.tpSETTHSI.Name = "tpSETTHSI"
        Me.tpSETTHSI.Size = New System.Drawing.Size(352, 0)
        Me.tpSETTHSI.TabIndex = 7
        Me.tpSETTHSI.Text = "SETTHSI"
        Me.tpSETTHSI.UseVisualStyleBackColor = True
        '
        'tpSETWB
        '
        Me.tpSETWB.Location = New System.Drawing.Point(4, 22)
        Me.tpSETWB.Name = "tpSETWB"
        Me.tpSETWB.Size = New System.Drawing.Size(352, 0)
        Me.tpSETWB.TabIndex = 8
        Me.tpSETWB.Text = "SETWB"
        Me.tpSETWB.UseVisualStyleBackColor = True
        '
        'tpSET50FF
        '
        Me.tpSET50FF.Location = New System.Drawing.Point(4, 22)
        Me.tpSET50FF.Name = "tpSET50FF"
        Me.tpSET50FF.Size = New System.Drawing.Size(352, 0)
        Me.tpSET50FF.TabIndex = 9
        Me.tpSET50FF.Text = "SET50FF"
        Me.tpSET50FF.UseVisualStyleBackColor = True
        '
        'tpSET100FF
        '
        Me.tpSET100FF.Location = New System.Drawing.Point(4, 22)
        Me.tpSET100FF.Name = "tpSET100FF"
        Me.tpSET100FF.Size = New System.Drawing.Size(352, 0)
        Me.tpSET100FF.TabIndex = 10
        Me.tpSET100FF.Text = "SET100FF"
        Me.tpSET100FF.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 22)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(360, 338)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'wcMarketInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.tcMarketInfo)
        Me.Name = "wcMarketInfo"
        Me.Size = New System.Drawing.Size(360, 360)
        Me.tcMarketInfo.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tpSET As System.Windows.Forms.TabPage
    Friend WithEvents tpSET50 As System.Windows.Forms.TabPage
    Friend WithEvents tpSET100 As System.Windows.Forms.TabPage
    Friend WithEvents tpMAI As System.Windows.Forms.TabPage
    Friend WithEvents tpSETHD As System.Windows.Forms.TabPage
    Friend WithEvents tpSSET As System.Windows.Forms.TabPage
    Friend WithEvents tpSETCLMV As System.Windows.Forms.TabPage

End Class
