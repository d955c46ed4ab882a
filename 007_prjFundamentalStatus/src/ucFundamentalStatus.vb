' Shows one symbol's fundamental figures (last price, P/E, P/BV, DPS, company text) and a set of
' graded status items laid out in three pairs of table panels. The host calls LoadControl, which
' requests the item definitions and market-status list through wsDetail. That completion builds
' dicCollectionStatus, fills sltMarketStatus, creates the rows on the UI thread, and then fetches
' the symbol set before loading, if there is one. GetWebService sends "symbol|market id|package"
' through ws, and that completion parses prices, item values and company text into fields before
' RefreshDataControls paints them. FlagGetWs lets only one request run at a time: it is cleared
' before each async call and restored in each completion's Finally, with both combos disabled in
' between. DataIn then applies streamed LE messages, recomputing P/E and P/BV from the stored EPS
' and book value.
Imports System.Net

Public Class ucFundamentalStatus
    '------------------------------------------------------------------------------------
    '	             Declare Variable & Object & Control
    '------------------------------------------------------------------------------------

    Private ListGaugeColor() As Color
    ''' <summary>
    ''' Parallel lists filled by the wsDetail completion: the name at index i in
    ''' ListMarketStatusName belongs to the ID at index i here. Every lookup goes through
    ''' ListMarketStatusID(ListMarketStatusName.IndexOf(name)), so the two lists must always be
    ''' cleared and appended together.
    ''' </summary>
    Private ListMarketStatusID As New List(Of String)
    Private ListMarketStatusName As New List(Of String)
    ''' <summary>
    ''' Set True only by LoadControl. Until then, style setters only store their values, and
    ''' SymbolList stores the symbol without fetching it.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' Keyed by the value ID from the wsDetail response. Each entry holds the item definition, its
    ''' own label and gauge controls, and the latest ValueStatus from the ws response.
    ''' </summary>
    Private dicCollectionStatus As New Dictionary(Of String, clsCollectionStatus)

    ''' <summary>
    ''' Two service instances so that each async completion goes to its own handler: ws carries
    ''' per-symbol data, wsDetail carries the item definitions and the market list. URL, proxy,
    ''' timeout and version settings are always applied to both.
    ''' </summary>
    Public WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents wsDetail As New TorneRel.Libraries.WebService.wsRef.Service

    ''' <summary>
    ''' Parser reused by DataIn for each broadcast text; MsgType and GetValue read the last message
    ''' passed to DataInMsg.
    ''' </summary>
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message

    ''' <summary>
    ''' Kept in step with PackageType. It is sent as the last field of the ws parameter and as the
    ''' only parameter of the wsDetail request.
    ''' </summary>
    Private enumPackageType As EnumPackageTypeId = EnumPackageTypeId.None

    ''' <summary>
    ''' True after the wheel scrolls the closed auto-complete combo, so SelectedValueChanged ignores
    ''' that selection change. It is reset by DropDown, by the wheel while the list is open, and
    ''' when the text is cleared.
    ''' </summary>
    Private FlagMouseWheel As Boolean
    ''' <summary>
    ''' Set by SelectedValueChanged so that the next Return in KeyDown does not fetch a symbol that
    ''' was just selected; KeyDown then resets it to False.
    ''' </summary>
    Private FlagKeyDown As Boolean
    ''' <summary>
    ''' Request guard: True means idle. Readers skip work while a request is in flight, and
    ''' CheckShareType also clears it briefly so that its own combo changes do not start a request.
    ''' </summary>
    Private FlagGetWs As Boolean
    ''' <summary>
    ''' Records whether a symbol was already set when LoadControl ran. The wsDetail completion then
    ''' loads that symbol once the market list exists.
    ''' </summary>
    Private FlagLoadControl As Boolean
    ''' <summary>
    ''' FlagSymbolSet tells which item set sltMarketStatus shows (True = full list without "MAI",
    ''' False = only "MAI"). bSetMarketType records that one of these sets is applied;
    ''' CheckShareType uses the pair to avoid rebuilding the combo for every fetch.
    ''' </summary>
    Private FlagSymbolSet As Boolean
    Private bSetMarketType As Boolean

    Private WithEvents oFrmRanking As frmRanking

    ''' <summary>
    ''' Price fields from the first section of the ws response. CompareColorValue compares dbLast
    ''' with dbPrev, dbCeiling and dbFloor to choose the colour of the last price.
    ''' </summary>
    Private dbLast As Double
    Private dbPrev As Double
    Private dbCeiling As Double
    Private dbFloor As Double

    Private dbPE As Double
    Private dbPBV As Double
    Private dbDPS As Double

    ''' <summary>
    ''' Divisors kept from the ws response so that DataIn can recompute P/E and P/BV from a new last
    ''' price without another request.
    ''' </summary>
    Private dbEPS As Double
    Private dbBookNetVal As Double


    ''' <summary>
    ''' Decoded third section of the ws response; RefreshDataControls shows "N/A" when it is empty.
    ''' </summary>
    Private TextCompanyInfo As String

#Region "-----------------------------| Event Declaration |-------------------------------------"

    Public Event Activated()
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event GetTitleSymbol(ByVal Symbol As String, ByVal ShareType As String)
    Public Event ItemChange()
    Public Event EnableLoading()
    Public Event Disableloading()
    Public Event DoubleClickCell(ByVal Symbol As String, ByVal Type As String)

    Public Delegate Sub AddPanelHandler()
    Public Delegate Sub NewSizeHandler(ByVal RefControl As Object, ByVal Width As Integer, ByVal Height As Integer)
    Public Delegate Sub PaintSymbolHandler(ByVal e As Graphics)

#End Region

#Region "------------------------------| Variable Properties |----------------------------------"
    Private m_FontSize As Int32
    Private m_FontName As String
    Private m_PackageType As String

    Private m_AutoComplete As Boolean
    Private m_KeyAuth As String
    Private m_URL As String

    Private m_Symbol As String
    Private m_MarketStatus As String

    Private m_UpColor As System.Drawing.Color
    Private m_NoChgColor As System.Drawing.Color
    Private m_DownColor As System.Drawing.Color
    Private m_CeilingColor As System.Drawing.Color
    Private m_FloorColor As System.Drawing.Color

    Private m_VolumeColor As System.Drawing.Color
    Private m_ValueColor As System.Drawing.Color
    Private m_BgColor As System.Drawing.Color

    Private m_SortHeaderColor As System.Drawing.Color
    Private m_GridColor As System.Drawing.Color

    Private m_HeaderBgColor As System.Drawing.Color
    Private m_FontHeaderColor As System.Drawing.Color
    Private m_SubHeaderBgColor As System.Drawing.Color

    Private m_SymbolSetOnly As New List(Of String)

#Region "-------------------------| Common (Font & Bg Color) |-------------------------------"

    Public Property SortHeaderBgColor() As System.Drawing.Color
        Get
            SortHeaderBgColor = m_SortHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_SortHeaderColor = value
        End Set
    End Property

    Public Property SymbolSetOnly() As List(Of String)
        Get
            Return m_SymbolSetOnly
        End Get
        Set(ByVal value As List(Of String))
            m_SymbolSetOnly = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts a value only if it is in the auto-complete source, so an empty or unknown
    ''' symbol is ignored and the old one is kept. The fetch happens only after LoadControl; before
    ''' that the value is stored and loaded later through FlagLoadControl.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            SymbolList = m_Symbol
        End Get
        Set(ByVal Value As String)
            If m_Symbol <> Value Then
                If CheckInAutoComplete(Value) Then
                    m_Symbol = Value
                    If bLoaded Then
                        If Value.Trim <> "" Then
                            GetWebService()
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the market-status ID, not the display name. The ws completion writes the ID of the
    ''' selected name here, and CheckShareType and the wsDetail completion use it to restore the
    ''' selection.
    ''' </summary>
    Public Property MarketStatus() As String
        Get
            MarketStatus = m_MarketStatus
        End Get
        Set(ByVal Value As String)
            If m_MarketStatus <> Value Then
                m_MarketStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Base size for all derived fonts: SetFont adds 2 or 1 to it, and PaintTextSymbol adds 22. The
    ''' ranking form restyles itself too, if it exists.
    ''' </summary>
    Public Property FontSize() As Int32
        Get
            FontSize = m_FontSize
        End Get
        Set(ByVal Value As Int32)
            If m_FontSize <> Value Then
                m_FontSize = Value
                If bLoaded Then
                    SetFont()
                    If oFrmRanking IsNot Nothing Then oFrmRanking.SetStyleForm()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            FontName = m_FontName
        End Get
        Set(ByVal Value As String)
            If m_FontName <> Value Then
                m_FontName = Value
                If bLoaded Then
                    SetFont()
                    If oFrmRanking IsNot Nothing Then oFrmRanking.SetStyleForm()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The inner bLoaded test repeats the outer one; both setters run only after LoadControl.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            BgColor = m_BgColor
        End Get
        Set(ByVal Value As Color)
            If m_BgColor <> Value Then
                m_BgColor = Value
                If bLoaded Then
                    SetBgColor()
                    If bLoaded Then
                        If oFrmRanking IsNot Nothing Then oFrmRanking.SetStyleForm()
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The header and grid colours below affect only the ranking form; nothing in this control
    ''' reads them.
    ''' </summary>
    Public Property SubHeaderBgColor() As Color
        Get
            SubHeaderBgColor = m_SubHeaderBgColor
        End Get
        Set(ByVal Value As Color)
            If m_SubHeaderBgColor <> Value Then
                m_SubHeaderBgColor = Value
                If bLoaded Then
                    If oFrmRanking IsNot Nothing Then
                        oFrmRanking.SetStyleForm()
                    End If
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Color
        Get
            FontHeaderColor = m_FontHeaderColor
        End Get
        Set(ByVal Value As Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                If bLoaded Then
                    If oFrmRanking IsNot Nothing Then
                        oFrmRanking.SetStyleForm()
                    End If
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Color
        Get
            HeaderBgColor = m_HeaderBgColor
        End Get
        Set(ByVal Value As Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If bLoaded Then
                    If oFrmRanking IsNot Nothing Then
                        oFrmRanking.SetStyleForm()
                    End If
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As Color)
            If Value <> m_GridColor Then
                m_GridColor = Value
                If bLoaded Then
                    If oFrmRanking IsNot Nothing Then
                        oFrmRanking.SetStyleForm()
                    End If
                End If
            End If

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Each price colour setter repaints the title and value labels through CompareColorValue,
    ''' which reads the colour properties back at call time.
    ''' </summary>
    Public Property UpColor() As Color
        Get
            UpColor = m_UpColor
        End Get
        Set(ByVal Value As Color)
            If m_UpColor <> Value Then
                m_UpColor = Value
                If bLoaded Then
                    Call CompareColorValue()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As Color
        Get
            NoChgColor = m_NoChgColor
        End Get
        Set(ByVal Value As Color)
            If m_NoChgColor <> Value Then
                m_NoChgColor = Value
                If bLoaded Then
                    Call CompareColorValue()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As Color
        Get
            DownColor = m_DownColor
        End Get
        Set(ByVal Value As Color)
            If m_DownColor <> Value Then
                m_DownColor = Value
                If bLoaded Then
                    Call CompareColorValue()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As Color
        Get
            CeilingColor = m_CeilingColor
        End Get
        Set(ByVal Value As Color)
            If m_CeilingColor <> Value Then
                m_CeilingColor = Value
                If bLoaded Then
                    Call CompareColorValue()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As Color
        Get
            FloorColor = m_FloorColor
        End Get
        Set(ByVal Value As Color)
            If m_FloorColor <> Value Then
                m_FloorColor = Value
                If bLoaded Then
                    Call CompareColorValue()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As Color
        Get
            VolumeColor = m_VolumeColor
        End Get
        Set(ByVal Value As Color)
            If m_VolumeColor <> Value Then
                m_VolumeColor = Value
                If bLoaded Then
                    Call CompareColorValue()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As Color
        Get
            ValueColor = m_ValueColor
        End Get
        Set(ByVal Value As Color)
            If m_ValueColor <> Value Then
                m_ValueColor = Value
                If bLoaded Then
                    Call CompareColorValue()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A numeric string is stored and converted to the enum, so "3" gives enumPackageType 3. An
    ''' empty or non-numeric value stores "" and None, so the next requests send None's number.
    ''' </summary>
    Public Property PackageType() As String
        Get
            PackageType = m_PackageType
        End Get
        Set(ByVal Value As String)
            If Value <> "" AndAlso IsNumeric(Value) Then
                m_PackageType = Value
                enumPackageType = CInt(Value)
            Else
                m_PackageType = ""
                enumPackageType = EnumPackageTypeId.None
            End If
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            KeyAuth = m_KeyAuth
        End Get
        Set(ByVal Value As String)
            If m_KeyAuth <> Value Then
                m_KeyAuth = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The URL is pushed to both service instances at once, so requests after the change go to the
    ''' new endpoint.
    ''' </summary>
    Public Property URL() As String
        Get
            URL = m_URL
        End Get
        Set(ByVal Value As String)
            If m_URL <> Value Then
                m_URL = Value

                ws.Url = m_URL
                wsDetail.Url = m_URL
            End If
        End Set
    End Property

    ''' <summary>
    ''' Switches the combo between DropDown with Suggest and Simple with no completion. It also
    ''' decides which key handler acts on Enter: KeyDown when True, KeyPress when False.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            AutoComplete = m_AutoComplete
        End Get
        Set(ByVal Value As Boolean)
            If m_AutoComplete <> Value Then
                m_AutoComplete = Value
                Call initialAutoComplete()
            End If
        End Set
    End Property

#Region "-----------------------------------------| Method Transfer Value |------------------------------------------------"
    ''' <summary>
    ''' Each connection setting in this group is copied to both service instances and then makes an
    ''' open ranking form rebuild its own service. Setting them before the ranking form exists
    ''' affects only this control's two instances.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal value As WebProxy)
            ws.Proxy = value
            wsDetail.Proxy = value

            If oFrmRanking IsNot Nothing Then
                oFrmRanking.InitialWebService()
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
            wsDetail.Timeout = value

            If oFrmRanking IsNot Nothing Then
                oFrmRanking.InitialWebService()
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
            wsDetail.MyKeepAlive = value

            If oFrmRanking IsNot Nothing Then
                oFrmRanking.InitialWebService()
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
            wsDetail.SoapVersion = value

            If oFrmRanking IsNot Nothing Then
                oFrmRanking.InitialWebService()
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            ws.MyHttpVersion = value
            wsDetail.MyHttpVersion = value

            If oFrmRanking IsNot Nothing Then
                oFrmRanking.InitialWebService()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Replaces the designer combo. The Handles clauses in this class are bound to the field, so
    ''' assigning a new combo moves those handlers to it.
    ''' </summary>
    Public Property ComboBoxAutoComplete() As ComboBox
        Get
            ComboBoxAutoComplete = cmbAutoCompleted
        End Get
        Set(ByVal Value As ComboBox)
            cmbAutoCompleted = Value
        End Set
    End Property

    Public Property ComboBoxMarketStatus() As ComboBox
        Get
            ComboBoxMarketStatus = sltMarketStatus
        End Get
        Set(ByVal Value As ComboBox)
            sltMarketStatus = Value
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Raised both here and by EventClick, which also handles cmbAutoCompleted.Click, so one click
    ''' raises Activated twice.
    ''' </summary>
    Private Sub cmbAutoCompleted_Click(sender As Object, e As EventArgs) Handles cmbAutoCompleted.Click
        RaiseEvent Activated()
    End Sub

#Region "----------------------------| ComboBoxAutoComplete Event |----------------------------------"

    ''' <summary>
    ''' Opening the list cancels the wheel flag, so a choice made in the open list is treated as a
    ''' real selection.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_DropDown(sender As Object, e As System.EventArgs) Handles cmbAutoCompleted.DropDown
        FlagMouseWheel = False
    End Sub

    ''' <summary>
    ''' Enter path used only when AutoComplete is on and no selection just happened. Empty text
    ''' clears all data, and an unknown symbol is ignored. A symbol equal to the current one is not
    ''' fetched again; otherwise m_Symbol is set directly, without the property's checks, before
    ''' GetWebService.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbAutoCompleted.KeyDown
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Return And m_AutoComplete = True And FlagKeyDown = False Then
                Dim MyText As String = ""
                MyText = cmbAutoCompleted.Text.ToUpper
                ' Blank text on Enter clears the whole view instead of fetching.
                If MyText = "" Then
                    Call ClearData()
                    FlagMouseWheel = False
                    Exit Sub
                End If
                If CheckInAutoComplete(MyText) = False Then Exit Sub
                If MyText <> SymbolList Then
                    m_Symbol = MyText
                    Call GetWebService()
                End If
            End If
            FlagKeyDown = False
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_KeyDown", myEX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter path used only when AutoComplete is off, matching on character 13 in KeyPress instead
    ''' of KeyDown. Otherwise it follows the same rules as the KeyDown path.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbAutoCompleted.KeyPress
        Try
            If Asc(e.KeyChar) = 13 And m_AutoComplete = False Then
                Dim MyText As String = ""
                MyText = cmbAutoCompleted.Text.ToUpper
                If MyText = "" Then
                    Call ClearData()
                    FlagMouseWheel = False
                    Exit Sub
                End If
                If CheckInAutoComplete(MyText) = False Then Exit Sub
                If MyText <> SymbolList Then
                    m_Symbol = MyText
                    Call GetWebService()
                End If
                FlagKeyDown = False
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_KeyPress", myEX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches a symbol picked from the list when AutoComplete is on and the change did not come
    ''' from the mouse wheel. Text is trimmed and uppercased, so " abc " is checked as "ABC".
    ''' FlagKeyDown is set even for unknown text, so the next Return only resets the flag.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbAutoCompleted.SelectedValueChanged
        If m_AutoComplete = True And FlagMouseWheel = False Then
            Dim MyText As String = UCase(Trim(cmbAutoCompleted.Text))
            If CheckInAutoComplete(MyText) = True Then
                FlagKeyDown = True
                If MyText <> SymbolList Then
                    m_Symbol = MyText
                    Call GetWebService()
                End If
            End If
            FlagKeyDown = True
        End If
    End Sub

    ''' <summary>
    ''' The wheel on the closed combo changes its selection; flagging that lets SelectedValueChanged
    ''' ignore it. While the list is open, the wheel only scrolls the list, so the flag is cleared.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cmbAutoCompleted.MouseWheel
        If cmbAutoCompleted.DroppedDown = True Then
            FlagMouseWheel = False
        Else
            FlagMouseWheel = True
        End If
    End Sub

#End Region

#Region "------------------------------------------| Form's Event |---------------------------------------------------"
    Private Sub ucFundamentalStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Applies the minimum panel size once at load; later sizes go through the Timer1 debounce.
        Call Me.resizeEnd()
    End Sub

    ''' <summary>
    ''' Meant to be called by the host after URL, KeyAuth, PackageType and the fonts are set. It
    ''' marks the control loaded and idle, then starts the definitions request; the symbol fetch
    ''' waits for that completion.
    ''' </summary>
    Public Sub LoadControl()
        Try
            SetFont()
            SetWidthlblCompanyInfo()

            bLoaded = True
            FlagGetWs = True
            ' A symbol set before load makes the wsDetail completion fetch it once the market list
            ' is ready.
            If m_Symbol <> "" Then
                FlagLoadControl = True
            Else
                FlagLoadControl = False
            End If
            Call GetWebserviceDetail()
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", myEX.Message)
        End Try
    End Sub

#End Region

#Region "------------------------------------| SetStyleForm |---------------------------------------------"

    ''' <summary>
    ''' Derives three sizes from FontSize: titles at +2 bold, price values at +2 regular, item name
    ''' and value labels at +1 bold, with company text at the base size. With FontSize 10, titles
    ''' and prices are 12, item labels 11 and company text 10.
    ''' </summary>
    Private Sub SetFont()
        Try
            Dim stFontDataLabel As New Font(m_FontName, m_FontSize + 2)
            Dim stFontTitile As New Font(m_FontName, m_FontSize + 2, FontStyle.Bold, GraphicsUnit.Point, CType(222, Byte))
            Dim stFontValue As New Font(m_FontName, m_FontSize + 1, FontStyle.Bold, GraphicsUnit.Point, CType(222, Byte))

            lblTitleLast.Font = stFontTitile

            lblTitlePE.Font = stFontTitile
            lblTitlePBV.Font = stFontTitile
            lblTitleDPS.Font = stFontTitile
            lblLast.Font = stFontDataLabel

            lblPE.Font = stFontDataLabel
            lblPBV.Font = stFontDataLabel
            lblDPS.Font = stFontDataLabel
            lblCompanyInfo.Font = New Font(m_FontName, m_FontSize)

            ' Set Font for dictionary status
            If dicCollectionStatus IsNot Nothing Then
                If dicCollectionStatus.Count > 0 Then
                    Dim strKey As String, objControlStatus As clsControls
                    stFontDataLabel = New Font(m_FontName, m_FontSize)
                    For Each strKey In dicCollectionStatus.Keys
                        objControlStatus = dicCollectionStatus(strKey).ControlsStatus
                        If objControlStatus IsNot Nothing Then
                            objControlStatus.lblName.Font = stFontValue
                            objControlStatus.lblValue.Font = stFontValue
                        End If
                    Next
                End If
            End If
            ' Repaints the symbol picture so PaintTextSymbol uses the new font.
            PicSymbol.Refresh()
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub SetFont", myEX.Message)
        End Try
    End Sub

    Private Sub SetBgColor()
        Try
            Me.BackColor = m_BgColor
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor", myEX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills ListGaugeColor with ten fixed ARGB colours in a fixed order.
    ''' </summary>
    Private Sub SetStyleColorGauge()
        ListGaugeColor = New Color() {Color.FromArgb(220, 21, 32), Color.FromArgb(230, 31, 36), Color.FromArgb(241, 89, 41), Color.FromArgb(244, 122, 47), Color.FromArgb(247, 151, 56), Color.FromArgb(239, 177, 63), Color.FromArgb(154, 184, 70), Color.FromArgb(71, 180, 73), Color.FromArgb(60, 170, 73), Color.FromArgb(52, 165, 72)}
    End Sub
#End Region

#Region "----------------------------| Method Control |------------------------------------"

    ''' <summary>
    ''' Shows the market list that fits the symbol, makes sure a market is selected, and then, if
    ''' idle, sends "symbol|market ID|package number". Example: symbol "ABC", selected name mapped
    ''' to ID "2", package 3 gives "ABC|2|3". The combos stay disabled until the ws completion.
    ''' </summary>
    Private Sub GetWebService()
        Try
            CheckShareType(SymbolList)

            ' Check market to design index equal 0
            If sltMarketStatus.SelectedIndex = -1 OrElse sltMarketStatus.Text Is Nothing OrElse sltMarketStatus.Text = "" Then
                sltMarketStatus.SelectedIndex = 0
            End If
            If FlagGetWs Then
                ' Fetches when a symbol is set, or when the selected market's ID differs from the
                ' stored MarketStatus.
                If SymbolList <> "" OrElse (ListMarketStatusID IsNot Nothing AndAlso ListMarketStatusName.Contains(Me.sltMarketStatus.Text) AndAlso ListMarketStatusID(ListMarketStatusName.IndexOf(Me.sltMarketStatus.Text)) <> MarketStatus) Then
                    Dim Parameter As String = ""
                    FlagGetWs = False
                    Parameter = SymbolList & "|" & ListMarketStatusID(ListMarketStatusName.IndexOf(Me.sltMarketStatus.Text)) & "|" & enumPackageType
                    RaiseEvent EnableLoading()
                    DisableCombobox()

                    ws.ReturnValueAsync(Me.KeyAuth, "0114", Parameter)
                End If
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Function GetWebService ", myEX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for the item definitions and the market list for the current package. The guard drops
    ''' the call if another request is still in flight.
    ''' </summary>
    Private Sub GetWebserviceDetail()
        Try
            If FlagGetWs Then
                FlagGetWs = False
                RaiseEvent EnableLoading()
                Call DisableCombobox()

                wsDetail.ReturnValueAsync(Me.KeyAuth, "0113", CStr(enumPackageType))
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub GetWebserviceDetail ", myEX.Message)
        End Try
    End Sub

#End Region

#Region "--------------------------------------| AC |-----------------------------------------"

    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                cmbAutoCompleted.DropDownStyle = ComboBoxStyle.DropDown
                cmbAutoCompleted.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                cmbAutoCompleted.DropDownStyle = ComboBoxStyle.Simple
                cmbAutoCompleted.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete ", myEX.Message)
        End Try
    End Sub

#End Region

#Region "------------------------------| WebService Event |----------------------------------------"

    ''' <summary>
    ''' Turns the escape tokens in the company text back into characters, "&amp;166" before the
    ''' others, so "A&amp;44B" becomes "A,B". Although Value is ByRef, the ws completion passes a
    ''' Trim result, so only the return value is used.
    ''' </summary>
    Private Function Decode(ByRef Value As String) As String
        Dim tempValue As String = ""
        Try
            tempValue = Replace(Value, "&166", "|")
            tempValue = Replace(tempValue, "&59", ";")
            tempValue = Replace(tempValue, "&44", ",")
            tempValue = Replace(tempValue, "&34", """")
            tempValue = Replace(tempValue, "&39", "'")
            tempValue = Replace(tempValue, "&58", ":")
            tempValue = Replace(tempValue, "&35", "#")
            tempValue = Replace(tempValue, "&nbsp;", " ")
            tempValue = Replace(tempValue, "&gt;", ">")
            tempValue = Replace(tempValue, "&lt;", "<")
            Value = tempValue
        Catch ex As Exception
        End Try
        Return Value
    End Function


    ''' <summary>
    ''' Parses the ws reply, split on "#". Section 0 holds nine ";" fields: last, P/E, P/BV, DPS,
    ''' EPS, book value, previous, ceiling, floor. Section 1 holds "|"-separated items whose fields
    ''' 1 to 4 are value ID, value, grade and level. Section 2 is the company text. Labels are
    ''' refreshed on the UI thread, and then the host events fire. An empty reply changes nothing
    ''' except the Finally steps.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(sender As Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim iData As Integer
            Dim strReturn As String = e.Result.Trim()
            If strReturn <> "" Then
                Dim DataArr() As String
                Dim DataArr2() As String
                Dim DataArr3() As String

                Dim DataArr4() As String

                Dim strListType As String = ""

                Dim strValueID As String
                DataArr = strReturn.Split("#")
                DataArr2 = DataArr(0).Split(";")
                strListType = ""
                ' Shows the fetched symbol uppercased in the combo, whether it came from typing,
                ' selection or the property.
                Me.cmbAutoCompleted.Text = m_Symbol.ToUpper
                ' Stores the ID of the selected market so a later change of selection can be
                ' detected in GetWebService.
                MarketStatus = ListMarketStatusID(ListMarketStatusName.IndexOf(Me.sltMarketStatus.Text))

                ' ChkVal turns empty or non-numeric fields into 0, so a missing price shows as
                ' 0.00, and a zero last or previous price gives the no-change colour.
                dbLast = ChkVal(DataArr2(0))

                dbPE = ChkVal(DataArr2(1))
                dbPBV = ChkVal(DataArr2(2))
                dbDPS = ChkVal(DataArr2(3))

                dbEPS = ChkVal(DataArr2(4))
                dbBookNetVal = ChkVal(DataArr2(5))

                dbPrev = ChkVal(DataArr2(6))
                dbCeiling = ChkVal(DataArr2(7))
                dbFloor = ChkVal(DataArr2(8))

                ' Blanks every item's value first, so an item missing from this reply shows "N/A"
                ' and no gauge image instead of the previous symbol's data.
                For Each strValueID In dicCollectionStatus.Keys
                    dicCollectionStatus(strValueID).ValueStatus = New clsStatusValue
                Next

                ' Set value in collection
                If DataArr(1).Trim <> "" Then
                    DataArr3 = DataArr(1).Split("|")
                    For iData = 0 To UBound(DataArr3)
                        DataArr4 = DataArr3(iData).Split(";")
                        ' Items with an empty ID, or with an ID the definitions did not list, are
                        ' skipped.
                        If DataArr4(1) <> "" Then
                            If dicCollectionStatus.ContainsKey(DataArr4(1)) Then
                                With dicCollectionStatus(DataArr4(1))
                                    .ValueStatus.Value = DataArr4(2)
                                    .ValueStatus.Grade = DataArr4(3)
                                    .ValueStatus.Level = DataArr4(4)
                                    ' Turns the grade letter into its 0 to 9 rank, so "B+" stores
                                    ' 7.
                                    .ValueStatus.GradeValue = Me.GetGradeValue(.ValueStatus.Grade)
                                End With
                            End If
                        End If
                    Next
                End If
                ' Get company information
                If DataArr(2).Trim <> "" Then
                    TextCompanyInfo = Decode(DataArr(2).Trim)
                Else
                    TextCompanyInfo = ""
                End If

                ' This handler may run off the UI thread, so the label updates are marshalled
                ' through Invoke.
                Me.Invoke(New AddPanelHandler(AddressOf Me.RefreshDataControls))
                RaiseEvent ItemChange()
                RaiseEvent StartGetWs(m_Symbol, "SET")
                ' A symbol in SymbolSetOnly is reported as "SET", any other as "MAI"; the host
                ' uses this for GetTitleSymbol.
                If m_SymbolSetOnly IsNot Nothing AndAlso m_SymbolSetOnly.Contains(Me.SymbolList) Then
                    strListType = "SET"
                Else
                    strListType = "MAI"
                End If
                RaiseEvent GetTitleSymbol(Me.SymbolList, strListType)
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", myEX.Message)
        Finally
            cmbAutoCompleted.Focus()
            FlagGetWs = True
            RaiseEvent Disableloading()
            Call EnableCombobox()
            RaiseEvent LoadComplete("", "SET")
        End Try
    End Sub

    ''' <summary>
    ''' Parses the definitions reply, split on "#". Section 0 holds "|"-separated
    ''' "ID;group;name;grade unit" items, each given new controls; an existing ID is replaced, not
    ''' duplicated. Section 1 holds "ID;name" market pairs that rebuild the combo and the two
    ''' parallel lists. The rows are then added on the UI thread.
    ''' </summary>
    Private Sub wsDetail_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsDetail.ReturnValueCompleted
        Try
            Dim strReturn As String = e.Result.Trim()
            If strReturn <> "" Then
                Dim DataArray() As String, DataArrayType() As String, DataArrayMode() As String
                Dim objDetailStatus As clsCollectionStatus, strValueID As String
                Dim iValue As Integer
                Try
                    DataArray = strReturn.Split("#")

                    ' Set data detail 
                    DataArrayMode = DataArray(0).Split("|")
                    For iValue = 0 To UBound(DataArrayMode)
                        objDetailStatus = New clsCollectionStatus
                        DataArrayType = DataArrayMode(iValue).Split(";")
                        strValueID = DataArrayType(0)
                        objDetailStatus.GroupMode = DataArrayType(1)
                        objDetailStatus.Name = DataArrayType(2)
                        objDetailStatus.GradeUnit = DataArrayType(3)

                        objDetailStatus.ControlsStatus = New clsControls(Me, objDetailStatus, strValueID)
                        If dicCollectionStatus.ContainsKey(strValueID) Then
                            dicCollectionStatus(strValueID) = objDetailStatus
                        Else
                            dicCollectionStatus.Add(strValueID, objDetailStatus)
                        End If
                    Next
                    ' Set data marketStatus 
                    DataArrayMode = DataArray(1).Split("|")
                    ' FlagGetWs is still False here, so the selection changes below do not trigger
                    ' a fetch through sltMarketStatus_SelectedIndexChanged.
                    sltMarketStatus.Items.Clear()
                    ListMarketStatusID.Clear()
                    ListMarketStatusName.Clear()
                    For iValue = 0 To UBound(DataArrayMode)
                        DataArrayType = DataArrayMode(iValue).Split(";")
                        sltMarketStatus.Items.Add(DataArrayType(1).Trim)
                        ListMarketStatusID.Add(DataArrayType(0).Trim)
                        ListMarketStatusName.Add(DataArrayType(1).Trim)
                    Next
                    If sltMarketStatus.Items.Count > 0 Then
                        ' Restores the previously stored market if its ID still exists; otherwise
                        ' the first market is selected and its ID becomes MarketStatus.
                        If MarketStatus <> "" AndAlso ListMarketStatusID.Contains(MarketStatus) Then
                            sltMarketStatus.SelectedItem = ListMarketStatusName(ListMarketStatusID.IndexOf(MarketStatus))
                        Else
                            sltMarketStatus.SelectedIndex = 0
                            MarketStatus = ListMarketStatusID(ListMarketStatusName.IndexOf(Me.sltMarketStatus.Text))
                        End If
                    End If
                    Me.Invoke(New AddPanelHandler(AddressOf Me.AddDataToControls))
                Catch ex As Exception
                    RaiseEvent SendErrorMsg("Sub wsDetail_ReturnValueCompleted ", ex.Message)
                End Try
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub wsDetail_ReturnValueCompleted ", myEX.Message)
        Finally
            FlagGetWs = True
            RaiseEvent Disableloading()
            Call EnableCombobox()
            ' The symbol fetch waits until here so that the market list it looks up already
            ' exists.
            If FlagLoadControl = True Then
                Me.cmbAutoCompleted.Text = SymbolList
                Me.GetWebService()
            End If
            ' Hooks click and mouse handlers on the controls that now exist, item rows included.
            Me.SetEventControls()
        End Try
    End Sub

#End Region

#Region "--------------------------| Control Add Panel |------------------------------"

    ''' <summary>
    ''' Places each item's controls in the panel pair for its group mode "1", "2" or "3"; any other
    ''' mode leaves the item without rows. Each item adds one 32-point row to both panels, with name
    ''' and value in the status panel and gauge bar, gauge text and level in the gauge panel. Timer2
    ''' then makes all six panels visible.
    ''' </summary>
    Private Sub AddDataToControls()
        Try
            Dim sHeight As Single = 32
            If dicCollectionStatus IsNot Nothing Then
                If dicCollectionStatus.Count > 0 Then
                    Dim strValueId As String
                    Dim objValue As clsCollectionStatus
                    Dim MyControl As clsControls
                    Dim plStatusMode As TableLayoutPanel, plGagueMode As TableLayoutPanel
                    For Each strValueId In dicCollectionStatus.Keys
                        objValue = dicCollectionStatus(strValueId)
                        Select Case objValue.GroupMode
                            Case "1"
                                plStatusMode = plStatusMode1
                                plGagueMode = plGagueMode1
                            Case "2"
                                plStatusMode = plStatusMode2
                                plGagueMode = plGagueMode2
                            Case "3"
                                plStatusMode = plStatusMode3
                                plGagueMode = plGagueMode3
                            Case Else
                                Continue For
                        End Select

                        MyControl = objValue.ControlsStatus
                        MyControl.lblName.Text = objValue.Name
                        ' These two items get an underlined size-12 value with a hand cursor, and
                        ' their value ID in Tag. Double-clicking raises DoubleClickCell with that
                        ' ID.
                        If objValue.Name = "F-Score" OrElse objValue.Name = "G-Score" Then

                            MyControl.lblValue.Font = New Font(objValue.ControlsStatus.lblValue.Font.FontFamily, 12, FontStyle.Underline)
                            MyControl.lblValue.Tag = strValueId
                            MyControl.lblValue.Cursor = System.Windows.Forms.Cursors.Hand
                            AddHandler MyControl.lblValue.MouseDoubleClick, AddressOf Me.EventDoubleClick
                        End If


                        ' RowStyles.Add returns the new row's index. Both panels gain one row per
                        ' item, so the same index also addresses the matching gauge row.
                        Dim iStyle As Integer = plStatusMode.RowStyles.Add(New RowStyle(SizeType.Absolute, sHeight))
                        plGagueMode.RowStyles.Add(New RowStyle(SizeType.Absolute, sHeight))
                        plStatusMode.Controls.Add(MyControl.lblName, 0, iStyle)
                        plStatusMode.Controls.Add(MyControl.lblValue, 1, iStyle)
                        plGagueMode.Controls.Add(MyControl.GagueBar, 0, iStyle)
                        plGagueMode.Controls.Add(MyControl.GagueText, 1, iStyle)
                        plGagueMode.Controls.Add(MyControl.lblLevel, 2, iStyle)
                        MyControl = Nothing
                    Next

                    CompareColorValue()
                    Timer2.Enabled = True
                    Timer2.Start()
                End If
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub AddDataToControls ", myEX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the stored fields and item values into the labels. Numbers get two decimals or "N/A",
    ''' company text gets a five-space indent or "N/A", and gauge images follow each item's grade.
    ''' It must run on the UI thread; the ws completion reaches it through Invoke.
    ''' </summary>
    Private Sub RefreshDataControls()
        Try
            lblLast.Text = SetFormatNumber(dbLast)
            lblPE.Text = SetFormatNumber(dbPE)
            lblPBV.Text = SetFormatNumber(dbPBV)
            lblDPS.Text = SetFormatNumber(dbDPS)

            lblCompanyInfo.Text = "     " & ChkText(TextCompanyInfo)
            Call CompareColorValue()
            PicSymbol.Refresh()

            ' Update data into status controls
            If dicCollectionStatus IsNot Nothing AndAlso dicCollectionStatus.Count > 0 Then
                Dim objValue As clsCollectionStatus, strValueId As String
                For Each strValueId In dicCollectionStatus.Keys
                    objValue = dicCollectionStatus(strValueId)
                    objValue.ControlsStatus.lblValue.Text = SetFormatNumber(objValue.ValueStatus.Value)
                    objValue.ControlsStatus.lblLevel.Text = objValue.ValueStatus.Level.Trim
                    ' Grades outside A+ to D, such as "E" or blank, return Nothing and clear the
                    ' gauge image.
                    objValue.ControlsStatus.GagueBar.BackgroundImage = ChkGradeBar(objValue.ValueStatus.Grade)
                    objValue.ControlsStatus.GagueText.BackgroundImage = ChkGradeText(objValue.ValueStatus.Grade)
                Next
            End If

        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub RefreshDataControls ", myEX.Message)
        End Try
    End Sub

#End Region

#Region "------------------------------| Compare & Calculate Price |-------------------------------"

    ''' <summary>
    ''' Picks the last-price colour in this order: ceiling, floor, up, down, no change. A zero last
    ''' or previous price always gives no change. Example: previous 10, ceiling 13, floor 7: last
    ''' 10.5 gives UpColor, last 13 gives CeilingColor although it is also above 10, and last 10
    ''' gives NoChgColor. The P/E, P/BV and DPS labels always take ValueColor.
    ''' </summary>
    Private Sub CompareColorValue()
        Try
            Dim dbColor As Color
            If dbLast <> 0 AndAlso dbPrev <> 0 Then
                If dbLast = dbCeiling Then
                    dbColor = CeilingColor
                ElseIf dbLast = dbFloor Then
                    dbColor = FloorColor
                ElseIf dbLast > dbPrev Then
                    dbColor = UpColor
                ElseIf dbLast < dbPrev Then
                    dbColor = DownColor
                Else
                    dbColor = NoChgColor
                End If
            Else
                dbColor = NoChgColor
            End If

            lblTitleLast.ForeColor = dbColor
            lblTitlePE.ForeColor = m_ValueColor
            lblTitlePBV.ForeColor = m_ValueColor
            lblTitleDPS.ForeColor = m_ValueColor

            lblLast.ForeColor = dbColor
            lblPE.ForeColor = m_ValueColor
            lblPBV.ForeColor = m_ValueColor
            lblDPS.ForeColor = m_ValueColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CompareColorValue", ex.Message)
        End Try
    End Sub

#End Region

#Region "----------------------------------| Check Value |-----------------------------------------"

    ''' <summary>
    ''' Returns "N/A" for Nothing or "" and the text unchanged otherwise.
    ''' </summary>
    Private Function ChkText(ByVal Text As String) As String
        Dim strText As String = "N/A"
        Try
            If Text IsNot Nothing Then
                If Text <> "" Then
                    strText = Text
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ChkText ", ex.Message)
        End Try
        Return strText
    End Function


    ''' <summary>
    ''' Case-insensitive map from grade to bar image; a grade without a case, including "E" and
    ''' "E+", returns Nothing. ChkGradeText below uses the same cases with the active images.
    ''' </summary>
    Private Function ChkGradeBar(ByVal Grade As String) As Image
        Dim myImage As Image = Nothing
        Try
            If Grade IsNot Nothing Then
                If Grade <> "" Then
                    Select Case Grade.ToUpper
                        Case "A+"
                            myImage = My.Resources.a_plus
                        Case "A"
                            myImage = My.Resources.a
                        Case "B+"
                            myImage = My.Resources.b_plus
                        Case "B"
                            myImage = My.Resources.b
                        Case "C+"
                            myImage = My.Resources.c_plus
                        Case "C"
                            myImage = My.Resources.c
                        Case "D+"
                            myImage = My.Resources.d_plus
                        Case "D"
                            myImage = My.Resources.d
                    End Select
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ChkGrade ", ex.Message)
        End Try
        Return myImage
    End Function

    Private Function ChkGradeText(ByVal Grade As String) As Image
        Dim myImage As Image = Nothing
        Try
            If Grade IsNot Nothing Then
                If Grade <> "" Then
                    Select Case Grade.ToUpper
                        Case "A+"
                            myImage = My.Resources.aplus_active
                        Case "A"
                            myImage = My.Resources.a_active
                        Case "B+"
                            myImage = My.Resources.bplus_active
                        Case "B"
                            myImage = My.Resources.b_active
                        Case "C+"
                            myImage = My.Resources.cplus_active
                        Case "C"
                            myImage = My.Resources.c_active
                        Case "D+"
                            myImage = My.Resources.dplus_active
                        Case "D"
                            myImage = My.Resources.d_active
                    End Select
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ChkGrade ", ex.Message)
        End Try
        Return myImage
    End Function

    ''' <summary>
    ''' Empty or non-numeric input gives "N/A"; otherwise two decimals with culture grouping, so
    ''' "1234.5" gives "1,234.50" where the culture groups with commas. Double arguments are
    ''' converted to String by the call.
    ''' </summary>
    Private Function SetFormatNumber(ByVal num As String) As String
        If num = "" OrElse Not IsNumeric(num) Then Return "N/A"
        Return FormatNumber(CDbl(num), 2)
    End Function

    ''' <summary>
    ''' Moves focus to the symbol box only when no request is running, because the combo is disabled
    ''' during one.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            If FlagGetWs = False Then Exit Sub
            cmbAutoCompleted.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpacebar", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exact match against the combo's AutoCompleteCustomSource, and "" is never accepted. Callers
    ''' uppercase typed text, so entries must be stored in the same case to match.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        If text <> "" Then
            If cmbAutoCompleted.AutoCompleteCustomSource.Contains(text) = True Then
                Return True
            End If
        End If
        Return False
    End Function

    '=======================================================================================================================================
    '= Get Grade Value Function
    '= Purpose : Get grade value
    '=======================================================================================================================================
    Private Function GetGradeValue(ByVal strGrade As String) As Integer
        ' Ranks grades from "E" = 0 up to "A+" = 9, ignoring case, so "b+" gives 7. An unknown
        ' grade also gives 0, the same as "E".
        Select Case strGrade.ToUpper
            Case "E"
                Return 0
            Case "E+"
                Return 1
            Case "D"
                Return 2
            Case "D+"
                Return 3
            Case "C"
                Return 4
            Case "C+"
                Return 5
            Case "B"
                Return 6
            Case "B+"
                Return 7
            Case "A"
                Return 8
            Case "A+"
                Return 9
        End Select
        Return 0
    End Function
#End Region

#Region "-------------------------------------------| Combobox |---------------------------------------------------------"

    ''' <summary>
    ''' Both combos stay disabled while a request is in flight, so the symbol and the market cannot
    ''' change under it.
    ''' </summary>
    Private Sub DisableCombobox()
        Try
            cmbAutoCompleted.Enabled = False
            sltMarketStatus.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EnableCombobox()
        Try
            cmbAutoCompleted.Enabled = True
            sltMarketStatus.Enabled = True
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "---------------------------------| sltMarketStatus.SelectedIndexChanged |------------------------------------------"

    ''' <summary>
    ''' Caps the company label's width at the top panel's width minus 20, with height 0 meaning no
    ''' height limit, so the text wraps inside the panel. A call from another thread re-runs itself
    ''' through Invoke.
    ''' </summary>
    Private Sub SetWidthlblCompanyInfo()
        Try
            If lblCompanyInfo.InvokeRequired Then
                Invoke(New AddPanelHandler(AddressOf SetWidthlblCompanyInfo))
            Else
                lblCompanyInfo.MaximumSize = New System.Drawing.Size(plTop.Width - 20, 0)
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub SetWidthlblCompanyInfo ", myEX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A market change fetches again only for a valid symbol and only when idle. CheckShareType and
    ''' the wsDetail completion clear FlagGetWs while they change the selection, so their changes do
    ''' not reach here.
    ''' </summary>
    Private Sub sltMarketStatus_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles sltMarketStatus.SelectedValueChanged
        Try
            If m_Symbol <> "" AndAlso CheckInAutoComplete(m_Symbol) AndAlso FlagGetWs Then
                Call GetWebService()
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub sltMarketStatus_SelectedIndexChanged ", myEX.Message)
        End Try
    End Sub

#End Region



#Region "-------------------------------|  Timer  |-----------------------------------"

    ''' <summary>
    ''' Resets the view to an empty symbol. Ceiling and floor are set to 99999 and -99999, so a
    ''' zeroed last price never matches either. The market combo goes back to the full list, every
    ''' item value is blanked, and the labels show "N/A".
    ''' </summary>
    Private Sub ClearData()
        Try
            m_Symbol = ""
            dbLast = 0
            dbPrev = 0
            dbCeiling = 99999
            dbFloor = -99999

            dbPE = 0
            dbPBV = 0
            dbDPS = 0

            lblCompanyName.Text = ""
            lblCompanyInfo.Text = ""
            TextCompanyInfo = ""

            Call ClearComboboxMarketType()

            ' Clear data status
            Dim strKey As String
            If dicCollectionStatus IsNot Nothing AndAlso dicCollectionStatus.Count > 0 Then
                For Each strKey In dicCollectionStatus.Keys
                    dicCollectionStatus(strKey).ValueStatus = New clsStatusValue
                Next
            End If

            Call RefreshDataControls()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearData ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a streamed message only when idle, a symbol is shown, and the message's symbol field
    ''' equals it. For an "LE" message the new last price gives P/E = last / EPS and P/BV = last /
    ''' book value, each 0 when its divisor is 0. Example: EPS 2.5, book value 20, last 30 gives P/E
    ''' 12 and P/BV 1.5. A last price of 0 or below sets both to 0.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            If Text <> "" Then
                If FlagGetWs = False Then Exit Sub
                If m_Symbol = "" Then Exit Sub
                oMsg.DataInMsg(Text)
                If m_Symbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SymbolStatus) Then
                    Select Case oMsg.MsgType
                        Case "LE"
                            Dim dbTempLast As Double = dbLast, dbTempPBV As Double = dbPBV, dbTempPE As Double = dbPE

                            dbLast = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Last))
                            If dbLast > 0 Then
                                If dbEPS <> 0 Then
                                    dbPE = dbLast / dbEPS
                                Else
                                    dbPE = 0
                                End If

                                If dbBookNetVal <> 0 Then
                                    dbPBV = dbLast / dbBookNetVal
                                Else
                                    dbPBV = 0
                                End If
                            Else
                                dbPE = 0
                                dbPBV = 0
                            End If

                            ' Skips the repaint when last, P/E and P/BV are all unchanged.
                            If dbTempLast = dbLast AndAlso dbTempPE = dbPE AndAlso dbTempPBV = dbPBV Then Exit Select
                            Call RefreshDataControls()
                    End Select
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the input for numeric text and 0 for empty or non-numeric text; callers assign the
    ''' result to Double fields.
    ''' </summary>
    Private Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            Return 0
        End If
        Return Value
    End Function
#End Region

#Region "--------------------------------| Check show EPS & NAV |-----------------------------------"

    ''' <summary>
    ''' Chooses the market list for the symbol. A symbol in SymbolSetOnly gets every market name
    ''' except "MAI" (trimmed, any case), with the stored market restored or the first item
    ''' selected. Any other symbol gets the single item "MAI". FlagSymbolSet and bSetMarketType skip
    ''' the rebuild when the right list is already shown. An empty SymbolSetOnly or symbol leaves
    ''' the combo as it is.
    ''' </summary>
    Private Sub CheckShareType(ByVal TextSymbol As String)
        Try
            If FlagGetWs = False Then Exit Sub
            If m_SymbolSetOnly Is Nothing OrElse m_SymbolSetOnly.Count <= 0 OrElse TextSymbol = "" Then Exit Sub
            If m_SymbolSetOnly.Contains(TextSymbol) Then
                If FlagSymbolSet AndAlso bSetMarketType Then Exit Sub

                ' Cleared while the combo is rebuilt so the SelectedValueChanged handler does not
                ' start a fetch in the middle of GetWebService.
                FlagGetWs = False
                FlagSymbolSet = True
                bSetMarketType = True
                sltMarketStatus.Items.Clear()
                For Each strMarketName As String In ListMarketStatusName
                    If strMarketName.Trim.ToUpper = "MAI" Then Continue For
                    sltMarketStatus.Items.Add(strMarketName)
                Next
                If MarketStatus <> "" AndAlso IsNumeric(MarketStatus) AndAlso ListMarketStatusID.Contains(MarketStatus) Then
                    sltMarketStatus.SelectedItem = ListMarketStatusName(ListMarketStatusID.IndexOf(MarketStatus))
                Else
                    sltMarketStatus.SelectedIndex = 0
                End If
                FlagGetWs = True
            Else
                ' Already showing only "MAI", so nothing to rebuild.
                If (Not FlagSymbolSet) AndAlso bSetMarketType Then Exit Sub
                FlagGetWs = False
                FlagSymbolSet = False
                bSetMarketType = True
                sltMarketStatus.Items.Clear()
                sltMarketStatus.Items.Add("MAI")
                sltMarketStatus.SelectedIndex = 0
                FlagGetWs = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CheckShareType", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Puts back the full market list with nothing selected. Clearing bSetMarketType makes the next
    ''' CheckShareType rebuild its list, and GetWebService then falls back to the first item.
    ''' </summary>
    Private Sub ClearComboboxMarketType()
        Try
            If ListMarketStatusName IsNot Nothing Then
                bSetMarketType = False
                sltMarketStatus.Items.Clear()
                For Each strMarketName As String In ListMarketStatusName
                    sltMarketStatus.Items.Add(strMarketName)
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearCombobox", ex.Message)
        End Try
    End Sub
#End Region

#Region "-----------------------------------------| resize panel |----------------------------------------------"
    ''' <summary>
    ''' Debounces resizing: the first Resize starts Timer1, and later ones are ignored until its
    ''' tick runs resizeEnd once and stops it.
    ''' </summary>
    Private Sub ucFundamentalStatus_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Timer1 IsNot Nothing AndAlso Timer1.Enabled = False Then
            Timer1.Enabled = True
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Sizes the scroll panel to the control but never below 900 by 600, so a 700 by 800 control
    ''' gives a 900 by 800 panel. It then refits the company label width.
    ''' </summary>
    Public Sub resizeEnd()
        Try
            Dim Width, Height As Integer

            If Me.Width < 900 Then
                Width = 900
            Else
                Width = Me.Width
            End If

            If Me.Height < 600 Then
                Height = 600
            Else
                Height = Me.Height
            End If
            Call NewSizeControl(plScrollbar, Width, Height)
            SetWidthlblCompanyInfo()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub resizeEnd", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Calls resizeEnd, whose size and label helpers marshal to the UI thread when called from
    ''' another thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            resizeEnd()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub BackgroundWorker1_DoWork", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' RefControl is late-bound, so InvokeRequired and Size are resolved at run time. A call from
    ''' another thread re-runs this method on the UI thread with the same arguments.
    ''' </summary>
    Private Sub NewSizeControl(ByVal RefControl As Object, ByVal Width As Integer, ByVal Height As Integer)
        Try
            If Not RefControl Is Nothing Then

                If RefControl.InvokeRequired = True Then
                    Invoke(New NewSizeHandler(AddressOf NewSizeControl), RefControl, Width, Height)
                Else
                    RefControl.Size = New Size(Width, Height)
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub NewSizeControl", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot: stops after each tick so the next Resize can start it again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Try
            resizeEnd()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Timer1_Tick", ex.Message)
        Finally
            Timer1.Stop()
            Timer1.Enabled = False
        End Try
    End Sub

#End Region

#Region " ----------------------------------|  Paint  |---------------------------------------- "
    ''' <summary>
    ''' Draws only after LoadControl. Invoke runs PaintTextSymbol on the UI thread with the paint
    ''' event's Graphics.
    ''' </summary>
    Private Sub PicSymbol_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicSymbol.Paint
        If bLoaded Then
            Invoke(New PaintSymbolHandler(AddressOf PaintTextSymbol), e.Graphics)

        End If
    End Sub

#End Region

#Region " -----------------------------------|  Paint Text Symbol  |-----------------------------------"

    ''' <summary>
    ''' Draws the current symbol centred in PicSymbol at FontSize + 22 with a vertical two-colour
    ''' gradient brush. The brush rectangle has the measured text size, offset by half that size
    ''' from the origin. Drawing errors are swallowed, so a bad font leaves the picture blank.
    ''' </summary>
    Private Sub PaintTextSymbol(ByVal gDC As Graphics)
        Try
            Dim myFont As New Font(m_FontName, m_FontSize + 22)
            Dim clrTop As Color = Color.FromArgb(255, 249, 0)
            Dim clrBottom As Color = Color.FromArgb(255, 152, 0)
            Dim sF As New StringFormat
            sF.LineAlignment = StringAlignment.Center
            sF.Alignment = StringAlignment.Center
            Dim mySize As SizeF = gDC.MeasureString(SymbolList, myFont)
            Dim rectF1 = New RectangleF(CType(New SizeF(-(mySize.Width / 2), -(mySize.Height / 2)), PointF), mySize)

            Dim myPen As System.Drawing.Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rectF1, clrTop, clrBottom, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            gDC.DrawString(SymbolList, myFont, myPen, PicSymbol.Width / 2, PicSymbol.Height / 2, sF)
        Catch ex As Exception
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' One-shot: shows the six panels after AddDataToControls has filled their rows, then stops.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        plStatusMode1.Visible = True
        plGagueMode1.Visible = True
        plStatusMode2.Visible = True
        plGagueMode2.Visible = True
        plStatusMode3.Visible = True
        plGagueMode3.Visible = True
        Timer2.Stop()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Call DataIn("LE,PTT;999.00;946;331.00;331.00;946;9:55:38;31313;331.000;333.000;-2;-.6006;8.922;2618;1.07;88561;-.7076;3006191;;0;0;0;0,EOF")
    End Sub

#Region " Control Ev"
    ''' <summary>
    ''' Collects every control below plScrollbar, leaving out both combos. Each item's level label
    ''' gets only the Click handler that raises Activated. Every other control gets Click and
    ''' MouseDown, except those whose Tag is "12" or "13". The wsDetail completion calls this at the
    ''' end of each run.
    ''' </summary>
    Private Sub SetEventControls()
        Try
            Dim ListControls As New List(Of Control)
            Dim MyControl As System.Windows.Forms.Control

            For Each MyControl In plScrollbar.Controls
                ListControls = GetControls(MyControl, ListControls)
            Next
            If ListControls.Contains(cmbAutoCompleted) Then ListControls.Remove(cmbAutoCompleted)
            If ListControls.Contains(sltMarketStatus) Then ListControls.Remove(sltMarketStatus)
            Dim pnDetailValue As clsCollectionStatus
            For Each pnDetailValue In dicCollectionStatus.Values
                If ListControls.Contains(pnDetailValue.ControlsStatus.lblLevel) Then
                    ListControls.Remove(pnDetailValue.ControlsStatus.lblLevel)
                End If

                AddHandler pnDetailValue.ControlsStatus.lblLevel.Click, AddressOf Me.EventClick
            Next

            For Each MyControl In ListControls
                If MyControl.Tag <> "12" AndAlso MyControl.Tag <> "13" Then
                    AddHandler MyControl.Click, AddressOf Me.EventClick
                    AddHandler MyControl.MouseDown, AddressOf Me.EventMouseDown
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetEventControls ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first, adding each control once. It fills and returns the same list it
    ''' was given, so callers can pass one list through many roots.
    ''' </summary>
    Private Function GetControls(ByVal ctl As Control, ByVal ListControls As List(Of Control)) As List(Of Control)
        Try
            If ListControls.Contains(ctl) = False Then
                ListControls.Add(ctl)
            End If

            If ctl.HasChildren Then
                Dim inner_control As Control
                For Each inner_control In ctl.Controls
                    If ListControls.Contains(inner_control) = False Then
                        ListControls.Add(inner_control)
                    End If
                    If inner_control.HasChildren Then
                        GetControls(inner_control, ListControls)
                    End If
                Next inner_control
            End If

        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Function GetControls ", myEX.Message)
        End Try
        Return ListControls
    End Function

    Private Sub EventClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoCompleted.Click, sltMarketStatus.Click
        Try
            RaiseEvent Activated()
        Catch myEx As Exception
            RaiseEvent SendErrorMsg("Sub EventClick ", myEx.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The value ID stored in Tag by AddDataToControls is passed with the symbol to
    ''' DoubleClickCell; left button only.
    ''' </summary>
    Private Sub EventDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                RaiseEvent DoubleClickCell(SymbolList, sender.tag.ToString)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves focus to the scroll panel first. A right press raises OpenWith, and a left press
    ''' raises Drag with yellow, but only while a symbol is set.
    ''' </summary>
    Private Sub EventMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            plScrollbar.Focus()

            If e.Button = Windows.Forms.MouseButtons.Right Then
                RaiseEvent OpenWith(SymbolList)
            End If
            If SymbolList <> "" AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                RaiseEvent Drag(SymbolList, Color.Yellow)
            End If
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub EventMouseDown ", myEX.Message)
        End Try
    End Sub

#Region "----------------------------- ฟังก์ชั่นการทำงานตรง title menu"

    ''' <summary>
    ''' Sets the company name label from the host; ClearData blanks it again.
    ''' </summary>
    Public Sub SetTitleSymbol(ByVal strText As String)
        lblCompanyName.Text = strText
    End Sub

    ''' <summary>
    ''' Returns the item's name for a known value ID and "" for any other ID; the result is typed
    ''' Object.
    ''' </summary>
    Public Function GetValueName(ByVal ValueID As String)
        Dim strName As String = ""
        Try
            If dicCollectionStatus IsNot Nothing AndAlso dicCollectionStatus.Count > 0 AndAlso dicCollectionStatus.ContainsKey(ValueID) Then strName = dicCollectionStatus(ValueID).Name
        Catch myEx As Exception
            RaiseEvent SendErrorMsg("Function GetValueName", myEx.Message)
        End Try
        Return strName
    End Function

    ''' <summary>
    ''' Creates the ranking form on first use and reuses it afterwards. Symbol, market ID and value
    ''' ID are set before ShowData, so the form loads for the current selection.
    ''' </summary>
    Public Sub ShowFormRanking(ByVal strValueID As String)
        Try
            If oFrmRanking Is Nothing Then oFrmRanking = New frmRanking(Me)

            oFrmRanking.Symbol = Me.m_Symbol
            oFrmRanking.MarketType = Me.m_MarketStatus
            oFrmRanking.ValueId = strValueID
            oFrmRanking.ShowData()
            oFrmRanking.Show()
            oFrmRanking.BringToFront()
        Catch myEX As Exception
            RaiseEvent SendErrorMsg("Sub ShowFormRanking", myEX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the ranking form for the value ID in the label's Tag on a left double-click, but only
    ''' when the label shows text.
    ''' </summary>
    Public Sub lblLavel_dbclick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim objlbl As Label = CType(sender, Label)
            If objlbl.Text.Trim <> "" Then ShowFormRanking(CType(objlbl.Tag, String))
        End If
    End Sub

    ''' <summary>
    ''' Passes drags started in the ranking form on to the host unchanged.
    ''' </summary>
    Private Sub oFrmRanking_Drag(Symbol As String, Color As System.Drawing.Color) Handles oFrmRanking.Drag
        RaiseEvent Drag(Symbol, Color)
    End Sub
#End Region

#End Region

    Private Sub cmbAutoCompleted_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAutoCompleted.SelectedIndexChanged

    End Sub
End Class
