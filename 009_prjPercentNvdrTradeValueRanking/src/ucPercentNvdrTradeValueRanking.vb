' A user control that downloads a ranking of symbols for a chosen symbol type and date from a web
' service, shows it in a grid painted onto a picture box, and then keeps the rows current from
' broadcast messages. LoadControl runs the startup: it fills the combo box, measures column
' widths, asks ws_date for a list of earlier dates and builds the header row. When the date reply
' arrives, its handler starts the first ranking request through ws. The flag bGetWS lets only one
' request run at a time; it is shared by both services, the buttons, the mouse handlers and
' DataIn, set before each async call and cleared in the completion handlers. dicListSymbol maps
' each symbol to its row object so that DataIn can find and repaint the right row.
Imports System.Net

Public Class ucPercentNvdrTradeValueRanking
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Set in LoadControl's Finally block, so setup runs only once; until it is set, the color and
    ''' font setters only store their values and do not touch the grid.
    ''' </summary>
    Public bLoaded As Boolean = False

#Region " My ws global "
    ''' <summary>
    ''' Carries the ranking request; its reply is handled by ws_ReturnValueCompleted, which builds
    ''' the rows.
    ''' </summary>
    Public WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' A second proxy so the date-list reply goes to its own handler; the Set* properties below
    ''' apply proxy, timeout, keep-alive, SOAP and HTTP settings to both proxies alike.
    ''' </summary>
    Public WithEvents ws_date As New TorneRel.Libraries.WebService.wsRef.Service 'last data
#End Region

#Region " Global "
    ' Global variable
    Private gDC As Graphics
    ''' <summary>
    ''' Entry 0 is a blank placeholder and every loop starts at 1, so grid column n shows entry n;
    ''' column 6 is the ranking column and gets the sort color and the polygon marker.
    ''' </summary>
    Private arrColumnName() As String = {" ", "No.", "Symbol", "Last", "Chg", "%Chg", "%NVDR Trade Value", "NVDR Trade Value (Total)"}
    Private strSymbolType As String = ""
    Private RowTable As Integer = 50
    ''' <summary>
    ''' Sample strings, one per column, whose measured width becomes the column's minimum width;
    ''' index 0 is not used.
    ''' </summary>
    Private arrTextColumn(8) As String
    ''' <summary>
    ''' Pixel widths produced by SetMinColumnWidth and applied to the grid by ResizePictureBox.
    ''' </summary>
    Private arrMinWidthColumn(8) As Double
    ''' <summary>
    ''' Records from the last ranking reply, one per grid row, each a semicolon-separated field
    ''' list; Nothing when the reply was empty, which makes DrawTableMatrix show the "No Data" row.
    ''' </summary>
    Private arrSymbol() As String
    ''' <summary>
    ''' True while a request is in flight; GetPrevDateWebService and GetWebService return without
    ''' doing anything while it is set.
    ''' </summary>
    Private bGetWS As Boolean = False
    ''' <summary>
    ''' Position in ArrDateTimePrav while browsing history: 0 means current data, and
    ''' DisableTool/EnableTool treat 4 as the oldest step.
    ''' </summary>
    Private currentIDX As Integer = 0
    ''' <summary>
    ''' Dates from the ws_date reply, split on ";"; entry 0 is shown in lbDate when it arrives.
    ''' </summary>
    Private ArrDateTimePrav() As String
    ''' <summary>
    ''' Date being browsed, in yyyy-MM-dd form, reused by btnGo; empty means current data.
    ''' </summary>
    Private dayDate As String
    Private tmTimer As Timer
    Private idxCmb As Integer = 0
    Private strSaveSymbolType As String = ""
    Private oListSymbol As New List(Of clsSymbol) 'Dictionary Key=Index, Value=listsymbol
    ''' <summary>
    ''' Replaced with a new dictionary on every request in GetWebService and filled in
    ''' DrawTableMatrix in row order; a symbol repeated in one reply makes Add throw, which ends the
    ''' row loop through DrawTableMatrix's catch.
    ''' </summary>
    Dim dicListSymbol As New Dictionary(Of String, clsSymbol) 'Dictionary Key=Symbol, Value=listsymbol

#End Region

#Region " Declare Class "
    ''' <summary>
    ''' Created in New; declared WithEvents so oGridList_MouseOver receives its hover events.
    ''' </summary>
    Public WithEvents oGridList As TorneRel.Libraries.StockGridView.StockGridList
    ''' <summary>
    ''' One parser reused for every DataIn call.
    ''' </summary>
    Private oMsg As TorneRel.Libraries.BroadcastMsg.Message

#End Region

#Region " Public Event "
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised right after a ranking request is sent, and LoadComplete after its reply; both always
    ''' pass "SET" as the type.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) 'alrm starting getting data
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised only for double-clicks on the Last or Chg columns of a data row, with the row's
    ''' symbol and the clicked column's header text.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal strSymbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal strColName As String)
    Public Event Activated()
    Public Event ItemChange()
    ''' <summary>
    ''' Disableloading and EnableLoading bracket each ranking request so the host can show and hide
    ''' a busy indicator.
    ''' </summary>
    Public Event Disableloading()
    Public Event EnableLoading()
    ''' <summary>
    ''' Raised on a right click, with the row's symbol or an empty string when no symbol applies.
    ''' </summary>
    Public Event OpenWith(ByVal Symbol As String)
    ''' <summary>
    ''' Raised on a left press over a symbol cell, with the symbol and its current text color.
    ''' </summary>
    Public Event Drag(ByVal oSymbol As String, ByVal oColor As System.Drawing.Color)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event MouseOverColumn(ByVal strColumn As String)

    Public Delegate Sub NewSizeHandler(ByVal RefControl As Object, ByVal Width As Integer, ByVal Height As Integer)

#End Region


#Region " Public Property "
    ''' <summary>
    ''' Backing fields for the public properties; most setters compare with the stored value first,
    ''' so repainting happens only when a value changes.
    ''' </summary>
    Dim oBgColor As Drawing.Color
    Dim oCeilingColor As Drawing.Color
    Dim oDownColor As Drawing.Color
    Dim bFlash As Boolean
    Dim oFlashColor As Drawing.Color
    Dim oFloorColor As Drawing.Color
    Dim oFontHeaderColor As System.Drawing.Color
    Dim oGridColor As System.Drawing.Color
    Dim oHeaderColor As System.Drawing.Color
    Dim oNoChgColor As System.Drawing.Color
    Dim oUpColor As System.Drawing.Color
    Dim oValueColor As System.Drawing.Color
    Dim oHeaderSortColor As System.Drawing.Color
    Dim oComboBox As ToolStripComboBox
    Dim oComboBoxColor As System.Drawing.Color
    Dim oMyToolStrip As System.Windows.Forms.ToolStrip
    Dim osymbolList As String = ""
    Dim oFontSize As Integer
    Dim oFontName As String
    Dim oKeyAuth As String
    Dim oURL As String
#End Region

#Region "Set GUI"
    ''' <summary>
    ''' Applies the background color to the control, picture box and grid, then to column 3 of each
    ''' data row. The loop runs from 2 because row 1 is the header (DrawTable sets StepFirstRow =
    ''' 2).
    ''' </summary>
    Private Sub SetBgColor()
        Try

            Me.BackColor = oBgColor
            PictureBox.BackColor = oBgColor
            oGridList.BackColor = oBgColor
            Dim intCol As Byte
            For intCol = 2 To oGridList.Rows
                oGridList.BackColorMatrix(intCol, 3) = oBgColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Paints the symbol-type combo box with ComboBoxColor.
    ''' </summary>
    Private Sub SetCBColor()
        Try
            ToolStripComboBox1.BackColor = oComboBoxColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Colors the header text in row 1, and uses the same color for the sort marker drawn on column
    ''' 6.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            Dim intCol As Byte
            For intCol = 1 To arrColumnName.Length - 1
                oGridList.ForeColorMatrix(1, intCol) = oFontHeaderColor
            Next
            oGridList.PolygonColor = oFontHeaderColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub SetGridColor()
        Try
            oGridList.Border = True
            oGridList.BorderColor = oGridColor
            oGridList.ColumnBorderColor = oGridColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Column 6 gets HeaderSortColor so the ranking column stands out from the other headers;
    ''' SortColor is set to the same value on each pass.
    ''' </summary>
    Private Sub SetHeaderColor()
        Try
            Dim intCol As Byte
            For intCol = 1 To arrColumnName.Length - 1
                If intCol = 6 Then
                    oGridList.BackColorMatrix(1, intCol) = oHeaderSortColor
                Else
                    oGridList.BackColorMatrix(1, intCol) = oHeaderColor
                End If
                oGridList.SortColor = oHeaderSortColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the stored font name and size to the grid; SetMinColumnWidth measures with the same
    ''' font so widths match the text.
    ''' </summary>
    Private Sub SetFont()
        Try
            oGridList.FontName = oFontName
            oGridList.FontSize = oFontSize
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The Graphics taken from the picture box handle is used only by SetMinColumnWidth to measure
    ''' text, so this must run before that method, as LoadControl orders it.
    ''' </summary>
    Private Sub getDC()
        Try
            gDC = System.Drawing.Graphics.FromHwnd(PictureBox.Handle)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the measured minimum widths into the grid's columns 1 to 7, replacing the equal
    ''' widths DrawTable assigned; it needs SetMinColumnWidth to have run first.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try
            Dim Col As Single
            Dim Width As Double
            For Col = 1 To arrColumnName.Length - 1
                Width = arrMinWidthColumn(Col)
                oGridList.ColumnWidth(Col) = Width
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' SymbolType is a semicolon-separated list, so "A;B" gives two items. The saved index is
    ''' restored; an index beyond the list makes SelectedIndex throw, which is logged. The selection
    ''' is then saved back so GetWebService and the events report it.
    ''' </summary>
    Private Sub SetComboBoxToWS()
        Try
            Dim arrSymbolType() As String = SymbolType.Split(";")
            ToolStripComboBox1.Items.AddRange(arrSymbolType)
            If CDbl(IndexSaveSymbolType) = 0 Then
                ToolStripComboBox1.SelectedIndex = 0
            Else
                ToolStripComboBox1.SelectedIndex = CInt(IndexSaveSymbolType)
            End If
            SaveSymbolType = CStr(ToolStripComboBox1.SelectedItem)        'save symbol
            IndexSaveSymbolType = CStr(ToolStripComboBox1.SelectedIndex)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets up the grid to draw on the picture box, with row 1 as header and data from row 2. Each
    ''' of the 7 columns starts with an equal share of the picture box width: 700 pixels gives 100
    ''' per column. Column 6 gets the sort polygon.
    ''' </summary>
    Private Sub DrawTable()
        Try
            oGridList.PictureBox = PictureBox
            oGridList.ColumnHeaderVisible = True
            oGridList.CanSwapColumn = False
            oGridList.CanResizeColumn = True
            oGridList.CanSortByColumn = False
            oGridList.ColumnBorder3D = Border3DStyle.Adjust
            oGridList.CanSelectionRow = False
            oGridList.AutoScrollBar = True
            oGridList.StepFirstRow = 2
            oGridList.StepFirstCol = 1
            Dim Col As Byte
            For Col = 1 To arrColumnName.Length - 1
                oGridList.AddColumn(arrColumnName(Col), CInt(PictureBox.Width / (arrColumnName.Length - 1)))
                oGridList.InitialEditColumn(arrColumnName(Col), CStr(Math.Round(PictureBox.Width / (arrColumnName.Length - 1))), _
                                            TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Nosort)
                oGridList.TextMatrix(1, Col) = arrColumnName(Col)
                oGridList.ForeColorMatrix(1, Col) = oFontHeaderColor
                oGridList.FontBoldMatrix(1, Col) = True
                oGridList.TextAlignMatrix(1, Col) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eCenter
            Next
            oGridList.GetColumnByName(arrColumnName(6)).TypeDrawPolygon = TorneRel.Libraries.StockGridView.StockGridList.TypeSort.TypeSortIN
            oGridList.GetColumnByName(arrColumnName(6)).DrawPolygon = True
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawTable", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Turns each record into a clsSymbol and a grid row, then sets per-row alignment and number
    ''' formats and applies the price colors. Fields used: 0 symbol, 2 last, 3 ceiling, 4 floor, 5
    ''' change, 6 % change, 7 % NVDR trade value, 8 total; field 1 is skipped.
    ''' </summary>
    Private Sub DrawTableMatrix()
        Try
            Dim strData As String() 'array containing data retrieved from web service
            Dim i As Integer = 0
            If arrSymbol Is Nothing Then
                SetNothingDataInTable()
            Else
                Dim intRow As Byte
                For intRow = 2 To arrSymbol.Length + 1
                    'add to grid
                    strData = arrSymbol(i).Split(";")
                    Dim oSymbol As New clsSymbol
                    'add to grid
                    oGridList.AddItem("")
                    ' The row is added before the symbol is built, so Row reads the new row count:
                    ' the first record lands on row 2, the second on row 3.
                    oSymbol.Symbol = strData(0)
                    oSymbol.Last = strData(2)
                    oSymbol.Chg = strData(5)
                    oSymbol.PerChg = strData(6)
                    oSymbol.PerNVDRTradeValue = strData(7)
                    oSymbol.NVDRTradeValueTotal = strData(8)
                    oSymbol.Ceiling = strData(3)
                    oSymbol.Floor = strData(4)
                    oSymbol.Row = oGridList.Rows
                    oSymbol.No = i + 1 'add no
                    ' Registers the row for DataIn lookups and SetFontColor, then writes its
                    ' values into the grid cells.
                    dicListSymbol.Add(oSymbol.Symbol, oSymbol)
                    oSymbol.AddDataToGridlist(Me)
                    i += 1
                Next

                'Set format for DrawTable henceforth Matrix
                For intRow = 2 To arrSymbol.Length + 1
                    oGridList.TextAlignMatrix(intRow, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eCenter
                    oGridList.TextAlignMatrix(intRow, 2) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eLeft
                    oGridList.TextAlignMatrix(intRow, 3) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eRight
                    oGridList.TextAlignMatrix(intRow, 4) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eRight
                    oGridList.TextAlignMatrix(intRow, 5) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eRight
                    oGridList.TextAlignMatrix(intRow, 6) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eRight
                    oGridList.TextAlignMatrix(intRow, 7) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eRight


                    oGridList.FormatStringMatrix(intRow, 1) = ""
                    oGridList.FormatStringMatrix(intRow, 2) = ""
                    oGridList.FormatStringMatrix(intRow, 3) = "##0.00"
                    oGridList.FormatStringMatrix(intRow, 4) = "##0.00"
                    oGridList.FormatStringMatrix(intRow, 5) = "##0.00"
                    oGridList.FormatStringMatrix(intRow, 6) = "###,###,###,##0.00"
                    oGridList.FormatStringMatrix(intRow, 7) = "###,###,###,##0.00"

                    ' Last and Chg are underlined because they are the double-click targets that
                    ' raise DoubleClickColumn and show the hand cursor in oGridList_MouseOver.
                    oGridList.TextUnderlineMatrix(intRow, 3) = True
                    oGridList.TextUnderlineMatrix(intRow, 4) = True

                Next
            End If
            ' SetFontColor walks the dictionary filled above, so colors follow the same row order.
            SetFontColor()
            SetArrTextColumnWidth()
            Return
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawTableMatrix", ex.Message)
        End Try
    End Sub
    'get text with maximum width
    Private Sub SetArrTextColumnWidth()
        Try
            arrTextColumn(0) = ""
            arrTextColumn(1) = "XXXX"
            arrTextColumn(2) = "XXXXXXXXXXXXXXX"
            arrTextColumn(3) = "XXXXXXXXXX"
            arrTextColumn(4) = "XXXXXXX"
            arrTextColumn(5) = "XXXXXXX"
            arrTextColumn(6) = "XXXXXXXXXXXXXXXXXXXXXXX"
            arrTextColumn(7) = "XXXXXXXXXXXXXXXXXXXXXXXX"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrTextColumnWidth ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Measures each placeholder with the current font and rounds to whole pixels, so 63.6 becomes
    ''' 64. It needs gDC from getDC and the strings from SetArrTextColumnWidth. The font is disposed
    ''' in Finally even when measuring fails.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim mSizeF As SizeF
        Dim oFont As System.Drawing.Font = New System.Drawing.Font(oFontName, oFontSize)
        Try
            Dim Col As Byte
            For Col = 1 To arrColumnName.Length - 1
                mSizeF = gDC.MeasureString(arrTextColumn(Col), oFont)
                arrMinWidthColumn(Col) = Math.Round(mSizeF.Width)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        Finally
            oFont.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Adds row 2 and merges it across UBound(arrColumnName) = 7 columns, so "No Data" is centered
    ''' over the whole table.
    ''' </summary>
    Private Sub SetNothingDataInTable()
        Try
            oGridList.AddItem("")
            oGridList.MergeColumnMatrix(2, 1) = UBound(arrColumnName)
            oGridList.TextAlignMatrix(2, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.eCenter
            oGridList.BackColorMatrix(2, 1) = BgColor
            oGridList.TextMatrix(2, 1) = "No Data"
            oGridList.ForeColorMatrix(2, 1) = NoChgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNothingDataInTable ", ex.Message)
        End Try
    End Sub
#End Region

#Region " GetWebServiceFunction "
    ''' <summary>
    ''' Requests the list of earlier dates. The flag stays set until ws_date_ReturnValueCompleted
    ''' clears it and chains into the first ranking request. If the call throws at once, the flag is
    ''' cleared so later requests are not blocked.
    ''' </summary>
    Private Sub GetPrevDateWebService()
        If Not bGetWS Then
            bGetWS = True
            Try
                ws_date.ReturnValueAsync(KeyAuth, "0128", "")
            Catch ex As Exception
                bGetWS = False
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Starts a ranking request. The symbol argument is not used: the request always takes the
    ''' combo box's current selection. The grid is cleared and the tools disabled first, so the user
    ''' cannot start a second request before the reply.
    ''' </summary>
    Private Sub GetWebService(ByVal symbol As String, ByVal datetime As String)
        If Not bGetWS Then
            bGetWS = True
            Try
                oGridList.RemoveAllItem()
                DisableTool()
                SaveSymbolType = CType(ToolStripComboBox1.SelectedItem, String) 'save symbol
                IndexSaveSymbolType = CType(ToolStripComboBox1.SelectedIndex, String) 'save index
                Dim strdate As Date
                ' A non-empty date is parsed with CDate using the current culture and re-sent in
                ' year-month-day form; an empty date asks for current data.
                If datetime <> "" Then
                    strdate = CDate(datetime)
                    datetime = strdate.ToString("yyyy-MM-dd")
                End If
                ' The dictionary is renewed before the call so the reply's rows start from an
                ' empty map; DataIn ignores messages meanwhile because bGetWS is set.
                dicListSymbol = New Dictionary(Of String, clsSymbol) 'reset dicctionary
                ws.ReturnValueAsync(KeyAuth, "0127", SaveSymbolType & "|" & datetime)
                RaiseEvent StartGetWs(SaveSymbolType, "SET")
                RaiseEvent EnableLoading()
            Catch ex As Exception
                ' Only a failure while sending lands here: the flag is cleared and the tools
                ' re-enabled, so the control is not left locked.
                bGetWS = False
                EnableTool()
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
            End Try
        End If
    End Sub
#End Region

#Region " SetErrorMsg "
    ''' <summary>
    ''' Forwards an exception to the host through SendErrorMsg, adding the value from
    ''' GetErrorLineNumber to the message.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(strMethodName, ex.Message & ", " & GetErrorLineNumber(ex))
    End Sub
#End Region

#Region "Mouse Wheel"
    ''' <summary>
    ''' Forwards wheel scrolling to the grid, which scrolls its rows itself.
    ''' </summary>
    Private Sub ucNVDRCostAvgAnalysis_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            oGridList.OnMouseWheel(sender, e)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " SetProperty "
    ''' <summary>
    ''' This and the next four setters apply the same connection setting to both proxies so the date
    ''' and ranking requests behave alike.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal value As WebProxy)
            ws.Proxy = value
            ws_date.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
            ws_date.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
            ws_date.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
            ws_date.SoapVersion = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            ws.MyHttpVersion = value
            ws_date.MyHttpVersion = value
        End Set
    End Property
    ''' <summary>
    ''' Like the other color setters, repaints only after LoadControl has built the grid; earlier
    ''' values are applied by LoadControl itself.
    ''' </summary>
    Public Property BgColor() As System.Drawing.Color
        Get
            Return oBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oBgColor <> Value Then
                oBgColor = Value
                If bLoaded Then
                    SetBgColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only stored; nothing in this control reads it back.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return oSymbolList
        End Get
        Set(ByVal Value As String)
            If oSymbolList <> Value Then
                oSymbolList = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other colors, this is pushed to the grid at once whenever the grid exists,
    ''' whether or not the control is loaded.
    ''' </summary>
    Public Property FlashColor() As System.Drawing.Color
        Get
            Return oFlashColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oFlashColor <> Value Then
                oFlashColor = Value
                If Not oGridList Is Nothing Then
                    oGridList.FlashColor = Value
                End If
            End If
        End Set
    End Property
    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return oCeilingColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oCeilingColor <> Value Then
                oCeilingColor = Value
                If bLoaded Then
                    SetFontColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property DownColor() As System.Drawing.Color
        Get
            Return oDownColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oDownColor <> Value Then
                oDownColor = Value
                If bLoaded Then
                    SetFontColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read by DataIn to decide whether a changed last price flashes its cell.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return bFlash
        End Get
        Set(ByVal Value As Boolean)
            If bFlash <> Value Then
                bFlash = Value
            End If
        End Set
    End Property
    Public Property FloorColor() As System.Drawing.Color
        Get
            Return oFloorColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oFloorColor <> Value Then
                oFloorColor = Value
                If bLoaded Then
                    SetFontColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written by SetComboBoxToWS and GetWebService and reported to the host in StartGetWs and
    ''' LoadComplete.
    ''' </summary>
    Public Property SaveSymbolType() As String
        Get
            Return strSaveSymbolType
        End Get
        Set(ByVal Value As String)
            strSaveSymbolType = Value
        End Set
    End Property
    ''' <summary>
    ''' A string view over the Integer idxCmb, converted implicitly both ways; setting a non-numeric
    ''' string throws.
    ''' </summary>
    Public Property IndexSaveSymbolType() As String
        Get
            Return idxCmb
        End Get
        Set(ByVal Value As String)
            idxCmb = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before LoadControl, which splits it on ";" to fill the combo box.
    ''' </summary>
    Public Property SymbolType() As String
        Get
            Return strSymbolType
        End Get
        Set(ByVal Value As String)
            strSymbolType = Value
        End Set
    End Property
    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oFontHeaderColor <> Value Then
                oFontHeaderColor = Value
                If bLoaded Then
                    SetFontHeaderColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property GridColor() As System.Drawing.Color
        Get
            Return oGridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oGridColor <> Value Then
                oGridColor = Value
                If bLoaded Then
                    SetGridColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property HeaderColor() As System.Drawing.Color
        Get
            Return oHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oHeaderColor <> Value Then
                oHeaderColor = Value
                If bLoaded Then
                    SetHeaderColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return oNoChgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oNoChgColor <> Value Then
                oNoChgColor = Value
                If bLoaded Then
                    SetFontColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property UpColor() As System.Drawing.Color
        Get
            Return oUpColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oUpColor <> Value Then
                oUpColor = Value
                If bLoaded Then
                    SetFontColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return oValueColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oValueColor <> Value Then
                oValueColor = Value
                If bLoaded Then
                    SetFontColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' A new font size or name changes text widths, so the minimum column widths are measured
    ''' again.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return oFontSize
        End Get
        Set(ByVal Value As Integer)
            If oFontSize <> Value Then
                oFontSize = Value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontName() As String
        Get
            Return oFontName
        End Get
        Set(ByVal Value As String)
            If oFontName <> Value Then
                oFontName = Value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sent as the first argument of every request on both proxies.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return oKeyAuth
        End Get
        Set(ByVal Value As String)
            If oKeyAuth <> Value Then
                oKeyAuth = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Points both proxies at the same service address.
    ''' </summary>
    Public Property URL() As String
        Get
            Return oURL
        End Get
        Set(ByVal Value As String)
            If oURL <> Value Then
                oURL = Value
                ws.Url = oURL
                ws_date.Url = oURL
            End If
        End Set
    End Property
    Public Property HeaderSortColor() As System.Drawing.Color
        Get
            Return oHeaderSortColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oHeaderSortColor <> Value Then
                oHeaderSortColor = Value
                If bLoaded Then
                    SetHeaderColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' ComboBoxType and ToolStrip are only stored here.
    ''' </summary>
    Public Property ComboBoxType() As ToolStripComboBox
        Get
            Return oComboBox
        End Get
        Set(ByVal Value As ToolStripComboBox)
            oComboBox = Value
        End Set
    End Property
    Public Property ToolStrip() As System.Windows.Forms.ToolStrip
        Get
            Return oMyToolStrip
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStrip)
            oMyToolStrip = Value
        End Set
    End Property
    Public Property ComboBoxColor() As System.Drawing.Color
        Get
            Return oComboBoxColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If oComboBoxColor <> Value Then
                oComboBoxColor = Value
                If bLoaded Then
                    SetCBColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property
#End Region

#Region "WSevent"


#Region "ws Date event"
    ''' <summary>
    ''' Shows the first returned date, then clears the gate and asks for current ranking data. The
    ''' flag must be cleared before the call because GetWebService returns at once while it is set.
    ''' An empty reply leaves ArrDateTimePrav unset, so a later Prev or Next press throws and is
    ''' logged.
    ''' </summary>
    Private Sub ws_date_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws_date.ReturnValueCompleted
        Try
            If e.Result <> "" Then
                ArrDateTimePrav = e.Result.Split(";")
                lbDate.Text = ArrDateTimePrav(0)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            bGetWS = False
            GetWebService("", "")
        End Try
    End Sub
#End Region

#Region " Load Control "
    ''' <summary>
    ''' Runs once. The order matters: the combo is filled before any request reads its selection;
    ''' getDC comes before SetMinColumnWidth; DrawTable creates the header cells the color setters
    ''' write to; SetArrTextColumnWidth, SetMinColumnWidth and ResizePictureBox run in that order.
    ''' bLoaded is set in Finally even after a failure, so setup is not repeated.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                SetComboBoxToWS()
                SetFont()
                getDC()
                GetPrevDateWebService()
                DrawTable()
                SetArrTextColumnWidth()
                SetMinColumnWidth()
                SetBgColor()
                SetHeaderColor()
                SetFontHeaderColor()
                SetGridColor()
                SetFontColor()
                SetCBColor()
                ResizePictureBox()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            PictureBox.Refresh()
            bLoaded = True
        End Try
    End Sub

    Private Sub ucPrecentNvdrTradeValueRanking_Load(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) _
                                            Handles MyBase.Load

    End Sub
#End Region

#Region " New "
    ''' <summary>
    ''' Stores this instance in a module-level reference before the designer builds the child
    ''' controls; the grid and message parser are created afterwards, and the WithEvents grid field
    ''' wires oGridList_MouseOver on assignment.
    ''' </summary>
    Public Sub New()
        Try

            ' This call is required by the Windows Form Designer.
            mdlFuctions.frmMainRef = Me
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            oGridList = New TorneRel.Libraries.StockGridView.StockGridList
            oMsg = New TorneRel.Libraries.BroadcastMsg.Message
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " GetWebService Complete "
    ''' <summary>
    ''' Tools are re-enabled first. An empty reply gives the "No Data" row; otherwise the reply is
    ''' split on "|" into one record per row. Finally clears the gate and raises the completion
    ''' events even after a failure, so the host's busy indicator is always turned off.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strRet As String = ""
        Try
            EnableTool()
            strRet = e.Result
            If strRet = "" Then
                arrSymbol = Nothing
            Else
                arrSymbol = strRet.Split("|")
            End If
            DrawTableMatrix()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            bGetWS = False
            RaiseEvent Disableloading()
            RaiseEvent LoadComplete(SaveSymbolType, "SET") 'alrm load complete
            PictureBox.Refresh()
            RaiseEvent ItemChange() 'alr
        End Try
    End Sub
#End Region

#Region " GridList Even "
    ''' <summary>
    ''' Ignored while a request runs. OnMouseDown hit-tests the point and updates RowSel/ColSel;
    ''' only data rows in columns 3 or 4 take the symbol from column 2. Exceptions outside the inner
    ''' try are dropped without logging.
    ''' </summary>
    Private Sub PictureBox_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox.MouseDoubleClick
        Try
            RaiseEvent Activated() 'alr
            PictureBox.Focus()
            If bGetWS Then Return
            Try
                If oGridList.OnMouseDown(e.X, e.Y) Then
                    Dim intRow As Integer = oGridList.RowSel
                    Dim intCol As Integer = oGridList.ColSel
                    Dim strSymbol As String = ""
                    If intRow > 1 Then
                        Select Case intCol
                            Case 3
                                strSymbol = oGridList.TextMatrix(intRow, 2).Trim
                            Case 4
                                strSymbol = oGridList.TextMatrix(intRow, 2).Trim
                        End Select
                        If strSymbol <> "" Then
                            RaiseEvent DoubleClickColumn(strSymbol, intRow, intCol, Trim(oGridList.TextMatrix(1, intCol))) 'alrm
                        End If
                    End If
                End If
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A right click raises OpenWith with the row's symbol, or an empty string when the symbol cell
    ''' is empty; a click outside any cell also sends an empty string. A left press on a symbol in a
    ''' data row starts a Drag with the cell's color.
    ''' </summary>
    Private Sub PictureBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox.MouseDown
        Try
            RaiseEvent Activated()
            PictureBox.Focus()
            If oGridList Is Nothing Then Return
            If bGetWS Then Return
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Dim intRow As Integer = oGridList.RowSel
                Dim intCol As Integer = oGridList.ColSel
                If e.Button = Windows.Forms.MouseButtons.Right Then 'right mouse condition
                    If Not oGridList Is Nothing And oGridList.TextMatrix(intRow, 2) <> "" And intRow <> 0 Then 'if right click from text symbol
                        RaiseEvent OpenWith(oGridList.TextMatrix(intRow, 2))
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If

                If intRow < 2 Then Return
                If intCol = 2 Then
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        If Not oGridList Is Nothing Then
                            If oGridList.TextMatrix(intRow, intCol) <> "" Then
                                If oGridList.TextMatrix(intRow, intCol) <> "Enter" Then
                                    RaiseEvent Drag(CStr(oGridList.TextMatrix(intRow, intCol)).Trim, oGridList.ForeColorMatrix(intRow, intCol)) 'Alrm when drag
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                RaiseEvent OpenWith("")
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

#Region " EvenBtn Control "
    ''' <summary>
    ''' Re-runs the request for the browsed date, or for current data when none is set; the symbol
    ''' type again comes from the combo selection inside GetWebService.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Try
            If dayDate <> "" Then
                GetWebService(SaveSymbolType, dayDate)
            Else
                GetWebService(SaveSymbolType, "")
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Steps one date further back. Steps 1 to 4 index ArrDateTimePrav directly; past 4 the index
    ''' jumps to the last entry and Prev is disabled. With 5 dates, pressing Prev at step 4 gives 5,
    ''' then resets to 4 and requests entry 4. GetWebService's DisableTool then sets the button
    ''' states again from currentIDX.
    ''' </summary>
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        Dim strdatetime As String = "" 'date

        If bGetWS Then Return
        Try
            currentIDX += 1
            If currentIDX > 4 Then
                btnPrev.Enabled = False
                btnNext.Enabled = True
                currentIDX = ArrDateTimePrav.Length - 1
                GetWebService("", ArrDateTimePrav(ArrDateTimePrav.Length - 1))
            Else
                btnPrev.Enabled = True
                btnNext.Enabled = True
                strdatetime = ArrDateTimePrav(currentIDX)
                lbDate.Text = strdatetime
                GetWebService("", strdatetime)
            End If

            If strdatetime <> "" Then
                dayDate = CDate(strdatetime).ToString("yyyy-MM-dd")
            Else
                dayDate = ""
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Steps one date forward. At step 0 or below it resets to 0, shows the first date and asks for
    ''' current data with an empty date, which also clears dayDate; otherwise it requests the stored
    ''' date at that step.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim strdatetime As String = "" 'date

        If bGetWS Then Return
        Try
            currentIDX -= 1
            If currentIDX <= 0 Then
                btnNext.Enabled = False
                btnPrev.Enabled = True
                currentIDX = 0
                lbDate.Text = ArrDateTimePrav(0)
                GetWebService("", "") 'get current data
            Else
                btnNext.Enabled = True
                btnPrev.Enabled = True
                strdatetime = ArrDateTimePrav(currentIDX)
                lbDate.Text = strdatetime
                GetWebService("", strdatetime)
            End If

            If strdatetime <> "" Then
                dayDate = CDate(strdatetime).ToString("yyyy-MM-dd")
            Else
                dayDate = ""
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "SetColor"
    ''' <summary>
    ''' intCol counts dictionary entries, so the nth entry colors grid row n + 2, matching the order
    ''' DrawTableMatrix added rows. Ceiling is checked before floor, then the sign of Chg: Last 10,
    ''' Ceiling 13, Floor 7, Chg 0.5 gives UpColor. Ceiling and floor recolor only columns 1 to 3;
    ''' the two trade value columns always get ValueColor.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            Dim intCol As Integer = 0
            For Each oSymbol In dicListSymbol.Values
                If oSymbol.Last = oSymbol.Ceiling Then
                    SetColorData(intCol + 2, CeilingColor)
                ElseIf oSymbol.Last = oSymbol.Floor Then
                    SetColorData(intCol + 2, FloorColor)
                ElseIf oSymbol.Chg > 0 Then
                    setColor(intCol + 2, UpColor)
                ElseIf oSymbol.Chg = 0 Then
                    setColor(intCol + 2, NoChgColor)
                Else
                    setColor(intCol + 2, DownColor)
                End If
                setColorValue(intCol + 2, ValueColor)
                intCol += 1
            Next
            PictureBox.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Colors only No., Symbol and Last, leaving Chg and %Chg as they were.
    ''' </summary>
    Private Sub SetColorData(ByVal Row As Object, ByVal Color As Object)
        Try
            oGridList.ForeColorMatrix(Row, 1) = Color
            oGridList.ForeColorMatrix(Row, 2) = Color
            oGridList.ForeColorMatrix(Row, 3) = Color
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub setColorChgAndPerChg(ByVal row As Object, ByVal Color As Object, ByVal Type As Object)
        Try
            If Type = "chg" Then
                oGridList.ForeColorMatrix(row, 4) = Color
            Else
                oGridList.ForeColorMatrix(row, 5) = Color
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Colors the two NVDR trade value columns.
    ''' </summary>
    Private Sub setColorValue(ByVal row As Object, ByVal Color As Object)
        Try
            oGridList.ForeColorMatrix(row, 6) = Color
            oGridList.ForeColorMatrix(row, 7) = Color
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Colors No. through %Chg with the price-direction color.
    ''' </summary>
    Private Sub setColor(ByVal row As Object, ByVal Color As Object)
        Try
            oGridList.ForeColorMatrix(row, 1) = Color
            oGridList.ForeColorMatrix(row, 2) = Color
            oGridList.ForeColorMatrix(row, 3) = Color
            oGridList.ForeColorMatrix(row, 4) = Color
            oGridList.ForeColorMatrix(row, 5) = Color
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

#Region " Event Lable "
    ''' <summary>
    ''' This click handler and those below only raise Activated so the host knows this control was
    ''' used.
    ''' </summary>
    Private Sub lbDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbDate.Click
        Try
            RaiseEvent Activated()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub ToolStripLabel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripLabel2.Click
        Try
            RaiseEvent Activated()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " Event ToolStrip "
    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
                                       Handles MyToolStrip.ItemClicked
        Try
            RaiseEvent Activated()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " Event PictureBox "
    Private Sub PictureBox_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles PictureBox.Click
        Try
            RaiseEvent Activated()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " Method DataInDryCopy "
    ''' <summary>
    ''' Applies a live "LE" message to an existing row; other message types and unknown symbols are
    ''' ignored, and so is every message while a request runs, because the rows are being rebuilt.
    ''' Ceiling and floor come from the third- and second-to-last fields: with 20 fields, fields 17
    ''' and 18.
    ''' </summary>
    Public Sub DataIn(ByVal strRet As String)
        If bGetWS Then Exit Sub
        Try
            Dim strSymbol As String
            oMsg.DataInMsg(strRet)
            Select Case oMsg.MsgType
                Case "LE"
                    strSymbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Symbol)
                    If dicListSymbol.ContainsKey(strSymbol) = False Then Exit Sub
                    Dim oSymbol As clsSymbol = dicListSymbol(strSymbol)
                    Dim newLast As Double
                    Dim newCeiling As Double
                    Dim newFloor As Double
                    Dim newChg As Double
                    Dim newPerChg As Double
                    newLast = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Last))
                    ' ChkVal turns an empty or non-numeric field into "0" before CDbl, so a
                    ' missing ceiling or floor does not throw.
                    newCeiling = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3)))
                    newFloor = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2)))
                    newChg = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Change)
                    newPerChg = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PerChange)
                    With oSymbol
                        ' The old last price is captured before the overwrite so the flash below
                        ' fires only when the price really changed.
                        Dim oLast As Double = .Last
                        Dim oChg As Double = .Chg
                        Dim oPerChg As Double = .PerChg
                        .Ceiling = newCeiling
                        .Floor = newFloor
                        .Last = CStr(newLast)
                        .Chg = newChg
                        .PerChg = newPerChg
                        'refresh Data
                        'Refresh ceiling and Floor
                        .RefreshTextData(Me)
                        dicListSymbol(strSymbol) = oSymbol
                        'flash
                        If Flash = True And oLast <> newLast Then
                            ' Flashes the Last cell of the row stored at build time.
                            oGridList.FlashActive(oSymbol.Row, 3)
                        End If
                    End With
            End Select

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return
    End Sub
#End Region

#Region " Method RefreshTextMatrix "
    ''' <summary>
    ''' Writes a cell only when the text differs, so repeated identical values cause no cell change.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal intRow As Integer, _
                                 ByVal intCol As Integer, _
                                 ByVal strRet As String)
        Try
            If oGridList.TextMatrix(intRow, intCol) <> strRet Then
                oGridList.TextMatrix(intRow, intCol) = strRet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " Method RefreshFontColor "
    ''' <summary>
    ''' Same compare-then-write rule as RefreshTextMatrix, for a cell's text color.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal intRow As Integer, _
                                 ByVal intCol As Integer, _
                                 ByVal Color As Drawing.Color)
        Try
            If oGridList.ForeColorMatrix(intRow, intCol) <> Color Then
                oGridList.ForeColorMatrix(intRow, intCol) = Color
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " Method ChkVal "
    ''' <summary>
    ''' Returns the input only when it is non-empty and numeric: "12.5" stays "12.5", while "" and
    ''' "abc" both become "0".
    ''' </summary>
    Public Function ChkVal(ByVal strRet As String) As String
        Dim strReturn As String = "0"
        Try
            If strRet <> "" AndAlso IsNumeric(strRet) Then
                strReturn = strRet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return strReturn
    End Function
#End Region

#Region " DisableTool "
    ''' <summary>
    ''' Locks Go and the combo box during a request. Prev and Next are then set from currentIDX: at
    ''' 0 Next is off, at 4 Prev is off, otherwise both are on.
    ''' </summary>
    Private Sub DisableTool()
        Try
            btnPrev.Enabled = False
            btnGo.Enabled = False
            ToolStripComboBox1.Enabled = False
            If currentIDX <= 0 Then
                btnNext.Enabled = False
                btnPrev.Enabled = True
            ElseIf currentIDX = 4 Then
                btnPrev.Enabled = False
                btnNext.Enabled = True
            Else
                btnNext.Enabled = True
                btnPrev.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " EnableTool "
    ''' <summary>
    ''' Re-enables Go and the combo box after a reply, using the same currentIDX rule for Prev and
    ''' Next as DisableTool.
    ''' </summary>
    Private Sub EnableTool()
        Try
            btnPrev.Enabled = True
            btnGo.Enabled = True
            ToolStripComboBox1.Enabled = True
            If currentIDX <= 0 Then
                btnNext.Enabled = False
                btnPrev.Enabled = True
            ElseIf currentIDX = 4 Then
                btnPrev.Enabled = False
                btnNext.Enabled = True
            Else
                btnPrev.Enabled = True
                btnNext.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region



    ''' <summary>
    ''' Over the header row, non-numeric cell text is reported to the host, and an empty string
    ''' elsewhere. Data cells in Last and Chg show the hand cursor because they are the double-click
    ''' targets.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal intRow As Long, ByVal intCol As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Try
            If (intRow <= 1) AndAlso (oGridList.TextMatrix(intRow, intCol).Trim <> " ") AndAlso (Not (IsNumeric(oGridList.TextMatrix(intRow, intCol)))) Then
                RaiseEvent MouseOverColumn(Trim(oGridList.TextMatrix(intRow, intCol)))
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If intRow > 1 AndAlso (intCol = 3 Or intCol = 4) Then
                PictureBox.Cursor = Cursors.Hand
            Else
                PictureBox.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

End Class
