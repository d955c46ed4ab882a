''' <summary>
''' A user control that shows warrants side by side in a grid painted onto PictureBox1. Row labels
''' sit in grid column 1, and each warrant of the active page fills one column from 2 onward, across
''' 25 fixed rows. Pages of Warrant objects live in oPages; the grid is shared by all pages, so
''' switching pages redraws it from the stored objects. Symbols arrive through LoadSymbolList, the
''' autocomplete editor or a drag onto a column, and one of two web service proxies resolves them;
''' the asynchronous replies fill the Warrant objects and call Calculate_Bt, while feed messages
''' passed to DataIn update matching warrants. FlagGetWs is False while a request is outstanding;
''' during that time feed input, editing and page switches are held back, and the reply handlers
''' reset it in their Finally blocks.
''' </summary>
Public Class wcWarrant
    ''' <summary>
    ''' Proxy for single-symbol requests (editor, drag, trading-day change). Its reply handler
    ''' writes into oPages.ActiveWarrant, so the active warrant has to stay put until the reply
    ''' arrives; the FlagGetWs checks in the input handlers keep it there.
    ''' </summary>
    Public WithEvents WebService As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Proxy for the whole-page request sent by LoadWebService; its reply carries one '|'-separated
    ''' segment per column of the active page, in column order.
    ''' </summary>
    Public WithEvents WebServiceStart As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Grid engine that holds text, colours and alignment per (row, column) cell and paints onto
    ''' PictureBox1 once LoadControl hands it the picture box. Column 1 carries the row labels, and
    ''' warrant columns start at 2.
    ''' </summary>
    Public WithEvents gridlist As New TorneRel.Libraries.StockGridView.StockGridList
    ''' <summary>
    ''' Set at the end of LoadControl, even when building the grid failed; until then the property
    ''' setters only store their values and leave the grid alone.
    ''' </summary>
    Dim Loaded As Boolean
    ''' <summary>
    ''' Graphics for PictureBox1, used to measure sample text in SetMinColumnWidth; GetDC replaces
    ''' it whenever the window handle or size may have changed.
    ''' </summary>
    Public gDC As Graphics
    ''' <summary>
    ''' True when no web request is outstanding. Each request sender sets it False before calling a
    ''' proxy, and each reply handler sets it back in Finally. DataIn, the mouse handlers,
    ''' OnSpaceBar, GetWebService, GetDividend and SetPageIndex all test it.
    ''' </summary>
    Public FlagGetWs As Boolean = True
    ''' <summary>The page asked for by SetPageIndex while a request was outstanding, or -1.</summary>
    Dim PendingPage As Integer = -1
    ''' <summary>
    ''' Set by the list-selection handler after it has already submitted a symbol, so the Enter key
    ''' that follows the pick does not make the KeyDown handler submit the same symbol again.
    ''' </summary>
    Dim FlagKeyDown As Boolean
    ''' <summary>
    ''' Date text that DataIn parses with CDate and puts in front of each feed time. It must parse
    ''' in the current culture; otherwise the conversion throws and the whole message is dropped
    ''' through the catch.
    ''' </summary>
    Public CurrentDate As String
    ''' <summary>
    ''' Pixel width of TextColumn1 in the current font; ResizePictureBox gives column 1 exactly this
    ''' width.
    ''' </summary>
    Dim MinWidthColumn1 As Long
    Dim TextColumn1 As String
    ''' <summary>
    ''' Pixel width of TextColumn2 in the current font; ResizePictureBox never makes a warrant
    ''' column narrower than this.
    ''' </summary>
    Dim MinWidthColumn2 As Long
    Dim TextColumn2 As String
    Dim strAutoCP() As String
    ''' <summary>
    ''' All pages. Each page is a list of Warrant objects, one per grid column, and ActivePage and
    ''' ActiveWarrant choose which one grid actions and web replies act on.
    ''' </summary>
    Public oPages As New PagesCollection
    ''' <summary>
    ''' True when the wheel turned while the autocomplete list was closed, so SelectedValueChanged
    ''' ignores a selection change that scrolling produced.
    ''' </summary>
    Dim FlagMouseWheel As Boolean
    ''' <summary>
    ''' Symbols and underlying symbols met in web replies, each added once; ClearAllGridList and
    ''' ClearListOfSymbol empty it.
    ''' </summary>
    Public ListOfSymbols As New List(Of String)

#Region "EventVariable"
    Public Event Activated()
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Raised on a double click over a filled symbol column; Row and Col are grid coordinates, so
    ''' Col 2 is the first warrant.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    ''' <summary>
    ''' Reports one stored setting of a warrant slot to the host. Page is the page index, Col the
    ''' zero-based warrant index (grid column minus 2), and Name is one of "SymbolList", "Dividend",
    ''' "Riskfreerate" or "Tradingday".
    ''' </summary>
    Public Event ItemChanged(ByVal Page As Integer, ByVal Col As Single, ByVal Name As String, ByVal Value As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' StartGetWS and LoadComplete bracket every web request. LoadComplete is raised from the reply
    ''' handlers' Finally blocks, so it also follows a reply that failed to parse.
    ''' </summary>
    Public Event StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
#End Region

#Region "PropertyColorControl"
    Dim m_GridColor As System.Drawing.Color = Color.DimGray
    Dim m_FontName As String = "TAHOMA"
    Dim m_FontSize As Integer = 10
    Dim m_BgColor As System.Drawing.Color = Color.Black
    Dim m_AutoComplete As Boolean = True
    Dim m_TotalPage As Single
    Dim m_SymbolList() As String = Nothing
    Dim m_Dividend() As String = Nothing
    Dim m_RiskFreeRate() As String = Nothing
    Dim m_Trading() As String = Nothing
    Dim m_CurPage As Single
    Dim m_KeyAuth As String = "KEYAUTH_PLACEHOLDER"
    Dim m_URL As String
    Dim m_FloorColor As System.Drawing.Color = Color.Fuchsia
    Dim m_CeilingColor As System.Drawing.Color = Color.Aqua
    Dim m_UpColor As System.Drawing.Color = Color.Green
    Dim m_DownColor As System.Drawing.Color = Color.Red
    Dim m_NoChgColor As System.Drawing.Color = Color.Yellow
    Dim m_DateTimeColor As System.Drawing.Color = Color.White
    Dim m_Flash As Boolean = True
    Dim m_NormalColor As System.Drawing.Color = Color.White
    Dim m_PrevColor As System.Drawing.Color = Color.Gold
    Dim m_VolumeColor As System.Drawing.Color = Color.ForestGreen
    Dim m_FlashColor As System.Drawing.Color = Color.LightGray
    Dim m_HeaderBgColor As System.Drawing.Color = Color.Blue
    Dim m_SubHeaderBgColor As System.Drawing.Color = Color.DimGray
    Dim m_FontHeaderColor As System.Drawing.Color = Color.White
    Dim _Dividend As String
    Dim _RiskFreeRate As String
    Dim _Trading As String
    Dim m_DisplayVolume As Boolean = True
    Dim strSymbolList As String = ""
    Dim m_TextBoxBgColor As System.Drawing.Color
    Dim m_TextBoxForeColor As System.Drawing.Color
    Dim m_ComboBoxBgColor As System.Drawing.Color
    Dim m_ComboBoxForeColor As System.Drawing.Color
    ''' <summary>
    ''' Holds the construction time converted to text in the current culture's format until the host
    ''' sets DateNow.
    ''' </summary>
    Dim _DateNow As String = Now
    ''' <summary>
    ''' Pairs of "page;slot" for symbols that LoadSymbolList rejected, separated by '|'; the batch
    ''' reply handler turns each pair into blank ItemChanged events and then clears the list.
    ''' </summary>
    Dim arrRemoveSymbol As String = Nothing
    Dim FlagRemove As Boolean = False
    ''' <summary>
    ''' Packed request text built by LoadSymbolList: one "symbol;trading;dividend" entry per slot,
    ''' separated by '|'.
    ''' </summary>
    Dim WarrantSymbol As String = ""
    Dim oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    Dim oEncryptDecrypt As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter
#End Region

    Public Property ComboBoxBgColor() As System.Drawing.Color
        Get
            Return m_ComboBoxBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The colour setters share one pattern: they store only on a real change, and they
            ' touch the grid only after LoadControl, since before then the grid has no rows to
            ' paint.
            If m_ComboBoxBgColor <> value Then
                m_ComboBoxBgColor = value
                If Loaded = True Then
                    SetComboBoxColor()
                End If
            End If
        End Set
    End Property

    Public Property ComboBoxForeColor() As System.Drawing.Color
        Get
            Return m_ComboBoxForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_ComboBoxForeColor <> value Then
                m_ComboBoxForeColor = value
                If Loaded = True Then
                    SetComboBoxColor()
                End If
            End If
        End Set
    End Property

    Public Property TextBoxBgColor() As System.Drawing.Color
        Get
            Return m_TextBoxBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_TextBoxBgColor <> value Then
                m_TextBoxBgColor = value
                If Loaded = True Then
                    SetTextBoxColor()
                End If
            End If
        End Set
    End Property

    Public Property TextBoxForeColor() As System.Drawing.Color
        Get
            Return m_TextBoxForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_TextBoxForeColor <> value Then
                m_TextBoxForeColor = value
                If Loaded = True Then
                    SetTextBoxColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the drawing surface so the host can reach PictureBox1 directly, for example to
    ''' handle drag and drop on it.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' Serves as the drop channel: a non-empty value makes the next grid mouse-over load that
    ''' symbol into the column under the pointer through GetWsFromDragSymbol, which then empties it.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return strSymbolList
        End Get
        Set(ByVal strValue As String)
            strSymbolList = strValue
            If Loaded Then
                strSymbolList = strValue
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If Loaded = True Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property SubHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SubHeaderBgColor <> value Then
                m_SubHeaderBgColor = value
                If Loaded = True Then
                    SetSubHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept in mdlMain instead of on this instance, so every user of that module field sees the
    ''' same setting.
    ''' </summary>
    Public Property booBudistDate() As Boolean
        Get
            Return mdlMain._booBudistDate
        End Get
        Set(ByVal value As Boolean)
            mdlMain._booBudistDate = value
        End Set
    End Property

    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If Loaded = True Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Public Property DateNow() As String
        Get
            Return _DateNow
        End Get
        Set(ByVal Value As String)
            _DateNow = Value
        End Set
    End Property

    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            ' When the flag changes after loading, the volume rows are refreshed through each
            ' warrant's RefreshVolume.
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
                If Loaded = True Then
                    For Each Page As ListOfWarrant In oPages.ListOfWarrants
                        For Each w As Warrant In Page.Warrants
                            ' Every page is walked, but only warrants whose page is the active one
                            ' are refreshed, because only that page is on the grid; the others
                            ' pick the setting up when they are drawn later.
                            If oPages.ListOfWarrants.IndexOf(oPages.ActivePage) = oPages.ListOfWarrants.IndexOf(Page) Then
                                w.RefreshVolume(Me)
                            End If
                        Next
                    Next
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FlashColor() As System.Drawing.Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FlashColor <> value Then
                ' Only stored; nothing here repaints, so a new flash colour shows only where other
                ' code reads m_FlashColor.
                m_FlashColor = value
            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If Loaded = True Then
                    For I As Integer = 0 To oPages.ActivePage.Warrants.Count - 1
                        SetVolumeColor(I + 2)
                    Next
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal Value As Boolean)
            m_Flash = Value
        End Set
    End Property

    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If Loaded = True Then
                    For I As Integer = 0 To oPages.ActivePage.Warrants.Count - 1
                        SetDatetimeColor(I + 2)
                    Next
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If Loaded = True Then
                    For I As Integer = 0 To oPages.ActivePage.Warrants.Count - 1
                        ' SetFontColor picks between the up, down and no-change colours for each
                        ' cell, so a change to any of the three goes through it.
                        SetFontColor(I + 2)
                    Next
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If Loaded = True Then
                    For I As Integer = 0 To oPages.ActivePage.Warrants.Count - 1
                        SetFontColor(I + 2)
                    Next
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If Loaded = True Then
                    For col As Integer = 0 To oPages.ActivePage.Warrants.Count - 1
                        SetFontColor(col + 2)
                    Next
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property PrevColor() As System.Drawing.Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_PrevColor <> value Then
                m_PrevColor = value
                If Loaded = True Then
                    For I As Integer = 0 To oPages.ActivePage.Warrants.Count - 1
                        ' Recolours row 3 for each warrant column of the active page.
                        SetPrevColor(I + 2)
                    Next
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As System.Drawing.Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NormalColor <> value Then
                m_NormalColor = value
                If Loaded Then
                    For I As Integer = 0 To oPages.ActivePage.Warrants.Count - 1
                        ' Recolours rows 8, 9 and 11 to 20 for each warrant column, as laid out in
                        ' SetNormalColor.
                        SetNormalColor(I + 2)
                    Next
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FloorColor <> value Then
                m_FloorColor = value
                If Loaded = True Then
                    ' The floor and ceiling colours are chosen inside SetFontColor, so
                    ' SetColorWarrant reapplies every colour group for all columns, not only the
                    ' limit cells.
                    SetColorWarrant()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If Loaded = True Then
                    SetColorWarrant()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Untyped, so the value arrives as Object; assigning it to both proxies keeps single and batch
    ''' requests on the same endpoint.
    ''' </summary>
    Public Property URL()
        Get
            Return m_URL
        End Get
        Set(ByVal value)
            m_URL = value
            WebService.Url = m_URL
            WebServiceStart.Url = m_URL
        End Set
    End Property

    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ' Proxy, timeout, keep-alive, SOAP and HTTP version settings all go to both proxies,
            ' so the two request paths behave alike.
            Me.WebService.Proxy = value
            Me.WebServiceStart.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If WebService IsNot Nothing Then WebService.Timeout = value
            If WebServiceStart IsNot Nothing Then WebServiceStart.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If WebService IsNot Nothing Then WebService.MyKeepAlive = value
            If WebServiceStart IsNot Nothing Then WebServiceStart.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If WebService IsNot Nothing Then WebService.SoapVersion = value
            If WebServiceStart IsNot Nothing Then WebServiceStart.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If WebService IsNot Nothing Then WebService.MyHttpVersion = value
            If WebServiceStart IsNot Nothing Then WebServiceStart.MyHttpVersion = value
        End Set
    End Property

    Public Sub LoadSymbolList(ByVal _SymbolList As String, ByVal _Trding As String, ByVal _Dividend As String, ByVal _RiskFreeRate As String, ByVal _IdxPage As Integer)
        Try
            ' A symbol list made only of ';' separators counts as empty and changes nothing; so
            ' does any call made while a request is outstanding.
            Dim SymbolListSetting As String = Replace(_SymbolList, ";", "")
            Dim arrSymbol() As String
            Dim arrDividend() As String
            Dim arrRiskFreeRate() As String
            Dim arrTrading() As String
            ' This local is separate from the field of the same name that the SymbolList property
            ' and the drag handling use.
            Dim strSymbolList As String = ""
            If FlagGetWs = True AndAlso SymbolListSetting <> "" Then
                arrSymbol = Split(_SymbolList, ";")
                arrTrading = Split(_Trding, ";")
                arrDividend = Split(_Dividend, ";")
                arrRiskFreeRate = Split(_RiskFreeRate, ";")
                ' Throws for an index outside the page list; the catch logs the error and nothing
                ' is filled.
                oPages.ActivePage = oPages.ListOfWarrants(_IdxPage)
                ' The other three lists need at least as many entries as the symbol list, and the
                ' page needs at least as many warrants. A shorter one throws IndexOutOfRange,
                ' which the catch logs, leaving the page partly filled and no request sent.
                For I As Integer = 0 To arrSymbol.Length - 1
                    If CheckInAutoComplete(arrSymbol(I)) Then
                        oPages.ActivePage.Warrants(I).Share = arrSymbol(I)
                        oPages.ActivePage.Warrants(I).Trading = arrTrading(I)
                        oPages.ActivePage.Warrants(I).DividentYield = arrDividend(I)
                        oPages.ActivePage.Warrants(I).RiskFreeRate = arrRiskFreeRate(I)
                        ' A kept slot adds "symbol;trading;dividend|"; the risk-free rate is
                        ' stored on the warrant but not put into the request.
                        strSymbolList = strSymbolList & arrSymbol(I) & ";" & arrTrading(I) & ";" & arrDividend(I) & "|"
                    ElseIf CheckInAutoComplete(arrSymbol(I)) = False And arrSymbol(I) <> "" Then
                        oPages.ActivePage.Warrants(I).Share = ""
                        oPages.ActivePage.Warrants(I).Trading = ""
                        oPages.ActivePage.Warrants(I).DividentYield = ""
                        oPages.ActivePage.Warrants(I).RiskFreeRate = ""
                        strSymbolList = strSymbolList & ";" & ";" & "|"
                        FlagRemove = True
                        ' Adds a separator when an earlier call left the list with its trailing
                        ' '|' trimmed, so pairs from several calls stay '|'-separated.
                        If arrRemoveSymbol <> "" AndAlso Not arrRemoveSymbol.EndsWith("|") Then arrRemoveSymbol = arrRemoveSymbol & "|"
                        arrRemoveSymbol = arrRemoveSymbol & oPages.ListOfWarrants.IndexOf(oPages.ActivePage) & ";" & I & "|"
                    Else
                        oPages.ActivePage.Warrants(I).Share = ""
                        oPages.ActivePage.Warrants(I).Trading = ""
                        oPages.ActivePage.Warrants(I).DividentYield = ""
                        oPages.ActivePage.Warrants(I).RiskFreeRate = ""
                        strSymbolList = strSymbolList & ";" & ";" & "|"
                    End If
                Next

                If strSymbolList <> "" Then
                    ' Mid drops the trailing '|'. Example: symbols "A;;B" on page 0 with only A
                    ' known give "A;t;d|;;|;;" and, after the next trim, arrRemoveSymbol "0;2".
                    strSymbolList = Mid(strSymbolList, 1, strSymbolList.Length - 1)
                End If

                WarrantSymbol = strSymbolList
                If arrRemoveSymbol <> "" Then
                    arrRemoveSymbol = Mid(arrRemoveSymbol, 1, arrRemoveSymbol.Length - 1)
                End If
                ' Before LoadControl the request is deferred; LoadControl sends it once
                ' WarrantSymbol holds anything besides ';'.
                If Loaded = True Then
                    LoadWebService()
                End If
            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the packed page list through WebServiceStart. FlagGetWs goes False first, so feed data
    ''' and edits wait until WebServiceStart_ReturnValueCompleted resets it. The reply is applied to
    ''' whichever page is active when it arrives, which is why SetPageIndex defers page switches in
    ''' the meantime.
    ''' </summary>
    Private Sub LoadWebService()
        Try
            FlagGetWs = False
            RaiseEvent StartGetWS("", "")
            WebServiceStart.ReturnValueAsync(Keyauth, "032", WarrantSymbol)
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If Loaded = True Then
                    ' The minimum widths are measured again before resizing, because
                    ' ResizePictureBox sizes the columns from them; the same order holds in
                    ' FontSize.
                    SetFontName()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize <> value Then
                m_FontSize = value
                If Loaded = True Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If m_AutoComplete <> value Then
                m_AutoComplete = value
                If Loaded = True Then
                    ' Switches the editor between drop-down suggestion mode and plain text entry;
                    ' this also decides whether KeyDown or KeyPress handles Enter.
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property

    Public Property GridColor()
        Get
            Return m_GridColor
        End Get
        Set(ByVal value)
            ' The untyped value is cast for the comparison and stored as it is.
            If m_GridColor <> CType(value, System.Drawing.Color) Then
                m_GridColor = value
                If Loaded = True Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If Loaded = True Then
                    SetBgcolor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property Keyauth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            ' Sent as the first argument of every request on both proxies.
            m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' Any earlier Graphics is disposed before a new one is taken from PictureBox1's handle, so
    ''' repeated calls on resize and reply handling don't pile up device contexts.
    ''' </summary>
    Private Sub GetDC()
        Try
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = Graphics.FromHwnd(PictureBox1.Handle)
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Measures the two sample strings from SetArrTextColumn in the current font. Assigning the
    ''' Single widths to Long rounds them to whole pixels. If gDC has not been created yet, the call
    ''' throws and is logged, leaving the previous widths.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim myFont As New Font(m_FontName, m_FontSize)
            Dim sizz As SizeF = gDC.MeasureString(TextColumn1, myFont)
            MinWidthColumn1 = sizz.Width
            Dim sizz2 As SizeF = gDC.MeasureString(TextColumn2, myFont)
            MinWidthColumn2 = sizz2.Width
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets code outside the control report errors through its SendErrorMsg event;
    ''' SendErrorMsgToMainApp does the same.
    ''' </summary>
    Public Sub SendErrorToMain(ByVal Location As String, ByVal Excention As String)
        RaiseEvent SendErrorMsg(Location, Excention)
    End Sub

    ''' <summary>
    ''' Besides the grid and picture box backgrounds, resets the per-cell background of rows 4
    ''' (Last) and 6 (Last Stk Price) for each column of the active page.
    ''' </summary>
    Public Sub SetBgcolor()
        Try
            'set background 
            gridlist.BackColor = m_BgColor

            PictureBox1.BackColor = m_BgColor
            'set backcolor row matix
            For I As Integer = 2 To oPages.ActivePage.Warrants.Count + 1
                gridlist.BackColorMatrix(4, I) = m_BgColor
                gridlist.BackColorMatrix(6, I) = m_BgColor
            Next
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    Public Sub SetFontSize()
        Try
            ' The editor overlays grid cells, so its font follows the grid's; SetFontName does the
            ' same.
            ComboBox_AutoComplete.Font = New Font(m_FontName, m_FontSize)
            gridlist.FontSize = m_FontSize
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    Public Sub SetFontName()
        Try
            ComboBox_AutoComplete.Font = New Font(m_FontName, m_FontSize)
            gridlist.FontName = m_FontName
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    Public Sub SetGridColor()
        Try
            ' Turning the border on is part of applying the colour, so a colour change always
            ' leaves the border visible.
            gridlist.Border = True
            gridlist.BorderColor = m_GridColor
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The field carries Handles clauses, so by WithEvents rules assigning a new ComboBox moves the
    ''' editor handlers to it.
    ''' </summary>
    Public Property Combobox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal value As ComboBox)
            ComboBox_AutoComplete = value
        End Set
    End Property


    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete = True Then
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ' With Simple style and no suggestions, Enter is handled by
                ' ComboBox_AutoComplete_KeyPress instead of KeyDown.
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds Page pages of Col warrants each, numbering Column 2 to Col + 1 to match the grid
    ''' columns, and makes page 0 active. It has to run before LoadControl, which sizes the grid
    ''' from the active page's warrant count. With Page = 0, reading ListOfWarrants(0) throws and is
    ''' logged.
    ''' </summary>
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Col As Integer)

        Try
            Dim _Page As ListOfWarrant
            Dim _Warrant As Warrant
            For I As Integer = 1 To Page
                _Page = New ListOfWarrant
                For J As Integer = 1 To Col
                    _Warrant = New Warrant
                    _Warrant.Column = J + 1
                    _Page.Warrants.Add(_Warrant)
                Next
                oPages.ListOfWarrants.Add(_Page)
            Next

            oPages.ActivePage = oPages.ListOfWarrants(0)

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Appends a page with as many warrants as the active page, so every page keeps the same width
    ''' that SetEnterHeader and ClearListOfSymbol assume; the new page is not activated.
    ''' </summary>
    Public Sub AddPage()
        Dim _Page As New ListOfWarrant
        Dim _Warrant As Warrant
        Try
            For J As Integer = 1 To oPages.ActivePage.Warrants.Count
                _Warrant = New Warrant
                _Warrant.Column = J + 1
                _Page.Warrants.Add(_Warrant)
            Next
            oPages.ListOfWarrants.Add(_Page)
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub RemovePage(ByVal Index As Integer)
        Try
            ' An index outside the list throws, and the catch logs it; ActivePage is not touched
            ' here.
            oPages.ListOfWarrants.RemoveAt(Index)
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Covers rows 8 and 9 and rows 11 to 20; row 10 is left to SetDatetimeColor.
    ''' </summary>
    Public Sub SetNormalColor(ByVal Col As Integer)
        Try
            gridlist.ForeColorMatrix(8, Col) = m_NormalColor
            gridlist.ForeColorMatrix(9, Col) = m_NormalColor
            gridlist.ForeColorMatrix(11, Col) = m_NormalColor
            gridlist.ForeColorMatrix(12, Col) = m_NormalColor
            gridlist.ForeColorMatrix(13, Col) = m_NormalColor
            gridlist.ForeColorMatrix(14, Col) = m_NormalColor
            gridlist.ForeColorMatrix(15, Col) = m_NormalColor
            gridlist.ForeColorMatrix(16, Col) = m_NormalColor
            gridlist.ForeColorMatrix(17, Col) = m_NormalColor
            gridlist.ForeColorMatrix(18, Col) = m_NormalColor
            gridlist.ForeColorMatrix(19, Col) = m_NormalColor
            gridlist.ForeColorMatrix(20, Col) = m_NormalColor
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub SetDatetimeColor(ByVal Col As Integer)
        Try
            ' Rows 2 (Last Updated), 7 (Expiration Date) and 10 (Period).
            gridlist.ForeColorMatrix(2, Col) = m_DateTimeColor
            gridlist.ForeColorMatrix(7, Col) = m_DateTimeColor
            gridlist.ForeColorMatrix(10, Col) = m_DateTimeColor
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub SetPrevColor(ByVal Col As Integer)
        Try
            gridlist.ForeColorMatrix(3, Col) = m_PrevColor
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub SetVolumeColor(ByVal Col As Integer)
        Try
            ' Rows 21 (Turnover) and 22 (No.Warrant).
            gridlist.ForeColorMatrix(21, Col) = m_VolumeColor
            gridlist.ForeColorMatrix(22, Col) = m_VolumeColor
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Colours the price-driven cells of one grid column from the active page's warrant at index
    ''' Col - 2: row 4 by limits and change, row 1 copied from row 4, row 5 by percent change, row 6
    ''' by stock limits and change, and rows 23 to 25 by sign.
    ''' </summary>
    Public Sub SetFontColor(ByVal Col As Integer)
        Dim tmpData As String = "0.00"
        Try
            ' Empty columns and the "Enter" placeholder keep their colours; Warrants(Col - 2) is
            ' read only for filled columns.
            If gridlist.TextMatrix(1, Col) = "" Then Exit Sub
            If gridlist.TextMatrix(1, Col) = "Enter" Then Exit Sub

            '-----------------color for last----------------
            tmpData = gridlist.TextMatrix(4, Col)
            ' Blank text is treated as 0.00 so CDbl does not throw, which gives a blank last price
            ' the no-change colour.
            If tmpData = "" Then tmpData = "0.00"

            ' Order of tests: a zero last price, then the ceiling, then the floor, then a zero
            ' Prev, then the sign of Chg. Example: last 0.55, Ceiling 0.70, Floor 0.30, Prev 0.50
            ' and Chg 0.05 fall through to GetCompareColor, which returns the up colour.
            If CDbl(tmpData) = 0 Then
                gridlist.ForeColorMatrix(4, Col) = m_NoChgColor
            ElseIf CDbl(tmpData) = oPages.ActivePage.Warrants(Col - 2).Ceiling Then
                gridlist.ForeColorMatrix(4, Col) = m_CeilingColor
            ElseIf CDbl(tmpData) = oPages.ActivePage.Warrants(Col - 2).Floor Then
                gridlist.ForeColorMatrix(4, Col) = m_FloorColor

            ElseIf IsNumeric(oPages.ActivePage.Warrants(Col - 2).Prev) = True Then
                If CDbl(oPages.ActivePage.Warrants(Col - 2).Prev) = 0 Then
                    gridlist.ForeColorMatrix(4, Col) = m_NoChgColor
                Else
                    gridlist.ForeColorMatrix(4, Col) = GetCompareColor(0, oPages.ActivePage.Warrants(Col - 2).Chg)
                End If
            Else
                gridlist.ForeColorMatrix(4, Col) = GetCompareColor(0, oPages.ActivePage.Warrants(Col - 2).Chg)
            End If

            '-------------color for %Chg-----------------------
            gridlist.ForeColorMatrix(5, Col) = GetCompareColor(0, oPages.ActivePage.Warrants(Col - 2).PerCentChange)

            ' The symbol in row 1 takes the same colour as the last price.
            gridlist.ForeColorMatrix(1, Col) = gridlist.ForeColorMatrix(4, Col)
            '-- color of stkprice
            tmpData = gridlist.TextMatrix(6, Col)
            If tmpData = "" Then tmpData = "0.00"

            ' The stock price is matched against StkCeiling and StkFloor first; otherwise its
            ' colour follows the sign of StkChg.
            If CDbl(tmpData) = oPages.ActivePage.Warrants(Col - 2).StkCeiling Then
                gridlist.ForeColorMatrix(6, Col) = m_CeilingColor
            ElseIf CDbl(tmpData) = oPages.ActivePage.Warrants(Col - 2).StkFloor Then
                gridlist.ForeColorMatrix(6, Col) = m_FloorColor
            Else
                gridlist.ForeColorMatrix(6, Col) = GetCompareColor(0, oPages.ActivePage.Warrants(Col - 2).StkChg)
            End If
            '-- color of Dmt.
            gridlist.ForeColorMatrix(23, Col) = GetCompareColor(0, FormatNumber(oPages.ActivePage.Warrants(Col - 2).DiscountPremium, 2, True))

            '-- color of In/Out money.
            gridlist.ForeColorMatrix(25, Col) = GetCompareColor(0, Format(CDbl(oPages.ActivePage.Warrants(Col - 2).InOutMoney), "0.00"))

            ' Row 24 is coloured from PerDiscountPremium rounded to two places, just as row 23 is
            ' from DiscountPremium and row 25 from InOutMoney.
            gridlist.ForeColorMatrix(24, Col) = GetCompareColor(0, FormatNumber(oPages.ActivePage.Warrants(Col - 2).PerDiscountPremium, 2, True))

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the up, down or no-change colour by comparing InputValue against CompareValue. Every
    ''' caller here passes 0, so in effect it colours by the sign of the value. Non-numeric text on
    ''' either side counts as 0.
    ''' </summary>
    Function GetCompareColor(ByVal CompareValue As String, ByVal InputValue As String) As System.Drawing.Color
        Try
            If Not IsNumeric(CompareValue) Then
                CompareValue = CDbl(0)
            End If
            If Not IsNumeric(InputValue) Then
                InputValue = CDbl(0)
            End If

            ' Both sides are formatted to two decimals before the comparison, so a change of 0.004
            ' formats as ".00", equals the zero side and counts as no change; 0.5 formats as ".50"
            ' and gives the up colour.
            If CDbl(InputValue).ToString("#.00") > CDbl(CompareValue).ToString("#.00") Then
                Return m_UpColor
            ElseIf CDbl(InputValue).ToString("#.00") < CDbl(CompareValue).ToString("#.00") Then
                Return m_DownColor
            Else
                Return m_NoChgColor
            End If
        Catch ex As Exception
            ' Any conversion failure falls back to the no-change colour instead of stopping the
            ' caller.
            Return m_NoChgColor
        End Try
    End Function

    ''' <summary>
    ''' Applies all five colour groups to every warrant column of the active page. Errors are
    ''' swallowed, so a bad value in one column can stop the loop without any report.
    ''' </summary>
    Public Sub SetColorWarrant()
        Try
            For I As Integer = 2 To oPages.ActivePage.Warrants.Count + 1
                SetFontColor(I)
                SetNormalColor(I)
                SetDatetimeColor(I)
                SetPrevColor(I)
                SetVolumeColor(I)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Blanks rows 1 to 25 of each filled column and puts "Enter" back in row 1. The Warrant
    ''' objects keep their data, so SetPageIndex can redraw them later. ActiveWarrant ends on the
    ''' page's last warrant.
    ''' </summary>
    Public Sub ClearAllGridList()
        Try
            ListOfSymbols.Clear()
            For Col As Single = 2 To oPages.ActivePage.Warrants.Count + 1
                oPages.ActiveWarrant = oPages.ActivePage.Warrants(Col - 2)
                If gridlist.TextMatrix(1, Col) <> "" And gridlist.TextMatrix(1, Col) <> "Enter" Then
                    For Row As Single = 1 To 25
                        gridlist.TextMatrix(Row, Col) = ""
                    Next
                    FlagMouseWheel = False
                End If
            Next
            SetEnterHeader()
            PictureBox1.Refresh()
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the "Enter" placeholder in every blank symbol cell. The count comes from page 0, which
    ''' matches every page, since InnitialPages and AddPage create pages of equal width.
    ''' </summary>
    Private Sub SetEnterHeader()
        Try
            For J As Integer = 2 To oPages.ListOfWarrants(0).Warrants.Count + 1
                If gridlist.TextMatrix(1, J) = "" Then
                    gridlist.TextMatrix(1, J) = "Enter"
                    gridlist.ForeColorMatrix(1, J) = m_NoChgColor
                End If
            Next
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties one column, visually and in its Warrant, but only when the column shows a real
    ''' symbol. It also makes that column's warrant active and reports the four blanked settings to
    ''' the host through ItemChanged.
    ''' </summary>
    Private Sub ClearGridlist(ByVal Col As Integer)
        Try
            If gridlist.TextMatrix(1, Col) <> "" And gridlist.TextMatrix(1, Col) <> "Enter" Then
                oPages.ActiveWarrant = oPages.ActivePage.Warrants(Col - 2)
                For Row As Single = 1 To 25
                    gridlist.TextMatrix(Row, Col) = ""
                Next
                FlagMouseWheel = False
                oPages.ActiveWarrant.Share = ""
                oPages.ActiveWarrant.DividentYield = ""
                oPages.ActiveWarrant.RiskFreeRate = ""
                oPages.ActiveWarrant.Trading = ""
                SetEnterHeader()
                ' Page is sent as a list index and the slot as the zero-based warrant index,
                ' matching what LoadSymbolList takes back in.
                RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), Col - 2, "SymbolList", oPages.ActiveWarrant.Share)
                RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), Col - 2, "Dividend", oPages.ActiveWarrant.DividentYield)
                RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), Col - 2, "Riskfreerate", oPages.ActiveWarrant.RiskFreeRate)
                RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), Col - 2, "Tradingday", oPages.ActiveWarrant.Trading)

            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Changes the active page without redrawing and without waiting for an outstanding reply,
    ''' unlike SetPageIndex.
    ''' </summary>
    Public Sub SetNewPageIndex(ByVal pIndex As Integer)
        Try
            oPages.ActivePage = oPages.ListOfWarrants(pIndex)
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hides any open editor, then shows the new page. Warrants with feed updates waiting are
    ''' recalculated; the others are redrawn from stored values. While a request is outstanding the
    ''' page is shown once its reply has been applied, as the reply goes to the active page.
    ''' </summary>
    Public Sub SetPageIndex(ByVal Page As Integer)
        Try
            If Loaded = True Then
                If ComboBox_AutoComplete.Visible = True Then
                    ComboBox_AutoComplete.Visible = False
                End If
                If TextBox_Dividend.Visible = True Then
                    TextBox_Dividend.Visible = False
                End If
                If TextBox_RiskFreeRate.Visible = True Then
                    TextBox_RiskFreeRate.Visible = False
                End If
            End If

            ' A reply will be written into the active page, so the switch is remembered and
            ' replayed by the reply handler's Finally. Only the latest requested page is kept.
            If FlagGetWs = False Then
                PendingPage = Page
                Exit Sub
            End If
            ' Resets the symbol row colour on the outgoing page's columns before the grid is
            ' reused for the new page.
            For I As Integer = 2 To oPages.ActivePage.Warrants.Count + 1
                gridlist.ForeColorMatrix(1, I) = m_NormalColor
            Next

            oPages.ActivePage = oPages.ListOfWarrants(Page)
            For Each w As Warrant In oPages.ActivePage.Warrants
                oPages.ActiveWarrant = w
                If w.Share <> "" Then
                    If w.doUpdateDataIn Then
                        w.Calculate_Bt(Me)
                        w.doUpdateDataIn = False
                    Else
                        w.ShowData(Me)
                        ' SetColorWarrant recolours every column of the page, not only this
                        ' warrant's, on each pass.
                        SetColorWarrant()
                    End If

                Else
                    ' The grid is shared, so an empty slot whose column still shows the previous
                    ' page's symbol is blanked; that also raises ItemChanged with empty settings
                    ' for this page's slot.
                    ClearGridlist(w.Column)
                End If
            Next
            PictureBox1.Refresh()
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub LoadControl()
        If Loaded = False Then
            Try
                ' Kept in its own Try so that a failure to get a Graphics does not stop the grid
                ' from being built.
                GetDC()
            Catch ex As Exception

            End Try

            Try
                Dim CurrRow As Byte = 0
                Dim CurrCol As Byte = 0
                ' One column per warrant plus the label column. Example: 4 warrants and an
                ' 800-pixel box give 5 columns of (20 * 800) / 100 = 160 pixels each, until
                ' ResizePictureBox reflows them.
                Dim NumberOfCol As Integer = oPages.ActivePage.Warrants.Count + 1

                gridlist.AddColumn("Share", ((100 / NumberOfCol) * PictureBox1.Width) / 100)
                gridlist.InitialEditColumn("Share", Math.Round(((100 / NumberOfCol) * PictureBox1.Width) / 100))

                'Set parameter columns
                For CurrCol = 2 To NumberOfCol
                    gridlist.AddColumn("Last" & CurrCol, ((100 / NumberOfCol) * PictureBox1.Width) / 100)
                    gridlist.InitialEditColumn("Last" & CurrCol, Math.Round(((100 / NumberOfCol) * PictureBox1.Width) / 100))
                Next

                ' From here on the grid paints into PictureBox1, and the interaction features it
                ' offers are switched off.
                gridlist.PictureBox = PictureBox1
                gridlist.ColumnHeaderVisible = False
                gridlist.StepFirstRow = 1
                gridlist.CanResizeColumn = False
                gridlist.CanSortByColumn = False
                gridlist.CanSelectionRow = False
                gridlist.AutoScrollBar = True
                gridlist.CanSwapColumn = False

                'Set Parameter Rows
                For CurrRow = 1 To 25
                    ' The 25 rows added here are the fixed row layout that every other method
                    ' addresses by number.
                    gridlist.AddItem("")
                    gridlist.TextAlignMatrix(CurrRow, 1) = 0
                    gridlist.FontBoldMatrix(CurrRow, 1) = True
                    gridlist.ForeColorMatrix(CurrRow, 1) = Color.Yellow

                    For CurrCol = 2 To NumberOfCol
                        gridlist.TextAlignMatrix(CurrRow, CurrCol) = 2
                    Next


                    ' Row 1 holds the symbol, with "Enter" as the placeholder for an empty column;
                    ' ClearGridlist and SetEnterHeader restore it.
                    If CurrRow = 1 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Symbol"  'Symbol
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""  'Symbol
                            gridlist.BackColorMatrix(CurrRow, CurrCol) = System.Drawing.ColorTranslator.FromHtml("#808080")
                            gridlist.FontBoldMatrix(CurrRow, CurrCol) = True
                            gridlist.TextMatrix(CurrRow, CurrCol) = "Enter"
                        Next
                    ElseIf CurrRow = 2 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Last Updated"  'TimeUpdate
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next

                    ElseIf CurrRow = 3 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Prev"  'Prev
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next

                    ElseIf CurrRow = 4 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Last"  'Warrant Price
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 5 Then
                        gridlist.TextMatrix(CurrRow, 1) = "%Chg"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 6 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Last Stk Price"  'Share price
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 7 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Expiration Date"  'Exprire date
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 8 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Conversion Ratio (1:x)"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 9 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Excercise Price"  'Excute price
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 10 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Period (Years)"  'period
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 11 Then
                        ' Rows 11 to 13 get a shaded background; they are the rows, besides row 1,
                        ' that PictureBox1_MouseUp opens editors on.
                        gridlist.TextMatrix(CurrRow, 1) = "*Dividend Yield (%)" 'Dividend
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.BackColorMatrix(CurrRow, CurrCol) = System.Drawing.ColorTranslator.FromHtml("#808080")
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next

                    ElseIf CurrRow = 12 Then
                        gridlist.TextMatrix(CurrRow, 1) = "*Risk Free Rate (%)"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.BackColorMatrix(CurrRow, CurrCol) = System.Drawing.ColorTranslator.FromHtml("#808080")
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 13 Then
                        gridlist.TextMatrix(CurrRow, 1) = "*Trading (Days)"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.BackColorMatrix(CurrRow, CurrCol) = System.Drawing.ColorTranslator.FromHtml("#808080")
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 14 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Volatility" 'Volatility 
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 15 Then
                        gridlist.TextMatrix(CurrRow, 1) = "BlackScholes (BS)"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 16 Then
                        gridlist.TextMatrix(CurrRow, 1) = "All in Premium (%)"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 17 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Premium on BS (%)"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 18 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Gearing Ratio"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 19 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Delta" 'Delta 
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 20 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Delta Elasticity"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 21 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Turnover (Units)" 'Volume
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 22 Then
                        gridlist.TextMatrix(CurrRow, 1) = "No.Warrant (Units)" 'NoWarrant
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 23 Then
                        gridlist.TextMatrix(CurrRow, 1) = "Discount(D)/Premium(P)"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 24 Then
                        gridlist.TextMatrix(CurrRow, 1) = "   % Discount(D)/Premium(P)"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    ElseIf CurrRow = 25 Then
                        gridlist.TextMatrix(CurrRow, 1) = "In/Out Money"
                        For CurrCol = 2 To NumberOfCol
                            gridlist.TextMatrix(CurrRow, CurrCol) = ""
                            gridlist.ForeColorMatrix(CurrRow, CurrCol) = Color.White
                        Next
                    End If

                Next

                ' Drop-down list style lets the trading-day editor offer only these fixed values.
                ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
                ComboBox1.Items.Add("30") 'Trading
                ComboBox1.Items.Add("60")
                ComboBox1.Items.Add("90")
                ComboBox1.Items.Add("180")
                ComboBox1.Items.Add("253")
                ' Runs before the colour setup, because it measures the sample text on which the
                ' column widths depend.
                SetAboutCol()
                initialAutoComplete()
                For I As Integer = 2 To oPages.ActivePage.Warrants.Count + 1
                    gridlist.ForeColorMatrix(1, I) = m_NoChgColor
                Next
                SetGridColor()
                SetBgcolor()
                SetFontSize()
                SetFontName()
                SetEnterHeader()
                SetHeaderBgColor()
                SetFontHeaderColor()
                SetSubHeaderBgColor()
                SetMinColumnWidth()
                SetTextBoxColor()
                SetComboBoxColor()
                ' Sends the page request that LoadSymbolList deferred because the control was not
                ' loaded yet.
                If WarrantSymbol.Replace(";", "") <> "" Then
                    LoadWebService()
                End If

            Catch ex As Exception
                mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
            Finally
                ' Loaded is set in Finally, so the property setters act on the grid afterwards
                ' even if setup failed partway.
                Loaded = True
            End Try
            ' Comes after Loaded is set, since ResizePictureBox does nothing while Loaded is
            ' False.
            ResizePictureBox()
        End If
    End Sub

    Private Sub wcWarrant_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' The sample text has to be set before it is measured, and the widths have to exist before the
    ''' resize. Loaded is still False during LoadControl, so the resize here does nothing and
    ''' LoadControl repeats it.
    ''' </summary>
    Private Sub SetAboutCol()
        Try

            'Initialize need graphics DC
            SetArrTextColumn()
            SetMinColumnWidth()
            ResizePictureBox()
            GetDC()
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes and schedules a repaint only when the colour actually changes; Timer1_Tick repaints
    ''' once and stops, so many changes within one timer interval cause a single repaint.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        If gridlist.BackColorMatrix(Row, Col) <> Color Then
            gridlist.BackColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same change check and single deferred repaint as RefreshBgColor, for the text colour.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        If gridlist.ForeColorMatrix(Row, Col) <> Color Then
            gridlist.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Reads the public properties, so it applies whatever colours the host set before or after
    ''' loading.
    ''' </summary>
    Private Sub SetTextBoxColor()
        TextBox_Dividend.BackColor = TextBoxBgColor
        TextBox_Dividend.ForeColor = TextBoxForeColor

        TextBox_RiskFreeRate.BackColor = TextBoxBgColor
        TextBox_RiskFreeRate.ForeColor = TextBoxForeColor
    End Sub

    Private Sub SetComboBoxColor()
        ComboBox1.BackColor = ComboBoxBgColor
        ComboBox1.ForeColor = ComboBoxForeColor

        ComboBox_AutoComplete.BackColor = ComboBoxBgColor
        ComboBox_AutoComplete.ForeColor = ComboBoxForeColor
    End Sub

    Private Sub SetHeaderBgColor()

        ' The variable named Col runs over rows here; each row's label cell in column 1 gets the
        ' header background.
        For Col As Integer = 1 To gridlist.Rows
            RefreshBgColor(Col, 1, m_HeaderBgColor)
        Next

    End Sub

    Private Sub SetFontHeaderColor()

        For Col As Integer = 1 To gridlist.Rows
            RefreshFontColor(Col, 1, m_FontHeaderColor)
        Next

    End Sub

    Private Sub SetSubHeaderBgColor()

        For Row As Integer = 1 To gridlist.Rows
            ' Rows 1, 11, 12 and 13 are the editable cells of each warrant column.
            If Row = 1 OrElse Row = 11 OrElse Row = 12 OrElse Row = 13 Then
                For Col As Integer = 2 To oPages.ActivePage.Warrants.Count + 1
                    RefreshBgColor(Row, Col, m_SubHeaderBgColor)
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Like ClearAllGridList, and also replaces every warrant of the active page with a new Warrant
    ''' whose Column matches its grid column. For each slot it reports that new warrant's four
    ''' settings to the host, then selects the first warrant.
    ''' </summary>
    Public Sub ClearListOfSymbol()
        Try
            ListOfSymbols.Clear()
            For Col As Single = 2 To oPages.ActivePage.Warrants.Count + 1
                oPages.ActiveWarrant = oPages.ActivePage.Warrants(Col - 2)
                If gridlist.TextMatrix(1, Col) <> "" AndAlso gridlist.TextMatrix(1, Col) <> "Enter" Then
                    For Row As Single = 1 To 25
                        gridlist.TextMatrix(Row, Col) = ""
                    Next
                    FlagMouseWheel = False
                End If
            Next
            SetEnterHeader()
            For J As Integer = 2 To oPages.ListOfWarrants(0).Warrants.Count + 1
                Dim _Warrant As New Warrant
                _Warrant.Column = J
                ' Swapping in new objects drops everything the old warrant held, including data
                ' that SetPageIndex would otherwise redraw.
                oPages.ActivePage.Warrants(J - 2) = _Warrant
                oPages.ActiveWarrant = _Warrant
                RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), oPages.ActiveWarrant.Column - 2, "SymbolList", oPages.ActiveWarrant.Share)
                RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), oPages.ActiveWarrant.Column - 2, "Dividend", oPages.ActiveWarrant.DividentYield)
                RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), oPages.ActiveWarrant.Column - 2, "Riskfreerate", oPages.ActiveWarrant.RiskFreeRate)
                RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), oPages.ActiveWarrant.Column - 2, "Tradingday", oPages.ActiveWarrant.Trading)
            Next
            oPages.ActiveWarrant = oPages.ActivePage.Warrants(0)
            PictureBox1.Refresh()
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The strings are never shown; only their measured widths matter, so editing them changes the
    ''' column widths.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            TextColumn1 = "Last Stk Price XXXXXXXXXXXX"
            TextColumn2 = "2008-00-00XXXXX"
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies one feed message to every warrant it concerns, on all pages. Messages of type "LE"
    ''' or "IS" are used, and nothing happens while a request is outstanding. A message for a
    ''' warrant's own symbol updates its price fields; a message for its underlying updates the
    ''' stock fields. Warrants on the active page are recalculated now, and the others are flagged
    ''' for SetPageIndex.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Dim Flag As Boolean = False
        Try
            If oPages.ListOfWarrants.Count = 0 Or FlagGetWs = False Then Exit Sub
            oMsg.DataInMsg(text)
            If oMsg.MsgType = "LE" OrElse oMsg.MsgType = "IS" Then
                Flag = True
            End If
            If Flag = False Then Exit Sub
            For Each p As ListOfWarrant In oPages.ListOfWarrants
                For Each w As Warrant In p.Warrants
                    ' Exact match on the warrant's own symbol; an empty slot never matches.
                    If w.Share <> "" AndAlso w.Share = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_SYMBOL) Then

                        ' Produces "yyyy-MM-dd time", the same shape CheckDateTimeFormat gives the
                        ' web reply's timestamps.
                        w.LastUpdate = CDate(CurrentDate).ToString("yyyy-MM-dd") & " " & oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_LAST_UPD)

                        ' "0.##" drops trailing zeros, so 1.50 becomes "1.5"; LastPrice takes the
                        ' same text.
                        w.StrW = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_LAST)).ToString("0.##")
                        w.Chg = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_CHG)
                        w.PerCentChange = FormatNumber(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_PER_CHG), 2, True)
                        '------------------------------------------------------------------------
                        w.LastPrice = w.StrW
                        '------------------------------------------------------------------------
                        w.Prev = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_LAST_PREV)
                        '-------------Add New Value----------------
                        w.Ceiling = oMsg.GetValue(oMsg.GetFieldCount - 3)
                        ' The limits are read at fixed offsets from the end of the message. A zero
                        ' limit is replaced by a value no price in SetFontColor's equality tests
                        ' is expected to hit; the floor is treated the same way.
                        If CDbl(w.Ceiling) = 0 Then w.Ceiling = 99999
                        w.Floor = oMsg.GetValue(oMsg.GetFieldCount - 2)
                        If CDbl(w.Floor) = 0 Then w.Floor = -0.01
                        ' A non-numeric turnover is skipped without stopping the rest of the
                        ' update; a zero turnover leaves the earlier Turnover and BoardLot in
                        ' place.
                        Try
                            If CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_TRNOVR)) <> 0 Then
                                w.Turnover = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_TRNOVR)
                                w.BoardLot = oMsg.GetValue(oMsg.GetFieldCount - 5)
                            End If
                        Catch ex As Exception

                        End Try

                        '----------End Add New Value----------------
                        If oPages.ListOfWarrants.IndexOf(oPages.ActivePage) = oPages.ListOfWarrants.IndexOf(p) Then
                            w.FlagPassDataIn = True
                            w.Calculate_Bt(Me)
                            w.doUpdateDataIn = False
                            ' The repaint is coalesced through Timer1, so a burst of messages
                            ' redraws once.
                            Timer1.Start()
                        Else
                            ' Off the active page, the new values wait in the warrant until
                            ' SetPageIndex sees doUpdateDataIn and runs Calculate_Bt.
                            w.doUpdateDataIn = True
                        End If

                    ElseIf w.Share <> "" AndAlso InStr(Trim(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_SYMBOL)), "-") = False Then

                        ' This branch handles messages whose symbol contains no '-'. arrW(0) is
                        ' the warrant symbol up to its first '-', so a message for that prefix, or
                        ' for under_symbol, is taken as the underlying's price.
                        Dim arrW = w.Share.Split("-")
                        Select Case oMsg.MsgType
                            Case "LE" '---Let equity
                                If w.under_symbol = Trim(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_SYMBOL)) OrElse Trim(arrW(0)) = Trim(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_SYMBOL)) Then
                                    w.StrS = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_LAST)).ToString("0.##")

                                    w.PrevStkPrice = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_LAST_PREV)).ToString("0.##")

                                    w.StkChg = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_CHG)).ToString("0.##")
                                    '---Add code for get value Stk_Ceiling and Stk_Floor---
                                    w.StkCeiling = oMsg.GetValue(oMsg.GetFieldCount - 3)
                                    ' Same zero-limit sentinels as for the warrant's own limits,
                                    ' applied to the underlying.
                                    If CDbl(w.StkCeiling) = 0 Then w.StkCeiling = 99999
                                    w.StkFloor = oMsg.GetValue(oMsg.GetFieldCount - 2)
                                    w.StkChg = CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SET_CHG)).ToString("0.##")
                                    If CDbl(w.StkFloor) = 0 Then w.StkFloor = -0.01

                                    '---End Code---

                                    If oPages.ListOfWarrants.IndexOf(oPages.ActivePage) = oPages.ListOfWarrants.IndexOf(p) Then
                                        w.FlagPassDataIn = True
                                        w.Calculate_Bt(Me)
                                        Timer1.Start()
                                    Else
                                        w.doUpdateDataIn = True
                                    End If

                                End If
                            Case "IS" '---Index Mark Set
                                ' Only messages of security type "A" for one of the two index
                                ' symbols paired with the group codes tested here are used.
                                If oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.SET_SECU_TYP) = "A" Then
                                    If (w.under_symbol = "SET50" AndAlso oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.SET_GROUP_SYM) = "95") OrElse (w.under_symbol = "SET100" AndAlso oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.SET_GROUP_SYM) = "90") Then

                                        ' The index value is kept with thousands separators and
                                        ' two decimals, so 1234.5 becomes "1,234.50".
                                        w.StrS = CDec(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.SET_INDX_IVAL)).ToString("#,##0.00")
                                        w.StkChg = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IS.SET_INDX_IFLC)
                                        '---Add code for get value Stk_Ceiling and Stk_Floor---
                                        If CDbl(w.StkCeiling) = 0 Then w.StkCeiling = 99999
                                        If CDbl(w.StkFloor) = 0 Then w.StkFloor = -0.01
                                        '---End Code--- 
                                        If oPages.ListOfWarrants.IndexOf(oPages.ActivePage) = oPages.ListOfWarrants.IndexOf(p) Then
                                            w.FlagPassDataIn = True
                                            w.Calculate_Bt(Me)
                                            Timer1.Start()
                                        Else
                                            w.doUpdateDataIn = True
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                Next
            Next
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the symbol editor and discards the typed text without submitting it.
    ''' </summary>
    Public Sub OnEsc()
        Try
            ComboBox_AutoComplete.Visible = False
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selection to the next warrant column, wrapping after the last, and opens the
    ''' symbol editor there. Example with 4 warrants: Column 3 (index 1) moves to index 2, and
    ''' Column 5 moves back to index 0.
    ''' </summary>
    Public Sub OnSpaceBar()
        Dim fontZ As Font
        Try
            ComboBox_AutoComplete.Visible = False
            If FlagGetWs = False Then Exit Sub
            ' With nothing selected, starting from the last warrant makes the step wrap to the
            ' first.
            If oPages.ActiveWarrant Is Nothing Then
                oPages.ActiveWarrant = oPages.ActivePage.Warrants(oPages.ActivePage.Warrants.Count - 1)
            End If
            If oPages.ActiveWarrant.Column >= oPages.ActivePage.Warrants.Count + 1 Then
                oPages.ActiveWarrant = oPages.ActivePage.Warrants(0)
            Else
                Dim indx = oPages.ActivePage.Warrants.IndexOf(oPages.ActiveWarrant)
                oPages.ActiveWarrant = oPages.ActivePage.Warrants(indx + 1)
            End If
            fontZ = New Font(m_FontName, m_FontSize)
            ComboBox_AutoComplete.Font = fontZ

            ComboBox_AutoComplete.Text = oPages.ActiveWarrant.Share
            ' Places the editor over row 1 of the chosen column, at the column's width.
            ComboBox_AutoComplete.Left = gridlist.GetCellLeft(1, oPages.ActiveWarrant.Column)
            ComboBox_AutoComplete.Top = gridlist.GetCellTop(1, oPages.ActiveWarrant.Column)
            ComboBox_AutoComplete.Width = gridlist.ColumnWidth(oPages.ActiveWarrant.Column)
            ComboBox_AutoComplete.Visible = True
            ComboBox_AutoComplete.Focus()

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a column for the host. Clicks on the label column, on empty or "Enter" columns, or
    ''' during a request raise nothing.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim Row As Integer = 0
        Dim Col As Integer = 0
        Dim Symbol As String = ""
        Try
            If gridlist.OnMouseDown(e.X, e.Y) = True Then
                Row = gridlist.RowSel
                Col = gridlist.ColSel

                Symbol = gridlist.TextMatrix(1, Col)

                If Symbol = "" OrElse Symbol = "Enter" OrElse Col <= 1 OrElse FlagGetWs = False Then Exit Sub
                RaiseEvent DoubleClickColumn(Symbol, Row, Col)
            End If

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            ' Activated is raised before any check, so the host hears about clicks even while a
            ' request is outstanding.
            RaiseEvent Activated()
            If gridlist Is Nothing Then
                Exit Sub
            End If

            If FlagGetWs = False Then Exit Sub
            Dim Row As Integer = 0
            Dim Col As Integer = 0

            If gridlist.OnMouseDown(e.X, e.Y) = True Then
                Row = gridlist.RowSel
                Col = gridlist.ColSel
                If Col > 1 Then
                    ' Passes the symbol cell's text, which is "Enter" for an empty column; clicks
                    ' outside cells or in the label column pass "".
                    RaiseEvent OpenWith(gridlist.TextMatrix(1, Col))
                Else
                    RaiseEvent OpenWith("")
                End If

                ' Pressing on a filled symbol cell starts a drag, carrying the symbol and its
                ' current row 1 colour.
                If Col >= 2 AndAlso Row = 1 Then
                    If gridlist IsNot Nothing AndAlso gridlist.TextMatrix(Row, Col) <> "" AndAlso gridlist.TextMatrix(Row, Col) <> "Enter" Then
                        RaiseEvent Drag(gridlist.TextMatrix(Row, Col), gridlist.ForeColorMatrix(Row, Col))
                    End If

                End If

            Else
                RaiseEvent OpenWith("")
            End If

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the editor that fits the clicked cell: the autocomplete box on row 1, text boxes on
    ''' rows 11 and 12, and the trading-day list on row 13. Rows 11 to 13 open only for columns that
    ''' hold a symbol. Every editor is hidden first, so at most one is visible.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim fontZ As Font
        Try
            If FlagGetWs = False Then Exit Sub
            ComboBox_AutoComplete.Visible = False
            ComboBox1.Visible = False
            TextBox_Dividend.Visible = False
            TextBox_RiskFreeRate.Visible = False

            If gridlist.OnMouseDown(e.X, e.Y) = True And FlagGetWs = True Then
                fontZ = New Font(m_FontName, m_FontSize)
                Dim Left As Long
                Dim Top As Long

                Dim Row As Integer = gridlist.RowSel

                If gridlist.ColSel = 1 Then
                    Exit Sub
                Else
                    ' The clicked warrant becomes active, so the editor's Enter handlers and any
                    ' web reply act on it.
                    oPages.ActiveWarrant = oPages.ActivePage.Warrants(gridlist.ColSel - 2)
                    oPages.ActiveWarrant.Column = gridlist.ColSel

                    For Col As Integer = 2 To oPages.ActivePage.Warrants.Count + 3

                        If gridlist.ColSel = Col And (Row = 1 Or Row = 11 Or Row = 12 Or Row = 13) Then

                            Left = gridlist.GetCellLeft(Row, oPages.ActiveWarrant.Column)
                            Top = gridlist.GetCellTop(Row, oPages.ActiveWarrant.Column)
                            Dim Data As String
                            If Row = 1 Then
                                Data = oPages.ActiveWarrant.Share
                                If Data = "" Then
                                    ComboBox_AutoComplete.Text = ""
                                Else
                                    ComboBox_AutoComplete.Text = Data
                                    ComboBox_AutoComplete.SelectionLength = Len(ComboBox_AutoComplete.Text)
                                End If

                                ComboBox_AutoComplete.Left = Left
                                ComboBox_AutoComplete.Top = Top
                                ComboBox_AutoComplete.Width = gridlist.ColumnWidth(oPages.ActiveWarrant.Column)
                                ComboBox_AutoComplete.Font = fontZ
                                ComboBox_AutoComplete.Visible = True
                                ComboBox_AutoComplete.Focus()
                                FlagKeyDown = False
                            ElseIf Row = 11 And gridlist.TextMatrix(1, oPages.ActiveWarrant.Column) <> "" And gridlist.TextMatrix(1, oPages.ActiveWarrant.Column) <> "Enter" Then

                                Data = gridlist.TextMatrix(Row, oPages.ActiveWarrant.Column)
                                If Data = "" Then
                                    TextBox_Dividend.Text = ""
                                Else
                                    TextBox_Dividend.Text = Data
                                    TextBox_Dividend.SelectionLength = Len(TextBox_Dividend.Text)
                                End If

                                TextBox_Dividend.Left = Left
                                TextBox_Dividend.Top = Top
                                TextBox_Dividend.Width = gridlist.ColumnWidth(oPages.ActiveWarrant.Column)
                                TextBox_Dividend.Font = fontZ
                                TextBox_Dividend.Visible = True
                                TextBox_Dividend.Focus()

                            ElseIf Row = 12 And gridlist.TextMatrix(1, oPages.ActiveWarrant.Column) <> "" And gridlist.TextMatrix(1, oPages.ActiveWarrant.Column) <> "Enter" Then
                                Data = gridlist.TextMatrix(Row, oPages.ActiveWarrant.Column)
                                If Data = "" Then
                                    TextBox_RiskFreeRate.Text = ""
                                Else
                                    TextBox_RiskFreeRate.Text = Data
                                    TextBox_RiskFreeRate.SelectionLength = Len(TextBox_RiskFreeRate.Text)
                                End If

                                TextBox_RiskFreeRate.Left = Left
                                TextBox_RiskFreeRate.Top = Top
                                TextBox_RiskFreeRate.Width = gridlist.ColumnWidth(oPages.ActiveWarrant.Column)
                                TextBox_RiskFreeRate.Font = fontZ
                                TextBox_RiskFreeRate.Visible = True
                                TextBox_RiskFreeRate.Focus()
                            ElseIf Row = 13 And gridlist.TextMatrix(1, oPages.ActiveWarrant.Column) <> "" And gridlist.TextMatrix(1, oPages.ActiveWarrant.Column) <> "Enter" Then
                                ComboBox1.SelectionLength = 1

                                ComboBox1.Text = gridlist.TextMatrix(Row, oPages.ActiveWarrant.Column)
                                ComboBox1.Left = Left
                                ComboBox1.Top = Top
                                ComboBox1.Width = gridlist.ColumnWidth(oPages.ActiveWarrant.Column)
                                ComboBox1.Font = fontZ
                                ComboBox1.Visible = True
                                ComboBox1.Focus()

                            End If
                            ' Leaves after the clicked column is found, whether or not an editor
                            ' opened.
                            Exit Sub

                        Else
                            ComboBox_AutoComplete.Visible = False
                            ComboBox_AutoComplete.Visible = False
                            TextBox_Dividend.Visible = False
                            TextBox_RiskFreeRate.Visible = False

                        End If
                    Next


                End If


            End If

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Column 1 gets its measured width, and the rest of the box is split evenly among the warrant
    ''' columns, each no narrower than MinWidthColumn2. Example: box 800, MinWidthColumn1 200 and 4
    ''' warrants give (25 * 600) / 100 = 150, raised to MinWidthColumn2 if that is larger. Does
    ''' nothing before LoadControl sets Loaded.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try

            Dim i As Integer = 0
            Dim value As Long = 0
            Dim NumberOfWarrant As Integer
            GetDC()
            If Loaded = True Then
                NumberOfWarrant = oPages.ActivePage.Warrants.Count
                gridlist.ColumnWidth(1) = MinWidthColumn1
                If NumberOfWarrant > 1 Then
                    value = (((100 / NumberOfWarrant) * (PictureBox1.Width - MinWidthColumn1)) / 100)
                Else
                    value = ((100 * (PictureBox1.Width - MinWidthColumn1)) / 100)
                End If
                For i = 2 To 1 + NumberOfWarrant
                    If value < MinWidthColumn2 Then value = MinWidthColumn2
                    gridlist.ColumnWidth(i) = value
                Next
            End If

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If Loaded = True Then
            ' The editor's position is tied to the old cell layout, so it is hidden instead of
            ' left floating.
            ComboBox_AutoComplete.Visible = False
            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If
    End Sub

    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        ' Opening the list means any following selection is deliberate, so SelectedValueChanged
        ' may act on it.
        FlagMouseWheel = False
    End Sub

    ''' <summary>
    ''' Enter handling when autocomplete is on. An empty entry clears the column; an unknown symbol,
    ''' or the one already shown, only steps the selection back; any other symbol is requested. In
    ''' every case the editor is then emptied and hidden. Skipped when the list-selection handler
    ''' has just submitted the pick.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        If ComboBox_AutoComplete.Visible = True Then
            If e.KeyCode = Keys.Enter AndAlso m_AutoComplete = True AndAlso FlagKeyDown = False Then
                FlagKeyDown = False
                Dim Symbol As String = ComboBox_AutoComplete.Text.ToUpper
                If Symbol = "" Then
                    ClearGridlist(oPages.ActiveWarrant.Column)
                    CheckStepAgian()
                    PictureBox1.Refresh()
                ElseIf CheckInAutoComplete(Symbol) = False Then
                    CheckStepAgian()
                ElseIf Symbol <> "" AndAlso CheckInAutoComplete(Symbol) = True AndAlso oPages.ActiveWarrant.Share.ToUpper = Symbol.ToUpper Then
                    CheckStepAgian()
                Else
                    GetWebService(Symbol)
                End If
                ComboBox_AutoComplete.Text = ""
                ComboBox_AutoComplete.Visible = False
            End If
            FlagKeyDown = False
        End If


    End Sub
    ''' <summary>
    ''' The same Enter handling as KeyDown, but for the mode with autocomplete off, so exactly one
    ''' of the two handlers acts on each Enter.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Try
            If ComboBox_AutoComplete.Visible = True Then
                If Asc(e.KeyChar) = 13 And m_AutoComplete = False Then
                    FlagKeyDown = False
                    Dim Symbol As String = ComboBox_AutoComplete.Text.ToUpper
                    If Symbol = "" Then
                        ClearGridlist(oPages.ActiveWarrant.Column)
                        CheckStepAgian()
                        PictureBox1.Refresh()
                    ElseIf CheckInAutoComplete(Symbol) = False Then
                        CheckStepAgian()
                    ElseIf Symbol <> "" AndAlso CheckInAutoComplete(Symbol) = True AndAlso oPages.ActiveWarrant.Share.ToUpper = Symbol.ToUpper Then
                        CheckStepAgian()
                    Else
                        GetWebService(Symbol)
                    End If
                    ComboBox_AutoComplete.Text = ""
                    ComboBox_AutoComplete.Visible = False
                End If
                FlagKeyDown = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Records whether the wheel turned with the list open or closed; a closed-list wheel marks the
    ''' next selection change as accidental.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        Try
            If ComboBox_AutoComplete.DroppedDown = True AndAlso ComboBox_AutoComplete.Visible = True Then
                FlagMouseWheel = False
            Else
                FlagMouseWheel = True
            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Submits a symbol picked from the list at once, as long as it differs from the column's
    ''' symbol cell and the change did not come from the wheel. FlagKeyDown then stops KeyDown from
    ''' submitting it again.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Try
            If ComboBox_AutoComplete.Visible = False Then Exit Sub
            If gridlist.TextMatrix(1, oPages.ActiveWarrant.Column) <> ComboBox_AutoComplete.Text AndAlso m_AutoComplete = True AndAlso FlagMouseWheel = False AndAlso ComboBox_AutoComplete.Visible = True Then
                FlagKeyDown = True
                Dim Symbol As String = ComboBox_AutoComplete.Text.ToUpper
                If CheckInAutoComplete(Symbol) = False Then
                    CheckStepAgian()
                ElseIf Symbol <> "" AndAlso CheckInAutoComplete(Symbol) = True AndAlso oPages.ActiveWarrant.Share.ToUpper = Symbol.ToUpper Then
                    CheckStepAgian()
                Else
                    GetWebService(Symbol)
                End If
                ComboBox_AutoComplete.Text = ""
                ComboBox_AutoComplete.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves ActiveWarrant one slot back; from index 0 it moves to Warrants(Column) instead. For
    ''' the first warrant (Column 2) of a four-warrant page, that selects Warrants(2).
    ''' </summary>
    Private Sub CheckStepAgian()
        Try
            Dim CurrentIndx As Integer = oPages.ActivePage.Warrants.IndexOf(oPages.ActiveWarrant)
            If CurrentIndx = 0 Then
                If oPages.ActiveWarrant.Column <= oPages.ActivePage.Warrants.Count Then
                    oPages.ActiveWarrant = oPages.ActivePage.Warrants(oPages.ActiveWarrant.Column)
                End If
            Else
                oPages.ActiveWarrant = oPages.ActivePage.Warrants(CurrentIndx - 1)
            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A symbol counts as known only when the editor's AutoCompleteCustomSource contains it.
    ''' Contains is case-sensitive and callers pass upper-cased text, so the source must hold
    ''' upper-case symbols. Empty text, an empty source or an exception all give False.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        Try
            If text <> "" Then
                If ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Requests one symbol for the active warrant. The column is cleared and shows the symbol at
    ''' once, and empty Trading and RiskFreeRate get the defaults "253" and "2.5". Share is set
    ''' before the request because the reply handler and host events read it. Ignored while another
    ''' request is outstanding.
    ''' </summary>
    Private Sub GetWebService(ByVal Symbol As String, Optional ByVal _TradingDay As String = "", Optional ByVal _RiskFreeRate As String = "")
        Try
            If FlagGetWs = True Then
                FlagGetWs = False
                ClearGridlist(oPages.ActiveWarrant.Column)
                gridlist.TextMatrix(1, oPages.ActiveWarrant.Column) = Symbol
                If Loaded = True Then
                    PictureBox1.Refresh()
                End If
                If oPages.ActiveWarrant.Trading = "" Then oPages.ActiveWarrant.Trading = "253"
                If oPages.ActiveWarrant.RiskFreeRate = "" Then oPages.ActiveWarrant.RiskFreeRate = "2.5"

                oPages.ActiveWarrant.Share = Symbol
                RaiseEvent StartGetWS(Symbol, "SET")
                ' The request carries "symbol;trading;"; WebService_ReturnValueCompleted applies
                ' the reply to oPages.ActiveWarrant.
                WebService.ReturnValueAsync(Keyauth, "032", oPages.ActiveWarrant.Share & ";" & oPages.ActiveWarrant.Trading & ";")
            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses a ';'-separated reply into the active warrant, then recalculates it with
    ''' Calculate_Bt. Fields 0 and 17 are decoded symbols, 1 and 7 are dates, and 2 to 21 feed the
    ''' numeric and text properties in order. Whatever happens, Finally clears the busy flag,
    ''' reports the warrant's four settings and LoadComplete, and replays a page switch that was
    ''' held back.
    ''' </summary>
    Private Sub WebService_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles WebService.ReturnValueCompleted
        Dim text As String = ""
        Dim arrSymbol As String() = Nothing
        Dim dt As String = ""
        Try
            GetDC()
            text = e.Result
            If text <> "" AndAlso text <> "" Then
                arrSymbol = Split(text, ";")

                With oPages.ActiveWarrant
                    .Share = oEncryptDecrypt.Decode(arrSymbol(0))
                    Dim arrDateTime() As String
                    dt = arrSymbol(1)
                    If dt <> "" Then
                        arrDateTime = dt.Split("/")

                        ' ItemOne holds the three '/'-separated date parts in reverse order.
                        .ItemOne = arrDateTime(2) & "/" & arrDateTime(1) & "/" & arrDateTime(0)
                        .ExpirationDate = CheckDateTimeFormat(arrSymbol(1))
                    End If
                    ' An empty field 2 leaves the earlier StrK and StrX, and ExcercisePrice copies
                    ' StrX.
                    If arrSymbol(2) <> "" Then .StrK = CDbl(arrSymbol(2))
                    If arrSymbol(2) <> "" Then .StrX = CSng(arrSymbol(2))
                    .ConversionRatio = arrSymbol(3)
                    .ExcercisePrice = .StrX
                    .NoWarrant = arrSymbol(4)
                    .StrW = FormatNumber(arrSymbol(5), 2, True)
                    .LastPrice = FormatNumber(arrSymbol(5), 2, True)
                    .Turnover = arrSymbol(6)
                    .LastUpdate = CheckDateTimeFormat(arrSymbol(7))
                    If arrSymbol(8) <> "" Then .StrS = CDbl(arrSymbol(8))
                    ' A "-" volatility is stored as 0; an empty field leaves the earlier value.
                    If arrSymbol(9) = "-" Then
                        .Volatility = 0.0
                    ElseIf arrSymbol(9) <> "" Then
                        .Volatility = Math.Round(CDbl(arrSymbol(9)), 4)
                    End If
                    .Nu = CDbl(arrSymbol(10))
                    .Prev = arrSymbol(11)
                    '--------1-----------
                    If IsNumeric(.Prev) AndAlso CDbl(.Prev) > 0 Then
                        ' Change against Prev only when Prev is a positive number; otherwise both
                        ' Chg and PerCentChange become "-". Example: last 1.20, Prev 1.00 gives
                        ' Chg 0.2 and PerCentChange 20.
                        .Chg = CDbl(.LastPrice) - CDbl(.Prev)
                    Else
                        .Chg = "-"
                    End If
                    '--------2----------
                    If IsNumeric(.Chg) = False Then
                        .PerCentChange = "-"
                    ElseIf IsNumeric(.Chg) AndAlso CDbl(.Prev) > 0 Then
                        .PerCentChange = (CDbl(.Chg) * 100) / CDbl(.Prev)
                    Else
                        .PerCentChange = CDbl(0)
                    End If

                    ' Stays at -1 when the reply has no field 12, and DividentYield takes that
                    ' value.
                    _Dividend = -1
                    If CDbl(_Dividend) = -1 Then
                        If UBound(arrSymbol) >= 12 Then
                            _Dividend = arrSymbol(12)
                        End If
                    End If
                    .DividentYield = _Dividend
                    '---Add New Value---
                    .Ceiling = arrSymbol(13)
                    ' Zero limits become the same sentinels that DataIn uses.
                    If CDbl(.Ceiling) = 0 Then .Ceiling = 99999
                    .Floor = arrSymbol(14)
                    If CDbl(.Floor) = 0 Then .Floor = -0.01
                    .BoardLot = arrSymbol(15)
                    .PrevStkPrice = arrSymbol(16)

                    ' Fields 17 to 21 sit in their own Try: a reply that ends early keeps
                    ' everything parsed so far and still reaches Calculate_Bt.
                    Try
                        .under_symbol = oEncryptDecrypt.Decode(arrSymbol(17))
                        .StkCeiling = arrSymbol(18)
                        .StkFloor = arrSymbol(19)
                        .StkChg = arrSymbol(20)
                        '------New code optiontype------------
                        .OptionsType = arrSymbol(21)
                        ' The warrant and its underlying are each added to ListOfSymbols once.
                        If ListOfSymbols.Contains(.Share) = False Then
                            ListOfSymbols.Add(.Share)
                        End If
                        If ListOfSymbols.Contains(.under_symbol) = False Then
                            ListOfSymbols.Add(.under_symbol)
                        End If
                    Catch ex As Exception

                    End Try
                    '-----End Add New Value-----
                    .Calculate_Bt(Me)
                End With

            End If
            ' Repaints even when the reply was empty, so the symbol GetWebService wrote into row 1
            ' stays visible.
            PictureBox1.Refresh()
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            FlagGetWs = True
            FlagKeyDown = False
            RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), oPages.ActiveWarrant.Column - 2, "SymbolList", oPages.ActiveWarrant.Share)
            RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), oPages.ActiveWarrant.Column - 2, "Dividend", oPages.ActiveWarrant.DividentYield)
            RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), oPages.ActiveWarrant.Column - 2, "Riskfreerate", oPages.ActiveWarrant.RiskFreeRate)
            RaiseEvent ItemChanged(oPages.ListOfWarrants.IndexOf(oPages.ActivePage), oPages.ActiveWarrant.Column - 2, "Tradingday", oPages.ActiveWarrant.Trading)
            RaiseEvent LoadComplete(oPages.ActiveWarrant.Share, "SET")
            ' Runs after FlagGetWs is True again, so SetPageIndex performs the held-back switch
            ' instead of deferring it once more.
            If PendingPage <> -1 Then SetPageIndex(PendingPage) : PendingPage = -1
        End Try
    End Sub


    ''' <summary>
    ''' Turns "a/b/c" into "c-b-a", padding a one-digit b or c with "0", and appends any time after
    ''' the first space unchanged; parts "7" and "4" become "07" and "04". Fewer than three parts or
    ''' a non-numeric part throws inside, and the catch logs it and returns "".
    ''' </summary>
    Private Function CheckDateTimeFormat(ByVal strTime As String) As String
        Dim result As String = ""

        Try
            Dim arrDateTime() As String
            Dim arrTime() As String

            If InStr(strTime, " ") > 0 Then
                arrTime = strTime.Split(" ")
                arrDateTime = arrTime(0).Split("/")
            Else
                arrDateTime = strTime.Split("/")
            End If

            Dim Year As String = arrDateTime(2)
            Dim Month As String = arrDateTime(1)
            Dim Day As String = arrDateTime(0)

            If CDbl(Month) < 10 Then
                If Month.Length < 2 Then
                    Month = "0" & Month
                End If
            End If

            If CDbl(Day) < 10 Then
                If Day.Length < 2 Then
                    Day = "0" & Day
                End If
            End If

            If InStr(strTime, " ") > 0 Then
                result = Year & "-" & Month & "-" & Day & " " & arrTime(1)
            Else
                result = Year & "-" & Month & "-" & Day
            End If

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

        Return result
    End Function

    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' Enter in the dividend editor stores a changed numeric value and recalculates the warrant.
    ''' Non-numeric text leaves the editor open and ignores Enter.
    ''' </summary>
    Private Sub TextBox_Dividend_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_Dividend.KeyPress
        Try
            If IsNumeric(TextBox_Dividend.Text) Then
                If Asc(e.KeyChar) = 13 Then
                    If oPages.ActiveWarrant.DividentYield <> TextBox_Dividend.Text Then
                        oPages.ActiveWarrant.DividentYield = TextBox_Dividend.Text
                        oPages.ActiveWarrant.Calculate_Bt(Me)
                    End If
                    TextBox_Dividend.Visible = False

                    PictureBox1.Refresh()
                End If

            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The same Enter handling as the dividend editor, for the risk-free rate.
    ''' </summary>
    Private Sub TextBox_RiskFreeRate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_RiskFreeRate.KeyPress
        Try
            If IsNumeric(TextBox_RiskFreeRate.Text) Then
                If Asc(e.KeyChar) = 13 Then
                    If oPages.ActiveWarrant.RiskFreeRate <> TextBox_RiskFreeRate.Text Then
                        oPages.ActiveWarrant.RiskFreeRate = TextBox_RiskFreeRate.Text
                        oPages.ActiveWarrant.Calculate_Bt(Me)
                    End If
                    PictureBox1.Refresh()
                    TextBox_RiskFreeRate.Visible = False
                End If
            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing the trading-day list with a new value stores it and asks the web service again for
    ''' this warrant with the new day count. If a request is already outstanding, only the stored
    ''' value changes.
    ''' </summary>
    Private Sub ComboBox1_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDownClosed
        Try
            If oPages.ActiveWarrant.Trading <> ComboBox1.Text Then
                oPages.ActiveWarrant.Trading = ComboBox1.Text

                GetDividend(oPages.ActiveWarrant.Share, oPages.ActiveWarrant.Trading, oPages.ActiveWarrant.DividentYield)
            End If
            PictureBox1.Refresh()
            ComboBox1.Visible = False
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends "symbol;trading;dividend" through WebService, so the reply lands in the active warrant
    ''' through WebService_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetDividend(ByVal Symbol As String, ByVal TradingDay As String, ByVal Dividend As String)
        Try
            If FlagGetWs = True Then
                FlagGetWs = False
                RaiseEvent StartGetWS(Symbol, "SET")
                WebService.ReturnValueAsync(Keyauth, "032", Symbol & ";" & TradingDay & ";" & Dividend)
            End If
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the batch reply that LoadWebService requested. Segment J fills Warrants(J) of the
    ''' page active at arrival, using the same field layout as the single-symbol reply, and empty
    ''' segments leave their slots as LoadSymbolList set them. Afterwards each rejected "page;slot"
    ''' pair is reported to the host as four blank settings. Finally clears the busy flag, raises
    ''' LoadComplete and replays a page switch that was held back.
    ''' </summary>
    Private Sub WebServiceStart_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles WebServiceStart.ReturnValueCompleted
        Dim arrSymbol As String() = Nothing
        GetDC()
        Dim dt As String = ""
        Try
            Dim tmpStr As String = e.Result
            Dim arrAllSymbol As String() = Nothing
            Dim i As Single = 0
            arrAllSymbol = tmpStr.Split("|")
            For J As Integer = 0 To arrAllSymbol.Length - 1
                If arrAllSymbol(J) <> "" Then
                    arrSymbol = Split(arrAllSymbol(J), ";")
                    ' The reply is positional, so the page's warrant count must be at least the
                    ' number of segments; an extra segment throws, and the catch logs it and skips
                    ' the rest.
                    oPages.ActiveWarrant = oPages.ActivePage.Warrants(J)
                    With oPages.ActiveWarrant
                        .Share = oEncryptDecrypt.Decode(arrSymbol(0))
                        Dim arrDateTime() As String
                        dt = arrSymbol(1)
                        If dt <> "" Then
                            arrDateTime = dt.Split("/")

                            .ItemOne = arrDateTime(2) & "/" & arrDateTime(1) & "/" & arrDateTime(0)
                            .ExpirationDate = CheckDateTimeFormat(arrSymbol(1))
                        End If
                        If arrSymbol(2) <> "" Then .StrK = CDbl(arrSymbol(2))
                        If arrSymbol(2) <> "" Then .StrX = CSng(arrSymbol(2))
                        .ConversionRatio = arrSymbol(3)
                        .ExcercisePrice = .StrX
                        .NoWarrant = arrSymbol(4)
                        .StrW = arrSymbol(5)
                        .LastPrice = FormatNumber(arrSymbol(5), 2, True)
                        .Turnover = arrSymbol(6)
                        .LastUpdate = CheckDateTimeFormat(arrSymbol(7))
                        If arrSymbol(8) <> "" Then .StrS = CDbl(arrSymbol(8))

                        If arrSymbol(9) = "-" Then
                            .Volatility = 0.0
                        ElseIf arrSymbol(9) <> "" Then
                            .Volatility = Math.Round(CDbl(arrSymbol(9)), 4)
                        End If
                        .Nu = CDbl(arrSymbol(10))
                        .Prev = arrSymbol(11)
                        '--------1-----------
                        If IsNumeric(.Prev) AndAlso CDbl(.Prev) > 0 Then
                            .Chg = CDbl(.LastPrice) - CDbl(.Prev)
                        Else
                            .Chg = "-"
                        End If
                        '--------2----------
                        If IsNumeric(.Chg) = False Then
                            .PerCentChange = "-"
                        ElseIf IsNumeric(.Chg) AndAlso CDbl(.Prev) > 0 Then
                            .PerCentChange = (CDbl(.Chg) * 100) / CDbl(.Prev)
                        Else
                            .PerCentChange = CDbl(0)
                        End If
                        _Dividend = -1
                        If CDbl(_Dividend) = -1 Then
                            If UBound(arrSymbol) >= 12 Then
                                _Dividend = arrSymbol(12)
                            End If
                        End If
                        .DividentYield = _Dividend
                        '---Add New Value---
                        .Ceiling = arrSymbol(13)
                        ' Unlike the single-symbol handler, the limits are stored as received,
                        ' without the zero sentinels.
                        .Floor = arrSymbol(14)
                        .BoardLot = arrSymbol(15)
                        .PrevStkPrice = arrSymbol(16)
                        Try
                            .under_symbol = oEncryptDecrypt.Decode(arrSymbol(17))
                            .StkCeiling = arrSymbol(18)
                            .StkFloor = arrSymbol(19)
                            .StkChg = arrSymbol(20)
                            '------New code optiontype------------
                            .OptionsType = arrSymbol(21)
                            If ListOfSymbols.Contains(.Share) = False Then
                                ListOfSymbols.Add(.Share)
                            End If
                            If ListOfSymbols.Contains(.under_symbol) = False Then
                                ListOfSymbols.Add(.under_symbol)
                            End If
                        Catch ex As Exception

                        End Try
                        '-----End Add New Value-----

                        .Calculate_Bt(Me)

                    End With

                End If
            Next
            ' Slots left empty by the reply get the "Enter" placeholder back.
            SetEnterHeader()
            PictureBox1.Refresh()
            If FlagRemove = True Then
                If arrRemoveSymbol <> "" Then
                    Dim arrRowAndCol() As String = Nothing
                    Dim arr() As String = Nothing
                    arr = Split(arrRemoveSymbol, "|")
                    For i = 0 To arr.Length - 1
                        arrRowAndCol = Split(arr(i), ";")
                        ' The pair's first part is the page index and the second the zero-based
                        ' slot, as LoadSymbolList recorded them.
                        RaiseEvent ItemChanged(CInt(arrRowAndCol(0)), CSng(arrRowAndCol(1)), "SymbolList", "")
                        RaiseEvent ItemChanged(CInt(arrRowAndCol(0)), CSng(arrRowAndCol(1)), "Dividend", "")
                        RaiseEvent ItemChanged(CInt(arrRowAndCol(0)), CSng(arrRowAndCol(1)), "Riskfreerate", "")
                        RaiseEvent ItemChanged(CInt(arrRowAndCol(0)), CSng(arrRowAndCol(1)), "Tradingday", "")
                    Next
                End If
                FlagRemove = False
                arrRemoveSymbol = Nothing
            End If

        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        Finally
            FlagGetWs = True
            RaiseEvent LoadComplete("", "")
            If PendingPage <> -1 Then SetPageIndex(PendingPage) : PendingPage = -1
        End Try

    End Sub

    ''' <summary>
    ''' Drops the column tooltip and restores the pointer that MouseOver set for filled row 4 cells.
    ''' </summary>
    Private Sub gridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles gridlist.MouseLeave
        Try
            If FlagGetWs = False Then Exit Sub
            RaiseEvent MouseLeaveColumn(False)
            If Row = 4 AndAlso Col > 1 AndAlso gridlist.TextMatrix(Row, Col) <> "" AndAlso gridlist.TextMatrix(Row, Col) <> "Enter" Then
                PictureBox1.Cursor = Cursors.Default
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the dropped symbol (the SymbolList value) into the column under the pointer, or
    ''' discards it over the label column. An unknown symbol only steps the selection back. The
    ''' pending symbol is cleared in every case, so it acts on the first eligible mouse-over only.
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer, ByVal Col As Integer)
        Try
            If FlagGetWs = True Then
                If Col <> 1 AndAlso strSymbolList <> "" Then
                    oPages.ActiveWarrant = oPages.ActivePage.Warrants(Col - 2)
                    oPages.ActiveWarrant.Column = Col
                End If
                If Col = 1 Then
                    strSymbolList = ""
                    Exit Sub
                End If

                If strSymbolList <> "" Then
                    If CheckInAutoComplete(strSymbolList) = False Then
                        CheckStepAgian()
                    Else
                        GetWebService(strSymbolList)
                    End If
                End If
            End If
            strSymbolList = ""
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Completes a drop, raises MouseOverColumn for non-numeric cell text such as labels and
    ''' symbols, and shows a hand pointer over filled row 4 cells. Does nothing during a request.
    ''' </summary>
    Private Sub gridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles gridlist.MouseOver
        Try
            If FlagGetWs = False Then Exit Sub
            If strSymbolList <> "" Then
                GetWsFromDragSymbol(Row, Col)
            End If

            If gridlist.TextMatrix(Row, Col) <> "" AndAlso IsNumeric(gridlist.TextMatrix(Row, Col)) = False Then
                RaiseEvent MouseOverColumn(gridlist.TextMatrix(Row, Col))
            End If

            If Row = 4 AndAlso Col > 1 AndAlso gridlist.TextMatrix(Row, Col) <> "" AndAlso gridlist.TextMatrix(Row, Col) <> "Enter" Then
                PictureBox1.Cursor = Cursors.Hand
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps the editor enabled only while it is visible, so a hidden editor cannot take focus or
    ''' keyboard input.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.VisibleChanged
        If ComboBox_AutoComplete.Visible = False Then
            ComboBox_AutoComplete.Enabled = False
        Else
            ComboBox_AutoComplete.Enabled = True
        End If
    End Sub

    Private Sub wcWarrant_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Forwards the control's wheel events to the grid, so it can scroll.
            If gridlist IsNot Nothing Then gridlist.OnMouseWheel(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops after one refresh, so each run of RefreshBgColor, RefreshFontColor or DataIn calls
    ''' produces a single repaint.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            PictureBox1.Refresh()
            Timer1.Stop()
        Catch ex As Exception
            mdlMain.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Stores this instance in frmMainAppRef; each new instance overwrites it, so the most
        ' recently created control is the one referenced there.
        frmMainAppRef = Me
    End Sub

End Class
