<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFundamentalStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFundamentalStatus))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.lblDPS = New System.Windows.Forms.Label()
        Me.lblTitleDPS = New System.Windows.Forms.Label()
        Me.lblPBV = New System.Windows.Forms.Label()
        Me.lblTitlePBV = New System.Windows.Forms.Label()
        Me.lblPE = New System.Windows.Forms.Label()
        Me.lblTitlePE = New System.Windows.Forms.Label()
        Me.lblLast = New System.Windows.Forms.Label()
        Me.lblTitleLast = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.PicSymbol = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblCompanyInfo = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.plStatusMode3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.plGagueMode3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.plStatusMode2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.plGagueMode2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.plStatusMode1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.plGagueMode1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.plScrollbar = New System.Windows.Forms.Panel()
        Me.plTop = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbAutoCompleted = New System.Windows.Forms.ComboBox()
        Me.sltMarketStatus = New System.Windows.Forms.ComboBox()
        Me.Panel2.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.PicSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.plScrollbar.SuspendLayout()
        Me.plTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.Panel2.Controls.Add(Me.Panel15)
        Me.Panel2.Controls.Add(Me.lblDPS)
        Me.Panel2.Controls.Add(Me.lblTitleDPS)
        Me.Panel2.Controls.Add(Me.lblPBV)
        Me.Panel2.Controls.Add(Me.lblTitlePBV)
        Me.Panel2.Controls.Add(Me.lblPE)
        Me.Panel2.Controls.Add(Me.lblTitlePE)
        Me.Panel2.Controls.Add(Me.lblLast)
        Me.Panel2.Controls.Add(Me.lblTitleLast)
        Me.Panel2.Controls.Add(Me.Panel6)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(6, 48)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(250, 486)
        Me.Panel2.TabIndex = 1
        '
        'Panel15
        '
        Me.Panel15.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.Panel15.BackgroundImage = My.Resources.Resources.fundamental_status_2953x2953
        Me.Panel15.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Panel15.Location = New System.Drawing.Point(2, 0)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(247, 195)
        Me.Panel15.TabIndex = 10
        '
        'lblDPS
        '
        Me.lblDPS.AutoSize = True
        Me.lblDPS.BackColor = System.Drawing.Color.Transparent
        Me.lblDPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblDPS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.lblDPS.Location = New System.Drawing.Point(135, 282)
        Me.lblDPS.Name = "lblDPS"
        Me.lblDPS.Size = New System.Drawing.Size(0, 17)
        Me.lblDPS.TabIndex = 9
        '
        'lblTitleDPS
        '
        Me.lblTitleDPS.AutoSize = True
        Me.lblTitleDPS.BackColor = System.Drawing.Color.Transparent
        Me.lblTitleDPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTitleDPS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.lblTitleDPS.Location = New System.Drawing.Point(61, 282)
        Me.lblTitleDPS.Name = "lblTitleDPS"
        Me.lblTitleDPS.Size = New System.Drawing.Size(60, 17)
        Me.lblTitleDPS.TabIndex = 8
        Me.lblTitleDPS.Text = "DPS     :"
        '
        'lblPBV
        '
        Me.lblPBV.AutoSize = True
        Me.lblPBV.BackColor = System.Drawing.Color.Transparent
        Me.lblPBV.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPBV.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.lblPBV.Location = New System.Drawing.Point(135, 254)
        Me.lblPBV.Name = "lblPBV"
        Me.lblPBV.Size = New System.Drawing.Size(0, 17)
        Me.lblPBV.TabIndex = 7
        '
        'lblTitlePBV
        '
        Me.lblTitlePBV.AutoSize = True
        Me.lblTitlePBV.BackColor = System.Drawing.Color.Transparent
        Me.lblTitlePBV.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTitlePBV.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.lblTitlePBV.Location = New System.Drawing.Point(61, 254)
        Me.lblTitlePBV.Name = "lblTitlePBV"
        Me.lblTitlePBV.Size = New System.Drawing.Size(59, 17)
        Me.lblTitlePBV.TabIndex = 6
        Me.lblTitlePBV.Text = "PBV     :"
        '
        'lblPE
        '
        Me.lblPE.AutoSize = True
        Me.lblPE.BackColor = System.Drawing.Color.Transparent
        Me.lblPE.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPE.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.lblPE.Location = New System.Drawing.Point(135, 226)
        Me.lblPE.Name = "lblPE"
        Me.lblPE.Size = New System.Drawing.Size(0, 17)
        Me.lblPE.TabIndex = 5
        '
        'lblTitlePE
        '
        Me.lblTitlePE.AutoSize = True
        Me.lblTitlePE.BackColor = System.Drawing.Color.Transparent
        Me.lblTitlePE.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTitlePE.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.lblTitlePE.Location = New System.Drawing.Point(61, 226)
        Me.lblTitlePE.Name = "lblTitlePE"
        Me.lblTitlePE.Size = New System.Drawing.Size(58, 17)
        Me.lblTitlePE.TabIndex = 4
        Me.lblTitlePE.Text = "PE       :"
        '
        'lblLast
        '
        Me.lblLast.AutoSize = True
        Me.lblLast.BackColor = System.Drawing.Color.Transparent
        Me.lblLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblLast.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.lblLast.Location = New System.Drawing.Point(135, 198)
        Me.lblLast.Name = "lblLast"
        Me.lblLast.Size = New System.Drawing.Size(0, 17)
        Me.lblLast.TabIndex = 3
        '
        'lblTitleLast
        '
        Me.lblTitleLast.AutoSize = True
        Me.lblTitleLast.BackColor = System.Drawing.Color.Transparent
        Me.lblTitleLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTitleLast.ForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.lblTitleLast.Location = New System.Drawing.Point(61, 198)
        Me.lblTitleLast.Name = "lblTitleLast"
        Me.lblTitleLast.Size = New System.Drawing.Size(59, 17)
        Me.lblTitleLast.TabIndex = 2
        Me.lblTitleLast.Text = "Last     :"
        '
        'Panel6
        '
        Me.Panel6.BackgroundImage = My.Resources.Resources.bg01
        Me.Panel6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel6.Controls.Add(Me.PicSymbol)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 306)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(250, 180)
        Me.Panel6.TabIndex = 0
        '
        'PicSymbol
        '
        Me.PicSymbol.BackColor = System.Drawing.Color.Transparent
        Me.PicSymbol.Dock = System.Windows.Forms.DockStyle.Top
        Me.PicSymbol.Location = New System.Drawing.Point(0, 0)
        Me.PicSymbol.MaximumSize = New System.Drawing.Size(250, 110)
        Me.PicSymbol.MinimumSize = New System.Drawing.Size(250, 110)
        Me.PicSymbol.Name = "PicSymbol"
        Me.PicSymbol.Size = New System.Drawing.Size(250, 110)
        Me.PicSymbol.TabIndex = 0
        Me.PicSymbol.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.AutoSize = True
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lblCompanyInfo)
        Me.Panel3.Controls.Add(Me.Panel9)
        Me.Panel3.Controls.Add(Me.Panel7)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(6, 534)
        Me.Panel3.MinimumSize = New System.Drawing.Size(2, 120)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel3.Size = New System.Drawing.Size(988, 120)
        Me.Panel3.TabIndex = 2
        '
        'lblCompanyInfo
        '
        Me.lblCompanyInfo.AutoSize = True
        Me.lblCompanyInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblCompanyInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCompanyInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.lblCompanyInfo.Location = New System.Drawing.Point(10, 51)
        Me.lblCompanyInfo.Name = "lblCompanyInfo"
        Me.lblCompanyInfo.Size = New System.Drawing.Size(0, 13)
        Me.lblCompanyInfo.TabIndex = 3
        '
        'Panel9
        '
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(10, 41)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(966, 10)
        Me.Panel9.TabIndex = 2
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(25, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.Panel7.Controls.Add(Me.lblCompanyName)
        Me.Panel7.Controls.Add(Me.Panel8)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(10, 10)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(966, 31)
        Me.Panel7.TabIndex = 0
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = True
        Me.lblCompanyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblCompanyName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.lblCompanyName.Location = New System.Drawing.Point(236, 8)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(0, 15)
        Me.lblCompanyName.TabIndex = 1
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.Panel8.Controls.Add(Me.Label1)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Padding = New System.Windows.Forms.Padding(30, 0, 0, 0)
        Me.Panel8.Size = New System.Drawing.Size(220, 31)
        Me.Panel8.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(169, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(30, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(159, 31)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Company Profile"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel4
        '
        Me.Panel4.AutoScroll = True
        Me.Panel4.AutoSize = True
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.Panel16)
        Me.Panel4.Controls.Add(Me.TableLayoutPanel9)
        Me.Panel4.Controls.Add(Me.Panel26)
        Me.Panel4.Controls.Add(Me.TableLayoutPanel5)
        Me.Panel4.Controls.Add(Me.Panel21)
        Me.Panel4.Controls.Add(Me.TableLayoutPanel4)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(256, 48)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(12, 6, 0, 6)
        Me.Panel4.Size = New System.Drawing.Size(738, 486)
        Me.Panel4.TabIndex = 3
        '
        'Panel16
        '
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Location = New System.Drawing.Point(12, 476)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(709, 15)
        Me.Panel16.TabIndex = 7
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.AutoSize = True
        Me.TableLayoutPanel9.ColumnCount = 3
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.0!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 41.0!))
        Me.TableLayoutPanel9.Controls.Add(Me.Panel27, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.Panel29, 1, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.Panel30, 2, 0)
        Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(12, 326)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 1
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(709, 150)
        Me.TableLayoutPanel9.TabIndex = 6
        '
        'Panel27
        '
        Me.Panel27.AutoSize = True
        Me.Panel27.BackgroundImage = CType(resources.GetObject("Panel27.BackgroundImage"), System.Drawing.Image)
        Me.Panel27.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel27.Controls.Add(Me.Panel28)
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel27.Location = New System.Drawing.Point(0, 0)
        Me.Panel27.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel27.MinimumSize = New System.Drawing.Size(0, 120)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(155, 150)
        Me.Panel27.TabIndex = 0
        '
        'Panel28
        '
        Me.Panel28.AutoSize = True
        Me.Panel28.BackColor = System.Drawing.Color.Transparent
        Me.Panel28.BackgroundImage = CType(resources.GetObject("Panel28.BackgroundImage"), System.Drawing.Image)
        Me.Panel28.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel28.Location = New System.Drawing.Point(0, 0)
        Me.Panel28.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel28.MinimumSize = New System.Drawing.Size(0, 150)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(155, 150)
        Me.Panel28.TabIndex = 0
        '
        'Panel29
        '
        Me.Panel29.AutoSize = True
        Me.Panel29.BackgroundImage = CType(resources.GetObject("Panel29.BackgroundImage"), System.Drawing.Image)
        Me.Panel29.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel29.Controls.Add(Me.plStatusMode3)
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel29.Location = New System.Drawing.Point(155, 0)
        Me.Panel29.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(262, 150)
        Me.Panel29.TabIndex = 1
        '
        'plStatusMode3
        '
        Me.plStatusMode3.AutoSize = True
        Me.plStatusMode3.BackColor = System.Drawing.Color.Transparent
        Me.plStatusMode3.ColumnCount = 2
        Me.plStatusMode3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.plStatusMode3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.plStatusMode3.Dock = System.Windows.Forms.DockStyle.Top
        Me.plStatusMode3.Location = New System.Drawing.Point(0, 0)
        Me.plStatusMode3.Name = "plStatusMode3"
        Me.plStatusMode3.RowCount = 1
        Me.plStatusMode3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plStatusMode3.Size = New System.Drawing.Size(262, 0)
        Me.plStatusMode3.TabIndex = 0
        Me.plStatusMode3.Visible = False
        '
        'Panel30
        '
        Me.Panel30.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.Panel30.Controls.Add(Me.Panel14)
        Me.Panel30.Controls.Add(Me.Panel11)
        Me.Panel30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel30.Location = New System.Drawing.Point(417, 0)
        Me.Panel30.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(292, 150)
        Me.Panel30.TabIndex = 2
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(25, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.Panel14.Controls.Add(Me.plGagueMode3)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel14.Location = New System.Drawing.Point(0, 0)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(282, 150)
        Me.Panel14.TabIndex = 3
        '
        'plGagueMode3
        '
        Me.plGagueMode3.AutoSize = True
        Me.plGagueMode3.BackColor = System.Drawing.Color.Transparent
        Me.plGagueMode3.ColumnCount = 3
        Me.plGagueMode3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plGagueMode3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.plGagueMode3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.plGagueMode3.Dock = System.Windows.Forms.DockStyle.Top
        Me.plGagueMode3.Location = New System.Drawing.Point(0, 0)
        Me.plGagueMode3.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.plGagueMode3.Name = "plGagueMode3"
        Me.plGagueMode3.RowCount = 1
        Me.plGagueMode3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plGagueMode3.Size = New System.Drawing.Size(282, 0)
        Me.plGagueMode3.TabIndex = 0
        Me.plGagueMode3.Visible = False
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.Transparent
        Me.Panel11.BackgroundImage = CType(resources.GetObject("Panel11.BackgroundImage"), System.Drawing.Image)
        Me.Panel11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel11.Location = New System.Drawing.Point(282, 0)
        Me.Panel11.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(10, 150)
        Me.Panel11.TabIndex = 2
        '
        'Panel26
        '
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel26.Location = New System.Drawing.Point(12, 316)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(709, 10)
        Me.Panel26.TabIndex = 5
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.AutoSize = True
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 41.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Panel22, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel24, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel25, 2, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(12, 166)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(709, 150)
        Me.TableLayoutPanel5.TabIndex = 4
        '
        'Panel22
        '
        Me.Panel22.AutoSize = True
        Me.Panel22.BackgroundImage = CType(resources.GetObject("Panel22.BackgroundImage"), System.Drawing.Image)
        Me.Panel22.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel22.Controls.Add(Me.Panel23)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel22.Location = New System.Drawing.Point(0, 0)
        Me.Panel22.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel22.MinimumSize = New System.Drawing.Size(0, 120)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(155, 150)
        Me.Panel22.TabIndex = 0
        '
        'Panel23
        '
        Me.Panel23.AutoSize = True
        Me.Panel23.BackColor = System.Drawing.Color.Transparent
        Me.Panel23.BackgroundImage = CType(resources.GetObject("Panel23.BackgroundImage"), System.Drawing.Image)
        Me.Panel23.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel23.Location = New System.Drawing.Point(0, 0)
        Me.Panel23.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel23.MinimumSize = New System.Drawing.Size(0, 150)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(155, 150)
        Me.Panel23.TabIndex = 0
        '
        'Panel24
        '
        Me.Panel24.AutoSize = True
        Me.Panel24.BackgroundImage = CType(resources.GetObject("Panel24.BackgroundImage"), System.Drawing.Image)
        Me.Panel24.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel24.Controls.Add(Me.plStatusMode2)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel24.Location = New System.Drawing.Point(155, 0)
        Me.Panel24.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(262, 150)
        Me.Panel24.TabIndex = 1
        '
        'plStatusMode2
        '
        Me.plStatusMode2.AutoSize = True
        Me.plStatusMode2.BackColor = System.Drawing.Color.Transparent
        Me.plStatusMode2.ColumnCount = 2
        Me.plStatusMode2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.plStatusMode2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.plStatusMode2.Dock = System.Windows.Forms.DockStyle.Top
        Me.plStatusMode2.Location = New System.Drawing.Point(0, 0)
        Me.plStatusMode2.Name = "plStatusMode2"
        Me.plStatusMode2.RowCount = 1
        Me.plStatusMode2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plStatusMode2.Size = New System.Drawing.Size(262, 0)
        Me.plStatusMode2.TabIndex = 0
        Me.plStatusMode2.Visible = False
        '
        'Panel25
        '
        Me.Panel25.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.Panel25.Controls.Add(Me.Panel13)
        Me.Panel25.Controls.Add(Me.Panel10)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel25.Location = New System.Drawing.Point(417, 0)
        Me.Panel25.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(292, 150)
        Me.Panel25.TabIndex = 2
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(25, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.Panel13.Controls.Add(Me.plGagueMode2)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel13.Location = New System.Drawing.Point(0, 0)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(282, 150)
        Me.Panel13.TabIndex = 3
        '
        'plGagueMode2
        '
        Me.plGagueMode2.AutoSize = True
        Me.plGagueMode2.BackColor = System.Drawing.Color.Transparent
        Me.plGagueMode2.ColumnCount = 3
        Me.plGagueMode2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plGagueMode2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.plGagueMode2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.plGagueMode2.Dock = System.Windows.Forms.DockStyle.Top
        Me.plGagueMode2.Location = New System.Drawing.Point(0, 0)
        Me.plGagueMode2.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.plGagueMode2.Name = "plGagueMode2"
        Me.plGagueMode2.RowCount = 1
        Me.plGagueMode2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plGagueMode2.Size = New System.Drawing.Size(282, 0)
        Me.plGagueMode2.TabIndex = 0
        Me.plGagueMode2.Visible = False
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Transparent
        Me.Panel10.BackgroundImage = CType(resources.GetObject("Panel10.BackgroundImage"), System.Drawing.Image)
        Me.Panel10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel10.Location = New System.Drawing.Point(282, 0)
        Me.Panel10.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(10, 150)
        Me.Panel10.TabIndex = 2
        '
        'Panel21
        '
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(12, 156)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(709, 10)
        Me.Panel21.TabIndex = 3
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.AutoSize = True
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 41.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.Panel17, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel19, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Panel20, 2, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(12, 6)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(709, 150)
        Me.TableLayoutPanel4.TabIndex = 2
        '
        'Panel17
        '
        Me.Panel17.AutoSize = True
        Me.Panel17.BackgroundImage = CType(resources.GetObject("Panel17.BackgroundImage"), System.Drawing.Image)
        Me.Panel17.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel17.Controls.Add(Me.Panel18)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel17.Location = New System.Drawing.Point(0, 0)
        Me.Panel17.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel17.MinimumSize = New System.Drawing.Size(0, 120)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(155, 150)
        Me.Panel17.TabIndex = 0
        '
        'Panel18
        '
        Me.Panel18.AutoSize = True
        Me.Panel18.BackColor = System.Drawing.Color.Transparent
        Me.Panel18.BackgroundImage = CType(resources.GetObject("Panel18.BackgroundImage"), System.Drawing.Image)
        Me.Panel18.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel18.Location = New System.Drawing.Point(0, 0)
        Me.Panel18.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel18.MinimumSize = New System.Drawing.Size(0, 150)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(155, 150)
        Me.Panel18.TabIndex = 0
        '
        'Panel19
        '
        Me.Panel19.AutoSize = True
        Me.Panel19.BackgroundImage = CType(resources.GetObject("Panel19.BackgroundImage"), System.Drawing.Image)
        Me.Panel19.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel19.Controls.Add(Me.plStatusMode1)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel19.Location = New System.Drawing.Point(155, 0)
        Me.Panel19.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(262, 150)
        Me.Panel19.TabIndex = 1
        '
        'plStatusMode1
        '
        Me.plStatusMode1.AutoSize = True
        Me.plStatusMode1.BackColor = System.Drawing.Color.Transparent
        Me.plStatusMode1.ColumnCount = 2
        Me.plStatusMode1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.plStatusMode1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.plStatusMode1.Dock = System.Windows.Forms.DockStyle.Top
        Me.plStatusMode1.Location = New System.Drawing.Point(0, 0)
        Me.plStatusMode1.Name = "plStatusMode1"
        Me.plStatusMode1.RowCount = 1
        Me.plStatusMode1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plStatusMode1.Size = New System.Drawing.Size(262, 0)
        Me.plStatusMode1.TabIndex = 0
        Me.plStatusMode1.Visible = False
        '
        'Panel20
        '
        Me.Panel20.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.Panel20.Controls.Add(Me.Panel12)
        Me.Panel20.Controls.Add(Me.Panel1)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel20.Location = New System.Drawing.Point(417, 0)
        Me.Panel20.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(292, 150)
        Me.Panel20.TabIndex = 2
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(25, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.Panel12.Controls.Add(Me.plGagueMode1)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel12.Location = New System.Drawing.Point(0, 0)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(282, 150)
        Me.Panel12.TabIndex = 2
        '
        'plGagueMode1
        '
        Me.plGagueMode1.AutoSize = True
        Me.plGagueMode1.BackColor = System.Drawing.Color.Transparent
        Me.plGagueMode1.ColumnCount = 3
        Me.plGagueMode1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plGagueMode1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.plGagueMode1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.plGagueMode1.Dock = System.Windows.Forms.DockStyle.Top
        Me.plGagueMode1.Location = New System.Drawing.Point(0, 0)
        Me.plGagueMode1.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.plGagueMode1.Name = "plGagueMode1"
        Me.plGagueMode1.RowCount = 1
        Me.plGagueMode1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.plGagueMode1.Size = New System.Drawing.Size(282, 0)
        Me.plGagueMode1.TabIndex = 0
        Me.plGagueMode1.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(282, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(10, 150)
        Me.Panel1.TabIndex = 1
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Transparent
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(6, 42)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(988, 6)
        Me.Panel5.TabIndex = 0
        '
        'Timer2
        '
        Me.Timer2.Interval = 500
        '
        'plScrollbar
        '
        Me.plScrollbar.AutoScroll = True
        Me.plScrollbar.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.plScrollbar.Controls.Add(Me.Panel4)
        Me.plScrollbar.Controls.Add(Me.Panel2)
        Me.plScrollbar.Controls.Add(Me.Panel3)
        Me.plScrollbar.Controls.Add(Me.Panel5)
        Me.plScrollbar.Controls.Add(Me.plTop)
        Me.plScrollbar.Location = New System.Drawing.Point(0, 0)
        Me.plScrollbar.MinimumSize = New System.Drawing.Size(1000, 660)
        Me.plScrollbar.Name = "plScrollbar"
        Me.plScrollbar.Padding = New System.Windows.Forms.Padding(6)
        Me.plScrollbar.Size = New System.Drawing.Size(1000, 660)
        Me.plScrollbar.TabIndex = 4
        '
        'plTop
        '
        Me.plTop.BackgroundImage = My.Resources.Resources.bg_top
        Me.plTop.Controls.Add(Me.Label2)
        Me.plTop.Controls.Add(Me.cmbAutoCompleted)
        Me.plTop.Controls.Add(Me.sltMarketStatus)
        Me.plTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.plTop.Location = New System.Drawing.Point(6, 6)
        Me.plTop.Name = "plTop"
        Me.plTop.Size = New System.Drawing.Size(988, 36)
        Me.plTop.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Gainsboro
        Me.Label2.Location = New System.Drawing.Point(144, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Compare With"
        '
        'cmbAutoCompleted
        '
        Me.cmbAutoCompleted.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbAutoCompleted.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.cmbAutoCompleted.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbAutoCompleted.ForeColor = System.Drawing.Color.Gainsboro
        Me.cmbAutoCompleted.FormattingEnabled = True
        Me.cmbAutoCompleted.Location = New System.Drawing.Point(11, 8)
        Me.cmbAutoCompleted.Name = "cmbAutoCompleted"
        Me.cmbAutoCompleted.Size = New System.Drawing.Size(121, 21)
        Me.cmbAutoCompleted.TabIndex = 1
        '
        'sltMarketStatus
        '
        Me.sltMarketStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.sltMarketStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sltMarketStatus.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.sltMarketStatus.ForeColor = System.Drawing.Color.Gainsboro
        Me.sltMarketStatus.FormattingEnabled = True
        Me.sltMarketStatus.Location = New System.Drawing.Point(251, 8)
        Me.sltMarketStatus.Name = "sltMarketStatus"
        Me.sltMarketStatus.Size = New System.Drawing.Size(121, 21)
        Me.sltMarketStatus.TabIndex = 0
        '
        'ucFundamentalStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.Controls.Add(Me.plScrollbar)
        Me.Name = "ucFundamentalStatus"
        Me.Size = New System.Drawing.Size(1003, 663)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        CType(Me.PicSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel9.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel30.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.plScrollbar.ResumeLayout(False)
        Me.plScrollbar.PerformLayout()
        Me.plTop.ResumeLayout(False)
        Me.plTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents plTop As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PicSymbol As System.Windows.Forms.PictureBox
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents lblDPS As System.Windows.Forms.Label
    Friend WithEvents lblTitleDPS As System.Windows.Forms.Label
    Friend WithEvents lblPBV As System.Windows.Forms.Label
    Friend WithEvents lblTitlePBV As System.Windows.Forms.Label
    Friend WithEvents lblPE As System.Windows.Forms.Label
    Friend WithEvents lblTitlePE As System.Windows.Forms.Label
    Friend WithEvents lblLast As System.Windows.Forms.Label
    Friend WithEvents lblTitleLast As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents plStatusMode1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents plGagueMode1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel9 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents plStatusMode3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents plGagueMode3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents plStatusMode2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents plGagueMode2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents cmbAutoCompleted As System.Windows.Forms.ComboBox
    Friend WithEvents sltMarketStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblCompanyInfo As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents plScrollbar As System.Windows.Forms.Panel
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel

End Class
