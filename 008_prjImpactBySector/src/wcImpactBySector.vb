' Fetches sector impact figures from a web service and paints them into a two-column grid (Sector,
' Impact) drawn on PictureBox1, under a top panel that offers manual and timed refresh.
' LoadControl runs once: it builds the header row, starts the first asynchronous request, applies
' colours and fonts, measures minimum column widths, lays out the panel and applies the permission
' mode, then sets bLoaded. Each reply arrives in wsGetSector_ReturnValueCompleted, which splits it
' into records, rebuilds oListOfSector and repaints the grid. FlagGetWS keeps a second request
' from starting while one is pending, and the completion handler's Finally resets it. Appearance
' properties store their value and redraw only once bLoaded is True, and mouse handlers turn
' clicks on rows into events for the host.
Imports System.Web.Services.Protocols

Public Class wcImpactBySector

    ''' <summary>
    ''' Parsed sectors passed from AddDataToList to PaintDataToGrid; emptied at the start of every
    ''' parse.
    ''' </summary>
    Dim oListOfSector As New clsListOfSector

    Public WithEvents oGridlist As New TorneRel.Libraries.StockGridView.StockGridList
    ''' <summary>
    ''' Declared WithEvents so that ReturnValueCompleted reaches the handler below; the transport
    ''' and URL properties write straight onto this proxy.
    ''' </summary>
    Dim WithEvents wsGetSector As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' True while no request is pending. GetWebService sets it False and only the completion
    ''' handler's Finally sets it back, so until a reply or an error arrives the refresh button and
    ''' the timer start nothing.
    ''' </summary>
    Dim FlagGetWS As Boolean = True
    ''' <summary>
    ''' Records produced by splitting the reply on "|"; each record is expected as "name;impact".
    ''' </summary>
    Private strSectorlist() As String
    ''' <summary>
    ''' Pixel widths measured from arrTextColWidth, index 0 for the Sector column and 1 for Impact;
    ''' ReSizePictureBox never sets a column narrower than these.
    ''' </summary>
    Dim arrMinColWidth(1) As Long
    ''' <summary>
    ''' Sample texts filled by SetTextColWidth; their measured widths become the column minimums.
    ''' </summary>
    Dim arrTextColWidth(1) As String

    ''' <summary>
    ''' Set at the end of LoadControl; the property setters, the resize handler and the refresh
    ''' controls' handlers do no drawing or timer work until it is True.
    ''' </summary>
    Dim bLoaded As Boolean
    ''' <summary>
    ''' Graphics bound to PictureBox1's handle, used for direct single-cell drawing and for text
    ''' measuring; GetDC replaces it.
    ''' </summary>
    Private gDC As Graphics
    Dim m_URL As String
    ''' <summary>
    ''' Sent as the first argument of every request; the KeyAuth property replaces it.
    ''' </summary>
    Dim m_KeyAuth As String = "YOUR_KEY_AUTH" 'เป็นตัวกำหนดคนที่จะ ใช้ component นี้ (Hardcode)
    Dim m_Gridcolor As System.Drawing.Color
    Dim m_FontSize As Integer = 10
    Dim m_FontName As String = "Arial"

    Dim m_FontHeaderColor As System.Drawing.Color
    Dim m_ValueColor As System.Drawing.Color
    Dim m_ToolTip As Boolean = True
    Dim m_AutoRefresh As Boolean = True
    ''' <summary>
    ''' Refresh interval in seconds as text, such as "30"; an empty value makes AddTimeToComboBox
    ''' select the 60-second entry.
    ''' </summary>
    Dim m_RefreshTime As String
    ''' <summary>
    ''' Default mode Visible hides the refresh controls and keeps the timer stopped (see
    ''' SetPermission).
    ''' </summary>
    Dim m_Permission As enumPermission = enumPermission.Visible

#Region " ChangeColorGrid "

    ''' <summary>
    ''' Events for the host: Active on clicks anywhere in the control, StartGetWs and LoadComplete
    ''' around each request, ItemChange when the refresh settings change, and SendErrorMsg through
    ''' SendErrorMsgToMainApp.
    ''' </summary>
    Public Event Active()
    Public Event Drag(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color)
    Public Event ItemChange(ByVal bRefresh As Boolean, ByVal strRefreshTime As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    Private m_HeaderBgColor As Color
    Private m_DownColor As System.Drawing.Color
    Private m_UpColor As System.Drawing.Color
    Private m_NoChgColor As System.Drawing.Color
    Private m_BgColor As System.Drawing.Color
    Private m_SortHeaderBgColor As System.Drawing.Color
    ''' <summary>
    ''' Applies the header text colour to both header cells in row 1, and to the polygon that
    ''' DrawHeadTable turns on for the Impact column.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            oGridlist.PolygonColor = m_FontHeaderColor
            RefreshFontColor(1, 1, m_FontHeaderColor)
            RefreshFontColor(1, 2, m_FontHeaderColor)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    Private m_ComboBoxBgColor As System.Drawing.Color
    ''' <summary>
    ''' Setter redraws only when the colour actually changes and the control is loaded; before that,
    ''' LoadControl applies it through SetComboBoxColor.
    ''' </summary>
    Public Property ComboBoxBgColor() As System.Drawing.Color
        Get
            Return m_ComboBoxBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_ComboBoxBgColor <> Value Then
                m_ComboBoxBgColor = Value
                If bLoaded Then
                    SetComboBoxColor()
                End If
            End If
        End Set
    End Property
    Private m_ComboBoxForeColor As System.Drawing.Color
    Public Property ComboBoxForeColor() As System.Drawing.Color
        Get
            Return m_ComboBoxForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_ComboBoxForeColor <> Value Then
                m_ComboBoxForeColor = Value
                If bLoaded Then
                    SetComboBoxColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Colours the interval combo box from the two ComboBox properties.
    ''' </summary>
    Private Sub SetComboBoxColor()
        Try
            cmbTime.ForeColor = Me.ComboBoxForeColor
            cmbTime.BackColor = Me.ComboBoxBgColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The Sector header cell takes HeaderBgColor while the Impact header cell, the one with the
    ''' polygon, takes SortHeaderBgColor.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            RefreshBgColor(1, 1, m_HeaderBgColor)
            RefreshBgColor(1, 2, m_SortHeaderBgColor)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recolours every data row by parsing the displayed Impact text back to a number and comparing
    ''' it with zero; for example "-0.5000" gives -0.5, so both cells of that row get DownColor.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            Dim ctr As Integer
            Dim Color As Color
            Dim Value As Double
            ' Row 1 is the header, so data rows run from 2 to the grid's row count.
            For ctr = 2 To oGridlist.Rows
                Value = CDbl(oGridlist.TextMatrix(ctr, 2))
                Color = GetCompareColor(0, Value)
                RefreshFontColor(ctr, 1, Color)
                RefreshFontColor(ctr, 2, Color)
                Value = 0
            Next
            Exit Sub
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Disposes the previous Graphics before taking a new one, so that only one is held at a time.
    ''' </summary>
    Private Sub GetDC()
        Try

            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = Graphics.FromHwnd(PictureBox1.Handle)

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Redraws just the one cell through gDC instead of refreshing the whole picture, and does
    ''' nothing when the cell already has that colour.
    ''' </summary>
    Private Sub RefreshFontColor(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As Color)
        Try
            If oGridlist.ForeColorMatrix(row, column) <> FontColor Then
                ' A fresh Graphics is taken before each draw so it matches the picture box's
                ' current handle.
                GetDC()
                oGridlist.ForeColorMatrix(row, column) = FontColor
                oGridlist.DrawCell(row, column, gDC)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Background counterpart of RefreshFontColor: it skips unchanged cells and draws the changed
    ''' cell directly.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal row As Integer, ByVal column As Integer, ByVal BgColor As Color)
        Try
            If oGridlist.BackColorMatrix(row, column) <> BgColor Then
                GetDC()
                oGridlist.BackColorMatrix(row, column) = BgColor
                oGridlist.DrawCell(row, column, gDC)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The grid, the control and the picture box share one background so that the area below the
    ''' last row matches the rows.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridlist.BackColor = m_BgColor
            Me.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Turns the border on every time, then colours both the outer and the column borders.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridlist.Border = True
            oGridlist.BorderColor = m_Gridcolor
            oGridlist.ColumnBorderColor = m_Gridcolor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    Private Sub SetFontSize()
        Try
            oGridlist.FontSize = m_FontSize
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    Private Sub SetFontName()
        Try
            oGridlist.FontName = m_FontName
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the header layout: the Sector column gets 60% and Impact 40% of the picture width, so
    ''' a width of 300 gives 180 and 120. Row 1 holds the header text, which is why data starts at
    ''' row 2 everywhere else.
    ''' </summary>
    Private Sub DrawHeadTable()
        Try
            Dim nWidth1 As Double = (60 * Me.PictureBox1.Width) / 100
            Dim nWidth2 As Double = (40 * Me.PictureBox1.Width) / 100

            oGridlist.AddColumn("Sector", nWidth1)
            oGridlist.AddColumn("Impact", nWidth2)

            ' addcolumn เป็นกำหนด
            oGridlist.ColumnHeaderVisible = True
            oGridlist.Border = True

            ' Registers both columns with no sort type; sorting, swapping, resizing and row
            ' selection are all switched off below.
            oGridlist.InitialEditColumn("Sector", nWidth1, TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.None)
            oGridlist.InitialEditColumn("Impact", nWidth2, TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.None)
            ' The grid draws onto PictureBox1, which is why the mouse handlers hit-test with
            ' PictureBox1 coordinates.
            oGridlist.PictureBox = PictureBox1
            ' Data begins at row 2; PaintDataToGrid and the mouse handlers rely on this when they
            ' treat row 1 as the header.
            oGridlist.StepFirstRow = 2
            oGridlist.ColumnBorder3D = Windows.Forms.Border3DStyle.Adjust
            oGridlist.CanSelectionRow = False
            oGridlist.CanSwapColumn = False
            oGridlist.CanResizeColumn = False
            oGridlist.CanSortByColumn = False
            oGridlist.ColumnHeaderVisible = True
            oGridlist.AutoScrollBar = True
            oGridlist.TextMatrix(1, 1) = "Sector"
            oGridlist.TextMatrix(1, 2) = "Impact"

            ' This part is design the table. Pls. not add new column.
            oGridlist.FontBoldMatrix(1, 1) = True
            oGridlist.FontBoldMatrix(1, 2) = True
            oGridlist.TextAlignMatrix(1, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.MiddleCenter
            oGridlist.TextAlignMatrix(1, 2) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.MiddleCenter
            ' Turns on the polygon in the Impact header; SetFontHeaderColor gives it its colour.
            oGridlist.GetColumnByName("Impact").DrawPolygon = True
            oGridlist.GetColumnByName("Impact").TypeDrawPolygon = TorneRel.Libraries.StockGridView.StockGridList.TypeSort.Des

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts one asynchronous request, only when none is pending, with the fixed arguments shown.
    ''' It then disables the interval controls, and only the completion handler enables them again.
    ''' </summary>
    Public Sub GetWebService()  '   Start Api web  Feed
        Try
            If FlagGetWS Then
                wsGetSector.ReturnValueAsync(m_KeyAuth, "013", "")
                ' Announced with an empty symbol and type "SET"; LoadComplete closes the pair when
                ' the reply is handled.
                RaiseEvent StartGetWs("", "SET")
                FlagGetWS = False

                cmbTime.Enabled = False
                chkAutoRefresh.Enabled = False
                ' Resets the grid's scroll bar before the new rows arrive.
                oGridlist.SetDefaultScrollBar()

            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Empties the grid's data rows so that the next AddItem calls line up with the row numbers
    ''' that PaintDataToGrid counts from 2.
    ''' </summary>
    Private Sub ClearDataInGrid()
        Try
            GetDC()
            oGridlist.RemoveAllItem()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Pins the panel to the top-left with a height of 26 and the picture's width, and starts the
    ''' grid one pixel below it (TopPos 27) so the rows are not hidden by the panel.
    ''' </summary>
    Private Sub SetSizeAndPositionControl()
        Try
            Me.pnlTopMenu.Left = 0
            Me.pnlTopMenu.Top = 0
            Me.pnlTopMenu.Height = 26
            Me.pnlTopMenu.Width = Me.PictureBox1.Width

            oGridlist.TopPos = Me.pnlTopMenu.Height + 1
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Turns each "name;impact" record into a sector. For the reply "A;1.25|B;-0.5|" the third
    ''' record is empty, its first field is "", and it is skipped, giving two sectors.
    ''' </summary>
    Private Sub AddDataToList()
        Dim DataRows() As String

        ' Cleared outside the Try, so the list is always empty before parsing. A record that fails
        ' to convert ends the loop, and the sectors parsed before it stay in the list.
        oListOfSector.Sectors.Clear()
        Try
            For i As Integer = 0 To strSectorlist.Length - 1
                DataRows = Split(strSectorlist(i), ";")
                If DataRows(0) <> "" Then
                    Dim oSector As New clsSector
                    ' Only the name is trimmed; the impact text goes straight to CDbl.
                    oSector.Sector = Trim(DataRows(0))
                    oSector.Impact = CDbl(DataRows(1))
                    oListOfSector.Sectors.Add(oSector)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one grid row per sector, starting at row 2 below the header. It relies on
    ''' ClearDataInGrid having run first, so that the row AddItem appends is nRow.
    ''' </summary>
    Private Sub PaintDataToGrid()
        Dim nRow As Integer = 2
        Dim Color As Color
        Try
            For Each oSector As clsSector In oListOfSector.Sectors

                oGridlist.AddItem("")
                ' Underlining the name matches the hand cursor that oGridlist_MouseOver shows over
                ' the Sector column.
                oGridlist.TextUnderlineMatrix(nRow, 1) = True
                oGridlist.TextMatrix(nRow, 1) = oSector.Sector
                ' Four decimals with grouping, so 1234.5 is shown as "1,234.5000"; SetFontColor
                ' later parses this text back.
                oGridlist.TextMatrix(nRow, 2) = Format(CDbl(oSector.Impact), "#,##0.0000")

                oGridlist.TextAlignMatrix(nRow, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.MiddleLeft
                oGridlist.TextAlignMatrix(nRow, 2) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.MiddleCenter

                ' Both cells of the row take the colour chosen by the sign of the impact.
                Color = GetCompareColor(0, oSector.Impact)
                oGridlist.ForeColorMatrix(nRow, 1) = Color
                oGridlist.ForeColorMatrix(nRow, 2) = Color

                nRow += 1
            Next
            Exit Sub
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Picks a colour by comparing with CompareValue, which every caller passes as 0: positive
    ''' gives UpColor, negative gives DownColor and exactly zero gives NoChgColor.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Color
        Try

            If InputValue > CompareValue Then
                Return m_UpColor
            ElseIf InputValue < CompareValue Then
                Return m_DownColor
            Else ' equal
                Return m_NoChgColor
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Function

#End Region

    Public Sub New()
        MyBase.new()
        'This call is required for the windows Component Designer.
        Try
            ' Stores this instance in RefMainApp before the designer creates the child controls.
            RefMainApp = Me
            InitializeComponent()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub 'New

    ''' <summary>
    ''' Fills three fixed intervals and selects the one matching m_RefreshTime: empty selects 60 and
    ''' "30" selects index 1. Any other value leaves nothing selected after the Clear. Setting
    ''' SelectedIndex here raises SelectedValueChanged, whose handler returns early because
    ''' LoadControl has not yet set bLoaded.
    ''' </summary>
    Private Sub AddTimeToComboBox()
        Try
            cmbTime.Items.Clear()
            cmbTime.Items.Add("15 Secs.")
            cmbTime.Items.Add("30 Secs.")
            cmbTime.Items.Add("60 Secs.")

            If m_RefreshTime = "" Then
                cmbTime.SelectedIndex = 2
            ElseIf CDbl(m_RefreshTime) = 15 Then
                cmbTime.SelectedIndex = 0
            ElseIf CDbl(m_RefreshTime) = 30 Then
                cmbTime.SelectedIndex = 1
            ElseIf CDbl(m_RefreshTime) = 60 Then
                cmbTime.SelectedIndex = 2
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sample texts sized like a long sector name and a wide impact value; SetMinColumnWidth
    ''' measures them.
    ''' </summary>
    Private Sub SetTextColWidth()
        Try
            arrTextColWidth(0) = "FASHION"
            arrTextColWidth(1) = "0,000.0000"
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One-time initialisation; later calls do nothing once bLoaded is set. The order matters:
    ''' GetDC comes before SetMinColumnWidth, which measures with gDC, SetTextColWidth fills the
    ''' strings that method measures, and SetPermission fills the combo box before SetTime reads it.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                GetDC()
                DrawHeadTable()

                ' The first request starts here, before the colours and fonts are applied; the
                ' reply is painted whenever its completion event is handled.
                GetWebService()
                SetGridColor()
                SetBgColor()
                SetFontSize()
                SetFontName()
                SetHeaderBgColor()
                SetFontHeaderColor()

                SetTextColWidth()
                SetMinColumnWidth()
                SetSizeAndPositionControl()
                SetPermission()
                SetComboBoxColor()

                PictureBox1.Refresh()
                ' Set last, so the handlers that AddTimeToComboBox and SetPermission trigger on
                ' the combo box and the checkbox return early.
                bLoaded = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies one of three modes. Usable shows the controls and starts the timer only when
    ''' m_AutoRefresh is set; Visible hides them; Disable shows them greyed out. Both non-usable
    ''' modes stop the timer.
    ''' </summary>
    Private Sub SetPermission()
        Try
            ' The combo box must be filled first, because SetTime reads its selected item.
            AddTimeToComboBox()
            If m_Permission = enumPermission.Usable Then
                chkAutoRefresh.Visible = True
                cmbTime.Visible = True
                If m_AutoRefresh Then
                    chkAutoRefresh.Checked = True
                    SetTime()
                Else
                    chkAutoRefresh.Checked = False
                    tmTime.Stop()
                End If
            Else
                tmTime.Stop()
                If m_Permission = enumPermission.Visible Then
                    chkAutoRefresh.Visible = False
                    cmbTime.Visible = False
                ElseIf m_Permission = enumPermission.Disable Then
                    chkAutoRefresh.Visible = True
                    cmbTime.Visible = True
                    chkAutoRefresh.Enabled = False
                    cmbTime.Enabled = False
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub wcImpactBySector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Hit-tests with OnMouseDown, which sets RowSel and ColSel, and raises DoubleClickColumn only
    ''' for data rows outside the Impact column, passing the sector name from column 1.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            If oGridlist.OnMouseDown(e.X, e.Y) Then
                Dim nRow As Integer = oGridlist.RowSel
                Dim nCol As Integer = oGridlist.ColSel
                If nRow > 1 AndAlso nCol <> 2 Then
                    Dim strSymbol As String = oGridlist.TextMatrix(nRow, 1)
                    RaiseEvent DoubleClickColumn(strSymbol, nRow, nCol)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures both sample texts in the current font and rounds them to whole pixels. gDC must
    ''' already exist, and the temporary Font is disposed after use.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim oFont As System.Drawing.Font = New System.Drawing.Font(m_FontName, m_FontSize)
            Dim oSize As SizeF

            oSize = gDC.MeasureString(arrTextColWidth(0), oFont)
            arrMinColWidth(0) = CLng(oSize.Width)

            oSize = gDC.MeasureString(arrTextColWidth(1), oFont)
            arrMinColWidth(1) = CLng(oSize.Width)

            oFont.Dispose()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the 60/40 split from the current picture width and rounds it, then raises each
    ''' column to its measured minimum. With a width of 150 the split is 90 and 60; if the Impact
    ''' minimum is 75, column 2 becomes 75 and the columns together are wider than the picture.
    ''' </summary>
    Private Sub ReSizePictureBox() ' CheckSizeByMinimum
        Try
            Dim nWidth1 As Double = (60 * Me.PictureBox1.Width) / 100
            nWidth1 = Math.Round(nWidth1)
            If nWidth1 < arrMinColWidth(0) Then nWidth1 = arrMinColWidth(0)
            oGridlist.ColumnWidth(1) = nWidth1

            Dim nWidth2 As Double = (40 * Me.PictureBox1.Width) / 100
            nWidth2 = Math.Round(nWidth2)
            If nWidth2 < arrMinColWidth(1) Then nWidth2 = arrMinColWidth(1)
            oGridlist.ColumnWidth(2) = nWidth2

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Active is raised for every press. A left press on a non-empty Sector cell raises Drag with
    ''' the name and its current sign colour. A right press raises OpenWith with the row's name, or
    ''' with "" on the header row.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            RaiseEvent Active()
            If oGridlist.OnMouseDown(e.X, e.Y) Then
                Dim nRow As Single = oGridlist.RowSel
                Dim nCol As Single = oGridlist.ColSel
                If e.Button = Windows.Forms.MouseButtons.Left AndAlso nRow > 1 AndAlso nCol = 1 AndAlso oGridlist.TextMatrix(nRow, 1) <> "" Then
                    RaiseEvent Drag(oGridlist.TextMatrix(nRow, nCol), oGridlist.ForeColorMatrix(nRow, nCol))
                End If
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    If nRow > 1 Then
                        RaiseEvent OpenWith(oGridlist.TextMatrix(nRow, 1))
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles each reply. An empty or failed reply leaves the grid as it was; otherwise the grid
    ''' is cleared, the records are parsed and the rows are repainted. The Finally always releases
    ''' FlagGetWS and raises LoadComplete, even after an error.
    ''' </summary>
    Private Sub wsGetSector_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsGetSector.ReturnValueCompleted
        Dim strReturn As String = ""
        Try
            ' Reading e.Result rethrows the request's error or cancellation, so it has its own Try
            ' that turns any failure into an empty reply.
            Try
                strReturn = e.Result
            Catch ex As Exception
                strReturn = ""
            End Try
            ' Guards against a Nothing result before Trim.
            If strReturn Is Nothing Then strReturn = ""
            strReturn = strReturn.Trim

            If strReturn <> "" Then

                strSectorlist = Split(strReturn, "|")
                ClearDataInGrid()
                AddDataToList()
                PaintDataToGrid()

                ' A full repaint only after LoadControl; during loading, LoadControl's own Refresh
                ' paints the picture.
                If bLoaded Then
                    PictureBox1.Refresh()
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        Finally
            FlagGetWS = True
            ' The controls are enabled again only in Usable mode, and the combo box only while
            ' auto-refresh is checked, matching chkAutoRefresh_CheckedChanged.
            If Me.Permission = enumPermission.Usable Then
                chkAutoRefresh.Enabled = True
                If chkAutoRefresh.Checked Then cmbTime.Enabled = True
            End If
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub

    ''' <summary>
    ''' After loading, the panel follows the picture's width, the columns are resized and a new
    ''' Graphics is taken for the resized surface before the full repaint.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            If bLoaded Then
                Me.pnlTopMenu.Width = PictureBox1.Width
                ReSizePictureBox()
                GetDC()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always tells the host that the pointer left a column, and restores the default cursor when
    ''' leaving a non-empty Sector cell.
    ''' </summary>
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Try

            RaiseEvent MouseLeaveColumn(False)
            If Row > 1 AndAlso oGridlist.TextMatrix(Row, 1) <> "" AndAlso Col = 1 Then
                PictureBox1.Cursor = Cursors.Default
                If m_ToolTip Then
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Over a non-numeric header cell the trimmed header text goes to MouseOverColumn; over a
    ''' non-empty Sector data cell the cursor becomes a hand.
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Try
            If Row = 1 AndAlso oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)
            End If

            If Row > 1 AndAlso oGridlist.TextMatrix(Row, 1) <> "" AndAlso Col = 1 Then
                PictureBox1.Cursor = Cursors.Hand
                If m_ToolTip Then
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Active is raised even when a request is still pending and the click starts nothing.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RaiseEvent Active()
        If FlagGetWS Then GetWebService()
    End Sub

    ''' <summary>
    ''' Ignored before loading. It strips the suffix, so "30 Secs." becomes "30", stores the
    ''' interval and the checkbox state, and restarts the timer and raises ItemChange only when 30 *
    ''' 1000 = 30000 differs from the current interval.
    ''' </summary>
    Private Sub cmbTime_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTime.SelectedValueChanged
        Try
            If bLoaded = False Then Exit Sub
            Dim strTimeSet As String = CStr(cmbTime.SelectedItem)
            RefreshTime = strTimeSet.Replace("Secs.", "").Trim
            AutoRefresh = Me.chkAutoRefresh.Checked

            If CDbl(m_RefreshTime) * 1000 <> tmTime.Interval Then
                SetTime()
                RaiseEvent ItemChange(AutoRefresh, RefreshTime)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Active is raised before the bLoaded check, so the host sees the click even during loading.
    ''' Checking starts the timer and enables the combo box, unchecking stops both, and ItemChange
    ''' is then raised with the current settings in either case.
    ''' </summary>
    Private Sub chkAutoRefresh_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoRefresh.CheckedChanged
        Try
            RaiseEvent Active()
            If bLoaded = False Then Exit Sub
            If chkAutoRefresh.Checked Then
                SetTime()
                cmbTime.Enabled = True
            Else
                tmTime.Stop()
                cmbTime.Enabled = False
            End If
            Dim strTimeSet As String = CStr(cmbTime.SelectedItem)
            RefreshTime = strTimeSet.Replace("Secs.", "").Trim
            AutoRefresh = chkAutoRefresh.Checked
            RaiseEvent ItemChange(AutoRefresh, RefreshTime)

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the selected text to milliseconds, so "15 Secs." gives 15000, and stop-then-start
    ''' restarts the countdown. With no item selected the conversion throws after Stop, so the timer
    ''' stays stopped and the error goes to DetectErrorMsg.
    ''' </summary>
    Private Sub SetTime()
        Try
            Dim strTimeSet As String = CStr(cmbTime.SelectedItem)
            strTimeSet = strTimeSet.Replace("Secs.", "").Trim
            If Not tmTime Is Nothing Then
                tmTime.Stop()
                tmTime.Interval = CDbl(strTimeSet) * 1000
                tmTime.Start()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Skips ticks while a request is pending, so slow replies do not stack up requests.
    ''' </summary>
    Private Sub tmTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmTime.Tick
        Try
            If FlagGetWS Then GetWebService()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards an error to the host; any exception thrown by the host's handler is swallowed here.
    ''' </summary>
    Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        Try
            RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' One handler covers the panel, the checkbox and the combo box, so a click on any of them
    ''' marks the control active.
    ''' </summary>
    Private Sub pnlTopMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlTopMenu.Click, chkAutoRefresh.Click, cmbTime.Click
        RaiseEvent Active()
    End Sub

#Region "Public Property"
    'CR: #46
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal Value As System.Net.WebProxy)
            ' Each write-only transport property writes straight onto wsGetSector and applies to
            ' the requests that follow.
            wsGetSector.Proxy = Value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal Value As Integer)
            If wsGetSector IsNot Nothing Then wsGetSector.Timeout = Value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal Value As Boolean)
            If wsGetSector IsNot Nothing Then wsGetSector.MyKeepAlive = Value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(ByVal Value As SoapProtocolVersion)
            If wsGetSector IsNot Nothing Then wsGetSector.SoapVersion = Value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal Value As System.Version)
            If wsGetSector IsNot Nothing Then wsGetSector.MyHttpVersion = Value
        End Set
    End Property
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal Value As String)
            m_URL = Value
            ' The proxy's Url changes immediately, so the next request goes to the new address.
            wsGetSector.Url = m_URL
        End Set
    End Property
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal Value As String)
            ' Used from the next request on; a request already in flight keeps the old value.
            m_KeyAuth = Value
        End Set
    End Property
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_Gridcolor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_Gridcolor Then
                m_Gridcolor = Value
                ' Before loading only the field changes; LoadControl applies it later through
                ' SetGridColor.
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal Value As Integer)
            If Value <> m_FontSize Then
                m_FontSize = Value
                ' The sample texts' widths depend on the font, so the minimum widths are measured
                ' again before the columns are resized.
                If bLoaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ReSizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            If m_FontName <> Value Then
                m_FontName = Value
                ' Same sequence as FontSize: apply the font, measure the minimums again, resize
                ' the columns, then repaint.
                If bLoaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ReSizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BgColor <> Value Then
                m_BgColor = Value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_UpColor Then
                m_UpColor = Value
                ' Existing rows are recoloured at once; SetFontColor redraws only the cells whose
                ' colour changes.
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_DownColor <> Value Then
                m_DownColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_NoChgColor Then
                m_NoChgColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                ' Repaints the two header cells and the polygon colour.
                If bLoaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                ' SetHeaderBgColor redraws both header cells, so changing either header background
                ' updates the whole header.
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property SortHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_SortHeaderBgColor <> Value Then
                m_SortHeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property ToolTip() As Boolean
        Get
            Return m_ToolTip
        End Get
        Set(ByVal Value As Boolean)
            ' Only stored here; the mouse handlers check it.
            m_ToolTip = Value
        End Set
    End Property
    Public Property AutoRefresh() As Boolean
        Get
            Return m_AutoRefresh
        End Get
        Set(ByVal Value As Boolean)
            ' Read only by SetPermission during LoadControl, and overwritten by the checkbox and
            ' combo box handlers afterwards.
            m_AutoRefresh = Value
        End Set
    End Property
    Public Property RefreshTime() As String
        Get
            Return m_RefreshTime
        End Get
        Set(ByVal Value As String)
            ' Read only by AddTimeToComboBox during LoadControl; the combo box handlers store the
            ' stripped seconds back here.
            m_RefreshTime = Value
        End Set
    End Property
    Public Property Permission() As enumPermission
        Get
            Return m_Permission
        End Get
        Set(ByVal Value As enumPermission)
            ' Not applied immediately: SetPermission reads it during LoadControl, and later only
            ' the completion handler checks it when it decides whether to enable the controls
            ' again.
            m_Permission = Value
        End Set
    End Property
    Public Property Panel() As System.Windows.Forms.Panel
        Get
            Return pnlTopMenu
        End Get
        Set(ByVal Value As System.Windows.Forms.Panel)
            ' Replaces the field that the layout and resize code use.
            pnlTopMenu = Value
        End Set
    End Property
    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

#End Region

#Region " Make Scroll alway be visible on TR.component "

    ''' <summary>
    ''' Passes the wheel to the grid so it can scroll its rows.
    ''' </summary>
    Private Sub wcImpactBySector_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        If Not oGridlist Is Nothing Then oGridlist.OnMouseWheel(sender, e)
    End Sub

#End Region

End Class
