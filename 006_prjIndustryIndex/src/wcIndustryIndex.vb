' Shows industry index rows in two owner-drawn grids, one per tab, each drawing into its own
' picture box: a SET grid that is always built, and a MAI grid that is built only while
' DisplayIndustryMAI is true. LoadControl builds the headers and styling, then starts an
' asynchronous web service request. ws_ReturnValueCompleted splits the reply into rows, styles
' them and calls AddData to fill cells, row lookup maps and stored base values; after the SET
' reply it switches oActionProcess to Maintain and requests the MAI list. Broadcast text passed to
' DataIn is parsed by oMsg and updates existing rows in place, comparing each new index with the
' stored base to get the change, the percent change and the up/down colors. The shared bGetWS flag
' makes DataIn and the mouse handlers ignore input while a request is pending.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' The host learns about everything through the events below. The appearance properties only store
''' their values until LoadControl has run; after that they repaint the affected cells at once.
''' </summary>
Public Class wcIndustryIndex

    ''' <summary>
    ''' Raised on a left-button mouse down over a non-empty column 1 cell of a data row. It carries
    ''' the trimmed cell text and that cell's current fore color, which is the up, down or no-change
    ''' color.
    ''' </summary>
    Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Raised on every mouse down in the SET picture box, on a mouse down in the MAI picture box
    ''' while MAI is displayed, and on a click on the tab strip.
    ''' </summary>
    Event Activated()
    ''' <summary>
    ''' Carries the trimmed column 1 text of the double-clicked row plus the hit row and column.
    ''' Header row 1 and rows whose column 1 is empty never raise it.
    ''' </summary>
    Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    ''' <summary>
    ''' Handlers in this class report caught exceptions here instead of rethrowing them. The first
    ''' argument is a label naming the method, the second the exception message.
    ''' </summary>
    Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised with two empty strings each time GetWebService starts a request.
    ''' </summary>
    Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised with two empty strings from the Finally block of the completion handler, so it fires
    ''' even when the reply was empty or processing failed.
    ''' </summary>
    Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised on each mouse down that hits a grid cell. The argument holds the row's column 1 text
    ''' only for a right-button press on a data row; every other hit, and a miss, sends an empty
    ''' string.
    ''' </summary>
    Event OpenWith(ByVal Symbol As String)
    ''' <summary>
    ''' Raised while hovering a non-numeric header cell, with its trimmed text.
    ''' </summary>
    Event MouseOverColumn(ByVal strColumn As String)
    ''' <summary>
    ''' Raised with False every time a grid reports the mouse leaving a cell, before any tooltip
    ''' handling.
    ''' </summary>
    Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    ''' <summary>
    ''' EnableLoading is raised when a request is sent and Disableloading when its completion has
    ''' been handled, so the host can show a busy indicator for each of the two phases.
    ''' </summary>
    Event EnableLoading()
    Event Disableloading()

    ''' <summary>
    ''' Asynchronous service proxy created with the control. The Set... write-only properties
    ''' forward connection settings to it, URL sets its address, and replies arrive through
    ''' ws_ReturnValueCompleted.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service

    ''' <summary>
    ''' Becomes True in the Finally of LoadControl, even when a load step failed. Setters and resize
    ''' handlers test it, so that they only touch grid cells after the headers exist.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Both grids are created in New. DrawHeadTable binds the SET grid to PictureBox1 and the MAI
    ''' grid to PictureBox2.
    ''' </summary>
    Private WithEvents oGridlistSET As StockGridList
    Private WithEvents oGridlistMAI As StockGridList
    ''' <summary>
    ''' Base index per row, stored as text. The key is the 1-based record position from AddData (row
    ''' minus 1), so DataIn can find it from a message field index i as key i - 4.
    ''' </summary>
    Private dictPrevSET As New Dictionary(Of String, String)
    Private dictPrevMAI As New Dictionary(Of String, String)
    ''' <summary>
    ''' The last reply for each list, split on "|", with one record per element. Element k becomes
    ''' grid row k + 2.
    ''' </summary>
    Private arrRetSET As String()
    Private arrRetMAI As String()
    ''' <summary>
    ''' Minimum pixel width per column, measured from arrTextCol. Index 0 is unused, matching the
    ''' 1-based column numbers.
    ''' </summary>
    Private arrMinWidthColumn(7) As Double
    ''' <summary>
    ''' Sample text per column, sized for the widest expected content. The measuring step uses it to
    ''' keep columns from shrinking below readable width.
    ''' </summary>
    Private arrTextCol(7) As String

    ''' <summary>
    ''' Column widths in percent of the picture box width, with index 0 unused. The full layout,
    ''' used when DisplayVolume is on, has seven columns summing to 100 (19+15+9+9+17+17+14); the
    ''' normal layout has five columns summing to 100 (26+22+16+16+20).
    ''' </summary>
    Private arrColWidthFull() As Double = New Double() {0, 19, 15, 9, 9, 17, 17, 14}
    Private arrColWidthNormal() As Double = New Double() {0, 26, 22, 16, 16, 20}
    ''' <summary>
    ''' Header captions, index-aligned with the width arrays above. The Time column is 7 in the full
    ''' layout and 5 in the normal one.
    ''' </summary>
    Private arrColNameFull() As String = New String() {"", "Symbol", "Index", "Chg", "%Chg", "AccVol", "AccVal(K฿)", "Time"}
    Private arrColNameNormal() As String = New String() {"", "Symbol", "Index", "Chg", "%Chg", "Time"}

    ''' <summary>
    ''' True when no request is outstanding. GetWebService sends only while it is True and then
    ''' clears it; the completion handler sets it back. DataIn and the mouse-down handlers do
    ''' nothing while it is False.
    ''' </summary>
    Private bGetWS As Boolean = True
    ''' <summary>
    ''' Filled by the host. On the first SET reply its entries are inverted into dictIndustryIdxSET:
    ''' keys must equal the trimmed column 1 text of a row, and values must be the identifiers that
    ''' IVV entries carry. A duplicated value makes that Add throw, which ends the completion
    ''' handler's normal path and is reported through SendErrorMsg.
    ''' </summary>
    Public dictIndustrySET As New Dictionary(Of String, String)
    Public dictIndustryMAI As New Dictionary(Of String, String)
    ''' <summary>
    ''' Must be set before LoadControl. When False the MAI grid gets no columns, the MAI tab page is
    ''' removed at load, and every MAI branch is skipped.
    ''' </summary>
    Private bDisplayIndustryMAI As Boolean = True

    ''' <summary>
    ''' Says which list the pending or last reply belongs to. It starts as None, LoadControl sets
    ''' SET, and the completion handler moves it to Maintain for the second request.
    ''' </summary>
    Private oActionProcess As enumActionProcess = enumActionProcess.None

    ''' <summary>
    ''' Selects the seven-column layout with volume and value, or the five-column one. The setter
    ''' only stores the flag and redraws nothing, so it has effect only when set before LoadControl
    ''' builds the headers and rows.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            DisplayVolume = bDisplayVolume
        End Get
        Set(ByVal value As Boolean)
            If bDisplayVolume <> value Then
                bDisplayVolume = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Index 0 is the SET tab. The hover, leave and wheel handlers use the same rule to pick which
    ''' grid an event belongs to.
    ''' </summary>
    Public ReadOnly Property TabSelectIdx() As Integer
        Get
            TabSelectIdx = tcMarket.SelectedIndex
        End Get
    End Property

    Public Property DisplayIndustryMAI() As Boolean
        Get
            DisplayIndustryMAI = bDisplayIndustryMAI
        End Get
        Set(ByVal value As Boolean)
            bDisplayIndustryMAI = value
        End Set
    End Property

    ''' <summary>
    ''' Fore color of the volume column, 5 in the full layout. After load a change recolors that
    ''' column in every data row.
    ''' </summary>
    Public Property VolumeColor() As Color
        Get
            VolumeColor = oVolumeColor
        End Get
        Set(ByVal value As Color)
            If oVolumeColor <> value Then
                oVolumeColor = value
                If bLoaded Then
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fore color of the value column, 6 in the full layout. It is applied the same way as
    ''' VolumeColor.
    ''' </summary>
    Public Property ValueColor() As Color
        Get
            ValueColor = oValueColor
        End Get
        Set(ByVal value As Color)
            If oValueColor <> value Then
                oValueColor = value
                If bLoaded Then
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushed straight to the grids even before load, so it can be set in any order. The MAI grid
    ''' receives it only while MAI is displayed.
    ''' </summary>
    Public Property FlashColor() As Color
        Get
            FlashColor = oFlashColor
        End Get
        Set(ByVal value As Color)
            oFlashColor = value
            If Not oGridlistSET Is Nothing Then
                oGridlistSET.FlashColor = oFlashColor
            End If
            If Not oGridlistMAI Is Nothing AndAlso DisplayIndustryMAI Then
                oGridlistMAI.FlashColor = oFlashColor
            End If
        End Set
    End Property

    ''' <summary>
    ''' When True, DataIn asks the grid to flash column 2 of a row whose new index differs from the
    ''' value the cell held before the update.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Flash = bFlash
        End Get
        Set(ByVal value As Boolean)
            bFlash = value
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the service proxy; it affects only requests started afterwards. The null check
    ''' matters only if the proxy field were cleared, since it is created with the control.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal Value As System.Net.WebProxy)
            If Not ws Is Nothing Then
                ws.Proxy = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the proxy's request timeout. It applies to the next ReturnValueAsync call.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal Value As Integer)
            If Not ws Is Nothing Then
                ws.Timeout = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' These two write-only properties pass transport settings straight to the proxy's own members
    ''' without keeping a copy here.
    ''' </summary>
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal Value As Boolean)
            If Not ws Is Nothing Then
                ws.MyKeepAlive = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the proxy's SOAP protocol version and applies to later requests.
    ''' </summary>
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal Value As System.Web.Services.Protocols.SoapProtocolVersion)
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

    ''' <summary>
    ''' Exposes the SET grid's drawing surface to the host.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            PictureBox = PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' Kept so that URL can skip reassigning the proxy address when the value is unchanged.
    ''' </summary>
    Private strURL As String

    ''' <summary>
    ''' Passed as the first argument of every ReturnValueAsync request. The host replaces it through
    ''' KeyAuth, which must happen before LoadControl sends the first request.
    ''' </summary>
    Private strKeyAuth As String = "YOUR_KEY_AUTH"

    ''' <summary>
    ''' Gates the hover tooltips and hand cursor changes in the grid MouseOver and MouseLeave
    ''' handlers. It defaults to True.
    ''' </summary>
    Public Property ToolTip() As Boolean
        Get
            ToolTip = bToolTip
        End Get
        Set(ByVal Value As Boolean)
            bToolTip = Value
        End Set
    End Property

#Region "Color Setups"
    Private oHeaderBgColor As Color

    ''' <summary>
    ''' Background of header row 1. After load a change repaints each header cell through
    ''' RefreshBgColor, which redraws only cells whose color really changes.
    ''' </summary>
    Public Property HeaderBgColor() As Color
        Get
            HeaderBgColor = oHeaderBgColor
        End Get
        Set(ByVal Value As Color)
            If oHeaderBgColor <> Value Then
                oHeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Private oSortHeaderColor As Color

    ''' <summary>
    ''' Handed to the grids' SortColor at once, then both surfaces are repainted if loaded. The
    ''' grids disable sorting by column in DrawHeadTable.
    ''' </summary>
    Public Property SortHeaderColor() As Color
        Get
            SortHeaderColor = oSortHeaderColor
        End Get
        Set(ByVal Value As Color)
            If oSortHeaderColor <> Value Then
                oSortHeaderColor = Value
                If Not oGridlistSET Is Nothing Then
                    oGridlistSET.SortColor = Value
                End If
                If Not oGridlistMAI Is Nothing AndAlso DisplayIndustryMAI Then
                    oGridlistMAI.SortColor = Value
                End If
                If bLoaded Then
                    PictureBox1.Refresh()
                End If
                If bLoaded AndAlso DisplayIndustryMAI Then
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Private oFontHeaderColor As Color

    ''' <summary>
    ''' Also becomes the grids' PolygonColor, so any drawn header glyph matches the header text. The
    ''' text of header cells is recolored only after load.
    ''' </summary>
    Public Property FontHeaderColor() As Color
        Get
            FontHeaderColor = oFontHeaderColor
        End Get
        Set(ByVal Value As Color)
            If oFontHeaderColor <> Value Then
                oFontHeaderColor = Value
                If Not oGridlistSET Is Nothing Then
                    oGridlistSET.PolygonColor = oFontHeaderColor
                End If
                If Not oGridlistMAI Is Nothing AndAlso DisplayIndustryMAI Then
                    oGridlistMAI.PolygonColor = oFontHeaderColor
                End If
                If bLoaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Compared first so that setting the same address again leaves the proxy untouched.
    ''' </summary>
    Public Property URL() As String
        Get
            URL = strURL
        End Get
        Set(ByVal Value As String)
            If Not strURL = Value Then
                strURL = Value
                ws.Url = strURL
            End If
        End Set
    End Property

    Private oDateTimeColor As Color
    ''' <summary>
    ''' Fore color of the date/time column. Which column that is depends on DisplayVolume.
    ''' </summary>
    Public Property DateTimeColor() As Color
        Get
            DateTimeColor = oDateTimeColor
        End Get
        Set(ByVal Value As Color)
            If Value <> oDateTimeColor Then
                oDateTimeColor = Value
                If bLoaded Then
                    SetDateTimeColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Walks data rows 2 through Rows, since row 1 is the header, and recolors column 5 in the
    ''' normal layout or column 7 in the full layout of each grid.
    ''' </summary>
    Private Sub SetDateTimeColor()
        Dim i, j As Integer
        For i = 2 To oGridlistSET.Rows
            If Not DisplayVolume Then
                RefreshFontColor(i, 5, oDateTimeColor, oGridlistSET, PictureBox1)
            Else
                RefreshFontColor(i, 7, oDateTimeColor, oGridlistSET, PictureBox1)
            End If
        Next
        If DisplayIndustryMAI Then
            For j = 2 To oGridlistMAI.Rows
                If Not DisplayVolume Then
                    RefreshFontColor(j, 5, oDateTimeColor, oGridlistMAI, PictureBox2)
                Else
                    RefreshFontColor(j, 7, oDateTimeColor, oGridlistMAI, PictureBox2)
                End If
            Next
        End If
    End Sub
#End Region
    Private strFontName As String
    Private intFontSize As Integer

    ''' <summary>
    ''' Authentication key sent with each web service request. It is read only when GetWebService
    ''' sends.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            KeyAuth = strKeyAuth
        End Get
        Set(ByVal Value As String)
            strKeyAuth = Value
        End Set
    End Property

    Private oGridColor As Color
    ''' <summary>
    ''' One color is used for both the outer border and the lines between columns.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            GridColor = oGridColor
        End Get
        Set(ByVal Value As Color)
            If Not Value = oGridColor Then
                oGridColor = Value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                    If DisplayIndustryMAI Then
                        PictureBox2.Refresh()
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turns both border kinds on as well as coloring them, so applying any grid color also makes
    ''' the borders visible.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridlistSET.Border = True
            oGridlistSET.BorderColor = oGridColor
            oGridlistSET.ColumnBorder = True
            oGridlistSET.ColumnBorderColor = oGridColor

            If DisplayIndustryMAI Then
                oGridlistMAI.Border = True
                oGridlistMAI.BorderColor = oGridColor
                oGridlistMAI.ColumnBorder = True
                oGridlistMAI.ColumnBorderColor = oGridColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A new size changes text widths. The order below matters: apply the font, re-measure the
    ''' minimum widths, then recompute column widths from them, and only then repaint.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            FontSize = intFontSize
        End Get
        Set(ByVal Value As Integer)
            If Not Value = intFontSize Then
                intFontSize = Value
                If bLoaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ReSizePictureBoxSET()
                    ReSizePictureBoxMAI()

                    PictureBox1.Refresh()
                    If DisplayIndustryMAI Then
                        PictureBox2.Refresh()
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushes the stored size to the grids. The MAI grid receives it only while MAI is displayed.
    ''' </summary>
    Private Sub SetFontSize()
        Try
            oGridlistSET.FontSize = intFontSize
            If DisplayIndustryMAI Then
                oGridlistMAI.FontSize = intFontSize
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontSize ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same re-measure and resize sequence as FontSize, for the same reason.
    ''' </summary>
    Public Property FontName() As String
        Get
            FontName = strFontName
        End Get
        Set(ByVal Value As String)
            If Not Value = strFontName Then
                strFontName = Value
                If bLoaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ReSizePictureBoxSET()
                    ReSizePictureBoxMAI()

                    PictureBox1.Refresh()
                    If DisplayIndustryMAI Then
                        PictureBox2.Refresh()
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not wrapped in Try, so an exception here reaches the caller, which is the FontName setter or
    ''' LoadControl's own handler.
    ''' </summary>
    Private Sub SetFontName()
        oGridlistSET.FontName = strFontName
        If DisplayIndustryMAI Then
            oGridlistMAI.FontName = strFontName
        End If
    End Sub

    Private oBgColor As Color
    ''' <summary>
    ''' After load it recolors the data cells, the grid background and the picture box, then
    ''' repaints.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            BgColor = oBgColor
        End Get
        Set(ByVal Value As Color)
            If Not Value = oBgColor Then
                oBgColor = Value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                    If DisplayIndustryMAI Then
                        PictureBox2.Refresh()
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only column 2 of data rows is recolored cell by cell, because that is the column DataIn
    ''' flashes and resets. The grid and picture box backgrounds then cover the remaining cells.
    ''' </summary>
    Private Sub SetBgColor()
        Dim i, j As Integer
        Try
            For i = 2 To oGridlistSET.Rows
                RefreshBgColor(i, 2, oBgColor, oGridlistSET, PictureBox1)
            Next
            oGridlistSET.BackColor = oBgColor
            PictureBox1.BackColor = oBgColor

            If DisplayIndustryMAI Then
                For j = 2 To oGridlistMAI.Rows
                    RefreshBgColor(j, 2, oBgColor, oGridlistMAI, PictureBox2)
                Next

                oGridlistMAI.BackColor = oBgColor
                PictureBox2.BackColor = oBgColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor ", ex.Message)
        End Try
    End Sub

    Private oUpColor As Color
    ''' <summary>
    ''' Up, down and no-change colors are not stored per cell. Each change re-derives every row's
    ''' colors from the sign of its Chg and %Chg text through SetFontColor.
    ''' </summary>
    Public Property UpColor() As Color
        Get
            UpColor = oUpColor
        End Get
        Set(ByVal Value As Color)
            If Not Value = oUpColor Then
                oUpColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Private oDownColor As Color
    Public Property DownColor() As Color
        Get
            DownColor = oDownColor
        End Get
        Set(ByVal Value As Color)
            If Not Value = oDownColor Then
                oDownColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Private oNoChgColor As Color
    Public Property NoChgColor() As Color
        Get
            NoChgColor = oNoChgColor
        End Get
        Set(ByVal Value As Color)
            If Not oNoChgColor = Value Then
                oNoChgColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing fields for the properties above. Only bToolTip has a starting value.
    ''' </summary>
    Private bToolTip As Boolean = True
    Private bFlash As Boolean
    Private oFlashColor As Color
    Private oVolumeColor As Color
    Private oValueColor As System.Drawing.Color
    Private bDisplayVolume As Boolean

    ''' <summary>
    ''' Parser for broadcast text. DataIn hands it each message and then reads MsgType and the field
    ''' values back from it.
    ''' </summary>
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message

    ''' <summary>
    ''' The grids must be created after InitializeComponent and before LoadControl, which uses them.
    ''' An exception here is reported instead of escaping construction.
    ''' </summary>
    Sub New()
        MyBase.New()

        Try
            'This call is required by the Win Form Designer.
            InitializeComponent()

            oActionProcess = enumActionProcess.None

            'Add any initialization after the InitializeComponent() call.
            oGridlistSET = New StockGridList
            oGridlistMAI = New StockGridList
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Trimmed column 1 text to grid row number for the SET grid. It is cleared on each SET reply
    ''' and refilled by AddData, while the identifier map below is built only once.
    ''' </summary>
    Private dictIndustryRowSET As New Dictionary(Of String, Integer)
    Private dictIndustryIdxSET As New Dictionary(Of String, String)

    ''' <summary>
    ''' MAI counterparts. The identifier map is filled from field 8 of each MAI record in AddData
    ''' rather than from dictIndustryMAI.
    ''' </summary>
    Private dictIndustryRowMAI As New Dictionary(Of String, Integer)
    Private dictIndustryIdxMAI As New Dictionary(Of String, String)

    ''' <summary>
    ''' Recolors the volume column of each data row. It has no effect unless the full layout is on.
    ''' </summary>
    Private Sub SetVolumeColor()
        Dim i, j As Integer
        For i = 2 To oGridlistSET.Rows
            If DisplayVolume Then
                RefreshFontColor(i, 5, oVolumeColor, oGridlistSET, PictureBox1)
            End If
        Next

        If DisplayIndustryMAI Then
            For j = 2 To oGridlistMAI.Rows
                If DisplayVolume Then
                    RefreshFontColor(j, 5, oVolumeColor, oGridlistMAI, PictureBox2)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recolors the value column, 6, of each data row when the full layout is on.
    ''' </summary>
    Private Sub SetValueColor()
        Dim i, j As Integer
        For i = 2 To oGridlistSET.Rows
            If DisplayVolume Then
                RefreshFontColor(i, 6, oValueColor, oGridlistSET, PictureBox1)
            End If
        Next

        If DisplayIndustryMAI Then
            For j = 2 To oGridlistMAI.Rows
                If DisplayVolume Then
                    RefreshFontColor(j, 6, oValueColor, oGridlistMAI, PictureBox2)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Paints the background of every header cell in row 1, from column 1 through Cols.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim i, j As Integer
        For i = 1 To oGridlistSET.Cols
            RefreshBgColor(1, i, oHeaderBgColor, oGridlistSET, PictureBox1)
        Next

        If DisplayIndustryMAI Then
            For j = 1 To oGridlistMAI.Cols
                RefreshBgColor(1, j, oHeaderBgColor, oGridlistMAI, PictureBox2)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets the header glyph color and then the text color of every header cell, for each grid that
    ''' is displayed.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        oGridlistSET.PolygonColor = oFontHeaderColor
        Dim i, j As Integer
        For i = 1 To oGridlistSET.Cols
            RefreshFontColor(1, i, oFontHeaderColor, oGridlistSET, PictureBox1)
        Next

        If DisplayIndustryMAI Then
            oGridlistMAI.PolygonColor = oFontHeaderColor
            For j = 1 To oGridlistMAI.Cols
                RefreshFontColor(1, j, oFontHeaderColor, oGridlistMAI, PictureBox2)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the columns and styles the header row. Each pixel width is round(percent × box width /
    ''' 100); for example 19 percent of a 400-pixel box gives 76. InitialEditColumn receives the
    ''' percentage as text, not the pixel value. Columns 1 and 7 get sort type Symbol and the rest
    ''' Sector, so in the normal layout only column 1 is Symbol.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim i, TotalOfColumn As Integer
        Try
            If DisplayVolume Then
                For i = 1 To arrColWidthFull.Length - 1
                    oGridlistSET.AddColumn(arrColNameFull(i), CInt(Math.Round(arrColWidthFull(i) * PictureBox1.Width / 100)))
                    If i = 1 OrElse i = 7 Then
                        oGridlistSET.InitialEditColumn(arrColNameFull(i), CStr(arrColWidthFull(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Symbol)
                    Else
                        If i = 7 Then
                            oGridlistSET.InitialEditColumn(arrColNameFull(i), CStr(arrColWidthFull(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Number)
                        Else
                            oGridlistSET.InitialEditColumn(arrColNameFull(i), CStr(arrColWidthFull(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Sector)
                        End If
                    End If
                    If DisplayIndustryMAI Then
                        oGridlistMAI.AddColumn(arrColNameFull(i), CInt(Math.Round(arrColWidthFull(i) * PictureBox2.Width / 100)))
                        If i = 1 OrElse i = 7 Then
                            oGridlistMAI.InitialEditColumn(arrColNameFull(i), CStr(arrColWidthFull(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Symbol)
                        Else
                            If i = 7 Then
                                oGridlistMAI.InitialEditColumn(arrColNameFull(i), CStr(arrColWidthFull(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Number)
                            Else
                                oGridlistMAI.InitialEditColumn(arrColNameFull(i), CStr(arrColWidthFull(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Sector)
                            End If
                        End If
                    End If
                Next
            Else
                For i = 1 To arrColWidthNormal.Length - 1
                    oGridlistSET.AddColumn(arrColNameNormal(i), CInt(Math.Round(arrColWidthNormal(i) * PictureBox1.Width / 100)))
                    If i = 1 OrElse i = 7 Then
                        oGridlistSET.InitialEditColumn(arrColNameNormal(i), CStr(arrColWidthNormal(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Symbol)
                    Else
                        If i = 7 Then
                            oGridlistSET.InitialEditColumn(arrColNameNormal(i), CStr(arrColWidthNormal(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Number)
                        Else
                            oGridlistSET.InitialEditColumn(arrColNameNormal(i), CStr(arrColWidthNormal(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Sector)
                        End If
                    End If
                    If DisplayIndustryMAI Then
                        oGridlistMAI.AddColumn(arrColNameNormal(i), CInt(Math.Round(arrColWidthNormal(i) * PictureBox2.Width / 100)))
                        If i = 1 OrElse i = 7 Then
                            oGridlistMAI.InitialEditColumn(arrColNameNormal(i), CStr(arrColWidthNormal(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Symbol)
                        Else
                            If i = 7 Then
                                oGridlistMAI.InitialEditColumn(arrColNameNormal(i), CStr(arrColWidthNormal(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Number)
                            Else
                                oGridlistMAI.InitialEditColumn(arrColNameNormal(i), CStr(arrColWidthNormal(i)), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.Sector)
                            End If
                        End If
                    End If
                Next
            End If

            ' Data rows start at grid row 2. Selection, column swapping, resizing and sorting are
            ' all switched off, so the layout stays as built here.
            With oGridlistSET
                .PictureBox = PictureBox1
                .StepFirstRow = 2
                .CanSelectionRow = False
                .CanSwapColumn = False
                .CanResizeColumn = False
                .ColumnHeaderVisible = True
                .AutoScrollBar = True
                .CanSortByColumn = False
                .ColumnBorder3D = Border3DStyle.Adjust
            End With

            If DisplayIndustryMAI Then
                With oGridlistMAI
                    .PictureBox = PictureBox2
                    .StepFirstRow = 2
                    .CanSelectionRow = False
                    .CanSwapColumn = False
                    .CanResizeColumn = False
                    .ColumnHeaderVisible = True
                    .AutoScrollBar = True
                    .CanSortByColumn = False
                    .ColumnBorder3D = Border3DStyle.Adjust
                End With
            End If

            ' The header text loop runs over the same column count as the layout chosen above.
            If DisplayVolume Then
                TotalOfColumn = arrColWidthFull.Length - 1
            Else
                TotalOfColumn = arrColWidthNormal.Length - 1
            End If

            ' Row 1 is the header: centred, bold text in the header colors, with captions from the
            ' layout's name array.
            For i = 1 To TotalOfColumn
                With oGridlistSET
                    .TextAlignMatrix(1, i) = StockGridList.TextAlign.TA_CENTER
                    If DisplayVolume Then
                        .TextMatrix(1, i) = arrColNameFull(i)
                    Else
                        .TextMatrix(1, i) = arrColNameNormal(i)
                    End If
                    .ForeColorMatrix(1, i) = oFontHeaderColor
                    .BackColorMatrix(1, i) = oHeaderBgColor
                    .FontBoldMatrix(1, i) = True
                End With

                If DisplayIndustryMAI Then
                    With oGridlistMAI
                        .TextAlignMatrix(1, i) = StockGridList.TextAlign.TA_CENTER
                        If DisplayVolume Then
                            .TextMatrix(1, i) = arrColNameFull(i)
                        Else
                            .TextMatrix(1, i) = arrColNameNormal(i)
                        End If
                        .ForeColorMatrix(1, i) = oFontHeaderColor
                        .BackColorMatrix(1, i) = oHeaderBgColor
                        .FontBoldMatrix(1, i) = True
                    End With
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sample strings for measuring minimum widths. Index 7 is used only in the full layout, and
    ''' indexes 5 and 6 hold numeric samples even though column 5 shows the time in the normal
    ''' layout.
    ''' </summary>
    Private Sub SetArrayText()
        Try
            arrTextCol(1) = "CONSUMP"
            arrTextCol(2) = "000.00"
            arrTextCol(3) = "00.00"
            arrTextCol(4) = "000.00"
            arrTextCol(5) = "0,000.00"
            arrTextCol(6) = "0,000.00"
            arrTextCol(7) = "00:00:00"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrayText ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs its body only once. Samples come before measuring, headers before colors because the
    ''' colors target header cells, and fonts before measuring. GetWebService only starts an
    ''' asynchronous call, so rows are added later by the completion handler. The Finally sets
    ''' bLoaded even if a step failed, so later property changes still repaint.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then
                SetArrayText()
                DrawHeadTable()
                SetGridColor()
                SetBgColor()
                SetFontSize()
                SetFontName()

                oActionProcess = enumActionProcess.SET
                GetWebService()
                SetMinColumnWidth()
                ReSizePictureBoxSET()
                ReSizePictureBoxMAI()
                ' With MAI hidden the tab page is removed, so only the SET grid can be selected.
                If Not DisplayIndustryMAI Then
                    Call tcMarket.TabPages.Remove(tpMAI)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Page Load ", ex.Message)
        Finally
            PictureBox1.Refresh()
            PictureBox2.Refresh()
            bLoaded = True
        End Try
    End Sub

    ''' <summary>
    ''' Buttons 1 to 3 each feed a fixed message to DataIn; they are hidden as soon as the control
    ''' loads.
    ''' </summary>
    Private Sub wcIndustryIndex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button1.Visible = False
        Button2.Visible = False
        Button3.Visible = False
    End Sub

    ''' <summary>
    ''' Measures each column's sample text in the current font and rounds the width; for example
    ''' 52.6 px becomes 53. When MAI is displayed the samples are measured again on PictureBox2 into
    ''' the same array, so both grids share one set of minimums.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim i, j, k, m As Integer
        Dim oFont As Font = Nothing
        Dim oTextSize As SizeF
        Dim oTempGraphic As Graphics
        Try
            oTempGraphic = Nothing
            ' A zero or negative size makes the Font constructor throw; the error is then reported
            ' and the previous minimums stay in place.
            oFont = New Font(strFontName, intFontSize)
            '/*-- Create a graphics and do a measuring
            oTempGraphic = Graphics.FromHwnd(PictureBox1.Handle)
            If DisplayVolume Then
                For i = 1 To arrColWidthFull.Length - 1
                    oTextSize = oTempGraphic.MeasureString(arrTextCol(i), oFont)
                    arrMinWidthColumn(i) = Math.Round(oTextSize.Width)
                Next
            Else
                For j = 1 To arrColWidthNormal.Length - 1
                    oTextSize = oTempGraphic.MeasureString(arrTextCol(j), oFont)
                    arrMinWidthColumn(j) = Math.Round(oTextSize.Width)
                Next
            End If

            If DisplayIndustryMAI Then
                oTempGraphic.Dispose()
                oTempGraphic = Nothing
                oTempGraphic = Graphics.FromHwnd(PictureBox2.Handle)
                If DisplayVolume Then
                    For k = 1 To arrColWidthFull.Length - 1
                        oTextSize = oTempGraphic.MeasureString(arrTextCol(k), oFont)
                        arrMinWidthColumn(k) = Math.Round(oTextSize.Width)
                    Next
                Else
                    For m = 1 To arrColWidthNormal.Length - 1
                        oTextSize = oTempGraphic.MeasureString(arrTextCol(m), oFont)
                        arrMinWidthColumn(m) = Math.Round(oTextSize.Width)
                    Next
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        Finally
            ' Both GDI objects are released here whether measuring succeeded or not.
            If Not oTempGraphic Is Nothing Then oTempGraphic.Dispose()
            If Not oFont Is Nothing Then oFont.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Two-step lookup from a broadcast identifier to a grid row: identifier to column 1 text
    ''' through dictIndustryIdxSET, then text to row through dictIndustryRowSET. For example,
    ''' identifier "5" mapped to a name stored at row 6 gives "6". It returns an empty string when
    ''' either map lacks the key.
    ''' </summary>
    Private Function GetIndustryRowSET(ByVal strIndustryIdx As String) As String
        Dim strTemp As String
        Dim strRet As String = ""
        Try
            If dictIndustryIdxSET.ContainsKey(strIndustryIdx) Then
                strTemp = dictIndustryIdxSET.Item(strIndustryIdx)
                If dictIndustryRowSET.ContainsKey(strTemp) Then
                    strRet = CStr(dictIndustryRowSET.Item(strTemp))
                End If
            End If
        Catch ex As Exception
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Same two-step lookup for the MAI grid. An empty result tells the caller to skip the entry.
    ''' </summary>
    Private Function GetIndustryRowMAI(ByVal strIndustryIdx As String) As String
        Dim strTemp As String
        Dim strRet As String = ""
        Try
            If dictIndustryIdxMAI.ContainsKey(strIndustryIdx) Then
                strTemp = dictIndustryIdxMAI.Item(strIndustryIdx)
                If dictIndustryRowMAI.ContainsKey(strTemp) Then
                    strRet = CStr(dictIndustryRowMAI.Item(strTemp))
                End If
            End If
        Catch ex As Exception
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Applies one broadcast message to rows already loaded. The text is dropped when empty or
    ''' while a request is pending, so updates cannot land before the rows exist. arrText is used
    ''' only to count fields and skip empty ones; the values themselves come from oMsg.GetValue.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Dim arrText() As String
        Dim arrSubValue() As String
        Dim arrTemp() As String
        Dim i, idxStockRow As Integer
        Dim value, preValue, chgValue, chgPercent, beforeValue As Double
        Dim strIndustryRow As String
        Dim strTime, strDate, strValue As String
        Dim valVolumeNum As Double
        Dim valPriceNum As Double
        Try
            If text = "" OrElse bGetWS = False Then
                Exit Sub
            End If

            arrText = Split(text, ";", -1, CompareMethod.Text)

            oMsg.DataInMsg(text)
            Select Case oMsg.MsgType
                ' IM updates MAI index values. Field i from 5 onward belongs to grid row i - 3 and
                ' base key i - 4, so field 5 lands on row 2 with key "1", matching where AddData
                ' put the first record.
                Case "IM"
                    'IM message
                    'Arguments: 
                    '           (3)= date ("yyyy-MM-dd")
                    '           Then n INDUSTRY PriceIndex
                    If DisplayIndustryMAI = False Then
                        Exit Select
                    End If

                    strDate = oMsg.GetValue(3)
                    For i = 5 To arrText.Length - 1
                        If arrText(i) = "" Then
                            Continue For
                        End If

                        strValue = oMsg.GetValue(i)

                        ' Empty, non-numeric and zero values are skipped, which leaves that row's
                        ' previous display unchanged.
                        If strValue = "" OrElse Not (IsNumeric(strValue)) OrElse CDbl(strValue) = 0 Then
                            Continue For
                        End If
                        value = CDbl(strValue)

                        ' Reset for each field so a row without a stored base does not inherit the
                        ' previous row's numbers.
                        preValue = 0.0 : chgValue = 0.0 : chgPercent = 0.0

                        If dictPrevMAI.ContainsKey(CStr(i - 4)) Then
                            preValue = CDbl(dictPrevMAI.Item(CStr(i - 4)))
                        End If

                        ' A change is computed only against a known base. For example, base 200
                        ' and value 204.33 give Chg 4.33 and %Chg 2.165. Without a base both stay
                        ' 0, so the row shows N/A and takes the no-change color.
                        If Not preValue = 0 Then
                            chgValue = value - preValue
                        End If

                        If Not preValue = 0 Then
                            chgPercent = chgValue * 100 / preValue
                        End If

                        ' Read before the cell is overwritten, so the flash test compares the old
                        ' and new value.
                        If IsNumeric(oGridlistMAI.TextMatrix(i - 3, 2)) Then
                            beforeValue = CDbl(oGridlistMAI.TextMatrix(i - 3, 2))
                        End If

                        ' Column 2's background goes back to the normal color before the new value
                        ' is written, so the flash starts from a known state.
                        RefreshBgColor(i - 3, 2, oBgColor, oGridlistMAI, PictureBox2)

                        RefreshTextMatrix(i - 3, 2, CStr(value), oGridlistMAI, PictureBox2)

                        If preValue = 0 Then
                            RefreshTextMatrix(i - 3, 3, "N/A", oGridlistMAI, PictureBox2)
                            RefreshTextMatrix(i - 3, 4, "N/A", oGridlistMAI, PictureBox2)
                        Else
                            RefreshTextMatrix(i - 3, 3, CStr(chgValue), oGridlistMAI, PictureBox2)
                            RefreshTextMatrix(i - 3, 4, CStr(chgPercent), oGridlistMAI, PictureBox2)
                        End If
                        If DisplayVolume Then
                            RefreshTextMatrix(i - 3, 7, strDate, oGridlistMAI, PictureBox2)
                        Else
                            RefreshTextMatrix(i - 3, 5, strDate, oGridlistMAI, PictureBox2)
                        End If

                        ' Columns 1 to 3 follow the sign of the change and column 4 the sign of
                        ' the percent, using the same rule as AddData.
                        RefreshFontColor(i - 3, 1, GetCompareColor(0, chgValue), oGridlistMAI, PictureBox2)
                        RefreshFontColor(i - 3, 2, GetCompareColor(0, chgValue), oGridlistMAI, PictureBox2)
                        RefreshFontColor(i - 3, 3, GetCompareColor(0, chgValue), oGridlistMAI, PictureBox2)
                        RefreshFontColor(i - 3, 4, GetCompareColor(0, chgPercent), oGridlistMAI, PictureBox2)

                        If beforeValue <> value AndAlso Flash Then
                            oGridlistMAI.FlashActive(i - 3, 2)
                        End If
                    Next

                ' IVM updates MAI volume and value, and only when the full layout is shown.
                ' Entries are separated by ":" and each holds identifier#volume#value. An
                ' identifier that has no MAI row is skipped.
                Case "IVM"
                    'IVM message
                    'Arguments: (0)= Then n INDUSTRY Volumn and Value
                    '-(Index#Volume#Value)
                    '....
                    If DisplayIndustryMAI Then
                        If DisplayVolume Then
                            Try
                                strTime = oMsg.GetValue(0)
                                strDate = oMsg.GetValue(2)
                                If Not strTime = "" Then
                                    arrTemp = Split(strTime, ":", -1, CompareMethod.Text)
                                    For i = 0 To arrTemp.Length - 1
                                        If Not arrTemp(i).Trim() = "" Then
                                            strIndustryRow = ""
                                            arrSubValue = Split(arrTemp(i), "#", -1, CompareMethod.Text)
                                            strIndustryRow = Trim(GetIndustryRowMAI(arrSubValue(0)))
                                            If Not strIndustryRow = "" Then
                                                idxStockRow = CInt(strIndustryRow)
                                                valVolumeNum = CDbl(arrSubValue(1))
                                                valPriceNum = CDbl(arrSubValue(2))

                                                RefreshFontColor(idxStockRow, 5, VolumeColor, oGridlistMAI, PictureBox2)
                                                RefreshFontColor(idxStockRow, 6, ValueColor, oGridlistMAI, PictureBox2)
                                                RefreshFontColor(idxStockRow, 7, DateTimeColor, oGridlistMAI, PictureBox2)

                                                RefreshTextMatrix(idxStockRow, 5, CStr(valVolumeNum), oGridlistMAI, PictureBox2)
                                                RefreshTextMatrix(idxStockRow, 6, CStr(valPriceNum), oGridlistMAI, PictureBox2)
                                                RefreshTextMatrix(idxStockRow, 7, strDate, oGridlistMAI, PictureBox2)
                                            End If
                                        End If
                                    Next i
                                End If
                            Catch ex As Exception
                                RaiseEvent SendErrorMsg("Sub DataIn IVM ", ex.Message)
                            End Try
                        End If
                    End If

                ' IV updates SET index values with the same field-to-row mapping as IM. Unlike IM,
                ' the change is computed even without a stored base: with base 0 the Chg column
                ' shows the value itself, for example 221.39, and %Chg stays 0.
                Case "IV"
                    'IV message
                    'Arguments:
                    '          (3)= date ("yyyy-mm-dd")
                    '          then n PriceIndex
                    strDate = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.DATE)
                    For i = 5 To arrText.Length - 1
                        If arrText(i) = "" Then
                            Continue For
                        End If

                        ' The field index is converted to the parser's SET_IV enum type to read
                        ' the value at that position.
                        strValue = oMsg.GetValue(CType(i, TorneRel.Libraries.BroadcastMsg.Message.SET_IV))

                        If strValue = "" OrElse Not (IsNumeric(strValue)) OrElse CDbl(strValue) = 0 Then
                            Continue For
                        End If
                        value = CDbl(strValue)

                        preValue = 0.0 : chgPercent = 0.0

                        If dictPrevSET.ContainsKey(CStr(i - 4)) Then
                            preValue = CDbl(dictPrevSET.Item(CStr(i - 4)))
                        End If

                        chgValue = value - preValue

                        If Not preValue = 0 Then
                            chgPercent = chgValue * 100 / preValue
                        End If

                        If IsNumeric(oGridlistSET.TextMatrix(i - 3, 2)) Then
                            beforeValue = CDbl(oGridlistSET.TextMatrix(i - 3, 2))
                        End If

                        'stockrow -->i - 3 , column 2
                        RefreshBgColor(i - 3, 2, oBgColor, oGridlistSET, PictureBox1)

                        RefreshTextMatrix(i - 3, 2, CStr(value), oGridlistSET, PictureBox1)
                        RefreshTextMatrix(i - 3, 3, CStr(chgValue), oGridlistSET, PictureBox1)
                        RefreshTextMatrix(i - 3, 4, CStr(chgPercent), oGridlistSET, PictureBox1)
                        If DisplayVolume Then
                            RefreshTextMatrix(i - 3, 7, strDate, oGridlistSET, PictureBox1)
                        Else
                            RefreshTextMatrix(i - 3, 5, strDate, oGridlistSET, PictureBox1)
                        End If

                        RefreshFontColor(i - 3, 1, GetCompareColor(0, chgValue), oGridlistSET, PictureBox1)
                        RefreshFontColor(i - 3, 2, GetCompareColor(0, chgValue), oGridlistSET, PictureBox1)
                        RefreshFontColor(i - 3, 3, GetCompareColor(0, chgValue), oGridlistSET, PictureBox1)
                        RefreshFontColor(i - 3, 4, GetCompareColor(0, chgPercent), oGridlistSET, PictureBox1)

                        If beforeValue <> value AndAlso Flash Then
                            oGridlistSET.FlashActive(i - 3, 2)
                        End If
                    Next

                ' IVV updates SET volume and value, and only in the full layout. The entry format
                ' is the same as IVM's, and the SET lookup maps identifiers to rows.
                Case "IVV"
                    'IVV message
                    'Argumen:(0)= Then n INDUSTRY Volumn and Value
                    '-(Sector#Volume#Value)
                    '....
                    If DisplayVolume Then
                        Try
                            strTime = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IVV.TIME)
                            strDate = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IVV.DATE)
                            If Not strTime = "" Then
                                arrTemp = Split(strTime, ":", -1, CompareMethod.Text)
                                For i = 0 To arrTemp.Length - 1
                                    If Not arrTemp(i).Trim() = "" Then
                                        strIndustryRow = ""
                                        arrSubValue = Split(arrTemp(i), "#", -1, CompareMethod.Text)
                                        ' An identifier not found in the maps yields an empty row
                                        ' string, and the entry is skipped.
                                        strIndustryRow = GetIndustryRowSET(arrSubValue(0))
                                        If Not strIndustryRow = "" Then
                                            idxStockRow = CInt(strIndustryRow)
                                            valVolumeNum = CDbl(arrSubValue(1))
                                            valPriceNum = CDbl(arrSubValue(2))

                                            RefreshFontColor(idxStockRow, 5, VolumeColor, oGridlistSET, PictureBox1)
                                            RefreshFontColor(idxStockRow, 6, ValueColor, oGridlistSET, PictureBox1)
                                            RefreshFontColor(idxStockRow, 7, DateTimeColor, oGridlistSET, PictureBox1)

                                            RefreshTextMatrix(idxStockRow, 5, CStr(valVolumeNum), oGridlistSET, PictureBox1)
                                            RefreshTextMatrix(idxStockRow, 6, CStr(valPriceNum), oGridlistSET, PictureBox1)
                                            RefreshTextMatrix(idxStockRow, 7, strDate, oGridlistSET, PictureBox1)
                                        End If
                                    End If
                                Next i
                            End If
                        Catch ex As Exception
                            RaiseEvent SendErrorMsg("Sub DataIn IVV ", ex.Message)
                        End Try
                    End If

            End Select

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Redraws one cell only when its fore color really changes, which avoids flicker on repeated
    ''' updates. The Graphics is taken from the picture box handle for each call and disposed by
    ''' Using.
    ''' </summary>
    Private Sub RefreshFontColor(ByVal R As Integer, _
                            ByVal C As Integer, _
                            ByVal Color As Color, _
                            ByRef oTempGridlist As StockGridList, _
                            ByRef oTempPictureBox As PictureBox)
        Try
            Using graphic As Graphics = Graphics.FromHwnd(oTempPictureBox.Handle)

                If Not oTempGridlist.ForeColorMatrix(R, C) = Color Then
                    oTempGridlist.ForeColorMatrix(R, C) = Color
                    oTempGridlist.DrawCell(R, C, graphic)
                End If
            End Using
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for a cell's background color.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal R As Integer, _
                               ByVal C As Integer, _
                               ByVal Color As Color, _
                               ByRef oTempGridlist As StockGridList, _
                               ByRef oTempPictureBox As PictureBox)
        Try
            Using graphic As Graphics = Graphics.FromHwnd(oTempPictureBox.Handle)

                If Not oTempGridlist.BackColorMatrix(R, C) = Color Then
                    oTempGridlist.BackColorMatrix(R, C) = Color
                    oTempGridlist.DrawCell(R, C, graphic)
                End If
            End Using
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Compares old and new text after formatting numbers as "#,##0.00", so values equal to two
    ''' decimals cause no redraw; for example "221.39" and "221.390" match. When they differ, the
    ''' raw Value is stored and the cell's own format string handles display. Non-numeric text such
    ''' as "N/A" is compared as it is.
    ''' </summary>
    Private Sub RefreshTextMatrix(ByVal R As Integer, _
                                  ByVal C As Integer, _
                                  ByVal Value As String, _
                                  ByRef oTempGridlist As StockGridList, _
                                  ByRef oTempPictureBox As PictureBox)
        Try
            Dim strOldValue, strNewValue As String
            Dim graphic As Graphics
            strOldValue = "" : strNewValue = ""
            strOldValue = oTempGridlist.TextMatrix(R, C)
            If IsNumeric(strOldValue) Then
                strOldValue = CDbl(strOldValue).ToString("#,##0.00")
            End If
            strNewValue = Value
            If IsNumeric(strNewValue) Then
                strNewValue = CDbl(strNewValue).ToString("#,##0.00")
            End If

            If Not strOldValue = strNewValue Then
                graphic = Graphics.FromHwnd(oTempPictureBox.Handle)

                oTempGridlist.TextMatrix(R, C) = Value
                oTempGridlist.DrawCell(R, C, graphic)
                graphic.Dispose()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshTextMatrix ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' OnMouseDown performs the hit test and sets RowSel and ColSel. A false result means the click
    ''' missed every cell.
    ''' </summary>
    Private Sub PictureBox2_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDoubleClick
        Dim Col, Row As Integer
        Dim strSymbol As String
        Try
            If DisplayIndustryMAI Then
                If oGridlistMAI.OnMouseDown(e.X, e.Y) Then
                    Row = oGridlistMAI.RowSel
                    Col = oGridlistMAI.ColSel
                    ' Rows up to 1 are the header, and rows with an empty column 1 have no
                    ' industry to report.
                    If Not Row <= 1 AndAlso Not oGridlistMAI.TextMatrix(Row, 1) = "" Then
                        strSymbol = oGridlistMAI.TextMatrix(Row, 1)
                        RaiseEvent DoubleClickColumn(Trim(strSymbol), Row, Col)
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox2_MouseDoubleClick ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same double-click rule for the SET grid. This handler does not check bGetWS, so it also
    ''' works while a request is pending.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim Row, Col As Integer
        Dim strSymbol As String
        Try
            If oGridlistSET.OnMouseDown(e.X, e.Y) Then
                Row = oGridlistSET.RowSel
                Col = oGridlistSET.ColSel
                If Not Row <= 1 AndAlso Not oGridlistSET.TextMatrix(Row, 1) = "" Then
                    strSymbol = oGridlistSET.TextMatrix(Row, 1)
                    RaiseEvent DoubleClickColumn(Trim(strSymbol), Row, Col)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Activated is raised before the pending-request check, so the host is told about the click
    ''' even while input to the grid is ignored.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        Dim Col, Row As Integer
        Try
            If DisplayIndustryMAI Then
                RaiseEvent Activated()
                If bGetWS AndAlso Not oGridlistMAI Is Nothing Then
                    If oGridlistMAI.OnMouseDown(e.X, e.Y) Then
                        Row = oGridlistMAI.RowSel
                        Col = oGridlistMAI.ColSel
                        ' A right-button press on a data row asks the host to open that row; every
                        ' other hit clears the request with an empty string.
                        If e.Button = MouseButtons.Right AndAlso Row > 1 Then
                            RaiseEvent OpenWith(oGridlistMAI.TextMatrix(Row, 1))
                        Else
                            RaiseEvent OpenWith("")
                        End If
                        ' Only column 1 of a data row, which holds the symbol, can start a drag,
                        ' and only with the left button.
                        If Row > 1 AndAlso Col = 1 Then
                            If e.Button = MouseButtons.Left AndAlso Not oGridlistMAI.TextMatrix(Row, Col) = "" Then
                                RaiseEvent Drag(oGridlistMAI.TextMatrix(Row, Col).Trim, oGridlistMAI.ForeColorMatrix(Row, Col))
                            End If
                        End If
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox2_MouseDown ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same click rules as the MAI handler, but without the DisplayIndustryMAI check because the
    ''' SET grid always exists.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Col, Row As Integer
        Try
            RaiseEvent Activated()
            If bGetWS AndAlso Not oGridlistSET Is Nothing Then
                If oGridlistSET.OnMouseDown(e.X, e.Y) Then
                    Row = oGridlistSET.RowSel
                    Col = oGridlistSET.ColSel
                    If e.Button = MouseButtons.Right AndAlso Row > 1 Then
                        RaiseEvent OpenWith(oGridlistSET.TextMatrix(Row, 1))
                    Else
                        RaiseEvent OpenWith("")
                    End If
                    If Row > 1 AndAlso Col = 1 Then
                        If e.Button = MouseButtons.Left AndAlso Not oGridlistSET.TextMatrix(Row, Col) = "" Then
                            RaiseEvent Drag(oGridlistSET.TextMatrix(Row, Col).Trim, oGridlistSET.ForeColorMatrix(Row, Col))
                        End If
                    End If
                Else
                    RaiseEvent OpenWith("")
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the up color when the input is above the comparison value, the down color when below,
    ''' and the no-change color when equal. With 0 as the comparison, -0.5 gives DownColor and 0
    ''' gives NoChgColor.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, _
                                     ByVal InputValue As Double) As System.Drawing.Color
        Try
            If InputValue > CompareValue Then
                GetCompareColor = oUpColor
            ElseIf InputValue < CompareValue Then
                GetCompareColor = oDownColor
            Else
                GetCompareColor = oNoChgColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetCompareColor", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Starts the request for the current phase, sending code "018" for SET and "0118" for
    ''' Maintain, and then marks a request as pending. The reply comes back on another event through
    ''' ws_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetWebService()
        Try
            If bGetWS = True Then
                If oActionProcess = enumActionProcess.SET Then
                    ws.ReturnValueAsync(strKeyAuth, "018", "")
                ElseIf oActionProcess = enumActionProcess.Maintain Then
                    ws.ReturnValueAsync(strKeyAuth, "0118", "")
                End If
                RaiseEvent StartGetWs("", "")

                RaiseEvent EnableLoading()
                bGetWS = False
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills rows from the stored reply. Record fields split on ";" are: 0 name, 1 base index, 2
    ''' current index, 3 date or time, 4 volume, 5 value and, for MAI, 8 identifier. Record k goes
    ''' to row k + 2. For example, base 200 and current 204.33 give Chg 4.33 and %Chg 2.165; a base
    ''' of 0 gives zero change.
    ''' </summary>
    Private Sub AddData()
        Dim i, j As Integer
        Dim arrData() As String
        Dim strIndustryIdx As String
        Dim ValueNum, VolumeNum As Double
        Dim NewValue, ChgNum, ChgPercentNum As Double
        Dim ChangeColor As System.Drawing.Color
        Try
            If oActionProcess = enumActionProcess.SET Then
                For i = 0 To arrRetSET.Length - 1
                    arrData = Split(arrRetSET(i), ";", -1, CompareMethod.Text)
                    strIndustryIdx = arrData(1)
                    If CDbl(strIndustryIdx) = 0 Then
                        NewValue = CDbl(arrData(2))
                        ChgNum = 0.0
                        ChgPercentNum = 0.0
                    Else
                        NewValue = CDbl(arrData(2))
                        ChgNum = NewValue - CDbl(strIndustryIdx)
                        ChgPercentNum = ChgNum * 100 / CDbl(strIndustryIdx)
                    End If

                    ' Fields 4 and 5 are read only in the full layout, so records without them
                    ' still load in the normal layout.
                    If DisplayVolume Then
                        VolumeNum = CDbl(arrData(4))
                        ValueNum = CDbl(arrData(5))
                    End If
                    ' The name gets a leading space for display; every lookup and event argument
                    ' trims it off again.
                    oGridlistSET.TextMatrix(i + 2, 1) = " " & arrData(0)

                    oGridlistSET.TextMatrix(i + 2, 2) = CStr(NewValue)
                    oGridlistSET.TextMatrix(i + 2, 3) = CStr(ChgNum)
                    oGridlistSET.TextMatrix(i + 2, 4) = CStr(ChgPercentNum)
                    If DisplayVolume Then
                        oGridlistSET.TextMatrix(i + 2, 5) = CStr(VolumeNum)
                        oGridlistSET.TextMatrix(i + 2, 6) = CStr(ValueNum)
                    End If

                    If DisplayVolume Then
                        ' A field without ":" is treated as a date and normalized; a time is shown
                        ' as it is.
                        If InStr(arrData(3), ":", CompareMethod.Text) <= 0 Then
                            oGridlistSET.TextMatrix(i + 2, 7) = NormalizeFormatDate(arrData(3))
                        Else
                            oGridlistSET.TextMatrix(i + 2, 7) = arrData(3)
                        End If
                    Else
                        If InStr(arrData(3), ":", CompareMethod.Text) <= 0 Then
                            oGridlistSET.TextMatrix(i + 2, 5) = NormalizeFormatDate(arrData(3))
                        Else
                            oGridlistSET.TextMatrix(i + 2, 5) = arrData(3)
                        End If
                    End If

                    ' Add throws on a duplicate name. The outer Catch then reports it, and the
                    ' remaining rows keep their styling but no text.
                    dictIndustryRowSET.Add(arrData(0).Trim(), i + 2)

                    ChangeColor = GetCompareColor(0, ChgNum)
                    oGridlistSET.ForeColorMatrix(i + 2, 1) = ChangeColor
                    oGridlistSET.ForeColorMatrix(i + 2, 2) = ChangeColor
                    oGridlistSET.ForeColorMatrix(i + 2, 3) = ChangeColor
                    ChangeColor = GetCompareColor(0, ChgPercentNum)
                    oGridlistSET.ForeColorMatrix(i + 2, 4) = ChangeColor

                    ' The base is stored as text under key k + 1, which is where DataIn looks for
                    ' field index k + 5.
                    dictPrevSET.Item(CStr(i + 1)) = strIndustryIdx
                Next
            ElseIf oActionProcess = enumActionProcess.Maintain Then
                ' MAI rows follow the same layout, except that a zero base shows N/A instead of
                ' zero change.
                If DisplayIndustryMAI Then
                    For j = 0 To arrRetMAI.Length - 1
                        arrData = Split(arrRetMAI(j), ";", -1, CompareMethod.Text)
                        strIndustryIdx = arrData(1)
                        NewValue = CDbl(arrData(2))
                        If CDbl(strIndustryIdx) = 0 Then
                            ChgNum = 0.0
                            ChgPercentNum = 0.0
                        Else
                            ChgNum = NewValue - CDbl(strIndustryIdx)
                            ChgPercentNum = ChgNum * 100 / CDbl(strIndustryIdx)
                        End If

                        If DisplayVolume Then
                            VolumeNum = CDbl(arrData(4))
                            ValueNum = CDbl(arrData(5))
                        End If

                        Try
                            ' Only records with at least nine fields supply an identifier. A
                            ' duplicate identifier is ignored by the inner Catch, so the row is
                            ' still filled.
                            If arrData.Length >= 9 Then
                                dictIndustryIdxMAI.Add(arrData(8), arrData(0))
                            End If
                        Catch ex As Exception

                        End Try

                        oGridlistMAI.TextMatrix(j + 2, 1) = " " & arrData(0)
                        oGridlistMAI.TextMatrix(j + 2, 2) = CStr(NewValue)
                        If CDbl(strIndustryIdx) = 0 Then
                            oGridlistMAI.TextMatrix(j + 2, 3) = "N/A"
                            oGridlistMAI.TextMatrix(j + 2, 4) = "N/A"
                        Else
                            oGridlistMAI.TextMatrix(j + 2, 3) = CStr(ChgNum)
                            oGridlistMAI.TextMatrix(j + 2, 4) = CStr(ChgPercentNum)
                        End If

                        If DisplayVolume Then
                            oGridlistMAI.TextMatrix(j + 2, 5) = CStr(VolumeNum)
                            oGridlistMAI.TextMatrix(j + 2, 6) = CStr(ValueNum)
                        End If

                        If DisplayVolume Then
                            If InStr(arrData(3), ":", CompareMethod.Text) <= 0 Then
                                oGridlistMAI.TextMatrix(j + 2, 7) = NormalizeFormatDate(arrData(3))
                            Else
                                oGridlistMAI.TextMatrix(j + 2, 7) = arrData(3)
                            End If
                        Else
                            If InStr(arrData(3), ":", CompareMethod.Text) <= 0 Then
                                oGridlistMAI.TextMatrix(j + 2, 5) = NormalizeFormatDate(arrData(3))
                            Else
                                oGridlistMAI.TextMatrix(j + 2, 5) = arrData(3)
                            End If
                        End If

                        dictIndustryRowMAI.Add(arrData(0).Trim(), j + 2)

                        ChangeColor = GetCompareColor(0, ChgNum)
                        oGridlistMAI.ForeColorMatrix(j + 2, 1) = ChangeColor
                        oGridlistMAI.ForeColorMatrix(j + 2, 2) = ChangeColor
                        oGridlistMAI.ForeColorMatrix(j + 2, 3) = ChangeColor
                        ChangeColor = GetCompareColor(0, ChgPercentNum)
                        oGridlistMAI.ForeColorMatrix(j + 2, 4) = ChangeColor

                        dictPrevMAI.Item(CStr(j + 1)) = strIndustryIdx
                    Next
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddData ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each column gets max(round(percent × width / 100), measured minimum). For example, 9 percent
    ''' of a 300-pixel box is 27 px; with a measured minimum of 40 the column becomes 40. That means
    ''' a narrow box can make the columns wider than the box.
    ''' </summary>
    Private Sub ReSizePictureBoxMAI()
        Dim i, TotalOfColumn As Integer
        Dim intSumOfColumn As Double
        Try
            If DisplayIndustryMAI Then
                If DisplayVolume Then
                    TotalOfColumn = arrColNameFull.Length - 1
                Else
                    TotalOfColumn = arrColNameNormal.Length - 1
                End If

                For i = 1 To TotalOfColumn
                    If DisplayVolume Then
                        intSumOfColumn = Math.Round(arrColWidthFull(i) * PictureBox2.Width / 100)
                    Else
                        intSumOfColumn = Math.Round(arrColWidthNormal(i) * PictureBox2.Width / 100)
                    End If

                    If intSumOfColumn < arrMinWidthColumn(i) Then
                        intSumOfColumn = arrMinWidthColumn(i)
                    End If

                    oGridlistMAI.ColumnWidth(i) = CInt(intSumOfColumn)

                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ReSizePictureBoxMAI ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The same width rule for the SET grid on PictureBox1.
    ''' </summary>
    Private Sub ReSizePictureBoxSET()
        Dim i, TotalOfColumn As Integer
        Dim intSumOfColumn As Double

        Try
            If DisplayVolume Then
                TotalOfColumn = arrColNameFull.Length - 1
            Else
                TotalOfColumn = arrColNameNormal.Length - 1
            End If

            For i = 1 To TotalOfColumn
                If DisplayVolume Then
                    intSumOfColumn = Math.Round(arrColWidthFull(i) * PictureBox1.Width / 100)
                Else
                    intSumOfColumn = Math.Round(arrColWidthNormal(i) * PictureBox1.Width / 100)
                End If
                If intSumOfColumn < arrMinWidthColumn(i) Then
                    intSumOfColumn = arrMinWidthColumn(i)
                End If

                oGridlistSET.ColumnWidth(i) = CInt(intSumOfColumn)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ReSizePictureBoxSET ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-derives colors from the stored text. The sign of Chg colors columns 1 to 3 and the sign
    ''' of %Chg colors column 4; non-numeric cells such as "N/A" keep their current color.
    ''' </summary>
    Private Sub SetFontColor()
        Dim i, j As Integer
        Dim colorHold As System.Drawing.Color
        Dim dblValue As Double
        Try
            For i = 2 To oGridlistSET.Rows
                If IsNumeric(oGridlistSET.TextMatrix(i, 3)) Then
                    dblValue = CDbl(oGridlistSET.TextMatrix(i, 3))
                    colorHold = GetCompareColor(0, dblValue)
                    RefreshFontColor(i, 1, colorHold, oGridlistSET, PictureBox1)
                    RefreshFontColor(i, 2, colorHold, oGridlistSET, PictureBox1)
                    RefreshFontColor(i, 3, colorHold, oGridlistSET, PictureBox1)
                End If
                If IsNumeric(oGridlistSET.TextMatrix(i, 4)) Then
                    dblValue = CDbl(oGridlistSET.TextMatrix(i, 4))
                    colorHold = GetCompareColor(0, dblValue)
                    RefreshFontColor(i, 4, colorHold, oGridlistSET, PictureBox1)
                End If
            Next
            If DisplayIndustryMAI Then
                For j = 2 To oGridlistMAI.Rows
                    If IsNumeric(oGridlistMAI.TextMatrix(j, 3)) Then
                        dblValue = CDbl(oGridlistMAI.TextMatrix(j, 3))
                        colorHold = GetCompareColor(0, dblValue)
                        RefreshFontColor(j, 1, colorHold, oGridlistMAI, PictureBox2)
                        RefreshFontColor(j, 2, colorHold, oGridlistMAI, PictureBox2)
                        RefreshFontColor(j, 3, colorHold, oGridlistMAI, PictureBox2)
                    End If
                    If IsNumeric(oGridlistMAI.TextMatrix(j, 4)) Then
                        dblValue = CDbl(oGridlistMAI.TextMatrix(j, 4))
                        colorHold = GetCompareColor(0, dblValue)
                        RefreshFontColor(j, 4, colorHold, oGridlistMAI, PictureBox2)
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resizing before load is ignored, since columns do not exist yet; after load the widths are
    ''' recomputed from the new box width.
    ''' </summary>
    Private Sub PictureBox2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.Resize
        Try
            If DisplayIndustryMAI Then
                If bLoaded Then
                    ReSizePictureBoxMAI()
                    PictureBox2.Refresh()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox2_Resize ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same for the SET box. LoadControl sizes the columns itself, so nothing is lost by skipping
    ''' earlier resizes.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            If bLoaded Then
                ReSizePictureBoxSET()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Resize ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the reply for whichever phase oActionProcess names. Reading e.Result throws when the
    ''' asynchronous call failed, and that case is treated as an empty reply. Exit Sub still runs
    ''' the Finally, so the pending flag is cleared and the MAI phase is still requested.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim ret As String
        Dim i, j As Integer
        Dim strKey As String
        Try

            Try
                ret = e.Result
            Catch ex As Exception
                ret = ""
            End Try

            If ret = "" Then
                Exit Sub
            End If

            If oActionProcess = enumActionProcess.SET Then
                ' The row map is rebuilt from each SET reply. The identifier map is inverted from
                ' dictIndustrySET only once, so the host must fill that dictionary before the
                ' first reply arrives.
                dictIndustryRowSET.Clear()
                If dictIndustryIdxSET.Count <= 0 Then
                    For Each strKey In dictIndustrySET.Keys
                        dictIndustryIdxSET.Add(dictIndustrySET(strKey), strKey)
                    Next
                End If
            End If

            If oActionProcess = enumActionProcess.SET Then
                arrRetSET = Nothing
                arrRetSET = Split(ret, "|", -1, CompareMethod.Text)
            ElseIf oActionProcess = enumActionProcess.Maintain Then
                arrRetMAI = Nothing
                arrRetMAI = Split(ret, "|", -1, CompareMethod.Text)
            End If

            If oActionProcess = enumActionProcess.SET Then
                ' One grid row is added per record, as rows 2 through Length + 1; with 8 records
                ' that is rows 2 to 9. Alignment, underline, colors and number formats are set
                ' before AddData writes text into them.
                For i = 2 To arrRetSET.Length + 1
                    oGridlistSET.AddItem("")
                    oGridlistSET.TextUnderlineMatrix(i, 1) = True
                    oGridlistSET.TextUnderlineMatrix(i, 2) = True
                    oGridlistSET.TextUnderlineMatrix(i, 3) = True
                    oGridlistSET.TextAlignMatrix(i, 1) = StockGridList.TextAlign.TA_LEFT
                    oGridlistSET.TextAlignMatrix(i, 2) = StockGridList.TextAlign.TA_RIGHT
                    oGridlistSET.TextAlignMatrix(i, 3) = StockGridList.TextAlign.TA_RIGHT
                    oGridlistSET.TextAlignMatrix(i, 4) = StockGridList.TextAlign.TA_RIGHT
                    If DisplayVolume Then
                        oGridlistSET.TextAlignMatrix(i, 5) = StockGridList.TextAlign.TA_RIGHT
                        oGridlistSET.TextAlignMatrix(i, 6) = StockGridList.TextAlign.TA_RIGHT
                        oGridlistSET.TextAlignMatrix(i, 7) = StockGridList.TextAlign.TA_RIGHT
                        oGridlistSET.ForeColorMatrix(i, 5) = oVolumeColor
                        oGridlistSET.ForeColorMatrix(i, 6) = oValueColor
                        oGridlistSET.ForeColorMatrix(i, 7) = oDateTimeColor
                    Else
                        oGridlistSET.TextAlignMatrix(i, 5) = StockGridList.TextAlign.TA_RIGHT
                        oGridlistSET.ForeColorMatrix(i, 5) = oDateTimeColor
                    End If

                    ' Index, change and percent show two decimals; volume and value show whole
                    ' numbers with separators.
                    oGridlistSET.FormatStringMatrix(i, 2) = "#,##0.00"
                    oGridlistSET.FormatStringMatrix(i, 3) = "#,##0.00"
                    oGridlistSET.FormatStringMatrix(i, 4) = "#,##0.00"
                    If DisplayVolume Then
                        oGridlistSET.FormatStringMatrix(i, 5) = "#,##0"
                        oGridlistSET.FormatStringMatrix(i, 6) = "#,##0"
                    End If
                Next
            ElseIf oActionProcess = enumActionProcess.Maintain Then
                If DisplayIndustryMAI Then
                    For j = 2 To arrRetMAI.Length + 1
                        oGridlistMAI.AddItem("")
                        oGridlistMAI.TextUnderlineMatrix(j, 1) = True
                        oGridlistMAI.TextUnderlineMatrix(j, 2) = True
                        oGridlistMAI.TextUnderlineMatrix(j, 3) = True
                        oGridlistMAI.TextAlignMatrix(j, 1) = StockGridList.TextAlign.TA_LEFT
                        oGridlistMAI.TextAlignMatrix(j, 2) = StockGridList.TextAlign.TA_RIGHT
                        oGridlistMAI.TextAlignMatrix(j, 3) = StockGridList.TextAlign.TA_RIGHT
                        oGridlistMAI.TextAlignMatrix(j, 4) = StockGridList.TextAlign.TA_RIGHT
                        If DisplayVolume Then
                            oGridlistMAI.TextAlignMatrix(j, 5) = StockGridList.TextAlign.TA_RIGHT
                            oGridlistMAI.TextAlignMatrix(j, 6) = StockGridList.TextAlign.TA_RIGHT
                            oGridlistMAI.TextAlignMatrix(j, 7) = StockGridList.TextAlign.TA_RIGHT
                            oGridlistMAI.ForeColorMatrix(j, 5) = oVolumeColor
                            oGridlistMAI.ForeColorMatrix(j, 6) = oValueColor
                            oGridlistMAI.ForeColorMatrix(j, 7) = oDateTimeColor
                        Else
                            oGridlistMAI.TextAlignMatrix(j, 5) = StockGridList.TextAlign.TA_RIGHT
                            oGridlistMAI.ForeColorMatrix(j, 5) = oDateTimeColor
                        End If

                        oGridlistMAI.FormatStringMatrix(j, 2) = "#,##0.00"
                        oGridlistMAI.FormatStringMatrix(j, 3) = "#,##0.00"
                        oGridlistMAI.FormatStringMatrix(j, 4) = "#,##0.00"
                        If DisplayVolume Then
                            oGridlistMAI.FormatStringMatrix(j, 5) = "#,##0"
                            oGridlistMAI.FormatStringMatrix(j, 6) = "#,##0"
                        End If
                    Next
                End If
            End If
            ' Runs only after the rows above exist, because it writes into rows 2 onward by index.
            AddData()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message)
        Finally
            ' The pending flag must be cleared before GetWebService is called, since it only sends
            ' while the flag is True. After the SET phase the handler switches to Maintain and
            ' requests the MAI list; after the Maintain phase the condition fails and the chain
            ' stops.
            bGetWS = True
            RaiseEvent LoadComplete("", "")
            RaiseEvent Disableloading()
            If DisplayIndustryMAI AndAlso oActionProcess = enumActionProcess.SET Then
                oActionProcess = enumActionProcess.Maintain
                GetWebService()
            End If

            ' Repaints both surfaces once, instead of once for each of the many cells written
            ' above.
            If bLoaded Then
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites a date given with "-" or "/" separators into a two-digit-year form; any other text
    ''' is returned unchanged. A four-digit year above 2500 is reduced by 543, so 2557 becomes 2014.
    ''' Traced: "2014-10-20" gives "20/10/14", and "20/10/2557" also gives "20/10/14".
    ''' </summary>
    Private Function NormalizeFormatDate(ByVal strDate As String) As String
        Dim arrDate() As String = Nothing
        Dim strYear As String = ""
        Dim strMonth As String = ""
        Dim strDay As String = ""
        Try
            strDate = Trim(strDate)
            ' Only lengths 8 to 10 are handled. Eight characters with no separator leave arrDate
            ' empty, the length test throws, and the outer Catch lets the text through unchanged.
            If strDate.Length > 10 OrElse strDate.Length < 8 Then
                Return strDate
            End If

            If InStr(strDate, "-", CompareMethod.Text) <> 0 Then
                arrDate = Split(strDate, "-", -1, CompareMethod.Text)
            ElseIf InStr(strDate, "/", CompareMethod.Text) <> 0 Then
                arrDate = Split(strDate, "/", -1, CompareMethod.Text)
            End If

            If arrDate.Length = 3 Then
                For i As Integer = 0 To arrDate.Length - 1
                    Try
                        If arrDate(i).Length = 1 Then
                            arrDate(i) = "0" & arrDate(i)
                        End If

                        If arrDate(i).Length = 4 Then
                            If CDbl(arrDate(i)) > 2500 Then
                                strYear = CStr(CDbl(arrDate(i)) - 543)
                            Else
                                strYear = arrDate(i)
                            End If
                        ElseIf arrDate(i).Length = 2 Then
                            ' A two-digit part above 12 is stored in strMonth, and the remaining
                            ' part then fills strDay, so the part above 12 always comes first in
                            ' the result.
                            If CInt(arrDate(i)) > 12 Then
                                strMonth = arrDate(i)
                            Else
                                If strMonth = "" AndAlso Not strDay = "" Then
                                    strMonth = arrDate(i)
                                ElseIf strDay = "" AndAlso Not strMonth = "" Then
                                    strDay = arrDate(i)
                                ElseIf strMonth = "" AndAlso strDay = "" Then
                                    '*--In case strMonth = Day and strDay = Month
                                    Try
                                        ' When the first two-digit part is 12 or less and the next
                                        ' part is above 12, the pair is stored the other way
                                        ' round. Looking past the last element throws, and the
                                        ' Catch then pairs this part with the one before it.
                                        If arrDate(i + 1).Length = 2 AndAlso CInt(arrDate(i + 1)) > 12 Then
                                            strMonth = arrDate(i + 1)
                                            strDay = arrDate(i)
                                        End If
                                    Catch ex As Exception
                                        strMonth = arrDate(i)
                                        strDay = arrDate(i - 1)
                                    End Try
                                    If Not strMonth = "" AndAlso Not strDay = "" AndAlso Not strYear = "" Then
                                        ' Returns as soon as all three parts are known, keeping
                                        ' the last two digits of the year.
                                        strYear = strYear.Substring(2, 2)
                                        Return strMonth & "/" & strDay & "/" & strYear
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If

        Catch ex As Exception

        End Try

        If Not strMonth = "" AndAlso Not strDay = "" AndAlso Not strYear = "" Then
            strYear = strYear.Substring(2, 2)
            Return strMonth & "/" & strDay & "/" & strYear
        ElseIf Not strYear = "" AndAlso strMonth = "" AndAlso strDay = "" Then
            Try
                strMonth = arrDate(0)
                strDay = arrDate(1)
                strYear = strYear.Substring(2, 2)
                Return strMonth & "/" & strDay & "/" & strYear
            Catch ex As Exception

            End Try

        End If
        Return strDate
    End Function

    ''' <summary>
    ''' The grid is chosen by the selected tab rather than by which grid raised the event. Index 0
    ''' is the SET grid. The cursor is reset and the tooltip cleared only for data rows in columns 1
    ''' to 3, and only while a tooltip is active.
    ''' </summary>
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlistSET.MouseLeave, oGridlistMAI.MouseLeave
        Dim oTempGrid As StockGridList
        Dim oTempPictureBox As PictureBox
        Try
            RaiseEvent MouseLeaveColumn(False)
            If Not ToolTip1.Active Then
                Exit Sub
            End If

            If tcMarket.SelectedIndex = 0 Then
                oTempGrid = oGridlistSET
                oTempPictureBox = PictureBox1
            Else
                oTempGrid = oGridlistMAI
                oTempPictureBox = PictureBox2
            End If

            If (Row > 1) AndAlso (Not oTempGrid.TextMatrix(CInt(Row), 1) = "") AndAlso (Col = 1) Then
                oTempPictureBox.Cursor = Cursors.Default
                If bToolTip Then
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(oTempPictureBox, "")
                End If
            End If

            If (Row > 1) AndAlso (Not oTempGrid.TextMatrix(CInt(Row), 1) = "") AndAlso (Col = 2) Then
                oTempPictureBox.Cursor = Cursors.Default
                If bToolTip Then
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(oTempPictureBox, "")
                End If
            End If

            If (Row > 1) AndAlso (Not oTempGrid.TextMatrix(CInt(Row), 1) = "") AndAlso (Col = 3) Then
                oTempPictureBox.Cursor = Cursors.Default
                If bToolTip Then
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(oTempPictureBox, "")
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlist_MouseLeave ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Header cells with text report their caption through MouseOverColumn. While a tooltip is
    ''' already active nothing else changes; otherwise a data row in columns 1 to 3 gets a hand
    ''' cursor and, when tooltips are enabled, a hint.
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlistSET.MouseOver, oGridlistMAI.MouseOver
        Dim oTempGrid As StockGridList
        Dim oTempPictureBox As PictureBox
        Dim strInfo As String
        Try
            If tcMarket.SelectedIndex = 0 Then
                oTempGrid = oGridlistSET
                oTempPictureBox = PictureBox1
            Else
                oTempGrid = oGridlistMAI
                oTempPictureBox = PictureBox2
            End If
            If (Row = 1) AndAlso (Not oTempGrid.TextMatrix(CInt(Row), 1) = "") AndAlso Not IsNumeric(oTempGrid.TextMatrix(CInt(Row), CInt(Col))) Then
                RaiseEvent MouseOverColumn(CStr(oTempGrid.TextMatrix(CInt(Row), CInt(Col))).Trim)
            End If
            If ToolTip1.Active = True Then
                Exit Sub
            End If

            strInfo = ""
            If (Row > 1) AndAlso (Not oTempGrid.TextMatrix(CInt(Row), 1) = "") AndAlso (Col = 1) Then
                oTempPictureBox.Cursor = Cursors.Hand
                If bToolTip Then
                    strInfo = "DoubleClick to view SectorIndex"
                    If bToolTip Then
                        ToolTip1.SetToolTip(oTempPictureBox, strInfo)
                        ToolTip1.Active = True
                    End If
                End If
            End If

            If (Row > 1) AndAlso (Not oTempGrid.TextMatrix(CInt(Row), 1) = "") AndAlso (Col = 2) Then
                oTempPictureBox.Cursor = Cursors.Hand
                If bToolTip Then
                    strInfo = "DoubleClick to open Graph"
                    If bToolTip Then
                        ToolTip1.SetToolTip(oTempPictureBox, strInfo)
                        ToolTip1.Active = True
                    End If
                End If
            End If

            If (Row > 1) AndAlso (Not oTempGrid.TextMatrix(CInt(Row), 1) = "") AndAlso (Col = 3) Then
                oTempPictureBox.Cursor = Cursors.Hand
                If bToolTip Then
                    If bToolTip Then
                        ToolTip1.SetToolTip(oTempPictureBox, strInfo)
                        ToolTip1.Active = True
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlist_MouseOver ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The control forwards the wheel to the grid of the visible tab, since the picture boxes are
    ''' drawn by the grids.
    ''' </summary>
    Private Sub wcIndustryIndex_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        If tcMarket.SelectedIndex = 0 Then
            If Not oGridlistSET Is Nothing Then
                oGridlistSET.OnMouseWheel(sender, e)
            End If
        Else
            If Not oGridlistMAI Is Nothing Then
                oGridlistMAI.OnMouseWheel(sender, e)
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("IVV,::::5#106#5#9#7:::8#109#8#12#10;2009-12-15;10.55.00")
    End Sub

    ''' <summary>
    ''' Sends a fixed IM message through DataIn. The button is hidden at load, so this runs only if
    ''' the host makes it visible.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DataIn("IM,09:57:34;2014-10-20;221.39;161.16;358.19;109.1;204.33;681.54;140.45;184.8")
    End Sub

    ''' <summary>
    ''' Sends an IVM message stamped with the current date and time through DataIn.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DataIn("IVM,:::59#338#216#200#100#103.73#::::;" & Now.ToString("yyyy-MM-dd") & ";" & Now.ToString("HH:mm:ss"))
    End Sub

    ''' <summary>
    ''' Sends a fixed IVV message with eight entries through DataIn.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        DataIn("IVV,1#102#1#5#3:2#103#2#6#4:3#104#3#7#5:4#105#4#8#6:5#106#5#9#7:6#107#6#10#8:7#108#7#11#9:8#109#8#12#10;2009-12-15;10.55.00")
    End Sub

    ''' <summary>
    ''' Clicking a tab counts as activating the control, just like a mouse down on a grid.
    ''' </summary>
    Private Sub tcMarket_MouseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcMarket.MouseClick
        RaiseEvent Activated()
    End Sub
End Class
