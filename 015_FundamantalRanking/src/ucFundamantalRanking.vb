' Shows a fundamental ranking for a list of symbols in two views: a six-column table drawn by a
' StockGridList into PictureBox1, and a drawn top-five panel in PictureBoxRanking. The host sets
' the permission and group strings, colors, fonts and saved indexes, then calls LoadControl once.
' LoadControl builds the combos, formats the grid and sends the first request. Each later request
' comes from the toolbar button, goes out through ReturnValueAsync, and ws_ReturnValueCompleted
' parses the reply into arrayDataInTable and dataListSymbol, fills the grid and repaints both
' views. bLoaded gates property setters, bGetWS keeps one request in flight, and events keep the
' host informed of activation, loading state, drags and layout changes.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports TorneRel.Libraries.StockGridView
Imports System.Windows.Forms.DataVisualization


Public Class ucFundamantalRanking

    ''' <summary>
    ''' Raised with the grid's symbol-column text on a right-click over a data row, and with an
    ''' empty string for the header row, empty rows and any click on the ranking panel.
    ''' </summary>
    Public Event OpenWith(ByVal Symbol As String)
    ''' <summary>
    ''' Raised after every reply is handled, after every on/off toggle and at the end of every
    ''' ranking paint, so the host sees it often.
    ''' </summary>
    Public Event ItemChange()

    ''' <summary>
    ''' Raised by SendErrorMsgToMainApp and by calFontSize when shrinking a font fails.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event Activated()
    ''' <summary>
    ''' Raised in the Finally of the reply handler, so it pairs with EnableLoading even when parsing
    ''' the reply fails.
    ''' </summary>
    Public Event Disableloading()
    ''' <summary>
    ''' Raised by GetWebService just before the asynchronous call starts.
    ''' </summary>
    Public Event EnableLoading()
    ''' <summary>
    ''' Raised on a left click in the symbol column with the trimmed symbol and that cell's fore
    ''' color, which setFontUpDownColor sets from the sign of %Chg.
    ''' </summary>
    Public Event Drag(ByVal oSymbol As String, ByVal oColor As Color)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    Private Delegate Sub NewSizeHandler(ByVal RefControl As Object, ByVal Width As Integer, ByVal Height As Integer)

    ''' <summary>
    ''' Set True in LoadControl's Finally even if loading threw. Until then the setters only store
    ''' their values, and LoadControl applies them.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Created in New. DrawTable binds it to PictureBox1 and defines columns 1 to 6.
    ''' </summary>
    Public WithEvents oGridList As StockGridList = Nothing
    Private WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing
    ''' <summary>
    ''' Rows of the last reply in reply order. Each rowIndex is its position plus 2, which is the
    ''' grid row it is drawn in, since data starts at row 2 after the header in row 1.
    ''' </summary>
    Dim arrayDataInTable As List(Of clsSymbol)
    ''' <summary>
    ''' True from the start of GetWebService until the reply handler's Finally. While set, further
    ''' requests and grid mouse handling are ignored.
    ''' </summary>
    Dim bGetWS As Boolean = False
    Dim bIsFirst As Boolean = True

    Dim strKeyAuth As String = ""
    Dim strUrl As String = ""
    Dim strFontName As String = ""
    Dim intFontSize As Integer = 0
    ''' <summary>
    ''' Saved index of the ranking-type combo. initRankingType applies it, and the toolbar button
    ''' refreshes it so the host can persist it.
    ''' </summary>
    Dim intIndexCmd As Integer = 0
    ''' <summary>
    ''' Saved index of the period combo, applied after the period list for the selected ranking type
    ''' is built.
    ''' </summary>
    Dim intIndexPriod As Integer = 0
    ''' <summary>
    ''' Saved index of the group combo. If it is out of range, initRankingType falls back to 0.
    ''' </summary>
    Dim intIndexSelectGroup As Integer = 0
    ''' <summary>
    ''' Splitter distance and ranking panel height. initRankingType sets it to 250 when it is not
    ''' positive, the first draw applies it, and every draw writes the current height back.
    ''' </summary>
    Dim heightPBRanking As Double = 0
    ''' <summary>
    ''' Circle size cap for the ranking panel. When the computed circle is larger than these, the
    ''' circle is drawn at this fixed size instead.
    ''' </summary>
    Public fixHeightRactangle As Double = 30
    Public fixWidthRactangle As Double = 30
    Public fixXLocation As Double = 0
    Public fixYLocation As Double = 0
    ''' <summary>
    ''' Built as "rankValue|period|groupId" by SendDataComboBoxToWS and passed as the third argument
    ''' of ReturnValueAsync.
    ''' </summary>
    Private strParamPushGoButtonToWS As String = ""
    ''' <summary>
    ''' Parsed by initRankingType as "|"-separated items, each "value,name#period1,period2,...".
    ''' </summary>
    Private strParamPermission As String = ""

    Dim oRowAColor As Color
    Dim oRowBColor As Color
    ''' <summary>
    ''' Kept as the text "True" or "False" and compared as text, so any other value counts as off in
    ''' setClickOnOff.
    ''' </summary>
    Dim isOnOrOff As String = "True"
    Dim oBgColor As Color
    Dim oGridColor As Color

    Dim oHeaderBgColor As Color
    Dim oFontHeaderColor As Color
    Dim oNormalColor As Color
    Dim oBgTimeLineSymbolColor As Color
    Dim oBgPerChgColumnColor As Color
    Dim oUpColor As Color
    Dim oDownColor As Color
    Dim oDateColor As Color
    ''' <summary>
    ''' Indexed by k in SortGraph, where k is at most 9, so only the first ten entries are read
    ''' there.
    ''' </summary>
    Dim colorArray() As String = {"#ff0000", "#A3FF47", "#FF6699", "#993399", "#FFCC66", "#669900", "#666699", "#6699FF", "#006666", "#008F00", "#0000FF"}

    Dim intPosVertical As Integer
    Dim strParamGroup As String = ""
    ''' <summary>
    ''' Maps a trimmed group display name to its id. Built by the ParamGroup setter and read by
    ''' SendDataComboBoxToWS.
    ''' </summary>
    Dim dictGroup As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Index 0 is an empty placeholder, so column loops run from 1 to UBound = 6.
    ''' RefreshHeaderTable rewrites entries 3 and 4 with the selected period, for example "Prev(6M)"
    ''' for period "6M".
    ''' </summary>
    Dim arrColName() As String = {"", "No.", "Symbol", "Prev(3M)", "Last(3M)", "%Chg", "as of Date"}
    Dim arrColWidth() As Double = {0, 12, 12, 12, 8, 8, 8}
    ''' <summary>
    ''' Per-column minimum pixel widths (indexes 0 to 6) measured from arrTextColumn by
    ''' SetMinColumnWidth. ResizePictureBox uses them as a floor.
    ''' </summary>
    Dim arrMinWidthColumn(6) As Double
    ''' <summary>
    ''' Sample text per column, filled by SetArrTextColWidth. It sizes the minimum widths.
    ''' </summary>
    Dim arrTextColumn(6) As String
    ''' <summary>
    ''' Graphics created on PictureBox1's handle and replaced by GetDC. SetMinColumnWidth uses it
    ''' only to measure text.
    ''' </summary>
    Dim gDC As Graphics

    ''' <summary>
    ''' Copied from SymbolList by its setter, but only once the control has loaded.
    ''' </summary>
    Dim strDragSymbol As String = ""
    Dim FlagGetWs As Boolean

    Dim isGetWSDrag As Boolean
    Private m_SymbolList As String = ""
    ''' <summary>
    ''' Overwritten at every ranking draw with the number of entries in dataListSymbol, from 0 to 5.
    ''' </summary>
    Private rowRank As Integer = 4
    ''' <summary>
    ''' The first five rows of the last reply, which are what the ranking panel draws. Cleared when
    ''' a request starts.
    ''' </summary>
    Dim dataListSymbol As New ArrayList
    ''' <summary>
    ''' Stays False until the first reply arrives, so PictureBoxRanking paints nothing before then.
    ''' Nothing shown resets it.
    ''' </summary>
    Public wsIsLoadFinished As Boolean = False
    ''' <summary>
    ''' The first draw applies heightPBRanking to the splitter and panel, then clears this flag.
    ''' </summary>
    Public isFirstDrawPBRank As Boolean = True
    Public showFacebookBt As Boolean
    ''' <summary>
    ''' Optional map from symbol to full name supplied by the host. If it is Nothing or lacks a
    ''' symbol, that row's full name stays as clsSymbol leaves it.
    ''' </summary>
    Public dicSymbols As Dictionary(Of String, String) = Nothing
    Public Property RowRanking() As Integer
        Get
            Return rowRank
        End Get
        Set(ByVal value As Integer)
            If rowRank <> value Then
                rowRank = value
            End If
        End Set
    End Property

    Public Property OnOffSymbol() As String
        Get
            Return Me.isOnOrOff
        End Get

        Set(ByVal value As String)
            Me.isOnOrOff = value
        End Set
    End Property

    ''' <summary>
    ''' Format is "|"-separated groups, each "Title#id,name;id,name...". For example, "A#1,x;2,y"
    ''' adds the items "-------- A --------", "     x" and "     y" and maps x to 1 and y to 2.
    ''' </summary>
    Public Property ParamGroup() As String
        Get
            Return strParamGroup
        End Get
        Set(ByVal value As String)
            strParamGroup = value
            Try
                ' An empty value leaves the existing combo items and dictionary untouched.
                If strParamGroup <> "" Then
                    cmdSelectGroupType.Items.Clear()
                    If dictGroup Is Nothing Then
                        dictGroup = New Dictionary(Of String, String)
                    Else
                        dictGroup.Clear()
                    End If
                    Dim arrGrp() As String = strParamGroup.Split("|")
                    Dim arrTmp() As String = Nothing
                    Dim arrTmp1() As String = Nothing
                    Dim arrTmp2() As String = Nothing
                    For i As Integer = 0 To UBound(arrGrp)
                        arrTmp = arrGrp(i).Split("#")
                        ' Title lines are not added to dictGroup. SendDataComboBoxToWS strips
                        ' their dashes and looks the bare title up.
                        cmdSelectGroupType.Items.Add("-------- " + arrTmp(0) + " --------")
                        arrTmp1 = arrTmp(1).Split(";")
                        For j As Integer = 0 To UBound(arrTmp1)
                            arrTmp2 = arrTmp1(j).Split(",")
                            ' A name that repeats, even in another group, keeps its first id and
                            ' is not listed again. An entry without a comma throws, and the catch
                            ' leaves the lists partly filled.
                            If Not dictGroup.ContainsKey(arrTmp2(1).Trim) Then
                                dictGroup.Add(arrTmp2(1).Trim, arrTmp2(0))
                                cmdSelectGroupType.Items.Add("     " + arrTmp2(1))
                            End If
                        Next
                    Next

                End If
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
            End Try
        End Set
    End Property

    Public Property ParaPermission() As String
        Get
            Return strParamPermission
        End Get
        Set(ByVal value As String)
            strParamPermission = value
        End Set
    End Property

    Public Property ParaSendToWS() As String
        Get
            Return strParamPushGoButtonToWS
        End Get
        Set(ByVal value As String)
            strParamPushGoButtonToWS = value
        End Set
    End Property

    Public Property Url() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            strUrl = value
            ' Forwards the address to ws when it exists. Otherwise the value is only stored.
            If ws IsNot Nothing Then ws.Url = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal Value As String)
            ' Only a changed name reapplies the font and column widths, and only after load.
            ' Before load, LoadControl picks the value up.
            If strFontName <> Value Then
                strFontName = Value
                If bLoaded Then
                    SetFont()
                    ResizePictureBox()
                    PictureBoxRanking.Refresh()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(ByVal Value As Integer)
            ' Same flow as FontName: once loaded, the grid font is set, columns are resized and
            ' both boxes repaint.
            If intFontSize <> Value Then
                intFontSize = Value
                If bLoaded Then
                    SetFont()
                    ResizePictureBox()
                    PictureBoxRanking.Refresh()
                    PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property


    Public Property HeaderBgColor() As Color
        Get
            Return oHeaderBgColor
        End Get
        Set(ByVal Value As Color)
            ' After load, a new header color is applied to every header cell except %Chg, which
            ' keeps its own color.
            If oHeaderBgColor <> Value Then
                oHeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As Color
        Get
            Return oNormalColor
        End Get
        Set(ByVal Value As Color)
            ' After load, recolors zero-valued cells, which are the only ones drawn in
            ' NormalColor.
            If oNormalColor <> Value Then
                oNormalColor = Value
                If bLoaded Then
                    SetNormalColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BgColumnPerChgColor() As Color
        Get
            Return oBgPerChgColumnColor
        End Get
        Set(ByVal value As Color)

            ' Unlike the other color setters, this one reapplies even when the color has not
            ' changed.
            oBgPerChgColumnColor = value
            If bLoaded Then
                SetBgPerChgColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property UpColor() As Color
        Get
            Return oUpColor
        End Get
        Set(ByVal Value As Color)
            If oUpColor <> Value Then
                oUpColor = Value
                If bLoaded Then
                    ' After load, recolors every existing row from the signs of its values.
                    setFontUpDownColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property DownColor() As Color
        Get
            Return oDownColor
        End Get
        Set(ByVal Value As Color)
            If oDownColor <> Value Then
                oDownColor = Value
                If bLoaded Then
                    setFontUpDownColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property DateColor() As Color
        Get
            Return oDateColor
        End Get
        Set(ByVal Value As Color)
            If oDateColor <> Value Then
                oDateColor = Value
                If bLoaded Then
                    ' After load, recolors the date column of every row.
                    setDateColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BgTimeLineSymbColor() As Color
        Get
            Return oBgTimeLineSymbolColor
        End Get
        Set(ByVal Value As Color)
            If oBgTimeLineSymbolColor <> Value Then
                oBgTimeLineSymbolColor = Value
                If bLoaded Then
                    ' Only the ranking panel background changes, so PictureBox1 is not refreshed
                    ' here.
                    SetBgTimeLineSymbolColor()
                End If
            End If
        End Set
    End Property


    Public Property TableRowAColor() As Color
        Get
            Return oRowAColor
        End Get
        Set(ByVal Value As Color)
            If oRowAColor <> Value Then
                oRowAColor = Value

                If bLoaded Then
                    ' Recolors the even-numbered grid rows, which are the data rows at even list
                    ' positions.
                    SetRowAColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property TableRowBColor() As Color
        Get
            Return oRowBColor
        End Get
        Set(ByVal Value As Color)
            If oRowBColor <> Value Then
                oRowBColor = Value
                If bLoaded Then
                    ' Recolors the odd-numbered grid rows.
                    SetRowBColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal Value As String)
            If m_SymbolList <> Value Then
                m_SymbolList = Value
                If bLoaded Then
                    strDragSymbol = m_SymbolList
                End If
            End If
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return strKeyAuth
        End Get
        Set(ByVal value As String)
            strKeyAuth = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return oGridColor
        End Get
        Set(ByVal Value As Color)
            If oGridColor <> Value Then
                oGridColor = Value
                If bLoaded Then
                    ' After load, applies the color to both the outer and column borders and turns
                    ' borders on.
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public WriteOnly Property SetIProxy As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ' Has no effect when ws is Nothing, which happens only if New failed before creating
            ' it. The same holds for the other setters that forward to ws.
            If ws IsNot Nothing Then
                ws.Proxy = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut As Integer
        Set(ByVal value As Integer)
            If ws IsNot Nothing Then
                ws.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive As Boolean
        Set(ByVal value As Boolean)
            If ws IsNot Nothing Then
                ws.MyKeepAlive = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If ws IsNot Nothing Then
                ws.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion As System.Version
        Set(ByVal value As System.Version)
            If ws IsNot Nothing Then
                ws.MyHttpVersion = value
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal Value As Color)
            If oFontHeaderColor <> Value Then
                oFontHeaderColor = Value
                If bLoaded Then
                    ' After load, recolors the header text in columns 1 to 6.
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BgColor() As Color
        Get
            Return oBgColor
        End Get
        Set(ByVal Value As Color)
            If oBgColor <> Value Then
                oBgColor = Value
                If bLoaded Then
                    ' After load, applies the color to the control, the grid and PictureBox1.
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    'create Property to control 
    Public Property ComboBoxRankingType() As ToolStripComboBox
        Get
            ' Exposes the toolbar combo so the host can read the choices. Setting it replaces the
            ' field that this control reads from.
            Return Me.cmbRankingType
        End Get
        Set(ByVal value As ToolStripComboBox)
            Me.cmbRankingType = value
        End Set
    End Property

    Public Property ComboBoxPriodType() As ToolStripComboBox
        Get
            Return Me.cmdPriodType
        End Get
        Set(ByVal value As ToolStripComboBox)
            Me.cmdPriodType = value
        End Set
    End Property

    Public Property ComboBoxSelectGroup() As ToolStripComboBox
        Get
            Return Me.cmdSelectGroupType
        End Get
        Set(ByVal value As ToolStripComboBox)
            Me.cmdSelectGroupType = value
        End Set
    End Property

    Public Property IndexCmd() As Integer
        Get
            Return Me.intIndexCmd
        End Get
        Set(ByVal value As Integer)
            ' Stored only here. It takes effect when initRankingType runs during LoadControl.
            Me.intIndexCmd = value
        End Set
    End Property

    Public Property IndexPriod() As Integer
        Get
            Return Me.intIndexPriod
        End Get
        Set(ByVal value As Integer)
            Me.intIndexPriod = value
        End Set
    End Property

    Public Property IndexSelectGroup() As Integer
        Get
            Return Me.intIndexSelectGroup
        End Get
        Set(ByVal value As Integer)
            Me.intIndexSelectGroup = value
        End Set
    End Property
    Public Property HeightPictureBoxRanking() As Double

        Get
            ' Reflects the ranking panel height after the latest draw, because drawingRanking
            ' writes it back in its Finally.
            Return Me.heightPBRanking
        End Get
        Set(ByVal value As Double)
            Me.heightPBRanking = value
        End Set
    End Property
    Private Sub SetBgTimeLineSymbolColor()

        PictureBoxRanking.BackColor = oBgTimeLineSymbolColor

    End Sub
    ''' <summary>
    ''' Appends the text returned by GetErrorLineNumber to the exception message, separated by ", ".
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(strMethodName, ex.Message + ", " + GetErrorLineNumber(ex))
    End Sub

    ''' <summary>
    ''' Step 2 over the list visits exactly the even grid rows, because rowIndex is the position
    ''' plus 2. With five rows, positions 0, 2 and 4 give rows 2, 4 and 6. The parity test keeps
    ''' that rule explicit.
    ''' </summary>
    Private Sub SetRowAColor()
        Try
            For i As Integer = 0 To arrayDataInTable.Count - 1 Step 2
                Dim obody As clsSymbol = arrayDataInTable(i)
                If obody.rowIndex Mod 2 = 0 Then
                    oGridList.BackColorMatrix(obody.rowIndex, 1) = oRowAColor
                    oGridList.BackColorMatrix(obody.rowIndex, 2) = oRowAColor
                    oGridList.BackColorMatrix(obody.rowIndex, 3) = oRowAColor
                    oGridList.BackColorMatrix(obody.rowIndex, 4) = oRowAColor
                    oGridList.BackColorMatrix(obody.rowIndex, 5) = oRowAColor
                    oGridList.BackColorMatrix(obody.rowIndex, 6) = oRowAColor
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' Visits every row and recolors those with an odd rowIndex. A remainder above or below zero
    ''' means odd.
    ''' </summary>
    Private Sub SetRowBColor()
        Try
            For i As Integer = 0 To arrayDataInTable.Count - 1 Step 1
                Dim obody As clsSymbol = arrayDataInTable(i)
                If obody.rowIndex Mod 2 > 0 Or obody.rowIndex Mod 2 < 0 Then
                    oGridList.BackColorMatrix(obody.rowIndex, 1) = oRowBColor
                    oGridList.BackColorMatrix(obody.rowIndex, 2) = oRowBColor
                    oGridList.BackColorMatrix(obody.rowIndex, 3) = oRowBColor
                    oGridList.BackColorMatrix(obody.rowIndex, 4) = oRowBColor
                    oGridList.BackColorMatrix(obody.rowIndex, 5) = oRowBColor
                    oGridList.BackColorMatrix(obody.rowIndex, 6) = oRowBColor
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try


    End Sub

    ''' <summary>
    ''' Sets only the fore color of column 6, the date column, in each data row.
    ''' </summary>
    Private Sub setDateColor()
        Try
            For i As Integer = 0 To arrayDataInTable.Count - 1 Step 1
                Dim obody As clsSymbol = arrayDataInTable(i)
                oGridList.ForeColorMatrix(obody.rowIndex, 6) = oDateColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try


    End Sub

    ''' <summary>
    ''' Colors only the %Chg header cell (row 1, column 5). Data rows keep their alternating row
    ''' colors.
    ''' </summary>
    Private Sub SetBgPerChgColor()
        Try
            If Not oGridList Is Nothing Then
                oGridList.BackColorMatrix(1, 5) = oBgPerChgColumnColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try


    End Sub
    ''' <summary>
    ''' Reads through the GridColor property, so it uses the stored color even before load.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridList.BorderColor = GridColor
            oGridList.ColumnBorderColor = GridColor
            oGridList.Border = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' NormalColor has no cells of its own; setFontUpDownColor uses it for zero values, so
    ''' recoloring through it applies the change.
    ''' </summary>
    Private Sub SetNormalColor()
        Try
            setFontUpDownColor()
            PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    Private Sub SetBgColor()
        Try
            MyBase.BackColor = BgColor
            oGridList.BackColor = BgColor
            PictureBox1.BackColor = BgColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' UBound of arrColName is 6, so header row 1 gets the color in columns 1 to 6.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Dim NumColumn As Integer
        Try
            NumColumn = UBound(arrColName)
            For j As Integer = 1 To NumColumn Step 1
                oGridList.ForeColorMatrix(1, j) = FontHeaderColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try


    End Sub
    ''' <summary>
    ''' Column 5 is given the %Chg color instead of the header color, so this call never hides the
    ''' %Chg highlight.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim NumColumn As Integer
        Try

            NumColumn = UBound(arrColName)
            For j As Integer = 1 To NumColumn Step 1
                If j <> 5 Then
                    oGridList.BackColorMatrix(1, j) = HeaderBgColor
                Else
                    oGridList.BackColorMatrix(1, 5) = oBgPerChgColumnColor
                End If

            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the request from the three combos. For example, rank value "v", period "3M" and group
    ''' "     x" mapped to "1" give "v|3M|1".
    ''' </summary>
    Private Sub SendDataComboBoxToWS()
        Try
            Dim rankT As clsRankingType = Me.cmbRankingType.SelectedItem
            Dim periodType As String = Me.cmdPriodType.SelectedItem
            Dim groupType As String = Me.cmdSelectGroupType.SelectedItem
            Dim id As String = ""
            ' The lookup tries the trimmed name first, then the name with dashes removed (which
            ' turns a title line into its bare title), then falls back to "SET". If dictGroup was
            ' never built, the lookup throws, the catch logs it and no request is sent.
            If dictGroup.ContainsKey(groupType.Trim) Then
                id = dictGroup(groupType.Trim)
            ElseIf dictGroup.ContainsKey(groupType.Trim.Replace("-", "").Trim) Then
                id = dictGroup(groupType.Trim.Replace("-", "").Trim)
            Else
                id = "SET"
            End If
            ' For strings, Nothing compares equal to "", so this only rejects an empty id taken
            ' from the group string.
            If id <> "" And id <> Nothing Then
                strParamPushGoButtonToWS = rankT.Value + "|" + periodType + "|" + id
                GetWebService()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the stored font name and size to the grid.
    ''' </summary>
    Private Sub SetFont()
        Try
            oGridList.FontName = FontName
            oGridList.FontSize = FontSize
            strFontName = FontName
            intFontSize = FontSize
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs its setup only once, and the order matters. GetDC must come before SetMinColumnWidth,
    ''' DrawTable must create the columns before any cell formatting, SetArrTextColWidth must fill
    ''' the samples before they are measured, and initRankingType must select the combos before
    ''' SendDataComboBoxToWS reads them.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                ' The share button starts enabled only when the host flag is set. setClickOnOff
                ' then keeps it in step with the panel.
                If showFacebookBt = True Then
                    ToolStripButton3.Enabled = True
                Else
                    ToolStripButton3.Enabled = False
                End If

                GetDC()
                initRankingType()
                SetGridColor()
                SetBgColor()
                SetFont()
                DrawTable()
                SetHeaderBgColor()
                SetBgPerChgColor()
                SetArrTextColWidth()
                SetMinColumnWidth()
                ' setClickOnOff flips the state, so the state the host restored is flipped first and
                ' comes out as it was.
                isOnOrOff = If(isOnOrOff = "True", "False", "True")
                setClickOnOff()
                SetFontHeaderColor()
                ' The first request is sent during load. Its reply arrives later in
                ' ws_ReturnValueCompleted.
                SendDataComboBoxToWS()
                SetFont()

                SetBgTimeLineSymbolColor()
                setDateColor()
                SetNormalColor()
                If arrayDataInTable.Count <> 0 Then   ' if ws have no data it can not getegg arraytable =0 it have only label symbol and data first time 
                    setFontUpDownColor()
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Marks the control loaded even after a failure, so later property sets take their
            ' live path.
            bLoaded = True
            PictureBox1.Refresh()
        End Try


    End Sub
    ''' <summary>
    ''' Gives each of the six columns an equal share of PictureBox1's width. For example, 600 px
    ''' gives 100 px per column before ResizePictureBox applies the minimum widths.
    ''' </summary>
    Private Sub DrawTable()
        Try
            Dim strTemp As String = ""
            For i As Integer = 1 To UBound(arrColName) Step 1
                strTemp = arrColName(i)
                oGridList.AddColumn(strTemp, (PictureBox1.Width / (arrColName.Length - 1)))
                oGridList.InitialEditColumn(strTemp, (PictureBox1.Width / (arrColName.Length - 1)), -1) ' ชื่อ colum , ความกว้าง 
                oGridList.TextAlignMatrix(0, i) = 1
                oGridList.FontBoldMatrix(0, i) = True
            Next
            oGridList.PictureBox = PictureBox1

            oGridList.ColumnHeaderVisible = True
            oGridList.CanSwapColumn = False
            oGridList.CanResizeColumn = False
            oGridList.CanSortByColumn = False
            oGridList.ColumnBorder3D = Border3DStyle.Adjust
            oGridList.CanSelectionRow = False
            oGridList.AutoScrollBar = True
            ' Data rows start at grid row 2 and column 1, matching the rowIndex values given to
            ' parsed rows.
            oGridList.StepFirstRow = 2
            oGridList.StepFirstCol = 1
            ' Adds a horizontal scroll bar at a fixed position and size with a starting value of
            ' 50.
            Dim obody As New HScrollBar()
            obody.Location = New Point(10, 200)
            obody.Size = New Size(175, 15)
            obody.Value = 50 ' ค่าเริ่มต้น ของ scroll
            Me.Controls.Add(obody)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub ucFundamantalRanking_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Stores this instance in mdlMain.frmMainRef before the designer code runs, then creates the
    ''' row list, the grid and ws. A failure is logged and leaves the later fields Nothing.
    ''' </summary>
    Public Sub New()
        Try
            mdlMain.frmMainRef = Me
            InitializeComponent()
            arrayDataInTable = New List(Of clsSymbol)
            oGridList = New StockGridList
            ws = New TorneRel.Libraries.WebService.wsRef.Service

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' Writes arrColName into header row 1, so any header change made to the array takes effect
    ''' here.
    ''' </summary>
    Private Sub ChangeTextHeaderTable()

        Try
            Dim strTemp As String = ""
            For i As Integer = 1 To UBound(arrColName) Step 1
                strTemp = arrColName(i)
                oGridList.TextMatrix(1, i) = strTemp
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one row and merges it from column 1 across all six columns to show "Loading...". After
    ''' ClearTable or RemoveAllItem, that row is grid row 2.
    ''' </summary>
    Private Sub SetTextLoading()

        Try
            oGridList.AddItem("")
            oGridList.MergeColumnMatrix(2, 1) = UBound(arrColName)  'row col 
            oGridList.TextAlignMatrix(2, 1) = 1
            oGridList.BackColorMatrix(2, 1) = BgColor
            oGridList.TextMatrix(2, 1) = "Loading..."
            oGridList.ForeColorMatrix(2, 1) = NormalColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' Writes "No Data" into the merged row 2 that SetTextLoading already added, and adds no row of
    ''' its own.
    ''' </summary>
    Private Sub SetNothingDataInTable()
        Try
            oGridList.MergeColumnMatrix(2, 1) = UBound(arrColName)  'row col 
            oGridList.TextAlignMatrix(2, 1) = 1
            oGridList.BackColorMatrix(2, 1) = BgColor
            oGridList.TextMatrix(2, 1) = "No Data"
            oGridList.ForeColorMatrix(2, 1) = NormalColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the selected period into the Prev and Last headers, shows the loading row and disables
    ''' the toolbar. The reply handler's Finally enables the toolbar again.
    ''' </summary>
    Private Sub RefreshHeaderTable()
        Try
            Dim strPrev As String
            Dim strLast As String
            strPrev = "Prev(" & Me.cmdPriodType.SelectedItem & ")"
            strLast = "Last(" & Me.cmdPriodType.SelectedItem & ")"
            arrColName(3) = strPrev
            arrColName(4) = strLast
            ChangeTextHeaderTable()
            SetTextLoading()  ' set text Loading Header && clear Table
            ToolStrip1.Enabled = False
            PictureBox1.Refresh()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while a request is outstanding. The flag is cleared only in the reply handler's
    ''' Finally.
    ''' </summary>
    Private Sub GetWebService()
        If Not bGetWS Then
            bGetWS = True ' for check that wait WS return when clik button
            Try
                RaiseEvent EnableLoading()
                RefreshHeaderTable()
                ' Emptying the ranking list means that, once a reply has arrived before, the
                ' repaint shows only the hatched background until new data comes in.
                dataListSymbol.Clear()
                PictureBoxRanking.Refresh()

                ' Sends KeyAuth, the fixed code "0124" and the request string. The result arrives
                ' in ws_ReturnValueCompleted.
                ws.ReturnValueAsync(KeyAuth, "0124", strParamPushGoButtonToWS)

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a clsRankingType from each permission item. For example, "v,N#a,b" gives Value "v",
    ''' Name "N" and Peroids a and b.
    ''' </summary>
    Private Sub initRankingType()
        Try
            cmbRankingType.Items.Clear()
            cmdPriodType.Items.Clear()
            Dim arrPermission() As String = strParamPermission.Split("|")
            Dim arrRankType() As String = Nothing
            Dim arrTempRankType1() As String = Nothing
            Dim rankType As clsRankingType
            Dim rankT As clsRankingType

            For i As Integer = 0 To UBound(arrPermission)
                rankType = New clsRankingType
                arrRankType = arrPermission(i).Split("#")

                arrTempRankType1 = arrRankType(0).Split(",")
                rankType.Name = arrTempRankType1(1)
                rankType.Value = arrTempRankType1(0)
                arrTempRankType1 = arrRankType(1).Split(",")
                For j As Integer = 0 To UBound(arrTempRankType1)
                    rankType.Peroids.Add(arrTempRankType1(j))
                Next
                cmbRankingType.Items.Add(rankType)
            Next
            ' A saved index of 0 or less selects the first item. An index beyond the list throws
            ' into the outer catch, which skips the rest of the setup.
            If intIndexCmd > 0 Then
                cmbRankingType.SelectedIndex = intIndexCmd
            Else
                cmbRankingType.SelectedIndex = 0
            End If

            ' The period list is filled here directly because cmbRankingType_SelectedIndexChanged
            ' does nothing until bLoaded is True, and it is still False during LoadControl.
            cmdPriodType.Items.Clear()
            rankT = cmbRankingType.SelectedItem

            For Each oPeroid As String In rankT.Peroids
                cmdPriodType.Items.Add(oPeroid)
            Next

            If intIndexPriod > 0 Then
                cmdPriodType.SelectedIndex = intIndexPriod
            Else
                cmdPriodType.SelectedIndex = 0
            End If
            ' A saved group index that no longer fits the current group list falls back to the
            ' first item instead of aborting the setup.
            If intIndexSelectGroup > 0 Then
                Try
                    cmdSelectGroupType.SelectedIndex = intIndexSelectGroup
                Catch ex As Exception
                    cmdSelectGroupType.SelectedIndex = 0
                End Try

            Else
                cmdSelectGroupType.SelectedIndex = 0
            End If
            If heightPBRanking > 0 Then
                heightPBRanking = heightPBRanking
            Else
                heightPBRanking = 250
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the reply to ReturnValueAsync. A reply starting with "WS_ERROR" or a failure reading
    ''' e.Result is treated as empty and shows "No Data". Otherwise rows are split on "|" and fields
    ''' on ";" as symbol, previous, last, change, %change and date.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(sender As System.Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strResult As String = ""
        Dim arr() As String = Nothing
        Try
            Try
                strResult = e.Result
                Dim arrTmp() As String = strResult.Split(":")
                If arrTmp(0) = "WS_ERROR" Then
                    strResult = ""
                End If
            Catch ex As Exception
                strResult = ""
            End Try
            If strResult <> "" Then
                ' A text compare split on "|" with no limit, so every row is kept, including an
                ' empty trailing one.
                arr = Split(strResult, "|", -1, CompareMethod.Text)
                arrayDataInTable.Clear()
                Dim arrTmp1() As String = Nothing
                dataListSymbol.Clear()
                For i As Integer = 0 To UBound(arr)
                    arrTmp1 = Split(arr(i), ";", -1, CompareMethod.Text)
                    Dim oSymbol As clsSymbol = New clsSymbol
                    oSymbol.Symbol = arrTmp1(0)
                    ' CDbl follows the current culture. A field that does not parse throws into
                    ' the outer catch, leaving the list partly filled and the grid showing
                    ' "Loading...", while the Finally still resets the request state.
                    oSymbol.NetProfitFirst = CDbl(arrTmp1(1))
                    oSymbol.NetProfitLast = CDbl(arrTmp1(2))
                    oSymbol.Chg = CDbl(arrTmp1(3))
                    oSymbol.PerChg = CDbl(arrTmp1(4))
                    oSymbol.DateOf = arrTmp1(5)
                    ' The first row gets rowIndex 2, which SetDataInTable shows as rank 1 in the
                    ' No. column.
                    oSymbol.rowIndex = i + 2
                    If dicSymbols IsNot Nothing Then
                        If dicSymbols.ContainsKey(oSymbol.Symbol) Then
                            oSymbol.FullNameSymbo = dicSymbols.Item(oSymbol.Symbol)
                        End If

                    End If


                    ' Only reply positions 0 to 4 go to the ranking panel, so it never shows more
                    ' than five entries.
                    If i >= 0 And i < 5 Then
                        dataListSymbol.Add(oSymbol)
                    End If
                    arrayDataInTable.Add(oSymbol)
                Next

                ' Removes the loading row first, so each AddItem in SetDataInTable lines up with
                ' its rowIndex.
                oGridList.RemoveAllItem()
                SetDataInTable()
            Else
                SetNothingDataInTable()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' The flag is set before the repaint so that the first reply's repaint actually draws.
            ' The toolbar and the request guard are restored on every path.
            wsIsLoadFinished = True
            PictureBoxRanking.Refresh()
            bGetWS = False
            ToolStrip1.Enabled = True
            PictureBox1.Refresh()
            RaiseEvent Disableloading()
            RaiseEvent ItemChange()
        End Try
    End Sub

    ''' <summary>
    ''' Strips "#" and reads three pairs of hex digits. For example, "#1A2B3C" gives red 26, green
    ''' 43 and blue 60. The values pass through String before FromArgb takes them.
    ''' </summary>
    Function ConvertToRbg(ByVal HexColor As String) As Color

        ' Remove # of found
        HexColor = Replace(HexColor, "#", "")

        ' Convert
        Dim Red As String = Val("&H" & Mid(HexColor, 1, 2))
        Dim Green As String = Val("&H" & Mid(HexColor, 3, 2))
        Dim Blue As String = Val("&H" & Mid(HexColor, 5, 2))

        Return Color.FromArgb(Red, Green, Blue)

    End Function

    ''' <summary>
    ''' Walks the rows from position 9 down to 0, or from Count - 1 when there are fewer than ten,
    ''' while d counts up from 0. The tenth row gets point 0 and the first row gets the last point,
    ''' each colored by its position in colorArray.
    ''' </summary>
    Private Sub SortGraph()
        Try
            oGridList.RemoveAllItem()

            Dim obody As New clsSymbol
            Dim d As Integer
            d = 0
            Dim boo As Boolean
            boo = True
            Dim k As Integer
            k = 9
            Do
                ' check มี symbol สำรับ board น้อยกว่า 10
                If arrayDataInTable.Count < 10 And boo = True Then
                    k = arrayDataInTable.Count - 1
                    boo = False
                End If

                obody = arrayDataInTable(k)
                Dim dp As New DataVisualization.Charting.DataPoint(d, obody.PerChg)
                dp.AxisLabel = obody.Symbol
                dp.Label = obody.PerChg.ToString("#,##0.00")
                dp.Color = System.Drawing.ColorTranslator.FromHtml(colorArray(k))

                d = d + 1
                k = k - 1
            Loop Until k < 0

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one grid row per parsed row, colors it by row parity, writes the six cells, sets
    ''' alignment and date color, and finally colors every value cell by sign.
    ''' </summary>
    Private Sub SetDataInTable()
        Try

            For i As Integer = 0 To arrayDataInTable.Count - 1 Step 1
                Dim body As clsSymbol = arrayDataInTable(i)
                oGridList.AddItem("")
                If body.rowIndex Mod 2 = 0 Then
                    oGridList.BackColorMatrix(body.rowIndex, 1) = oRowAColor   ' set Color Row
                    oGridList.BackColorMatrix(body.rowIndex, 2) = oRowAColor
                    oGridList.BackColorMatrix(body.rowIndex, 3) = oRowAColor
                    oGridList.BackColorMatrix(body.rowIndex, 4) = oRowAColor
                    oGridList.BackColorMatrix(body.rowIndex, 5) = oRowAColor
                    oGridList.BackColorMatrix(body.rowIndex, 6) = oRowAColor
                Else
                    oGridList.BackColorMatrix(body.rowIndex, 1) = oRowBColor   ' set Color Row
                    oGridList.BackColorMatrix(body.rowIndex, 2) = oRowBColor
                    oGridList.BackColorMatrix(body.rowIndex, 3) = oRowBColor
                    oGridList.BackColorMatrix(body.rowIndex, 4) = oRowBColor
                    oGridList.BackColorMatrix(body.rowIndex, 5) = oRowBColor
                    oGridList.BackColorMatrix(body.rowIndex, 6) = oRowBColor
                End If

                ' Shows rowIndex - 1, which is the 1-based rank. The symbol is written with a
                ' leading space, and the Drag handler trims it away.
                oGridList.TextMatrix(body.rowIndex, 1) = " " + (body.rowIndex - 1).ToString("#,##0")
                oGridList.TextMatrix(body.rowIndex, 2) = " " + body.Symbol
                ' A zero value, or a value whose formatted text reads NaN, is shown as "N/A".
                ' Otherwise "#,##0.#0" gives, for example, "1,234.50" for 1234.5.
                If body.NetProfitFirst = 0 Then
                    oGridList.TextMatrix(body.rowIndex, 3) = "N/A"
                Else
                    If body.NetProfitFirst.ToString("#,##0.#0") = "NaN" Then
                        oGridList.TextMatrix(body.rowIndex, 3) = "N/A"
                    Else
                        oGridList.TextMatrix(body.rowIndex, 3) = body.NetProfitFirst.ToString("#,##0.#0")
                    End If
                End If
                If body.NetProfitLast = 0 Then
                    oGridList.TextMatrix(body.rowIndex, 4) = "N/A"
                Else
                    If body.NetProfitLast.ToString("##,##0.#0") = "NaN" Then
                        oGridList.TextMatrix(body.rowIndex, 4) = "N/A"
                    Else
                        oGridList.TextMatrix(body.rowIndex, 4) = body.NetProfitLast.ToString("##,##0.#0")
                    End If
                End If
                If body.PerChg = 0 Then
                    oGridList.TextMatrix(body.rowIndex, 5) = "N/A"
                Else
                    If body.PerChg.ToString("#,##0.#0") = "NaN" Then
                        oGridList.TextMatrix(body.rowIndex, 5) = "N/A"
                    Else
                        oGridList.TextMatrix(body.rowIndex, 5) = body.PerChg.ToString("#,##0.#0")
                    End If
                End If
                oGridList.TextMatrix(body.rowIndex, 6) = body.DateOf
                ' When both profit values are nonzero, the %Chg cell is written again from PerChg.
                ' So a zero %Chg with nonzero profits shows "0.00" rather than "N/A".
                If body.NetProfitFirst <> 0 And body.NetProfitLast <> 0 Then
                    If body.PerChg.ToString("#,##0.#0") <> "NaN" Then
                        oGridList.TextMatrix(body.rowIndex, 5) = body.PerChg.ToString("#,##0.#0")
                    End If
                End If

                oGridList.TextAlignMatrix(body.rowIndex, 1) = 1
                oGridList.TextAlignMatrix(body.rowIndex, 2) = 0
                oGridList.TextAlignMatrix(body.rowIndex, 3) = 2
                oGridList.TextAlignMatrix(body.rowIndex, 4) = 2
                oGridList.TextAlignMatrix(body.rowIndex, 5) = 2
                oGridList.TextAlignMatrix(body.rowIndex, 6) = 2

                oGridList.ForeColorMatrix(body.rowIndex, 6) = oDateColor

            Next

            ' Runs once all rows exist, because it colors columns 2 to 5 of every row.
            setFontUpDownColor()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Empties both the parsed rows and the grid rows. The ranking list is cleared separately in
    ''' GetWebService.
    ''' </summary>
    Private Sub ClearTable()
        Try
            arrayDataInTable.Clear()
            oGridList.RemoveAllItem()
            PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Gives each column an equal share of PictureBox1's width, but never less than its measured
    ''' minimum. For example, at 300 px each column gets 50 px, and a date sample measuring 80 px
    ''' keeps column 6 at 80 px.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim NumColumn As Integer
        Dim ColumnWidth As Double

        Try
            ' Takes a fresh Graphics on PictureBox1 before the column widths are set.
            GetDC()

            NumColumn = UBound(arrColName)
            For ncols As Integer = 1 To NumColumn Step 1
                ColumnWidth = (PictureBox1.Width / (arrColName.Length - 1))
                If ColumnWidth < arrMinWidthColumn(ncols) Then
                    ColumnWidth = arrMinWidthColumn(ncols)
                End If

                oGridList.ColumnWidth(ncols) = ColumnWidth
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reports activation and takes focus. Clicks are ignored while a request is outstanding or
    ''' when the grid reports no hit.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Row As Integer, Col As Integer
        Try
            RaiseEvent Activated()
            PictureBox1.Focus()
            If oGridList Is Nothing Then Exit Sub
            If bGetWS = True Then Exit Sub
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Row = oGridList.RowSel
                Col = oGridList.ColSel

                If e.Button = Windows.Forms.MouseButtons.Right Then
                    If Not oGridList Is Nothing Then
                        ' Header row 1 and empty symbol cells send an empty string. Otherwise the
                        ' untrimmed cell text, including its leading space, is sent.
                        If Not oGridList.TextMatrix(Row, 2) = "" And Not Row = 1 Then
                            RaiseEvent OpenWith(oGridList.TextMatrix(Row, 2))
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    End If
                End If

                ' Only data rows (2 and up) in the symbol column can start a drag.
                If Not Row >= 2 Then Exit Sub
                If Not Col = 2 Then Exit Sub
                If e.Button = MouseButtons.Left Then
                    If Not oGridList Is Nothing Then
                        If Not oGridList.TextMatrix(Row, Col) = "" Then

                            ' A cell reading "Enter" is never sent as a drag.
                            If Not oGridList.TextMatrix(Row, Col) = "Enter" Then
                                RaiseEvent Drag(oGridList.TextMatrix(Row, Col).Trim, oGridList.ForeColorMatrix(Row, Col))
                            End If
                        End If
                    End If

                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    Private Sub PictureBox1_Resize(sender As System.Object, e As System.EventArgs) Handles PictureBox1.Resize
        Try
            ' Minimum widths are measured again first, because they depend on the current font and
            ' gDC.
            If bLoaded Then
                SetMinColumnWidth()
                ResizePictureBox()
                PictureBox1.Refresh()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the periods for the new ranking type and selects the first. Before load,
    ''' initRankingType does this itself.
    ''' </summary>
    Private Sub cmbRankingType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbRankingType.SelectedIndexChanged
        Dim rankT As clsRankingType
        Try
            If bLoaded Then
                rankT = Me.cmbRankingType.SelectedItem
                cmdPriodType.Items.Clear()

                For Each oPeroid As String In rankT.Peroids
                    cmdPriodType.Items.Add(oPeroid)
                Next

                cmdPriodType.SelectedIndex = 0
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the three combo indexes for the host to persist, then clears the table and sends a new
    ''' request from the current selections.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click
        Try
            intIndexCmd = cmbRankingType.SelectedIndex
            intIndexPriod = cmdPriodType.SelectedIndex
            intIndexSelectGroup = cmdSelectGroupType.SelectedIndex

            ClearTable()
            SendDataComboBoxToWS()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub ucFundamantalRanking_MouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        ' Forwards wheel scrolling on the control to the grid.
        oGridList.OnMouseWheel(sender, e)
    End Sub
    Private Sub Chart1_MouseDown(sender As Object, e As MouseEventArgs)
        Try
            ' Reports activation so the host can treat this control as active.
            RaiseEvent Activated()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sample strings used to measure the widest expected content of each column. Index 0 is not
    ''' measured.
    ''' </summary>
    Private Sub SetArrTextColWidth()
        Try
            Me.arrTextColumn(0) = "x"
            Me.arrTextColumn(1) = "1000"
            Me.arrTextColumn(2) = "CHARAN-F"
            Me.arrTextColumn(3) = "00,000.00"
            Me.arrTextColumn(4) = "00,000.00"
            Me.arrTextColumn(5) = "000,000.00"
            Me.arrTextColumn(6) = "__2015-03-01_"
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try


    End Sub
    ''' <summary>
    ''' Disposes the previous Graphics before creating one for PictureBox1's current handle, so
    ''' repeated calls do not pile up handles.
    ''' </summary>
    Sub GetDC()
        If gDC IsNot Nothing Then gDC.Dispose()
        gDC = Graphics.FromHwnd(PictureBox1.Handle)
    End Sub
    ''' <summary>
    ''' Measures each sample in the stored font and rounds to whole pixels. It needs gDC from GetDC,
    ''' and the temporary font is disposed even when measuring fails.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim NumCol As Byte
        Dim TextSize As SizeF
        Dim strColFont As Font

        strColFont = New Font(strFontName, intFontSize)
        Try
            NumCol = CByte(arrColName.Length - 1)
            For i As Byte = 1 To NumCol
                TextSize = gDC.MeasureString(arrTextColumn(i), strColFont)
                arrMinWidthColumn(i) = Math.Round(TextSize.Width)
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            strColFont.Dispose()
        End Try


    End Sub
    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click

        setClickOnOff()
    End Sub
    ''' <summary>
    ''' Toggles the panel. "True" collapses SplitContainer1.Panel1 and labels the button "Off", and
    ''' any other value expands it and labels it "On". When the host flag is set, the share button
    ''' is enabled only while the panel shows.
    ''' </summary>
    Private Sub setClickOnOff()
        Try
            If isOnOrOff = "True" Then  ' Close the symbollist

                ToolStripButton1.Text = "Off"
                ToolStripButton1.ForeColor = Color.Red
                OnOffSymbol = "False"
                If showFacebookBt = True Then
                    ToolStripButton3.Enabled = False
                End If
                SplitContainer1.Panel1Collapsed = True
            Else
                ToolStripButton1.Text = "On"
                ToolStripButton1.ForeColor = Color.Green
                OnOffSymbol = "True"
                If showFacebookBt = True Then
                    ToolStripButton3.Enabled = True
                End If
                SplitContainer1.Panel1Collapsed = False
            End If
            isOnOrOff = OnOffSymbol ' ถ้ามีคนมาเปิดPageนี้แล้ว ค่า onOffSymbol ยังเป็น True อยู่ เพราะฉะนั้น เอาตัวนี้มาใช้เช็คดีกว่า
            ' Tells the host the on/off state changed so it can persist OnOffSymbol.
            RaiseEvent ItemChange()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try


    End Sub
    ''' <summary>
    ''' Draws the ranking panel: a hatched background, a two-line title, a centre line, and up to
    ''' five entries that alternate right and left, each with a numbered circle on the centre line.
    ''' Every pen, brush and font is disposed at the end.
    ''' </summary>
    Private Sub drawingRanking(ByVal e As Graphics)
        Dim g As Graphics = e

        Try
            ' Only the first draw applies the saved height. Later draws keep whatever height the
            ' splitter gives.
            If isFirstDrawPBRank = True Then
                SplitContainer1.SplitterDistance = heightPBRanking
                PictureBoxRanking.Height = heightPBRanking
                isFirstDrawPBRank = False
            End If


            Dim btColor As New System.Drawing.ColorConverter()
            Dim lineColor As Color = CType(btColor.ConvertFromString("#7bc142"), Color)

            Dim lines As New Pen(lineColor, 3)
            Dim lines2 As New Pen(lineColor, 2)
            Dim fsTitleColor As New SolidBrush(lineColor)
            lines.EndCap = Drawing2D.LineCap.RoundAnchor

            Dim btColor2 As New System.Drawing.ColorConverter()
            Dim color2 As Color = CType(btColor2.ConvertFromString("#343434"), Color)
            Dim rectanglePen As New Pen(color2, 3)

            Dim LineColorCirCle As New System.Drawing.ColorConverter()
            Dim color3 As Color = CType(LineColorCirCle.ConvertFromString("#878787"), Color)
            Dim fsColor As New SolidBrush(color3)

            Dim fsColor1 As New System.Drawing.ColorConverter()
            Dim fontColor1 As Color = CType(fsColor1.ConvertFromString("#ffffff"), Color)
            Dim fsTextMipital As New SolidBrush(fontColor1)

            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

            ' draw style
            Dim btColor3 As New System.Drawing.ColorConverter()
            Dim color7 As Color = CType(btColor3.ConvertFromString("#161616"), Color)

            Dim RectangleHatchStyle As New HatchBrush(HatchStyle.WideUpwardDiagonal, color7)
            g.FillRectangle(RectangleHatchStyle, New Rectangle(0, 0, PictureBoxRanking.Width, PictureBoxRanking.Height))

            RowRanking = dataListSymbol.Count
            ' With no entries, only the background is drawn, which is what shows during a request.
            If RowRanking = 0 Then
                DisposeAll(lines, lines2, fsTitleColor, rectanglePen, fsColor, fsTextMipital, RectangleHatchStyle)
                Exit Sub
            End If

            ' draw Symbol
            Dim highBar As Integer = (PictureBoxRanking.Height - 5) / RowRanking
            Dim fontsizeSymbol = calFontSize(New Font(Me.strFontName, Me.intFontSize + 3, FontStyle.Regular), highBar, e)
            Dim fontsizeFundamental = calFontSize(New Font(Me.strFontName, Me.intFontSize + 5, FontStyle.Bold), highBar, e)
            Dim fontsizeSymbolFullName = calFontSize(New Font(Me.strFontName, Me.intFontSize + 3, FontStyle.Regular), highBar, e)
            Dim fontsizeRanking = calFontSize(New Font(Me.strFontName, Me.intFontSize + 3, FontStyle.Bold), highBar, e)

            Dim Numstring = g.MeasureString("Fundamental", CType(fontsizeFundamental, Font))
            Dim numStringRanking = g.MeasureString("Ranking", CType(fontsizeRanking, Font))

            Dim oSymbolList As clsSymbol
            ' set Location ( Fundamantal / Ranking )
            g.DrawString("Fundamental", CType(fontsizeFundamental, Font), fsTitleColor, PictureBoxRanking.Width / 2 - Numstring.Width / 2, 0)
            ' "Ranking" starts a quarter of the title width to the right of where "Fundamental"
            ' starts, on the line just below it.
            g.DrawString("Ranking", CType(fontsizeRanking, Font), fsTextMipital, PictureBoxRanking.Width / 2 - Numstring.Width / 2 + (Numstring.Width / 4), 0 + (Numstring.Height))

            ' Bars share the height left under the two title lines. For example, 250 px with title
            ' lines of 20 and 16 px and five entries gives (250 - 5 - 36) / 5 = 41.8, stored as
            ' 42, so the circle diameter is 21.
            highBar = (PictureBoxRanking.Height - 5 - (Numstring.Height) - (numStringRanking.Height)) / RowRanking
            ' The circle diameter is half the bar height.
            Dim fixHeightRect = (highBar - (highBar * 0.5))
            Dim heightCircleLocation = (highBar - fixHeightRect) / 2

            ' draw plus
            g.DrawLine(rectanglePen, CSng(PictureBoxRanking.Width / 2), Numstring.Height + numStringRanking.Height, CSng(PictureBoxRanking.Width / 2), PictureBoxRanking.Height)

            Dim xx As Integer = 0
            Dim yy As Integer = 0
            Dim ddWidth As Integer = 0
            Dim ddHeight As Integer = 0
            Dim ddWidth2 As Integer

            Dim ddHeight2 = 0
            For i As Integer = 0 To RowRanking - 1 Step 1

                oSymbolList = dataListSymbol(i)
                Dim SizeSymbol = g.MeasureString(oSymbolList.Symbol, CType(fontsizeSymbol, Font))
                Dim SizeFullSymbol = g.MeasureString(oSymbolList.FullNameSymbo, CType(fontsizeSymbolFullName, Font))
                Dim vRow As Integer = i + 1
                ' draw line to left and right side
                If i Mod 2 = 0 Then
                    xx = PictureBoxRanking.Width / 2 + 30 + 5
                    yy = highBar * vRow - (highBar / 2) - SizeSymbol.Height + Numstring.Height + numStringRanking.Height
                    g.DrawString(oSymbolList.Symbol, CType(fontsizeSymbol, Font), System.Drawing.Brushes.White, xx, yy)

                    g.DrawString(oSymbolList.FullNameSymbo, CType(fontsizeSymbolFullName, Font), fsColor, PictureBoxRanking.Width / 2 + +30 + 5, (highBar * vRow) - (highBar / 2) + (Numstring.Height) + (numStringRanking.Height) + 3)
                    g.DrawLine(lines, CSng(PictureBoxRanking.Width / 2 + (SizeFullSymbol.Width + 30) - 5), CSng(highBar * vRow - (highBar / 2) + (Numstring.Height + numStringRanking.Height)), CSng(PictureBoxRanking.Width / 2 + 30 + 5), CSng(highBar * vRow - (highBar / 2) + (Numstring.Height + numStringRanking.Height)))


                Else
                    xx = PictureBoxRanking.Width / 2 - 30 - SizeSymbol.Width - 7
                    yy = highBar * vRow - (highBar / 2) - SizeSymbol.Height + Numstring.Height + numStringRanking.Height
                    g.DrawString(oSymbolList.Symbol, CType(fontsizeSymbol, Font), System.Drawing.Brushes.White, xx, yy)

                    g.DrawString(oSymbolList.FullNameSymbo, CType(fontsizeSymbolFullName, Font), fsColor, PictureBoxRanking.Width / 2 - (30 + SizeFullSymbol.Width), (highBar * vRow) - (highBar / 2) + (Numstring.Height) + (numStringRanking.Height) + 3)
                    g.DrawLine(lines, CSng(PictureBoxRanking.Width / 2 - (SizeFullSymbol.Width + 30)), CSng(highBar * vRow - (highBar / 2) + (Numstring.Height + numStringRanking.Height)), CSng(PictureBoxRanking.Width / 2 - 30 - 10), CSng(highBar * vRow - (highBar / 2) + (Numstring.Height + numStringRanking.Height)))

                End If
                xx = PictureBoxRanking.Width / 2 - ((highBar - fixHeightRect) / 2) - 1
                yy = highBar * vRow - ((highBar) / 2) - ((highBar - fixHeightRect) / 2) - 1 + Numstring.Height + numStringRanking.Height
                ddWidth = (highBar - fixHeightRect)
                ddHeight = (highBar - fixHeightRect)

                ddWidth2 = (highBar - fixHeightRect)
                ddHeight2 = (highBar - fixHeightRect)

                ' If the computed diameter is larger than the fixed caps (30 by default), the
                ' circle is drawn at the capped size just left of centre. Otherwise it uses the
                ' computed diameter, centred on the line.
                If ddWidth2 > fixHeightRactangle Or ddHeight2 > fixWidthRactangle Then   ' จัด  location วงกลม

                    g.FillEllipse(System.Drawing.Brushes.Black, CInt(PictureBoxRanking.Width / 2) - 16, CSng(highBar * vRow - (highBar / 2) - SizeSymbol.Height + Numstring.Height + numStringRanking.Height + 4), CSng(fixWidthRactangle), CSng(fixHeightRactangle))
                    g.DrawEllipse(lines2, CInt(PictureBoxRanking.Width / 2) - 16, CSng(highBar * vRow - (highBar / 2) - SizeSymbol.Height + Numstring.Height + numStringRanking.Height + 4), CSng(fixWidthRactangle), CSng(fixHeightRactangle))

                    Dim SizeNumTable = g.MeasureString(CStr(vRow), CType(fontsizeSymbol, Font))
                    ' The rank number is i + 1, vertically centred on the bar's middle.
                    g.DrawString(CStr(vRow), CType(fontsizeSymbol, Font), System.Drawing.Brushes.White, (New PointF(CInt(PictureBoxRanking.Width / 2) - 8, highBar * vRow - (highBar / 2) - (SizeNumTable.Height / 2) + Numstring.Height + numStringRanking.Height)))
                Else

                    g.FillEllipse(System.Drawing.Brushes.Black, CSng(PictureBoxRanking.Width / 2 - ((highBar - fixHeightRect) / 2) - 1), CSng(highBar * vRow - ((highBar) / 2) - ((highBar - fixHeightRect) / 2) - 1 + Numstring.Height + numStringRanking.Height), CSng(highBar - fixHeightRect), CSng(highBar - fixHeightRect))
                    g.DrawEllipse(lines2, xx, yy, ddWidth, ddHeight)

                    Dim SizeNumTable = g.MeasureString(CStr(vRow), CType(fontsizeSymbol, Font))
                    g.DrawString(CStr(vRow), CType(fontsizeSymbol, Font), System.Drawing.Brushes.White, PictureBoxRanking.Width / 2 - (SizeNumTable.Width / 2), highBar * vRow - (highBar / 2) - (SizeNumTable.Height / 2) + Numstring.Height + numStringRanking.Height)
                End If
            Next
            DisposeAll(lines, lines2, fsTitleColor, rectanglePen, fsColor, fsTextMipital, RectangleHatchStyle, CType(fontsizeSymbol, Font), CType(fontsizeFundamental, Font), CType(fontsizeSymbolFullName, Font), CType(fontsizeRanking, Font))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' The current panel height is written back for the host to persist, and ItemChange is
            ' raised on every paint, including ones that failed.
            Me.HeightPictureBoxRanking = PictureBoxRanking.Height
            RaiseEvent ItemChange()   ' save layout  trigger to frmmain
        End Try
    End Sub
    ''' <summary>
    ''' Skips Nothing entries, so callers can pass any mix of objects they created.
    ''' </summary>
    Private Sub DisposeAll(ByVal ParamArray items() As IDisposable)
        For Each item As IDisposable In items
            If item IsNot Nothing Then item.Dispose()
        Next
    End Sub
    Private Sub PictureBoxRanking_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxRanking.MouseDown
        Try
            RaiseEvent Activated()
            ' Any click on the ranking panel sends an empty OpenWith, since no entry hit-testing
            ' is done there.
            RaiseEvent OpenWith("")
            PictureBoxRanking.Focus()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub PictureBoxRanking_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxRanking.Paint
        ' Nothing is drawn until the first reply has been handled.
        If wsIsLoadFinished Then
            drawingRanking(e.Graphics)
        End If

    End Sub
    ''' <summary>
    ''' Shrinks the font 1 point at a time, disposing each replaced font, until "####" is shorter
    ''' than half of heightPic or Size - 1 steps have run. For example, a 12 pt font with heightPic
    ''' 40 shrinks until its text height is under 20. The return has no declared type, so callers
    ''' cast it to Font and must dispose it.
    ''' </summary>
    Private Function calFontSize(oFont As Font, heightPic As Integer, e As Graphics)

        Dim graphicsObj As Graphics = e
        Try
            For i = 1 To oFont.Size - 1
                Dim textSize = graphicsObj.MeasureString("####", oFont)
                If textSize.Height < heightPic / 2 Then
                    Exit For
                End If
                Dim smallerFont As New Font(oFont.FontFamily, oFont.Size - 1, oFont.Style)
                oFont.Dispose()
                oFont = smallerFont
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub calFontSize ", ex.Message)
        End Try

        Return oFont
    End Function
    ''' <summary>
    ''' Colors Last (column 4) by its own sign and Prev (column 3) by its own sign. The symbol and
    ''' %Chg columns (2 and 5) follow the sign of PerChg. A zero or NaN value fails both tests and
    ''' gets NormalColor.
    ''' </summary>
    Private Sub setFontUpDownColor()
        Try
            For i As Integer = 0 To arrayDataInTable.Count - 1 Step 1
                Dim obody As clsSymbol = arrayDataInTable(i)
                If obody.NetProfitLast > 0 Then
                    oGridList.ForeColorMatrix(obody.rowIndex, 4) = UpColor
                ElseIf obody.NetProfitLast < 0 Then
                    oGridList.ForeColorMatrix(obody.rowIndex, 4) = DownColor
                Else
                    oGridList.ForeColorMatrix(obody.rowIndex, 4) = NormalColor
                End If


                If obody.NetProfitFirst > 0 Then
                    oGridList.ForeColorMatrix(obody.rowIndex, 3) = UpColor

                ElseIf obody.NetProfitFirst < 0 Then
                    oGridList.ForeColorMatrix(obody.rowIndex, 3) = DownColor
                Else
                    oGridList.ForeColorMatrix(obody.rowIndex, 3) = NormalColor
                End If


                If obody.PerChg > 0 Then
                    oGridList.ForeColorMatrix(obody.rowIndex, 2) = UpColor
                    oGridList.ForeColorMatrix(obody.rowIndex, 5) = UpColor

                ElseIf obody.PerChg < 0 Then
                    oGridList.ForeColorMatrix(obody.rowIndex, 2) = DownColor
                    oGridList.ForeColorMatrix(obody.rowIndex, 5) = DownColor
                Else
                    oGridList.ForeColorMatrix(obody.rowIndex, 2) = NormalColor
                    oGridList.ForeColorMatrix(obody.rowIndex, 5) = NormalColor
                End If

            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try


    End Sub

    ''' <summary>
    ''' Copies the control's screen area into a bitmap as wide as the ranking panel and as tall as
    ''' the panel plus the toolbar, so anything beyond that is clipped. The result is the PNG
    ''' encoded as Base64, or an empty string on failure.
    ''' </summary>
    Public Function CopyFromScreenImage() As String
        ' This code captures a picture of a region on the screen.
        ' First create an Image.
        Dim strImgBuffer As String = ""
        Dim bm As New Bitmap(PictureBoxRanking.Width, PictureBoxRanking.Height + ToolStrip1.Height)
        Dim ms As New MemoryStream()
        Try
            'get Location & Cut Full Size this U.C.
            Dim edLocation As Point = Me.PointToScreen(Point.Empty)

            Dim gp As Graphics = Graphics.FromImage(bm)

            ' Reads pixels from the screen at the control's top-left, so whatever is on screen
            ' there is what gets captured.
            gp.CopyFromScreen(New Point(edLocation.X, edLocation.Y), Point.Empty, Me.Bounds.Size)
            gp.InterpolationMode = InterpolationMode.Default
            gp.SmoothingMode = SmoothingMode.Default
            gp.TextRenderingHint = TextRenderingHint.SystemDefault
            gp.Dispose()
            bm.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            strImgBuffer = Convert.ToBase64String(ms.ToArray())
        Catch ex As System.Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            bm.Dispose()
            ms.Close()
            ms.Dispose()
        End Try

        Return strImgBuffer
    End Function
    Public Event ShareFB(ByVal str As String, ByVal imgStr As String)
    ''' <summary>
    ''' Captures the control and raises ShareFB with a fixed caption and the Base64 image.
    ''' </summary>
    Private Sub Graph_ShareFB()
        Dim strImg As String = CopyFromScreenImage()
        RaiseEvent ShareFB("Feature Fundamental Ranking efinStockPickUp", strImg)
    End Sub

    Private Sub PictureBoxRanking_Resize(sender As System.Object, e As System.EventArgs) Handles PictureBoxRanking.Resize
        Try
            ' Repaints at the new size, and the draw recomputes bar heights from it.
            PictureBoxRanking.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub ToolStripLabel1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripLabel1.MouseDown
        ' Each toolbar label and the toolbar itself only report activation to the host.
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStripLabel2_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripLabel2.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStripLabel3_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripLabel3.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStripLabel4_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripLabel4.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStripButton3_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton3.Click
        ' The share button starts the capture and the ShareFB event.
        Graph_ShareFB()
    End Sub

    Private Sub ToolStrip1_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStrip1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseDown
        RaiseEvent Activated()
    End Sub
End Class
