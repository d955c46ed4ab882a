' Implements a user control that asks a web service for an F-Score or G-Score analysis of one
' symbol and draws the result in two grids on one picture box: a main score table and a one-row
' legend below it. LoadControls must run first. It fills the score-type combo from the
' DisplayFscore and DisplayGscore flags, builds both grids, applies colors and fonts, sets bLoaded
' and sends the first request. Symbol entry, score-type selection and the SymbolList and TypeList
' properties all lead to GetWebService, which sends an asynchronous call and disables the toolbar.
' ws_ReturnValueCompleted parses the reply into rows, records each row's status in arrRowName for
' the custom-draw handler, re-enables the toolbar and raises completion events to the host.
Imports System.Web.Services.Protocols
Imports System.Web.Services
Imports System.Threading
Imports System.Net
Imports TorneRel.Libraries.StockGridView

Public Class ucFScoreGScoreAnalysis

#Region "Variable"
    ''' <summary>
    ''' Set True at the end of LoadControls. Until then property setters only store their values and
    ''' the change handlers skip their work, because the grids may not exist yet.
    ''' </summary>
    Dim bLoaded As Boolean
    ''' <summary>
    ''' Gates GetWebService. It becomes True in LoadControls right after bLoaded, so no request is
    ''' sent before the grids are built.
    ''' </summary>
    Dim FlagGetWs As Boolean
    ''' <summary>
    ''' Maps the score-type combo text to the code sent to the service: "F-Score" to 12 and
    ''' "G-Score" to 13. SetScoreType adds an entry only for each enabled type.
    ''' </summary>
    Private scoreTypeList As New Dictionary(Of String, String)
    ''' <summary>
    ''' Declared WithEvents so ws_ReturnValueCompleted receives the asynchronous reply. Its Url,
    ''' proxy, timeout and protocol settings come from the URL property and the SetMy... properties.
    ''' </summary>
    Public WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' The main score table. It is created in LoadControls, so code that touches it before then
    ''' throws, and the error is reported through SendErrorMsg.
    ''' </summary>
    Public WithEvents oGridList As TorneRel.Libraries.StockGridView.StockGridList
    ''' <summary>
    ''' The one-row legend grid. It is drawn in the same picture box and kept below oGridList by
    ''' SetRemarkPosition and Timer1_Tick.
    ''' </summary>
    Public WithEvents oGridListmark As TorneRel.Libraries.StockGridView.StockGridList
    Dim oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    Dim gDC As Graphics
    Dim m_FontSize As Integer = 9
    Dim m_FontName As String = "ARIAL"
    Dim oGridColor, oBgColor, oFontHeaderColor, oHeadBgColor, oHeadSubBgColor, m_UpColor, m_DownColor, m_NormalColor As Color
    Dim m_RemarkColor, m_toolstripBgColor, m_toolstripFontColor, m_ComboBoxBgColor, m_ComboBoxFontColor As Color
    Dim m_dateColor, m_sortHeaderBg As Color
    ''' <summary>
    ''' Minimum pixel widths per column, filled by SetMinColumnWidth from the sample text in
    ''' arrTextColumn. ResizePictureBox reads index 2 as the floor for the last column.
    ''' </summary>
    Dim arrMinWidthColumn(3) As Double
    Dim arrTextColumn(3) As String
    Dim m_KeyAuth As String
    Dim m_URL As String
    Dim RowTable As Integer = 0
    Dim m_SymbolList As String = ""
    Dim m_TypeList As String = ""
    Dim m_AutoComplete As Boolean = True
    ''' <summary>
    ''' Set True by the combo selection handlers so the Enter KeyDown that follows does not send a
    ''' second request for the same change. Both key handlers reset it to False.
    ''' </summary>
    Dim bKeyDown As Boolean
    ''' <summary>
    ''' Alternation counter for oGridListmark_CustomDraw: 0 means the next custom cell gets the Up
    ''' color circle, 1 means the Down color. It is reset to 0 when the legend is rebuilt and when
    ''' either of those colors changes.
    ''' </summary>
    Dim checkCount As Integer = 0
    Dim bDisplayFscore As Boolean = False
    Dim bDisplayGscore As Boolean = False
    ''' <summary>
    ''' DrawTable sets bCheckGrid1 and bCheckGrid2 once each grid is built. The first Paint that
    ''' sees both starts Timer1 and clears them, so the timer is armed once per build.
    ''' </summary>
    Dim bCheckGrid1 As Boolean = False
    Dim bCheckGrid2 As Boolean = False
    ''' <summary>
    ''' Header labels of the main grid. DrawTable and the selection handler replace the blank first
    ''' entry with the selected score-type name. The array's length, three, also fixes the column
    ''' count and the share of width given to column 0.
    ''' </summary>
    Dim arrColumnName() As String = {"", "Score", "Detail"}
    Dim arrColNumber() As String
    ''' <summary>
    ''' Maps each 1-based data row number, converted to String, to the status field of that row,
    ''' such as "Y", "N" or "N/A". It is rebuilt on each reply and read by the color setters and by
    ''' oGridList_CustomDraw.
    ''' </summary>
    Private arrRowName As New Dictionary(Of String, String)
    ''' <summary>
    ''' The valid symbols. CheckInAutoComplete tests exact, case-sensitive membership, and text
    ''' typed into the combo is uppercased before that test.
    ''' </summary>
    Public oListSymbols As New List(Of String)

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Exposes the symbol combo itself, so the host can configure it directly.
    ''' </summary>
    Public Property ComboBox() As ToolStripComboBox
        Get
            Return tscbsymbol
        End Get
        Set(ByVal value As ToolStripComboBox)
            tscbsymbol = value

        End Set
    End Property

    ''' <summary>
    ''' Exposes the score-type combo. Its item texts must stay equal to the keys of scoreTypeList,
    ''' because GetWebService looks the code up by that text.
    ''' </summary>
    Public Property ComboBox2() As ToolStripComboBox
        Get
            Return tscbscoretype

        End Get
        Set(ByVal value As ToolStripComboBox)
            tscbscoretype = value

        End Set
    End Property

    ''' <summary>
    ''' Accepts only a non-empty value found in oListSymbols and silently ignores any other value.
    ''' After load, an accepted value is shown in the combo and fetched at once.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If value <> m_SymbolList Then
                If CheckInAutoComplete(value) Then
                    m_SymbolList = value
                    If bLoaded Then
                        tscbsymbol.Text = m_SymbolList
                        GetWebService(m_SymbolList)
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the score-type code as text. After load, "13" selects combo index 1 and any other
    ''' value selects index 0. A real index change raises tscbscoretype_SelectedIndexChanged and so
    ''' sends a new request.
    ''' </summary>
    Public Property TypeList() As String
        Get
            Return m_TypeList
        End Get
        Set(ByVal value As String)
            If value <> m_TypeList Then
                m_TypeList = value
                If bLoaded Then
                    If m_TypeList = "13" Then
                        tscbscoretype.SelectedIndex = 1
                    Else
                        tscbscoretype.SelectedIndex = 0
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Switches the symbol combo between a drop-down with suggestions and a simple box. It also
    ''' decides which handler reacts to Enter (KeyDown when True, KeyPress when False) and whether
    ''' selection changes send requests.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If value <> m_AutoComplete Then
                m_AutoComplete = value
                If bLoaded Then
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Besides recoloring the score text, updates the legend label in column 2 and resets
    ''' checkCount so the legend circles restart their Up/Down alternation on the repaint.
    ''' </summary>
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            If Not m_UpColor.Equals(value) Then
                m_UpColor = value
                If bLoaded Then
                    SetFontColor()
                    oGridListmark.ForeColorMatrix(1, 2) = m_UpColor
                    PictureBoxFGScore.Refresh()
                    checkCount = 0
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirrors UpColor for the legend label in column 4. oGridList_CustomDraw reads this color each
    ''' time it draws a "N" circle.
    ''' </summary>
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            If Not m_DownColor.Equals(value) Then
                m_DownColor = value
                If bLoaded Then
                    SetFontColor()
                    oGridListmark.ForeColorMatrix(1, 4) = m_DownColor
                    PictureBoxFGScore.Refresh()
                    checkCount = 0
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)
            If Not m_NormalColor.Equals(value) Then
                m_NormalColor = value
                If bLoaded Then
                    SetFontColor()
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A font change re-measures the minimum widths, refits the last column and moves the legend
    ''' below the resized table, in that order, because each step uses the result of the one before.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If Not m_FontSize.Equals(value) Then
                m_FontSize = value
                If bLoaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    SetRemarkPosition()
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If Not m_FontName = value Then
                m_FontName = value
                If bLoaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    SetRemarkPosition()
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The header text color applies to row 0 and to the row labels in column 0.
    ''' </summary>
    Public Property FontHeaderColor() As Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal value As Color)
            If Not oFontHeaderColor.Equals(value) Then
                oFontHeaderColor = value
                If bLoaded Then
                    SetHeaderFontColor()
                    SetHeaderSubFontColor()
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SortHeaderBg() As Color
        Get
            Return m_sortHeaderBg
        End Get
        Set(ByVal value As Color)
            If Not m_sortHeaderBg.Equals(value) Then
                m_sortHeaderBg = value
                If bLoaded Then
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return oGridColor
        End Get
        Set(ByVal value As Color)
            If Not oGridColor.Equals(value) Then
                oGridColor = value
                If bLoaded Then
                    SetGridColor()
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return oBgColor
        End Get
        Set(ByVal value As Color)
            If Not oBgColor.Equals(value) Then
                oBgColor = value
                If bLoaded Then
                    SetBgColor()
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Color
        Get
            Return oHeadBgColor
        End Get
        Set(ByVal value As Color)
            If Not oHeadBgColor.Equals(value) Then
                oHeadBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SubHeaderBgColor() As Color
        Get
            Return oHeadSubBgColor
        End Get
        Set(ByVal value As Color)
            If Not oHeadSubBgColor.Equals(value) Then
                oHeadSubBgColor = value
                If bLoaded Then
                    SetHeaderSubBgColor()
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text color of the legend's remark cell; SetGridColor also reapplies it.
    ''' </summary>
    Public Property RemarkColor() As Color
        Get
            Return m_RemarkColor
        End Get
        Set(ByVal value As Color)
            If Not m_RemarkColor.Equals(value) Then
                m_RemarkColor = value
                If bLoaded Then
                    oGridListmark.ForeColorMatrix(1, 0) = m_RemarkColor
                    PictureBoxFGScore.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ToolstripBgColor() As Color
        Get
            Return m_toolstripBgColor
        End Get
        Set(ByVal value As Color)
            If Not m_toolstripBgColor.Equals(value) Then
                m_toolstripBgColor = value
                If bLoaded Then
                    ToolStrip1.BackColor = m_toolstripBgColor
                End If
            End If
        End Set
    End Property

    Public Property ToolstripFontColor() As Color
        Get
            Return m_toolstripFontColor
        End Get
        Set(ByVal value As Color)
            If Not m_toolstripFontColor.Equals(value) Then
                m_toolstripFontColor = value
                If bLoaded Then
                    ToolStripLabel1.ForeColor = m_toolstripFontColor
                End If
            End If
        End Set
    End Property

    Public Property ComboBoxBgColor() As Color
        Get
            Return m_ComboBoxBgColor
        End Get
        Set(ByVal value As Color)
            If Not m_ComboBoxBgColor.Equals(value) Then
                m_ComboBoxBgColor = value
                If bLoaded Then
                    tscbscoretype.BackColor = m_ComboBoxBgColor
                    tscbsymbol.BackColor = m_ComboBoxBgColor
                End If
            End If
        End Set
    End Property

    Public Property ComboBoxFontColor() As Color
        Get
            Return m_ComboBoxFontColor
        End Get
        Set(ByVal value As Color)
            If Not m_ComboBoxFontColor.Equals(value) Then
                m_ComboBoxFontColor = value
                If bLoaded Then
                    tscbscoretype.ForeColor = m_ComboBoxFontColor
                    tscbsymbol.ForeColor = m_ComboBoxFontColor
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sent as the first argument of every web-service call. Setting it does not start a request.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If Not m_KeyAuth = value Then
                m_KeyAuth = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applied to ws immediately, so it can be set before or after LoadControls.
    ''' </summary>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            If Not m_URL = value Then
                m_URL = value
                ws.Url = m_URL
            End If
        End Set
    End Property

    ''' <summary>
    ''' Must be set before LoadControls. SetScoreType reads it once to fill the score-type combo,
    ''' and with both flags False the control stays disabled.
    ''' </summary>
    Public Property DisplayFscore As Boolean
        Get
            Return bDisplayFscore
        End Get
        Set(ByVal value As Boolean)
            If Not bDisplayFscore = value Then
                bDisplayFscore = value
            End If
        End Set
    End Property

    Public Property DisplayGscore As Boolean
        Get
            Return bDisplayGscore
        End Get
        Set(ByVal value As Boolean)
            If Not bDisplayGscore = value Then
                bDisplayGscore = value
            End If
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Runs its setup only once. DrawTable must come before the color and font setters because they
    ''' write into cells it creates.
    ''' </summary>
    Public Sub LoadControls()
        Try
            If bLoaded = False Then
                oGridList = New TorneRel.Libraries.StockGridView.StockGridList
                oGridListmark = New TorneRel.Libraries.StockGridView.StockGridList
                bCheckGrid1 = False
                bCheckGrid2 = False
                ' Fills the combo before the flag check and before DrawTable, which copies the
                ' selected type name into the header cell.
                SetScoreType()
                ' With neither score type enabled, both entry combos are disabled and a warning
                ' box is shown. bLoaded stays False, so a later call repeats this check.
                If bDisplayGscore = False AndAlso bDisplayFscore = False Then
                    tscbsymbol.Enabled = False
                    tscbscoretype.Enabled = False
                    MsgBox("Features นี้ยังไม่ถูกเปิดใช้งาน Parameter !", MsgBoxStyle.Exclamation, "Warning!")
                    Exit Sub
                End If
                DrawTable()
                SetArrTextColumnWidth()
                SetBgColor()
                SetGridColor()
                SetHeaderBgColor()
                SetHeaderFontColor()
                SetFontColor()
                SetHeaderSubBgColor()
                SetHeaderSubFontColor()
                SetFontSize()
                SetFontName()

                ' Set only after styling, so setters called during setup do not trigger repaints
                ' or requests.
                bLoaded = True
                FlagGetWs = True

                initialAutoComplete()

                PictureBoxFGScore.Refresh()

                ' With no symbol yet, the placeholder "Enter" is shown and a request is still sent
                ' with an empty symbol.
                If m_SymbolList = "" Then
                    tscbsymbol.Text = "Enter"
                    GetWebService(m_SymbolList)
                Else
                    tscbsymbol.Text = m_SymbolList
                    GetWebService(m_SymbolList)
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControls", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the request from the symbol, the type code and the detail flag joined by "|". With
    ''' symbol "ABC", F-Score selected and bDetail True, the third argument is "ABC|12|True". The
    ''' toolbar disabled here is re-enabled only in ws_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetWebService(ByVal strSymbol As String)
        Dim bDetail As Boolean = True
        Try
            ToolStrip1.Enabled = False
            If FlagGetWs Then
                Dim strError As String = ""

                ' The type code is looked up from the combo text, so combo text that is not a key
                ' of scoreTypeList throws KeyNotFoundException, which is reported through
                ' SendErrorMsg.
                ws.ReturnValueAsync(KeyAuth, "0130", strSymbol & "|" & scoreTypeList(tscbscoretype.Text.ToString) & "|" & bDetail)

                ' StartGetWs and EnableLoading pair with LoadComplete and Disableloading, which
                ' are raised when the reply has been handled.
                RaiseEvent StartGetWs(m_SymbolList, "SET")
                RaiseEvent EnableLoading()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetWebService ", ex.Message)

        End Try
    End Sub

#End Region

#Region "Setting Color/Font/Name"

    ''' <summary>
    ''' Before the first reply, arrRowName is empty, so only the grid defaults change. Once rows
    ''' exist, their score and detail cells are recolored too. All five legend cells share this
    ''' background.
    ''' </summary>
    Private Sub SetBgColor()
        Dim obj As String
        Try
            Me.BackColor = oBgColor
            PictureBoxFGScore.BackColor = oBgColor
            oGridList.BackColor = oBgColor

            For Each obj In arrRowName.Keys
                oGridList.BackColorMatrix(obj, 1) = oBgColor
                oGridList.BackColorMatrix(obj, 2) = oBgColor
            Next
            oGridListmark.BackColor = oBgColor
            oGridListmark.BackColorMatrix(1, 0) = oBgColor
            oGridListmark.BackColorMatrix(1, 1) = oBgColor
            oGridListmark.BackColorMatrix(1, 2) = oBgColor
            oGridListmark.BackColorMatrix(1, 3) = oBgColor
            oGridListmark.BackColorMatrix(1, 4) = oBgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns on the main table border and uses the grid color for both the outer border and the
    ''' column borders.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridList.Border = True
            oGridList.BorderColor = oGridColor

            oGridListmark.ForeColorMatrix(1, 0) = m_RemarkColor

            oGridList.ColumnBorderColor = oGridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Colors the whole header row, and also column 0 of the last data row, whose number equals
    ''' arrRowName.Count, so that summary row matches the header.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim i As Byte
        Try
            For i = 0 To arrColumnName.Length - 1
                oGridList.BackColorMatrix(0, i) = oHeadBgColor
            Next
            oGridList.BackColorMatrix(arrRowName.Count, 0) = oHeadBgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Gives column 0 of every data row the sub-header background except the last row, which gets
    ''' the header background. This repeats the shading ws_ReturnValueCompleted gives the final row.
    ''' </summary>
    Private Sub SetHeaderSubBgColor()
        Dim obj As String
        Try
            For Each obj In arrRowName.Keys
                oGridList.BackColorMatrix(obj, 0) = oHeadSubBgColor
                If CType(obj, Double) = arrRowName.Count Then
                    oGridList.BackColorMatrix(obj, 0) = oHeadBgColor
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderSubBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Colors only the text of header row 0; the row labels are colored by SetHeaderSubFontColor.
    ''' </summary>
    Private Sub SetHeaderFontColor()
        Dim i As Byte
        Try
            For i = 0 To arrColumnName.Length - 1
                oGridList.ForeColorMatrix(0, i) = oFontHeaderColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Colors the row labels in column 0 of each data row. It walks arrRowName, so it affects only
    ''' rows from the latest reply.
    ''' </summary>
    Private Sub SetHeaderSubFontColor()
        Dim obj As String
        Try
            For Each obj In arrRowName.Keys
                oGridList.ForeColorMatrix(obj, 0) = oFontHeaderColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderSubFontColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads NormalColor through the property. It is called after each reply because newly added
    ''' rows start with the grid's default colors.
    ''' </summary>
    Private Sub SetFontColor()
        Dim obj As String
        Try
            For Each obj In arrRowName.Keys
                oGridList.ForeColorMatrix(obj, 1) = NormalColor
                oGridList.ForeColorMatrix(obj, 2) = NormalColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Applies the size to the main table only; the legend keeps its fixed 8 point font set in
    ''' DrawTable.
    ''' </summary>
    Private Sub SetFontSize()
        Try
            oGridList.FontSize = m_FontSize
            Dim ft As Font = New Font(m_FontName, m_FontSize)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontSize ", ex.Message)

        End Try
    End Sub

    Private Sub SetFontName()
        Try
            oGridList.FontName = m_FontName
            Dim ft As Font = New Font(m_FontName, m_FontSize)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontName ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' SetIProxy and the SetMy... properties configure ws directly, so they take effect on the next
    ''' call from GetWebService.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal Value As WebProxy)
            ws.Proxy = Value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal Value As Integer)
            If Not ws Is Nothing Then
                ws.Timeout = Value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal Value As Boolean)
            If Not ws Is Nothing Then
                ws.MyKeepAlive = Value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(ByVal Value As SoapProtocolVersion)
            If Not ws Is Nothing Then
                ws.SoapVersion = Value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal Value As System.Version)
            If Not ws Is Nothing Then
                ws.MyHttpVersion = Value
            End If
        End Set
    End Property
#End Region

#Region "Function"
    ''' <summary>
    ''' Measures each column's sample text in the current font and stores the rounded width. The
    ''' graphics object is created from the picture box and disposed by Using on each call.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim ft As Font = New Font(m_FontName, m_FontSize)
        Dim mySize As SizeF
        Dim i As Byte
        Try
            gDC = PictureBoxFGScore.CreateGraphics()
            Using gDC
                For i = 0 To arrColumnName.Length - 1

                    mySize = gDC.MeasureString(arrTextColumn(i), ft)
                    arrMinWidthColumn(i) = Math.Round(mySize.Width)

                Next
            End Using
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The first enabled type sets TypeList only if it is still empty, so with both types enabled
    ''' F-Score ("12") becomes the default. The Finally block then selects the combo entry that
    ''' matches m_TypeList. It runs before bLoaded is set, so the resulting SelectedIndexChanged
    ''' does not send a request.
    ''' </summary>
    Private Sub SetScoreType()
        Try
            If bDisplayFscore Then
                scoreTypeList.Add("F-Score", 12)
                If TypeList = "" Then
                    TypeList = "12"
                End If
                tscbscoretype.Items.Add("F-Score")
            End If
            If bDisplayGscore Then
                scoreTypeList.Add("G-Score", 13)
                If TypeList = "" Then
                    TypeList = "13"
                End If
                tscbscoretype.Items.Add("G-Score")
            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetScoreType", ex.Message)
        Finally


            ' With both types enabled, index 0 is F-Score and index 1 is G-Score, following the
            ' order in which they were added above.
            If Me.bDisplayGscore AndAlso Me.bDisplayFscore Then
                If m_TypeList = "" Then
                    tscbscoretype.SelectedIndex = 0
                Else
                    If m_TypeList = "12" Then
                        tscbscoretype.SelectedIndex = 0
                    Else
                        tscbscoretype.SelectedIndex = 1
                    End If
                End If
            ElseIf bDisplayGscore OrElse bDisplayFscore Then
                tscbscoretype.SelectedIndex = 0
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sample text used only to measure minimum column widths.
    ''' </summary>
    Private Sub SetArrTextColumnWidth()
        Try

            arrTextColumn(0) = "XXXXXXX1"
            arrTextColumn(1) = "XXXXXXX2"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrTextColumnWidth ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Returns False for empty text, for text not in oListSymbols, and when the test throws.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        Try
            If text <> "" Then
                If oListSymbols.Contains(text) Then
                    Return True
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckInAutoComplete", ex.Message)
        End Try
        Return False
    End Function

    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                tscbsymbol.DropDownStyle = ComboBoxStyle.DropDown
                tscbsymbol.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                tscbsymbol.DropDownStyle = ComboBoxStyle.Simple
                tscbsymbol.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Gives the last column the width left after the first two, but never less than
    ''' arrMinWidthColumn(2). For example, a 400 pixel box with columns of 133 and 70 leaves 197 for
    ''' the last column. It then moves the legend under the table.
    ''' </summary>
    Public Sub ResizePictureBox()
        If bLoaded Then
            Try

                Dim lastColumnWidth As Double
                lastColumnWidth = Math.Round(PictureBoxFGScore.Width - (oGridList.ColumnWidth(0)) - (oGridList.ColumnWidth(1)))
                If lastColumnWidth < arrMinWidthColumn(2) Then
                    lastColumnWidth = arrMinWidthColumn(2)
                End If
                oGridList.ColumnWidth(2) = lastColumnWidth
                SetRemarkPosition()
            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub ResizePictureBox", ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds the legend first, then the main table. The legend has one blank row at index 1 with
    ''' five fixed cells: remark text, a circle, a label in the Up color, a circle and a label in
    ''' the Down color. Cells 1 and 3 are drawn by oGridListmark_CustomDraw.
    ''' </summary>
    Private Sub DrawTable()
        Dim i As Byte
        Try
            With oGridListmark
                .CanSelectionRow = False
                .LeftPos = 0
                .PictureBox = PictureBoxFGScore
                .AutoScrollBar = False

                .StepFirstRow = 1
                .StepFirstCol = 0
                .PolygonColor = oFontHeaderColor
                .ColumnBorder3D = Border3DStyle.Flat
                .CanSwapColumn = False
                .Border = False
                .SortStartRow = 0
                .CanResizeColumn = False
                .CanSortByColumn = False

            End With

            ' Restarts the Up/Down alternation so the first custom legend cell painted gets the Up
            ' color.
            checkCount = 0
            oGridListmark.AddItem("")

            oGridListmark.AddColumn("** Remark : Referred Lastest Quarter", 260)
            oGridListmark.AddColumn("", 30)
            oGridListmark.AddColumn("ผ่าน", 50)
            oGridListmark.AddColumn("", 30)
            oGridListmark.AddColumn("ไม่ผ่าน", 70)

            oGridListmark.InitialEditColumn("** Remark : Referred Lastest Quarter", 260)
            oGridListmark.InitialEditColumn("", 30)
            oGridListmark.InitialEditColumn("ผ่าน", 50)
            oGridListmark.InitialEditColumn("", 30)
            oGridListmark.InitialEditColumn("ไม่ผ่าน", 70)

            oGridListmark.BackColorMatrix(1, 0) = oBgColor
            oGridListmark.ForeColorMatrix(1, 0) = RemarkColor
            oGridListmark.BackColorMatrix(1, 1) = oBgColor
            oGridListmark.ForeColorMatrix(1, 2) = UpColor
            oGridListmark.BackColorMatrix(1, 2) = oBgColor
            oGridListmark.BackColorMatrix(1, 3) = oBgColor
            oGridListmark.ForeColorMatrix(1, 4) = DownColor
            oGridListmark.BackColorMatrix(1, 4) = oBgColor

            oGridListmark.TextMatrix(1, 0) = "** Remark : Referred Lastest Quarter"
            oGridListmark.TextMatrix(1, 2) = "ผ่าน"
            oGridListmark.TextMatrix(1, 4) = "ไม่ผ่าน"

            oGridListmark.CustomDrawMatrix(1, 1) = True
            oGridListmark.CustomDrawMatrix(1, 3) = True
            ' The legend hides its header row, so only row 1 is shown.
            oGridListmark.ColumnHeaderVisible = False

            oGridListmark.FontSize = 8
            oGridListmark.FontName = "Microsoft Sans Serif"
            bCheckGrid2 = True
            With oGridList
                .StartRow = 0
                .CanSelectionRow = False
                .TopPos = 0
                .LeftPos = 0
                .PictureBox = PictureBoxFGScore
                .AutoScrollBar = True

                .StepFirstRow = 1
                .StepFirstCol = 0
                .PolygonColor = oFontHeaderColor
                .ColumnBorder3D = Border3DStyle.Adjust
                .CanSwapColumn = False
                .Border = True
                .SortStartRow = 0
                .CanResizeColumn = True
                .CanSortByColumn = False

            End With

            ' Column 0 starts at one third of the picture box width, for example 100 pixels in a
            ' 300 pixel box, and shows the score-type name. The score and detail columns start at
            ' 70 pixels, and ResizePictureBox later stretches the last one.
            For i = 0 To arrColumnName.Length - 1
                If i = 0 Then
                    oGridList.AddColumn(arrColumnName(i), (PictureBoxFGScore.Width / arrColumnName.Length))
                    oGridList.InitialEditColumn(arrColumnName(i), (PictureBoxFGScore.Width / arrColumnName.Length))
                    oGridList.TextMatrix(0, i) = CType(tscbscoretype, ToolStripComboBox).Text.ToString
                Else
                    oGridList.AddColumn(arrColumnName(i), 70)
                    oGridList.InitialEditColumn(arrColumnName(i), 70)
                    oGridList.TextMatrix(0, i) = arrColumnName(i)
                End If
                oGridList.ForeColorMatrix(0, i) = oFontHeaderColor
                oGridList.BackColorMatrix(0, i) = oHeadBgColor
                oGridList.FontBoldMatrix(0, i) = True
                oGridList.TextAlignMatrix(0, i) = StockGridList.TextAlign.taCenterCenter
            Next

            bCheckGrid1 = True
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawTable ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Places the legend 5 pixels below the table's current height.
    ''' </summary>
    Private Sub SetRemarkPosition()
        Try
            oGridListmark.TopPos = oGridList.Height + 5


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetRemarkPosition ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Removes the data rows but keeps the header. Exceptions here are discarded without raising
    ''' SendErrorMsg.
    ''' </summary>
    Private Sub ClearGridData()
        Try
            oGridList.RemoveAllItem()

            PictureBoxFGScore.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub OnSpaceBar()
        Try
            tscbsymbol.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpaceBar ", ex.Message)

        End Try
    End Sub

#End Region

#Region "Events"
    Private Sub ucFScoreGScoreAnalysis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ucFScoreGScoreAnalysis_Load", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a 10 by 10 filled circle centered in the cell: the Up color for status "Y" and the
    ''' Down color for "N", compared exactly. Any other status draws nothing. The status is looked
    ''' up under key Row + 1. For a cell at X 140 with width 70, the circle starts at 140 + 35 - 5 =
    ''' 170.
    ''' </summary>
    Private Sub oGridList_CustomDraw(ByVal Row As Integer, ByVal Col As Integer, ByVal Rect As System.Drawing.Rectangle, ByRef G As System.Drawing.Graphics) Handles oGridList.CustomDraw
        Try
            Using reddash As New Pen(DownColor, 2), greenDash As New Pen(UpColor, 2), _
                  redDash2 As SolidBrush = New SolidBrush(DownColor), greenDash2 As SolidBrush = New SolidBrush(UpColor)

                G.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                G.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                G.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

                Dim chkStatus As String = ""
                If arrRowName.ContainsKey(Row + 1) Then
                    chkStatus = arrRowName(Row + 1)
                End If

                If chkStatus = "Y" Then
                    G.FillEllipse(greenDash2, Rect.X + CInt(Rect.Width / 2) - 5, Rect.Y + CInt(Rect.Height / 2) - 5, 10, 10)
                    Exit Sub
                ElseIf chkStatus = "N" Then
                    G.FillEllipse(redDash2, Rect.X + CInt(Rect.Width / 2) - 5, Rect.Y + CInt(Rect.Height / 2) - 5, 10, 10)
                    Exit Sub
                End If

            End Using
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_CustomDraw ", ex.Message)
        End Try
    End Sub

    Private Sub tscbscoretype_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tscbscoretype.MouseDown
        Try

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub tscbscoretype_MouseDown ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only in auto-complete mode after load. It renames the column 0 header, sets TypeList
    ''' from the selected name, and fetches the current symbol again. When the combo holds the
    ''' placeholder or an unknown symbol, it fetches with an empty symbol instead.
    ''' </summary>
    Private Sub tscbscoretype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscbscoretype.SelectedIndexChanged
        Try
            If AutoComplete Then
                If bLoaded Then
                    If oGridList IsNot Nothing Then
                        oGridList.TextMatrix(0, 0) = CType(tscbscoretype, ToolStripComboBox).Text.ToString
                    End If

                    ' Stops the Enter KeyDown that may follow a selection from sending a duplicate
                    ' request.
                    bKeyDown = True
                    Dim newSymbol As String = tscbsymbol.Text.ToUpper
                    TypeList = scoreTypeList(CType(tscbscoretype, ToolStripComboBox).Text.ToString).ToString
                    If newSymbol <> "" AndAlso newSymbol <> "ENTER" AndAlso CheckInAutoComplete(newSymbol) Then
                        m_SymbolList = newSymbol
                        GetWebService(m_SymbolList)
                    Else
                        m_SymbolList = ""
                        GetWebService(m_SymbolList)
                    End If

                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub tscbscoretype_SelectedIndexChanged ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records in the reply are separated by "|" and fields by ";". Field 0 may hold a date, field
    ''' 1 the row label, field 2 the detail text and field 3 the status. Each record becomes grid
    ''' row index + 1, because row 0 is the header. The last two records are treated as summary
    ''' rows.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim arrRow() As String
        Dim arrD() As String = Nothing
        Dim bCheckRemark As Boolean = False
        Dim bCheckDate As Boolean = Nothing
        Dim arr As String()

        ' The table and the status map are cleared before parsing, so an empty reply leaves only
        ' the header.
        ClearGridData()


        arrRowName.Clear()
        Dim oDate As Date
        Try
            If e.Result <> "" Then

                arrRow = e.Result.Split("|")
                Dim row As Integer
                bCheckDate = False
                For row = 0 To UBound(arrRow)
                    arr = arrRow(row).Split(";")
                    oGridList.AddItem("")

                    oGridList.TextAlignMatrix(row + 1, 0) = StockGridList.TextAlign.taLeftCenter
                    oGridList.TextAlignMatrix(row + 1, 2) = StockGridList.TextAlign.taLeftCenter
                    oGridList.TextAlignMatrix(row + 1, 1) = StockGridList.TextAlign.taCenterCenter

                    oGridList.TextMatrix(row + 1, 0) = arr(1)

                    oGridList.FontBoldMatrix(row + 1, 0) = True
                    arrRowName.Add(row + 1, arr(3))

                    ' The second-to-last record shows a circle and its detail, with the status as
                    ' text only when it is neither y nor n. The last record shows its status as
                    ' text in the score column on the header background. Either record is left
                    ' unfilled when its status, in any case, is not y, n or n/a.
                    If row = arrRow.Length - 2 OrElse row = arrRow.Length - 1 Then
                        If arr(3).Trim.ToLower = "y" OrElse arr(3).Trim.ToLower = "n" OrElse arr(3).Trim.ToLower = "n/a" Then
                            If row <> arrRow.Length - 1 Then

                                oGridList.BackColorMatrix(row + 1, 0) = oHeadSubBgColor
                                oGridList.CustomDrawMatrix(row + 1, 1) = True
                                oGridList.TextMatrix(row + 1, 2) = arr(2)
                                If arr(3).Trim.ToLower <> "y" AndAlso arr(3).Trim.ToLower <> "n" Then
                                    oGridList.TextMatrix(row + 1, 1) = arr(3)
                                End If
                            Else
                                oGridList.TextMatrix(row + 1, 1) = arr(3)
                                oGridList.BackColorMatrix(row + 1, 0) = oHeadBgColor
                            End If
                            ' The first of these two records with a valid date fills the remark by
                            ' replacing "{0}" in lblRemark.Tag with that date. If neither record
                            ' has a date by the last one, the "[{0}]" placeholder is removed
                            ' instead and the last column is refit.
                            If arr(0) <> "" AndAlso IsDate(arr(0)) AndAlso Not bCheckDate Then
                                oGridListmark.TextMatrix(1, 0) = lblRemark.Tag.Replace("{0}", arr(0))
                                bCheckDate = True
                            ElseIf Not bCheckDate AndAlso row = arrRow.Length - 1 Then
                                bCheckDate = True
                                oGridList.TextMatrix(row + 1, 2) = arr(2)
                                oGridListmark.TextMatrix(1, 0) = lblRemark.Tag.Replace("[{0}]", "")
                                bCheckRemark = True
                            End If

                        End If
                    Else
                        ' For ordinary rows, the detail appears only when the status is non-empty.
                        ' A circle is drawn unless the status is exactly "N/A", in which case that
                        ' text is written only when field 0 is non-empty.
                        oGridList.BackColorMatrix(row + 1, 0) = oHeadSubBgColor
                        If arr(3) <> "" Then
                            oGridList.TextMatrix(row + 1, 2) = arr(2)
                        End If

                        If arr(3) <> "N/A" Then
                            oGridList.CustomDrawMatrix(row + 1, 1) = True
                        Else
                            If arr(0) <> "" Then
                                oGridList.TextMatrix(row + 1, 1) = arr(3)
                            End If
                        End If
                    End If

                Next

                ' Only the path without a date sets bCheckRemark, so only that path refits the
                ' last column here.
                If bCheckRemark Then
                    ResizePictureBox()
                End If
                ' New rows need the header-font and normal colors reapplied, since they were added
                ' after the last styling pass.
                SetHeaderSubFontColor()
                SetFontColor()

                oGridList.CanResizeColumn = True

                PictureBoxFGScore.Refresh()

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message)

        Finally
            ' The Finally block runs even on an empty reply or a parsing error. So the toolbar is
            ' always re-enabled, and the host always receives LoadComplete, ItemChange and
            ' Disableloading after each reply.
            SetRemarkPosition()
            PictureBoxFGScore.Refresh()
            ToolStrip1.Enabled = True
            RaiseEvent LoadComplete(m_SymbolList, "SET")
            RaiseEvent ItemChange(m_SymbolList, m_TypeList)
            RaiseEvent Disableloading()
            PictureBoxFGScore.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Handles Enter in auto-complete mode unless a selection has just set bKeyDown. An empty entry
    ''' fetches with an empty symbol and shows the placeholder. A known symbol is fetched. An
    ''' unknown one is replaced by the last accepted symbol, or by the placeholder, without a
    ''' request.
    ''' </summary>
    Private Sub tscbsymbol_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tscbsymbol.KeyDown
        Try
            If e.KeyCode = Keys.Enter AndAlso AutoComplete AndAlso Not bKeyDown Then
                Dim newSymbol As String = tscbsymbol.Text.ToUpper

                If newSymbol = "" Then
                    GetWebService(newSymbol)
                    tscbsymbol.Text = "Enter"
                ElseIf CheckInAutoComplete(newSymbol) Then
                    m_SymbolList = newSymbol
                    GetWebService(newSymbol)
                ElseIf SymbolList <> "" Then
                    tscbsymbol.Text = SymbolList
                Else
                    tscbsymbol.Text = "Enter"
                End If

            End If
            ' Cleared on every key, so the suppression lasts for one key only.
            bKeyDown = False

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub tscbsymbol_KeyDown ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Enter when auto-complete is off; Asc of the Enter character is 13, the value of
    ''' Keys.Enter. An unknown or placeholder entry clears the symbol and the table instead of
    ''' sending a request.
    ''' </summary>
    Private Sub Combobox_Autocomplete_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tscbsymbol.KeyPress
        Try

            If Asc(e.KeyChar) = Keys.Enter AndAlso Not AutoComplete Then


                Dim newSymbol As String = tscbsymbol.Text.ToUpper
                If newSymbol <> "" AndAlso newSymbol <> "ENTER" AndAlso CheckInAutoComplete(newSymbol) Then
                    m_SymbolList = newSymbol
                    GetWebService(m_SymbolList)
                Else
                    m_SymbolList = ""
                    tscbsymbol.Text = "Enter"
                    ClearGridData()
                    PictureBoxFGScore.Refresh()
                End If
            End If

            bKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_KeyPress", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Fires on a selection from the drop-down list. It compares the raw text with SymbolList
    ''' before uppercasing, so a difference in case alone still passes this test.
    ''' </summary>
    Private Sub Combobox_Autocomplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscbsymbol.SelectedIndexChanged
        Try

            If SymbolList <> tscbsymbol.Text AndAlso AutoComplete AndAlso bLoaded Then
                bKeyDown = True
                Dim newSymbol As String = tscbsymbol.Text.ToUpper

                If newSymbol <> "" AndAlso newSymbol <> "ENTER" AndAlso CheckInAutoComplete(newSymbol) Then
                    m_SymbolList = newSymbol
                    GetWebService(m_SymbolList)
                Else
                    m_SymbolList = ""
                    tscbsymbol.Text = "Enter"
                    ClearGridData()
                    PictureBoxFGScore.Refresh()
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_SelectedValueChanged", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Shared by the toolbar, its label and the picture box. Any button raises Activated, and the
    ''' right button also raises OpenWith with the current symbol.
    ''' </summary>
    Private Sub ToolStrip1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseDown, ToolStripLabel1.MouseDown, PictureBoxFGScore.MouseDown
        Try
            RaiseEvent Activated()
            If e.Button = Windows.Forms.MouseButtons.Right Then
                RaiseEvent OpenWith(m_SymbolList)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ToolStrip1_MouseDown", ex.Message)
        End Try
    End Sub

    Private Sub PictureBoxFGScore_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxFGScore.MouseUp
        Try

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBoxFGScore_MouseUp", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Arms Timer1 once after DrawTable has built both grids. Timer1_Tick then waits until the
    ''' table reports a height before placing the legend.
    ''' </summary>
    Private Sub PictureBoxFGScore_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxFGScore.Paint
        Try
            If bCheckGrid1 AndAlso bCheckGrid2 Then
                Timer1.Interval = 1000
                Timer1.Enabled = True
                Timer1.Start()
                bCheckGrid1 = False
                bCheckGrid2 = False
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBoxFGScore_Paint", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Refits the last column and the legend to the new size once the grids exist.
    ''' </summary>
    Private Sub PictureBoxFGScore_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxFGScore.Resize
        Try
            If bLoaded Then
                ResizePictureBox()
                PictureBoxFGScore.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBoxFGScore_Resize", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Alternates colors on successive calls rather than by column: the first custom cell painted
    ''' gets the Up color and the next gets the Down color. This matches cells 1 and 3 only while
    ''' they are painted in that order in each pass. The -8 offset sets the circle 3 pixels above
    ''' the cell center.
    ''' </summary>
    Private Sub oGridListmark_CustomDraw(ByVal Row As Integer, ByVal Col As Integer, ByVal Rect As System.Drawing.Rectangle, ByRef G As System.Drawing.Graphics) Handles oGridListmark.CustomDraw
        Try
            Using redDash2 As SolidBrush = New SolidBrush(DownColor), greenDash2 As SolidBrush = New SolidBrush(UpColor)

                G.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                G.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                G.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                If checkCount = 0 Then
                    G.FillEllipse(greenDash2, Rect.X + CInt(Rect.Width / 2) - 5, Rect.Y + CInt(Rect.Height / 2) - 8, 10, 10)
                    checkCount += 1
                    Exit Sub
                ElseIf checkCount = 1 Then
                    G.FillEllipse(redDash2, Rect.X + CInt(Rect.Width / 2) - 5, Rect.Y + CInt(Rect.Height / 2) - 8, 10, 10)
                    checkCount = 0
                    Exit Sub
                End If

            End Using
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridListmark_CustomDraw", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ticks every second until the table has a non-zero height, then places the legend 5 pixels
    ''' below it, repaints and stops.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            If oGridList.Height > 0 Then
                oGridListmark.TopPos = oGridList.Height + 5


                PictureBoxFGScore.Refresh()
                Timer1.Stop()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Timer1_Tick", ex.Message)
        End Try
    End Sub

#End Region

    'Event For Parent
    Public Event Activated()
    Public Event Drag(ByVal Symbol As String, ByVal Color As Drawing.Color)
    Public Event OpenWith(ByVal Symbol As String)
    ''' <summary>
    ''' Most routines here report caught exceptions through this event with the routine's name
    ''' instead of rethrowing.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised after each reply with the symbol and the score-type code, for example "12" for
    ''' F-Score.
    ''' </summary>
    Public Event ItemChange(ByVal symbol As String, ByVal type As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised with the current symbol and "SET" when a request is sent; LoadComplete carries the
    ''' same pair once its reply is handled.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event EnableLoading()
    Public Event Disableloading()
    Public Event splitMove()

End Class
