''' <summary>
''' The main app: one tab page a widget, and a log of the errors and requests the widgets report.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' The service address, key and excluded categories are read from the settings once, when the
    ''' form is built. Each Add…Page call copies them into its widget, so later changes reach only
    ''' pages added afterwards.
    ''' </summary>
    Public ServiceUrl As String = My.Settings.ServiceUrl
    Public FeedUrl As String = My.Settings.FeedUrl
    Public KeyAuth As String = My.Settings.KeyAuth
    Public ExceptCategory As String = My.Settings.ExceptCategory
    ''' <summary>
    ''' These collections are handed to widgets by reference. LoadLists refills the same instances
    ''' (Clear, then add) instead of assigning new ones, so every widget holding one sees the same
    ''' content.
    ''' </summary>
    Public Symbols As New AutoCompleteStringCollection
    Public Sectors As New Dictionary(Of String, String)
    Public IndustriesSET As New Dictionary(Of String, String)
    Public IndustriesMAI As New Dictionary(Of String, String)
    ''' <summary>
    ''' Widgets that get each feed line through FeedLine. They are typed Object, so DataIn is called
    ''' late-bound and is only found when the first line arrives.
    ''' </summary>
    Public FeedWidgets As New List(Of Object)
    Public SymbolsSET As New List(Of String)
    Public SymbolNames As New Dictionary(Of String, String)
    Public Warrants As New AutoCompleteStringCollection

    ''' <summary>
    ''' Appends a time-stamped line and scrolls it into view. It touches the list box, so it must
    ''' run on the UI thread; ReadFeed reaches it through BeginInvoke. Widgets' SendErrorMsg events
    ''' are wired straight to it.
    ''' </summary>
    Public Sub AddLog(ByVal SubName As String, ByVal ErrorMsg As String)
        Me.lstLog.Items.Add(Now.ToString("HH:mm:ss") & "  " & SubName & ": " & ErrorMsg)
        Me.lstLog.TopIndex = Me.lstLog.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Fills the symbol universe, the sectors and the industries (name → broadcast id) from the market service (code 000).
    ''' </summary>
    Public Sub LoadLists()
        ' One Try covers all seven requests. The first failure is logged and skips the rest, so
        ' later lists keep their old content. A list cleared just before its request failed stays
        ' empty.
        Try
            ' Using disposes the client after the last request.
            Using ws As New TorneRel.Libraries.WebService.wsRef.Service()
                ws.Url = Me.ServiceUrl
                Me.Symbols.Clear()
                ' The reply is a "|"-separated list. Split of an empty reply gives one empty
                ' string, so the collection then holds a single "" entry.
                Me.Symbols.AddRange(Split(ws.ReturnValue(Me.KeyAuth, "000", "SYMBOL"), "|"))
                ' Replies passed to FillList have the form "name;id|name;id".
                Me.FillList(Me.Sectors, ws.ReturnValue(Me.KeyAuth, "000", "SECTOR"))
                Me.FillList(Me.IndustriesSET, ws.ReturnValue(Me.KeyAuth, "000", "INDUSTRY"))
                Me.FillList(Me.IndustriesMAI, ws.ReturnValue(Me.KeyAuth, "000", "INDUSTRYMAI"))
                Me.SymbolsSET.Clear()
                Me.SymbolsSET.AddRange(Split(ws.ReturnValue(Me.KeyAuth, "000", "SYMBOLSET"), "|"))
                Me.FillList(Me.SymbolNames, ws.ReturnValue(Me.KeyAuth, "000", "SYMBOLNAME"))
                Me.Warrants.Clear()
                Me.Warrants.AddRange(Split(ws.ReturnValue(Me.KeyAuth, "000", "WARRANT"), "|"))
            End Using
        Catch ex As Exception
            Me.AddLog("LoadLists", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each "|" item is split at ";": part 0 is the key and part 1 the value, and any further parts
    ''' are ignored. For example, "Energy;12|Banking;7" gives Energy→12 and Banking→7. A repeated
    ''' key keeps its last value. An item without ";", such as an empty reply, makes pair(1) throw
    ''' an IndexOutOfRangeException, which LoadLists catches.
    ''' </summary>
    Private Sub FillList(ByVal list As Dictionary(Of String, String), ByVal reply As String)
        ' Clearing first means the dictionary shared with the widgets holds only this reply's
        ' pairs.
        list.Clear()
        For Each item As String In Split(reply, "|")
            Dim pair() As String = Split(item, ";")
            list(pair(0)) = pair(1)
        Next
    End Sub

    ''' <summary>
    ''' The widget must be the first control added to its page. ShowPage and frmMain_KeyDown find it
    ''' as Controls(0), so anything else added to the page has to come after it.
    ''' </summary>
    Public Function AddPage(ByVal Title As String, ByVal Widget As Control) As TabPage
        Dim page As New TabPage(Title)
        Widget.Dock = DockStyle.Fill
        page.Controls.Add(Widget)
        Me.tcWidgets.TabPages.Add(page)
        Return page
    End Function

    ''' <summary>
    ''' Shows the text a widget raises with MouseOverColumn in the tooltip, near the mouse over that widget, for the
    ''' tooltip's usual time; an empty text or its MouseLeaveColumn hides it.
    ''' </summary>
    Private Sub ShowTip(ByVal widget As Control, ByVal Text As String)
        If Text = "" Then
            Me.ttColumn.Hide(widget)
        Else
            ' The tip appears at the cursor in the widget's client coordinates, moved 12 right and
            ' 16 down so it is not under the pointer. It stays for the tooltip's AutoPopDelay.
            Me.ttColumn.Show(Text, widget, widget.PointToClient(Cursor.Position) + New Size(12, 16), Me.ttColumn.AutoPopDelay)
        End If
    End Sub

    Public Function AddMostActiveByPeriodPage() As prjMostActiveByPeriod.wcMostActiveByPeriod
        Dim widget As New prjMostActiveByPeriod.wcMostActiveByPeriod()
        ' This page only reports its errors. It gets no service address or key here.
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        Me.AddPage("Most Active by Period", widget)
        Return widget
    End Function

    Public Function AddComparativeRelativeStrengthPage() As ComparativeRelativeStrength.ucComparativeRelativeStrength
        Dim widget As New ComparativeRelativeStrength.ucComparativeRelativeStrength()
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        Me.AddPage("Comparative Relative Strength", widget)
        Return widget
    End Function

    Public Function AddBrowserPage() As draveVo.Utillities.WebBrowser.ucWebBrowserWebView2
        Dim widget As New draveVo.Utillities.WebBrowser.ucWebBrowserWebView2()
        widget.ShowToolStrip = True
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        ' The browser's other events only write to the log. NavigationCompleted logs the length of
        ' the page's text rather than the text itself.
        AddHandler widget.SendInformaionMsg, Sub(Msg) Me.AddLog("Browser", Msg)
        AddHandler widget.ItemChanged, Sub(url, title, sender) Me.AddLog("ItemChanged", url & "  " & title)
        AddHandler widget.NavigationCompleted, Sub(sender, e, content) Me.AddLog("NavigationCompleted", content.Length & " characters of text")
        AddHandler widget.ClickOpenLinkNewWindow, Sub(url) Me.AddLog("ClickOpenLinkNewWindow", url)
        ' The browser starts on an empty page.
        widget.Source = New Uri("about:blank")
        Me.AddPage("Browser", widget)
        Return widget
    End Function

    ''' <summary>
    ''' The SmartGrid example: its table exists from the widget's Load on (when its page is first shown),
    ''' so the grid is built then, in FillSmartGrid.
    ''' </summary>
    Public Function AddSmartGridPage() As TorneRel.Windows.Forms.SmartGrid.SmartGrid
        Dim widget As New TorneRel.Windows.Forms.SmartGrid.SmartGrid()
        AddHandler widget.Load, AddressOf Me.FillSmartGrid
        ' Each edit confirmed with Enter is logged with its row, column and new text.
        AddHandler widget.TextChangedWithEnter, Sub(RowIndex, ColumnIndex, Text) Me.AddLog("SmartGrid", "row " & RowIndex & ", column " & ColumnIndex & ": " & Text)
        Me.AddPage("Smart Grid", widget)
        Return widget
    End Function

    ''' <summary>
    ''' A small order list: a merged title row, then editable cells (Side picks from a list).
    ''' </summary>
    Private Sub FillSmartGrid(ByVal sender As Object, ByVal e As EventArgs)
        ' The sender is the grid whose Load fired, so the same handler would serve any SmartGrid
        ' wired to it.
        Dim grid As TorneRel.Windows.Forms.SmartGrid.SmartGrid = DirectCast(sender, TorneRel.Windows.Forms.SmartGrid.SmartGrid)
        ' Three orders of four fields each: Side, Volume, Price and an empty Note.
        Dim orders(,) As String = {{"Buy", "1000", "25.5", ""}, {"Sell", "500", "26", ""}, {"Buy", "2500", "25.25", ""}}
        Dim i As Integer
        Dim j As Integer
        grid.AddColumn("Side", 60, Color.Black, SystemColors.Control, TorneRel.Windows.Forms.SmartGrid.GridCell.CellStringAlignment.Center)
        grid.AddColumn("Volume", 80, Color.Black, SystemColors.Control, TorneRel.Windows.Forms.SmartGrid.GridCell.CellStringAlignment.Center)
        grid.AddColumn("Price", 70, Color.Black, SystemColors.Control, TorneRel.Windows.Forms.SmartGrid.GridCell.CellStringAlignment.Center)
        grid.AddColumn("Note", 160, Color.Black, SystemColors.Control, TorneRel.Windows.Forms.SmartGrid.GridCell.CellStringAlignment.Center)
        ' Adds one row more than there are orders. GetUpperBound(0) is 2, so i runs 0 to 3 and
        ' adds four rows: row 1 for the title and rows 2 to 4 for the orders.
        For i = 0 To orders.GetUpperBound(0) + 1
            grid.AddRow()
        Next
        grid.SetMatrix(1, 1, "Orders: click a cell, type, then Enter", Color.Navy, Color.LightYellow, grid.TableFontStyle, True, grid.TableGridColor, "", TorneRel.Windows.Forms.SmartGrid.GridCell.CellStringAlignment.Left)
        grid.MergeCell(1, 1, 0, 3)
        For i = 0 To orders.GetUpperBound(0)
            For j = 0 To 3
                ' The array counts from 0 and the grid from 1, with row 1 taken by the title. So
                ' order i goes to row i + 2 and field j to column j + 1; for example, orders(2, 1)
                ' lands in row 4, column 2.
                grid.TextMatrix(i + 2, j + 1) = orders(i, j)
            Next
            ' Volume and Price are written again with a number format. Under "#,##0.00", a price
            ' of 25.5 reads 25.50.
            grid.SetMatrix(i + 2, 2, orders(i, 1), Color.Black, Color.White, grid.TableFontStyle, True, grid.TableGridColor, "#,##0")
            grid.SetMatrix(i + 2, 3, orders(i, 2), Color.Black, Color.White, grid.TableFontStyle, True, grid.TableGridColor, "#,##0.00")
        Next
        ' "Buy;Sell" are the ";"-separated choices for column 1, Side.
        grid(1) = "Buy;Sell"
        For j = 1 To 4
            ' All four columns accept typed text.
            grid.ColumnAllowEditCellText(j) = True
        Next
        grid.RowAllowEditCellText = -1
        ' The grid is redrawn once, after every cell, merge and setting is in place.
        grid.RefreshGrid()
    End Sub

    Public Function AddForecastPage() As prjForecast.wcForecast
        Dim widget As New prjForecast.wcForecast()
        widget.Url = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        ' ExceptCategory is a ","-separated setting, and each part becomes one entry. An empty
        ' setting gives a list with one empty string.
        widget.ExceptCatgory = New List(Of String)(Split(Me.ExceptCategory, ","))
        ' The combo box shares the Symbols collection itself, the same instance LoadLists fills.
        widget.ComboBox.AutoCompleteCustomSource = Me.Symbols
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.DoubleClickColumn, Sub(NewIDs) Me.AddLog("Forecast DoubleClickColumn", NewIDs)
        AddHandler widget.Drag, Sub(strSymbol, Color) Me.AddLog("Forecast Drag", strSymbol)
        AddHandler widget.OpenWith, Sub(Symbol) Me.AddLog("Forecast OpenWith", Symbol)
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        ' The wait cursor shows from StartGetWs until LoadComplete, for each request to the
        ' service.
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("Forecast", widget)
        ' LoadControl comes after every property and handler is set, so the first load already
        ' uses the address, key and colours, and its events reach the handlers above.
        widget.LoadControl()
        ' The feed reaches this widget only once it is in FeedWidgets. StartFeed runs after every
        ' page is added, so no line arrives before then.
        Me.FeedWidgets.Add(widget)
        Return widget
    End Function

    ''' <summary>
    ''' The fundamental summary. Its Forecast button opens the symbol in the Forecast page, its View 246-2 button in the
    ''' Form 246-2 page. The widget has no colours of its own, so the host gives them.
    ''' </summary>
    Public Function AddFundamentalPage() As prjFundamental.wcFundamental
        Dim widget As New prjFundamental.wcFundamental()
        widget.Url = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.ExceptCatgory = New List(Of String)(Split(Me.ExceptCategory, ","))
        widget.ComboBox.AutoCompleteCustomSource = Me.Symbols
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.NorMalColor = Color.Yellow
        widget.FontColor = Color.Orange
        widget.FontRemarkColor = Color.Silver
        widget.SubHeaderBgColor = Color.DarkGray
        widget.FontHeaderColor = Color.White
        widget.HeaderBgColor = Color.Blue
        widget.FlashColor = Color.Coral
        widget.DateTimeColor = Color.White
        widget.ValueColor = Color.HotPink
        widget.BuyColor = Color.Lime
        widget.SellColor = Color.Red
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        ' ShowPage brings the Forecast page to the front and returns its widget, and setting
        ' SymbolList hands it the symbol. If no Forecast page exists, ShowPage throws.
        AddHandler widget.OpenForecast, Sub(Symbol) Me.ShowPage(Of prjForecast.wcForecast)().SymbolList = Symbol
        AddHandler widget.OpenForm246, Sub(Symbol) Me.ShowPage(Of prjForm246.wcForm246)().SymbolList = Symbol
        ' OpenFreeFloat carries no symbol, so the widget's current SymbolList is logged instead.
        AddHandler widget.OpenFreeFloat, Sub() Me.AddLog("Fundamental OpenFreeFloat", widget.SymbolList)
        AddHandler widget.DoubleClickColumn, Sub(NewIDs) Me.AddLog("Fundamental DoubleClickColumn", NewIDs)
        AddHandler widget.Drag, Sub(strSymbol, Color) Me.AddLog("Fundamental Drag", strSymbol)
        AddHandler widget.OpenWith, Sub(Symbol) Me.AddLog("Fundamental OpenWith", Symbol)
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("Fundamental", widget)
        widget.LoadControl()
        Me.FeedWidgets.Add(widget)
        Return widget
    End Function

    ''' <summary>
    ''' Each sector's impact on the SET index. Permission stays at the widget's default, so Auto Refresh stays hidden;
    ''' its refresh choices only pass through the settings ImpactAutoRefresh and ImpactRefreshTime.
    ''' </summary>
    Public Function AddImpactBySectorPage() As prjImpactBySector.wcImpactBySector
        Dim widget As New prjImpactBySector.wcImpactBySector()
        widget.URL = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.NoChgColor = Color.Yellow
        widget.FontHeaderColor = Color.White
        widget.HeaderBgColor = Color.Navy
        widget.SortHeaderBgColor = Color.Navy
        ' The saved refresh choices are restored before LoadControl. ItemChange writes them back,
        ' so the next start shows the last choice.
        widget.AutoRefresh = My.Settings.ImpactAutoRefresh
        widget.RefreshTime = My.Settings.ImpactRefreshTime
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.DoubleClickColumn, Sub(Symbol, Row, Col) Me.AddLog("Impact by Sector DoubleClickColumn", Symbol)
        AddHandler widget.Drag, Sub(strSymbol, oColor) Me.AddLog("Impact by Sector Drag", strSymbol)
        AddHandler widget.OpenWith, Sub(Symbol) Me.AddLog("Impact by Sector OpenWith", Symbol)
        AddHandler widget.ItemChange, Sub(bRefresh, strRefreshTime)
                                          My.Settings.ImpactAutoRefresh = bRefresh
                                          My.Settings.ImpactRefreshTime = strRefreshTime
                                      End Sub
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("Impact by Sector", widget)
        ' This widget is not added to FeedWidgets, so feed lines never reach it.
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' The Form 246-2 filings of a symbol.
    ''' </summary>
    Public Function AddForm246Page() As prjForm246.wcForm246
        Dim widget As New prjForm246.wcForm246()
        widget.Url = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.ComboBox.AutoCompleteCustomSource = Me.Symbols
        widget.FontHeaderColor = Color.White
        widget.HeaderBgColor = Color.Navy
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.Drag, Sub(strSymbol, Color) Me.AddLog("Form 246-2 Drag", strSymbol)
        AddHandler widget.OpenWith, Sub(Symbol) Me.AddLog("Form 246-2 OpenWith", Symbol)
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("Form 246-2", widget)
        ' The Form 246-2 page gets no feed lines either. Fundamental's OpenForm246 finds it
        ' through ShowPage.
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' The F-Score / G-Score checklist of a symbol, both score types enabled; the symbol and type shown last (settings
    ''' FScoreSymbol, FScoreType) are loaded on start.
    ''' </summary>
    Public Function AddFScoreGScorePage() As F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis
        Dim widget As New F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis()
        widget.DisplayFscore = True
        widget.DisplayGscore = True
        ' oListSymbols gets a copy of the symbols loaded so far. Unlike the combo boxes that share
        ' Symbols, it does not follow later refills.
        widget.oListSymbols.AddRange(Me.Symbols.Cast(Of String)())
        widget.URL = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.NormalColor = Color.Yellow
        widget.FontHeaderColor = Color.White
        widget.HeaderBgColor = Color.Navy
        widget.SubHeaderBgColor = Color.FromArgb(32, 32, 32)
        widget.RemarkColor = Color.Silver
        ' The last symbol and type are restored before LoadControls, so the first load shows them.
        widget.SymbolList = My.Settings.FScoreSymbol
        widget.TypeList = My.Settings.FScoreType
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.OpenWith, Sub(Symbol) Me.AddLog("F-Score / G-Score OpenWith", Symbol)
        AddHandler widget.ItemChange, Sub(symbol, type)
                                          My.Settings.FScoreSymbol = symbol
                                          My.Settings.FScoreType = type
                                      End Sub
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("F-Score / G-Score", widget)
        ' This widget's load method is LoadControls. ResizePictureBox comes after it, once the
        ' content exists.
        widget.LoadControls()
        widget.ResizePictureBox()
        Return widget
    End Function

    ''' <summary>
    ''' Brings the page of the hosted widget of that type to the front and returns the widget.
    ''' </summary>
    Private Function ShowPage(Of T As Control)() As T
        ' Searches the pages in tab order and takes the first whose Controls(0) is a T. When none
        ' matches, First throws InvalidOperationException, so a page of that type must have been
        ' added before any event can call this.
        Dim page As TabPage = Me.tcWidgets.TabPages.Cast(Of TabPage)().First(Function(p) TypeOf p.Controls(0) Is T)
        Me.tcWidgets.SelectedTab = page
        Return CType(page.Controls(0), T)
    End Function

    ''' <summary>
    ''' The user's list of sector indices: the saved list (setting SectorList) on eight rows, any sector of the market
    ''' in the editor; each change of a row is saved back.
    ''' </summary>
    Public Function AddSectorIndexPage() As prjSectorIndex.wcSectorIndex
        Dim widget As New prjSectorIndex.wcSectorIndex()
        widget.Url = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        ' Eight rows for the saved list of sectors.
        widget.SetRow = 8
        widget.DisplayVolume = True
        widget.SymbolList = My.Settings.SectorList
        ' Each sector name goes into both the autocomplete source and the drop-down list. The
        ' names are the keys of Sectors, so LoadLists must have run first.
        For Each name As String In Me.Sectors.Keys
            widget.ComboBox.AutoCompleteCustomSource.Add(name)
            widget.ComboBox.Items.Add(name)
        Next
        ' The widget gets the shared Sectors dictionary (name → broadcast id) itself, not a copy.
        widget.dictSectors = Me.Sectors
        widget.doAction = True
        widget.FontName = "Tahoma"
        widget.FontSize = 9
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.HeaderBgColor = Color.Blue
        widget.FontHeaderColor = Color.White
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.NoChgColor = Color.Yellow
        widget.ValueColor = Color.HotPink
        widget.VolumeColor = Color.Cyan
        widget.FlashColor = Color.Coral
        widget.Flash = True
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        ' The event's arguments are ignored. The whole SymbolList of the widget is saved on each
        ' change, so the setting always holds every row.
        AddHandler widget.ItemChange, Sub(Page, Symbol, Row) My.Settings.SectorList = widget.SymbolList
        AddHandler widget.DoubleClickColumn, Sub(Symbol, Row, Col) Me.AddLog("SectorIndex DoubleClickColumn", Symbol)
        AddHandler widget.Drag, Sub(Symbol, Color) Me.AddLog("SectorIndex Drag", Symbol)
        AddHandler widget.OpenWith, Sub(Symbol) Me.AddLog("SectorIndex OpenWith", Symbol)
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("Sector Index", widget)
        ' Here the widget joins FeedWidgets before LoadControl. That works as well, because the
        ' feed starts only after all pages exist.
        Me.FeedWidgets.Add(widget)
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' All industry indices, the SET and the mai tab, with volume and value.
    ''' </summary>
    Public Function AddIndustryIndexPage() As prjIndustryIndex.wcIndustryIndex
        Dim widget As New prjIndustryIndex.wcIndustryIndex()
        widget.URL = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.DisplayVolume = True
        widget.DisplayIndustryMAI = True
        ' Both industry dictionaries are passed as the shared instances that LoadLists filled.
        widget.dictIndustrySET = Me.IndustriesSET
        widget.dictIndustryMAI = Me.IndustriesMAI
        widget.FontName = "Tahoma"
        widget.FontSize = 9
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.HeaderBgColor = Color.Blue
        widget.FontHeaderColor = Color.White
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.NoChgColor = Color.Yellow
        widget.ValueColor = Color.HotPink
        widget.VolumeColor = Color.Cyan
        widget.DateTimeColor = Color.White
        widget.FlashColor = Color.Coral
        widget.Flash = True
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.DoubleClickColumn, Sub(Symbol, Row, Col) Me.AddLog("IndustryIndex DoubleClickColumn", Symbol)
        AddHandler widget.Drag, Sub(Symbol, Color) Me.AddLog("IndustryIndex Drag", Symbol)
        ' An empty symbol is not logged.
        AddHandler widget.OpenWith, Sub(Symbol) If Symbol <> "" Then Me.AddLog("IndustryIndex OpenWith", Symbol)
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("Industry Index", widget)
        Me.FeedWidgets.Add(widget)
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' The end-of-day summary of every main index, a tab a block, live from the feed. The market service gives the
    ''' optional SETWB, SET50FF and SET100FF blocks, so they are on. The page title shows the day of the summary.
    ''' </summary>
    Public Function AddMarketInfoPage() As prjMarketInfo.wcMarketInfo
        Dim widget As New prjMarketInfo.wcMarketInfo()
        widget.supportSetWB = True
        widget.IsSupportSET50FF = True
        widget.IsSupportSET100FF = True
        widget.Url = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.FontName = "Tahoma"
        widget.FontSize = 9
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.SubHeaderBgColor = Color.Navy
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.NoChgColor = Color.Yellow
        widget.PrevColor = Color.Goldenrod
        widget.ValueColor = Color.HotPink
        widget.VolumeColor = Color.Cyan
        widget.FlashColor = Color.Coral
        widget.Flash = True
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        ' The page is kept so that the LoadComplete handler below can retitle it.
        Dim page As TabPage = Me.AddPage("Market Info", widget)
        ' LoadComplete has two handlers, and both run on each raise. This one puts the widget's
        ' EndOfDay in the page title, and the one below clears the wait cursor without using the
        ' arguments.
        AddHandler widget.LoadComplete, Sub(Symbol, TypeSymbol) page.Text = "Market Info " & widget.EndOfDay
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.FeedWidgets.Add(widget)
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' The market overview: SET and SET50, the sector board, and the sectors of most value, the gainers and the losers.
    ''' </summary>
    Public Function AddSectoralIndicesPage() As prjSectoralIndices.wcSectoralIndices
        Dim widget As New prjSectoralIndices.wcSectoralIndices()
        widget.URL = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.FontName = "Tahoma"
        widget.FontSize = 9
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.NoChgColor = Color.Yellow
        widget.ValueColor = Color.HotPink
        widget.VolumeColor = Color.Cyan
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.DoubleClickColumn, Sub(Symbol, Row, Col, Type) Me.AddLog("Sectoral Indices DoubleClickColumn", Symbol & " (" & Type & ")")
        AddHandler widget.Drag, Sub(Symbol, Color) Me.AddLog("Sectoral Indices Drag", Symbol)
        AddHandler widget.OpenWith, Sub(Symbol) If Symbol <> "" Then Me.AddLog("Sectoral Indices OpenWith", Symbol)
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("Sectoral Indices", widget)
        Me.FeedWidgets.Add(widget)
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' Reads the feed (FeedUrl) on a background thread, one message a line, and hands each line to the DataIn of every
    ''' widget in FeedWidgets on the UI thread. A failed or closed connection is logged and opened again after a pause.
    ''' An empty FeedUrl leaves the widgets without the feed.
    ''' </summary>
    Public Sub StartFeed()
        ' With no address, no thread is started.
        If Me.FeedUrl = "" Then Exit Sub
        Dim reader As New Threading.Thread(AddressOf Me.ReadFeed)
        ' A background thread does not keep the process alive once the form has closed.
        reader.IsBackground = True
        reader.Start()
    End Sub

    Private Sub ReadFeed()
        ' Each pass opens one connection and reads it to its end. The loop ends only when the form
        ' is disposed.
        Do Until Me.IsDisposed
            Try
                ' GetResponse blocks until the server answers. A failure throws into the Catch
                ' below, which logs it before the pause.
                Using response As Net.WebResponse = Net.WebRequest.Create(Me.FeedUrl).GetResponse()
                    Using stream As New IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                        ' ReadLine blocks until a whole line arrives, and returns Nothing at the
                        ' end of the stream.
                        Dim line As String = stream.ReadLine()
                        Do Until line Is Nothing OrElse Me.IsDisposed
                            ' BeginInvoke queues FeedLine on the UI thread without waiting. The
                            ' lines reach the widgets in the order they were read, and the reader
                            ' does not wait for them to be handled.
                            Me.BeginInvoke(New Action(Of String)(AddressOf Me.FeedLine), line)
                            line = stream.ReadLine()
                        Loop
                    End Using
                End Using
                ' The stream ended without an error. This is logged, and the connection is opened
                ' again after the pause.
                If Not Me.IsDisposed Then Me.BeginInvoke(New Action(Of String, String)(AddressOf Me.AddLog), "ReadFeed", "the feed closed")
            Catch ex As Exception
                If Not Me.IsDisposed Then Me.BeginInvoke(New Action(Of String, String)(AddressOf Me.AddLog), "ReadFeed", ex.Message)
            End Try
            ' A five-second pause after every close or failure, so a server that is down is tried
            ' at most once every five seconds plus the time of the attempt.
            Threading.Thread.Sleep(5000)
        Loop
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, the same thread that adds widgets to FeedWidgets. Every widget gets
    ''' every line, in the order of the list. An exception from one widget's DataIn ends the loop
    ''' for that line, so the widgets after it miss it.
    ''' </summary>
    Private Sub FeedLine(ByVal text As String)
        For Each widget As Object In Me.FeedWidgets
            widget.DataIn(text)
        Next
    End Sub

    ''' <summary>
    ''' The fundamental status of a symbol: its values graded within a market ("Compare With": the SET markets for SET
    ''' symbols, MAI for the others); a level opens the ranking window, the F-Score or G-Score value the F-Score / G-Score
    ''' page. The symbol and market shown last (settings FundamentalStatusSymbol, FundamentalStatusMarket) are loaded on
    ''' start. PackageType stays at the widget's default.
    ''' </summary>
    Public Function AddFundamentalStatusPage() As prjFundamentalStatus.ucFundamentalStatus
        Dim widget As New prjFundamentalStatus.ucFundamentalStatus()
        widget.URL = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        ' The widget gets the shared list of SET symbols that LoadLists filled.
        widget.SymbolSetOnly = Me.SymbolsSET
        widget.ComboBoxAutoComplete.AutoCompleteCustomSource = Me.Symbols
        widget.AutoComplete = True
        widget.MarketStatus = My.Settings.FundamentalStatusMarket
        widget.SymbolList = My.Settings.FundamentalStatusSymbol
        widget.FontName = "Tahoma"
        widget.FontSize = 9
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.HeaderBgColor = Color.Blue
        widget.SubHeaderBgColor = Color.DimGray
        widget.SortHeaderBgColor = Color.Navy
        widget.FontHeaderColor = Color.White
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.NoChgColor = Color.Yellow
        widget.CeilingColor = Color.Cyan
        widget.FloorColor = Color.Magenta
        widget.ValueColor = Color.HotPink
        widget.VolumeColor = Color.Cyan
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        ' The title is set from SymbolNames only when the symbol is known. Otherwise the widget's
        ' title is left as it is.
        AddHandler widget.GetTitleSymbol, Sub(Symbol, ShareType) If Me.SymbolNames.ContainsKey(Symbol) Then widget.SetTitleSymbol(Me.SymbolNames(Symbol))
        AddHandler widget.DoubleClickCell, Sub(Symbol, Type)
                                               Dim score As F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis = Me.ShowPage(Of F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis)()
                                               ' The symbol in its box first, so that a change of type asks for that symbol only once.
                                               score.ComboBox.Text = Symbol
                                               ' The type is "13" when the widget names the clicked
                                               ' value G-Score, and "12" otherwise.
                                               score.TypeList = If(widget.GetValueName(Type) = "G-Score", "13", "12")
                                               score.SymbolList = Symbol
                                           End Sub
        ' Both choices are saved on each change, so the next start restores the market and the
        ' symbol.
        AddHandler widget.ItemChange, Sub()
                                          My.Settings.FundamentalStatusMarket = widget.MarketStatus
                                          My.Settings.FundamentalStatusSymbol = widget.SymbolList
                                      End Sub
        ' This widget marks its loading with EnableLoading and Disableloading instead of
        ' StartGetWs and LoadComplete.
        AddHandler widget.EnableLoading, Sub() widget.UseWaitCursor = True
        AddHandler widget.Disableloading, Sub() widget.UseWaitCursor = False
        AddHandler widget.Drag, Sub(Symbol, Color) Me.AddLog("Fundamental Status Drag", Symbol)
        AddHandler widget.OpenWith, Sub(Symbol) Me.AddLog("Fundamental Status OpenWith", Symbol)
        Me.AddPage("Fundamental Status", widget)
        Me.FeedWidgets.Add(widget)
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' Symbols ranked by the NVDR share of their trade value, for a market of the setting Markets, on the latest or an
    ''' earlier trading day; the market chosen last (setting NvdrSymbolType) is shown on start.
    ''' </summary>
    Public Function AddPercentNvdrTradeValueRankingPage() As prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking
        Dim widget As New prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking()
        ' Markets is the setting's list of markets, the same list the Fundamental Ranking page
        ' splits at ";".
        widget.SymbolType = My.Settings.Markets
        widget.IndexSaveSymbolType = My.Settings.NvdrSymbolType
        widget.URL = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.FontName = "Tahoma"
        widget.FontSize = 9
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.HeaderColor = Color.Blue
        widget.HeaderSortColor = Color.Navy
        widget.FontHeaderColor = Color.White
        widget.ComboBoxColor = Color.White
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.NoChgColor = Color.Yellow
        widget.CeilingColor = Color.Cyan
        widget.FloorColor = Color.Magenta
        widget.ValueColor = Color.HotPink
        widget.FlashColor = Color.Coral
        widget.Flash = True
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.DoubleClickColumn, Sub(Symbol, Row, Col, ColName) Me.AddLog("NVDR Ranking DoubleClickColumn", Symbol & " " & ColName)
        AddHandler widget.Drag, Sub(Symbol, Color) Me.AddLog("NVDR Ranking Drag", Symbol)
        AddHandler widget.OpenWith, Sub(Symbol) If Symbol <> "" Then Me.AddLog("NVDR Ranking OpenWith", Symbol)
        ' Only the index of the chosen market is saved. At start it goes back into
        ' IndexSaveSymbolType before LoadControl.
        AddHandler widget.ItemChange, Sub() My.Settings.NvdrSymbolType = widget.IndexSaveSymbolType
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Me.AddPage("%NVDR Trade Value", widget)
        Me.FeedWidgets.Add(widget)
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' Symbols ranked by the growth of a reported figure: the ranking types and periods come from the setting
    ''' RankingPermission, the groups are the markets of the setting Markets and the sectors. Share hands a picture to the
    ''' main app. The choices of the last Go and the layout (settings Ranking…) are given back on start.
    ''' </summary>
    Public Function AddFundamentalRankingPage() As FundamantalRanking.ucFundamantalRanking
        Dim widget As New FundamantalRanking.ucFundamantalRanking()
        widget.Url = Me.ServiceUrl
        widget.KeyAuth = Me.KeyAuth
        widget.ParaPermission = My.Settings.RankingPermission
        ' Markets becomes one group and the sectors another. Groups are split by "|", a name from
        ' its items by "#", items by ";", and each item repeats one text twice. For example,
        ' Markets "SET;mai" and sectors Energy and Banking give
        ' "Market#SET,SET;mai,mai|Sector#Energy,Energy;Banking,Banking".
        widget.ParamGroup = "Market#" & String.Join(";", Split(My.Settings.Markets, ";").Select(Function(m) m & "," & m)) &
            "|Sector#" & String.Join(";", Me.Sectors.Keys.Select(Function(s) s & "," & s))
        ' dicSymbols is the shared SymbolNames dictionary, not a copy.
        widget.dicSymbols = Me.SymbolNames
        widget.showFacebookBt = True
        widget.IndexCmd = My.Settings.RankingIndexCmd
        widget.IndexPriod = My.Settings.RankingIndexPriod
        widget.IndexSelectGroup = My.Settings.RankingIndexSelectGroup
        ' The infographic's state ("True" shown) that ItemChange saves.
        widget.OnOffSymbol = My.Settings.RankingOnOffSymbol
        widget.HeightPictureBoxRanking = My.Settings.RankingHeight
        widget.FontName = "Tahoma"
        widget.FontSize = 9
        widget.BgColor = Color.Black
        widget.GridColor = Color.Gray
        widget.HeaderBgColor = Color.Blue
        widget.BgColumnPerChgColor = Color.Navy
        widget.FontHeaderColor = Color.White
        widget.NormalColor = Color.Yellow
        widget.UpColor = Color.Lime
        widget.DownColor = Color.Red
        widget.DateColor = Color.White
        widget.BgTimeLineSymbColor = Color.FromArgb(52, 52, 52)
        widget.TableRowAColor = Color.Black
        widget.TableRowBColor = Color.FromArgb(24, 24, 24)
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.Drag, Sub(Symbol, Color) Me.AddLog("Fundamental Ranking Drag", Symbol)
        AddHandler widget.OpenWith, Sub(Symbol) If Symbol <> "" Then Me.AddLog("Fundamental Ranking OpenWith", Symbol)
        ' Every saved choice and the height are written back on each change. These are the same
        ' settings read above before LoadControl.
        AddHandler widget.ItemChange, Sub()
                                          My.Settings.RankingIndexCmd = widget.IndexCmd
                                          My.Settings.RankingIndexPriod = widget.IndexPriod
                                          My.Settings.RankingIndexSelectGroup = widget.IndexSelectGroup
                                          My.Settings.RankingOnOffSymbol = widget.OnOffSymbol
                                          My.Settings.RankingHeight = widget.HeightPictureBoxRanking
                                      End Sub
        AddHandler widget.EnableLoading, Sub() widget.UseWaitCursor = True
        AddHandler widget.Disableloading, Sub() widget.UseWaitCursor = False
        ' Image is a Base64 string, and decoding it gives the byte count that is logged. Text that
        ' is not Base64 makes the decode throw a FormatException inside the handler.
        AddHandler widget.ShareFB, Sub(Text, Image) Me.AddLog("Fundamental Ranking ShareFB", Text & ": a PNG of " & Convert.FromBase64String(Image).Length & " bytes")
        Me.AddPage("Fundamental Ranking", widget)
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' The warrant comparison: two pages of four warrant columns, switched by the Page box above the grid. Page 1 is
    ''' the saved page (settings WarrantSymbols, WarrantTradings, WarrantDividends, WarrantRiskFreeRates, a ";"-list
    ''' entry a column), loaded on start; each change of one of its columns is saved back.
    ''' </summary>
    Public Function AddWarrantPage() As prjWarrantMultiPage.wcWarrant
        Dim widget As New prjWarrantMultiPage.wcWarrant()
        widget.URL = Me.ServiceUrl
        widget.Keyauth = Me.KeyAuth
        widget.Combobox.AutoCompleteCustomSource = Me.Warrants
        ' The date is set once, at creation, in the form "yyyy-MM-dd". A session that runs past
        ' midnight keeps the start date.
        widget.CurrentDate = Now.ToString("yyyy-MM-dd")
        ' Two pages of four columns. They are created before LoadSymbolList fills one of them.
        widget.InnitialPages(2, 4)
        ' The last argument, 0, is the first page, the one SaveWarrantItem writes back. Each
        ' setting is a ";"-list with one entry per column.
        widget.LoadSymbolList(My.Settings.WarrantSymbols, My.Settings.WarrantTradings, My.Settings.WarrantDividends, My.Settings.WarrantRiskFreeRates, 0)
        AddHandler widget.SendErrorMsg, AddressOf Me.AddLog
        AddHandler widget.ItemChanged, AddressOf Me.SaveWarrantItem
        AddHandler widget.DoubleClickColumn, Sub(Symbol, Row, Col) Me.AddLog("Warrant DoubleClickColumn", Symbol)
        AddHandler widget.Drag, Sub(Symbol, Color) Me.AddLog("Warrant Drag", Symbol)
        AddHandler widget.OpenWith, Sub(Symbol) If Symbol <> "" Then Me.AddLog("Warrant OpenWith", Symbol)
        AddHandler widget.MouseOverColumn, Sub(Text) Me.ShowTip(widget, Text)
        AddHandler widget.MouseLeaveColumn, Sub() Me.ttColumn.Hide(widget)
        AddHandler widget.StartGetWs, Sub() widget.UseWaitCursor = True
        AddHandler widget.LoadComplete, Sub() widget.UseWaitCursor = False
        Dim page As TabPage = Me.AddPage("Warrant", widget)
        ' SelectedIndex is set before the handler is added, so SetPageIndex is not called when the
        ' box is created.
        Dim pages As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
        pages.Items.AddRange(New Object() {"Page 1", "Page 2"})
        pages.SelectedIndex = 0
        ' Box entries 0 and 1 are the widget's page indices 0 and 1.
        AddHandler pages.SelectedIndexChanged, Sub() widget.SetPageIndex(pages.SelectedIndex)
        ' The box is added after the widget, so the widget stays Controls(0) for ShowPage and the
        ' hotkeys. Docking lays out the last control of the collection first, so this Top box
        ' takes its strip and the Fill widget the rest.
        page.Controls.Add(pages)
        Me.FeedWidgets.Add(widget)
        widget.LoadControl()
        Return widget
    End Function

    ''' <summary>
    ''' Saves a changed column of the saved warrant page (the first) into its setting; Name is SymbolList, Dividend,
    ''' Riskfreerate or Tradingday.
    ''' </summary>
    Private Sub SaveWarrantItem(ByVal Page As Integer, ByVal Col As Single, ByVal Name As String, ByVal Value As String)
        ' Only the first page is kept. Changes on the second page are not saved.
        If Page <> 0 Then Exit Sub
        ' Maps the column's Name to its setting. An unknown Name throws KeyNotFoundException.
        Dim setting As String = New Dictionary(Of String, String) From {{"SymbolList", "WarrantSymbols"}, {"Dividend", "WarrantDividends"},
            {"Riskfreerate", "WarrantRiskFreeRates"}, {"Tradingday", "WarrantTradings"}}(Name)
        ' Col is a Single and CInt rounds it to the nearest even integer on a tie, so 2.5 becomes
        ' 2.
        Dim items() As String = Split(CStr(My.Settings(setting)), ";")
        ' Grows the list so that index Col exists. For example, "A;B" with Col 3 gets four items;
        ' the new ones are Nothing, which String.Join writes as empty, so the result is "A;B;;X".
        If items.Length <= Col Then ReDim Preserve items(CInt(Col))
        items(CInt(Col)) = Value
        My.Settings(setting) = String.Join(";", items)
    End Sub

    ''' <summary>
    ''' The widgets' hotkeys: Space goes to OnSpaceBar and Esc to OnESC of the widget in front, where it has them (the
    ''' widgets spell them in different cases).
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Only Space and Escape map to a method name. Every other key leaves at once.
        Dim name As String = If(e.KeyCode = Keys.Space, "OnSpaceBar", If(e.KeyCode = Keys.Escape, "OnESC", ""))
        If name = "" OrElse Me.tcWidgets.SelectedTab Is Nothing Then Exit Sub
        Dim widget As Control = Me.tcWidgets.SelectedTab.Controls(0)
        ' Looks for a public instance method without parameters, its name matched in any case. If
        ' several overloads would match, GetMethod throws AmbiguousMatchException.
        Dim hotkey As Reflection.MethodInfo = widget.GetType().GetMethod(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase, Nothing, Type.EmptyTypes, Nothing)
        If hotkey Is Nothing Then Exit Sub
        hotkey.Invoke(widget, Nothing)
        ' The key press is suppressed only when a widget has handled it. Other keys, and widgets
        ' without the method, keep it.
        e.SuppressKeyPress = True
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' LoadLists comes first, because pages read the filled Symbols, Sectors, industries and
        ' SymbolNames when they are created. The Sector Index and Fundamental Ranking pages
        ' enumerate Sectors right away.
        Me.LoadLists()
        Me.AddMostActiveByPeriodPage()
        Me.AddComparativeRelativeStrengthPage()
        Me.AddBrowserPage()
        Me.AddSmartGridPage()
        Me.AddForecastPage()
        Me.AddFundamentalPage()
        Me.AddImpactBySectorPage()
        Me.AddForm246Page()
        Me.AddFScoreGScorePage()
        Me.AddSectorIndexPage()
        Me.AddIndustryIndexPage()
        Me.AddMarketInfoPage()
        Me.AddSectoralIndicesPage()
        Me.AddFundamentalStatusPage()
        Me.AddPercentNvdrTradeValueRankingPage()
        Me.AddFundamentalRankingPage()
        Me.AddWarrantPage()
        ' The feed starts last, once every feed widget is in FeedWidgets and every page that
        ' ShowPage may look for exists.
        Me.StartFeed()
    End Sub
End Class
