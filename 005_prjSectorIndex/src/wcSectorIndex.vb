' Shows a grid of stock-market sector index rows and keeps it filled from two sources: web-service
' requests that load whole rows, and broadcast text pushed in through DataIn that updates index,
' change, volume and value cells in place. The host sets the row count, columns and colours, then
' calls LoadControl once; that call builds the grid and, if SymbolList already holds symbols,
' loads them all through load_ws. Later rows are chosen one at a time by typing in a ComboBox laid
' over column 1, by dragging a symbol in, or with OnSpaceBar, and each choice goes through
' GetWebService and ws. FlagGetWS is shared by every path: it is False while a request is
' outstanding, and clicks, edits and broadcasts are ignored until a completion handler sets it
' back to True. Cells are always changed through RefreshTextMatrix, RefreshFontColor or
' RefreshBgColor, which repaint only the cell that changed.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

''' <summary>
''' User control that owns the StockGridList, its PictureBox canvas and the editing ComboBox. It
''' reports what happens to the host only through the events declared below.
''' </summary>
Public Class wcSectorIndex
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As String, ByVal Col As String)
    ''' <summary>
    ''' Page is always raised as 0.0; Row is the zero-based list slot, so grid row 2 is reported as
    ''' 0.
    ''' </summary>
    Public Delegate Sub ItemChangeEventHandler(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte)
    Public Delegate Sub ActivatedEventHandler()
    ''' <summary>
    ''' Color is the cell's current fore colour, which shows whether the sector is up, down or
    ''' unchanged.
    ''' </summary>
    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised just before an asynchronous request starts; the bulk load passes two empty strings.
    ''' </summary>
    Public Delegate Sub StartGetWSEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised from the completion handlers' Finally blocks, so it fires even when the response
    ''' could not be parsed.
    ''' </summary>
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    ''' <summary>
    ''' EnableLoading and DisableLoading bracket each outstanding web-service request.
    ''' </summary>
    Public Delegate Sub EnableLoadingEventHandler()
    Public Delegate Sub DisableLoadingEventHandler()

    Public Event Activated As ActivatedEventHandler
    Public Event Drag As DragEventHandler
    Public Event ItemChange As ItemChangeEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event StartGetWS As StartGetWSEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event EnableLoading As EnableLoadingEventHandler
    Public Event DisableLoading As DisableLoadingEventHandler

    ''' <summary>
    ''' Row 1 of the grid is the header, and data rows start at 2, so grid row r maps to list slot r
    ''' - 2.
    ''' </summary>
    Public WithEvents oGridList As StockGridList
    ''' <summary>
    ''' Stays False until LoadControl finishes; before that the property setters only store their
    ''' values, and LoadControl applies them.
    ''' </summary>
    Dim bLoaded As Boolean
    ''' <summary>
    ''' Grid row the editor or the next web-service result belongs to; completion handlers write
    ''' into whatever row this holds when they run.
    ''' </summary>
    Dim intCurRow As Integer
    ''' <summary>
    ''' Replaced on every GetDC call; SetMinColumnWidth and every cell redraw depend on it.
    ''' </summary>
    Dim gDC As System.Drawing.Graphics

    ''' <summary>
    ''' Loads one row at a time; its results arrive in ws_ReturnValueCompleted.
    ''' </summary>
    Private WithEvents ws As wsRef.Service = New wsRef.Service
    ''' <summary>
    ''' Used only for the bulk load in RunSymbollist and disposed after its first completion, so
    ''' later single-row loads go through ws.
    ''' </summary>
    Private WithEvents load_ws As wsRef.Service = New wsRef.Service
    ''' <summary>
    ''' Set by SelectedValueChanged once a pick has already started a load, so the Enter key handled
    ''' in ComboBox1_KeyDown does not start a second one.
    ''' </summary>
    Dim FlagKeyDown As Boolean

    ''' <summary>
    ''' True when the wheel turned over a closed ComboBox, so the SelectedValueChanged it causes is
    ''' not taken as a pick.
    ''' </summary>
    Dim FlagMouseWheel As Boolean

    ''' <summary>
    ''' The key is the grid row number converted to a string; for example, row 3 is stored under
    ''' "3".
    ''' </summary>
    Dim dictSector As New Dictionary(Of String, Sector)
    ''' <summary>
    ''' False while a request is outstanding, which blocks new requests, mouse actions and DataIn
    ''' updates.
    ''' </summary>
    Dim FlagGetWS As Boolean = True

    ''' <summary>
    ''' Minimum pixel width for each column, indexed by column minus 1; SetMinColumnWidth fills only
    ''' indices 0 to 5, so the volume and value columns have no minimum.
    ''' </summary>
    Dim arrMinWidthColumn(7) As Double
    ''' <summary>
    ''' Sample strings that are measured to find each column's minimum width.
    ''' </summary>
    Dim arrTextColumn(7) As String
    ''' <summary>
    ''' Column widths as a percentage of the PictureBox width when volume is shown; entries 1 to 8
    ''' add up to 100, and entry 0 matches the unused "Blank" name.
    ''' </summary>
    Dim arrColWidthFull() As Double = {0, 15, 13, 10, 10, 12, 12, 14, 14}
    ''' <summary>
    ''' Column widths when volume is hidden; entries 1 to 6 also add up to 100.
    ''' </summary>
    Dim arrColWidthNormal() As Double = {0, 25, 17, 14, 14, 15, 15}
    Dim arrColName() As String = {"Blank",
                                  "Sector",
                                  "Index",
                                  "Chg",
                                  "%Chg",
                                  "* PE",
                                  "* P/BV",
                                  "AccVol",
                                  "AccVal(K฿)"}
    ''' <summary>
    ''' A single symbol waiting to be dropped onto the row under the mouse, set by the SymbolList
    ''' setter and used by gridlist_MouseOver.
    ''' </summary>
    Dim strDragSymbol As String
    ''' <summary>
    ''' When True, the rows cannot be edited: OnSpaceBar and MouseUp do nothing, and column 1 is
    ''' drawn underlined with a hand cursor.
    ''' </summary>
    Dim bDisplayAllSectors As Boolean
    ''' <summary>
    ''' Filled by the host; maps a sector's a value to the identifier that SIV broadcast records
    ''' carry.
    ''' </summary>
    Public dictSectors As New System.Collections.Generic.Dictionary(Of String, String)
    ''' <summary>
    ''' DataIn ignores every broadcast while this is False.
    ''' </summary>
    Public doAction As Boolean
#Region "Property"
    Dim m_ColorUp As System.Drawing.Color
    Dim m_ColorDown As System.Drawing.Color
    Dim m_ColorNoChg As System.Drawing.Color
    Dim m_KeyAuth As String = "YOUR_KEY_AUTH"
    Dim m_URL As String
    Dim m_AutoComplete As Boolean = True
    Dim m_FontSize As Integer
    Dim m_FontName As String = "Arial"
    Dim m_BgColor As System.Drawing.Color
    Dim m_GridColor As System.Drawing.Color
    Dim m_HeaderBgColor As System.Drawing.Color
    Dim m_FontHeaderColor As System.Drawing.Color
    Dim m_ToolTip As Boolean = True
    Dim m_Row As Byte
    ''' <summary>
    ''' Sized from m_Row when the field is created, which is 0 at that point; SetRow resizes it
    ''' later.
    ''' </summary>
    Dim m_SymbolList(m_Row) As String
    ''' <summary>
    ''' Read by DrawHeadTable to choose between eight and six columns, so it must be set before
    ''' LoadControl; changing it afterwards does not rebuild the columns.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return bDisplayVolume
        End Get
        Set(ByVal value As Boolean)
            If bDisplayVolume <> value Then
                bDisplayVolume = value
            End If
        End Set
    End Property
    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_VolumeColor <> value Then
                Me.m_VolumeColor = value
                If bLoaded Then
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    Dim strMaxDate As String
    ''' <summary>
    ''' GetWebService clears this before each single-row load, and a completion handler then fills
    ''' it from the first response that carries field 8.
    ''' </summary>
    Public Property MaxDate() As String
        Get
            ' A parseable date comes back as dd/MM/yy; any other text comes back unchanged.
            If IsDate(strMaxDate) Then
                Return CDate(strMaxDate).ToString("dd/MM/yy")
            Else
                Return strMaxDate
            End If

        End Get
        Set(ByVal value As String)
            strMaxDate = value
        End Set
    End Property

    Dim m_SortHeaderColor As System.Drawing.Color
    ''' <summary>
    ''' Pushed to the grid at once, so oGridList must already exist, which the constructor makes
    ''' sure of.
    ''' </summary>
    Public Property SortHeaderColor() As System.Drawing.Color
        Get
            Return Me.m_SortHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_SortHeaderColor <> value Then
                Me.m_SortHeaderColor = value
                oGridList.SortColor = value
                If Me.bLoaded = True Then
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Dim m_ValueColor As System.Drawing.Color
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return Me.m_ValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_ValueColor <> value Then
                Me.m_ValueColor = value
                If bLoaded Then
                    SetValueColor()
                End If

            End If
        End Set
    End Property
    ''' <summary>
    ''' Read when rows are drawn and on every mouse action; it takes effect without a reload.
    ''' </summary>
    Public Property DisplayAllSectors() As Boolean
        Get
            Return bDisplayAllSectors
        End Get
        Set(ByVal value As Boolean)
            If bDisplayAllSectors <> value Then
                bDisplayAllSectors = value
            End If
        End Set
    End Property


    Dim m_Flash As Boolean
    ''' <summary>
    ''' Read only by DataIn, which flashes the index cell when a broadcast changes it.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return Me.m_Flash
        End Get
        Set(ByVal value As Boolean)
            Me.m_Flash = value

        End Set
    End Property

    Dim m_FlashColor As System.Drawing.Color
    Public Property FlashColor() As System.Drawing.Color
        Get
            Return Me.m_FlashColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.m_FlashColor = value
            If oGridList IsNot Nothing Then
                oGridList.FlashColor = Me.m_FlashColor
            End If
        End Set
    End Property

    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Public Property ToolTip() As Boolean
        Get
            Return Me.m_ToolTip
        End Get
        Set(ByVal value As Boolean)
            Me.m_ToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' The host can replace the editor, but the event handlers below stay attached to ComboBox1.
    ''' </summary>
    Public Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return ComboBox1
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBox)
            ComboBox1 = value

        End Set
    End Property

    ''' <summary>
    ''' Applies the proxy to both web-service clients.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
            load_ws.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' Each setter in this group skips a client that is Nothing, which is the case for load_ws
    ''' after the bulk load completes.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If ws IsNot Nothing Then
                ws.Timeout = value
            End If
            If load_ws IsNot Nothing Then
                load_ws.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If ws IsNot Nothing Then
                ws.MyKeepAlive = value
            End If
            If load_ws IsNot Nothing Then
                load_ws.MyKeepAlive = value
            End If
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If ws IsNot Nothing Then
                ws.SoapVersion = value
            End If
            If load_ws IsNot Nothing Then
                load_ws.SoapVersion = value
            End If

        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If ws IsNot Nothing Then
                ws.MyHttpVersion = value
            End If
            If load_ws IsNot Nothing Then
                load_ws.MyHttpVersion = value
            End If

        End Set
    End Property

    Dim strtemp As String
    Dim StrValue() As String

    ''' <summary>
    ''' Row is one-based over the list, so SymbolList(1) is m_SymbolList(0); omitting Row (-1) reads
    ''' or writes the whole list joined with semicolons.
    ''' </summary>
    Public Property SymbolList(Optional ByVal Row As Integer = -1) As String
        Get
            If Row = -1 Then
                strtemp = ""
                Dim i As Integer
                ' Joins exactly m_Row slots, empty ones included; for example, AGRI, empty and
                ' BANK give "AGRI;;BANK" once the trailing semicolon is removed.
                Dim J As Integer = m_Row - 1
                For i = 0 To J
                    strtemp = strtemp & m_SymbolList(i) & ";"
                Next
                strtemp = Mid(strtemp, 1, strtemp.Length - 1)
                Return strtemp
            Else
                Return m_SymbolList(Row - 1)
            End If


        End Get
        Set(ByVal value As String)
            If Row = -1 Then
                ' Copies as many entries as the split text yields; any slots past that keep their
                ' old values.
                StrValue = Split(value, ";")
                Dim i As Integer
                Dim J As Integer = StrValue.Length - 1
                For i = 0 To J
                    m_SymbolList(i) = StrValue(i)
                Next
            Else
                m_SymbolList(Row - 1) = value

            End If
            ' Once the control is loaded, writing a single symbol with no semicolon makes it a
            ' pending drop, which gridlist_MouseOver loads into the row under the pointer. Any
            ' other value cancels a pending drop.
            If bLoaded AndAlso value <> "" AndAlso InStr(value, ";") <= 0 Then
                strDragSymbol = value
            Else
                strDragSymbol = ""
            End If

        End Set
    End Property
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return Me.m_HeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_HeaderBgColor <> value Then
                Me.m_HeaderBgColor = value
                If bLoaded = True Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return Me.m_FontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_FontHeaderColor <> value Then
                Me.m_FontHeaderColor = value
                oGridList.PolygonColor = value
                If bLoaded = True Then
                    SetFontHeaderColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets how many data rows DrawRows creates, so it must be set before LoadControl. ReDim
    ''' Preserve keeps the existing symbols when the list grows.
    ''' </summary>
    Public Property SetRow() As Byte
        Get
            Return Me.m_Row
        End Get
        Set(ByVal value As Byte)
            If Me.m_Row <> value Then
                Me.m_Row = value
                ReDim Preserve m_SymbolList(m_Row - 1)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each appearance setter below hides the editor before repainting, so it cannot sit over a
    ''' cell whose look has changed.
    ''' </summary>
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_GridColor <> value Then
                Me.m_GridColor = value
                If bLoaded Then
                    ComboBox1.Visible = False
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As System.Drawing.Color
        Get
            Return Me.m_BgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_BgColor <> value Then
                Me.m_BgColor = value
                If bLoaded Then
                    ComboBox1.Visible = False
                    SetBgcolor()
                    PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' A font change also changes the measured minimum widths, so those are measured again before
    ''' the columns are resized.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return Me.m_FontName
        End Get
        Set(ByVal value As String)
            If Me.m_FontName <> value Then
                Me.m_FontName = value
                If bLoaded Then
                    ComboBox1.Visible = False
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
            Return Me.m_FontSize
        End Get
        Set(ByVal value As Integer)
            If Me.m_FontSize <> value Then
                Me.m_FontSize = value
                If bLoaded Then
                    ComboBox1.Visible = False
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Switches which Enter handler applies: KeyDown when this is True, KeyPress when it is False.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return Me.m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If Me.m_AutoComplete <> value Then
                Me.m_AutoComplete = value
                If bLoaded Then
                    ComboBox1.Visible = False
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object; the same address is given to both web-service clients.
    ''' </summary>
    Public Property Url() As Object
        Get
            Return Me.m_URL
        End Get
        Set(ByVal value As Object)
            If Me.m_URL <> value Then
                Me.m_URL = value
                ws.Url = m_URL
                If load_ws IsNot Nothing Then
                    load_ws.Url = m_URL
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sent as the first argument of every ReturnValueAsync call.
    ''' </summary>
    Public Property KeyAuth() As Object
        Get
            Return Me.m_KeyAuth
        End Get
        Set(ByVal value As Object)
            Me.m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' The up, down and no-change colours all go through SetFontColor, which recolours columns 1 to
    ''' 4 of every filled row.
    ''' </summary>
    Public Property UpColor() As System.Drawing.Color
        Get
            Return Me.m_ColorUp
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_ColorUp <> value Then
                Me.m_ColorUp = value
                If bLoaded Then
                    ComboBox1.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return Me.m_ColorDown
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_ColorDown <> value Then
                Me.m_ColorDown = value
                If bLoaded Then
                    ComboBox1.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return Me.m_ColorNoChg
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Me.m_ColorNoChg <> value Then
                Me.m_ColorNoChg = value
                If bLoaded Then
                    ComboBox1.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property
#End Region

#Region "Sub Procedure"
    Dim oMsg As New TorneRel.Libraries.BroadcastMsg.Message()
    Dim bDisplayVolume As Boolean
    Dim m_VolumeColor As System.Drawing.Color
    ''' <summary>
    ''' Recolours only column 2 of the data rows, together with the grid and canvas backgrounds.
    ''' </summary>
    Private Sub SetBgcolor()

        oGridList.BackColor = Me.m_BgColor
        PictureBox1.BackColor = m_BgColor
        Dim i As Byte
        ' Rows 2 to oGridList.Rows are the data rows; row 1 is the header.
        For i = 2 To oGridList.Rows
            RefreshBgColor(i, 2, Me.BgColor)
        Next
    End Sub

    ''' <summary>
    ''' Keeps the editor's font the same as the grid's, so the text does not shift when the editor
    ''' appears over a cell.
    ''' </summary>
    Private Sub SetFontSize()

        oGridList.FontSize = Me.m_FontSize
        Me.ComboBox1.Font = New System.Drawing.Font(Me.m_FontName, Me.m_FontSize)

    End Sub

    Private Sub SetGridColor()

        oGridList.ColumnBorder = True
        oGridList.ColumnBorderColor = Me.m_GridColor
        oGridList.Border = True
        oGridList.BorderColor = Me.m_GridColor

    End Sub
    Private Sub SetFontName()

        oGridList.FontName = Me.m_FontName
        ComboBox1.Font = New System.Drawing.Font(Me.m_FontName, CSng(Me.m_FontSize))

    End Sub
    ''' <summary>
    ''' Columns 5 and 6, plus column 8 when volume is shown, use the value colour.
    ''' </summary>
    Private Sub SetValueColor()
        Dim i As Integer
        For i = 2 To oGridList.Rows
            RefreshFontColor(i, 5, Me.m_ValueColor)
            RefreshFontColor(i, 6, Me.m_ValueColor)
            If DisplayVolume Then
                RefreshFontColor(i, 8, Me.m_ValueColor)

            End If

        Next
    End Sub
    ''' <summary>
    ''' Column 7 uses the volume colour, and only when volume is shown.
    ''' </summary>
    Private Sub SetVolumeColor()
        Dim i As Integer
        For i = 2 To oGridList.Rows
            If DisplayVolume Then
                RefreshFontColor(i, 7, Me.m_VolumeColor)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Measures each sample string in the current font and keeps the rounded width as that column's
    ''' minimum. It needs gDC, so GetDC must run first.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim Fnt As New System.Drawing.Font(Me.m_FontName, Me.m_FontSize)
            Dim SizS As SizeF
            For j As Byte = 1 To 6
                SizS = gDC.MeasureString(arrTextColumn(j - 1), Fnt)
                Me.arrMinWidthColumn(j - 1) = Math.Round(SizS.Width)

            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With AutoComplete on, suggestions come from the ComboBox's AutoCompleteCustomSource; with it
    ''' off, the box is a plain text field.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                Me.ComboBox1.DropDownStyle = ComboBoxStyle.DropDown
                Me.ComboBox1.AutoCompleteMode = AutoCompleteMode.Suggest

            Else
                Me.ComboBox1.DropDownStyle = ComboBoxStyle.Simple
                Me.ComboBox1.AutoCompleteMode = AutoCompleteMode.None
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters: GetDC comes before any measuring, and the sample strings are set before
    ''' SetMinColumnWidth. The columns and rows must exist before colours and widths are applied to
    ''' them, and widths are resized only after the minimums are known.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                ' Runs only once; any later call does nothing because bLoaded is already True.
                GetDC()
                SetArrayColWidth()
                DrawHeadTable()
                DrawRows()
                SetFontName()
                SetGridColor()
                SetBgcolor()
                SetFontSize()

                SetMinColumnWidth()
                initialAutoComplete()
                ResizePictureBox()
                ' Starts the bulk load only if at least one slot holds text; a list made only of
                ' separators such as ";;" is skipped.
                If SymbolList() <> "" AndAlso SymbolList().Replace(";", "") <> "" Then
                    RunSymbollist()
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Page Load ", ex.Message)
        Finally
            ' Runs in Finally, so even a failed build marks the control as loaded and lets the
            ' property setters start repainting.
            PictureBox1.Refresh()
            bLoaded = True
        End Try
    End Sub

    ''' <summary>
    ''' The strings are only used for measuring; their digit patterns stand for the widest values
    ''' each column is expected to show.
    ''' </summary>
    Private Sub SetArrayColWidth()
        Try
            arrTextColumn(0) = "XXSector"
            arrTextColumn(1) = "0,000.00"
            arrTextColumn(2) = "00.00"
            arrTextColumn(3) = "00.00"
            arrTextColumn(4) = "00.00"
            arrTextColumn(5) = "00.00"
            arrTextColumn(6) = "000,000.00"
            arrTextColumn(7) = "000,000.00"

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrayColWidth ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Column 1 is added as NoSort and every other column as NoCheck; sorting, swapping, resizing
    ''' and row selection are turned off.
    ''' </summary>
    Private Sub DrawHeadTable()
        Try
            Dim i, F, J As Byte
            oGridList.LeftPos = 0
            ' Eight columns from arrColName, or six when volume is hidden, which drops AccVol and
            ' AccVal.
            J = arrColName.Length - 1
            If Not DisplayVolume Then
                J -= 2
            End If
            For i = 1 To J
                If DisplayVolume Then
                    oGridList.AddColumn(arrColName(i), arrColWidthFull(i))
                Else
                    oGridList.AddColumn(arrColName(i), arrColWidthNormal(i))
                End If
                If DisplayVolume Then
                    If i = 1 Then
                        oGridList.InitialEditColumn(arrColName(i), arrColWidthFull(i), StockGridList.TypeColumnSort.NoSort)
                    Else
                        oGridList.InitialEditColumn(arrColName(i), arrColWidthFull(i), StockGridList.TypeColumnSort.NoCheck)
                    End If
                Else
                    If i = 1 Then
                        oGridList.InitialEditColumn(arrColName(i), arrColWidthNormal(i), StockGridList.TypeColumnSort.NoSort)
                    Else
                        oGridList.InitialEditColumn(arrColName(i), arrColWidthNormal(i), StockGridList.TypeColumnSort.NoCheck)
                    End If

                End If

            Next
            oGridList.PictureBox = Me.PictureBox1
            ' Data rows start at grid row 2, below the header.
            oGridList.StepFirstRow = 2
            oGridList.CanSelectionRow = False
            oGridList.CanSwapColumn = False
            oGridList.CanResizeColumn = False
            oGridList.ColumnHeaderVisible = True
            oGridList.AutoScrollBar = True

            If DisplayAllSectors Then
                oGridList.CanSortByColumn = False

                oGridList.ColumnBorder3D = System.Windows.Forms.Border3DStyle.Adjust
            Else
                oGridList.CanSortByColumn = False

                oGridList.ColumnBorder3D = System.Windows.Forms.Border3DStyle.Adjust

            End If
            ' Styles row 1 as the header: centred, bold, and in the header colours.
            For F = 1 To oGridList.Cols
                oGridList.TextAlignMatrix(1, F) = StockGridList.TextAlign.CentreMiddle
                oGridList.FontBoldMatrix(1, F) = True
                oGridList.ForeColorMatrix(1, F) = m_FontHeaderColor
                oGridList.BackColorMatrix(1, F) = m_HeaderBgColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Creates m_Row data rows, from row 2 to m_Row + 1, with names aligned left and numbers
    ''' aligned right.
    ''' </summary>
    Private Sub DrawRows()
        Try
            Dim i, F As Byte
            For i = 2 To m_Row + 1
                oGridList.AddItem("")
                oGridList.TextAlignMatrix(i, 1) = StockGridList.TextAlign.LeftMiddle
                For F = 2 To oGridList.Cols
                    oGridList.TextAlignMatrix(i, F) = StockGridList.TextAlign.RightMiddle
                    ' Columns 7 and 8 show whole numbers; the other numeric columns show two
                    ' decimals.
                    If F <> 7 AndAlso F <> 8 Then
                        oGridList.FormatStringMatrix(i, F) = "#,##0.00"
                    Else
                        oGridList.FormatStringMatrix(i, F) = "#,##0"
                    End If
                Next

                ' The index and change columns are underlined; gridlist_MouseOver also gives them
                ' a hand cursor.
                oGridList.TextUnderlineMatrix(i, 2) = True
                oGridList.TextUnderlineMatrix(i, 3) = True

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawRows ", ex.Message)
        End Try
    End Sub

    Private Sub SetHeaderBgColor()
        Dim i As Byte
        For i = 1 To oGridList.Cols
            RefreshBgColor(1, i, Me.m_HeaderBgColor)
        Next
    End Sub

    Private Sub SetFontHeaderColor()
        Dim i As Byte
        For i = 1 To oGridList.Cols
            RefreshFontColor(1, i, Me.m_FontHeaderColor)
        Next
    End Sub
    ''' <summary>
    ''' Requests the whole SymbolList in one call through load_ws; FlagGetWS blocks other requests
    ''' until load_ws_ReturnValueCompleted runs.
    ''' </summary>
    Private Sub RunSymbollist()
        Try
            FlagGetWS = False
            RaiseEvent StartGetWS("", "")
            load_ws.ReturnValueAsync(m_KeyAuth, "017", SymbolList())
            RaiseEvent EnableLoading()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RunSymbollist ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' With no argument, the symbol is taken from the editor text; a drop passes it in. It does
    ''' nothing when the symbol is unknown or already shown in some row, and otherwise starts an
    ''' asynchronous ws request for intCurRow.
    ''' </summary>
    Private Sub GetWebService(Optional ByVal strSymbol As String = "")
        Try

            Dim i As Byte
            If strSymbol = "" Then
                ' An empty editor on Enter blanks the current row and stores an empty Sector under
                ' that row, so DataIn no longer updates it.
                If ComboBox1.Text.ToUpper() = "" Then
                    For i = 1 To oGridList.Cols
                        RefreshTextMatrix(intCurRow, i, "")
                    Next
                    ComboBox1.Visible = False
                    Dim tempSector As New Sector
                    dictSector(intCurRow) = tempSector
                    Exit Sub
                Else
                    ' The upper-cased text must appear in the ComboBox's AutoCompleteCustomSource;
                    ' any other text is dropped without a request.
                    If ComboBox1.AutoCompleteCustomSource.Contains(ComboBox1.Text.ToUpper()) = False Then
                        ComboBox1.Visible = False
                        Exit Sub
                    Else

                        ' A symbol already shown in another row is rejected, and CheckStepAgian
                        ' steps the cursor back so the next space bar returns to this row.
                        For i = 2 To oGridList.Rows
                            If oGridList.TextMatrix(i, 1) = ComboBox1.Text.ToUpper Then
                                ComboBox1.Visible = False
                                CheckStepAgian()
                                Exit Sub
                            End If
                        Next
                        strSymbol = ComboBox1.Text.ToUpper
                    End If
                End If
            Else
                ' A drop is checked the same way, and a rejected drop also clears strDragSymbol so
                ' it is not tried again.
                If ComboBox.AutoCompleteCustomSource.Contains(strSymbol) = False Then
                    strDragSymbol = ""
                    strSymbol = ""
                    Exit Sub
                Else
                    For i = 2 To oGridList.Rows
                        If oGridList.TextMatrix(i, 1) = strSymbol Then
                            strDragSymbol = ""
                            strSymbol = ""
                            Exit Sub
                        End If
                    Next

                End If
            End If

            ' Only one request may be in flight; while FlagGetWS is False, the symbol is dropped.
            If FlagGetWS AndAlso strSymbol <> "" Then
                FlagGetWS = False
                RaiseEvent StartGetWS(strSymbol.ToUpper, "")
                ws.ReturnValueAsync(m_KeyAuth, "017", strSymbol)
                RaiseEvent EnableLoading()

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
        Finally
            ' Clears MaxDate so that the next response sets it again from its field 8.
            MaxDate = ""
        End Try
    End Sub


    ''' <summary>
    ''' Colours columns 1 to 4 of each filled row by the sign of the change in column 3.
    ''' </summary>
    Private Sub SetFontColor()
        Try

            Dim i, J As Byte
            For i = 2 To oGridList.Rows
                If Not oGridList.TextMatrix(i, 1) = "" Then
                    For J = 1 To 4
                        RefreshFontColor(i, J, GetCompareColor(0.0, oGridList.TextMatrix(i, 3)))
                    Next
                End If
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For example, with CompareValue 0.0, an input of 8 gives the up colour, -3 gives the down
    ''' colour and 0 gives the no-change colour.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As System.Drawing.Color
        Try
            If InputValue > CompareValue Then
                Return Me.m_ColorUp
            ElseIf InputValue < CompareValue Then
                Return Me.m_ColorDown
            Else
                Return Me.m_ColorNoChg
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetCompareColor ", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Redraws one cell only when its text actually changes, and gets a fresh Graphics first. Any
    ''' error is swallowed, so a bad row or column leaves the grid unchanged.
    ''' </summary>
    Private Sub RefreshTextMatrix(ByVal R As Integer, ByVal C As Integer, ByVal Value As String)
        Try
            If oGridList.TextMatrix(R, C) <> Value Then
                GetDC()
                oGridList.TextMatrix(R, C) = Value
                oGridList.DrawCell(R, C, gDC)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same change check and single-cell redraw as RefreshTextMatrix, for the background colour.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal R As Integer, ByVal C As Integer, ByVal Color As System.Drawing.Color)
        Try
            If oGridList.BackColorMatrix(R, C) <> Color Then
                GetDC()
                oGridList.BackColorMatrix(R, C) = Color
                oGridList.DrawCell(R, C, gDC)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same change check and single-cell redraw, for the text colour.
    ''' </summary>
    Private Sub RefreshFontColor(ByVal R As Integer, ByVal C As Integer, ByVal Color As System.Drawing.Color)
        Try
            If oGridList.ForeColorMatrix(R, C) <> Color Then
                GetDC()
                oGridList.ForeColorMatrix(R, C) = Color
                oGridList.DrawCell(R, C, gDC)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Empty text always gives False; otherwise the result is True only when the text is in the
    ''' ComboBox's AutoCompleteCustomSource.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        Try

            If text <> "" Then
                If ComboBox1.AutoCompleteCustomSource.Contains(text) Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckInAutoComplete ", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when strSector matches one entry of SymbolList exactly; otherwise the function
    ''' ends without a return and gives the default False.
    ''' </summary>
    Private Function CheckIsInSector(ByVal strSector As String) As Boolean
        Try
            If SymbolList().Replace(";", "") <> "" Then
                Dim Value() As String = Split(SymbolList(), ";")
                Dim i As Integer
                For i = 0 To Value.Length - 1
                    If Value(i) = strSector Then
                        Return True
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckIsInSector ", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns the first data row whose trimmed column-1 text equals the trimmed sector as a
    ''' string, such as "4", or "" when no row matches.
    ''' </summary>
    Private Function GetSectorRow(ByVal strSector As String) As String
        Dim strRow As String = ""
        Try
            Dim i As Byte
            For i = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" AndAlso Trim(oGridList.TextMatrix(i, 1)) = (strSector.Trim) Then
                    strRow = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return strRow
    End Function
    ''' <summary>
    ''' Returns "" when dictSectors is empty or has no entry for strSector, so SIV records for that
    ''' sector are skipped.
    ''' </summary>
    Private Function GetSectorId(ByVal strSector As String) As String
        Dim strId As String = ""
        Try
            If dictSectors.Count <> 0 Then
                If dictSectors.ContainsKey(strSector) Then
                    strId = dictSectors.Item(strSector)
                End If
            End If
        Catch ex As Exception
        End Try
        Return strId
    End Function
    ''' <summary>
    ''' Takes broadcast text and updates only sectors already in dictSector. SI messages change the
    ''' index, change and percentage change; SIV messages change volume and value. Broadcasts are
    ''' dropped while a request is in flight, so they cannot be overwritten by an older response.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            If text <> "" Then
                ' Broadcasts are skipped while a request is outstanding or while doAction is
                ' False.
                If Not FlagGetWS Then
                    Exit Sub
                Else
                    If Not doAction Then Exit Sub
                End If

                oMsg.DataInMsg(text)
                Select Case oMsg.MsgType.ToString.ToUpper
                    Case "SI"
                        ' Each Sector holds the index number used to pull its value out of the SI
                        ' message.
                        For Each oSector As Sector In dictSector.Values
                            If oSector.IndexNo <> Nothing Then
                                Dim i As Integer
                                For i = 2 To oGridList.Rows
                                    If Not oGridList.TextMatrix(i, 1) = "" AndAlso oGridList.TextMatrix(i, 1) = oSector.a Then
                                        Dim strIndexNo As Double = oSector.IndexNo
                                        ' The sector's IndexNo is cast to the SET_SI enumeration
                                        ' to choose which field of the message to read.
                                        Dim strNewValue As String = oMsg.GetValue(CType(strIndexNo, TorneRel.Libraries.BroadcastMsg.Message.SET_SI))

                                        ' Blank, non-numeric or zero values are ignored, so a
                                        ' missing field does not wipe the row.
                                        If strNewValue <> "" AndAlso IsNumeric(strNewValue) AndAlso CDbl(strNewValue) <> 0 Then
                                            Dim NewIndex As Double = strNewValue
                                            Dim _change As Double = NewIndex - oSector.Prev
                                            ' The change is measured from Prev; for example, Prev
                                            ' 800 and new 808 give a change of 8 and a percentage
                                            ' change of 1.0.
                                            Dim _pChange As Double = (_change * 100) / oSector.Prev
                                            Dim OldIndex As Double
                                            ' The index shown before the update is kept so a flash
                                            ' happens only when the value actually moves.
                                            If IsNumeric(oGridList.TextMatrix(i, 2)) Then
                                                OldIndex = oGridList.TextMatrix(i, 2)
                                            End If
                                            oSector.Index = NewIndex
                                            oSector.Chg = _change
                                            oSector.PChg = _pChange

                                            RefreshTextMatrix(i, 2, NewIndex)
                                            RefreshTextMatrix(i, 3, _change)
                                            RefreshTextMatrix(i, 4, _pChange)
                                            RefreshFontColor(i, 1, Me.GetCompareColor(0.0, _change))
                                            RefreshFontColor(i, 2, Me.GetCompareColor(0.0, _change))
                                            RefreshFontColor(i, 3, Me.GetCompareColor(0.0, _change))
                                            RefreshFontColor(i, 4, Me.GetCompareColor(0.0, _pChange))
                                            If Flash AndAlso OldIndex <> NewIndex Then
                                                oGridList.FlashActive(i, 2)
                                            End If
                                        End If

                                    End If
                                Next
                            End If

                        Next
                    ' SIV updates are applied only when the volume columns exist and at least one
                    ' symbol is listed.
                    Case "SIV"
                        If Me.DisplayVolume Then
                            Dim strSector As String = ""
                            Dim strSectorRow As String = ""
                            Try

                                If SymbolList <> "" AndAlso SymbolList.Trim().Replace(";", "") <> "" Then
                                    Dim strAll As String = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_SIV.All)
                                    If strAll <> "" Then
                                        ' Records are separated by ':' and fields by '#': an
                                        ' identifier, then volume, then value. For example,
                                        ' "12#1500#3200" gives identifier 12, volume 1500 and
                                        ' value 3200.
                                        Dim _arr() As String = Split(strAll, ":")
                                        Dim i As Integer
                                        For i = 0 To _arr.Length - 1
                                            If _arr(i).Trim <> "" Then
                                                Dim _arr2() As String = Split(_arr(i), "#")
                                                For Each oSector As Sector In dictSector.Values
                                                    strSector = GetSectorId(oSector.a)
                                                    strSectorRow = GetSectorRow(oSector.a)
                                                    ' A record is applied to each sector whose
                                                    ' identifier in dictSectors matches its first field.
                                                    If strSector <> "" AndAlso _arr2(0) = strSector Then
                                                        If strSectorRow <> "" Then

                                                            ' The row number comes back from GetSectorRow as a
                                                            ' string and is converted back to a row index here.
                                                            Dim irow As Byte = CByte(strSectorRow)
                                                            oSector.Vol = CDbl(_arr2(1))
                                                            oSector.Val = CDbl(_arr2(2))
                                                            RefreshFontColor(irow, 7, VolumeColor)
                                                            RefreshFontColor(irow, 8, ValueColor)
                                                            RefreshTextMatrix(irow, 7, CStr(oSector.Vol))
                                                            RefreshTextMatrix(irow, 8, CStr(oSector.Val))
                                                        End If
                                                    End If
                                                    ' Cleared so that the next sector is not matched
                                                    ' against values left over from this one.
                                                    strSector = ""
                                                    strSectorRow = ""
                                                Next
                                            End If
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                                RaiseEvent SendErrorMsg("Sub DataInv SIV", ex.Message)
                            End Try

                        End If

                End Select

            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub
#End Region

#Region "New"
    ''' <summary>
    ''' The grid object is created here, so the property setters that use oGridList can run before
    ''' LoadControl.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
            oGridList = New StockGridList
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New ", ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Does nothing when column 1 is already empty. Otherwise it blanks every cell, empties the
    ''' list slot (grid row r is slot r - 2) and reports the empty slot through ItemChange.
    ''' </summary>
    Private Sub ClearData(ByVal Row As Integer)
        Try
            If oGridList.TextMatrix(Row, 1) <> "" Then
                Dim i As Byte
                For i = 1 To oGridList.Cols
                    RefreshTextMatrix(Row, i, "")
                Next

                Me.SymbolList(Row - 1) = ""

                FlagMouseWheel = False
                ComboBox1.Visible = False

                RaiseEvent ItemChange(0.0, "", Row - 2)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("ClearData ", ex.Message)
        End Try
    End Sub

    Private Sub wcSectorIndex_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Clicks on the editor or the canvas raise Activated so the host can tell which control is in
    ''' use.
    ''' </summary>
    Private Sub ComboBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Click
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Opening the list resets the wheel flag, so a pick made from the list counts as a real
    ''' selection.
    ''' </summary>
    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        Me.FlagMouseWheel = False
    End Sub

    ''' <summary>
    ''' Handles Enter when AutoComplete is on; KeyPress handles it when AutoComplete is off, so each
    ''' Enter is dealt with once.
    ''' </summary>
    Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
        Try


            If e.KeyCode = Keys.Enter Then
                ' FlagKeyDown is True when SelectedValueChanged has already acted on this pick.
                If Me.m_AutoComplete AndAlso Not FlagKeyDown Then
                    Dim Text As String = ComboBox1.Text.ToUpper
                    ComboBox1.Visible = False

                    If Text <> "" Then
                        Text = ComboBox1.Text.ToUpper
                    Else
                        ClearData(intCurRow)
                    End If
                    ' Unknown or empty text steps the cursor back instead of loading anything.
                    If Not CheckInAutoComplete(Text) Then
                        CheckStepAgian()
                    Else
                        GetWebService()
                    End If

                End If


            End If
            ' Reset after every key, so only the key right after a list pick is skipped.
            FlagKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox1_KeyDown ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Undoes one OnSpaceBar step, so pressing the space bar again reopens the same row. For
    ''' example, row 3 becomes 2, and the next OnSpaceBar moves back to 3. Row 2 wraps to
    ''' oGridList.Rows.
    ''' </summary>
    Private Sub CheckStepAgian()

        Try
            intCurRow -= 1
            If intCurRow <= 1 Then
                intCurRow = oGridList.Rows
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CheckStepAgian ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicks on a filled data row raise DoubleClickColumn; the header row and empty rows
    ''' are ignored.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        If FlagGetWS Then
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Dim Row, Col As Byte
                Row = oGridList.RowSel
                Col = oGridList.ColSel
                If Row <> 1 AndAlso Row > 1 Then
                    Dim symbol As String = Trim(oGridList.TextMatrix(Row, 1))
                    If symbol <> "" Then
                        RaiseEvent DoubleClickColumn(symbol, Row, Col)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Hit-tests the click. A right click asks the host to open the row's symbol, and a left click
    ''' on a filled column-1 cell starts a drag with that symbol and its colour.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        Try
            Dim Row, Col As Byte

            RaiseEvent Activated()
            If FlagGetWS AndAlso Not oGridList Is Nothing Then
                If oGridList.OnMouseDown(e.X, e.Y) Then
                    Row = oGridList.RowSel
                    Col = oGridList.ColSel
                    ' A right click on the header raises OpenWith with an empty symbol.
                    If e.Button = MouseButtons.Right Then
                        If Row > 1 AndAlso Not oGridList Is Nothing Then
                            RaiseEvent OpenWith(oGridList.TextMatrix(Row, 1))

                        Else
                            RaiseEvent OpenWith("")
                        End If
                    End If
                    ' Cells whose text is "Enter" are excluded from dragging.
                    If Row > 1 AndAlso Col = 1 AndAlso e.Button = MouseButtons.Left AndAlso Not oGridList.TextMatrix(Row, Col) = "" AndAlso oGridList.TextMatrix(Row, Col) <> "Enter" Then
                        RaiseEvent Drag(oGridList.TextMatrix(Row, Col).Trim, oGridList.ForeColorMatrix(Row, Col))
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the editor down one row and opens it over column 1, wrapping from past the last row
    ''' back to row 2. It is blocked while a request is in flight or when all sectors are shown.
    ''' </summary>
    Public Sub OnSpaceBar()
        Try
            If Not FlagGetWS OrElse bDisplayAllSectors Then
                Exit Sub
            End If

            ' Positions outside the data rows, including the header, restart at row 2.
            If intCurRow > m_Row OrElse intCurRow <= 1 Then
                intCurRow = 2
            Else
                intCurRow += 1
            End If
            Dim dblLeft As Double
            Dim dblTop As Double
            Dim strText As String = oGridList.TextMatrix(intCurRow, 1)
            If strText = "" Then
                ComboBox1.Text = ""
            Else
                ComboBox1.Text = strText.ToUpper()
            End If
            ' The editor is placed and sized over the cell so it looks like an in-place edit.
            dblLeft = oGridList.GetCellLeft(intCurRow, 1)
            dblTop = oGridList.GetCellTop(intCurRow, 1)
            ComboBox1.Left = dblLeft
            ComboBox1.Top = dblTop

            ComboBox1.Width = oGridList.ColumnWidth(1)
            ComboBox1.Height = oGridList.RowHeight
            ComboBox1.Visible = True
            ComboBox1.Focus()


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpaceBar ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Hiding the editor also disables it, through ComboBox1_VisibleChanged.
    ''' </summary>
    Public Sub OnEsc()
        ComboBox1.Visible = False

    End Sub
    ''' <summary>
    ''' A left click on a column-1 data cell opens the editor over that cell. Any other click hides
    ''' the editor, but intCurRow still moves to the clicked row.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp

        Try

            If oGridList.OnMouseDown(e.X, e.Y) AndAlso FlagGetWS AndAlso Not bDisplayAllSectors Then

                Dim Row, Col As Byte
                Row = oGridList.RowSel
                Col = oGridList.ColSel
                intCurRow = Row


                ' Row must be within the m_Row data rows, from 2 to m_Row + 1.
                If e.Button = MouseButtons.Left AndAlso Col = 1 AndAlso Row > 1 AndAlso Row <= Me.m_Row + 1 Then
                    Dim dblLeft As Double
                    Dim dblTop As Double
                    Dim strText As String = oGridList.TextMatrix(Row, Col)
                    If strText = "" Then
                        ComboBox1.Text = ""
                    Else
                        ComboBox1.Text = strText.ToUpper
                        ' Selects the existing text so typing replaces it.
                        ComboBox1.SelectionLength = Len(ComboBox1.Text)
                    End If
                    dblLeft = oGridList.GetCellLeft(Row, Col)
                    dblTop = oGridList.GetCellTop(Row, Col)
                    ComboBox1.Left = dblLeft
                    ComboBox1.Top = dblTop

                    ComboBox1.Width = oGridList.ColumnWidth(Col)
                    ComboBox1.Height = oGridList.RowHeight
                    ComboBox1.Visible = True
                    ComboBox1.Focus()
                    ' Cleared so the first Enter in the newly opened editor is not skipped.
                    FlagKeyDown = False

                Else
                    ComboBox1.Visible = False
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseUp ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handles Enter only when AutoComplete is off; the steps are the same as in ComboBox1_KeyDown.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        Try


            If Asc(e.KeyChar) = Keys.Enter Then
                If Not m_AutoComplete Then
                    Dim Text As String = ComboBox1.Text.ToUpper
                    ComboBox1.Visible = False
                    If Text <> "" Then
                        Text = ComboBox1.Text.ToUpper
                    Else
                        ClearData(intCurRow)

                    End If
                    If Not CheckInAutoComplete(Text) Then
                        CheckStepAgian()
                    Else
                        GetWebService()
                    End If


                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox1_KeyPress ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the shared Graphics with a new one for the current PictureBox handle, and disposes
    ''' the old one first so it does not leak.
    ''' </summary>
    Private Sub GetDC()
        If gDC IsNot Nothing Then
            gDC.Dispose()
        End If
        gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
    End Sub

    ''' <summary>
    ''' A wheel turn over a closed ComboBox changes its selection; the flag set here makes
    ''' SelectedValueChanged ignore that change.
    ''' </summary>
    Private Sub ComboBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox1.MouseWheel
        Try
            If ComboBox1.DroppedDown AndAlso ComboBox1.Visible Then
                Me.FlagMouseWheel = False
            Else
                Me.FlagMouseWheel = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox1_MouseWheel ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A pick from the suggestion list loads at once, as long as it differs from the row's current
    ''' text and did not come from the wheel. FlagKeyDown then stops the Enter that follows from
    ''' loading again.
    ''' </summary>
    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        Try
            If Not oGridList.TextMatrix(intCurRow, 1) = ComboBox1.Text AndAlso m_AutoComplete AndAlso Not FlagMouseWheel AndAlso ComboBox1.Visible Then
                Me.FlagKeyDown = True
                Dim text As String = ComboBox1.Text.ToUpper
                ComboBox1.Visible = False
                If CheckInAutoComplete(text) Then
                    GetWebService()
                Else
                    CheckStepAgian()
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox1_SelectedValueChanged ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the pending dropped symbol into Row when that row is a data row; a drop outside the
    ''' grid, or onto the header, cancels it.
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer, ByVal Col As Integer)
        Try
            If FlagGetWS Then
                If Row > 1 AndAlso strDragSymbol <> "" Then
                    intCurRow = Row
                End If
                If Row <= 1 OrElse Row > oGridList.Rows Then
                    strDragSymbol = ""
                    Exit Sub
                End If
                If strDragSymbol = "" Then Exit Sub
                If Not CheckInAutoComplete(strDragSymbol) Then
                    CheckStepAgian()
                Else
                    GetWebService(strDragSymbol)
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWsFromDragSymbol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each column gets its percentage of the PictureBox width, but never less than its measured
    ''' minimum. For example, a width of 500 with 15% gives 75, which becomes 80 if "XXSector"
    ''' measures 80.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try
            Dim i As Byte
            Dim iWidth As Double


            For i = 1 To oGridList.Cols
                If Me.DisplayVolume Then
                    iWidth = Math.Round((arrColWidthFull(i) * PictureBox1.Width) / 100.0)
                Else
                    iWidth = Math.Round((arrColWidthNormal(i) * PictureBox1.Width) / 100.0)

                End If
                If iWidth < arrMinWidthColumn(i - 1) Then
                    iWidth = arrMinWidthColumn(i - 1)
                End If
                oGridList.ColumnWidth(i) = iWidth
            Next


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox ", ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Hides the editor because it would no longer line up with its cell, then refits the columns.
    ''' GetDC is called again because a resize can invalidate the old Graphics.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            If bLoaded Then
                ComboBox1.Visible = False

                ResizePictureBox()

                GetDC()
                PictureBox1.Refresh()
            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Resize ", ex.Message)
        End Try
    End Sub

#Region "ws ReturnValueCompleted"
    ''' <summary>
    ''' Parses one semicolon-separated record into a new Sector and writes it into intCurRow. Fields
    ''' 0 to 5 are required and fields 6 to 10 are optional; an empty response, or one that contains
    ''' the word "exception" in any case, changes nothing.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim value() As String
        Dim _sector As New Sector
        Try
            Dim retValue As String = e.Result
            If retValue.Trim <> "" AndAlso InStr(retValue.ToLower, "exception") <= 0 Then
                value = retValue.Split(";")
                _sector.a = value(0)
                _sector.Index = value(1)
                _sector.Chg = value(2)
                _sector.PChg = value(3)
                _sector.Prev = value(4)
                _sector.IndexNo = value(5)
                ' Fields after the first six may be missing; an index error here keeps the values
                ' already read and still draws the row.
                Try
                    _sector.PE = value(6)
                    _sector.PBV = value(7)
                    If MaxDate = "" Then
                        MaxDate = value(8)
                    End If
                    If DisplayVolume Then
                        _sector.Vol = value(9)
                        _sector.Val = value(10)
                    End If
                Catch ex As Exception

                End Try


                ' Column 1 is underlined only when all sectors are shown.
                If Not bDisplayAllSectors Then
                    oGridList.TextUnderlineMatrix(intCurRow, 1) = False
                Else
                    oGridList.TextUnderlineMatrix(intCurRow, 1) = True
                End If
                RefreshTextMatrix(intCurRow, 1, _sector.a)
                RefreshTextMatrix(intCurRow, 2, _sector.Index)
                RefreshTextMatrix(intCurRow, 3, _sector.Chg)
                RefreshTextMatrix(intCurRow, 4, _sector.PChg)
                RefreshTextMatrix(intCurRow, 5, _sector.PE)
                RefreshTextMatrix(intCurRow, 6, _sector.PBV)
                If DisplayVolume Then
                    RefreshTextMatrix(intCurRow, 7, _sector.Vol)
                    RefreshTextMatrix(intCurRow, 8, _sector.Val)
                End If
                ' Name, index and change take their colour from the sign of the change; column 4
                ' takes it from the sign of the percentage change.
                RefreshFontColor(intCurRow, 1, Me.GetCompareColor(0.0, _sector.Chg))
                RefreshFontColor(intCurRow, 2, Me.GetCompareColor(0.0, _sector.Chg))
                RefreshFontColor(intCurRow, 3, Me.GetCompareColor(0.0, _sector.Chg))
                RefreshFontColor(intCurRow, 4, Me.GetCompareColor(0.0, _sector.PChg))
                RefreshFontColor(intCurRow, 5, m_ValueColor)
                RefreshFontColor(intCurRow, 6, m_ValueColor)
                If DisplayVolume Then
                    RefreshFontColor(intCurRow, 7, m_VolumeColor)
                    RefreshFontColor(intCurRow, 8, m_ValueColor)
                End If
                ' Records the shown symbol in list slot intCurRow - 2.
                Me.SymbolList(intCurRow - 1) = oGridList.TextMatrix(intCurRow, 1)
                ' DataIn finds the row later through this entry.
                dictSector(intCurRow) = _sector
                RaiseEvent ItemChange(0.0, _sector.a, intCurRow - 2)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message)
        Finally
            ' The Finally block always reopens requests and hides the editor, whether parsing
            ' worked or not.
            FlagGetWS = True
            FlagKeyDown = False
            ' Reports the editor text, which may differ from the symbol that was loaded.
            RaiseEvent LoadComplete(ComboBox1.Text, "")
            ComboBox1.Visible = False

            RaiseEvent DisableLoading()

        End Try
    End Sub
#End Region

#Region "load_ws ReturnValueCompleted"
    ''' <summary>
    ''' Bulk load: records are separated by '|' and filled in order, so record i goes to grid row i
    ''' + 2. Each record is parsed the same way as in ws_ReturnValueCompleted, and empty records are
    ''' skipped but still use up a row.
    ''' </summary>
    Private Sub load_ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        Dim arr(), value() As String
        Dim _sector As New Sector
        Dim i As Byte
        Try
            Dim result As String = e.Result
            If result <> "" Then
                arr = Split(result, "|")
                For i = 0 To arr.Length - 1
                    If arr(i) <> "" Then
                        _sector = New Sector
                        value = Split(arr(i), ";")
                        _sector.a = value(0)
                        _sector.Index = value(1)
                        _sector.Chg = value(2)
                        _sector.PChg = value(3)
                        _sector.Prev = value(4)
                        _sector.IndexNo = value(5)
                        Try
                            _sector.PE = value(6)
                            _sector.PBV = value(7)
                            If MaxDate = "" Then
                                MaxDate = value(8)
                            End If
                            If DisplayVolume Then
                                _sector.Vol = value(9)
                                _sector.Val = value(10)
                            End If
                        Catch ex As Exception

                        End Try

                        If Not bDisplayAllSectors Then
                            oGridList.TextUnderlineMatrix(i + 2, 1) = False
                        Else
                            oGridList.TextUnderlineMatrix(i + 2, 1) = True
                        End If
                        RefreshTextMatrix(i + 2, 1, _sector.a)
                        RefreshTextMatrix(i + 2, 2, _sector.Index)
                        RefreshTextMatrix(i + 2, 3, _sector.Chg)
                        RefreshTextMatrix(i + 2, 4, _sector.PChg)
                        RefreshTextMatrix(i + 2, 5, _sector.PE)
                        RefreshTextMatrix(i + 2, 6, _sector.PBV)
                        If DisplayVolume Then
                            RefreshTextMatrix(i + 2, 7, _sector.Vol)
                            RefreshTextMatrix(i + 2, 8, _sector.Val)
                        End If
                        RefreshFontColor(i + 2, 1, Me.GetCompareColor(0.0, _sector.Chg))
                        RefreshFontColor(i + 2, 2, Me.GetCompareColor(0.0, _sector.Chg))
                        RefreshFontColor(i + 2, 3, Me.GetCompareColor(0.0, _sector.Chg))
                        RefreshFontColor(i + 2, 4, Me.GetCompareColor(0.0, _sector.PChg))
                        RefreshFontColor(i + 2, 5, m_ValueColor)
                        RefreshFontColor(i + 2, 6, m_ValueColor)
                        If DisplayVolume Then
                            RefreshFontColor(i + 2, 7, m_VolumeColor)
                            RefreshFontColor(i + 2, 8, m_ValueColor)
                        End If
                        dictSector(i + 2) = _sector
                    End If
                Next

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub load_ws_ReturnValueCompleted ", ex.Message)
        Finally
            FlagGetWS = True
            RaiseEvent LoadComplete("", "")

            ' load_ws is disposed and set to Nothing after its one bulk load.
            load_ws.Dispose()
            load_ws = Nothing
            RaiseEvent DisableLoading()

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Resets the cursor over the cells that get the hand cursor, and tells the host to hide any
    ''' tooltip.
    ''' </summary>
    Private Sub gridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
        If Row <> 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
            If Col = 2 OrElse Col = 3 OrElse (bDisplayAllSectors AndAlso Col = 1) Then
                PictureBox1.Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles three things: it applies a pending drop to the row under the pointer, asks the host
    ''' to show non-numeric cell text, and sets a hand cursor over the index and change cells.
    ''' </summary>
    Private Sub gridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver


        ' A pending drop is used only over a data row and only for a symbol in the ComboBox's
        ' AutoCompleteCustomSource; otherwise it is cleared.
        If strDragSymbol <> "" AndAlso Row > 1 Then
            If CheckInAutoComplete(strDragSymbol) AndAlso Not dictSector.ContainsKey(strDragSymbol) Then
                intCurRow = CInt(Row)
                GetWsFromDragSymbol(Row, Col)
            Else
                strDragSymbol = ""
            End If
        Else
            strDragSymbol = ""
        End If
        ' Numbers are not passed on, so only names and headers produce MouseOverColumn.
        If Not oGridList Is Nothing AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
            RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
        End If
        If Row > 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
            If Col = 2 OrElse Col = 3 OrElse (bDisplayAllSectors AndAlso Col = 1) Then
                PictureBox1.Cursor = Cursors.Hand
            End If
        End If

    End Sub


    ''' <summary>
    ''' A hidden editor is also disabled so it cannot keep keyboard focus.
    ''' </summary>
    Private Sub ComboBox1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.VisibleChanged
        If Not ComboBox1.Visible Then
            ComboBox1.Enabled = False
        Else
            ComboBox1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Passes wheel turns on the control to the grid so it can scroll.
    ''' </summary>
    Private Sub wcSectorIndex_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If Not oGridList Is Nothing Then
            oGridList.OnMouseWheel(sender, e)
        End If

    End Sub
End Class
