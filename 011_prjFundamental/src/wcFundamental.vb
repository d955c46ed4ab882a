' Shows a stock's fundamental figures in a user control drawn on one picture box: a main grid of
' net income, EPS, dividend, P/E and dividend yield, a lower strip of buy/sell recommendation
' counts, last-update time and a remark, and a free-float gauge. Choosing a symbol sets
' SymbolList, which starts one asynchronous web-service request. Its reply is moved to the UI
' thread, split on semicolons into strTemp and written into both grids, and SetFinallyWebservice
' then reopens the request gate bGetWs. DataIn later recomputes P/E and yield from live LE
' messages and replaces the headline from NH messages, reading the strTemp kept from the last
' reply. Appearance setters only store their values until LoadControl has run once; after that
' they also repaint.
Imports System.ComponentModel
Imports System.Text
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService

''' <summary>
''' Property setters keep their value and, once bLoaded is True, push it into the grids and refresh.
''' LoadControl must run once before the grids have rows, columns or a measuring Graphics.
''' </summary>
Public Class wcFundamental

#Region "Variable Private"
    ''' <summary>
    ''' Main grid: 7 rows by 4 columns after LoadControl. Its MouseOver and MouseLeave events drive
    ''' the hand cursor on the headline row. Matrix indices used in this class are 1-based, as (row,
    ''' column).
    ''' </summary>
    Private WithEvents oGridlist As clsGridList.clsGridList
    ''' <summary>
    ''' Lower grid: 3 rows by 6 columns. SetPositionGrid2 places it below the main grid and the
    ''' gauge.
    ''' </summary>
    Private oGridlist2 As clsGridList.clsGridList
    Private bLoaded As Boolean
    ''' <summary>
    ''' Graphics made from the picture box handle by GetDC. It measures text and redraws single
    ''' cells for the timers and mouse handlers, outside the Paint event.
    ''' </summary>
    Private gDC As System.Drawing.Graphics
    ''' <summary>
    ''' Last selected cell of the main grid. Row makes Combobox_Show return early when it is 1, and
    ''' SelectedValueChanged compares the combo text with column 1 of this row.
    ''' </summary>
    Private Row As Integer
    Private Col As Integer
    ''' <summary>
    ''' Set by SelectedValueChanged after it has already submitted a symbol, so the Enter KeyDown
    ''' that follows a dropdown pick does not submit a second time. Both key handlers reset it.
    ''' </summary>
    Private bKeyDown As Boolean
    ''' <summary>
    ''' True hides the free-float marker and its labels. It is set when a reply is empty, has no
    ''' free-float value or the grids are cleared, and it is reset to False when a request starts.
    ''' </summary>
    Private bVertices As Boolean
    ''' <summary>
    ''' True after the wheel turned over a closed combo box, so the selection change it causes is
    ''' not submitted. An Enter key resets it.
    ''' </summary>
    Private bMouseWheel As Boolean

    ''' <summary>
    ''' Sample texts for each column, index 0 being column 1. SetMinColumnWidth measures them in the
    ''' current font to get the minimum widths that Resizegrid enforces.
    ''' </summary>
    Private arrTextColumn(3) As String
    Private arrTextColumn2(5) As String
    ''' <summary>
    ''' Minimum column widths in pixels. They stay 0 until SetMinColumnWidth runs, so until then
    ''' Resizegrid uses the plain percentages.
    ''' </summary>
    Private arrMinWidthColumn(3) As Long
    Private arrMinWidthColumn2(5) As Long

    ''' <summary>
    ''' Runs GetWebSerVice off the UI thread when SymbolList changes after load. While IsBusy is
    ''' True, the SymbolList setter ignores new symbols.
    ''' </summary>
    Private WithEvents BgWorker As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Column widths as a percent of the picture box width. The main grid has 28 + 3 × 24 = 100 and
    ''' the lower grid 58 + 9 + 12 + 9 + 12 + 0 = 100. For a box 400 pixels wide, the main columns
    ''' are 112, 96, 96 and 96 pixels.
    ''' </summary>
    Private Const SizeCol1 As Integer = 28
    Private Const SizeCol2 As Integer = 24
    Private Const SizeCol3 As Integer = 58
    Private Const SizeCol4 As Integer = 9
    Private Const SizeCol5 As Integer = 12
    ''' <summary>
    ''' A share of zero means that in Resizegrid the sixth lower column gets exactly the measured
    ''' width of its sample text.
    ''' </summary>
    Private Const SizeCol6 As Integer = 0

    ''' <summary>
    ''' Events for the host. Handlers here catch their own exceptions and, in most cases, report the
    ''' message through SendErrorMsg instead of rethrowing.
    ''' </summary>
    Public Event OpenForecast(ByVal Symbol As String)
    Public Event OpenForm246(ByVal Symbol As String)
    Public Event Active()
    Public Event DoubleClickColumn(ByVal NewIDs As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenFreeFloat()

    ''' <summary>
    ''' Passed as the first argument of ReturnValueAsync in GetWebSerVice.
    ''' </summary>
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"
    Private m_AutoComplete As Boolean = True
    ''' <summary>
    ''' Current symbol, where empty means none. Without a symbol, requests, live updates, drag and
    ''' the Forecast and View 246 events do not happen.
    ''' </summary>
    Private m_SymbolList As String
    Private m_NorMalColor As Color
    Private m_FontSize As Integer = 11
    Private m_FontName As String = "Microsoft Sans Serif"
    Private m_BgColor As Color
    Private m_GridColor As Color
    Private m_Url As String
    Private m_DateTimeColor As Color
    Private m_Flash As Boolean = True

    ''' <summary>
    ''' Identifies the headline shown in row 1 as storyId;yyyy/MM/dd;language. It is built from a
    ''' reply or an NH message and handed out by DoubleClickColumn.
    ''' </summary>
    Private m_NewID As String

    Private m_FlashColor As Color
    Private m_HeaderBgColor As Color
    Private m_FontHeaderColor As Color
    Private m_SubHeaderBgColor As Color
    Private m_FontRemarkColor As Color
    Private m_FontColor As Color
    Private m_ValueColor As Color
    Private m_BuyColor As Color
    Private m_SellColor As Color
    ''' <summary>
    ''' News category ids to leave out. InitialCategoryNews sends them with each request, and
    ''' ChkCategoryIDNews uses them to drop NH messages.
    ''' </summary>
    Private _ExceptCatgory As New List(Of String)
    ''' <summary>
    ''' Left edge of the free-float gauge. With RectangleW at 70, the two halves span 90 to 160 and
    ''' 160 to 230.
    ''' </summary>
    Dim x As Single = 90
    ''' <summary>
    ''' Marker triangle: x1 is its tip on the gauge's top edge, and x2 and x3 are its base corners 5
    ''' pixels to each side. When x1 is 0, no marker is drawn.
    ''' </summary>
    Dim x1 As Single
    Dim x2 As Single
    Dim x3 As Single
    Dim y As Single
    Dim y1 As Single
    ''' <summary>
    ''' Last free-float percentage. It is drawn next to the marker and chooses the Warning or
    ''' Careful label.
    ''' </summary>
    Dim ValuePFleeFloat As Double
    Dim RectangleH As Single = 15
    Dim RectangleW As Single = 70
    ''' <summary>
    ''' Full gauge width of 140 pixels. Percentages map to it linearly, so 100% reaches x + 140 =
    ''' 230.
    ''' </summary>
    Dim WidthGraph As Single = RectangleW * 2

#End Region
    ''' <summary>
    ''' A replaced list takes effect at the next request and the next NH message. Entries are
    ''' compared as strings, and only numeric ones are used.
    ''' </summary>
    Property ExceptCatgory As List(Of String)
        Get
            Return _ExceptCatgory
        End Get
        Set(ByVal value As List(Of String))
            _ExceptCatgory = value
        End Set
    End Property

    ''' <summary>
    ''' The single surface on which both grids and the gauge paint.
    ''' </summary>
    ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get

    End Property
    Property ComboBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal value As ComboBox)
            ComboBox_AutoComplete = value
        End Set
    End Property

#Region "โปรเปอร์ตี้สี"
    ''' <summary>
    ''' The colour setters share one pattern. An unchanged value does nothing; a new one is stored
    ''' and, after load, applied to its cells and repainted. Before load, LoadControl applies it.
    ''' </summary>
    Property SellColor() As Color
        Get
            Return m_SellColor
        End Get
        Set(ByVal value As Color)
            If m_SellColor <> value Then
                m_SellColor = value
                If bLoaded Then
                    ' Row 1, columns 4 and 5 of the lower grid: the Sell label and the sell count.
                    SetSellColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Property BuyColor() As Color
        Get
            Return m_BuyColor
        End Get
        Set(ByVal value As Color)
            If m_BuyColor <> value Then
                m_BuyColor = value
                If bLoaded Then
                    ' Row 1, columns 1 to 3 of the lower grid: the recommendation caption, the BUY
                    ' label and the buy count.
                    SetBuyColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If bLoaded Then
                    ' Reapplies the colour to all 15 figure cells of rows 3 to 7.
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
#End Region

#Region "โปรเปอร์ตี้ของ Webservice"
    ''' <summary>
    ''' Goes straight to the web-service client. The client settings below instead skip the call
    ''' when WebServices is Nothing.
    ''' </summary>
    WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            WebServices.Proxy = value
        End Set
    End Property

    ''' <summary>
    ''' Timeout of the service client; it applies to later requests.
    ''' </summary>
    WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If WebServices IsNot Nothing Then
                WebServices.Timeout = value
            End If
        End Set
    End Property

    WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If WebServices IsNot Nothing Then
                WebServices.MyKeepAlive = value
            End If
        End Set
    End Property


    WriteOnly Property SetMySoapVersion() As Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As Web.Services.Protocols.SoapProtocolVersion)
            If WebServices IsNot Nothing Then
                WebServices.SoapVersion = value
            End If
        End Set
    End Property

    WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If WebServices IsNot Nothing Then
                WebServices.MyHttpVersion = value
            End If

        End Set
    End Property
#End Region

#Region "โปรเปอร์ตี้ของตัวหนังสือ"
    Public Property FontColor() As Color
        Get
            Return m_FontColor
        End Get
        Set(ByVal value As Color)
            If m_FontColor <> value Then
                m_FontColor = value
                If bLoaded Then
                    ' Only the headline cell (row 1, column 1) uses this colour, and DataIn also
                    ' reapplies it for each accepted NH message.
                    oGridlist.ForeColorMatrix(1, 1) = m_FontColor
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontRemarkColor() As Color
        Get
            Return m_FontRemarkColor
        End Get
        Set(ByVal value As Color)
            If m_FontRemarkColor <> value Then
                m_FontRemarkColor = value
                If bLoaded Then
                    ' Remark text in row 3 of the lower grid.
                    oGridlist2.ForeColorMatrix(3, 1) = m_FontRemarkColor
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property SubHeaderBgColor() As Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_SubHeaderBgColor <> value Then
                m_SubHeaderBgColor = value
                If bLoaded Then
                    ' Column 1 of rows 3 to 7, the row labels.
                    SetSubHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If bLoaded Then
                    ' Covers the year header row and the row labels.
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded Then
                    ' Row 2, columns 1 to 4, the year header row.
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


#End Region

#Region "โปรเปอตี้ของหน้าหุ้น"
    ''' <summary>
    ''' The timers read it on every tick, so a change applies from the next flash onward without a
    ''' repaint.
    ''' </summary>
    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            If m_FlashColor <> value Then
                m_FlashColor = value
            End If

        End Set
    End Property

    Public Property NewID() As String
        Get
            Return m_NewID
        End Get
        Set(ByVal value As String)
            ' An unchanged value returns early; any other value is stored without a repaint.
            If m_NewID = value Then

                Return
            End If
            m_NewID = value
        End Set
    End Property

    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Flash Then
                m_Flash = value
            End If
        End Set
    End Property

    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            If value <> m_DateTimeColor Then
                m_DateTimeColor = value
                If bLoaded Then
                    ' Covers the Last Updated label, the timestamp cell and cell (3, 2) of the
                    ' lower grid.
                    SetDateTimeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal value As String)
            ' The same URL does nothing. A new URL goes to WebServices.Url at once, whether or not
            ' the control is loaded.
            If m_Url = value Then
                Return
            End If
            m_Url = value
            WebServices.Url = m_Url
        End Set
    End Property


    ''' <summary>
    ''' Untyped, so it takes and returns Object. The value is passed on to the service call as it
    ''' is.
    ''' </summary>
    Public Property KeyAuth()
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value)
            m_KeyAuth = value
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            ' This setter does not compare with the old value. After load it switches the combo
            ' box style straight away.
            m_AutoComplete = value
            If bLoaded Then
                initialAutoComplete()
                PictureBox1.Refresh()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A new symbol is ignored while BgWorker is running or its request is out. After load it is
    ''' fetched only if it is in the autocomplete source. Before load it is only stored, and
    ''' LoadControl fetches it.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If value <> m_SymbolList Then
                If BgWorker.IsBusy = True OrElse bGetWs = False Then Exit Property
                m_SymbolList = value
                If bLoaded Then
                    ' A symbol missing from AutoCompleteCustomSource is still stored in
                    ' m_SymbolList, but no fetch starts and the grids keep their current text.
                    If CheckInAutoComplete(m_SymbolList) Then
                        ComboBox_AutoComplete.Text = m_SymbolList
                        ' The worker only issues the asynchronous call. The reply arrives later
                        ' through WebServices_ReturnValueCompleted.
                        BgWorker.RunWorkerAsync()
                    End If
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If value <> m_FontSize Then
                m_FontSize = value
                If bLoaded Then
                    ' Order matters. SetFontSize changes the grid fonts, SetMinColumnWidth
                    ' remeasures the samples, Resizegrid applies the new minimums, and
                    ' SetFontHeightControl lines the controls and the gauge up with the new row
                    ' height.
                    SetFontSize()
                    SetMinColumnWidth()
                    Resizegrid()
                    SetFontHeightControl()
                    PictureBox1.Refresh()
                End If
            End If

        End Set
    End Property


    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If value <> m_FontName Then
                m_FontName = value
                If bLoaded Then
                    ' Same sequence as FontSize, but the grids receive the new font name.
                    SetFontName()
                    SetMinColumnWidth()
                    Resizegrid()
                    SetFontHeightControl()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used only as the colour argument of the Drag event.
    ''' </summary>
    Public Property NorMalColor() As Color
        Get
            Return m_NorMalColor
        End Get
        Set(ByVal value As Color)
            If value <> m_NorMalColor Then
                m_NorMalColor = value
            End If
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If value <> m_BgColor Then
                m_BgColor = value
                If bLoaded Then
                    ' Applies to the picture box and the lower grid; the main grid stays black
                    ' (see SetBgColor).
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If value <> m_GridColor Then
                m_GridColor = value
                If bLoaded Then
                    ' Border colour of the main grid only.
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region


#Region "เซตหน้า"
    ''' <summary>
    ''' Row 2, columns 1 to 4. LoadControl gives cell (2, 1) the sub-header colour, and this method
    ''' overrides it with the header colour.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        oGridlist.BackColorMatrix(2, 1) = m_HeaderBgColor
        oGridlist.BackColorMatrix(2, 2) = m_HeaderBgColor
        oGridlist.BackColorMatrix(2, 3) = m_HeaderBgColor
        oGridlist.BackColorMatrix(2, 4) = m_HeaderBgColor
    End Sub

    ''' <summary>
    ''' Column 1 of rows 3 to 7, where the labels Net Income to Dividend Yield sit.
    ''' </summary>
    Private Sub SetSubHeaderBgColor()
        oGridlist.BackColorMatrix(3, 1) = m_SubHeaderBgColor
        oGridlist.BackColorMatrix(4, 1) = m_SubHeaderBgColor
        oGridlist.BackColorMatrix(5, 1) = m_SubHeaderBgColor
        oGridlist.BackColorMatrix(6, 1) = m_SubHeaderBgColor
        oGridlist.BackColorMatrix(7, 1) = m_SubHeaderBgColor
    End Sub

    ''' <summary>
    ''' Text colour of the year header row and the five row labels.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        With oGridlist
            .ForeColorMatrix(2, 1) = m_FontHeaderColor
            .ForeColorMatrix(2, 2) = m_FontHeaderColor
            .ForeColorMatrix(2, 3) = m_FontHeaderColor
            .ForeColorMatrix(2, 4) = m_FontHeaderColor
            .ForeColorMatrix(3, 1) = m_FontHeaderColor
            .ForeColorMatrix(4, 1) = m_FontHeaderColor
            .ForeColorMatrix(5, 1) = m_FontHeaderColor
            .ForeColorMatrix(6, 1) = m_FontHeaderColor
            .ForeColorMatrix(7, 1) = m_FontHeaderColor
        End With
    End Sub
    ''' <summary>
    ''' Covers (2, 1) Last Updated, (2, 2) the timestamp and cell (3, 2).
    ''' </summary>
    Private Sub SetDateTimeColor()
        Try
            With oGridlist2
                .ForeColorMatrix(2, 1) = m_DateTimeColor
                .ForeColorMatrix(2, 2) = m_DateTimeColor
                .ForeColorMatrix(3, 2) = m_DateTimeColor
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetDateTimeColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Whatever BgColor is, the main grid's own background is black, and only the box and the lower
    ''' grid take m_BgColor. The flash timers restore cells to Color.Black as well.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            PictureBox1.BackColor = m_BgColor
            oGridlist.BackColor = Color.Black
            oGridlist2.BackColor = m_BgColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Text colour of rows 3 to 7, columns 2 to 4. It is reapplied after every reply because the
    ''' text is rewritten there.
    ''' </summary>
    Private Sub SetValueColor()
        Try
            For i = 3 To 7
                For K = 2 To 4
                    oGridlist.ForeColorMatrix(i, K) = m_ValueColor
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The caption, BUY label and buy count share this colour.
    ''' </summary>
    Private Sub SetBuyColor()
        Try
            oGridlist2.ForeColorMatrix(1, 1) = m_BuyColor
            oGridlist2.ForeColorMatrix(1, 2) = m_BuyColor
            oGridlist2.ForeColorMatrix(1, 3) = m_BuyColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBuyColor", ex.Message)
        End Try

    End Sub
    Private Sub SetSellColor()
        Try
            oGridlist2.ForeColorMatrix(1, 4) = m_SellColor
            oGridlist2.ForeColorMatrix(1, 5) = m_SellColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSellColor", ex.Message)
        End Try
    End Sub

    Private Sub SetGridColor()
        oGridlist.BorderColor = m_GridColor
    End Sub

    ''' <summary>
    ''' The combo box and buttons use a font 2 points smaller than the grids, for example 9 at size
    ''' 11. The View 246 button width is the measured sample label plus 10 pixels. gDC must already
    ''' exist, which LoadControl ensures through GetDC.
    ''' </summary>
    Private Sub SetFontSize()
        Dim sizeStock As New SizeF
        Try
            Me.Font = New Font(m_FontName, m_FontSize)
            Dim FNewStock As New Font(m_FontName, m_FontSize - 2, FontStyle.Bold)
            Dim FNewStockNoBold As New Font(m_FontName, m_FontSize - 2, FontStyle.Regular)
            sizeStock = gDC.MeasureString("  View 246-2  ", FNewStock)

            ComboBox_AutoComplete.Font = FNewStockNoBold
            btnForecast.Font = FNewStock
            btnView246.Font = FNewStock
            btnView246.Width = sizeStock.Width + 10
            oGridlist.FontSize = m_FontSize
            oGridlist2.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontSize", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as SetFontSize, but it passes the name to the grids. LoadControl calls both, so each
    ''' grid gets size and name.
    ''' </summary>
    Private Sub SetFontName()
        Dim sizeStock As New SizeF
        Try
            Me.Font = New Font(m_FontName, m_FontSize)
            Dim FNewStock As New Font(m_FontName, m_FontSize - 2, FontStyle.Bold)
            Dim FNewStockNoBold As New Font(m_FontName, m_FontSize - 2, FontStyle.Regular)
            sizeStock = gDC.MeasureString("  View 246-2  ", FNewStock)
            ComboBox_AutoComplete.Font = FNewStockNoBold
            btnForecast.Font = FNewStock
            btnView246.Font = FNewStock
            btnView246.Width = sizeStock.Width + 10
            oGridlist.FontName = m_FontName
            oGridlist2.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontName", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Besides setting fonts, it puts the combo box over cell (2, 1) and gives the buttons the grid
    ''' row height. It also recomputes the gauge's y and y1, which depend on the main grid's height.
    ''' </summary>
    Private Sub SetFontHeightControl()
        Dim sizeStock As New SizeF
        Try
            Me.Font = New Font(m_FontName, m_FontSize)
            Dim FNewStock As New Font(m_FontName, m_FontSize - 2, FontStyle.Bold)
            Dim FNewStockNoBold As New Font(m_FontName, m_FontSize - 2, FontStyle.Regular)
            sizeStock = gDC.MeasureString("  View 246-2  ", FNewStock)
            ComboBox_AutoComplete.Font = FNewStockNoBold
            btnForecast.Font = FNewStock
            btnView246.Font = FNewStock
            btnView246.Width = sizeStock.Width + 10
            Dim xNewsLeft As Long, yNewsTop As Long
            xNewsLeft = 0
            yNewsTop = 0
            ' Row is refreshed from the grid selection, and later decides whether Combobox_Show
            ' moves the box.
            Row = oGridlist.RowSel
            Col = oGridlist.ColSel

            xNewsLeft = oGridlist.GetCellLeft(2, 1)
            yNewsTop = oGridlist.GetCellTop(2, 1)

            ComboBox_AutoComplete.Left = xNewsLeft
            ComboBox_AutoComplete.Top = yNewsTop
            ComboBox_AutoComplete.Width = oGridlist.ColumnWidth(1)
            ComboBox_AutoComplete.Height = oGridlist.RowHeight
            btnForecast.Height = oGridlist.RowHeight
            btnView246.Height = oGridlist.RowHeight

            ' The gauge top sits 20 pixels below the main grid and the marker base 10 pixels below
            ' it. A font change that alters grid height therefore moves the whole gauge.
            y = oGridlist.Height + 20
            y1 = oGridlist.Height + 10
            SetButtonView246Data()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeightControl", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each sample text is measured in the grid font and rounded, so a measured 83.6 pixels becomes
    ''' 84. It needs gDC and runs again after every font change.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim w As System.Drawing.Font
        Dim vSizeF As System.Drawing.SizeF
        Try
            w = New Font(m_FontName, m_FontSize)

            For i = 1 To 4
                vSizeF = gDC.MeasureString(arrTextColumn(i - 1), w)
                arrMinWidthColumn(i - 1) = Math.Round(vSizeF.Width)
            Next

            For i = 1 To 6
                vSizeF = gDC.MeasureString(arrTextColumn2(i - 1), w)
                arrMinWidthColumn2(i - 1) = Math.Round(vSizeF.Width)
            Next
            w.Dispose()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the previous Graphics before making a new one from the current handle. Measuring
    ''' and single-cell drawing go through this field, so callers run GetDC first.
    ''' </summary>
    Private Sub GetDC()
        Try
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetDC", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The host can call this from its own key handling; it only moves focus to the symbol box.
    ''' </summary>
    Public Sub OnSpaceBar()
        Try
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpaceBar", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same effect as OnSpaceBar: focus goes to the symbol box.
    ''' </summary>
    Public Sub OnESC()
        Try
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpaceBar", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Draws the free-float gauge: a bar of two gradient halves, a tick at 15%, and the caption at
    ''' x = 10. When bVertices is False and x1 is not 0, it also draws a yellow marker with the
    ''' value and a Warning or Careful label.
    ''' </summary>
    Private Sub CreateRectangle(ByVal g As System.Drawing.Graphics)

        Dim ColorPFleeFloat As Color
        Dim intSize As SizeF
        Dim ColorText As SolidBrush
        Dim PositionTextX As Integer
        Dim PositionTextY As Integer
        Dim strFreeFloat As String
        Try
            Dim intLoop As Integer = 0

            strFreeFloat = "%Free Float"
            intSize = New SizeF
            intSize = gDC.MeasureString(strFreeFloat, New Font("TAHOMA", 8, FontStyle.Bold))
            Dim rect2 As Rectangle
            Try
                rect2 = New Rectangle(CInt(x), CInt(y), CInt(RectangleW), CInt(RectangleH))
                ' The left half fades from red to yellow horizontally (angle 0). A failure here
                ' skips only this half.
                Dim linear = New System.Drawing.Drawing2D.LinearGradientBrush(rect2, Color.Red, Color.Yellow, 0.0F, True)
                g.FillRectangle(linear, rect2)
            Catch ex As Exception
            End Try

            ColorPFleeFloat = System.Drawing.ColorTranslator.FromHtml("#69EE11")
            Dim rect3 As Rectangle
            ' The right half, from x + 70 to x + 140, fades from yellow to green.
            rect3 = New Rectangle(CInt(x + RectangleW), CInt(y), CInt(RectangleW), CInt(RectangleH))
            Try

                Dim linearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect3, Color.Yellow, ColorPFleeFloat, 0.0F, True)
                g.FillRectangle(linearBrush, rect3)
            Catch ex As Exception
            End Try

            intLoop = CInt(RectangleW * 3 / intSize.Width - 0.35)
            ColorText = New SolidBrush(System.Drawing.ColorTranslator.FromHtml("#FFFFFF"))
            g.DrawString(strFreeFloat, New Font("TAHOMA", 8, FontStyle.Bold), ColorText, 10, y)

            ' The 15% tick is at ceiling(140 × 15 / 100) + 90 = 21 + 90 = 111, drawn from the
            ' bar's bottom pixel row up to its top.
            PositionTextX = Math.Ceiling(WidthGraph * 15 / 100) + x
            Dim PosYEnd As Integer = Math.Ceiling(y + RectangleH) - 1
            Dim PosYStart As Integer = y
            g.DrawLine(System.Drawing.Pens.Black, PositionTextX, PosYEnd, PositionTextX, PosYStart)

            If bVertices = False Then
                Dim pn1 As Pen = New Pen(Color.Black)
                Dim ap1() As Point =
                    New Point() {
                          New Point(x2, y1),
                          New Point(x1, y),
                          New Point(x3, y1)
                          }

                ' CalculatePFleeFloat leaves x1 at 0 for negative values, so no marker is drawn
                ' for them.
                If x1 <> 0 Then
                    Dim textBrush = New SolidBrush(System.Drawing.ColorTranslator.FromHtml("#2FFFFF"))
                    g.DrawPolygon(pn1, ap1)
                    g.FillPolygon(Brushes.Yellow, ap1)
                    ' The value text starts 2 pixels right of base corner x3 and 5 pixels above
                    ' the base line. For example, 25 is shown as "25.00%".
                    g.DrawString(ValuePFleeFloat.ToString("#,##0.00") & "%", New Font("TAHOMA", 8), Brushes.White, x3 + 2, y1 - 5)
                    Dim strText As String = ""
                    ' Below 15 shows Warning, 15 to 20 inclusive shows Careful, and above 20 shows
                    ' no label; for example, 17.5 gives Careful.
                    If ValuePFleeFloat < 15 Then
                        strText = "Warning"
                    ElseIf ValuePFleeFloat >= 15 AndAlso ValuePFleeFloat <= 20 Then
                        strText = "Careful"
                    End If


                    ' The label is drawn right of the bar: rect3.Right = 90 + 70 + 70 = 230, so
                    ' the text starts at x = 235.
                    g.DrawString(strText, New Font("TAHOMA", 10, FontStyle.Bold), textBrush, rect3.Right + 5, y)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CreateRectangle", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Maps a percentage to the marker: x1 = ceiling(140 × value / 100) + 90. For example, 25 gives
    ''' 35 + 90 = 125, with base corners at 120 and 130. An empty string changes nothing, and text
    ''' that is not a number ends in the catch.
    ''' </summary>
    Private Sub CalculatePFleeFloat(ByVal strPFleeFloat As String)
        Dim Value As New Single
        Try
            If strPFleeFloat <> "" Then
                ValuePFleeFloat = CDbl(strPFleeFloat)
                y1 = oGridlist.Height + 10

                ' A negative value sets x1 to 0, so no marker is drawn. A value above 100 puts the
                ' marker past the bar's right end; for example, 150 gives 300.
                If ValuePFleeFloat < 0 Then
                    x1 = 0
                Else
                    Dim sngCalculate As Single
                    sngCalculate = Math.Ceiling(WidthGraph * ValuePFleeFloat / 100)
                    x1 = sngCalculate + x
                End If
                x2 = x1 - 5
                x3 = x1 + 5
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CalculatePFleeFloat", ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' One-time setup; later calls do nothing. It builds both grids, applies every stored property,
    ''' then either fetches a preset symbol or opens the box for input.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                ' The box stays disabled during setup. When a symbol is fetched,
                ' SetFinallyWebservice enables it again after the reply.
                ComboBox_AutoComplete.Enabled = False

                ' GetDC has to come first, because SetFontSize, SetMinColumnWidth and
                ' SetFontHeightControl measure text with gDC.
                GetDC()
                ' Each grid gets its own Graphics on the same handle. GetDC later replaces only
                ' this control's gDC, not these.
                oGridlist.gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
                oGridlist2.gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
                ' Widest expected texts: the longest row label plus a spare character, and a
                ' placeholder number for the figure columns.
                arrTextColumn(0) = "*Dividend Yield(%)x"
                arrTextColumn(1) = "000,000.000"
                arrTextColumn(2) = "000,000.000"
                arrTextColumn(3) = "000,000.000"

                With oGridlist

                    ' Starting widths come from the percentages alone; Resizegrid later raises
                    ' them to the measured minimums.
                    .AddColumn("column1", Math.Round((SizeCol1 * PictureBox1.Width) / 100))
                    .AddColumn("column2", Math.Round((SizeCol2 * PictureBox1.Width) / 100))
                    .AddColumn("column3", Math.Round((SizeCol2 * PictureBox1.Width) / 100))
                    .AddColumn("column4", Math.Round((SizeCol2 * PictureBox1.Width) / 100))
                    .ColumnHeaderVisible = False
                    .Border = True

                    ' Row 1 is the headline row. Merge value 3 is set on its first cell so the
                    ' title can run past column 1.
                    .AddItem("")
                    .MergeColumnMatrix(1, 1) = 3
                    .BackColorMatrix(1, 1) = m_BgColor
                    .ForeColorMatrix(1, 1) = m_FontColor
                    ' Row 2 holds the year headers. Rows 3 to 7 each get a bold label in column 1
                    ' and right-aligned figures in columns 2 to 4.
                    For i As Byte = 2 To 7
                        oGridlist.AddItem("")
                        If i <> 2 Then
                            .TextAlignMatrix(i, 1) = clsGridList.TextAlign.LeftAlign
                            .TextAlignMatrix(i, 2) = clsGridList.TextAlign.RightAlign
                            .TextAlignMatrix(i, 3) = clsGridList.TextAlign.RightAlign
                            .TextAlignMatrix(i, 4) = clsGridList.TextAlign.RightAlign
                        End If

                        If i = 2 Then
                            .FontBoldMatrix(i, 3) = True
                            .FontBoldMatrix(i, 4) = True
                            ' The headers start as the current and previous calendar year; a reply
                            ' replaces them with the year taken from field 34.
                            .TextMatrix(i, 3) = "YEAR " & Now.Year
                            .TextMatrix(i, 4) = "YEAR " & Now.Year - 1
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                            .ForeColorMatrix(i, 2) = m_FontHeaderColor
                            .ForeColorMatrix(i, 3) = m_FontHeaderColor
                            .ForeColorMatrix(i, 4) = m_FontHeaderColor
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .BackColorMatrix(i, 2) = m_HeaderBgColor
                            .BackColorMatrix(i, 3) = m_HeaderBgColor
                            .BackColorMatrix(i, 4) = m_HeaderBgColor

                        ElseIf i = 3 Then
                            .TextMatrix(i, 1) = "Net Income"
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .TextAlignMatrix(i, 1) = clsGridList.TextAlign.LeftAlign
                            .FontBoldMatrix(i, 1) = True

                        ElseIf i = 4 Then
                            .TextMatrix(i, 1) = "EPS"
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .TextAlignMatrix(i, 1) = clsGridList.TextAlign.LeftAlign
                            .FontBoldMatrix(i, 1) = True

                        ElseIf i = 5 Then
                            .TextMatrix(i, 1) = "Dividend"
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .TextAlignMatrix(i, 1) = clsGridList.TextAlign.LeftAlign
                            .FontBoldMatrix(i, 1) = True

                        ElseIf i = 6 Then
                            .TextMatrix(i, 1) = "*P/E"
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .TextAlignMatrix(i, 1) = clsGridList.TextAlign.LeftAlign
                            .FontBoldMatrix(i, 1) = True
                        ElseIf i = 7 Then
                            .TextMatrix(i, 1) = "*Dividend Yield(%)"
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .TextAlignMatrix(i, 1) = clsGridList.TextAlign.LeftAlign
                            .FontBoldMatrix(i, 1) = True
                        End If
                    Next
                End With


                ' Sample texts for the lower grid's six columns, used only to measure minimum
                ' widths.
                arrTextColumn2(0) = "xxRemart :* real-time"
                arrTextColumn2(1) = "Buyxx"
                arrTextColumn2(2) = "00,000"
                arrTextColumn2(3) = "Sellxx"
                arrTextColumn2(4) = "00,000"
                arrTextColumn2(5) = "x"

                With oGridlist2
                    ' Lower-grid widths. Column 6 starts at 0 pixels.
                    .AddColumn("column1", Math.Round((SizeCol3 * PictureBox1.Width) / 100))
                    .AddColumn("column2", Math.Round((SizeCol4 * PictureBox1.Width) / 100))
                    .AddColumn("column3", Math.Round((SizeCol5 * PictureBox1.Width) / 100))
                    .AddColumn("column4", Math.Round((SizeCol4 * PictureBox1.Width) / 100))
                    .AddColumn("column5", Math.Round((SizeCol5 * PictureBox1.Width) / 100))
                    .AddColumn("column6", Math.Round((SizeCol6 * PictureBox1.Width) / 100))

                    .ColumnHeaderVisible = False
                    .Border = False
                    .AddItem("")
                    .AddItem("")
                    .AddItem("")

                    ' In row 2 the merge starts at the timestamp cell; in row 3 it starts at the
                    ' remark in column 1.
                    .MergeColumnMatrix(2, 2) = 4
                    .MergeColumnMatrix(3, 1) = 5
                    .TextMatrix(1, 1) = "  #Recommend  ( Estimate 3 month ) "
                    .TextAlignMatrix(1, 1) = clsGridList.TextAlign.LeftAlign
                    oGridlist2.ForeColorMatrix(1, 1) = m_BuyColor
                    oGridlist2.FontBoldMatrix(1, 1) = True
                    .TextMatrix(1, 2) = "BUY"
                    .TextAlignMatrix(1, 2) = clsGridList.TextAlign.LeftAlign
                    .ForeColorMatrix(1, 2) = m_BuyColor
                    .FontBoldMatrix(1, 2) = True

                    .TextAlignMatrix(1, 3) = clsGridList.TextAlign.CenterAlign
                    .ForeColorMatrix(1, 3) = m_BuyColor
                    .FontBoldMatrix(1, 3) = True

                    .TextAlignMatrix(1, 4) = clsGridList.TextAlign.LeftAlign
                    .TextMatrix(1, 4) = "Sell"
                    .ForeColorMatrix(1, 4) = m_SellColor
                    .FontBoldMatrix(1, 4) = True

                    .TextAlignMatrix(1, 5) = clsGridList.TextAlign.CenterAlign
                    .ForeColorMatrix(1, 5) = m_SellColor
                    .FontBoldMatrix(1, 5) = True

                    .TextMatrix(2, 1) = "  Last Updated"
                    .TextAlignMatrix(2, 1) = clsGridList.TextAlign.LeftAlign
                    .ForeColorMatrix(2, 1) = m_DateTimeColor
                    .FontBoldMatrix(2, 1) = True

                    .TextAlignMatrix(2, 2) = clsGridList.TextAlign.LeftAlign
                    .ForeColorMatrix(2, 2) = m_DateTimeColor
                    .FontBoldMatrix(2, 2) = True
                    .TextMatrix(3, 1) = "  Remark :* real-time calculate"
                    .TextAlignMatrix(3, 1) = clsGridList.TextAlign.LeftAlign
                    .ForeColorMatrix(3, 1) = m_FontRemarkColor
                    .FontBoldMatrix(3, 1) = True

                End With
                ' Fonts and formats come first, then positions that depend on row heights and
                ' column widths, then colours, minimum widths and the autocomplete style.
                SetFormatString()
                SetFontSize()
                SetFontName()
                Combobox_Show()
                SetButtonForecast()
                SetButtonView246Data()
                SetPositionGrid2()
                SetGridColor()
                SetBgColor()
                SetMinColumnWidth()
                SetValueColor()
                SetBuyColor()
                SetSellColor()
                SetDateTimeColor()
                SetFontHeightControl()
                initialAutoComplete()

                ' A symbol set before load is fetched here through GetWebSerVice on the UI thread,
                ' without the CheckInAutoComplete test that the setter applies after load. Without
                ' a symbol, the box is enabled and focused.
                If SymbolList <> "" Then
                    ComboBox_AutoComplete.Text = m_SymbolList
                    GetWebSerVice()
                Else
                    ComboBox_AutoComplete.Enabled = True
                    ComboBox_AutoComplete.Focus()
                End If
                ' The gauge top is recomputed after layout, in case the grid height changed during
                ' setup.
                y = oGridlist.Height + 20
                PictureBox1.Refresh()

            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcprjFundamental_Load", ex.Message)
        Finally
            ' bLoaded is set in Finally, so setters and Resizegrid become active even when setup
            ' failed part way.
            bLoaded = True
        End Try

    End Sub
    ''' <summary>
    ''' Setup is not tied to Load; LoadControl does it when the host calls it.
    ''' </summary>
    Private Sub wcprjFundamental_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
#End Region
#Region "เหตุการณ์เม้าส์"

    ''' <summary>
    ''' The grid objects exist from construction on, but they have no rows or columns until
    ''' LoadControl runs.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            oGridlist = New clsGridList.clsGridList
            oGridlist2 = New clsGridList.clsGridList

            ' Add any initialization after the InitializeComponent() call.
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New", ex.Message)
        End Try

    End Sub
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseClick
        Try
            ' Tells the host this control was clicked.
            RaiseEvent Active()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseClick", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Puts the symbol box over column 1 of the main grid, one row height down and as large as that
    ''' cell. It does nothing while Row is 1. An empty box shows the prompt Enter, which the key
    ''' handlers treat as no symbol.
    ''' </summary>
    Private Sub Combobox_Show()
        Try

            Dim xNewsLeft As Long, yNewsTop As Long
            xNewsLeft = 0
            yNewsTop = 0
            xNewsLeft = oGridlist.GetCellLeft(2, 1)
            yNewsTop = oGridlist.RowHeight
            If Row = 1 Then
                Return
            End If

            ComboBox_AutoComplete.Left = xNewsLeft
            ComboBox_AutoComplete.Top = yNewsTop
            ComboBox_AutoComplete.Width = oGridlist.ColumnWidth(1)
            ComboBox_AutoComplete.Height = oGridlist.RowHeight
            If ComboBox_AutoComplete.Text.ToUpper = "" Then
                ComboBox_AutoComplete.Text = "Enter"
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Combobox_Show", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Two independent checks. A double-click on the gauge's left half raises OpenFreeFloat, and
    ''' one on the headline row, when it has a title, raises DoubleClickColumn with m_NewID.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick

        Try
            ' Only the left half of the gauge (x to x + RectangleW) opens the free-float view.
            If e.X >= x AndAlso e.X <= x + RectangleW AndAlso e.Y >= y AndAlso e.Y <= y + RectangleH Then

                RaiseEvent OpenFreeFloat()
            End If
            ' A True result counts as a hit, and RowSel is then read as the clicked row.
            If oGridlist.OnMouseDown(e.X, e.Y) = True Then
                Row = oGridlist.RowSel
                If Row = 1 AndAlso Not oGridlist.TextMatrix(1, 1) = "" Then
                    RaiseEvent DoubleClickColumn(m_NewID)
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick", ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Any press on the surface raises OpenWith with the symbol, or "" when there is none. It
    ''' refills an empty box with the prompt or the symbol, then focuses and selects the text so
    ''' typing replaces it.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            If m_SymbolList <> "" Then
                RaiseEvent OpenWith(m_SymbolList)
            Else
                RaiseEvent OpenWith("")
            End If
            If ComboBox_AutoComplete.Text = "" Then
                If m_SymbolList = "" Then
                    ComboBox_AutoComplete.Text = "Enter"
                Else

                    ComboBox_AutoComplete.Text = m_SymbolList
                End If
            End If
            ComboBox_AutoComplete.Focus()
            ComboBox_AutoComplete.SelectionLength = Len(ComboBox_AutoComplete.Text)
            ' A mouse press clears the dropdown guard, so the next Enter is handled again.
            bKeyDown = False

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try

    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove

        ' Passes the pointer to the main grid, which raises the MouseOver and MouseLeave events
        ' handled further down.
        If Not oGridlist Is Nothing Then
            oGridlist.OnMouseOver(e.X, e.Y)
        End If
    End Sub


#End Region
    ''' <summary>
    ''' The main grid is painted first, then the lower grid, then the gauge, so the gauge is drawn
    ''' over anything below it.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint

        Try
            oGridlist.DrawColumns(e.Graphics)
            oGridlist.DrawRows(e.Graphics)
            oGridlist2.DrawColumns(e.Graphics)
            oGridlist2.DrawRows(e.Graphics)
            CreateRectangle(e.Graphics)

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Paint", ex.Message)

        End Try

    End Sub

#Region "WebService"
    ''' <summary>
    ''' Web-service client. Completion of ReturnValueAsync arrives through its ReturnValueCompleted
    ''' event.
    ''' </summary>
    Private WithEvents WebServices As New TorneRel.Libraries.WebService.wsRef.Service()

#Region "ดาวน์โหลด WebService"
    ''' <summary>
    ''' Signatures for Invoke: one takes the reply string, the other two an enabled flag.
    ''' </summary>
    Public Delegate Sub SetValueCalBack(ByVal str As String)
    Public Delegate Sub SetEnableCB(ByVal enable As Boolean)
    Public Delegate Sub SetEnableBT(ByVal enable As Boolean)

    ''' <summary>
    ''' GetWebSerVice may run on the BgWorker thread. Invoke then runs this same method again on the
    ''' UI thread with the same flag.
    ''' </summary>
    Private Sub SetEnableButton(ByVal enable As Boolean)
        Try
            If btnForecast.InvokeRequired Then
                Dim SetEnableReturn As New SetEnableBT(AddressOf SetEnableButton)
                Me.Invoke(SetEnableReturn, New Object() {enable})
            Else
                btnForecast.Enabled = enable
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetEnableButton", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same marshalling as SetEnableButton, applied to the symbol box.
    ''' </summary>
    Private Sub SetEnableComBo(ByVal enable As Boolean)
        Try

            If ComboBox_AutoComplete.InvokeRequired Then
                Dim SetEnableReturn As New SetEnableCB(AddressOf SetEnableComBo)
                Me.Invoke(SetEnableReturn, New Object() {enable})
            Else
                ComboBox_AutoComplete.Enabled = enable
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetEnableObj", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Joins the numeric excluded ids with commas, so ["4700", "abc", "4708"] gives "4700,4708". An
    ''' empty list, or one with no numeric entries, gives "".
    ''' </summary>
    Private Function InitialCategoryNews() As String
        Dim catagory As String = ""
        Dim sbMsg As New StringBuilder
        Try

            For Each value In ExceptCatgory
                If IsNumeric(value) Then
                    sbMsg.Append(value)
                    sbMsg.Append(",")
                End If
            Next
            If sbMsg.ToString <> "" Then
                ' Removes the trailing comma left by the loop.
                sbMsg.Remove(sbMsg.ToString.Length - 1, 1)
            End If

            catagory = sbMsg.ToString

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialCategoryNews ", ex.Message)
        End Try

        Return catagory

    End Function

    ''' <summary>
    ''' Allows one request at a time: bGetWs becomes False here and True again in
    ''' SetFinallyWebservice. The third argument is symbol, "|" and the excluded ids, for example
    ''' "ABC|4700,4708", or "ABC|" when there are none.
    ''' </summary>
    Private Sub GetWebSerVice()
        Try

            If bGetWs = True AndAlso Not m_SymbolList = "" Then
                bGetWs = False
                SetEnableComBo(False)
                SetEnableButton(False)
                WebServices.ReturnValueAsync(KeyAuth, "094", m_SymbolList & "|" & InitialCategoryNews())
                RaiseEvent StartGetWs(m_SymbolList, "SET")
                ' The marker is shown again as soon as the reply sets x1.
                bVertices = False
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' True when no request is outstanding. The SymbolList setter, DataIn and the combo's MouseDown
    ''' check it to hold off symbol changes, live updates and drag until the reply has been handled.
    ''' </summary>
    Private bGetWs As Boolean = True

    ''' <summary>
    ''' Invoke moves reply handling to the UI thread. Reading e.Result throws when the call failed;
    ''' the catch then calls SetFinallyWebservice, so a failed request does not block the next one.
    ''' </summary>
    Private Sub WebServices_ReturnValueCompleted(sender As Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        Try
            Me.Invoke(New SetValueCalBack(AddressOf SetValueReturnWebService), New Object() {e.Result})
        Catch ex As Exception
            SetFinallyWebservice()
            RaiseEvent SendErrorMsg("Sub WebServices_ReturnValueCompleted ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fields of the last reply, kept for DataIn. Field 5 (EPS) and field 8 (dividend) feed the
    ''' live P/E and yield.
    ''' </summary>
    Private strTemp() As String
    Private obj As New clsFundamental
    ''' <summary>
    ''' Reply field indexes: 2 to 16 are the 15 figures of rows 3 to 7 by columns 2 to 4, in row
    ''' order; 17 is the View 246 flag; 18 and 19 are the buy and sell counts; 20 last update; 25
    ''' story id; 26 encoded title; 27 forecast; 28 and 29 quarters; 30 news time; 31 language; 32
    ''' free float; 33 categories; 34 year.
    ''' </summary>
    Private Sub SetValueReturnWebService(ByVal Value As String)
        Try
            ' An empty reply clears the display. Exit Sub inside Try still runs Finally, so the
            ' gate reopens.
            If Value = "" AndAlso InStr(Value.ToLower, "error") <= 0 Then
                ClearGridlist()
                bVertices = True
                PictureBox1.Refresh()
                btnView246.Visible = False
                Exit Sub

            End If
            Try
                strTemp = Split(Value, ";")
            Catch ex As Exception
                ' This exit also passes through Finally, which reopens the gate.
                Exit Sub
            End Try
            GetDC()

            Try
                ' Blank fields 2 to 20 become "0" so later CDbl calls succeed. A reply with fewer
                ' than 21 fields throws here and is shown as cleared grids. Fields up to 34 are
                ' read further on, so a shorter reply ends in the outer catch instead.
                For i As Integer = 2 To 20
                    If strTemp(i) = "" Then
                        strTemp(i) = 0
                    End If
                Next
            Catch ex As Exception
                ClearGridlist()
                PictureBox1.Refresh()
                btnView246.Visible = False
                Exit Sub
            End Try

            ' obj is one shared instance kept across replies and news messages. Any member not
            ' assigned in this pass keeps its earlier value, for example TimeNews when field 30 is
            ' empty.
            With obj
                .Id246 = strTemp(17)
                .No_RecBuy = strTemp(18)
                .No_RecSell = strTemp(19)
                strTemp(20) = Trim(strTemp(20))
                If strTemp(20) <> "" AndAlso strTemp(20) <> "-" Then
                    ' Parsed with the current culture and shown as dd/MM/yy HH:mm:ss. A blank or
                    ' "-" gives an empty timestamp.
                    .LastUpdate = CDate(strTemp(20)).ToString("dd/MM/yy HH:mm:ss")
                Else
                    .LastUpdate = ""
                End If

                'Update 09-03-2017
                .Id246 = "Y"
                'Update 09-03-2017
                If .Id246 = "N" Then
                    btnView246.Visible = False
                Else
                    .Id246 = "Y"
                    btnView246.Visible = True
                End If

                ' A missing forecast falls back to "1".
                If strTemp(27) <> "" And strTemp(27) <> "-" Then
                    .Qnet_Forecast = strTemp(27)
                Else
                    .Qnet_Forecast = "1"
                End If
                ' + binds before &, so the number in field 34 is incremented first: 10 gives
                ' "Forecast11".
                btnForecast.Text = "Forecast" & strTemp(34) + 1


                ' SizeCol1 is 28, so this reads field 28 and shows it with a Q prefix; for
                ' example, 3 becomes "Q3".
                If strTemp(SizeCol1) <> "" And strTemp(SizeCol1) <> "-" Then
                    .Qnet_Ty = "Q" & strTemp(SizeCol1)

                Else
                    .Qnet_Ty = ""
                End If


                If strTemp(29) <> "" And strTemp(29) <> "-" Then
                    .Qnet_Py = "Q" & strTemp(29)
                Else
                    .Qnet_Py = ""
                End If


                ' A blank or "$" means no free-float value, and the marker stays hidden. Otherwise
                ' CalculatePFleeFloat places the marker and repaints.
                If strTemp(32) <> "" AndAlso strTemp(32) <> "$" Then
                    .PFleeFloat = strTemp(32)
                    CalculatePFleeFloat(.PFleeFloat)
                Else
                    bVertices = True
                End If
                If strTemp(33) <> "" Then
                    .CateIDNews = strTemp(33)
                End If

                Dim TmpDateTime As String
                TmpDateTime = strTemp(30)
                Dim dtTimeNews As String = ""

                ' Field 30 gives the display time dd/MM/yy HH:mm used in the title and the
                ' yyyy/MM/dd date used in m_NewID.
                If TmpDateTime <> "" Then
                    dtTimeNews = CDate(TmpDateTime).ToString("dd/MM/yy HH:mm")

                    .TimeNews = CDate(TmpDateTime).ToString("yyyy/MM/dd")
                End If

                .Language = strTemp(31)
                ' Has the same shape DataIn builds from NH messages, so DoubleClickColumn gets one
                ' format from either source.
                Me.m_NewID = strTemp(25) + ";" + .TimeNews + ";" + .Language
                ' With field 34 = 10 and field 28 = 2, the headers read "YEAR10 Q2" and " 9".
                oGridlist.TextMatrix(2, 3) = "YEAR" & CDbl(strTemp(34)) & " " & .Qnet_Ty
                oGridlist.TextMatrix(2, 4) = " " & strTemp(34) - 1
                ' After the zero padding above, zero figures are shown as "-".
                For i = 2 To 16
                    If strTemp(i) = 0 Then
                        strTemp(i) = "-"
                    End If
                Next

                oGridlist.TextMatrix(3, 2) = strTemp(2) ''QNI
                oGridlist.TextMatrix(3, 3) = strTemp(3) ''YTD
                oGridlist.TextMatrix(3, 4) = strTemp(4) ''Backy
                oGridlist.TextMatrix(4, 2) = strTemp(5) ''QEPS
                oGridlist.TextMatrix(4, 3) = strTemp(6) ''YTD
                oGridlist.TextMatrix(4, 4) = strTemp(7) ''Backy
                oGridlist.TextMatrix(5, 2) = strTemp(8) ''QD
                oGridlist.TextMatrix(5, 3) = strTemp(9) ''YTD
                oGridlist.TextMatrix(5, 4) = strTemp(10) ''Backy

                oGridlist.TextMatrix(6, 2) = strTemp(11) ''QPE
                ' SizeCol5 is 12, so this cell shows field 12.
                oGridlist.TextMatrix(6, 3) = strTemp(SizeCol5) ''YTD
                oGridlist.TextMatrix(6, 4) = strTemp(13)  ''Backy

                Dim strDy As String = "", strDyYTD As String = "", strDyBackY As String = ""

                ' Yields come in as fractions and are shown as percent with three decimals: 0.031
                ' becomes "3.100". Text that is not a number, such as "-", passes through
                ' unchanged.
                If IsNumeric(strTemp(14)) Then
                    strDy = Format(strTemp(14) * 100, "0.000")
                Else
                    strDy = strTemp(14)
                End If
                If IsNumeric(strTemp(15)) Then
                    strDyYTD = Format(strTemp(15) * 100, "0.000")
                Else
                    strDyYTD = strTemp(15)
                End If
                If IsNumeric(strTemp(16)) Then
                    strDyBackY = Format(strTemp(16) * 100, "0.000")
                Else
                    strDyBackY = strTemp(16)
                End If


                oGridlist.TextMatrix(7, 2) = strDy
                oGridlist.TextMatrix(7, 3) = strDyYTD
                oGridlist.TextMatrix(7, 4) = strDyBackY
                ' The headline row is blank when the reply has no news time.
                If strTemp(30) <> "" Then
                    ' The decoded title gets a "News[dd/MM/yy HH:mm] " prefix.
                    .Title = ("News[" & dtTimeNews & "]" & " ") + oEncryptDecrypt.Decode(strTemp(26))
                Else
                    .Title = ""
                End If
                oGridlist.TextMatrix(1, 1) = .Title

                ' A zero count leaves the cell blank rather than showing 0.
                If CDbl(.No_RecBuy) = 0 Then
                    oGridlist2.TextMatrix(1, 3) = ""
                Else

                    oGridlist2.TextMatrix(1, 3) = .No_RecBuy
                End If
                If CDbl(.No_RecSell) = 0 Then
                    oGridlist2.TextMatrix(1, 5) = ""
                Else

                    oGridlist2.TextMatrix(1, 5) = .No_RecSell
                End If


                oGridlist2.TextMatrix(2, 2) = .LastUpdate
            End With

            ' Colours and alignment are reapplied after the text is written, and then the whole
            ' box is repainted.
            SetValueColor()
            SetBuyColor()
            SetSellColor()
            SetDateTimeColor()
            SetTextAlign()
            PictureBox1.Refresh()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueReturnWebService ", ex.Message)
        Finally
            SetFinallyWebservice()
        End Try
    End Sub
    ''' <summary>
    ''' Runs after each handled or failed reply. It raises LoadComplete, reopens the gate, and
    ''' enables again the box and the Forecast button that GetWebSerVice disabled.
    ''' </summary>
    Private Sub SetFinallyWebservice()
        Try
            RaiseEvent LoadComplete(m_SymbolList, "SET")
            bGetWs = True
            ComboBox_AutoComplete.Enabled = True
            btnForecast.Enabled = True
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFinallyWebservice ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Left-aligns and bolds the headline and header cells after each reply. Errors here are not
    ''' reported.
    ''' </summary>
    Private Sub SetTextAlign()
        Try
            With (oGridlist)
                .TextAlignMatrix(1, 1) = clsGridList.TextAlign.LeftAlign
                .TextAlignMatrix(2, 2) = clsGridList.TextAlign.LeftAlign
                .TextAlignMatrix(1, 3) = clsGridList.TextAlign.LeftAlign
                .FontBoldMatrix(1, 3) = True
                .FontBoldMatrix(2, 2) = True

            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gives every figure cell thousands separators and three decimals, so 1234.5 is shown as
    ''' 1,234.500.
    ''' </summary>
    Private Sub SetFormatString()
        Try
            With (oGridlist)
                For i As Short = 3 To 7
                    For k As Short = 2 To 4
                        .FormatStringMatrix(i, k) = "#,##0.000"
                    Next
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFormatString", ex.Message)
        End Try
    End Sub

#End Region


#End Region

#Region "โค้ดหลังบ้าน"

    ''' <summary>
    ''' With autocomplete on, the box is a dropdown that suggests entries while typing; with it off,
    ''' it is a plain box without suggestions.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete = True Then
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else

                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive match in AutoCompleteCustomSource. Callers pass upper-cased text, so
    ''' "abc" is found only if the source holds "ABC". Empty text and errors give False.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        Dim bFinds As Boolean = False
        Try
            If text <> "" Then
                If ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) = True Then
                    Return True
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckInAutoComplete", ex.Message)
        End Try
        Return bFinds
    End Function

#End Region

#Region "AutoSize"
    Private Sub PictureBox1_Resize(sender As Object, e As EventArgs) Handles PictureBox1.Resize
        Try
            ' Every size change of the box recomputes column widths and positions.
            Resizegrid()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Resize", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing until load, or while the box has no area. Each column gets round(percent ×
    ''' width / 100), raised to its measured minimum. A box 200 pixels wide gives column 1 a width
    ''' of 56, or 120 if its sample measures 120. Positions and the repaint follow.
    ''' </summary>
    Private Sub Resizegrid()
        Dim lngPerc As Long
        Try
            If PictureBox1.Width > 0 AndAlso PictureBox1.Height > 0 AndAlso bLoaded Then

                lngPerc = Math.Round((SizeCol1 * PictureBox1.Width) / 100)
                If lngPerc < arrMinWidthColumn(0) Then lngPerc = arrMinWidthColumn(0)
                oGridlist.ColumnWidth(1) = lngPerc

                For i = 2 To 4
                    lngPerc = Math.Round((SizeCol2 * PictureBox1.Width) / 100)
                    If lngPerc < arrMinWidthColumn(i - 1) Then lngPerc = arrMinWidthColumn(i - 1)
                    oGridlist.ColumnWidth(i) = lngPerc
                Next

                For i = 1 To 6
                    If i = 1 Then
                        lngPerc = Math.Round((SizeCol3 * PictureBox1.Width) / 100)
                        If lngPerc < arrMinWidthColumn2(i - 1) Then lngPerc = arrMinWidthColumn2(i - 1)
                        oGridlist2.ColumnWidth(i) = lngPerc
                    ElseIf i = 2 Or i = 4 Then
                        lngPerc = Math.Round((SizeCol4 * PictureBox1.Width) / 100)
                        If lngPerc < arrMinWidthColumn2(i - 1) Then lngPerc = arrMinWidthColumn2(i - 1)
                        oGridlist2.ColumnWidth(i) = lngPerc
                    ElseIf i = 3 Or i = 5 Then
                        lngPerc = Math.Round((SizeCol5 * PictureBox1.Width) / 100)
                        If lngPerc < arrMinWidthColumn2(i - 1) Then lngPerc = arrMinWidthColumn2(i - 1)
                        oGridlist2.ColumnWidth(i) = lngPerc
                    ElseIf i = 6 Then
                        lngPerc = Math.Round((SizeCol6 * PictureBox1.Width) / 100)
                        If lngPerc < arrMinWidthColumn2(i - 1) Then lngPerc = arrMinWidthColumn2(i - 1)
                        oGridlist2.ColumnWidth(i) = lngPerc
                    End If

                Next


                ' A new Graphics for the resized box, used by the single-cell redraws that follow.
                GetDC()

                SetPositionGrid2()
                Combobox_Show()
                SetButtonForecast()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Resizegrid", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The lower grid starts 2.5 row heights below the main grid: with a grid height of 140 and a
    ''' row height of 20, that is 140 + 40 + 10 = 190, leaving room for the gauge and the View 246
    ''' button.
    ''' </summary>
    Private Sub SetPositionGrid2()
        oGridlist2.TopPos = (oGridlist.Height + oGridlist.RowHeight * 2) + oGridlist.RowHeight / 2
        oGridlist2.LeftPos = oGridlist.LeftPos
    End Sub
    ''' <summary>
    ''' Places the Forecast button over column 2 of row 2, left of it being column 1's width and its
    ''' top one row height. It is one pixel wider and taller than that cell.
    ''' </summary>
    Private Sub SetButtonForecast()
        Dim width As Long = 0
        Dim height As Long = 0
        Try

            width = oGridlist.ColumnWidth(1)
            height = oGridlist.RowHeight
            btnForecast.Left = width
            btnForecast.Top = height
            btnForecast.Width = oGridlist.ColumnWidth(2) + 1
            btnForecast.Height = oGridlist.RowHeight + 1
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetButtonForecast", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Sits 15 pixels below the main grid at a fixed x of 350, in line with the gauge.
    ''' </summary>
    Private Sub SetButtonView246Data()
        Try
            btnView246.Top = oGridlist.Height + 15
            btnView246.Left = (350)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetButtonView246Data", ex.Message)
        End Try
    End Sub
#End Region

#Region "DataGripMouseMove"
    ''' <summary>
    ''' Entry point for streamed messages. Input is ignored when empty, when no symbol is set, or
    ''' while a request is outstanding. LE messages for the current symbol recompute P/E and yield;
    ''' NH messages replace the headline unless one of their categories is excluded.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try

            If text <> "" Then
                If m_SymbolList = "" Then Exit Sub
                If bGetWs = False Then Exit Sub
            Else
                Exit Sub
            End If

            GetDC()
            ' oMsg parses the text, then MsgType and GetValue read the parsed fields.
            oMsg.DataInMsg(text)
            If oMsg.MsgType = "LE" Then
                Dim strSymbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                ' Needs the fields of an earlier reply, so LE messages that arrive before the
                ' first reply are dropped.
                If strTemp Is Nothing Then Exit Sub
                If Not m_SymbolList = strSymbol Then Exit Sub
                If strTemp IsNot Nothing Then
                    If strTemp(5) <> "" Then

                        If strTemp(5) = "-" Or strTemp(5) = "" Then
                            strTemp(5) = 0
                        End If

                        If strTemp(8) = "-" Or strTemp(8) = "" Then
                            strTemp(8) = 0
                        End If


                        ' The shown P/E is reformatted to three decimals so it can be compared as
                        ' text; a blank or "-" counts as 0.
                        If oGridlist.TextMatrix(6, 2) = "" Or oGridlist.TextMatrix(6, 2) = "-" Then
                            oGridlist.TextMatrix(6, 2) = 0
                        End If

                        Dim strTextPreD As String = CStr(CDbl(oGridlist.TextMatrix(6, 2)).ToString("#,##0.000"))

                        Dim strDataPreD As String
                        If CDbl(strTemp(5)) = 0 Or strTemp(5) = "" Then
                            strDataPreD = "0"

                            strDataPreD = CStr(CDbl(strDataPreD).ToString("#,##0.000"))
                        Else
                            ' Live P/E is the last price divided by EPS (field 5), to three
                            ' decimals: 50 / 2.5 gives "20.000". A zero EPS gives "0" instead of
                            ' dividing.
                            strDataPreD = CStr((CDbl(oMsg.GetValue(Message.SET_LE.LAST)) / CDbl((CDbl(strTemp(5)).ToString("#,##0.000")))).ToString("#,##0.000"))
                        End If
                        ' A changed, non-zero P/E makes Timer1 flash its cell.
                        If Not strTextPreD = strDataPreD Then
                            If CDbl(strDataPreD) <> 0 Then
                                Timer1.Start()
                            End If
                        End If


                        If oGridlist.TextMatrix(7, 2) = "" Or oGridlist.TextMatrix(7, 2) = "-" Then
                            oGridlist.TextMatrix(7, 2) = 0
                        End If

                        Dim strTextDy As String = CStr(CDbl(oGridlist.TextMatrix(7, 2)).ToString("#,##0.000"))

                        Dim strData As String
                        If CDbl(oMsg.GetValue(Message.SET_LE.LAST)) = 0 Or oMsg.GetValue(Message.SET_LE.LAST) = "" Or oMsg.GetValue(Message.SET_LE.LAST) = "-" Then
                            strData = "0"

                            strData = CStr(CDbl(strData).ToString("#,##0.000"))
                        Else

                            ' Live yield is the dividend (field 8) divided by the last price: 1.5
                            ' / 50 = 0.03. A zero or missing price gives "0". The value becomes a
                            ' percent further down.
                            strData = CStr(CDbl(CDbl(strTemp(8)).ToString("#,##0.000")) / CDbl(oMsg.GetValue(Message.SET_LE.LAST)))
                        End If
                        oGridlist.ForeColorMatrix(6, 2) = m_ValueColor
                        oGridlist.ForeColorMatrix(7, 2) = m_ValueColor


                        If strTemp(11) <> "-" Then
                            If CDbl(strTemp(11)) = 0 Then
                                strTemp(11) = "-"
                            End If
                        End If


                        If strTemp(14) <> "-" Then
                            If CDbl(strTemp(14)) = 0 Then
                                strTemp(14) = "-"
                            End If
                        End If

                        ' A zero P/E or yield is shown as "-".
                        If CDbl(strDataPreD) = 0 Or strDataPreD = "" Then


                            strDataPreD = "-"

                        End If
                        If CDbl(strData) = 0 OrElse strData = "" Then


                            strData = "-"

                        End If

                        If Not oGridlist.TextMatrix(6, 2) = "" Then
                            oGridlist.TextMatrix(6, 2) = strDataPreD.ToString
                        End If
                        If Not oGridlist.TextMatrix(7, 2) = "" Then

                            If IsNumeric(strData) Then
                                ' 0.03 becomes "3.000", the same percent style the reply uses.
                                strData = Format(strData * 100, "0.000")
                            End If
                            oGridlist.TextMatrix(7, 2) = strData.ToString
                        End If
                        ' strTextDy and strData are both 3-decimal percentage text here (strData
                        ' "-" for a zero yield), so a plain string comparison detects the change.
                        If Not strTextDy = strData Then
                            If Val(strData) <> 0 Then
                                Timer2.Start()
                            End If

                        End If

                    End If
                End If

            ElseIf oMsg.MsgType = "NH" Then

                ' Accepted only for the current symbol, and only when ChkCategoryIDNews finds none
                ' of the message's categories excluded.
                Dim Symbol As String = oMsg.GetValue(Message.NEWS_NH.SYMBOL)
                Dim CateDataIn = oMsg.GetValue(Message.NEWS_NH.News_Type)

                If Symbol = SymbolList AndAlso ChkCategoryIDNews(CateDataIn) = True Then
                    Dim idx As String = ""
                    Dim nsTime As String = ""

                    ' The first 8 characters of SHOW_DATE are the date and the text from character
                    ' 10 onward is the time. The date is put into year-month-day order, then shown
                    ' as dd/MM/yy when it parses.
                    Dim strTime As String = oMsg.GetValue(Message.NEWS_NH.SHOW_DATE)

                    If strTime <> "" Then
                        Dim nsDate As String = Mid(strTime, 1, 8)

                        nsDate = SetNormalizeFormatDate(nsDate)
                        nsTime = nsDate
                        Dim tm As String = Mid(strTime, 10).Trim

                        If IsDate(nsDate) Then
                            nsDate = CDate(nsDate).ToString("dd/MM/yy")
                        End If

                        Dim newDate As String = nsDate + " " + tm

                        idx = newDate
                    End If
                    obj.Title = "News[" & idx & "] " & oMsg.GetValue(Message.NEWS_NH.STORY_TITLE)
                    obj.Language = oMsg.GetValue(Message.NEWS_NH.STORY_LANG)
                    obj.CateIDNews = CateDataIn
                    If IsDate(nsTime) Then
                        nsTime = CDate(nsTime).ToString("yyyy/MM/dd")
                    End If
                    obj.TimeNews = nsTime


                    ' Same storyId;yyyy/MM/dd;language shape as the reply path.
                    Me.m_NewID = oMsg.GetValue(Message.NEWS_NH.STORY_ID) + ";" + obj.TimeNews + ";" + obj.Language


                    oGridlist.TextAlignMatrix(1, 1) = clsGridList.TextAlign.LeftAlign
                    oGridlist.TextMatrix(1, 1) = obj.Title
                    oGridlist.ForeColorMatrix(1, 1) = m_FontColor


                End If
                ' Repaints after any NH message, whether or not it was accepted.
                PictureBox1.Refresh()


            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The category field is separated by ";". The result is False as soon as a numeric id is in
    ''' ExceptCatgory, so "4700;4708" with 4708 excluded gives False. An empty exclusion list, no
    ''' match or an error gives True.
    ''' </summary>
    Private Function ChkCategoryIDNews(ByVal strCateDataIn As String) As Boolean

        Try
            If ExceptCatgory.Count > 0 Then
                Dim orderList() As String = strCateDataIn.Split(";")
                For i As Integer = 0 To UBound(orderList)
                    If IsNumeric(orderList(i)) Then
                        If ExceptCatgory.Contains(orderList(i)) = True Then
                            Return False
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ChkCategoryIDNews ", ex.Message)
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Turns day-month-year or year-month-day text, split on "-" or "/", into year-month-day. A
    ''' first part of 2 characters is taken as the day, anything else as the year. A two-digit year
    ''' gets the current year's first two digits, or one century less when the result lies in the
    ''' future; a four-digit year above 2500 is reduced by 543.
    ''' </summary>
    Private Function SetNormalizeFormatDate(ByVal strDate As String) As String

        If strDate = "" Then Return ""
        Dim Strdates() As String = Nothing
        Dim intDate As String = ""
        Dim intMonth As String = ""
        Dim Year As String = ""
        Dim intYear As String = ""
        Dim NewFrontYear As String = ""
        Dim NewBackYear As String = ""
        Try
            ' Text without either separator leaves Strdates as Nothing. Indexing it throws, and
            ' the result becomes "--", built from the empty parts.
            If InStr(strDate, "-") Then
                Strdates = strDate.Split("-")
            ElseIf InStr(strDate, "/") Then
                Strdates = strDate.Split("/")

            End If

            intDate = Trim(Strdates(0))
            intMonth = Trim(Strdates(1))
            Year = Trim(Strdates(2))
            If intDate.Length = 2 Then
                If Strdates(2) = "" Then Exit Try
                If Year.Length = 2 Then
                    NewBackYear = Mid(Year, 1, 2)
                    intYear = CStr(Now.Year)

                    NewFrontYear = Mid(intYear, 1, 2)
                    Year = NewFrontYear & Year
                    ' For example, "99" becomes "2099", which is later than the current year, so
                    ' (20 - 1) & "99" gives "1999".
                    If CInt(Year) > Now.Year Then
                        Year = (CInt(NewFrontYear) - 1) & NewBackYear
                    End If
                ElseIf Year.Length = 4 Then
                    If CDbl(Year) > 2500 Then
                        Year = CInt(Year) - 543
                    End If
                End If
            Else
                Year = Trim(Strdates(0))
                intMonth = Trim(Strdates(1))
                intDate = Trim(Strdates(2))
                If Not Strdates(0) = "" Then
                    If Year.Length = 2 Then

                        NewBackYear = Mid(Year, 1, 2)
                        intYear = CStr(Now.Year)

                        NewFrontYear = Mid(intYear, 1, 2)
                        Year = NewFrontYear & Year
                        If CInt(Year) > Now.Year Then
                            Year = (CInt(NewFrontYear) - 1) & NewBackYear
                        End If
                    ElseIf Year.Length = 4 Then

                        If CDbl(Year) > 2500 Then
                            Year = CInt(Year) - 543
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function SetNormalizeFormatDate", ex.Message)
        End Try


        Return Year & "-" & intMonth & "-" & intDate

    End Function

    ''' <summary>
    ''' One flash per start. The first tick paints P/E cell (6, 2) in FlashColor; the second
    ''' restores black and stops the timer. It draws through gDC without repainting the whole box. A
    ''' cell that is not black when the timer starts is only set to black, and the timer stops.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            If oGridlist.BackColorMatrix(6, 2) = Color.Black Then
                oGridlist.BackColorMatrix(6, 2) = m_FlashColor
                oGridlist.DrawCell(6, 2, gDC)
            Else
                oGridlist.BackColorMatrix(6, 2) = Color.Black
                oGridlist.DrawCell(6, 2, gDC)
                sender.stop()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Timer1_Tick", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same single flash as Timer1_Tick, for the yield cell (7, 2).
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Try
            If oGridlist.BackColorMatrix(7, 2) = Color.Black Then
                oGridlist.BackColorMatrix(7, 2) = m_FlashColor
                oGridlist.DrawCell(7, 2, gDC)
            Else
                oGridlist.BackColorMatrix(7, 2) = Color.Black
                oGridlist.DrawCell(7, 2, gDC)
                sender.stop()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Timer2_Tick", ex.Message)
        End Try
    End Sub
#End Region

#Region "ComboBox ใส่ Symbol"

    ''' <summary>
    ''' Enter submits the typed symbol when autocomplete is on, unless SelectedValueChanged has
    ''' already submitted it. Blank text, the prompt "ENTER" or an unknown symbol resets the box to
    ''' the prompt and clears the grids; a known symbol goes to SymbolList, which starts the fetch.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        Try

            If e.KeyCode = Keys.Enter Then
                If AutoComplete = True AndAlso bKeyDown = False Then
                    bMouseWheel = False
                    Dim text As String = ""
                    text = ComboBox_AutoComplete.Text.ToUpper.Trim
                    If text = "" OrElse text = "ENTER" OrElse CheckInAutoComplete(text) = False Then
                        ' Goes through the SymbolList setter, so while a request is pending,
                        ' m_SymbolList keeps its old value.
                        SymbolList = ""
                        ComboBox_AutoComplete.Text = "Enter"
                        ComboBox_AutoComplete.Visible = True
                        ComboBox_AutoComplete.Focus()
                        btnView246.Visible = False
                        ClearGridlist()
                        PictureBox1.Refresh()
                    Else
                        SymbolList = text
                    End If
                End If
            End If
            bKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_KeyDown", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the headline, figures, counts and timestamp, restores the calendar-year headers and
    ''' "Forecast AVG", and hides the marker. It does not repaint; callers refresh afterwards.
    ''' </summary>
    Private Sub ClearGridlist()
        Try
            btnForecast.Text = "Forecast AVG"
            oGridlist.TextMatrix(1, 1) = ""
            oGridlist.TextMatrix(2, 3) = "YEAR " & Now.Year
            oGridlist.TextMatrix(2, 4) = "YEAR " & Now.Year - 1
            For i = 3 To 7
                For K = 2 To 4
                    oGridlist.TextMatrix(i, K) = ""
                Next
            Next

            oGridlist2.TextMatrix(1, 3) = ""
            oGridlist2.TextMatrix(1, 5) = ""
            oGridlist2.TextMatrix(2, 2) = ""
            bVertices = True

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridlist", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Character 13 is Enter. The submit path matches KeyDown but has no bKeyDown check, so one
    ''' Enter can pass through both handlers; the second one sets the same SymbolList, which the
    ''' setter ignores.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                If AutoComplete = True Then
                    bMouseWheel = False

                    Dim text As String = ""
                    text = ComboBox_AutoComplete.Text.ToUpper.Trim
                    If text = "" OrElse text = "ENTER" OrElse CheckInAutoComplete(text) = False Then
                        SymbolList = ""
                        ComboBox_AutoComplete.Text = "Enter"
                        ComboBox_AutoComplete.Visible = True
                        ComboBox_AutoComplete.Focus()
                        btnView246.Visible = False
                        ClearGridlist()
                        PictureBox1.Refresh()
                    Else
                        SymbolList = text
                    End If

                End If
            End If
            bKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_KeyPress", ex.Message)
        End Try

    End Sub

    Private Sub ComboBox_AutoComplete_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseClick
        RaiseEvent Active()
    End Sub

    ''' <summary>
    ''' Drag starts only with a symbol set and no request pending. "Enter" is the prompt text, not a
    ''' symbol.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseDown
        Try
            If Not oGridlist Is Nothing Then

                If bGetWs = True Then
                    If Not m_SymbolList = "" AndAlso Not m_SymbolList = "Enter" Then
                        RaiseEvent Drag(m_SymbolList, m_NorMalColor)
                    End If
                End If
            End If
            RaiseEvent Active()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_MouseDown ", ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        Try
            ' The wheel counts as a real choice only while the list is dropped down. Scrolling a
            ' closed box sets bMouseWheel, so the resulting selection change is not submitted.
            If ComboBox_AutoComplete.DroppedDown = True And ComboBox_AutoComplete.Visible = True Then
                bMouseWheel = False
            Else
                bMouseWheel = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_MouseWheel", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Submits a dropdown choice at once and sets bKeyDown so the Enter KeyDown that follows is
    ''' ignored. Nothing happens when the text equals column 1 of the main grid at Row, when
    ''' autocomplete is off, or after a wheel scroll.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Try
            If oGridlist.TextMatrix(Row, 1) = ComboBox_AutoComplete.Text Then Exit Sub
            If m_AutoComplete = True AndAlso bMouseWheel = False Then


                bKeyDown = True
                Dim text As String = ""
                text = ComboBox_AutoComplete.Text.ToUpper.Trim
                If text = "" OrElse text = "ENTER" OrElse CheckInAutoComplete(text) = False Then

                    SymbolList = ""
                    ComboBox_AutoComplete.Text = "Enter"
                    ComboBox_AutoComplete.Visible = True
                    ComboBox_AutoComplete.Focus()
                    btnView246.Visible = False
                    ClearGridlist()
                    PictureBox1.Refresh()
                Else

                    SymbolList = text

                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_SelectedValueChanged", ex.Message)

        End Try

    End Sub
#End Region

#Region "Click_Button"

    ''' <summary>
    ''' With a symbol, the host is asked to open the forecast for the combo text. Without one, the
    ''' box is moved onto cell (2, 1) and focused for input.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForecast.Click
        Try
            If Not SymbolList = "" Then

                RaiseEvent OpenForecast(ComboBox_AutoComplete.Text)
            Else
                Dim xNewsLeft As Long, yNewsTop As Long
                xNewsLeft = 0
                yNewsTop = 0
                xNewsLeft = oGridlist.GetCellLeft(2, 1)
                yNewsTop = oGridlist.GetCellTop(2, 1)
                ComboBox_AutoComplete.Left = xNewsLeft
                ComboBox_AutoComplete.Top = yNewsTop
                ComboBox_AutoComplete.Width = oGridlist.ColumnWidth(1)
                ComboBox_AutoComplete.Height = oGridlist.RowHeight
                ComboBox_AutoComplete.Focus()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Button1_Click", ex.Message)
        End Try

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView246.Click
        Try
            If Not SymbolList = "" Then

                ' Raised only when a symbol is set, with the combo text as the symbol.
                RaiseEvent OpenForm246(ComboBox_AutoComplete.Text)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Button2_Click", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a pool thread. That is why GetWebSerVice uses the Invoke-aware helpers to disable
    ''' controls.
    ''' </summary>
    Private Sub BgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgWorker.DoWork
        Try
            GetWebSerVice()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub BgWorker_DoWork", ex.Message)
        End Try
    End Sub


#End Region

#Region "Mouse Column"

    ''' <summary>
    ''' The host is first told to hide its column text (False). Leaving the headline row resets the
    ''' cursor and redraws that cell in BgColor; other rows only reset the cursor.
    ''' </summary>
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Dim bHand As Boolean
        Try
            RaiseEvent MouseLeaveColumn(False)
            bHand = False
            If Row = 1 Then
                bHand = True

            Else
                PictureBox1.Cursor = Cursors.Default
            End If

            If bHand = True Then
                GetDC()
                PictureBox1.Cursor = Cursors.Default
                oGridlist.BackColorMatrix(Row, Col) = m_BgColor
                oGridlist.DrawCell(Row, Col, gDC)

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Non-empty text that is not a number, such as labels, headers and the headline, goes to the
    ''' host through MouseOverColumn; figures do not. Over a headline row that has a title, the
    ''' cursor becomes a hand and the cell is redrawn in BgColor, matching the row that raises
    ''' DoubleClickColumn on double-click.
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Dim bHand As Boolean
        Try
            bHand = False
            If oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)


            If Row = 1 Then
                If oGridlist.TextMatrix(Row, 1) <> "" Then
                    bHand = True
                End If
            Else
                PictureBox1.Cursor = Cursors.Default
            End If

            If bHand = True Then
                GetDC()
                PictureBox1.Cursor = Cursors.Hand
                oGridlist.BackColorMatrix(Row, Col) = m_BgColor
                oGridlist.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Raises Active only when the control itself has focus.
    ''' </summary>
    Private Sub btnForecast_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnForecast.MouseClick
        If Me.Focused Then
            RaiseEvent Active()
        End If
    End Sub

    Private Sub btnView246_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnView246.MouseClick
        If Me.Focused Then
            RaiseEvent Active()
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Decodes the headline text from field 26 of a reply.
    ''' </summary>
    Private oEncryptDecrypt As New EncryptCharacter
#Region "Test App."

    Private strautocp() As String
    ''' <summary>
    ''' One parser shared by every DataIn call; after each call it holds the fields of the last
    ''' message.
    ''' </summary>
    Private oMsg As New Message

    ''' <summary>
    ''' Sample feeds for DataIn. LE messages start with "LE," and separate fields with ";", while NH
    ''' messages start with "NH," and use "#". They have an effect only after a reply has filled
    ''' strTemp and when the symbol matches.
    ''' </summary>
    Public Sub LE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,PTT;0.67;27515;0.71;0.67;1500;15:49:28;1896;.690;.680;-.01;-1.471;.031;1802;25.11;109576;0;7849.2;S;13126;13889;908;953;;100;S;1.11;0.25;")
    End Sub

    Public Sub NH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("NH,PTT#Test By Welbetia#10/06/09 12.29#2050860#0200#4700;4708;0;0;0##T#F#0#0#Y")
    End Sub

    ''' <summary>
    ''' The two LE samples differ only in their first value after the symbol.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DataIn("LE,PTT;233;2800000;115;112.5;10;12:30:00;308950;101;90;1;2.5;10;1;0.99;99;99;999;B;500;1000;100;50")
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DataIn("LE,PTT;235;2800000;115;112.5;10;12:30:00;308950;101;90;1;2.5;10;1;0.99;99;99;999;B;500;1000;100;50")
    End Sub
#End Region

End Class
