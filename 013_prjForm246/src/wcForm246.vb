' Shows a five-column grid of records for one symbol, drawn by a StockGridList onto PictureBox1
' beneath a ComboBox where the symbol is typed or picked. Choosing a symbol found in the combo
' box's auto-complete source sets SymbolList, which calls InitLoadTemplate to send an asynchronous
' request through load_ws; load_ws_ReturnValueCompleted splits the reply into rows, fills and
' colours the grid, sorts it on the first column and re-enables the combo box. Appearance
' properties only store their values until LoadControl has run and set loaded; after that, each
' change is applied straight to the grid and repainted. Errors are not thrown out: every routine
' catches them and raises SendErrorMsg with its own name.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

Public Class wcForm246

#Region "Declare Variable"
    ''' <summary>
    ''' Grid that owns the columns, cell matrices, sorting and painting; created in New and bound to
    ''' PictureBox1 in DrawTable.
    ''' </summary>
    Private WithEvents oGridlist As StockGridList
    ''' <summary>
    ''' Service object used for the data request in InitLoadTemplate; its completion event fills the
    ''' grid.
    ''' </summary>
    Private WithEvents load_ws As New wsRef.Service
    ''' <summary>
    ''' Second service object that receives the same Url, proxy, timeout, keep-alive and version
    ''' settings as load_ws.
    ''' </summary>
    Private WithEvents ws As New wsRef.Service

    ''' <summary>
    ''' True while no request is pending. InitLoadTemplate clears it before sending and the
    ''' completion handler's Finally restores it, so while a reply is awaited a second load,
    ''' OpenWith and Drag are all blocked.
    ''' </summary>
    Private bGetWs As Boolean = True
    ''' <summary>
    ''' Set once LoadControl finishes, even if it failed; before that, property setters only store
    ''' values and LoadControl applies them.
    ''' </summary>
    Private loaded As Boolean
    ''' <summary>
    ''' Set when the wheel turns over the closed combo box, so the value change it causes does not
    ''' start a load in ComboBox1_SelectedValueChanged; Enter clears it.
    ''' </summary>
    Private FlagMouseWheel As Boolean
    ''' <summary>
    ''' Set when a selection change has already handled the symbol, so the Enter that follows is
    ''' ignored by ComboBox1_KeyDown, which then clears it again.
    ''' </summary>
    Private FlagKeyDown As Boolean
    ''' <summary>
    ''' Number of data rows now in the grid, 0 when only the No Data row is shown; the colour
    ''' setters loop over rows 1 to countRow.
    ''' </summary>
    Private countRow As Byte
    ''' <summary>
    ''' Minimum pixel width of grid columns 1 to 5, held at indexes 0 to 4, measured by
    ''' SetMinColumnWidth and used as a floor by ResizeGrid.
    ''' </summary>
    Private arrMinWidthColumn(4) As Long
    ''' <summary>
    ''' Sample text per column, at the same indexes, whose measured width becomes that column's
    ''' minimum.
    ''' </summary>
    Private arrTextColumn(4) As String
    ''' <summary>
    ''' Column widths as a percentage of PictureBox1 width. SizeCol1 is used for both the first and
    ''' fifth columns, so the shares add up to 15+28+18+24+15 = 100.
    ''' </summary>
    Const SizeCol1 As Integer = 15
    Const SizeCol2 As Integer = 28
    Const SizeCol3 As Integer = 18
    Const SizeCol4 As Integer = 24


#End Region
#Region "Event"

    ''' <summary>
    ''' Raised when the combo box is pressed while a symbol is loaded and no request is pending,
    ''' passing the symbol and NorMalColor.
    ''' </summary>
    Event Drag(strSymbol As String, Color As Color)
    Event Active()
    Event DoubleClickColumn(Symbol As String, Row As String, Column As String)
    ''' <summary>
    ''' The only error path: each routine catches its exception and raises this with a routine name
    ''' and the message.
    ''' </summary>
    Event SendErrorMsg(SubName As String, ErrorMsg As String)
    ''' <summary>
    ''' Raised right after a request is sent, with the symbol and the fixed type "SET". LoadComplete
    ''' follows once the reply has been handled, whether that succeeded or not.
    ''' </summary>
    Event StartGetWs(Symbol As String, TypeSymbol As String)
    Event LoadComplete(Symbol As String, TypeSymbol As String)
    ''' <summary>
    ''' Raised when the grid reports a hit on mouse down while no request is pending.
    ''' </summary>
    Event OpenWith(Symbol As String)
    ''' <summary>
    ''' Carries the trimmed text of a hovered cell that is neither empty nor numeric.
    ''' </summary>
    Event MouseOverColumn(strColumn As String)
    Event MouseLeaveColumn(bTooltimActive As Boolean)
#End Region

#Region "Properties"
    Private m_AutoComplete As Boolean = True
    Private m_SymbolList As String = ""
    Private m_SortColumn As String = ""
    Private m_SortOption As String = ""
    ''' <summary>
    ''' Passed as the first argument of each data request.
    ''' </summary>
    Private m_KeyAuth As String = "<KEY_AUTH>"
    Dim m_BgColor As Color = Color.Black
    Private m_NorMalColor As Color = Color.Yellow
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "TAHOMA"
    Private m_Url As String
    Dim m_GridColor As Color = Color.Yellow
    Private m_DateTimeColor As Color = Color.White
    Private m_ValueColor As Color = Color.Pink
    ''' <summary>
    ''' This field and the next have no initial value, so they hold the default Color until
    ''' assigned.
    ''' </summary>
    Private m_FontHeaderColor As Color
    Private m_HeaderBgColor As Color
    Private m_SortHeaderBgColor As Color = Color.Crimson
    ''' <summary>
    ''' Pattern shared by the appearance properties: an unchanged value is ignored, and a new one is
    ''' pushed to the grid and repainted only once loaded is True.
    ''' </summary>
    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If loaded Then
                    SetSortHeaderBgColor()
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
                If loaded Then
                    SetHeaderBgColor()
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
                If loaded Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If loaded Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If loaded Then
                    SetDateTimeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or replaces ComboBox1 itself, the control that the other methods read and write.
    ''' </summary>
    Public Property ComboBox() As ComboBox
        Get
            Return ComboBox1
        End Get
        Set(ByVal value As ComboBox)
            ComboBox1 = value
        End Set
    End Property
    ''' <summary>
    ''' Applies the same proxy to both service objects; there is no getter.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            load_ws.Proxy = CType(value, System.Net.IWebProxy)
            ws.Proxy = CType(value, System.Net.IWebProxy)
        End Set
    End Property

    ''' <summary>
    ''' This setter and the three after it each push one connection setting to both service objects,
    ''' skipping any that is Nothing.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If load_ws IsNot Nothing Then load_ws.Timeout = value
            If ws IsNot Nothing Then ws.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If load_ws IsNot Nothing Then load_ws.MyKeepAlive = value
            If ws IsNot Nothing Then ws.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If load_ws IsNot Nothing Then load_ws.SoapVersion = value
            If ws IsNot Nothing Then ws.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If load_ws IsNot Nothing Then load_ws.MyHttpVersion = value
            If ws IsNot Nothing Then ws.MyHttpVersion = value
        End Set
    End Property
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If value <> m_GridColor Then
                m_GridColor = value
                If loaded Then
                    SetBorderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Points both service objects at the same endpoint; an equal value is ignored.
    ''' </summary>
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal value As String)
            If m_Url <> value Then
                m_Url = value
                load_ws.Url = m_Url
                ws.Url = m_Url
            End If
        End Set
    End Property

    ''' <summary>
    ''' A font change alters text width, so minimum widths are measured again before the columns are
    ''' resized.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If value <> m_FontName Then
                m_FontName = value
                If loaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ResizeGrid()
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
            If value <> m_FontSize Then
                m_FontSize = value
                If loaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizeGrid()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NorMalColor() As Color
        Get
            Return m_NorMalColor
        End Get
        Set(ByVal value As Color)
            If value <> m_NorMalColor Then
                m_NorMalColor = value
                If loaded Then
                    SetNormalColor()
                    PictureBox1.Refresh()
                End If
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
                If loaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored without checks; its value goes to ReturnValueAsync unchanged.
    ''' </summary>
    Public Property KeyAuth As Object
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As Object)
            m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' A new symbol starts a load only when it appears in the combo box's auto-complete source and
    ''' the control is loaded. Setting the same value again does nothing, so a symbol is reloaded
    ''' only after the field has changed in between, for example to empty through the clear path in
    ''' the key handlers.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If value <> m_SymbolList Then
                m_SymbolList = value
                If CheckInAutoComplete(m_SymbolList) Then
                    If loaded Then
                        ' Keeps the combo box text in step when the symbol is set from outside.
                        ComboBox1.Text = m_SymbolList
                        InitLoadTemplate()
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored; InitLoadTemplate overwrites both sort fields before each request, so values set
    ''' here are not what is sent.
    ''' </summary>
    Public Property SortColumn() As String
        Get
            Return m_SortColumn
        End Get
        Set(ByVal value As String)
            If value <> m_SortColumn Then
                m_SortColumn = value
            End If
        End Set
    End Property
    Public Property SortOption() As String
        Get
            Return m_SortOption
        End Get
        Set(ByVal value As String)
            If value <> m_SortOption Then
                m_SortOption = value
            End If
        End Set
    End Property

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' Switches between a drop-down with suggestions and a plain text box, which also decides
    ''' whether Enter is handled in KeyDown or in KeyPress.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If value <> m_AutoComplete Then
                m_AutoComplete = value
                If loaded Then
                    initialAutoComplete()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region
#Region "SetProperty"
    Private Sub SetSortHeaderBgColor()
        Try
            oGridlist.SortColor = m_SortHeaderBgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortHeaderBgColor ", ex.Message)
        End Try
    End Sub
    Private Sub SetBorderColor()
        Try
            oGridlist.BorderColor = m_GridColor
            oGridlist.ColumnBorderColor = m_GridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetBorderColor", ex.Message)
        End Try
    End Sub
    Private Sub SetBgColor()
        Try
            Me.BackColor = m_BgColor
            oGridlist.BackColor = m_BgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetBgColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Colours column 1 of each data row; with no rows it colours the merged No Data cell with
    ''' NorMalColor instead.
    ''' </summary>
    Private Sub SetDateTimeColor()
        Try
            If countRow = 0 Then
                oGridlist.ForeColorMatrix(1, 1) = m_NorMalColor
            Else
                For i = 1 To countRow
                    oGridlist.ForeColorMatrix(i, 1) = m_DateTimeColor
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDateTimeColor", ex.Message)
        End Try
    End Sub


    Private Sub SetNormalColor()
        'Set column that not are date time or value to normal color
        Try
            If countRow = 0 Then
                oGridlist.ForeColorMatrix(1, 1) = m_NorMalColor
                'skipping interval of start & end column
            Else
                ' Columns 2 and 3 take NorMalColor; column 1 is left to SetDateTimeColor and
                ' columns 4 and 5 to SetValueColor.
                For i = 1 To countRow
                    oGridlist.ForeColorMatrix(i, 2) = m_NorMalColor
                    oGridlist.ForeColorMatrix(i, 3) = m_NorMalColor
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNormalColor", ex.Message)
        End Try
    End Sub

    Private Sub SetHeaderBgColor()
        Try
            With oGridlist
                ' Row 0 is the header row and columns are numbered 1 to 5.
                For i = 1 To 5
                    .BackColorMatrix(0, i) = m_HeaderBgColor
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetFontHeaderColor()
        Try
            'Set color header table
            For i = 1 To 5
                oGridlist.ForeColorMatrix(0, i) = m_FontHeaderColor
            Next
            ' The column-swap polygon uses the header font colour, as in DrawTable.
            oGridlist.PolygonColor = m_FontHeaderColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)
        End Try
    End Sub
    Private Sub SetValueColor()
        Try
            ' With countRow 0 the loop does not run, so the No Data cell keeps its colour.
            For i = 1 To countRow
                oGridlist.ForeColorMatrix(i, 4) = m_ValueColor
                oGridlist.ForeColorMatrix(i, 5) = m_ValueColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor", ex.Message)
        End Try
    End Sub

    Private Sub SetFontSize()
        Try
            ' The combo box font is built at size 10 from m_FontName; only the grid follows
            ' m_FontSize.
            Dim font As New Font(m_FontName, 10)
            ComboBox1.Font = font
            oGridlist.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontSize", ex.Message)
        End Try
    End Sub
    Private Sub SetFontName()
        Try
            Dim font As New Font(m_FontName, 10)
            ComboBox1.Font = font
            oGridlist.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontName", ex.Message)
        End Try
    End Sub
#End Region

#Region "User Method"
    ''' <summary>
    ''' Both key hooks only return focus to the combo box so a symbol can be typed.
    ''' </summary>
    Public Sub OnSpaceBar()
        Try
            ComboBox1.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub StartWebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub
    Public Sub OnESC()
        Try
            ComboBox1.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub StartWebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub
#End Region
#Region "Initial"
    ''' <summary>
    ''' Builds the five header columns with widths taken as a share of the current PictureBox1
    ''' width, sets each column's sort type (date, text or value), binds the grid to PictureBox1,
    ''' and adds one row whose first cell spans all five columns to show No Data.
    ''' </summary>
    Private Sub DrawTable()
        Dim headerName As String = ""
        Dim percent As Double = 0
        Try
            With oGridlist
                ' The loop counter is a Single but only takes the whole numbers 1 to 5; each value
                ' picks a header text and a width percentage.
                For i As Single = 1 To 5
                    If i = 1 Then
                        headerName = "วันที่"
                        percent = SizeCol1
                    ElseIf i = 2 Then
                        headerName = "บุคคล/บริษัท"
                        percent = SizeCol2
                    ElseIf i = 3 Then
                        headerName = "ได้มา/จำหน่าย"
                        percent = SizeCol3
                    ElseIf i = 4 Then
                        headerName = "%ที่ได้มา/จำหน่าย"
                        percent = SizeCol4
                    ElseIf i = 5 Then
                        headerName = "%รวมที่มีอยู่"
                        percent = SizeCol1
                    End If
                    ' Example: with PictureBox1 250 pixels wide, column 2 gets Math.Round(28 * 250
                    ' / 100) = 70.
                    .AddColumn(headerName, Math.Round(percent * PictureBox1.Width / 100), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.OezCenter)
                    .InitialEditColumn(headerName, Math.Round(percent * PictureBox1.Width / 100), StockGridList.TypeColumnSort.OezUnsorted)
                    .FontBoldMatrix(0, i) = True
                Next
                'Set color of header table when user can't swap column
                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = Border3DStyle.RaisedOuter
                .TopPos = ComboBox.Height + 10
                Dim col As clsColumn
                ' Columns are looked up by header text, so these names must match the ones passed
                ' to AddColumn above.
                col = oGridlist.GetColumnByName("วันที่")
                col.TypeColumn = StockGridList.TypeColumnSort.TypeDate
                col = oGridlist.GetColumnByName("บุคคล/บริษัท")
                col.TypeColumn = StockGridList.TypeColumnSort.TypeString
                col = oGridlist.GetColumnByName("ได้มา/จำหน่าย")
                col.TypeColumn = StockGridList.TypeColumnSort.TypeString
                col = oGridlist.GetColumnByName("%ที่ได้มา/จำหน่าย")
                col.TypeColumn = StockGridList.TypeColumnSort.TypeValue
                col = oGridlist.GetColumnByName("%รวมที่มีอยู่")
                col.TypeColumn = StockGridList.TypeColumnSort.TypeValue
                .PictureBox = PictureBox1
                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanSwapColumn = False
                .CanResizeColumn = True
                ' Row 1 is added empty, then cell (1,1) is merged over 5 columns to hold the
                ' placeholder; ClearGridlist rebuilds the same row.
                .AddItem("")
                .MergeColumnMatrix(1, 1) = 5

                .TextMatrix(1, 1) = "No Data"
                .ForeColorMatrix(1, 1) = m_NorMalColor
                .TextAlignMatrix(1, 1) = StockGridList.TextAlign.OezCenter
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawTable ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Widest text expected in each column; changing a sample changes that column's minimum width
    ''' at the next SetMinColumnWidth.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            arrTextColumn(0) = "Xxxxx-xx-xxX"
            arrTextColumn(1) = "XXXบุคคล/บริษัทXXX"
            arrTextColumn(2) = "XXจำหน่ายXX"
            arrTextColumn(3) = "0,000.00"
            arrTextColumn(4) = "0,000.00"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrTextColumn ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Pins the combo box to the top-left and starts the grid 5 pixels below it. LoadControl calls
    ''' this last, so this TopPos is the one in effect after loading.
    ''' </summary>
    Private Sub SetPositionControl()
        Try
            ComboBox1.Top = 0
            ComboBox1.Left = 0
            oGridlist.TopPos = ComboBox1.Height + 5
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPositionControl ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' One-time setup that the owner must call; a second call does nothing because loaded is set in
    ''' Finally. Sample texts are set before widths are measured, and the grid is drawn before the
    ''' colour, font and position setters write to its cells.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not loaded Then
                SetArrTextColumn()
                SetMinColumnWidth()
                DrawTable()
                initialAutoComplete()
                SetBgColor()
                SetBorderColor()
                SetNormalColor()
                SetSortHeaderBgColor()
                SetFontSize()
                SetFontName()
                SetPositionControl()

                ' With no symbol the combo box shows the prompt Enter; otherwise the stored symbol
                ' is loaded at once. This path calls InitLoadTemplate without the auto-complete
                ' check that the SymbolList setter applies.
                If SymbolList = "" Then
                    ComboBox1.Enabled = True
                    ComboBox1.Text = "Enter"
                    ComboBox1.Focus()
                Else
                    ComboBox1.Text = m_SymbolList
                    InitLoadTemplate()
                End If
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("wcprjForm246_Load", ex.Message)
        Finally
            loaded = True
        End Try
    End Sub
    Private Sub wcprjForm246_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' The grid is created right after InitializeComponent, so it exists before any property setter
    ''' or LoadControl touches it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Try
            Call InitializeComponent()
            oGridlist = New StockGridList
        Catch ex As Exception
            RaiseEvent SendErrorMsg("New", ex.Message)
        End Try
    End Sub

#End Region
#Region "Control Event"
    Private Sub ListView1_Click(sender As Object, e As EventArgs)
        If ComboBox1.Enabled Then
            ' An emptied combo box is refilled with the current symbol, or with the prompt Enter
            ' when there is none.
            If ComboBox1.Text = "" Then
                If m_SymbolList = "" Then
                    ComboBox1.Text = "Enter"
                Else
                    ComboBox1.Text = m_SymbolList
                End If
            End If
            ComboBox1.Focus()
        End If
        RaiseEvent Active()
    End Sub
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Try
            If ComboBox1.Enabled Then
                If ComboBox1.Text = "" Then
                    If m_SymbolList = "" Then
                        ComboBox1.Text = "Enter"
                    Else
                        ComboBox1.Text = m_SymbolList
                    End If
                End If
                ComboBox1.Focus()
            End If
            RaiseEvent Active()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("PictureBox1_MouseClick", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The grid gets the press first. When it returns True and no request is pending, OpenWith is
    ''' raised with the current symbol, which may be empty.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            If oGridlist IsNot Nothing Then
                Dim b As Boolean
                b = oGridlist.OnMouseDown(e.X, e.Y)
                If b Then
                    If bGetWs Then
                        If m_SymbolList <> "" Then
                            RaiseEvent OpenWith(m_SymbolList)
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    End If
                End If

            End If
            If ComboBox1.Text = "" Then
                If m_SymbolList = "" Then
                    ComboBox1.Text = "Enter"
                Else
                    ComboBox1.Text = m_SymbolList
                End If
            End If
            ComboBox1.Focus()
            ComboBox1.SelectionLength = Len(ComboBox1.Text)
            ' Clearing FlagKeyDown here lets the next Enter in the combo box be handled.
            FlagKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
    End Sub
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        Try


        Catch ex As Exception
            RaiseEvent SendErrorMsg("PictureBox1_Paint", ex.Message)
        End Try
    End Sub
#End Region
#Region "Subroutine"
    ''' <summary>
    ''' DropDown with Suggest shows suggestions from the combo box's auto-complete source; Simple
    ''' with None turns them off.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                ComboBox1.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox1.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox1.DropDownStyle = ComboBoxStyle.Simple
                ComboBox1.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("initialAutoComplete", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the asynchronous request for m_SymbolList unless one is already pending or the symbol
    ''' is empty. The combo box stays disabled and bGetWs cleared until load_ws_ReturnValueCompleted
    ''' restores both. The parameter string joins symbol, sort column and sort option with |, so
    ''' symbol ABC gives "ABC|3|2".
    ''' </summary>
    Private Sub InitLoadTemplate()
        Try
            If bGetWs Then
                If SymbolList <> "" Then
                    bGetWs = False
                    ComboBox1.Enabled = False
                    ' Fixed sort values go with each request and replace any set through
                    ' SortColumn and SortOption.
                    m_SortColumn = 3
                    m_SortOption = 2
                    load_ws.ReturnValueAsync(KeyAuth, "044", m_SymbolList & "|" & m_SortColumn & "|" & m_SortOption)
                    RaiseEvent StartGetWs(m_SymbolList, "SET")
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("InitLoadTemplate", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Rows in the reply are separated by | and the five fields of a row by ;, so
    ''' "a;b;c;d;e|f;g;h;i;j" yields two rows with the fields in columns 1 to 5 in order. An empty
    ''' reply resets the grid to the No Data row. Whatever happens, Finally raises LoadComplete,
    ''' re-enables the combo box and restores bGetWs.
    ''' </summary>
    Private Sub load_ws_ReturnValueCompleted(sender As Object, e As wsRef.ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        Dim reply As String = ""
        Dim sdata() As String = Nothing
        Dim sdataTKA() As String = Nothing
        Dim sDateTime As String = ""
        Try
            Dim I As Integer
            ' Reading e.Result throws when the call failed or was cancelled, which lands in the
            ' Catch.
            reply = e.Result
            If reply <> "" Then
                ' Existing rows, including the No Data row, are removed first so the new rows
                ' start at row 1.
                oGridlist.RemoveAllItem()
                sdataTKA = Split(reply, "|")
                For I = 0 To sdataTKA.Length - 1
                    ' A row with fewer than five fields throws on the missing index and ends the
                    ' loop, leaving the rows added so far.
                    sdata = Split(sdataTKA(I), ";")
                    DrawRow(I + 1)
                    sDateTime = sdata(0).Trim()
                    ' Values that parse as dates are reformatted as yyyy-MM-dd; anything else is
                    ' shown as received.
                    If IsDate(sDateTime) Then
                        oGridlist.TextMatrix(I + 1, 1) = CDate(sDateTime).ToString("yyyy-MM-dd")
                    Else
                        oGridlist.TextMatrix(I + 1, 1) = sDateTime
                    End If
                    ' Column 1 is centred, replacing the left alignment DrawRow gave it.
                    oGridlist.TextAlignMatrix(I + 1, 1) = StockGridList.TextAlign.OezCenter
                    oGridlist.TextMatrix(I + 1, 2) = sdata(1).Trim()
                    oGridlist.TextMatrix(I + 1, 3) = sdata(2).Trim()
                    oGridlist.TextMatrix(I + 1, 4) = sdata(3).Trim()
                    oGridlist.TextMatrix(I + 1, 5) = sdata(4).Trim()
                Next

                ' The row count is stored before the colour setters run, since they loop over it.
                countRow = sdataTKA.Length

                SetSortBeginColumn()
                SetDateTimeColor()
                SetNormalColor()
                SetValueColor()
                PictureBox1.Refresh()
            Else
                ClearGridlist()
            End If
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitLoadTemplates_ReturnValueCompleted", ex.Message)
        Finally
            RaiseEvent LoadComplete(m_SymbolList, "SET")
            ComboBox1.Enabled = True
            ComboBox1.Focus()
            bGetWs = True
        End Try
    End Sub
    ''' <summary>
    ''' Marks the first column as the current sort column in descending order, then sorts the rows
    ''' by it.
    ''' </summary>
    Private Sub SetSortBeginColumn()
        Try
            oGridlist.CurrentColumnSort = oGridlist.GetColumnByName("วันที่")
            oGridlist.TypeSorting = StockGridList.TypeSort.desc
            oGridlist.SortProcess(oGridlist.GetColumnByName("วันที่"))
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortBeginCol ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Turns sorting off for every column in the grid.
    ''' </summary>
    Private Sub SetNonSortColumn()
        Try
            For Each column As clsColumn In oGridlist.Columns
                column.CanSort = False
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNonSortColumn ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one row. R must be the index the new row gets, since the alignments are set by that
    ''' index; the completion handler passes I + 1 right after clearing, which keeps the two in
    ''' step.
    ''' </summary>
    Private Sub DrawRow(R As Integer)
        Try
            With oGridlist
                .AddItem("")
                .TextAlignMatrix(R, 1) = StockGridList.TextAlign.OezLeft
                .TextAlignMatrix(R, 2) = StockGridList.TextAlign.OezLeft
                .TextAlignMatrix(R, 3) = StockGridList.TextAlign.OezLeft
                .TextAlignMatrix(R, 4) = StockGridList.TextAlign.OezLeft
                .TextAlignMatrix(R, 5) = StockGridList.TextAlign.OezLeft
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawRow ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the grid to the same single merged No Data row that DrawTable creates, sets countRow
    ''' to zero and drops the current sort state.
    ''' </summary>
    Private Sub ClearGridlist()
        Try
            With oGridlist
                countRow = 0
                .RemoveAllItem()
                .AddItem("")
                .MergeColumnMatrix(1, 1) = 5
                .TextMatrix(1, 1) = "No Data"
                .TextAlignMatrix(1, 1) = StockGridList.TextAlign.OezCenter
                .ForeColorMatrix(1, 1) = m_NorMalColor
                .UnSorted()


            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridlist ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Enter is handled here only when auto-complete is on; with it off, ComboBox1_KeyPress handles
    ''' it. A valid symbol (not empty, not the prompt, present in the auto-complete source) is
    ''' loaded through SymbolList; anything else clears the symbol and grid and restores the prompt.
    ''' </summary>
    Private Sub ComboBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBox1.KeyDown
        Try
            If e.KeyCode = Keys.Enter And m_AutoComplete And Not FlagKeyDown Then
                FlagMouseWheel = False
                Dim Symbol As String = ""
                ' Upper-cased and trimmed, so " abc " is checked as ABC.
                Symbol = ComboBox1.Text.ToUpper.ToUpper.Trim
                If Symbol <> "" AndAlso Symbol <> "ENTER" AndAlso CheckInAutoComplete(Symbol) Then
                    SymbolList = Symbol
                Else
                    ComboBox1.Enabled = True
                    ComboBox1.Text = "Enter"
                    ComboBox1.Focus()
                    ' Emptying SymbolList means that entering the same symbol later counts as a
                    ' change and reloads it.
                    SymbolList = ""
                    ClearGridlist()
                    PictureBox1.Refresh()
                    FlagMouseWheel = False
                End If
            End If
            FlagKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("ComboBox1_KeyDown", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as ComboBox1_KeyDown for the case where auto-complete is off; character 13 is
    ''' the carriage return that Enter produces.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox1.KeyPress
        Try
            If Asc(e.KeyChar) = 13 And Not m_AutoComplete Then
                FlagMouseWheel = False
                Dim Symbol As String = ""
                Symbol = ComboBox1.Text.ToUpper.ToUpper.Trim
                If Symbol <> "" AndAlso Symbol <> "ENTER" AndAlso CheckInAutoComplete(Symbol) Then
                    SymbolList = Symbol
                Else
                    SymbolList = ""
                    ComboBox1.Text = "Enter"
                    ComboBox1.Enabled = True
                    ComboBox1.Focus()
                    ClearGridlist()

                    PictureBox1.Refresh()
                    FlagMouseWheel = False
                End If
            End If
            FlagKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("ComboBox1_KeyPress", ex.Message)
        End Try
    End Sub

    Private Sub ComboBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles ComboBox1.MouseClick
        RaiseEvent Active()
    End Sub
    ''' <summary>
    ''' Pressing the combo box offers the loaded symbol for dragging, except while a request is
    ''' pending or while it holds the prompt.
    ''' </summary>
    Private Sub ComboBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles ComboBox1.MouseDown
        Try
            If oGridlist IsNot Nothing Then
                If bGetWs Then
                    If m_SymbolList <> "" AndAlso m_SymbolList <> "Enter" Then
                        RaiseEvent Drag(m_SymbolList, m_NorMalColor)
                    End If
                End If
            End If
            RaiseEvent Active()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox1_MouseDown ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turning the wheel over a closed combo box sets the flag so the value change it causes is
    ''' ignored; when the list is open, the change is let through.
    ''' </summary>
    Private Sub ComboBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles ComboBox1.MouseWheel
        Try
            If ComboBox1.DroppedDown And ComboBox1.Visible Then
                FlagMouseWheel = False
            Else
                FlagMouseWheel = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox1_MouseWheel", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With auto-complete on, a selection change loads the chosen symbol the same way Enter does,
    ''' and sets FlagKeyDown so an Enter that follows does not run the check a second time.
    ''' </summary>
    Private Sub ComboBox1_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedValueChanged
        Try
            If m_AutoComplete And Not FlagMouseWheel Then
                FlagKeyDown = True
                Dim Symbol As String = ""
                Symbol = ComboBox1.Text.ToUpper.ToUpper.Trim
                If Symbol <> "" AndAlso Symbol <> "ENTER" AndAlso CheckInAutoComplete(Symbol) Then
                    SymbolList = Symbol
                Else
                    SymbolList = ""
                    ComboBox1.Text = "Enter"
                    ComboBox1.Enabled = True
                    ComboBox1.Focus()
                    ClearGridlist()
                    PictureBox1.Refresh()
                    FlagMouseWheel = False
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("ComboBox1_SelectedValueChanged", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True only when text is not empty and an entry in AutoCompleteCustomSource matches it
    ''' exactly. Contains on that collection is case-sensitive, so upper-cased input matches only
    ''' upper-case entries. Otherwise it returns Nothing, which reads as False.
    ''' </summary>
    Private Function CheckInAutoComplete(text As String) As Boolean
        Try
            If text <> "" Then
                If ComboBox1.AutoCompleteCustomSource.Contains(text) Then
                    Return True
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("CheckInAutoComplete", ex.Message)
        End Try
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Column widths follow the picture box size only after loading; before that, DrawTable sets
    ''' them once.
    ''' </summary>
    Private Sub PictureBox1_Resize(sender As Object, e As EventArgs) Handles PictureBox1.Resize
        Try
            If loaded Then
                ResizeGrid()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("PictureBox1_Resize", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Gives each column its percentage share of PictureBox1 width, raised to its measured minimum.
    ''' Example: width 400 gives 60, 112, 72, 96 and 60; if the column 2 minimum is 130, that column
    ''' gets 130 and the total exceeds 400. A zero width or height leaves the columns unchanged.
    ''' </summary>
    Private Sub ResizeGrid()
        Dim width As Long
        Try
            If PictureBox1.Width > 0 And PictureBox1.Height > 0 Then
                For I = 1 To 5
                    If I = 1 OrElse I = 5 Then
                        ' The Double result is rounded when stored in the Long, so 15 * 333 / 100
                        ' = 49.95 becomes 50.
                        width = (SizeCol1 * PictureBox1.Width / 100)
                    ElseIf I = 2 Then
                        width = (SizeCol2 * PictureBox1.Width / 100)
                    ElseIf I = 3 Then
                        width = (SizeCol3 * PictureBox1.Width / 100)
                    ElseIf I = 4 Then
                        width = (SizeCol4 * PictureBox1.Width / 100)
                    End If
                    If width < arrMinWidthColumn(I - 1) Then
                        width = arrMinWidthColumn(I - 1)
                    End If
                    oGridlist.ColumnWidth(I) = width
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizeGrid ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Measures each sample text in arrTextColumn with the current font name and size and stores
    ''' the widths as minimums. It needs PictureBox1's handle, and it disposes the font and Graphics
    ''' it creates.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim sizeF As SizeF
        Dim Graphic As Graphics = Nothing
        Dim font As Font = Nothing
        Try
            Graphic = Graphics.FromHwnd(PictureBox1.Handle)
            font = New Font(m_FontName, m_FontSize)
            For I = 0 To UBound(arrMinWidthColumn)
                sizeF = Graphic.MeasureString(arrTextColumn(I), font) 'find width of the string
                ' The Single width is rounded to whole pixels when stored in the Long array.
                arrMinWidthColumn(I) = sizeF.Width
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetMinColumnWidth", ex.Message)
        Finally
            If font IsNot Nothing Then font.Dispose()
            If Graphic IsNot Nothing Then Graphic.Dispose()
        End Try
    End Sub
    Private Sub oGridlist_MouseLeave(Row As Long, Col As Long) Handles oGridlist.MouseLeave
        If oGridlist IsNot Nothing Then
            ' Leaving a cell is reported with False.
            RaiseEvent MouseLeaveColumn(False)
        End If
    End Sub
    Private Sub oGridlist_MouseOver(Row As Long, Col As Long, x As Single, y As Single) Handles oGridlist.MouseOver
        ' Numeric cells such as the percentage columns are not reported; text and date cells are.
        If oGridlist IsNot Nothing AndAlso oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
            RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)
        End If
    End Sub
    Private Sub wcForm246_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        If oGridlist IsNot Nothing Then
            ' Wheel turns over the control are passed on to the grid.
            oGridlist.OnMouseWheel(sender, e)
        End If
    End Sub
End Class
