Public Class wcSectoralIndices

    ''' <summary>
    ''' Width of each of the twelve top-grid columns as a percentage of the picture box; entry i
    ''' sizes column i+1. Each half sums to 50, so the row spans 100 percent: with a 1000-pixel
    ''' picture box the columns come out 80, 60, 60, 100, 100, 100 and the same again for the right
    ''' half. Used when the columns are created and again in ResizePictureBox.
    ''' </summary>
    Private arrColSetIndex() As Double = {8, 6, 6, 10, 10, 10, 8, 6, 6, 10, 10, 10}
    Private arrColSector() As Double = {8, 7, 7, 7, 7, 7, 7, 9, 9, 8, 8, 8, 8}
    ''' <summary>
    ''' Sector-table column percentages: column 1 takes ColumnSector1, columns 2 to 7 take
    ''' ColumnSector2 and columns 8 and 9 take ColumnSector3, so the table spans 8 + 6 × 7 + 2 × 9 =
    ''' 68 percent of the width.
    ''' </summary>
    Private Const ColumnSector1 = 8
    Private Const ColumnSector2 = 7
    Private Const ColumnSector3 = 9
    ''' <summary>
    ''' Each ranking grid has four columns of this percentage, 32 percent in all; added to the
    ''' sector table's 68 percent it fills the full width, so SetPosition can place the ranking
    ''' grids at the sector table's right edge.
    ''' </summary>
    Private Const ColumnRank1 = 8.0
    ''' <summary>
    ''' Stays False from the moment GetWebService sends a request until the reply handler's Finally
    ''' runs; in that span further requests, DataIn and the mouse-down and double-click handlers
    ''' return without doing anything.
    ''' </summary>
    Private FlagGetWS As Boolean = True '//Flag allow to get new webservice
    ''' <summary>
    ''' One Graphics over the picture box's window handle, shared by all five grids for measuring
    ''' and single-cell drawing. GetDC disposes and recreates it and hands the new instance to every
    ''' grid, so no grid keeps a disposed one.
    ''' </summary>
    Private gDC As Graphics
    ''' <summary>
    ''' Which page of the sector table is shown: 1 shows list items 0 to 19 in rows 3 to 22, 2 shows
    ''' items from 20 on. Only the page buttons change it and replies keep it, so a refresh redraws
    ''' the current page.
    ''' </summary>
    Private m_PageSector As Integer = 1

    ''' <summary>
    ''' Declared WithEvents so ws_ReturnValueCompleted receives the asynchronous reply; the URL,
    ''' proxy, timeout and protocol properties below configure this one instance.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service

    ''' <summary>
    ''' False until LoadControl's Finally runs. While False the SetGrid routines add columns, rows,
    ''' texts and formats; afterwards they only reapply colors, and the appearance setters skip
    ''' their redraw while it is False.
    ''' </summary>
    Private Loaded As Boolean
    ''' <summary>
    ''' The five grids are created in New, all drawn onto PictureBox1 and each placed by its own
    ''' TopPos and LeftPos; declared WithEvents for their MouseOver and MouseLeave events.
    ''' </summary>
    Private WithEvents oGridlistSetIndex As clsGridList.clsGridList
    Private WithEvents oGridlistSector As clsGridList.clsGridList
    Private WithEvents oGridlistMostValue As clsGridList.clsGridList
    Private WithEvents oGridlistGainer As clsGridList.clsGridList
    Private WithEvents oGridlistLoser As clsGridList.clsGridList
    ''' <summary>
    ''' Filled by each web-service reply, which clears all four first: sectors for the paged table,
    ''' and the most-value, gainer and loser rankings. The sector list is also searched by
    ''' GetSectorChgBySectorName.
    ''' </summary>
    Private oSectorList As New clsListsOfSector
    Private oMostValList As New clsListsOfSector
    Private oGainerList As New clsListsOfSector
    Private oLoserList As New clsListsOfSector

    ''' <summary>
    ''' Raised by any mouse click on the picture box or on the three buttons.
    ''' </summary>
    Public Event Active()

    ''' <summary>
    ''' Every method catches its own exceptions and reports them through this event with a method
    ''' tag instead of rethrowing, so a failure stops only that method's remaining steps.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)

    ' / Start Get WebService
    Public Event StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String)

    ' / Load completed
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)

    ' / Event double click Column
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Type As String)

    ' / Event for drag Symbol to other window
    Public Event OpenWith(ByVal Symbol As String)


    ''' <summary>
    ''' Raised on mouse-down over a data row, after OpenWith, with the name and the fore color of
    ''' that row's first cell.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)

    ' / Onmouse column
    Public Event MouseOverColumn(ByVal strColumn As String)

    ' / Onmouse leave column
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    ''' <summary>
    ''' EnableLoading is raised right after a request is sent and Disableloading once its reply has
    ''' been handled, whether parsing succeeded or not.
    ''' </summary>
    Public Event EnableLoading()
    Public Event Disableloading()

    ''' <summary>
    ''' Measured pixel width of each top-grid column's sample text, entry i for column i+1;
    ''' ResizePictureBox never makes a column narrower than this.
    ''' </summary>
    Private arrMinWidthColumn(11) As Long
    ''' <summary>
    ''' Sample strings set by SetTextArr and measured by SetMinColumnWidth.
    ''' </summary>
    Private arrTextColumn(11) As String
    ''' <summary>
    ''' The up, down and unchanged colors start empty until the host sets them; GetCompareColor
    ''' picks among these three for every signed value shown.
    ''' </summary>
    Private m_UpColor As System.Drawing.Color = Nothing
    Private m_DownColor As System.Drawing.Color = Nothing
    Private m_NoChgColor As System.Drawing.Color = Nothing
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    ''' <summary>
    ''' Exposes the drawing surface on which all five grids are painted.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    Private m_PrevColor As System.Drawing.Color = Color.Goldenrod
    ''' <summary>
    ''' Like most appearance properties below, the setter acts only on a real change and, once
    ''' Loaded, reruns SetColor, which recolors every grid and reloads the stored data, then
    ''' repaints. Before loading the value is only stored, and LoadControl's grid builders read it.
    ''' </summary>
    Public Property PrevColor() As System.Drawing.Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_PrevColor <> Value Then
                m_PrevColor = Value
                If Loaded Then
                    SetColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fore color for volume-type cells in the top grid, the sector table and the most-value
    ''' ranking.
    ''' </summary>
    Private m_VolumeColor As System.Drawing.Color = Color.ForestGreen
    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_VolumeColor <> Value Then
                m_VolumeColor = Value
                If Loaded Then
                    SetColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fore color for value cells in the same grids.
    ''' </summary>
    Private m_ValueColor As System.Drawing.Color = Color.White
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_ValueColor <> Value Then
                m_ValueColor = Value
                If Loaded Then
                    SetColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Background of the fourth header cell in the three ranking grids, setting that column's
    ''' header apart from the other three.
    ''' </summary>
    Private m_SortHeaderBgColor As System.Drawing.Color = Color.RosyBrown
    Public Property SortHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_SortHeaderBgColor <> Value Then
                m_SortHeaderBgColor = Value
                If Loaded Then
                    SetColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Background of the title row in the top grid, the sector table and the most-value ranking;
    ''' the gainer and loser titles use UpColor and DownColor instead.
    ''' </summary>
    Private m_TitleBgColor As System.Drawing.Color = Color.DarkGoldenrod
    Public Property TitleBgColor() As System.Drawing.Color
        Get
            Return m_TitleBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_TitleBgColor <> Value Then
                m_TitleBgColor = Value
                If Loaded Then
                    SetColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text color of the title and header rows in all five grids.
    ''' </summary>
    Private m_FontHeaderColor As System.Drawing.Color = Color.White
    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                If Loaded Then
                    SetColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Background of header row 2 in all five grids, except the fourth column of the ranking grids.
    ''' </summary>
    Private m_HeaderBgColor As System.Drawing.Color = Color.Blue
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If Loaded Then
                    SetColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Private m_SubHeaderBgColor As Color = Color.Gray
    Public Property SubHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_SubHeaderBgColor <> Value Then
                m_SubHeaderBgColor = Value
                If Loaded Then
                    SetColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the color properties above, a change here reapplies only the grid borders through
    ''' SetGridColor, not the cell colors.
    ''' </summary>
    Private m_GridColor As System.Drawing.Color
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_GridColor <> Value Then
                m_GridColor = Value
                If Loaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A change reapplies only the backgrounds through SetBgColor, not the cell colors.
    ''' </summary>
    Private m_BgColor As System.Drawing.Color
    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BgColor <> Value Then
                m_BgColor = Value
                If Loaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Private m_FontName As String = ""
    ''' <summary>
    ''' A font change also remeasures the minimum column widths and relays out the grids, because
    ''' the sample texts measure differently in another font.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            If m_FontName <> Value Then
                m_FontName = Value
                If Loaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


    Private m_FontSize As Integer
    ''' <summary>
    ''' Same relayout as FontName; SetPosition also derives the button font from this size minus 2.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal Value As Integer)
            If m_FontSize <> Value Then
                m_FontSize = Value
                If Loaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Parser for streamed broadcast text; DataIn feeds each message in, then reads its type and
    ''' fields from it.
    ''' </summary>
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    ''' <summary>
    ''' Fields of the reply's SET record, split on semicolons; AddSetIndex writes them to row 3
    ''' starting at column 1.
    ''' </summary>
    Private SetIndexValue() As String
    ''' <summary>
    ''' Text after the DATETIME tag of a reply, shown in the top grid's title.
    ''' </summary>
    Private strTime As String
    ''' <summary>
    ''' Fields of the reply's SET50 record for row 3, columns 7 to 12. A reply without that record
    ''' leaves the previous fields in place; before the first one AddSetIndex50 fills six zeros.
    ''' </summary>
    Private SetIndex50() As String

    ''' <summary>
    ''' Untyped; the setter passes the address straight to the web-service proxy, so it applies to
    ''' the next request.
    ''' </summary>
    Public Property URL()
        Get
            Return m_URL
        End Get
        Set(ByVal Value)
            m_URL = Value
            ws.Url = m_URL
        End Set
    End Property
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal Value As System.Net.WebProxy)
            Me.ws.Proxy = Value
        End Set
    End Property

    ''' <summary>
    ''' These write-only setters pass their value to the web-service proxy and do nothing when the
    ''' proxy is not there.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal Value As Integer)
            If Me.ws IsNot Nothing Then
                Me.ws.Timeout = Value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal Value As Boolean)
            If Me.ws IsNot Nothing Then
                Me.ws.MyKeepAlive = Value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal Value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Me.ws IsNot Nothing Then
                Me.ws.SoapVersion = Value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal Value As System.Version)
            If Me.ws IsNot Nothing Then
                Me.ws.MyHttpVersion = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Untyped; sent as the first argument of each web-service request.
    ''' </summary>
    Public Property KeyAuth()
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal Value)
            m_KeyAuth = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the properties above, UpColor, DownColor and NoChgColor rerun SetColor on every
    ''' assignment once Loaded, even when the color is unchanged.
    ''' </summary>
    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_UpColor = value
            If Loaded Then
                SetColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_DownColor = value
            If Loaded Then
                SetColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_NoChgColor = value
            If Loaded Then
                SetColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds the designer controls and then the five empty grids; columns and rows are added later
    ''' by LoadControl.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            '  Add any initialization after the InitializeComponent() call.
            oGridlistSetIndex = New clsGridList.clsGridList
            oGridlistSector = New clsGridList.clsGridList
            oGridlistMostValue = New clsGridList.clsGridList
            oGridlistGainer = New clsGridList.clsGridList
            oGridlistLoser = New clsGridList.clsGridList
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the background color to every grid, to the control and to the picture box, so the
    ''' gaps between grids match the grids.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridlistSetIndex.BackColor = m_BgColor
            oGridlistSector.BackColor = m_BgColor
            oGridlistMostValue.BackColor = m_BgColor
            oGridlistGainer.BackColor = m_BgColor
            oGridlistLoser.BackColor = m_BgColor
            Me.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Turns borders on for every grid on each call, so setting GridColor also makes the borders
    ''' visible.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridlistSetIndex.Border = True
            oGridlistSetIndex.BorderColor = m_GridColor

            oGridlistSector.Border = True
            oGridlistSector.BorderColor = m_GridColor

            oGridlistMostValue.Border = True
            oGridlistMostValue.BorderColor = m_GridColor

            oGridlistGainer.Border = True
            oGridlistGainer.BorderColor = m_GridColor

            oGridlistLoser.Border = True
            oGridlistLoser.BorderColor = m_GridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Pushes the font size to all five grids; SetMinColumnWidth measures with m_FontName and
    ''' m_FontSize directly, so it does not depend on this call.
    ''' </summary>
    Private Sub SetFontSize()
        Try
            oGridlistSetIndex.FontSize = m_FontSize
            oGridlistSector.FontSize = m_FontSize
            oGridlistMostValue.FontSize = m_FontSize
            oGridlistGainer.FontSize = m_FontSize
            oGridlistLoser.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontSize ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the font name to all five grids.
    ''' </summary>
    Private Sub SetFontName()
        Try
            oGridlistSetIndex.FontName = m_FontName
            oGridlistSector.FontName = m_FontName
            oGridlistMostValue.FontName = m_FontName
            oGridlistGainer.FontName = m_FontName
            oGridlistLoser.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontName ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Needs gDC from GetDC and the samples from SetTextArr, so LoadControl runs it after both.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim iSizeF As SizeF
            Dim oFont As System.Drawing.Font = Nothing
            oFont = New Font(m_FontName, m_FontSize)
            ' Each of the twelve sample strings is measured in the current font and its width
            ' stored as a whole number for the matching column; the temporary font is disposed
            ' after the loop.
            For i As Integer = 1 To 12
                iSizeF = gDC.MeasureString(arrTextColumn(i - 1), oFont)
                arrMinWidthColumn(i - 1) = iSizeF.Width
            Next
            oFont.Dispose()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds or recolors the top grid. The layout is three rows with the built-in headers hidden:
    ''' row 1 holds two titles, row 2 the header texts and row 3 the live values, which AddSetIndex,
    ''' AddSetIndex50 and DataIn fill.
    ''' </summary>
    Private Sub SetGridSetIndex()
        Try
            Dim i As Integer
            ' Refreshes the shared Graphics before the grid is touched.
            Call GetDC()
            With oGridlistSetIndex
                If Not Loaded Then
                    ' Initial width as a percentage of the picture box: with a width of 1000,
                    ' column 1 gets 8 × 1000 / 100 = 80. ResizePictureBox later also applies the
                    ' minimum widths.
                    .AddColumn("Index", CSng(arrColSetIndex(0) * PictureBox1.Width / 100))
                    .AddColumn("Chg", CSng(arrColSetIndex(1) * PictureBox1.Width / 100))
                    .AddColumn("Chg%", CSng(arrColSetIndex(2) * PictureBox1.Width / 100))
                    .AddColumn("Deals", CSng(arrColSetIndex(3) * PictureBox1.Width / 100))
                    .AddColumn("AccVal(M฿)", CSng(arrColSetIndex(4) * PictureBox1.Width / 100))
                    .AddColumn("AccVol", CSng(arrColSetIndex(5) * PictureBox1.Width / 100))

                    .AddColumn("Index", CSng(arrColSetIndex(6) * PictureBox1.Width / 100))
                    .AddColumn("Chg", CSng(arrColSetIndex(7) * PictureBox1.Width / 100))
                    .AddColumn("%Chg", CSng(arrColSetIndex(8) * PictureBox1.Width / 100))
                    .AddColumn("Prev", CSng(arrColSetIndex(9) * PictureBox1.Width / 100))
                    .AddColumn("High", CSng(arrColSetIndex(10) * PictureBox1.Width / 100))
                    .AddColumn("Low", CSng(arrColSetIndex(11) * PictureBox1.Width / 100))
                    ' Built-in headers are hidden; row 2 carries the header texts so they can be
                    ' colored like ordinary cells.
                    .ColumnHeaderVisible = False
                    .AddItem("")
                    .AddItem("")
                    .AddItem("")

                    ' Row 1 is merged from column 1 and from column 7 with the grid's merge value
                    ' 5, giving one title for each half; column 1's title text is written later by
                    ' AddSetIndex together with the reply's time.
                    .MergeColumnMatrix(1, 1) = 5
                    .MergeColumnMatrix(1, 7) = 5
                    .FontBoldMatrix(1, 1) = True
                    .TextAlignMatrix(1, 1) = clsGridList.TextAlign.TextAlignLefts
                    .TextMatrix(1, 7) = "Set Index50"
                    .FontBoldMatrix(1, 7) = True
                    .TextAlignMatrix(1, 7) = clsGridList.TextAlign.TextAlignLefts
                    .TextMatrix(2, 1) = "Index"
                    .TextMatrix(2, 2) = "Chg"
                    .TextMatrix(2, 3) = "%Chg"
                    .TextMatrix(2, 4) = "Deals"
                    .TextMatrix(2, 5) = "AccVal(M฿)"
                    .TextMatrix(2, 6) = "AccVol"

                    .TextMatrix(2, 7) = "Index"
                    .TextMatrix(2, 8) = "Chg"
                    .TextMatrix(2, 9) = "%Chg"
                    .TextMatrix(2, 10) = "Prev"
                    .TextMatrix(2, 11) = "High"
                    .TextMatrix(2, 12) = "Low"

                    ' Row 3 display formats: two decimals for index values, thousands separators
                    ' without decimals for columns 4 and 6.
                    .FormatStringMatrix(3, 1) = "#0.00"
                    .FormatStringMatrix(3, 2) = "#0.00"
                    .FormatStringMatrix(3, 3) = "#0.00"
                    .FormatStringMatrix(3, 4) = "#,##0"
                    .FormatStringMatrix(3, 5) = "#,##0.00"
                    .FormatStringMatrix(3, 6) = "#,##0"
                    .FormatStringMatrix(3, 7) = "#,##0.00"
                    .FormatStringMatrix(3, 8) = "#,##0.00"
                    .FormatStringMatrix(3, 9) = "#,##0.00"
                    .FormatStringMatrix(3, 10) = "#,##0.00"
                    .FormatStringMatrix(3, 11) = "#,##0.00"
                    .FormatStringMatrix(3, 12) = "#,##0.00"

                End If

                ' Runs on every call, so SetColor can reapply title and header colors after
                ' loading without rebuilding the grid.
                .ForeColorMatrix(1, 1) = m_FontHeaderColor
                .ForeColorMatrix(1, 7) = m_FontHeaderColor
                .BackColorMatrix(1, 1) = m_TitleBgColor
                .BackColorMatrix(1, 7) = m_TitleBgColor
                For i = 1 To 12
                    .BackColorMatrix(2, i) = m_HeaderBgColor
                    .ForeColorMatrix(2, i) = m_FontHeaderColor

                    ' Bold headers and right-aligned values are set only during the first build.
                    If Not Loaded Then
                        .FontBoldMatrix(2, i) = True
                        .TextAlignMatrix(3, i) = clsGridList.TextAlign.TextAlignRight
                    End If
                Next
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridSetIndex ", ex.Message)
        End Try
    End Sub
    '  / Add Sector

    Private Sub SetGridSector()
        ' Builds or recolors the sector table: title in row 1, headers in row 2 and twenty data
        ' rows, 3 to 22, which is the page size AddSector and the reply handler rely on.
        Try
            Dim i As Integer
            Call GetDC()
            With oGridlistSector
                If Not Loaded Then
                    ' Widths as percentages of the picture box: with 1000 pixels, column 1 is 80,
                    ' columns 2 to 7 are 70 each and columns 8 and 9 are 90 each.
                    .AddColumn("Sector", CSng((ColumnSector1 * PictureBox1.Width) / 100))
                    .AddColumn("Prev", CSng((ColumnSector2 * PictureBox1.Width) / 100))
                    .AddColumn("Last", CSng((ColumnSector2 * PictureBox1.Width) / 100))
                    .AddColumn("Chg", CSng((ColumnSector2 * PictureBox1.Width) / 100))
                    .AddColumn("%Chg", CSng((ColumnSector2 * PictureBox1.Width) / 100))
                    .AddColumn("High", CSng((ColumnSector2 * PictureBox1.Width) / 100))
                    .AddColumn("Low", CSng((ColumnSector2 * PictureBox1.Width) / 100))
                    .AddColumn("AccVol", CSng((ColumnSector3 * PictureBox1.Width) / 100))
                    .AddColumn("AccVal(K฿)", CSng((ColumnSector3 * PictureBox1.Width) / 100))
                    .ColumnHeaderVisible = False
                    .AddItem("")
                    .AddItem("")
                    .TextMatrix(2, 1) = "Sector"
                    .TextMatrix(2, 2) = "Prev"
                    .TextMatrix(2, 3) = "Last"
                    .TextMatrix(2, 4) = "Chg"
                    .TextMatrix(2, 5) = "%Chg"
                    .TextMatrix(2, 6) = "High"
                    .TextMatrix(2, 7) = "Low"
                    .TextMatrix(2, 8) = "AccVol"
                    .TextMatrix(2, 9) = "AccVal(K฿)"
                    ' Each data row is added and formatted here; prices show two decimals, while
                    ' volume and value show whole numbers.
                    For i = 3 To 22
                        .AddItem("")
                        .TextAlignMatrix(i, 1) = clsGridList.TextAlign.TextAlignLefts
                        .TextAlignMatrix(i, 2) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 3) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 4) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 5) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 6) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 7) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 8) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 9) = clsGridList.TextAlign.TextAlignRight
                        .FormatStringMatrix(i, 2) = "#,##0.00"
                        .FormatStringMatrix(i, 3) = "#,##0.00"
                        .FormatStringMatrix(i, 4) = "#,##0.00"
                        .FormatStringMatrix(i, 5) = "#,##0.00"
                        .FormatStringMatrix(i, 6) = "#,##0.00"
                        .FormatStringMatrix(i, 7) = "#,##0.00"
                        .FormatStringMatrix(i, 8) = "#,##0"
                        .FormatStringMatrix(i, 9) = "#,##0"
                        ' Columns 1, 3 and 4 are underlined, matching the columns whose
                        ' double-click raises DoubleClickColumn and whose hover shows the hand
                        ' cursor.
                        .TextUnderlineMatrix(i, 1) = True
                        .TextUnderlineMatrix(i, 3) = True
                        .TextUnderlineMatrix(i, 4) = True
                    Next
                    ' The title cell is merged across the table with merge value 8.
                    .MergeColumnMatrix(1, 1) = 8
                    .FontBoldMatrix(1, 1) = True
                    .TextAlignMatrix(1, 1) = clsGridList.TextAlign.TextAlignLefts
                    .TextMatrix(1, 1) = "Sector Indices"
                End If

                ' Header colors are reapplied on every call; bold is set only on the first build.
                For i = 1 To 9
                    .BackColorMatrix(2, i) = m_HeaderBgColor
                    .ForeColorMatrix(2, i) = m_FontHeaderColor
                    If Not Loaded Then .FontBoldMatrix(2, i) = True
                Next
                .ForeColorMatrix(1, 1) = m_FontHeaderColor
                .BackColorMatrix(1, 1) = m_TitleBgColor
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridSector ", ex.Message)
        End Try
    End Sub

    ' / Add Most Value Sector Ranking

    Private Sub SetGridMostValue()


        ' Builds or recolors the most-value ranking: title, headers and five data rows, 3 to 7, of
        ' four columns.
        Try
            Dim i As Integer
            Call GetDC()

            ' Underlines the top grid's value cells in columns 1, 2, 7 and 8, the cells whose
            ' double-click maps to the two index names; this runs on every call, including
            ' recoloring.
            With oGridlistSetIndex
                .TextUnderlineMatrix(3, 1) = True
                .TextUnderlineMatrix(3, 2) = True
                .TextUnderlineMatrix(3, 7) = True
                .TextUnderlineMatrix(3, 8) = True
            End With

            With oGridlistMostValue
                If Not Loaded Then
                    .AddColumn("Sector", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("Last", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("AccVol", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("AccVal(K฿)", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .ColumnHeaderVisible = False
                    .AddItem("")
                    .AddItem("")
                    ' Columns 1 and 2 are underlined for the hover and double-click handling;
                    ' volume and value show whole numbers.
                    For i = 3 To 7
                        .AddItem("")
                        .TextAlignMatrix(i, 1) = clsGridList.TextAlign.TextAlignLefts
                        .TextAlignMatrix(i, 2) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 3) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 4) = clsGridList.TextAlign.TextAlignRight
                        .TextUnderlineMatrix(i, 1) = True
                        .TextUnderlineMatrix(i, 2) = True
                        .FormatStringMatrix(i, 2) = "#,##0.00"
                        .FormatStringMatrix(i, 3) = "#,##0"
                        .FormatStringMatrix(i, 4) = "#,##0"
                    Next
                    .MergeColumnMatrix(1, 1) = 3
                    .FontBoldMatrix(1, 1) = True
                    .TextAlignMatrix(1, 1) = clsGridList.TextAlign.TextAlignLefts
                    .TextMatrix(1, 1) = "Most Value Sector Ranking"
                    .TextMatrix(2, 1) = "Sector"
                    .TextMatrix(2, 2) = "Last"
                    .TextMatrix(2, 3) = "AccVol"
                    .TextMatrix(2, 4) = "AccVal(K฿)"
                End If
                .BackColorMatrix(1, 1) = m_TitleBgColor
                .ForeColorMatrix(1, 1) = m_FontHeaderColor
                ' Column 4's header takes SortHeaderBgColor and the other three take
                ' HeaderBgColor.
                For i = 1 To 4
                    If i <> 4 Then
                        .BackColorMatrix(2, i) = m_HeaderBgColor
                    Else
                        .BackColorMatrix(2, i) = m_SortHeaderBgColor
                    End If
                    .ForeColorMatrix(2, i) = m_FontHeaderColor
                    If Not Loaded Then .FontBoldMatrix(2, i) = True
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetgridMostValue ", ex.Message)
        End Try
    End Sub

    Private Sub SetGridGainer()
        ' Builds or recolors the gainer ranking with the same five-row, four-column layout as the
        ' most-value grid.
        Try
            Dim i As Integer
            Call GetDC()
            With oGridlistGainer
                If Not Loaded Then
                    .AddColumn("Sector", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("Last", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("Chg", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("%Chg", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .ColumnHeaderVisible = False
                    .AddItem("")
                    .AddItem("")
                    For i = 3 To 7
                        .AddItem("")
                        .TextAlignMatrix(i, 1) = clsGridList.TextAlign.TextAlignLefts
                        .TextAlignMatrix(i, 2) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 3) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 4) = clsGridList.TextAlign.TextAlignRight
                        .TextUnderlineMatrix(i, 1) = True
                        .TextUnderlineMatrix(i, 2) = True
                        .TextUnderlineMatrix(i, 3) = True
                        .FormatStringMatrix(i, 2) = "#,##0.00"
                        .FormatStringMatrix(i, 3) = "#,##0.00"
                        .FormatStringMatrix(i, 4) = "#,##0.00"
                    Next
                    .MergeColumnMatrix(1, 1) = 3
                    .TextAlignMatrix(1, 1) = clsGridList.TextAlign.TextAlignLefts
                    .FontBoldMatrix(1, 1) = True
                    .TextMatrix(1, 1) = "Gainer Sector Ranking"
                    .TextMatrix(2, 1) = "Sector"
                    .TextMatrix(2, 2) = "Last"
                    .TextMatrix(2, 3) = "Chg"
                    .TextMatrix(2, 4) = "%Chg"
                End If
                ' The title background follows UpColor, so an UpColor change recolors this title
                ' through SetColor.
                .BackColorMatrix(1, 1) = m_UpColor
                .ForeColorMatrix(1, 1) = m_FontHeaderColor
                For i = 1 To 4
                    If i <> 4 Then
                        .BackColorMatrix(2, i) = m_HeaderBgColor
                    Else
                        .BackColorMatrix(2, i) = m_SortHeaderBgColor
                    End If
                    .FontBoldMatrix(2, i) = True
                    .ForeColorMatrix(2, i) = m_FontHeaderColor
                Next

            End With


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridGainer ", ex.Message)
        End Try
    End Sub

    Private Sub SetGridLoser()
        ' Builds or recolors the loser ranking with the gainer grid's layout.
        Try


            Dim i As Integer
            With oGridlistLoser
                If Not Loaded Then
                    .AddColumn("Sector", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("Last", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("Chg", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .AddColumn("%Chg", CSng((ColumnRank1 * PictureBox1.Width) / 100))
                    .ColumnHeaderVisible = False
                    .AddItem("")
                    .AddItem("")
                    For i = 3 To 7
                        .AddItem("")
                        .TextAlignMatrix(i, 1) = clsGridList.TextAlign.TextAlignLefts
                        .TextAlignMatrix(i, 2) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 3) = clsGridList.TextAlign.TextAlignRight
                        .TextAlignMatrix(i, 4) = clsGridList.TextAlign.TextAlignRight
                        .TextUnderlineMatrix(i, 1) = True
                        .TextUnderlineMatrix(i, 2) = True
                        .TextUnderlineMatrix(i, 3) = True
                        .FormatStringMatrix(i, 2) = "#,##0.00"
                        .FormatStringMatrix(i, 3) = "#,##0.00"
                        .FormatStringMatrix(i, 4) = "#,##0.00"
                    Next
                    .MergeColumnMatrix(1, 1) = 3
                    .TextAlignMatrix(1, 1) = clsGridList.TextAlign.TextAlignLefts
                    .FontBoldMatrix(1, 1) = True
                    .TextMatrix(1, 1) = "Loser Sector Ranking"
                    .TextMatrix(2, 1) = "Sector"
                    .TextMatrix(2, 2) = "Last"
                    .TextMatrix(2, 3) = "Chg"
                    .TextMatrix(2, 4) = "%Chg"
                End If
                ' The title background follows DownColor.
                .BackColorMatrix(1, 1) = m_DownColor
                .ForeColorMatrix(1, 1) = m_FontHeaderColor
                For i = 1 To 4
                    If i <> 4 Then
                        .BackColorMatrix(2, i) = m_HeaderBgColor
                    Else
                        .BackColorMatrix(2, i) = m_SortHeaderBgColor
                    End If
                    .FontBoldMatrix(2, i) = True
                    .ForeColorMatrix(2, i) = m_FontHeaderColor
                Next

            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridLoser ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies one streamed broadcast message to row 3 of the top grid. Each target cell first gets
    ''' its color, then its text; RefreshFontColor and RefreshTextMatrix redraw only cells that
    ''' actually changed, so no full repaint happens.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            Dim ValueD, ValueC, ChgC, PChgC, ChgD, PChgD As Double
            Dim ValueI, High, Low As Double
            Dim ChgI, PChgI As Double
            Dim MaxHigh, MaxLow As Double
            Dim mySum As Double
            ' Empty input is ignored, and so is every message while a web-service request is
            ' pending; the reply then rewrites these cells from its own data.
            If text = "" Then Exit Sub
            If Not FlagGetWS Then Exit Sub
            ' The parser keeps this message's type and fields until the next DataInMsg call.
            oMsg.DataInMsg(text)
            Select Case oMsg.MsgType
                ' "IU" fills the left half. A field that is not numeric makes CDbl throw, so the
                ' whole update is dropped and reported through SendErrorMsg.
                Case "IU"
                    ValueC = 0 : ChgC = 0 : PChgC = 0
                    ValueD = 0 : ChgD = 0 : PChgD = 0

                    ValueC = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IU.IU_SET_INDEX))
                    ChgC = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IU.IU_SET_CHANGE))
                    PChgC = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IU.IU_SET_PRCHANGE))
                    ValueD = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IU.IU_SET_VALUE))
                    ChgD = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IU.IU_SET_VOLUME))
                    PChgD = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IU.IU_SET_DEAL))
                    ' The volume and deal fields are shown in thousands: a volume of 2,500,000
                    ' becomes 2,500. Zero stays zero.
                    If ChgD <> 0 Then ChgD = ChgD / 1000
                    If PChgD <> 0 Then PChgD = PChgD / 1000

                    ' Columns 1 and 2 follow the sign of the change and column 3 the sign of the
                    ' percent change, so a change of -3.2 picks DownColor; columns 4 to 6 get
                    ' fixed colors.
                    RefreshFontColor(oGridlistSetIndex, 3, 1, GetCompareColor(0, ChgC))
                    RefreshFontColor(oGridlistSetIndex, 3, 2, GetCompareColor(0, ChgC))
                    RefreshFontColor(oGridlistSetIndex, 3, 3, GetCompareColor(0, PChgC))
                    RefreshFontColor(oGridlistSetIndex, 3, 4, m_VolumeColor)
                    RefreshFontColor(oGridlistSetIndex, 3, 5, m_ValueColor)
                    RefreshFontColor(oGridlistSetIndex, 3, 6, m_VolumeColor)

                    ' Column 4 receives the value field, column 5 the volume field in thousands
                    ' and column 6 the deal field in thousands.
                    RefreshTextMatrix(oGridlistSetIndex, 3, 1, ValueC)
                    RefreshTextMatrix(oGridlistSetIndex, 3, 2, ChgC)
                    RefreshTextMatrix(oGridlistSetIndex, 3, 3, PChgC)
                    RefreshTextMatrix(oGridlistSetIndex, 3, 4, ValueD)
                    RefreshTextMatrix(oGridlistSetIndex, 3, 5, ChgD)
                    RefreshTextMatrix(oGridlistSetIndex, 3, 6, PChgD)

                ' "IS" updates the right half; every field read is converted with CDbl, so a
                ' non-numeric one drops the update.
                Case "IS"
                    ValueI = 0 : Low = 0 : High = 0 : ChgI = 0 : PChgI = 0 : MaxHigh = 0 : MaxLow = 0 : mySum = 0

                    ValueI = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.IS_SMBID))

                    ' Only messages whose symbol-id field equals 95 are applied; any other id
                    ' leaves the grid unchanged.
                    If ValueI = 95 Then
                        ' Column 7 gets the value field, column 8 the price field, column 9 the
                        ' prev field and column 10 their difference computed below.
                        Low = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.IS_VALUE))
                        High = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.IS_PRICE))
                        ChgI = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.IS_PREV))
                        mySum = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.IS_VOLUME))
                        ' Value field minus price field: a value of 905.0 and a price of 3.5 give
                        ' 901.5 for column 10.
                        PChgI = (Low - High)

                        ' Column 11 is a running maximum: it keeps its shown number unless the
                        ' value field is at least that high and the volume field is positive. With
                        ' 950.5 shown and a value of 952 at positive volume it becomes 952. An
                        ' empty cell makes CDbl throw and drops the update.
                        MaxHigh = CDbl(oGridlistSetIndex.TextMatrix(3, 11))
                        If Not IsNumeric(MaxHigh) Then MaxHigh = 0
                        If (Low >= MaxHigh And mySum > 0) Then MaxHigh = Low
                        ' Column 12 is a running minimum with the same volume condition: 948
                        ' replaces a shown 950.5. A shown 0 is replaced only by a value of 0 or
                        ' less.
                        MaxLow = CDbl(oGridlistSetIndex.TextMatrix(3, 12))
                        If Not IsNumeric(MaxLow) Then MaxLow = 0
                        If (Low <= MaxLow And mySum > 0) Then MaxLow = Low

                        ' A zero price or prev field colors its cells with NoChgColor; otherwise
                        ' the sign decides.
                        If High <> 0 Then
                            RefreshFontColor(oGridlistSetIndex, 3, 7, GetCompareColor(0, High))
                            RefreshFontColor(oGridlistSetIndex, 3, 8, GetCompareColor(0, High))
                        Else
                            RefreshFontColor(oGridlistSetIndex, 3, 7, NoChgColor)
                            RefreshFontColor(oGridlistSetIndex, 3, 8, NoChgColor)
                        End If

                        If ChgI <> 0 Then
                            RefreshFontColor(oGridlistSetIndex, 3, 9, GetCompareColor(0, ChgI))
                        Else
                            RefreshFontColor(oGridlistSetIndex, 3, 9, NoChgColor)
                        End If
                        RefreshFontColor(oGridlistSetIndex, 3, 10, PrevColor)
                        ' Columns 11 and 12 compare the running extremes with column 10's
                        ' difference: an extreme above it gives UpColor, below it DownColor, and a
                        ' zero extreme gives NoChgColor.
                        If MaxHigh <> 0 Then
                            RefreshFontColor(oGridlistSetIndex, 3, 11, GetCompareColor(PChgI, MaxHigh))
                        Else
                            RefreshFontColor(oGridlistSetIndex, 3, 11, NoChgColor)
                        End If
                        If MaxLow <> 0 Then
                            RefreshFontColor(oGridlistSetIndex, 3, 12, GetCompareColor(PChgI, MaxLow))
                        Else
                            RefreshFontColor(oGridlistSetIndex, 3, 12, NoChgColor)
                        End If

                        ' Texts go in after the colors; a cell whose color and text both change is
                        ' drawn twice, the second time with both new.
                        RefreshTextMatrix(oGridlistSetIndex, 3, 7, Low)
                        RefreshTextMatrix(oGridlistSetIndex, 3, 8, High)
                        RefreshTextMatrix(oGridlistSetIndex, 3, 9, ChgI)
                        RefreshTextMatrix(oGridlistSetIndex, 3, 10, PChgI)
                        RefreshTextMatrix(oGridlistSetIndex, 3, 11, MaxHigh)
                        RefreshTextMatrix(oGridlistSetIndex, 3, 12, MaxLow)
                    End If
                Case "SI"


            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs its setup only once; later calls do nothing because Loaded is set in Finally even when
    ''' a step fails.
    ''' </summary>
    Public Sub LoadControl()
        Try


            If Not Loaded Then

                ' Page buttons stay off until the reply handler decides whether a second page
                ' exists.
                btnPrev.Enabled = False
                btnAfter.Enabled = False

                ' Order matters: GetDC supplies the shared Graphics that measuring and drawing
                ' need, SetTextArr supplies the samples, the grid builders add columns and rows
                ' before widths, fonts and positions are applied, and the request goes out last.
                Call GetDC()
                SetTextArr()
                SetGridSetIndex()
                SetGridSector()
                SetGridMostValue()

                SetGridGainer()
                SetGridLoser()
                ' Minimum widths are measured here but enforced only by ResizePictureBox on a
                ' resize or font change.
                SetMinColumnWidth()
                SetGridColor()
                SetBgColor()
                SetFontSize()
                SetFontName()
                ' Positions depend on the grids' heights and widths, so this follows the builders.
                SetPosition()
                ' Starts the first request; its reply fills all grids.
                Call GetWebService()

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Page Load ", ex.Message)
        Finally
            PictureBox1.Refresh()

            ' From here on the SetGrid routines only recolor, and resizes and appearance setters
            ' take effect.
            Loaded = True
        End Try
    End Sub
    Private Sub wcSectoralIndices_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Sample texts for the twelve top-grid columns; the width of each sample in the current font
    ''' becomes that column's minimum width.
    ''' </summary>
    Private Sub SetTextArr()
        Try


            arrTextColumn(0) = "000.00"
            arrTextColumn(1) = "0,000.00"
            arrTextColumn(2) = "00.000"
            arrTextColumn(3) = "00,000"
            arrTextColumn(4) = "AccVa"
            arrTextColumn(5) = "00,000"

            arrTextColumn(6) = "000.00"
            arrTextColumn(7) = "0.00"
            arrTextColumn(8) = "00.000"
            arrTextColumn(9) = "000.00"
            arrTextColumn(10) = "000.00"
            arrTextColumn(11) = "AccVa"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTextArr ", ex.Message)
        End Try
    End Sub

    Private Sub SetPosition()
        ' The button font is two points smaller than the grid font.
        Dim iFontD As Font = New Font(m_FontName, m_FontSize - 2)
        Try
            Try
                ' Top grid at the origin; sector table below it with a 6-pixel gap; most-value
                ' ranking at the same height, starting at the sector table's right edge.
                oGridlistSetIndex.TopPos = 0
                oGridlistSetIndex.LeftPos = 0

                oGridlistSector.TopPos = oGridlistSetIndex.Height + 6
                oGridlistSector.LeftPos = 0

                oGridlistMostValue.TopPos = oGridlistSetIndex.Height + 6
                oGridlistMostValue.LeftPos = oGridlistSector.Width

                ' The gainer grid's top is the most-value grid's Height plus 8 and the loser
                ' grid's top is the gainer grid's Height plus 8, all at the sector table's right
                ' edge.
                oGridlistGainer.TopPos = oGridlistMostValue.Height + 8
                oGridlistGainer.LeftPos = oGridlistSector.Width

                oGridlistLoser.TopPos = oGridlistGainer.Height + 8
                oGridlistLoser.LeftPos = oGridlistSector.Width

                ' Button widths are the measured widths of sample labels in the smaller font, so
                ' they grow with FontSize.
                btnPrev.Width = gDC.MeasureString(">>XX", iFontD).Width
                btnAfter.Width = gDC.MeasureString("<<XX", iFontD).Width
                btnRefresh.Width = gDC.MeasureString("XXRefreshXX", iFontD).Width

                btnRefresh.Height = oGridlistSetIndex.RowHeight + 2
                btnPrev.Height = oGridlistSetIndex.RowHeight
                btnAfter.Height = oGridlistSetIndex.RowHeight
                btnRefresh.Font = iFontD
                btnPrev.Font = iFontD
                btnAfter.Font = iFontD


                ' Page buttons start at 22 percent of the width, the after button directly right
                ' of the previous one: with 1000 pixels and a 40-pixel button they sit at 220 and
                ' 260.
                btnPrev.Left = 22 * PictureBox1.Width / 100
                btnAfter.Left = 22 * PictureBox1.Width / 100 + btnPrev.Width

                ' Three row heights plus 6 places the page buttons just below the top grid's three
                ' rows: with a row height of 20, at 66.
                btnPrev.Top = oGridlistSetIndex.RowHeight * 3 + 6
                btnAfter.Top = oGridlistSetIndex.RowHeight * 3 + 6



                btnRefresh.Top = 0
                ' The refresh button sits on the title row, its left edge 1.2 button widths in
                ' from the top grid's right edge: a grid width of 900 and a button of 80 give 804.
                btnRefresh.Left = oGridlistSetIndex.Width - (btnRefresh.Width * 1.2)


            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub SetPosition ", ex.Message)
            End Try
        Finally
            ' Only the local reference is dropped; the font is not disposed, as all three buttons
            ' hold it as their Font.
            iFontD = Nothing
        End Try
    End Sub
    '  / Get WebService

    Private Sub GetWebService()
        ' Sends a request only when none is pending. The three buttons are disabled and FlagGetWS
        ' cleared until ws_ReturnValueCompleted runs, so repeated clicks send nothing.
        Try
            Try

                If FlagGetWS Then

                    btnAfter.Enabled = False
                    btnPrev.Enabled = False
                    btnRefresh.Enabled = False

                    ' Asynchronous: returns at once and the reply arrives in
                    ' ws_ReturnValueCompleted. KeyAuth goes first, followed by the fixed arguments
                    ' "023" and an empty string.
                    ws.ReturnValueAsync(KeyAuth, "023", "")
                    RaiseEvent StartGetWS("", "")
                    RaiseEvent EnableLoading()
                    ' If ReturnValueAsync throws, this line is skipped and the flag stays True.
                    FlagGetWS = False

                End If
            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
            End Try
        Finally

        End Try
    End Sub

    ' / Refresh Text Matrix

    Private Sub RefreshTextMatrix( _
    ByRef oGrid As clsGridList.clsGridList, _
    ByVal Row As Integer, ByVal Col As Integer, ByVal Value As String)

        ' Writes one cell and redraws only that cell when its shown value would change. Value
        ' arrives as text; Double arguments are converted implicitly.
        Try

            Dim OldValue As String = ""
            Dim NewValue As String = ""
            OldValue = oGrid.TextMatrix(Row, Col)
            NewValue = Value

            ' Both sides are normalized to two decimals with thousands separators before
            ' comparing, so "1234.5" and 1234.50 count as equal and cause no redraw. Values that
            ' differ only after the second decimal, such as 12.341 and 12.344, are also treated as
            ' equal and the cell keeps its old text.
            If IsNumeric(OldValue) Then OldValue = Format(CDbl(OldValue), "#,##0.00")
            If IsNumeric(NewValue) Then NewValue = Format(CDbl(NewValue), "#,##0.00")

            If OldValue <> NewValue Then
                Call GetDC()

                ' The raw value is stored, not the normalized text, and DrawCell paints just this
                ' cell through a freshly created gDC.
                oGrid.TextMatrix(Row, Col) = Value
                oGrid.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshTextMatrix ", ex.Message)
        End Try
    End Sub

    ' / Refresh Font Color
    Private Sub RefreshFontColor( _
    ByRef oGrid As clsGridList.clsGridList, _
    ByVal Row As Integer, ByVal Col As Integer, ByVal Color As Color)
        ' Repaints the cell only if its fore color really changes, so repeated updates with the
        ' same color draw nothing.
        Try

            If oGrid.ForeColorMatrix(Row, Col) <> Color Then
                Call GetDC()
                oGrid.ForeColorMatrix(Row, Col) = Color
                oGrid.DrawCell(Row, Col, gDC)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor ", ex.Message)
        End Try
    End Sub

    ' / Add Sector
    Private Sub AddSector()
        ' Copies the sector list into the sector table's texts and colors for the current page. It
        ' only sets cell properties; the callers' PictureBox1.Refresh paints them.
        Try


            Dim i, j As Integer
            Dim oSector As clsSector
            Dim oSector2 As clsSector
            i = 0 : j = 0
            Call GetDC()
            With oGridlistSector
                ' Page 1: list item k goes to row k + 3, so items 0, 1 and 2 land in rows 3, 4 and
                ' 5.
                If m_PageSector = 1 Then
                    For i = 2 To oSectorList.Sectors.Count + 1
                        oSector = oSectorList.Sectors(i - 2)
                        oGridlistSector.TextMatrix(i + 1, 1) = oSector.Sector
                        oGridlistSector.TextMatrix(i + 1, 2) = oSector.Prev
                        oGridlistSector.TextMatrix(i + 1, 3) = oSector.Last
                        oGridlistSector.TextMatrix(i + 1, 4) = oSector.Chg
                        oGridlistSector.TextMatrix(i + 1, 5) = oSector.PChg
                        oGridlistSector.TextMatrix(i + 1, 6) = oSector.High
                        oGridlistSector.TextMatrix(i + 1, 7) = oSector.Low
                        oGridlistSector.TextMatrix(i + 1, 8) = oSector.Volume
                        oGridlistSector.TextMatrix(i + 1, 9) = oSector.Value
                        ' Columns 1, 3 and 4 follow the sign of the change and column 5 the sign
                        ' of the percent change; column 2 always uses PrevColor.
                        oGridlistSector.ForeColorMatrix(i + 1, 1) = GetCompareColor(0, CDbl(oSector.Chg))
                        oGridlistSector.ForeColorMatrix(i + 1, 2) = m_PrevColor
                        oGridlistSector.ForeColorMatrix(i + 1, 3) = GetCompareColor(0, CDbl(oSector.Chg))
                        oGridlistSector.ForeColorMatrix(i + 1, 4) = GetCompareColor(0, CDbl(oSector.Chg))
                        oGridlistSector.ForeColorMatrix(i + 1, 5) = GetCompareColor(0, CDbl(oSector.PChg))
                        ' High and low are compared with prev: prev 100 with high 102 gives
                        ' UpColor, low 98 gives DownColor, and a low equal to prev gives
                        ' NoChgColor.
                        oGridlistSector.ForeColorMatrix(i + 1, 6) = GetCompareColor(CDbl(oSector.Prev), CDbl(oSector.High))
                        oGridlistSector.ForeColorMatrix(i + 1, 7) = GetCompareColor(CDbl(oSector.Prev), CDbl(oSector.Low))
                        oGridlistSector.ForeColorMatrix(i + 1, 8) = m_VolumeColor
                        oGridlistSector.ForeColorMatrix(i + 1, 9) = m_ValueColor
                    Next
                Else
                    ' Page 2 starts at list item 20 in row 3 and counts rows in j; with 27
                    ' sectors, items 20 to 26 fill rows 3 to 9.
                    j = 3
                    For i = 20 To oSectorList.Sectors.Count - 1
                        oSector2 = oSectorList.Sectors(i)
                        oGridlistSector.TextMatrix(j, 1) = oSector2.Sector
                        oGridlistSector.TextMatrix(j, 2) = oSector2.Prev
                        oGridlistSector.TextMatrix(j, 3) = oSector2.Last
                        oGridlistSector.TextMatrix(j, 4) = oSector2.Chg
                        oGridlistSector.TextMatrix(j, 5) = oSector2.PChg
                        oGridlistSector.TextMatrix(j, 6) = oSector2.High
                        oGridlistSector.TextMatrix(j, 7) = oSector2.Low
                        oGridlistSector.TextMatrix(j, 8) = oSector2.Volume
                        oGridlistSector.TextMatrix(j, 9) = oSector2.Value
                        oGridlistSector.ForeColorMatrix(j, 1) = GetCompareColor(0, CDbl(oSector2.Chg))
                        oGridlistSector.ForeColorMatrix(j, 2) = m_PrevColor
                        oGridlistSector.ForeColorMatrix(j, 3) = GetCompareColor(0, CDbl(oSector2.Chg))
                        oGridlistSector.ForeColorMatrix(j, 4) = GetCompareColor(0, CDbl(oSector2.Chg))
                        oGridlistSector.ForeColorMatrix(j, 5) = GetCompareColor(0, CDbl(oSector2.PChg))
                        oGridlistSector.ForeColorMatrix(j, 6) = GetCompareColor(CDbl(oSector2.Prev), CDbl(oSector2.High))
                        oGridlistSector.ForeColorMatrix(j, 7) = GetCompareColor(CDbl(oSector2.Prev), CDbl(oSector2.Low))
                        oGridlistSector.ForeColorMatrix(j, 8) = m_VolumeColor
                        oGridlistSector.ForeColorMatrix(j, 9) = m_ValueColor
                        j = j + 1
                    Next
                    ' Rows after the last item, up to row 22, have their text blanked: rows 10 to
                    ' 22 in the 27-sector case. Their colors are left as they were.
                    For i = j To 22
                        oGridlistSector.TextMatrix(i, 1) = ""
                        oGridlistSector.TextMatrix(i, 2) = ""
                        oGridlistSector.TextMatrix(i, 3) = ""
                        oGridlistSector.TextMatrix(i, 4) = ""
                        oGridlistSector.TextMatrix(i, 5) = ""
                        oGridlistSector.TextMatrix(i, 6) = ""
                        oGridlistSector.TextMatrix(i, 7) = ""
                        oGridlistSector.TextMatrix(i, 8) = ""
                        oGridlistSector.TextMatrix(i, 9) = ""
                    Next
                End If
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawSector ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Classifies InputValue against CompareValue: greater gives UpColor, smaller DownColor, equal
    ''' NoChgColor. Most callers pass 0 as CompareValue to color by sign, so (0, -1.5) gives
    ''' DownColor; high and low cells pass the previous value instead.
    ''' </summary>
    Private Function GetCompareColor( _
    ByVal CompareValue As Double, _
    ByVal InputValue As Double) As Drawing.Color

        Try
            If InputValue > CompareValue Then Return m_UpColor
            If InputValue < CompareValue Then Return m_DownColor
            Return m_NoChgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetCompareColor", ex.Message)
        End Try
    End Function



    '  / Refresh manual

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Manual refresh; GetWebService itself refuses while a request is pending.
        Try
            GetWebService()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Button1_Click", ex.Message)
        End Try
    End Sub

    Private Sub btnAfter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAfter.Click
        Try
            ' Shows the second page and swaps which page button is enabled; the repaint in Finally
            ' runs even after an error.
            m_PageSector = 2
            Call AddSector()
            btnPrev.Enabled = True
            btnAfter.Enabled = False

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub btnAfter_Click ", ex.Message)
        Finally
            Me.PictureBox1.Refresh()
        End Try
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        Try
            ' Back to the first page, rewritten from list item 0 into row 3 onward.
            m_PageSector = 1
            Call AddSector()
            btnPrev.Enabled = False
            btnAfter.Enabled = True
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub btnPrev_Click ", ex.Message)
        Finally
            Me.PictureBox1.Refresh()
        End Try
    End Sub

    '  / Define MouseClick

    Private Sub PictureBox1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick, btnRefresh.MouseClick, btnAfter.MouseClick, btnPrev.MouseClick
        ' One handler serves clicks on the picture box and on all three buttons.
        RaiseEvent Active()
    End Sub
    '  / Define MouseDoubleClick

    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        ' Turns a double-click into DoubleClickColumn. Each grid is hit-tested in turn through
        ' OnMouseDown and only data rows, row 3 and below, count. The type argument is "i" for the
        ' top grid, "s" for the three rankings and "n" for the sector table.
        Dim Symbol As String
        Dim Row As Integer
        Dim Col As Integer
        Try


            ' Ignored while a request is pending.
            If Not FlagGetWS Then Exit Sub

            Symbol = "" : Row = 0 : Col = 0
            'Set Index
            If oGridlistSetIndex.OnMouseDown(e.X, e.Y) Then
                Row = oGridlistSetIndex.RowSel
                Col = oGridlistSetIndex.ColSel
                ' Columns 1 and 2 report "SET" and columns 7 and 8 report "SET50", the underlined
                ' cells of row 3; other columns raise nothing.
                If e.X > oGridlistSetIndex.LeftPos And e.Y > oGridlistSetIndex.TopPos And Row > 2 Then
                    If Col = 1 Or Col = 2 Then
                        Symbol = "SET"
                        RaiseEvent DoubleClickColumn(Symbol, Row, Col, "i")

                    ElseIf Col = 7 Or Col = 8 Then
                        Symbol = "SET50"
                        RaiseEvent DoubleClickColumn(Symbol, Row, Col, "i")

                    End If
                End If
            End If
            ' The name comes from column 1 of the clicked row; empty rows raise nothing and only
            ' columns 1 and 2 count.
            If oGridlistMostValue.OnMouseDown(e.X, e.Y) Then
                Row = oGridlistMostValue.RowSel
                Col = oGridlistMostValue.ColSel
                If e.X > oGridlistMostValue.LeftPos And e.Y > oGridlistMostValue.TopPos And Row > 2 Then
                    Symbol = oGridlistMostValue.TextMatrix(Row, 1)
                    If Symbol <> "" Then
                        If Col = 1 Or Col = 2 Then
                            RaiseEvent DoubleClickColumn(Symbol, Row, Col, "s")
                        End If
                    End If
                End If
            End If

            ' Gainer and loser rows raise the event for any column, as long as the row has a name.
            If oGridlistGainer.OnMouseDown(e.X, e.Y) Then
                Row = oGridlistGainer.RowSel
                Col = oGridlistGainer.ColSel
                If e.X > oGridlistGainer.LeftPos And e.Y > oGridlistGainer.TopPos And Row > 2 Then
                    Symbol = oGridlistGainer.TextMatrix(Row, 1)
                    If Symbol <> "" Then
                        RaiseEvent DoubleClickColumn(Symbol, Row, Col, "s")
                    End If

                End If
            End If

            If oGridlistLoser.OnMouseDown(e.X, e.Y) Then
                Row = oGridlistLoser.RowSel
                Col = oGridlistLoser.ColSel
                If e.X > oGridlistLoser.LeftPos And e.Y > oGridlistLoser.TopPos And Row > 2 Then
                    Symbol = oGridlistLoser.TextMatrix(Row, 1)
                    If Symbol <> "" Then
                        RaiseEvent DoubleClickColumn(Symbol, Row, Col, "s")
                    End If

                End If
            End If

            ' The sector table sits at the left edge, so its horizontal test is against its width;
            ' only columns 1, 3 and 4, the underlined ones, raise the event.
            If oGridlistSector.OnMouseDown(e.X, e.Y) Then
                Row = oGridlistSector.RowSel
                Col = oGridlistSector.ColSel
                If e.X < oGridlistSector.Width And e.Y > oGridlistSector.TopPos And Row > 2 Then
                    Symbol = oGridlistSector.TextMatrix(Row, 1)
                    If Symbol <> "" Then
                        If Col = 1 Or Col = 3 Or Col = 4 Then
                            RaiseEvent DoubleClickColumn(Symbol, Row, Col, "n")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", ex.Message)
        End Try
    End Sub

    '  / Define MouseDown

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' On mouse-down, the first grid whose OnMouseDown reports a hit and whose bounds contain
        ' the point handles the press and the rest are skipped. OpenWith is raised in every case,
        ' with an empty name for header rows or empty space, and Drag only when a name was found.
        Dim Symbol As String = ""
        Dim TextColor As System.Drawing.Color = Nothing
        Dim Row As Integer = 0
        Dim Col As Integer = 0
        Try

            ' Ignored while a request is pending.
            If Not FlagGetWS Then Exit Sub

            ' Top grid: columns 1 to 6 give "SET" with the color of the first value cell, columns
            ' 7 to 12 give "SET50" with the color of column 8's value cell.
            If oGridlistSetIndex.OnMouseDown(e.X, e.Y) And _
            (e.X >= oGridlistSetIndex.LeftPos And e.X <= oGridlistSetIndex.LeftPos + oGridlistSetIndex.Width) And _
                (e.Y >= oGridlistSetIndex.TopPos And e.Y <= oGridlistSetIndex.TopPos + oGridlistSetIndex.Height) Then
                Row = oGridlistSetIndex.RowSel
                Col = oGridlistSetIndex.ColSel
                If Row > 2 And Col < 7 Then
                    Symbol = "SET"
                    TextColor = oGridlistSetIndex.ForeColorMatrix(3, 1)
                ElseIf Row > 2 And Col >= 7 Then
                    Symbol = "SET50"
                    TextColor = oGridlistSetIndex.ForeColorMatrix(3, 8)
                End If
                RaiseEvent OpenWith(Symbol)

                If Symbol <> "" Then
                    RaiseEvent Drag(Symbol, TextColor)
                End If

                Exit Sub

            ElseIf oGridlistMostValue.OnMouseDown(e.X, e.Y) And _
            (e.X >= oGridlistMostValue.LeftPos And e.X <= oGridlistMostValue.LeftPos + oGridlistMostValue.Width) And _
                (e.Y >= oGridlistMostValue.TopPos And e.Y <= oGridlistGainer.TopPos) Then

                ' The most-value grid's vertical range ends at the gainer grid's top rather than
                ' at its own height, and the gainer grid's range ends at the loser grid's top.
                Row = oGridlistMostValue.RowSel
                Col = oGridlistMostValue.ColSel
                If Row > 2 Then
                    TextColor = oGridlistMostValue.ForeColorMatrix(Row, 1)
                    Symbol = oGridlistMostValue.TextMatrix(Row, 1)
                End If
                RaiseEvent OpenWith(Symbol)
                If Symbol <> "" Then
                    RaiseEvent Drag(Symbol, TextColor)
                End If

                Exit Sub

            ElseIf oGridlistGainer.OnMouseDown(e.X, e.Y) And _
            (e.X >= oGridlistGainer.LeftPos And e.X <= oGridlistGainer.LeftPos + oGridlistGainer.Width) And _
                (e.Y >= oGridlistGainer.TopPos And e.Y <= oGridlistLoser.TopPos) Then
                ' Name and color come from column 1 of the pressed row, whichever column was
                ' pressed.
                Row = oGridlistGainer.RowSel
                Col = oGridlistGainer.ColSel
                If Row > 2 Then
                    Symbol = oGridlistGainer.TextMatrix(Row, 1)
                    TextColor = oGridlistGainer.ForeColorMatrix(Row, 1)
                End If
                RaiseEvent OpenWith(Symbol)
                If Symbol <> "" Then
                    RaiseEvent Drag(Symbol, TextColor)
                End If
                Exit Sub

            ElseIf oGridlistLoser.OnMouseDown(e.X, e.Y) And _
            (e.X >= oGridlistLoser.LeftPos And e.X <= oGridlistLoser.LeftPos + oGridlistLoser.Width) And _
                (e.Y >= oGridlistLoser.TopPos And e.Y <= oGridlistLoser.TopPos + oGridlistLoser.Height) Then
                Row = oGridlistLoser.RowSel
                Col = oGridlistLoser.ColSel
                If Row > 2 Then
                    Symbol = oGridlistLoser.TextMatrix(Row, 1)
                    TextColor = oGridlistLoser.ForeColorMatrix(Row, 1)
                End If
                RaiseEvent OpenWith(Symbol)
                If Symbol <> "" Then
                    RaiseEvent Drag(Symbol, TextColor)
                End If

                Exit Sub

            ElseIf oGridlistSector.OnMouseDown(e.X, e.Y) And _
            (e.X >= oGridlistSector.LeftPos And e.X <= oGridlistSector.LeftPos + oGridlistSector.Width) And _
                (e.Y >= oGridlistSector.TopPos And e.Y <= oGridlistSector.TopPos + oGridlistSector.Height) Then
                ' The sector table is tested last; a hit on a data row yields the sector name and
                ' its color.
                Row = oGridlistSector.RowSel
                Col = oGridlistSector.ColSel
                If Row > 2 Then
                    Symbol = oGridlistSector.TextMatrix(Row, 1)
                    TextColor = oGridlistSector.ForeColorMatrix(Row, 1)
                End If
                RaiseEvent OpenWith(Symbol)

                If Symbol <> "" Then
                    RaiseEvent Drag(Symbol, TextColor)
                End If
                Exit Sub
            End If
            ' Reached only when no grid matched; the host still receives OpenWith with an empty
            ' name.
            RaiseEvent OpenWith(Symbol)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub

    '  / Define MouseMove

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' Forwards the pointer to each grid whose region test passes; the grids then raise the
        ' MouseOver and MouseLeave events handled below. Grids not yet created are skipped.
        Try

            If oGridlistSector IsNot Nothing Then
                If e.X < oGridlistSector.Width And e.Y > oGridlistSector.TopPos Then
                    oGridlistSector.OnMouseOver(e.X, e.Y)
                End If
            End If
            If oGridlistMostValue IsNot Nothing Then
                If e.X > oGridlistMostValue.LeftPos And e.Y > oGridlistMostValue.TopPos Then
                    oGridlistMostValue.OnMouseOver(e.X, e.Y)
                End If

            End If
            If oGridlistGainer IsNot Nothing Then
                If e.X > oGridlistGainer.LeftPos And e.Y > oGridlistGainer.TopPos Then
                    oGridlistGainer.OnMouseOver(e.X, e.Y)
                End If

            End If
            If oGridlistLoser IsNot Nothing Then
                If e.X > oGridlistLoser.LeftPos And e.Y > oGridlistLoser.TopPos Then
                    oGridlistLoser.OnMouseOver(e.X, e.Y)
                End If

            End If
            If oGridlistSetIndex IsNot Nothing Then
                If e.X > oGridlistSetIndex.LeftPos And e.Y > oGridlistSetIndex.TopPos Then
                    oGridlistSetIndex.OnMouseOver(e.X, e.Y)
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseMove ", ex.Message)
        End Try
    End Sub

    '  / Define Paint
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint

        ' Draws every grid onto the paint event's Graphics, top grid first and loser grid last,
        ' columns before rows. An exception in one grid stops drawing of the grids after it.
        Try
            oGridlistSetIndex.DrawColumns(e.Graphics)
            oGridlistSetIndex.DrawRows(e.Graphics)

            oGridlistSector.DrawColumns(e.Graphics)
            oGridlistSector.DrawRows(e.Graphics)

            oGridlistMostValue.DrawColumns(e.Graphics)
            oGridlistMostValue.DrawRows(e.Graphics)

            oGridlistGainer.DrawColumns(e.Graphics)
            oGridlistGainer.DrawRows(e.Graphics)

            oGridlistLoser.DrawColumns(e.Graphics)
            oGridlistLoser.DrawRows(e.Graphics)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Paint", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            ' Before LoadControl finishes the grids have no columns, so resizes are ignored;
            ' afterwards the columns are recomputed and the whole picture box invalidated.
            If Loaded Then
                ResizePictureBox()
                PictureBox1.Invalidate()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Resize", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes every column width from the picture box width, then repositions the grids and
    ''' buttons.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try


            Dim rWidth As Long = 0
            Dim iWidth As Integer = 0
            Dim i As Integer

            ' A picture box with zero width or height leaves the layout unchanged.
            If (PictureBox1.Width > 0 And PictureBox1.Height > 0) Then

                For i = 0 To 11
                    ' Top-grid column width is its percentage of the picture box, rounded to a
                    ' whole number and raised to the measured minimum: width 500 gives 8 × 500 /
                    ' 100 = 40 for column 1, or 52 if its sample measured 52. The widths add up in
                    ' iWidth.
                    rWidth = arrColSetIndex(i) * PictureBox1.Width / 100

                    If rWidth < arrMinWidthColumn(i) Then
                        rWidth = arrMinWidthColumn(i)
                    End If
                    oGridlistSetIndex.ColumnWidth(i + 1) = rWidth
                    iWidth = iWidth + rWidth
                Next i

                ' The other grids use percentages of iWidth rather than of the picture box, so
                ' they stay aligned with the top grid even when minimum widths made it wider:
                ' iWidth 1000 gives a sector table of 680 and rankings of 320, together 1000.
                oGridlistSector.ColumnWidth(1) = ColumnSector1 * iWidth / 100
                oGridlistSector.ColumnWidth(2) = ColumnSector2 * iWidth / 100
                oGridlistSector.ColumnWidth(3) = ColumnSector2 * iWidth / 100
                oGridlistSector.ColumnWidth(4) = ColumnSector2 * iWidth / 100
                oGridlistSector.ColumnWidth(5) = ColumnSector2 * iWidth / 100
                oGridlistSector.ColumnWidth(6) = ColumnSector2 * iWidth / 100
                oGridlistSector.ColumnWidth(7) = ColumnSector2 * iWidth / 100
                oGridlistSector.ColumnWidth(8) = ColumnSector3 * iWidth / 100
                oGridlistSector.ColumnWidth(9) = ColumnSector3 * iWidth / 100


                ' Each ranking column is 8 percent of iWidth, so 80 when iWidth is 1000.
                oGridlistMostValue.ColumnWidth(1) = ColumnRank1 * iWidth / 100
                oGridlistMostValue.ColumnWidth(2) = ColumnRank1 * iWidth / 100
                oGridlistMostValue.ColumnWidth(3) = ColumnRank1 * iWidth / 100
                oGridlistMostValue.ColumnWidth(4) = ColumnRank1 * iWidth / 100

                oGridlistGainer.ColumnWidth(1) = ColumnRank1 * iWidth / 100
                oGridlistGainer.ColumnWidth(2) = ColumnRank1 * iWidth / 100
                oGridlistGainer.ColumnWidth(3) = ColumnRank1 * iWidth / 100
                oGridlistGainer.ColumnWidth(4) = ColumnRank1 * iWidth / 100

                oGridlistLoser.ColumnWidth(1) = ColumnRank1 * iWidth / 100
                oGridlistLoser.ColumnWidth(2) = ColumnRank1 * iWidth / 100
                oGridlistLoser.ColumnWidth(3) = ColumnRank1 * iWidth / 100
                oGridlistLoser.ColumnWidth(4) = ColumnRank1 * iWidth / 100
                Call GetDC()
                ' Positions depend on the new widths, so the layout step follows.
                SetPosition()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox ", ex.Message)
        End Try
    End Sub

    '  / Set Color for group control
    Private Sub SetColor()
        ' Reapplies everything that depends on colors: with Loaded set, the SetGrid routines only
        ' recolor titles and headers, and the Add routines rewrite the stored reply data, which
        ' recomputes each cell's up, down or unchanged color. Callers repaint afterwards.
        Try

            SetGridSetIndex()
            SetGridSector()
            SetGridMostValue()
            SetGridGainer()
            SetGridLoser()
            AddSetIndex()
            AddSetIndex50()
            AddSector()
            AddRankingValue()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetColor ", ex.Message)
        End Try
    End Sub

    '  / Get DC
    Private Sub GetDC()
        ' Disposes the previous Graphics, creates a new one from the picture box handle and gives
        ' the same instance to all five grids.
        Try
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = Graphics.FromHwnd(PictureBox1.Handle)
            oGridlistSetIndex.gDC = gDC
            oGridlistSector.gDC = gDC
            oGridlistMostValue.gDC = gDC
            oGridlistGainer.gDC = gDC
            oGridlistLoser.gDC = gDC
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetDC ", ex.Message)
        End Try
    End Sub

    '  / Addset Index
    Private Sub AddSetIndex()
        ' Copies the last reply's SET fields into row 3 from column 1 and the DATETIME text into
        ' the title.
        Try


            Dim i As Integer

            ' Each "#" in the time text is followed by a space in the title, so "A#B" shows as "A#
            ' B".
            oGridlistSetIndex.TextMatrix(1, 1) = "Set Index     Date Time " & strTime.Replace("#", "# ")

            If SetIndexValue IsNot Nothing Then
                For i = 0 To UBound(SetIndexValue)
                    oGridlistSetIndex.TextMatrix(3, i + 1) = SetIndexValue(i)
                Next i

                ' Columns 1 to 3 all follow the sign of the second field, the change; with fewer
                ' than two fields this lookup throws after the texts were written, and the error
                ' is reported.
                oGridlistSetIndex.ForeColorMatrix(3, 1) = GetCompareColor(0, CDbl(SetIndexValue(1)))
                oGridlistSetIndex.ForeColorMatrix(3, 2) = GetCompareColor(0, CDbl(SetIndexValue(1)))
                oGridlistSetIndex.ForeColorMatrix(3, 3) = GetCompareColor(0, CDbl(SetIndexValue(1)))
                oGridlistSetIndex.ForeColorMatrix(3, 4) = m_ValueColor
                oGridlistSetIndex.ForeColorMatrix(3, 5) = m_ValueColor
                oGridlistSetIndex.ForeColorMatrix(3, 6) = m_VolumeColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddSetIndex ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the SET50 fields into row 3, columns 7 to 12, and colors them.
    ''' </summary>
    Private Sub AddSetIndex50()
        Try


            Dim i As Integer

            ' Before a reply with SET50 data arrives, six zeros are shown, and the zero checks
            ' below give them NoChgColor.
            If SetIndex50 Is Nothing Then
                SetIndex50 = Split("0.00;0.00;0.00;0.00;0.00;0.00", ";")
            End If

            If SetIndex50 IsNot Nothing Then
                For i = 0 To UBound(SetIndex50)
                    oGridlistSetIndex.TextMatrix(3, i + 7) = SetIndex50(i)
                Next i

                ' Columns 7 to 9 follow the sign of field 1, with zero giving NoChgColor; a
                ' non-numeric field leaves their old colors.
                If IsNumeric(SetIndex50(1)) Then
                    If CDbl(SetIndex50(1)) <> 0 Then
                        oGridlistSetIndex.ForeColorMatrix(3, 7) = GetCompareColor(0, CDbl(SetIndex50(1)))
                        oGridlistSetIndex.ForeColorMatrix(3, 8) = GetCompareColor(0, CDbl(SetIndex50(1)))
                        oGridlistSetIndex.ForeColorMatrix(3, 9) = GetCompareColor(0, CDbl(SetIndex50(1)))
                    Else
                        oGridlistSetIndex.ForeColorMatrix(3, 7) = m_NoChgColor
                        oGridlistSetIndex.ForeColorMatrix(3, 8) = m_NoChgColor
                        oGridlistSetIndex.ForeColorMatrix(3, 9) = m_NoChgColor
                    End If
                End If

                oGridlistSetIndex.ForeColorMatrix(3, 10) = m_PrevColor

                ' Columns 11 and 12 compare fields 4 and 5 with field 3, the prev value shown in
                ' column 10: prev 900 with field 4 at 910 gives UpColor, field 5 at 895 gives
                ' DownColor.
                If IsNumeric(SetIndex50(4)) Then
                    If CDbl(SetIndex50(4)) <> 0 Then
                        oGridlistSetIndex.ForeColorMatrix(3, 11) = GetCompareColor(CDbl(SetIndex50(3)), CDbl(SetIndex50(4)))
                    Else
                        oGridlistSetIndex.ForeColorMatrix(3, 11) = m_NoChgColor
                    End If
                End If

                If Microsoft.VisualBasic.IsNumeric(SetIndex50(5)) Then
                    If CDbl(SetIndex50(5)) <> 0 Then
                        oGridlistSetIndex.ForeColorMatrix(3, 12) = GetCompareColor(CDbl(SetIndex50(3)), CDbl(SetIndex50(5)))
                    Else
                        oGridlistSetIndex.ForeColorMatrix(3, 12) = m_NoChgColor
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddSetIndex50 ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Each grid's rows are blanked, then its list fills it from row 3, in list order.
    ''' </summary>
    Private Sub AddRankingValue()
        ' List item i - 2 goes to row i + 1, so item 0 lands in row 3; blanking touches only text,
        ' so rows that receive data get their colors overwritten here while blanked rows keep old
        ' colors.
        Try

            Dim i As Integer

            Dim oSector As clsSector
            ' The array literal lets one loop blank text columns 1 to 4 from row 3 to the last row
            ' in all three ranking grids.
            For Each oGrid As clsGridList.clsGridList In {oGridlistMostValue, oGridlistGainer, oGridlistLoser}
                For i = 3 To oGrid.Rows
                    oGrid.TextMatrix(i, 1) = ""
                    oGrid.TextMatrix(i, 2) = ""
                    oGrid.TextMatrix(i, 3) = ""
                    oGrid.TextMatrix(i, 4) = ""
                Next
            Next
            ' MOST records carry no change, so columns 1 and 2 are colored by the change looked up
            ' by name in the sector list; a name not found gives 0 and NoChgColor.
            If oMostValList IsNot Nothing Then
                For i = 2 To oMostValList.Sectors.Count + 1
                    oSector = oMostValList.Sectors(i - 2)
                    oGridlistMostValue.TextMatrix(i + 1, 1) = oSector.Sector
                    oGridlistMostValue.TextMatrix(i + 1, 2) = oSector.Last
                    oGridlistMostValue.TextMatrix(i + 1, 3) = oSector.Volume
                    oGridlistMostValue.TextMatrix(i + 1, 4) = oSector.Value
                    oGridlistMostValue.ForeColorMatrix(i + 1, 1) = GetCompareColor(0, CDbl(oSector.Chg))
                    oGridlistMostValue.ForeColorMatrix(i + 1, 2) = GetCompareColor(0, CDbl(oSector.Chg))
                    oGridlistMostValue.ForeColorMatrix(i + 1, 3) = m_VolumeColor
                    oGridlistMostValue.ForeColorMatrix(i + 1, 4) = m_ValueColor
                Next
            End If

            ' Gainer rows: columns 1 to 3 follow the sign of the change and column 4 the sign of
            ' the percent change.
            If oGainerList IsNot Nothing Then
                For i = 2 To oGainerList.Sectors.Count + 1
                    oSector = oGainerList.Sectors(i - 2)
                    oGridlistGainer.TextMatrix(i + 1, 1) = oSector.Sector
                    oGridlistGainer.TextMatrix(i + 1, 2) = oSector.Last
                    oGridlistGainer.TextMatrix(i + 1, 3) = oSector.Chg
                    oGridlistGainer.TextMatrix(i + 1, 4) = oSector.PChg
                    oGridlistGainer.ForeColorMatrix(i + 1, 1) = GetCompareColor(0, CDbl(oSector.Chg))
                    oGridlistGainer.ForeColorMatrix(i + 1, 2) = GetCompareColor(0, CDbl(oSector.Chg))
                    oGridlistGainer.ForeColorMatrix(i + 1, 3) = GetCompareColor(0, CDbl(oSector.Chg))
                    oGridlistGainer.ForeColorMatrix(i + 1, 4) = GetCompareColor(0, CDbl(oSector.PChg))
                Next
            End If
            ' An empty loser list clears the rows once more; otherwise rows are filled and colored
            ' like the gainer grid.
            If oLoserList IsNot Nothing Then
                If oLoserList.Sectors.Count = 0 Then
                    For i = 3 To oGridlistLoser.Rows
                        If oGridlistLoser.TextMatrix(i, 1) <> "" Then
                            oGridlistLoser.TextMatrix(i, 1) = ""
                            oGridlistLoser.TextMatrix(i, 2) = ""
                            oGridlistLoser.TextMatrix(i, 3) = ""
                            oGridlistLoser.TextMatrix(i, 4) = ""
                        End If
                    Next
                Else
                    For i = 2 To oLoserList.Sectors.Count + 1
                        oSector = oLoserList.Sectors(i - 2)
                        oGridlistLoser.TextMatrix(i + 1, 1) = oSector.Sector
                        oGridlistLoser.TextMatrix(i + 1, 2) = oSector.Last
                        oGridlistLoser.TextMatrix(i + 1, 3) = oSector.Chg
                        oGridlistLoser.TextMatrix(i + 1, 4) = oSector.PChg
                        oGridlistLoser.ForeColorMatrix(i + 1, 1) = GetCompareColor(0, CDbl(oSector.Chg))
                        oGridlistLoser.ForeColorMatrix(i + 1, 2) = GetCompareColor(0, CDbl(oSector.Chg))
                        oGridlistLoser.ForeColorMatrix(i + 1, 3) = GetCompareColor(0, CDbl(oSector.Chg))
                        oGridlistLoser.ForeColorMatrix(i + 1, 4) = GetCompareColor(0, CDbl(oSector.PChg))
                    Next
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddMostValue ", ex.Message)
        End Try
    End Sub

    '  / Event Returnvalue Complete

    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        ' Handles the reply to GetWebService. The reply is records separated by "|", each starting
        ' with a tag before "#" and, for most tags, semicolon-separated fields after it; each
        ' record goes into the stored index fields or one of the four lists, which are then copied
        ' into the grids. Finally always re-enables requests and updates the page buttons.
        Try


            Dim sText As String
            Dim arrText As String()
            Dim arr As String()
            Dim arr1 As String()
            Dim ex As Exception

            Dim oSector As clsSector
            Dim oMostVal As clsSector
            Dim oGainer As clsSector
            Dim oLoser As clsSector
            Dim i As Integer

            Try
                sText = ""
                ' Reading Result throws when the call failed; the text then becomes empty, no
                ' record matches, and the grids are refilled from the emptied lists.
                Try
                    sText = e.Result
                Catch ex
                    sText = ""
                End Try

                arr1 = Nothing
                arr1 = Split(CStr(sText), "|")
                arr = Nothing
                arrText = Nothing
                ' All four lists are cleared before parsing, so each reply replaces the previous
                ' data rather than adding to it; SetIndexValue, strTime and SetIndex50 are
                ' replaced only when their record is present.
                oSectorList.Sectors.Clear()
                oMostValList.Sectors.Clear()
                oGainerList.Sectors.Clear()
                oLoserList.Sectors.Clear()


                For i = 0 To UBound(arr1)
                    ' Only the tag before the first "#" selects the case; unknown tags are
                    ' skipped.
                    arr = Split(arr1(i), "#")

                    Select Case arr(0)
                        Case "SET"
                            ' Mid skips the tag and its "#": "SET#" is four characters, so Mid
                            ' from position 5 leaves the fields, and "SET#1;2" gives "1;2". Every
                            ' other case starts at its tag length plus two the same way.
                            SetIndexValue = Split(Mid(arr1(i), 5), ";")
                        Case "DATETIME"
                            ' The DATETIME text is kept whole, not split.
                            strTime = Mid(arr1(i), 9)
                        Case "SET50"
                            SetIndex50 = Split(Mid(arr1(i), 7), ";")
                        Case "SECTOR"
                            ' Nine fields per sector in fixed order: name, prev, last, change,
                            ' percent change, high, low, volume, value.
                            arrText = Split(Mid(arr1(i), 8), ";")
                            oSector = New clsSector

                            With oSector
                                .Sector = arrText(0)
                                .Prev = CDbl(arrText(1))
                                .Last = CDbl(arrText(2))
                                .Chg = CDbl(arrText(3))
                                .PChg = CDbl(arrText(4))
                                .High = CDbl(arrText(5))
                                .Low = CDbl(arrText(6))
                                ' Volume must convert to a Long; a non-numeric field throws, which
                                ' ends the parse with the lists holding only the records before it
                                ' and skips the Add calls below.
                                .Volume = CLng(arrText(7))
                                .Value = CDbl(arrText(8))
                            End With
                            oSectorList.Sectors.Add(oSector)
                        Case "MOST"
                            arrText = Split(Mid(arr1(i), 6), ";")
                            oMostVal = New clsSector
                            With oMostVal
                                .Sector = arrText(0)
                                .Last = CDbl(arrText(1))
                                .Volume = CLng(arrText(2))
                                .Value = CDbl(arrText(3))
                                ' The change is looked up by name among sectors already parsed, so
                                ' a MOST record gets a change only if its SECTOR record came
                                ' earlier in the reply.
                                .Chg = GetSectorChgBySectorName(.Sector)
                            End With
                            oMostValList.Sectors.Add(oMostVal)
                        Case "GAINER"
                            arrText = Split(Mid(arr1(i), 8), ";")
                            oGainer = New clsSector
                            With oGainer
                                .Sector = arrText(0)
                                .Last = CDbl(arrText(1))
                                .Chg = CDbl(arrText(2))
                                .PChg = CDbl(arrText(3))
                            End With
                            oGainerList.Sectors.Add(oGainer)
                        Case "LOSER"
                            arrText = Split(Mid(arr1(i), 7), ";")
                            oLoser = New clsSector
                            With oLoser
                                .Sector = arrText(0)
                                .Last = CDbl(arrText(1))
                                .Chg = CDbl(arrText(2))
                                .PChg = CDbl(arrText(3))
                            End With
                            oLoserList.Sectors.Add(oLoser)
                    End Select
                Next
                ' Grid cells are refreshed from the parsed data only when the whole parse
                ' succeeded.
                AddSetIndex()
                AddSetIndex50()
                AddSector()
                AddRankingValue()
            Catch ex
                RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
            End Try
        Finally
            ' Runs on success and failure alike, re-enabling DataIn, mouse handling and new
            ' requests.
            FlagGetWS = True
            RaiseEvent LoadComplete("", "")
            RaiseEvent Disableloading()
            PictureBox1.Refresh()

            ' On page 1 the next-page button is enabled only when the list exceeds the twenty rows
            ' of one page: 27 sectors enable it, 20 do not. On page 2 the previous-page button
            ' stays on.
            If m_PageSector = 1 Then
                If oSectorList.Sectors.Count <= 20 Then
                    btnAfter.Enabled = False
                Else
                    btnAfter.Enabled = True
                End If

            Else
                btnPrev.Enabled = True
                btnAfter.Enabled = False
            End If
            btnRefresh.Enabled = True

        End Try
    End Sub

    '  / Get Sector Change compare with SectorName
    Private Function GetSectorChgBySectorName(ByVal strSector As String) As Double
        ' Case-insensitive match on the trimmed sector name; returns the first match's change, or
        ' 0 when nothing matches or the lookup fails.
        Try


            If oSectorList IsNot Nothing Then
                For Each osec As clsSector In oSectorList.Sectors
                    If osec.Sector.Trim().ToUpper() = strSector.Trim().ToUpper() Then
                        Return osec.Chg
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetSectorChg ", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Raises MouseLeaveColumn with False, then restores the default cursor when the pointer leaves
    ''' a data cell with text in columns 1, 3 or 4, or any data cell in column 9.
    ''' </summary>
    Private Sub oGridlistSector_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlistSector.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)

            If Row > 2 And Col = 1 Then
                If oGridlistSector.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If

            End If
            If Row > 2 And Col = 3 Then
                If oGridlistSector.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If

            End If
            If Row > 2 And Col = 4 Then
                If oGridlistSector.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If

            End If
            If Row > 2 And Col = 9 Then
                Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistSector_MouseLeave ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hovering over a non-numeric cell, such as a sector name or a header, sends its text through
    ''' MouseOverColumn; numeric cells send an empty string.
    ''' </summary>
    Private Sub oGridlistSector_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlistSector.MouseOver
        Try

            If Not IsNumeric(oGridlistSector.TextMatrix(Row, Col)) Then

                RaiseEvent MouseOverColumn(oGridlistSector.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If


            ' A hand cursor marks non-empty data cells in columns 1, 3 and 4, the columns that
            ' react to a double-click.
            If Row > 2 And Col = 1 Then
                If oGridlistSector.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If
            If Row > 2 And Col = 3 Then
                If oGridlistSector.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If
            If Row > 2 And Col = 4 Then
                If oGridlistSector.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If

            ' The value column always gets the default cursor.
            If Row > 2 And Col = 9 Then
                Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistSector_MouseOver ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving a non-empty data cell in column 1 or 2 restores the default cursor.
    ''' </summary>
    Private Sub oGridlistMostValue_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlistMostValue.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)

            If Row > 2 And Col = 1 Then
                If oGridlistMostValue.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If

            End If
            If Row > 2 And Col = 2 Then
                If oGridlistMostValue.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistMostValue_MouseLeave ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same hover rule as the sector table; the hand cursor covers columns 1 and 2, the columns the
    ''' double-click handler accepts for this grid.
    ''' </summary>
    Private Sub oGridlistMostValue_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlistMostValue.MouseOver
        Try

            If Not IsNumeric(oGridlistMostValue.TextMatrix(Row, Col)) Then

                RaiseEvent MouseOverColumn(oGridlistMostValue.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If
            If Row > 2 And Col = 1 Then
                If oGridlistMostValue.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If
            If Row > 2 And Col = 2 Then
                If oGridlistMostValue.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistMostValue_MouseOver ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving a non-empty data cell in columns 1 to 3 restores the default cursor.
    ''' </summary>
    Private Sub oGridlistGainer_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlistGainer.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)

            If Row > 2 And Col = 1 Then
                If oGridlistGainer.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default

                End If

            End If

            If Row > 2 And Col = 2 Then
                If oGridlistGainer.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default

                End If

            End If

            If Row > 2 And Col = 3 Then
                If oGridlistGainer.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default

                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistGainer_MouseLeave ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Non-numeric cell text goes to MouseOverColumn; non-empty data cells in columns 1 to 3, the
    ''' underlined ones, get the hand cursor.
    ''' </summary>
    Private Sub oGridlistGainer_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlistGainer.MouseOver
        Try

            If Not IsNumeric(oGridlistGainer.TextMatrix(Row, Col)) Then

                RaiseEvent MouseOverColumn(oGridlistGainer.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If


            If Row > 2 And Col = 1 Then
                If oGridlistGainer.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If

            If Row > 2 And Col = 2 Then
                If oGridlistGainer.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If

            If Row > 2 And Col = 3 Then
                If oGridlistGainer.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistGainer_MouseOver ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as the gainer grid's leave handler.
    ''' </summary>
    Private Sub oGridlistLoser_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlistLoser.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)

            If Row > 2 And Col = 1 Then
                If oGridlistLoser.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If

            End If

            If Row > 2 And Col = 2 Then
                If oGridlistLoser.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If

            End If

            If Row > 2 And Col = 3 Then
                If oGridlistLoser.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistLoser_MouseLeave ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Same rules as the gainer grid's hover handler.
    ''' </summary>
    Private Sub oGridlistLoser_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlistLoser.MouseOver
        Try

            If Not IsNumeric(oGridlistLoser.TextMatrix(Row, Col)) Then

                RaiseEvent MouseOverColumn(oGridlistLoser.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Row > 2 And Col = 1 Then
                If oGridlistLoser.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If

            If Row > 2 And Col = 2 Then
                If oGridlistLoser.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If

            If Row > 2 And Col = 3 Then
                If oGridlistLoser.TextMatrix(Row, Col) <> "" Then
                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistLoser_MouseOver ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving a data cell in columns 1, 2, 7 or 8 restores the default cursor; here the cell's
    ''' text is not checked.
    ''' </summary>
    Private Sub oGridlistSetIndex_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlistSetIndex.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)

            If Row >= 3 Then
                If Col = 1 Or Col = 2 Or Col = 7 Or Col = 8 Then

                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default

                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistSetIndex_MouseLeave ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Hand cursor over row 3 and below in columns 1, 2, 7 and 8, the cells that double-click to
    ''' "SET" or "SET50"; non-numeric text still goes to MouseOverColumn.
    ''' </summary>
    Private Sub oGridlistSetIndex_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlistSetIndex.MouseOver
        Try

            If Not IsNumeric(oGridlistSetIndex.TextMatrix(Row, Col)) Then

                RaiseEvent MouseOverColumn(oGridlistSetIndex.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If
            If Row >= 3 Then
                If Col = 1 Or Col = 2 Or Col = 7 Or Col = 8 Then

                    Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand

                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlistSetIndex_MouseOver ", ex.Message)
        End Try
    End Sub
End Class
