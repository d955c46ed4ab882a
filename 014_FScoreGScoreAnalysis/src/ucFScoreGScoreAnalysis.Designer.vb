<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFScoreGScoreAnalysis
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tscbsymbol = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.tscbscoretype = New System.Windows.Forms.ToolStripComboBox
        Me.PictureBoxFGScore = New System.Windows.Forms.PictureBox
        Me.lblRemark = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PictureBoxFGScore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tscbsymbol, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.tscbscoretype})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(400, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tscbsymbol
        '
        Me.tscbsymbol.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tscbsymbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbsymbol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tscbsymbol.Name = "tscbsymbol"
        Me.tscbsymbol.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(65, 22)
        Me.ToolStripLabel1.Text = "Score Type"
        '
        'tscbscoretype
        '
        Me.tscbscoretype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbscoretype.Name = "tscbscoretype"
        Me.tscbscoretype.Size = New System.Drawing.Size(121, 25)
        '
        'PictureBoxFGScore
        '
        Me.PictureBoxFGScore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxFGScore.Location = New System.Drawing.Point(0, 25)
        Me.PictureBoxFGScore.Name = "PictureBoxFGScore"
        Me.PictureBoxFGScore.Size = New System.Drawing.Size(400, 405)
        Me.PictureBoxFGScore.TabIndex = 1
        Me.PictureBoxFGScore.TabStop = False
        '
        'lblRemark
        '
        Me.lblRemark.AutoSize = True
        Me.lblRemark.Location = New System.Drawing.Point(3, 371)
        Me.lblRemark.Name = "lblRemark"
        Me.lblRemark.Size = New System.Drawing.Size(180, 13)
        Me.lblRemark.TabIndex = 2
        Me.lblRemark.Tag = "** Remark : Referred Lastest Quarter [{0}]"
        Me.lblRemark.Text = "** Remark : Referred Lastest Quarter"
        Me.lblRemark.Visible = False
        '
        'Timer1
        '
        '
        'ucFScoreGScoreAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblRemark)
        Me.Controls.Add(Me.PictureBoxFGScore)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ucFScoreGScoreAnalysis"
        Me.Size = New System.Drawing.Size(400, 430)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PictureBoxFGScore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tscbsymbol As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tscbscoretype As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents PictureBoxFGScore As System.Windows.Forms.PictureBox
    Friend WithEvents lblRemark As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
