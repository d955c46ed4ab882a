Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Threading
Imports System.Globalization
Imports clsGridList
Imports TorneRel.Libraries
Imports System.Text
Imports System.Net

''' <summary>
''' Forecast panel for one symbol. The upper grid shows the headline and up to five brokers per
''' page, the lower grid three years of projections. Both are painted onto PictureBox1.
''' </summary>
Public Class wcForecast

#Region "Connect to Gridlist And Declare Variables"
    ''' <summary>
    ''' Broker grid with eight rows and six columns. Column 1 holds the labels and columns 2-6 hold
    ''' one broker each. The headline sits in row 1, column 1, and is written by the completion
    ''' handler and by DataIn. Declared WithEvents so that its MouseOver and MouseLeave events reach
    ''' the handlers near the end of the class.
    ''' </summary>
    Dim WithEvents oGridlist As clsGridList.clsGridList
    ''' <summary>
    ''' Projection grid with five rows and four columns. Row 1 holds the year headers and rows 2-5
    ''' hold Net Income, EPS, Dividend and P/E, in the same order as the 12-value projection block
    ''' of a reply.
    ''' </summary>
    Private oGridlist2 As clsGridList.clsGridList
    ''' <summary>
    ''' Graphics taken from the picture box handle and shared by both grids. The direct DrawCell
    ''' calls and SetMinColumnWidth use it, while normal painting uses the Paint event's Graphics.
    ''' GetDC disposes the old one before replacing it.
    ''' </summary>
    Private gDC As Graphics
    ''' <summary>
    ''' Symbol of the request currently in flight. The completion handler compares it with
    ''' m_SymbolList to spot a reply for a symbol the user has already left.
    ''' </summary>
    Private m_RequestedSymbol As String = ""
    ''' <summary>
    ''' Stays False until LoadControl has built both grids. Setters check it before touching any
    ''' grid cell.
    ''' </summary>
    Dim loaded As Boolean
    ''' <summary>
    ''' Set by the wheel handler when the wheel turns over the closed box. SelectedValueChanged
    ''' skips loading while it is True. Enter and a real selection reset it.
    ''' </summary>
    Dim FlagMouseWheel As Boolean
    ''' <summary>
    ''' Set by SelectedValueChanged just before it loads a symbol. KeyDown skips the Enter that
    ''' follows. The flag is cleared again at the end of every KeyDown, every KeyPress and every
    ''' grid click.
    ''' </summary>
    Dim FlagKeyDown As Boolean
    'Grid
    Dim arrMinWidthColumn(5) As Long
    ''' <summary>
    ''' Minimum pixel widths for grid columns, indexed by column number minus one. There are six for
    ''' the broker grid and four for the projection grid. SetMinColumnWidth fills them and
    ''' Resizegrid clamps to them.
    ''' </summary>
    Dim arrMinWidthColumn2(3) As Long
    ''' <summary>
    ''' Sample strings that SetMinColumnWidth measures. Entry i-1 belongs to column i, and the
    ''' second array plays the same role for the projection grid.
    ''' </summary>
    Dim arrTextColumn(5) As String
    Dim arrTextColumn2(3) As String
    '
    Public Event Active()
    ''' <summary>
    ''' Carries m_NewID, a "reference;yyyy/MM/dd;source" string, when the headline is
    ''' double-clicked.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal NewIDs As String)
    ''' <summary>
    ''' Single error channel. Each Catch in the class raises it with a routine label and the
    ''' exception message, except the one in SetTextToLabelGroupBox, which swallows the error.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised from a mouse press on the symbol box when a symbol is loaded and no request is
    ''' pending. It carries the symbol and NorMalColor.
    ''' </summary>
    Public Event Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Raised on a right click over a grid cell with the current symbol. It is also raised on any
    ''' grid click with an empty string when no symbol is loaded.
    ''' </summary>
    Public Event OpenWith(ByVal Symbol As String)
    ''' <summary>
    ''' Carries the trimmed text of a hovered grid cell, only when that text is non-empty and not
    ''' numeric.
    ''' </summary>
    Public Event MouseOverColumn(ByVal strColumn As String)
    ''' <summary>
    ''' Raised on every MouseLeave from a grid cell, always with False.
    ''' </summary>
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    ''' <summary>
    ''' Asynchronous service proxy. ReturnValueAsync starts a request, and its ReturnValueCompleted
    ''' event runs WebServices_ReturnValueCompleted on completion. The properties in the Web
    ''' Services region configure it.
    ''' </summary>
    WithEvents WebServices As New TorneRel.Libraries.WebService.wsRef.Service
    'implements Forecast Object
    Dim obj As clsForecast
    'Declare String To Split String
    Dim strTemp() As String
    ''' <summary>
    ''' Scratch array reused for several splits. It holds the broker entries, then the 12 projection
    ''' values, then the news fields. DataIn re-splits it from strTemp(3) on every message, so its
    ''' content depends on which routine ran last.
    ''' </summary>
    Dim item() As String
    ''' <summary>
    ''' Grid row of the last accepted MouseDown. The double-click handler, the popup text and
    ''' Timer1's placement read it.
    ''' </summary>
    Dim row As Byte
    ''' <summary>
    ''' Grid column of the last accepted MouseDown. It picks which broker of the current page the
    ''' popup describes.
    ''' </summary>
    Dim col As Byte
    ''' <summary>
    ''' Index in arrForecast of the broker shown in column 2. Replies reset it to 0 and the paging
    ''' buttons move it in steps of five, so pages start at 0, 5, 10 and so on.
    ''' </summary>
    Dim num As Integer
    ''' <summary>
    ''' Two-state toggle for Timer1. False means the next tick shows the popup; True means the next
    ''' tick hides it and stops the timer.
    ''' </summary>
    Dim FlagFlashActive As Boolean
    ''' <summary>
    ''' Decoder applied to the headline text that arrives in the service reply. Live NH headlines
    ''' are not passed through it.
    ''' </summary>
    Dim oEncryptDecrypt As New EncryptCharacter.EncryptCharacter
    '
    Const SizeCol1 = 25
    ''' <summary>
    ''' Column widths as percentages of the picture box width. The broker grid uses 25 + 5 × 15 =
    ''' 100, and the projection grid uses 4 × 25 = 100. At 400 px the broker columns get 100 and 60
    ''' px, and every projection column gets 100 px.
    ''' </summary>
    Const SizeCol2 = 15
    'Declare ArrayList, Boolean For WebServices
    Dim arrForecast As New ArrayList
    ''' <summary>
    ''' True while no service request is outstanding. GetWebSerVices clears it and the completion
    ''' handler's Finally sets it again. DataIn and the drag event also wait for it.
    ''' </summary>
    Dim FlagGetWs As Boolean = True
    ''' <summary>
    ''' Raised right after a request is started, with the symbol and the fixed type "SET".
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised from the completion handler's Finally for every reply, including failed and stale
    ''' ones. It carries the symbol that was requested.
    ''' </summary>
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    '
#End Region

#Region "Properties & Methods Public"

    ''' <summary>
    ''' Current symbol. An empty string means nothing is loaded. Most routines test it before
    ''' touching data cells.
    ''' </summary>
    Private m_SymbolList As String = ""
    Private m_AutoComplete As Boolean = True
    Private m_NorMalColor As System.Drawing.Color = Color.Yellow
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "TAHOMA"
    Private m_BgColor As System.Drawing.Color = System.Drawing.Color.Black
    Private m_GridColor As System.Drawing.Color = System.Drawing.Color.Gray
    ''' <summary>
    ''' Sent unchanged as the first argument of every ReturnValueAsync call.
    ''' </summary>
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"
    ''' <summary>
    ''' No default value. The Url setter forwards it to the proxy only when it changes.
    ''' </summary>
    Private m_Url As String
    Private m_Flash As Boolean = True
    ''' <summary>
    ''' Identifier of the shown headline, in the form "reference;yyyy/MM/dd;source". Each reply with
    ''' a headline and each accepted NH message overwrites it.
    ''' </summary>
    Private m_NewID As String = ""
    Private m_FlashColor As System.Drawing.Color = System.Drawing.Color.Coral
    Private m_FontColor As System.Drawing.Color = System.Drawing.Color.Orange
    Private m_HeaderBgColor As System.Drawing.Color = System.Drawing.Color.Blue
    Private m_FontHeaderColor As System.Drawing.Color = System.Drawing.Color.White
    Private m_SubHeaderBgColor As System.Drawing.Color = System.Drawing.Color.DarkGray
    Dim m_ValueColor As System.Drawing.Color = System.Drawing.Color.HotPink
    Private m_DateTimeColor As System.Drawing.Color = System.Drawing.Color.White
    ''' <summary>
    ''' IDs of news categories to exclude. InitialCategoryNews sends the numeric entries with each
    ''' request, and ChkCategoryIDNews rejects live NH messages whose categories appear in the list.
    ''' The setter keeps the caller's list object rather than copying it, so later edits to that
    ''' list take effect here.
    ''' </summary>
    Property ExceptCatgory() As Collections.Generic.List(Of String)
        Get
            Return _ExceptCatgory
        End Get
        Set(ByVal value As Collections.Generic.List(Of String))
            _ExceptCatgory = value
        End Set
    End Property
    Dim _ExceptCatgory As New System.Collections.Generic.List(Of String)

    'CODE FOR FORMULAR DESIGNER    
    ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
   
    'CODE FOR FORMULAR DESIGNER
    Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBox)
            ComboBox_AutoComplete = value
        End Set
    End Property

    ''' <summary>
    ''' Colour of the broker date row. Before LoadControl the value is only stored. It reaches the
    ''' grid the next time a reply calls SetDateTimeColor.
    ''' </summary>
    Property DateTimeColor() As System.Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (m_DateTimeColor <> value) Then
                m_DateTimeColor = value
                If (loaded) Then
                    SetDateTimeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Colour of the target row and all projection values, including the P/E cells that DataIn
    ''' rewrites. Like DateTimeColor, a value set before load is first applied by the next reply.
    ''' </summary>
    Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (m_ValueColor <> value) Then
                m_ValueColor = value
                If (loaded) Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#Region "Web Services"
    ''' <summary>
    ''' Write-only pass-throughs that hand each value directly to the service proxy. The proxy is
    ''' created with the control, so these can be set before LoadControl.
    ''' </summary>
    WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            WebServices.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' The value is passed in whatever unit the proxy's Timeout uses. It is not converted here.
    ''' </summary>
    WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not WebServices Is Nothing Then
                WebServices.Timeout = value
            End If
        End Set
    End Property
    WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not WebServices Is Nothing Then
                WebServices.MyKeepAlive = value
            End If
        End Set
    End Property
    WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not WebServices Is Nothing Then
                WebServices.SoapVersion = value
            End If
        End Set
    End Property
    WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not WebServices Is Nothing Then
                WebServices.MyHttpVersion = value
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Background of the projection grid's header cells: row 1 across columns 1-4 and column 1 down
    ''' rows 2-5.
    ''' </summary>
    Property SubHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (m_SubHeaderBgColor <> value) Then
                m_SubHeaderBgColor = value
                If (loaded) Then
                    SetSubHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Text colour of the header cells in both grids: the labels in rows 5-8 of the broker grid,
    ''' and the years and metric names of the projection grid.
    ''' </summary>
    Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (m_FontHeaderColor <> value) Then
                m_FontHeaderColor = value
                If (loaded) Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    'CODE FOR FORMULAR DESIGNER
    Private Sub SetFontHeaderColor()
        ' Rows 5-8, column 1 are the Broker, Recommend, Target and Date labels. The projection
        ' grid's blank corner (1,1) gets no text colour because it holds no text.
        oGridlist.ForeColorMatrix(5, 1) = m_FontHeaderColor
        oGridlist.ForeColorMatrix(6, 1) = m_FontHeaderColor
        oGridlist.ForeColorMatrix(7, 1) = m_FontHeaderColor
        oGridlist.ForeColorMatrix(8, 1) = m_FontHeaderColor
        ''
        oGridlist2.ForeColorMatrix(1, 2) = m_FontHeaderColor
        oGridlist2.ForeColorMatrix(1, 3) = m_FontHeaderColor
        oGridlist2.ForeColorMatrix(1, 4) = m_FontHeaderColor
        oGridlist2.ForeColorMatrix(2, 1) = m_FontHeaderColor
        oGridlist2.ForeColorMatrix(3, 1) = m_FontHeaderColor
        oGridlist2.ForeColorMatrix(4, 1) = m_FontHeaderColor
        oGridlist2.ForeColorMatrix(5, 1) = m_FontHeaderColor
    End Sub
    ''' <summary>
    ''' Background of the four label cells of the broker grid only. The projection headers use
    ''' SubHeaderBgColor instead.
    ''' </summary>
    Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (m_HeaderBgColor <> value) Then
                m_HeaderBgColor = value
                If (loaded) Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    'CODE FOR FORMULAR DESIGNER
    Private Sub SetHeaderBgColor()
        ' Same four cells that LoadControl styles as headers. Writing them here keeps a later
        ' colour change consistent with the initial build.
        oGridlist.BackColorMatrix(5, 1) = m_HeaderBgColor
        oGridlist.BackColorMatrix(6, 1) = m_HeaderBgColor
        oGridlist.BackColorMatrix(7, 1) = m_HeaderBgColor
        oGridlist.BackColorMatrix(8, 1) = m_HeaderBgColor
    End Sub
    Private Sub SetSubHeaderBgColor()
        ' The blank corner (1,1) is included, so the whole header row and header column share one
        ' background.
        oGridlist2.BackColorMatrix(1, 1) = m_SubHeaderBgColor
        oGridlist2.BackColorMatrix(1, 2) = m_SubHeaderBgColor
        oGridlist2.BackColorMatrix(1, 3) = m_SubHeaderBgColor
        oGridlist2.BackColorMatrix(1, 4) = m_SubHeaderBgColor
        oGridlist2.BackColorMatrix(2, 1) = m_SubHeaderBgColor
        oGridlist2.BackColorMatrix(3, 1) = m_SubHeaderBgColor
        oGridlist2.BackColorMatrix(4, 1) = m_SubHeaderBgColor
        oGridlist2.BackColorMatrix(5, 1) = m_SubHeaderBgColor

    End Sub
    ''' <summary>
    ''' Colour of the headline cell (1,1). The completion handler and DataIn also reapply it
    ''' whenever they write a new headline.
    ''' </summary>
    Property FontColor() As System.Drawing.Color
        Get
            Return m_FontColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (m_FontColor <> value) Then
                m_FontColor = value
                If (loaded) Then
                    oGridlist.ForeColorMatrix(1, 1) = m_FontColor
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Property FlashColor() As System.Drawing.Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (m_FlashColor <> value) Then
                m_FlashColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Can be set from outside, but the next reply or NH message that carries a headline replaces
    ''' it.
    ''' </summary>
    Property NewID() As String
        Get
            Return m_NewID
        End Get
        Set(ByVal value As String)
            If (m_NewID <> value) Then
                m_NewID = value
            End If
        End Set
    End Property


    Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            If (m_Flash <> value) Then
                m_Flash = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' In VB a Nothing string compares equal to "", so setting "" while m_Url is still Nothing
    ''' leaves the proxy Url untouched.
    ''' </summary>
    Property Url() As String
        Get
           Return m_Url
        End Get
        Set(ByVal value As String)
            If (m_Url <> value) Then
                m_Url = value
                WebServices.Url = m_Url
            End If
        End Set
    End Property
    ''' <summary>
    ''' Typed Object but stored in a String field, so the assigned value is converted to String when
    ''' set, and the getter returns that string.
    ''' </summary>
    Property KeyAuth() As Object
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As Object)
            m_KeyAuth = value
        End Set
    End Property
    ''' <summary>
    ''' Steps after the font change run in this order: grid fonts, then column widths, then buttons,
    ''' then control fonts, then minimum widths, then buttons again. Each step reads RowHeight or
    ''' widths left by the one before.
    ''' </summary>
    Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If (value <> m_FontSize) Then
                m_FontSize = value
                If (loaded) Then
                    SetFontSize()
                    'ReSize Grid
                    Resizegrid()
                    'SetPosition Button
                    SetPositonButton()
                    'SetPosition AutoComplete
                    SetFontHeightControl()
                    'SetMinWidth For column
                    SetMinColumnWidth()
                    'SetPositonButton
                    SetPositonButton()
                End If
                ' Refresh runs outside the loaded check, so it also fires when FontSize is set
                ' before LoadControl.
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same sequence as FontSize, except that SetFontSize runs after the resize and the
    ''' control-font step is skipped, because SetFontName already sets those fonts.
    ''' </summary>
    Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If (value <> m_FontName) Then
                m_FontName = value
                If (loaded) Then
                    SetFontName()
                    'ReSize Grid
                    Resizegrid()
                    SetFontSize()
                    'SetMinWidth For column
                    SetMinColumnWidth()
                    'SetPositonButton
                    SetPositonButton()
                End If
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Also the reference colour for the flash timers and the headline hover painting, which
    ''' compare against or restore this value.
    ''' </summary>
    Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (value <> m_BgColor) Then
                m_BgColor = value
                If (loaded) Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Border colour of both grids.
    ''' </summary>
    Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (value <> m_GridColor) Then
                m_GridColor = value
                If (loaded) Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Caption colour of the popup group box. It is also the colour handed out by the Drag event.
    ''' </summary>
    Property NorMalColor() As System.Drawing.Color
        Get
            Return m_NorMalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (value <> m_NorMalColor) Then
                m_NorMalColor = value
                If (loaded) Then
                    SetNormalColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Has no change check, so every assignment after load reapplies the box style. The value also
    ''' decides whether KeyDown or KeyPress handles Enter, and whether SelectedValueChanged loads
    ''' symbols.
    ''' </summary>
    Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            m_AutoComplete = value
            If loaded Then
                initialAutoComplete()
            End If
        End Set
    End Property
    Property SymbolList() As String
        Get
            Return m_SymbolList 
        End Get
        Set(ByVal value As String)
            ' Loads only when the value changes, is in the autocomplete source and the control is
            ' loaded. Before LoadControl the value is stored, and LoadControl loads it without
            ' checking the source.
            If (value <> m_SymbolList) Then
                m_SymbolList = value
                ' The value is stored even when it is not in the source. Only the text update and
                ' the request are skipped, so the control keeps a symbol that was never loaded.
                If (CheckInAutoComplete(m_SymbolList) = True) Then
                    If loaded Then
                        ComboBox_AutoComplete.Text = m_SymbolList
                        'Start Call WebServices
                        Call GetWebSerVices()
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Colours row 8 (dates) of the five visible columns and does nothing while there are no
    ''' brokers.
    ''' </summary>
    Private Sub SetDateTimeColor()
    Dim i As Integer
    Dim j As Integer
    Try
        ' With no symbol loaded nothing is coloured. The count test below then stops the loop when
        ' the reply held no brokers.
        If m_SymbolList <> "" Then
            j = 2
            ' The loop runs five times, once per visible column. The num offset only changes the
            ' loop bounds, while j walks columns 2 to 6, so all five columns are coloured even on
            ' a short last page.
            For i = 0 + num To num + 4
                'set DateTimeColor
                If arrForecast.Count = 0 Then
                    Exit For
                End If
                oGridlist.ForeColorMatrix(8, j) = m_DateTimeColor
                j = j + 1
            Next
        End If
    Catch ex As Exception
        RaiseEvent SendErrorMsg("Sub SetValueColor()", ex.Message)
    End Try
    End Sub
    ''' <summary>
    ''' Colours row 7 (targets) and all projection values. Rows 2-5 of the second grid are the
    ''' metrics, columns 2-4 the years.
    ''' </summary>
    Private Sub SetValueColor()
    Dim i As Integer
    Dim j As Integer
    Dim k As Short
    Try
        If m_SymbolList <> "" Then
            'Set Color
            j = 2
            ' Same five-column walk as SetDateTimeColor, here for the target row.
            For k = num To num + 4
                'set ValueColor
                If arrForecast.Count = 0 Then
                    Exit For
                End If
                oGridlist.ForeColorMatrix(7, j) = m_ValueColor
                j = j + 1
            Next

            'For Sub Header
            For i = 2 To 5
                oGridlist2.ForeColorMatrix(i, 2) = m_ValueColor
                oGridlist2.ForeColorMatrix(i, 3) = m_ValueColor
                oGridlist2.ForeColorMatrix(i, 4) = m_ValueColor
            Next
        End If
    Catch ex As Exception
        RaiseEvent SendErrorMsg("Sub SetValueColor()", ex.Message)
    End Try
    End Sub

    Private Sub SetFontSize()
        Try
            ' The combo box gets the full size and the buttons a bold font two points smaller. The
            ' grids receive only the size value and build their own fonts from it.
            Dim f As Font = New Font(m_FontName, m_FontSize)
            ' Button font is two points smaller. A FontSize of 2 or less makes the Font
            ' constructor throw, and the error is reported instead of applied.
            Dim f1 As Font = New Font(m_FontName, m_FontSize - 2, FontStyle.Bold)
            ComboBox_AutoComplete.Font = f
            BtPrevious.Font = f1
            BtNext.Font = f1
            oGridlist.FontSize = m_FontSize
            oGridlist2.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontSize", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors SetFontSize for the control fonts but passes the name, not the size, to the grids.
    ''' LoadControl calls both so that each grid ends up with both values.
    ''' </summary>
    Private Sub SetFontName()
        Try
            Dim f As Font = New Font(m_FontName, m_FontSize)
            Dim f1 As Font = New Font(m_FontName, m_FontSize - 2, FontStyle.Bold)
            ComboBox_AutoComplete.Font = f
            BtPrevious.Font = f1
            BtNext.Font = f1
            oGridlist.FontName = m_FontName
            oGridlist2.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontName", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets only the combo and button fonts. FontSize calls it after Resizegrid so that those
    ''' controls pick up the new size.
    ''' </summary>
    Private Sub SetFontHeightControl()
        Try
            Dim f As Font = New Font(m_FontName, m_FontSize)
            Dim f1 As Font = New Font(m_FontName, m_FontSize - 2, FontStyle.Bold)
            ComboBox_AutoComplete.Font = f
            BtPrevious.Font = f1
            BtNext.Font = f1
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontHeightControl", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Target prices use two decimals and projections three, matching the "#,##0.000" text DataIn
    ''' writes for P/E.
    ''' </summary>
    Private Sub SetFormatString()
    Dim i As Integer
    Try
        With oGridlist
            ' Columns 2-6 are the five broker columns, so every visible target is shown with two
            ' decimals.
            .FormatStringMatrix(7, 2) = "#,##0.00"
            .FormatStringMatrix(7, 3) = "#,##0.00"
            .FormatStringMatrix(7, 4) = "#,##0.00"
            .FormatStringMatrix(7, 5) = "#,##0.00"
            .FormatStringMatrix(7, 6) = "#,##0.00"
            ' Column 1 labels are left-aligned, while LoadControl centres data columns 2-6.
            .TextAlignMatrix(5, 1) = TextAlign.Left
            .TextAlignMatrix(6, 1) = TextAlign.Left
            .TextAlignMatrix(7, 1) = TextAlign.Left
            .TextAlignMatrix(8, 1) = TextAlign.Left

        End With
        With oGridlist2
            ' Rows 2-5 by columns 2-4 cover all twelve projection cells, so the "-" placeholders
            ' and numbers share one alignment.
            For i = 2 To 5
                .FormatStringMatrix(i, 2) = "#,##0.000"
                .FormatStringMatrix(i, 3) = "#,##0.000"
                .FormatStringMatrix(i, 4) = "#,##0.000"
                .TextAlignMatrix(i, 2) = TextAlign.Center
                .TextAlignMatrix(i, 3) = TextAlign.Center
                .TextAlignMatrix(i, 4) = TextAlign.Center
            Next
        End With
    Catch ex As Exception
        RaiseEvent SendErrorMsg("SetFormatString", ex.Message)
    End Try
    End Sub

    ''' <summary>
    ''' Sets only the group box caption colour. Label1's colour is set per recommendation in
    ''' SetTextToLabelGroupBox.
    ''' </summary>
    Private Sub SetNormalColor()
        Me.GroupBox1.ForeColor = m_NorMalColor
    End Sub
    ''' <summary>
    ''' Changes the surface and grid defaults but not cells that already have their own
    ''' BackColorMatrix entry, such as the projection headers.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Me.PictureBox1.BackColor = m_BgColor
            oGridlist.BackColor = m_BgColor
            oGridlist2.BackColor = m_BgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetBgColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Border colour for both grids at once, so they always match.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridlist.BorderColor = m_GridColor
            oGridlist2.BorderColor = m_GridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetGridColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the host move keyboard focus back to the symbol box. OnESC below does the same.
    ''' </summary>
    Public Sub OnSpaceBar()
        Try
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub StartWebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Identical to OnSpaceBar: it only moves focus to the symbol box.
    ''' </summary>
    Public Sub OnESC()
        Try
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub StartWebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds both grids once. Later calls do nothing because loaded becomes True at the end.
    ''' </summary>
    Public Sub LoadControl()
    Dim i, j, l As Short
    Dim k As Integer
    Dim indexItem As Short
    Try
        If Not loaded Then
            ' Must come first: SetMinColumnWidth further down measures text with gDC, and the
            ' grids need a Graphics before any direct drawing.
            Call GetDC()
            ComboBox_AutoComplete.Top = 0
            ComboBox_AutoComplete.Left = 0
            ' Sample texts measured by SetMinColumnWidth to get minimum column widths. They are
            ' never displayed.
            arrTextColumn(0) = "XXXXXXXXXX"
            arrTextColumn(1) = "XXXXXXXX"
            arrTextColumn(2) = "XXXXXXXX"
            arrTextColumn(3) = "XXXXXXXX"
            arrTextColumn(4) = "XXXXXXXX"
            arrTextColumn(5) = "XXXXXXXX"
            'Block oGridlist1-------------------------------------------------------------------
            With oGridlist
                'Set Width
                .AddColumn("column1", Math.Round((SizeCol1 * PictureBox1.Width) / 100))
                ' Widths start from the current picture box width, 25% for the label column and
                ' 15% for each broker column. For example, 333 px gives 83 and five columns of 50
                ' after rounding.
                .AddColumn("column2", Math.Round((SizeCol2 * PictureBox1.Width) / 100))
                .AddColumn("column3", Math.Round((SizeCol2 * PictureBox1.Width) / 100))
                .AddColumn("column4", Math.Round((SizeCol2 * PictureBox1.Width) / 100))
                .AddColumn("column5", Math.Round((SizeCol2 * PictureBox1.Width) / 100))
                .AddColumn("column6", Math.Round((SizeCol2 * PictureBox1.Width) / 100))
                'AddItem(s)
                .ColumnHeaderVisible = False
                .Border = True
                ' Eight empty rows: rows 1-4 are the headline area and rows 5-8 the broker label
                ' rows.
                For i = 1 To 8
                    .AddItem("")
                Next
                ' Rows 1-4 of column 1 get merge settings here, and row 1, column 1 is the cell
                ' that later receives the headline text.
                .MergeColumnMatrix(1, 1) = 5
                .MergeColumnMatrix(2, 1) = 5
                .MergeColumnMatrix(3, 1) = 5
                .MergeColumnMatrix(4, 1) = 5
                .MergeRowMatrix(1, 1) = 3
                ' The label texts stay fixed. Data for rows 5-8 goes into columns 2-6.
                .TextMatrix(5, 1) = "Broker"
                .TextMatrix(6, 1) = "Recommend"
                .TextMatrix(7, 1) = "Target (Baht)"
                .TextMatrix(8, 1) = "Date"
                .BackColorMatrix(1, 1) = m_BgColor
                ' Column 1 of rows 5-8 gets the header look; every other cell in those rows is
                ' centred for the broker values.
                For j = 5 To 8
                    For l = 1 To 6
                        If l = 1 Then
                            .ForeColorMatrix(j, l) = m_FontHeaderColor
                            .BackColorMatrix(j, l) = m_HeaderBgColor
                            .FontBoldMatrix(j, l) = True
                        Else
                            .TextAlignMatrix(j, l) = TextAlign.Center
                        End If
                    Next
                Next
            End With
            'Block oGridlist2-------------------------------------------------------------------
            arrTextColumn2(0) = "Net Income x"
            ' Sample strings whose measured widths become the projection grid's minimum column
            ' widths. Column 1 fits the longest label, and columns 2-4 fit a six-digit value with
            ' three decimals.
            arrTextColumn2(1) = "000,000.000"
            arrTextColumn2(2) = "000,000.000"
            arrTextColumn2(3) = "000,000.000"
            With oGridlist2
                'Set Width
                .AddColumn("column1", Math.Round((SizeCol1 * PictureBox1.Width) / 100))
                ' All four projection columns use SizeCol1 (25%), so together they span the full
                ' picture box width.
                .AddColumn("column2", Math.Round((SizeCol1 * PictureBox1.Width) / 100))
                .AddColumn("column3", Math.Round((SizeCol1 * PictureBox1.Width) / 100))
                .AddColumn("column4", Math.Round((SizeCol1 * PictureBox1.Width) / 100))
                'AddItem(s)
                .ColumnHeaderVisible = False
                .Border = True

                'GetDAta
                For k = 1 To 5
                    .AddItem("")
                    'Set Header of grid
                    If k = 1 Then
                        ' Year headers are fixed from the clock at load time and are not refreshed
                        ' later.
                        .TextMatrix(k, 2) = "YEAR " & Now.Year
                        .TextMatrix(k, 3) = "YEAR " & Now.Year + 1
                        .TextMatrix(k, 4) = "YEAR " & Now.Year + 2
                        .BackColorMatrix(k, 1) = m_SubHeaderBgColor

                        For indexItem = 2 To 4
                            .ForeColorMatrix(k, indexItem) = m_FontHeaderColor
                            .TextAlignMatrix(k, indexItem) = TextAlign.Right
                            .BackColorMatrix(k, indexItem) = m_SubHeaderBgColor
                            .FontBoldMatrix(k, indexItem) = True
                        Next
                    Else
                        If k = 2 Then
                            .TextMatrix(k, 1) = "Net Income"
                        ElseIf k = 3 Then
                            .TextMatrix(k, 1) = "EPS"
                        ElseIf k = 4 Then
                            .TextMatrix(k, 1) = "Dividend"
                        ElseIf k = 5 Then
                            .TextMatrix(k, 1) = "P/E"
                        End If
                        .ForeColorMatrix(k, 1) = m_FontHeaderColor
                        .BackColorMatrix(k, 1) = m_SubHeaderBgColor
                        .TextAlignMatrix(k, 1) = TextAlign.Left
                        .FontBoldMatrix(k, 1) = True
                    End If
                Next
                
            End With
            
            ' Grey "#808080" marks a disabled paging button and light "#E0E0E0" an enabled one.
            ' The same pair is used wherever the buttons change state.
            BtPrevious.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
            BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
            'Set Color
            'Set Normalize News
            Call SetFormatString()
            ' Order matters from here: cell formats and colours first, then fonts, then minimum
            ' widths measured in those fonts, then the combo box, buttons and second grid placed
            ' using the resulting row height.
            Call SetBgColor()
            Call SetGridColor()
            Call SetNormalColor()
            
            'Set Font
            Call SetFontSize()
            Call SetFontName()
            Call SetFontHeightControl()
            ' Needs both gDC from GetDC and the final font name and size, so it runs after the
            ' three font calls.
            Call SetMinColumnWidth()

            ' Sizes the combo box to the first column and one row. It shows "Enter" when the box
            ' is empty and the stored symbol otherwise.
            Call Combobox_Show()
            Call SetPositonButton()
            ' Places the projection grid below the broker grid, so it must follow the column and
            ' font setup that determines the broker grid height.
            Call SetPositionGrid()
            'Add AutoComplete
            initialAutoComplete()

            If m_SymbolList <> "" Then
                ComboBox_AutoComplete.Text = m_SymbolList
                Call GetWebSerVices()
            Else
                ' With no symbol the box is enabled and focused for typing. The other branch
                ' leaves it disabled until the reply arrives.
                ComboBox_AutoComplete.Enabled = True
                ComboBox_AutoComplete.Focus()
            End If
            ' Set only after setup, so the property setters guarded by loaded do not touch the
            ' grids before they have rows and columns.
            loaded = True
            ' Forces the first paint of both grids now that they have rows and columns.
            Me.PictureBox1.Refresh()

        End If
    Catch ex As Exception
        RaiseEvent SendErrorMsg("prjForecast_Load", ex.Message)
    End Try
    End Sub
 
#End Region

#Region "PictureBox1"

    Private Sub prjForecast_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Every caller gets a Graphics for the current window state. Both grids are pointed at the new
    ''' one, so neither keeps the disposed object.
    ''' </summary>
    Private Sub GetDC()
        Try
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
            oGridlist.gDC = gDC
            oGridlist2.gDC = gDC

        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetDC", ex.Message)
        End Try
    End Sub

    Public Sub New()
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            'Add any initialization after the InitializeComponent() call.
            oGridlist = New clsGridList.clsGridList
            ' Both grids exist from construction but have no columns or rows until LoadControl
            ' runs.
            oGridlist2 = New clsGridList.clsGridList
            ' Sets the culture for the whole UI thread, not just this control. Date conversion,
            ' IsDate and the "#,##0.00" formats below all follow en-US rules from here on.
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Catch ex As Exception
            RaiseEvent SendErrorMsg("New", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Uses row from the preceding MouseDown. Only a double-click on the headline row that holds
    ''' text raises DoubleClickColumn.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            With oGridlist
                If .OnMouseDown(e.X, e.Y) = True Then
                    ' Any double-click that hits a grid cell closes the popup that the preceding
                    ' MouseDown may have opened.
                    Me.GroupBox1.Visible = False
                    If row = 1 And Me.oGridlist.TextMatrix(1, 1) <> "" Then
                        RaiseEvent DoubleClickColumn(m_NewID)
                    End If
                End If
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("PictureBox1_MouseDoubleClick", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses row from the last MouseDown. Row 5 shows the broker short name, row 6 the
    ''' recommendation text. Unknown codes keep the previous colour, and any error is silently
    ''' ignored.
    ''' </summary>
    Private Sub SetTextToLabelGroupBox()
        Try
            ' Row 5 is the broker row, so the popup shows the broker's short name coloured by its
            ' recommendation.
            If row = 5 Then
                Me.Label1.Text = obj.BrokerShortName.Trim
                If obj.Recommend = "B" Then
                    Me.Label1.ForeColor = Color.Lime
                ElseIf obj.Recommend = "S" Then
                    Me.Label1.ForeColor = Color.Red
                ElseIf obj.Recommend = "H" Or obj.Recommend = "C" Then
                    Me.Label1.ForeColor = Color.Yellow
                ElseIf obj.Recommend = "T" Then
                    Me.Label1.ForeColor = Color.LightGreen
                ElseIf obj.Recommend = "N" Then
                    Me.Label1.ForeColor = Color.White
                ElseIf obj.Recommend = "F" Then
                    Me.Label1.ForeColor = Color.OrangeRed
                End If
            ElseIf row = 6 Then
                ' The short name is written first as a fallback. It stays only when the
                ' recommendation code is none of the six listed below.
                Me.Label1.Text = obj.BrokerShortName.Trim
                If obj.Recommend = "B" Then
                    Me.Label1.Text = "ซื้อ"
                    Me.Label1.ForeColor = Color.Lime
                ElseIf obj.Recommend = "S" Then
                    Me.Label1.Text = "ขาย"
                    Me.Label1.ForeColor = Color.Red
                ElseIf obj.Recommend = "H" Then
                    Me.Label1.Text = "ถือ"
                    Me.Label1.ForeColor = Color.Yellow
                ElseIf obj.Recommend = "C" Then
                    Me.Label1.Text = "ทะยอยสะสม"
                    Me.Label1.ForeColor = Color.Yellow
                ElseIf obj.Recommend = "T" Then
                    Me.Label1.Text = "เก็งกำไร"
                    Me.Label1.ForeColor = Color.LightGreen
                ElseIf obj.Recommend = "N" Then
                    Me.Label1.Text = "ไม่ออกความเห็น"
                    Me.Label1.ForeColor = Color.White
                ElseIf obj.Recommend = "F" Then
                    Me.Label1.Text = "เต็มมูลค่า"
                    Me.Label1.ForeColor = Color.OrangeRed
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
    Dim oLeft, oTop As Long
   
    Try
            ' Raised on every press over the picture box, even outside the grid, so the host can
            ' mark this panel active.
            RaiseEvent Active()
            With oGridlist
                ' Everything below runs only when the grid's OnMouseDown returns True, and RowSel
                ' and ColSel are then read as the clicked cell.
                If (.OnMouseDown(e.X, e.Y)) Then
                    ' CByte is enough because the broker grid has eight rows and six columns.
                    row = CByte(.RowSel)
                    col = CByte(.ColSel)
                    ' Any accepted click first closes the popup. The branches below reopen it only
                    ' for broker and recommendation cells that hold a broker.
                    Me.GroupBox1.Visible = False

                    If m_SymbolList <> "" Then
                        ' The right button raises OpenWith and still goes on to the popup handling
                        ' below.
                        If e.Button = MouseButtons.Right Then
                            RaiseEvent OpenWith(m_SymbolList)
                        End If

                        ' Row 5 (broker) and row 6 (recommendation) open the detail popup just
                        ' below the clicked row, 20 px right of column 2's left edge.
                        If row = 5 AndAlso col > 1 Then
                            ' Stopping before restarting lets a click on another broker start a
                            ' fresh countdown instead of inheriting the remaining time of an
                            ' earlier popup.
                            Timer1.Stop()
                            If col = 2 Then
                                ' Column 2 maps to broker num, column 3 to num+1 and so on. A
                                ' click on an empty column returns without showing the popup.
                                If num > arrForecast.Count - 1 Then
                                    ' For example, with 7 brokers on page num = 5, a click in
                                    ' column 4 asks for index 7. Since 7 > 6, the handler returns
                                    ' and the popup stays hidden.
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num), clsForecast)
                                SetTextToLabelGroupBox()
                            ElseIf col = 3 Then
                                If num + 1 > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num + 1), clsForecast)
                                SetTextToLabelGroupBox()
                            ElseIf col = 4 Then
                                If num + 2 > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num + 2), clsForecast)
                                SetTextToLabelGroupBox()
                            ElseIf col = 5 Then
                                If num + 3 > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num + 3), clsForecast)
                                SetTextToLabelGroupBox()
                            ElseIf col = 6 Then
                                If num + 4 > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num + 4), clsForecast)
                                SetTextToLabelGroupBox()
                            End If
                            ' The anchor is cell (6,2) for every column, so the popup always opens
                            ' at the same spot below the broker row whichever broker was clicked.
                            oTop = CLng(.GetCellTop(6, 2))
                            oLeft = CLng(.GetCellLeft(6, 2) + 20)
                            'set Groupbox
                            Me.GroupBox1.Top = CInt(oTop)
                            Me.GroupBox1.Left = CInt(oLeft)
                            Me.GroupBox1.BringToFront()
                            ' Shown again after it has been moved, so it appears at its new
                            ' position rather than at the old one.
                            Me.GroupBox1.Visible = True

                        ElseIf row = 6 And col > 1 Then

                            Timer1.Stop()
                            If col = 2 Then
                                If num > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num), clsForecast)
                                SetTextToLabelGroupBox()
                            ElseIf col = 3 Then
                                If num + 1 > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num + 1), clsForecast)
                                SetTextToLabelGroupBox()
                            ElseIf col = 4 Then
                                If num + 2 > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num + 2), clsForecast)
                                SetTextToLabelGroupBox()
                            ElseIf col = 5 Then
                                If num + 3 > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num + 3), clsForecast)
                                SetTextToLabelGroupBox()
                            ElseIf col = 6 Then
                                If num + 4 > arrForecast.Count - 1 Then
                                    Return
                                End If
                                Timer1.Start()
                                Me.GroupBox1.Visible = True
                                obj = CType(arrForecast.Item(num + 4), clsForecast)
                                SetTextToLabelGroupBox()
                            End If
                            ' The recommendation row's popup anchors on row 7, directly below the
                            ' clicked row.
                            oTop = CLng(.GetCellTop(7, 2))
                            oLeft = CLng(.GetCellLeft(7, 2) + 20)
                            'set Groupbox
                            Me.GroupBox1.Top = CInt(oTop)
                            Me.GroupBox1.Left = CInt(oLeft)
                            Me.GroupBox1.BringToFront()
                            Me.GroupBox1.Visible = True
                        Else
                            ' Clicks on the headline rows, the label column or the target and date
                            ' rows leave the popup closed.
                            Me.GroupBox1.Visible = False
                        End If
                    Else
                        ' With no symbol loaded any click raises OpenWith with an empty symbol.
                        RaiseEvent OpenWith("")
                    End If
                    ' Clears the guard set by SelectedValueChanged, so a later Enter in the combo
                    ' box is handled again.
                    FlagKeyDown = False
                End If
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub


    Private Sub Combobox_Show()
        Try
            With oGridlist
                ' The combo box covers the first column of the top row, so it needs the grid's
                ' column and row sizes, which exist only after LoadControl has added them.
                ComboBox_AutoComplete.Width = .ColumnWidth(1)
                ComboBox_AutoComplete.Height = .RowHeight
                ComboBox_AutoComplete.Top = 0
                ComboBox_AutoComplete.Left = 0
                ' Upper-casing does not change an empty test. An empty box gets the "Enter"
                ' placeholder, and anything else is replaced by the stored symbol.
                If Me.ComboBox_AutoComplete.Text.ToUpper = "" Then
                    ComboBox_AutoComplete.Text = "Enter"
                Else
                    ComboBox_AutoComplete.Text = m_SymbolList
                End If
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Combobox_Show", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' The grid works out the cell under the pointer and raises the MouseOver and MouseLeave
        ' events handled at the end of the class.
        If Not oGridlist Is Nothing Then
            oGridlist.OnMouseOver(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Both grids paint onto the same picture box, the second one offset below the first by
    ''' SetPositionGrid.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Try
            ' Columns are drawn before rows for each grid, and the broker grid is drawn before the
            ' projection grid.
            oGridlist.DrawColumns(e.Graphics)
            oGridlist.DrawRows(e.Graphics)
            oGridlist2.DrawColumns(e.Graphics)
            oGridlist2.DrawRows(e.Graphics)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("PictureBox1_Paint", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Buttons are square with sides equal to the row height. Next sits two button widths from the
    ''' right edge, Previous two more widths to its left.
    ''' </summary>
    Private Sub SetPositonButton()
        Try
            BtPrevious.Height = oGridlist.RowHeight
            BtPrevious.Width = oGridlist.RowHeight
            ' For example, at 400 px wide with 20 px rows, Next sits at 360 and Previous at 320.
            BtPrevious.Left = Me.PictureBox1.Width - BtNext.Width * 2 - BtPrevious.Width * 2
            ' Both buttons share one top, computed from the broker grid height minus five rows and
            ' five pixels. With a height of 160 and 20 px rows that is 55.
            BtPrevious.Top = Me.oGridlist.Height - (oGridlist.RowHeight * 5) - 5
            BtNext.Height = oGridlist.RowHeight
            BtNext.Width = oGridlist.RowHeight
            BtNext.Left = Me.PictureBox1.Width - BtNext.Width * 2
            BtNext.Top = Me.oGridlist.Height - (oGridlist.RowHeight * 5) - 5
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetPositonButton", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Joins only the numeric exclusion entries with commas, e.g. {"16","abc","200"} gives
    ''' "16,200". No numeric entries give "".
    ''' </summary>
    Private Function InitialCategoryNews() As String
        Dim StrIDs As String = ""
        Dim strValue As New StringBuilder
        Try
            For Each Str As String In ExceptCatgory
                If IsNumeric(Str) Then
                    strValue.Append(Str)
                    strValue.Append(",")
                End If
            Next
            ' Drops the trailing comma that the loop leaves after the last ID.
            If strValue.ToString <> "" Then strValue.Remove(strValue.ToString.Length - 1, 1)
            StrIDs = strValue.ToString
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialCategoryNews ", ex.Message)
        End Try
        Return StrIDs
    End Function
    Private Sub GetWebSerVices()
        Try
            ' SymbolList returns m_SymbolList, so an empty symbol or a pending request makes this
            ' a no-op.
            If FlagGetWs = True And SymbolList <> "" Then
                ' Stays disabled until the completion handler's Finally, so the user cannot pick
                ' another symbol from the box mid-request.
                ComboBox_AutoComplete.Enabled = False
                ' One request is allowed in flight. The flag stays False until the completion
                ' handler's Finally, so a symbol changed during a load is requested once it ends. The
                ' argument is "SYMBOL|ids", where ids are the excluded news categories.
                m_RequestedSymbol = m_SymbolList
                WebServices.ReturnValueAsync(m_KeyAuth, "095", m_SymbolList & "|" & InitialCategoryNews())
                FlagGetWs = False
                ' Raised after the request has been started, with the fixed type label "SET".
                RaiseEvent StartGetWs(m_SymbolList, "SET")
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebSerVices", ex.Message)
        End Try
    End Sub
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
    Dim i, j, k As Integer
    Dim strDestForecast As String = ""
    Dim strDate As String = ""
    Dim SortDate As String
    Dim strSplitDestForecast() As String = Nothing
    Dim arrDate As New List(Of Date)
    Try
        ' Returning here still runs Finally: LoadComplete fires for the old symbol, FlagGetWs is
        ' set again, and the Finally block then requests the current symbol.
        If m_RequestedSymbol <> m_SymbolList Then Return
        ' Refreshes the shared Graphics before any cell is written or drawn for the new data.
        GetDC()
        arrForecast.Clear()
        ' A new symbol always starts on the first page of brokers.
        num = 0
        ' If the call failed or was cancelled, reading Result throws. The error goes to the outer
        ' Catch, and Finally still re-enables the box.
        strDestForecast = e.Result
        'Get Result
        strTemp = Split(strDestForecast, "|")
        ' Brokers are separated by ";". Each one is "broker#recommend#target#shortname#date", and
        ' fewer than five fields make the indexing throw into the inner Catch.
        item = Split(strTemp(1), ";")
        ' An empty broker part leaves arrForecast empty. The flow then goes straight to painting,
        ' which blanks all five columns.
        If item.Length > 0 AndAlso item(0) <> "" Then
            Try
                For i = 0 To item.Length - 1
                    ' Skips empty pieces such as the one produced by a trailing ";".
                    If item(i) = "" Then Continue For
                    obj = New clsForecast
                    strSplitDestForecast = Split(item(i), "#")
                    With obj
                        .Broker = strSplitDestForecast(0)
                        .Recommend = strSplitDestForecast(1)
                        .Target = strSplitDestForecast(2)
                        .BrokerShortName = strSplitDestForecast(3)
                        strDate = strSplitDestForecast(4)
                        ' Parsed under the en-US culture set in New and shown as dd/MM/yy. An
                        ' unparsable date throws and clears the panel through the inner Catch.
                        If strDate <> "" Then .StrDate = CDate(strDate).ToString("dd/MM/yy")
                    End With
                    arrForecast.Add(obj)
                Next

            Catch ex As Exception
                ' Same clearing as ClearGridlist, done inline, so a malformed entry leaves no mix
                ' of old and new brokers on screen.
                BtPrevious.Enabled = False
                BtPrevious.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                BtNext.Enabled = False
                BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                oGridlist.TextMatrix(1, 1) = ""
                For j = 2 To 6
                    oGridlist.TextMatrix(5, j) = ""
                    oGridlist.TextMatrix(6, j) = ""
                    oGridlist.TextMatrix(7, j) = ""
                    oGridlist.TextMatrix(8, j) = ""
                Next
                For k = 2 To 5
                    oGridlist2.TextMatrix(k, 2) = ""
                    oGridlist2.TextMatrix(k, 3) = ""
                    oGridlist2.TextMatrix(k, 4) = ""
                Next
                ' Returning here still runs the outer Finally, so LoadComplete is raised and the
                ' combo box is re-enabled even when an entry is malformed.
                Return
            End Try
        End If

        ' The news block below writes CateIDNews and TimeNews onto obj, so an empty broker list
        ' still needs an object.
        If obj Is Nothing Then obj = New clsForecast()
        ' PaintForecast reads item.Length to decide whether Next starts enabled, so it has to run
        ' while item still holds the broker entries, before item is reused for the projections
        ' below.
        Call PaintForecast()
        ' The 12 projection values are ordered by metric, then year: 0-2 net income, 3-5 EPS, 6-8
        ' dividend, 9-11 P/E. Each group of three maps to YEAR now, +1 and +2. DataIn relies on
        ' indexes 3-5 being EPS.
        item = Split(strTemp(3), ";")
        ' A projection part with fewer than twelve values makes item(i) throw an index error. It
        ' ends in the outer Catch before any cell is written.
        For i = 0 To 11
            ' Empty values become 0 and zeros become "-". The string is compared with 0
            ' numerically, so a non-numeric value raises and ends in the outer Catch, leaving the
            ' projection cells unchanged.
            If item(i) = "" Then item(i) = 0
        Next

        ' The comparison is numeric, so "0" and "0.00" both become "-" while "12.5" is kept as
        ' text.
        For i = 0 To 11
            If item(i) = 0 Then item(i) = "-"
        Next
        ' Rows are metrics and columns are years, so value index = (row − 2) × 3 + (column − 2).
        ' For example, cell (4,3) takes index 7, next year's dividend.
        oGridlist2.TextMatrix(2, 2) = item(0)
        oGridlist2.TextMatrix(2, 3) = item(1)
        oGridlist2.TextMatrix(2, 4) = item(2)
        oGridlist2.TextMatrix(3, 2) = item(3)
        oGridlist2.TextMatrix(3, 3) = item(4)
        oGridlist2.TextMatrix(3, 4) = item(5)
        oGridlist2.TextMatrix(4, 2) = item(6)
        oGridlist2.TextMatrix(4, 3) = item(7)
        oGridlist2.TextMatrix(4, 4) = item(8)
        oGridlist2.TextMatrix(5, 2) = item(9)
        oGridlist2.TextMatrix(5, 3) = item(10)
        oGridlist2.TextMatrix(5, 4) = item(11)
        ' News fields are ";"-separated: 0 the encoded headline, 1 its date and time, 2 the
        ' reference, 3 the source and 4 the category IDs.
        item = Split(strTemp(4), ";")
        'Check Haeding
        If item(1) <> "" Then
            'Prepare Display
            strDate = ""
            ' Cleared first so that a missing date leaves an empty bracket in the headline rather
            ' than text from a previous reply.
            SortDate = ""
            strDate = item(1)
            'Prepare Sort
            obj.CateIDNews = item(4)
            If strDate <> "" Then
                ' The headline shows date and time as dd/MM/yy HH:mm, while TimeNews keeps the
                ' year-first form used in m_NewID.
                SortDate = CDate(strDate).ToString("dd/MM/yy HH:mm")
                obj.TimeNews = CDate(strDate).ToString("yyyy/MM/dd")
            End If
            ' Headlines from the service arrive encoded and are decoded here. Live NH headlines in
            ' DataIn are shown as received.
            item(0) = "News[" + SortDate + "]" + " " + oEncryptDecrypt.Decode(item(0))
            ' m_NewID is "reference;yyyy/MM/dd;source", the same shape DataIn builds, and is what
            ' DoubleClickColumn hands out.
            m_NewID = item(2) & ";" & obj.TimeNews & ";" & item(3)
            oGridlist.TextMatrix(1, 1) = item(0)
            oGridlist.ForeColorMatrix(1, 1) = m_FontColor
            ' The headline is written with the FontColor setting and left alignment each time, so
            ' later colour changes through FontColor stay in effect.
            oGridlist.TextAlignMatrix(1, 1) = TextAlign.Left
        Else
            ' Without a headline the cell is cleared but m_NewID keeps its old value. The
            ' double-click handler needs text in this cell before raising DoubleClickColumn, so
            ' the old ID is not handed out.
            oGridlist.TextMatrix(1, 1) = ""
        End If

        ' Colours are applied after the text so that they cover the cells this reply filled.
        Call SetValueColor()
        Call SetDateTimeColor()
        Me.PictureBox1.Refresh()

    Catch ex As Exception
        RaiseEvent SendErrorMsg("Sub WebServices_ReturnValueCompleted", ex.Message)
    Finally
        ' Reports m_RequestedSymbol, which can differ from the current symbol when the reply was
        ' stale.
        RaiseEvent LoadComplete(m_RequestedSymbol, "SET")
        FlagGetWs = True
        ComboBox_AutoComplete.Enabled = True
        ComboBox_AutoComplete.SelectionLength = 0
        ' For example: while A is loading, the user picks B. The setter stores B, but
        ' GetWebSerVices does nothing because FlagGetWs is False. A's reply is discarded at the
        ' top, and this line then requests B.
        If m_RequestedSymbol <> m_SymbolList AndAlso CheckInAutoComplete(m_SymbolList) Then Call GetWebSerVices()
    End Try
    End Sub
    Private Sub SortForecastByDate(ByVal strSort As List(Of Date))
        Dim SortDate As String = ""
        Try
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SortForecastByDate ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Normalises a date to "yyyy-MM-dd". A day-first "dd/MM/yy" input is detected by a
    ''' two-character first part, e.g. "19/11/09" gives "2009-11-19". A first part of any other
    ''' length is read as year-first.
    ''' </summary>
    Private Function SetNormalizeFormatDate(ByVal strDate As String) As String
    Dim YY As String
    Dim MM As String
    Dim DD As String

    Dim c_YY As String
    Dim c_MM As String
    Dim tDate() As String = Nothing
    ' Empty input returns "". Input with neither "-" nor "/" leaves tDate empty, the split
    ' indexing fails, the error is reported, and the result is "--".
    If strDate = "" Then Return ""
    Try
        'Way  yyyy-MM-dd
        If InStr(strDate, "-") <> 0 Then
            ' A year-first input such as "yyyy-MM-dd" splits into year, month and day. The checks
            ' below detect the order from the length of the first part.
            tDate = strDate.Split("-")
        ElseIf InStr(strDate, "/") <> 0 Then
            'Way  dd/MM/yy and dd/MM/yyyy
            tDate = strDate.Split("/")
        End If
        ' DD and MM are first read as if the input were day-first. The Else branch re-reads all
        ' three parts when the first part is not two characters long.
        DD = Trim(tDate(0))
        MM = Trim(tDate(1))
        YY = Trim(tDate(2))
        If DD.Length = 2 Then 'DD/MM/yy
            ' With an empty third part the year stays empty, so day-first input returns "-MM-DD".
            If tDate(2) = "" Then
                'return Date Empty
            Else
                If YY.Length = 2 Then
                    ' Keeps the two-digit year so the century can be dropped by one without losing
                    ' the original digits.
                    c_YY = Mid(YY, 1, 2)
                    ' A two-digit year takes the current century, e.g. "09" gives "2009". If that
                    ' lands after the current year it moves back one century, so in 2024 "30"
                    ' becomes "1930".
                    c_MM = Mid(Now.Year, 1, 2)
                    YY = c_MM & YY
                    If CType(YY, Integer) > Now.Year Then
                        YY = CType(c_MM, Integer) - 1 & c_YY
                    End If
                ElseIf YY.Length = 4 Then
                    ' Four-digit years above 2500 are taken as Buddhist Era and shifted by 543,
                    ' e.g. 2552 becomes 2009.
                    If CType(YY, Double) > 2500 Then
                        YY = CType(YY, Integer) - 543
                    End If
                End If
            End If
        Else
            ' Year-first path: the parts are taken in reading order, with the same two-digit and
            ' Buddhist Era year rules as the day-first path.
            YY = Trim(tDate(0))
            MM = Trim(tDate(1))
            DD = Trim(tDate(2))
            If tDate(0) <> "" Then
                If YY.Length = 2 Then
                    c_YY = Mid(YY, 1, 2)
                    c_MM = Mid(Now.Year, 1, 2)
                    YY = c_MM & YY
                    If CType(YY, Integer) > Now.Year Then
                        YY = CType(c_MM, Integer) - 1 & c_YY
                    End If
                ElseIf YY.Length = 4 Then
                    If CType(YY, Double) > 2500 Then
                        YY = CType(YY, Integer) - 543
                    End If
                End If
            End If
        End If
    Catch ex As Exception
        RaiseEvent SendErrorMsg("Function SetNormalizeFormatDate", ex.Message)
    End Try

        ' The ISO-like order is what lets IsDate and the date conversion in DataIn parse the
        ' result the same way regardless of day/month order.
        Return YY & "-" & MM & "-" & DD
    End Function
    ''' <summary>
    ''' Shows up to five brokers from offset num in columns 2-6. For example, with 7 entries and num
    ''' 5, columns 2-3 are filled, Previous is enabled, and columns 4-6 are blanked.
    ''' </summary>
    Private Sub PaintForecast()
    Dim i, j As Integer
        Try
            j = 2
            ' Button states are first set here only for the first page. On later pages they come
            ' from the loop below and from the paging click handlers.
            If num = 0 Then
                ' item still holds the raw broker entries, so a trailing empty piece counts.
                ' "a;b;c;d;e;" gives 6 and enables Next. The loop then reaches the last broker at
                ' i = 4 and disables both buttons again.
                If item.Length <= 5 Then
                    BtPrevious.Enabled = False
                    BtPrevious.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                    BtNext.Enabled = False
                    BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                Else
                    BtPrevious.Enabled = False
                    BtPrevious.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                    BtNext.Enabled = True
                    BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#E0E0E0")
                End If
            End If
            For i = 0 + num To num + 4
            ' Reaching the last broker decides the final button state. From index 5 on, an earlier
            ' page exists, so Previous is enabled; on the first page both buttons stay off.
            If i = arrForecast.Count - 1 Then
                If i >= 5 Then
                    BtPrevious.Enabled = True
                    BtPrevious.BackColor = System.Drawing.ColorTranslator.FromHtml("#E0E0E0")
                    BtNext.Enabled = False
                    BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                Else
                    BtPrevious.Enabled = False
                    BtPrevious.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                    BtNext.Enabled = False
                    BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                End If
            End If
            ' Past the last entry the remaining columns from j to 6 are cleared and painting
            ' stops, so a short last page shows no stale brokers.
            If i > arrForecast.Count - 1 Then
                BtNext.Enabled = False
                BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
                ' Continues from the first unfilled column. For example, 3 brokers on the first
                ' page fill columns 2-4, and this loop clears columns 5 and 6.
                For j = j To 6
                    oGridlist.TextMatrix(5, j) = ""
                    oGridlist.TextMatrix(6, j) = ""
                    oGridlist.TextMatrix(7, j) = ""
                    oGridlist.TextMatrix(8, j) = ""
                Next
                Return
            Else
                'Paint
                obj = CType(arrForecast.Item(i), clsForecast)
            End If
            'Color Broker And Recommend
            If obj.Recommend = "B" Then
                oGridlist.ForeColorMatrix(5, j) = Color.Lime
                oGridlist.ForeColorMatrix(6, j) = Color.Lime
            ElseIf obj.Recommend = "S" Then
                oGridlist.ForeColorMatrix(5, j) = Color.Red
                oGridlist.ForeColorMatrix(6, j) = Color.Red
            ElseIf obj.Recommend = "H" Or obj.Recommend = "C" Then
                oGridlist.ForeColorMatrix(5, j) = System.Drawing.Color.Yellow
                oGridlist.ForeColorMatrix(6, j) = System.Drawing.Color.Yellow
            ElseIf obj.Recommend = "T" Then
                oGridlist.ForeColorMatrix(5, j) = Color.LightGreen
                oGridlist.ForeColorMatrix(6, j) = Color.LightGreen
            ElseIf obj.Recommend = "N" Then
                oGridlist.ForeColorMatrix(5, j) = System.Drawing.Color.White
                oGridlist.ForeColorMatrix(6, j) = System.Drawing.Color.White
            ElseIf obj.Recommend = "F" Then
                oGridlist.ForeColorMatrix(5, j) = System.Drawing.Color.OrangeRed
                oGridlist.ForeColorMatrix(6, j) = System.Drawing.Color.OrangeRed
            End If

            oGridlist.TextMatrix(5, j) = obj.Broker
            ' Row 6 shows the raw one-letter code. The popup opened from this row replaces it with
            ' a full phrase.
            oGridlist.TextMatrix(6, j) = obj.Recommend
            oGridlist.TextMatrix(7, j) = obj.Target
            oGridlist.TextMatrix(8, j) = obj.StrDate

                ' j moves one column per broker shown, so at the end of the page it points at the
                ' first unused column.
                j = j + 1
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("PaintForecast", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Exact, case-sensitive lookup in the custom source. Callers upper-case the text first, so the
    ''' source list must hold upper-case symbols.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
    Try
        If text <> "" Then
            If Me.ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then
                Return True
            End If
        End If
    Catch ex As Exception
        RaiseEvent SendErrorMsg("CheckInAutoComplete", ex.Message)
    End Try

        Return False
    End Function
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                ' With autocomplete on, the box is an editable dropdown that suggests entries;
                ' with it off, the box is a plain text field with no suggestions.
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("initialAutoComplete", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Moves a page of five brokers. PaintForecast then disables Next if that page reaches the end.
    ''' </summary>
    Private Sub BtNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtNext.Click
        Try
            Timer1.Stop()
            Me.GroupBox1.Visible = False
            ' Next is disabled once the last page is shown, so each click moves num only onto a
            ' page that holds at least one broker.
            num = num + 5
            PaintForecast()
            ' Set after PaintForecast and overriding it, because a page reached with Next always
            ' has an earlier page.
            BtPrevious.Enabled = True
            BtPrevious.BackColor = System.Drawing.ColorTranslator.FromHtml("#E0E0E0")
            Me.PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("BtNext_Click", ex.Message)
        End Try
    End Sub

    Private Sub BtPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtPrevious.Click
        Try
            Timer1.Stop()
            Me.GroupBox1.Visible = False
            ' Previous is enabled only when num is at least 5, so num stays at or above 0.
            num = num - 5
            PaintForecast()
            ' Set after PaintForecast, because going back always leaves a later page to return to.
            BtNext.Enabled = True
            BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#E0E0E0")
            Me.PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("BtPrevious_Click", ex.Message)
        End Try
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try

            ' Every picture box size change goes through Resizegrid, which does nothing until
            ' LoadControl has finished.
            Call Resizegrid()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("PictureBox1_Resize", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Widths follow the same percentages as LoadControl but never drop below the measured
    ''' minimums, so narrow windows keep text readable.
    ''' </summary>
    Private Sub Resizegrid()
    Dim i As Long
        Try
            ' A zero width or height, as when the window is minimised, skips all layout.
            If PictureBox1.Width > 0 And PictureBox1.Height > 0 And Me.loaded Then
                'oGridlist1
                i = Math.Round(((SizeCol1 * PictureBox1.Width) / 100))
                ' For example, at 300 px the first column would get 75. If the label sample
                ' measured 90, the column stays at 90, and the broker columns and projection
                ' columns are clamped the same way.
                If i < arrMinWidthColumn(0) Then i = arrMinWidthColumn(0)
                oGridlist.ColumnWidth(1) = i
                For j As Integer = 2 To 6
                    i = Math.Round(((SizeCol2 * PictureBox1.Width) / 100))
                    If i < arrMinWidthColumn(j - 1) Then i = arrMinWidthColumn(j - 1)
                    oGridlist.ColumnWidth(j) = i
                Next

                'oGridlist2
                For j As Integer = 1 To 4
                    i = Math.Round(((SizeCol1 * PictureBox1.Width) / 100))
                    If i < arrMinWidthColumn2(j - 1) Then i = arrMinWidthColumn2(j - 1)
                    oGridlist2.ColumnWidth(j) = i
                Next
                ' Keeps the combo box over the top-left cell at the new column width and row
                ' height.
                ComboBox_AutoComplete.Top = oGridlist.Height - oGridlist.RowHeight * 8
                ComboBox_AutoComplete.Left = 0
                ComboBox_AutoComplete.Width = oGridlist.ColumnWidth(1)
                ComboBox_AutoComplete.Height = oGridlist.RowHeight

                ' Grid placement runs after the column widths and before the buttons, because
                ' SetPositionGrid uses the broker grid size and SetPositonButton its row height.
                Call SetPositionGrid()
                Call SetPositonButton()
                ' Recreated after every resize so the direct DrawCell calls in the timers and
                ' mouse handlers use a Graphics taken after the new size.
                Call GetDC()
                Me.PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Resizegrid", ex.Message)
        End Try
    End Sub

    Private Sub SetPositionGrid()
        ' The projection grid sits 10 px below the broker grid and shares its left edge.
        oGridlist2.TopPos = oGridlist.Height + 10
        ' Both grids share the left edge, so their columns line up under the same left border.
        oGridlist2.LeftPos = oGridlist.LeftPos
    End Sub

#End Region

    ''' <summary>
    ''' Minimum widths come from measuring the sample texts in the current font, so this must run
    ''' again after any font name or size change.
    ''' </summary>
    Private Sub SetMinColumnWidth()
    Dim i As Integer
    Dim s As SizeF
        Try
            ' The font is built from the current name and size and disposed at the end, so only
            ' the measured widths remain.
            Dim f As Font = New Font(m_FontName, m_FontSize)
            For i = 1 To 6
                ' Measures with the shared gDC, which GetDC must have created before this runs.
                s = gDC.MeasureString(arrTextColumn(i - 1), f)
                arrMinWidthColumn(i - 1) = Math.Round(s.Width)
            Next
            For i = 1 To 4
                s = gDC.MeasureString(arrTextColumn2(i - 1), f)
                arrMinWidthColumn2(i - 1) = Math.Round(s.Width)
            Next
            f.Dispose()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetMinColumnWidth", ex.Message)
        End Try
    End Sub

   
    ''' <summary>
    ''' Returns False when any numeric category ID in the ";"-list is in ExceptCatgory. An empty
    ''' exclusion list always accepts. The match is exact string equality, so "016" does not match
    ''' "16".
    ''' </summary>
    Private Function ChkCategoryIDNews(ByVal strCateDataIn As String) As Boolean
    Dim arrstring() As String
    Dim I As Integer
        Try

            If _ExceptCatgory.Count > 0 Then
                ' The IDs arrive ";"-separated. Non-numeric pieces such as "" or "Y" are skipped,
                ' so "5;16" with an exclusion list of {"16"} is rejected.
                arrstring = strCateDataIn.Split(";")
                For I = 0 To UBound(arrstring)
                    If IsNumeric(arrstring(I)) = True Then
                        If _ExceptCatgory.Contains(arrstring(I)) Then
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
    ''' Accepts "LE" price messages and "NH" news messages for the current symbol. Any other type
    ''' returns without repainting.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
    Dim strValue, strDate, strDateTime As String
    Dim aryAskCur As String
    Dim aryBidCur, aryLastCur As String
    Dim aryNetChange As String
    Dim aryVol As String
    Dim aryBidVol As String
    Dim strCateDataIn As String
        Try
            If SymbolList <> "" Then
                If text = "" Then Return
                ' Messages are dropped while a request is in flight (FlagGetWs False). Otherwise a
                ' live update could be overwritten when the reply lands.
                If Not FlagGetWs Then Return
            Else
                Return
            End If
            ' Recreates the shared Graphics before any direct drawing triggered by this message.
            GetDC()
            Dim oMsg As BroadcastMsg.Message
            oMsg = New BroadcastMsg.Message
            ' The message object parses the raw text, and its type and fields are then read with
            ' MsgType and GetValue.
            oMsg.DataInMsg(text)
            strValue = ""
            aryAskCur = ""
            aryBidCur = ""
            aryLastCur = ""
            aryNetChange = ""
            aryVol = ""
            aryBidVol = ""
            strCateDataIn = ""
            ' Live prices need the projection block from the last completed request (strTemp(3)),
            ' because P/E is derived from its EPS values. Before the first reply nothing is
            ' updated.
            If Not (strTemp Is Nothing) AndAlso Not (strTemp(3) Is Nothing) Then
                ' Re-split on each message from the stored reply, so the "-" text written into the
                ' cells never feeds back into the calculation.
                item = Split(strTemp(3), ";")
                If oMsg.MsgType = "LE" Then
                    strValue = oMsg.GetValue(BroadcastMsg.Message.SET_LE.SECURITY_SYMBOL)
                    If strValue = SymbolList Then
                        ' Indexes 3-5 are EPS for this year and the next two. Empty values become
                        ' 0 so that the zero tests below treat them as missing.
                        If item(3) = "" Then item(3) = 0
                        If item(4) = "" Then item(4) = 0
                        If item(5) = "" Then item(5) = 0
                        ' Keeps the P/E text currently shown for this year, to decide whether to
                        ' flash.
                        aryAskCur = Me.oGridlist2.TextMatrix(5, 2)
                        If item(3) <> 0 Then
                            ' P/E is recomputed from the live close price and this year's EPS
                            ' (item 3), e.g. close 36.00 / EPS 1.20 gives "30.000". A zero or
                            ' empty EPS gives 0, which later shows as "-".
                            aryBidCur = CType(oMsg.GetValue(BroadcastMsg.Message.SET_LE.CLOSE_PRICE) / (item(3)), Double).ToString("#,##0.000")
                        Else
                            ' Assigning 0 to the String variable stores "0". The numeric tests and
                            ' the "-" replacement below then treat it as zero.
                            aryBidCur = 0
                        End If

                        ' The text is compared with the cell before it is overwritten, so the cell
                        ' flashes only when the shown P/E changes and the new value is not zero.
                        If aryAskCur <> aryBidCur Then
                            If aryBidCur <> 0 Then
                                Timer2.Start()
                            End If
                        End If
                        ' Next year's P/E uses EPS index 4 and flashes through Timer3 in column 3.
                        aryLastCur = Me.oGridlist2.TextMatrix(5, 3)
                        If item(4) <> 0 Then
                            aryNetChange = CType(oMsg.GetValue(BroadcastMsg.Message.SET_LE.CLOSE_PRICE) / (item(4)), Double).ToString("#,##0.000")
                        Else
                            aryNetChange = 0
                        End If
                        If aryLastCur <> aryNetChange Then
                            If aryNetChange <> 0 Then
                                Timer3.Start()
                            End If
                        End If
                        ' The P/E two years out uses EPS index 5 and flashes through Timer4 in
                        ' column 4.
                        aryVol = Me.oGridlist2.TextMatrix(5, 4)
                        If item(5) <> 0 Then
                            aryBidVol = CType(oMsg.GetValue(BroadcastMsg.Message.SET_LE.CLOSE_PRICE) / (item(5)), Double).ToString("#,##0.000")
                        Else
                            aryBidVol = 0
                        End If
                        If aryVol <> aryBidVol Then
                            If aryBidVol <> 0 Then
                                Timer4.Start()

                            End If
                        End If
                        ' The colour is reapplied on every price update, so these cells always
                        ' follow ValueColor.
                        Me.oGridlist2.ForeColorMatrix(5, 2) = m_ValueColor
                        Me.oGridlist2.ForeColorMatrix(5, 3) = m_ValueColor
                        Me.oGridlist2.ForeColorMatrix(5, 4) = m_ValueColor

                        ' Placeholders are set last, after the comparisons above, so a missing EPS
                        ' shows "-" as the projections do.
                        If aryBidCur = 0 Then aryBidCur = "-"
                        If aryNetChange = 0 Then aryNetChange = "-"
                        If aryBidVol = 0 Then aryBidVol = "-"
                        oGridlist2.TextMatrix(5, 2) = aryBidCur
                        oGridlist2.TextMatrix(5, 3) = aryNetChange
                        oGridlist2.TextMatrix(5, 4) = aryBidVol
                    End If
                ElseIf oMsg.MsgType = "NH" Then
                    'check
                    strValue = oMsg.GetValue(BroadcastMsg.Message.NEWS_NH.SECURITY_SYMBOL)
                    ' Categories are read before the symbol check; ChkCategoryIDNews needs them
                    ' only for a matching symbol.
                    strCateDataIn = oMsg.GetValue(BroadcastMsg.Message.NEWS_NH.CATEGORY_ID)
                    If strValue = m_SymbolList Then
                        If ChkCategoryIDNews(strCateDataIn) Then
                            Dim Arydate, Arytime As String
                            Dim sDateTime As String
                            Dim sTime As System.DateTime
                            Dim strDateTemp As String = ""
                            Dim SortDate As String = ""
                            Dim StrDateSort As String = ""
                            strDateTime = ""
                            Arydate = ""
                            Arytime = ""
                            sDateTime = Nothing
                            strDateTemp = ""
                            StrDateSort = ""
                            ' Expected in the form "dd/MM/yy HH:mm": characters 1-8 are the date
                            ' and everything from character 10 is the time.
                            strDateTime = oMsg.GetValue(BroadcastMsg.Message.NEWS_NH.DATETIME)
                            If strDateTime <> "" Then
                                'Prepaire Display
                                Arydate = Mid(strDateTime, 1, 8)
                                ' Normalised to year-month-day so the IsDate test and the Date
                                ' conversion below read day and month correctly.
                                Arydate = SetNormalizeFormatDate(Arydate)
                                StrDateSort = Arydate
                                Arytime = Mid(strDateTime, 10).Trim
                                ' Once normalised, the date is redisplayed as dd/MM/yy to match
                                ' the service headline format.
                                If IsDate(Arydate) Then

                                    '"When Date is string 18 Jun 2006"
                                    sTime = Arydate
                                    Arydate = sTime.ToString("dd/MM/yy")
                                End If
                                sDateTime = Arydate & " " & Arytime
                                strDateTemp = sDateTime
                            End If
                            ' A missing date gives "News[]" followed by the detail text.
                            item(0) = "News[" & strDateTemp & "]" & " " & oMsg.GetValue(BroadcastMsg.Message.NEWS_NH.NEWS_DETAIL)
                            ' The identifier uses the year-first date with slashes. Without a date
                            ' its middle part is empty.
                            If IsDate(StrDateSort) Then
                                sTime = StrDateSort
                                StrDateSort = sTime.ToString("yyyy/MM/dd")
                            End If
                            Me.m_NewID = oMsg.GetValue(BroadcastMsg.Message.NEWS_NH.REFERENCE_CATEGORY) & ";" & StrDateSort & ";" & oMsg.GetValue(BroadcastMsg.Message.NEWS_NH.SOURCE)
                            oGridlist.TextAlignMatrix(1, 1) = TextAlign.Left
                            oGridlist.TextMatrix(1, 1) = item(0)
                            oGridlist.ForeColorMatrix(1, 1) = m_FontColor
                        End If
                    End If
                Else
                    Return
                End If
                ' Only LE and NH messages reach this refresh. Other message types returned above
                ' without repainting.
                Me.PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Two ticks per click: the first keeps the popup visible, the second hides it and stops the
    ''' timer. The popup therefore disappears about two seconds after the click.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    Dim oLeft, oTop As Long
        Try
            If FlagFlashActive = False Then
                ' Row is read at tick time, so the popup is placed below whichever row was clicked
                ' last.
                If row = 5 Then
                    oTop = CLng(Me.oGridlist.GetCellTop(6, 2))
                    oLeft = CLng(Me.oGridlist.GetCellLeft(6, 2) + 20)
                ElseIf row = 6 Then
                    oTop = CLng(Me.oGridlist.GetCellTop(7, 2))
                    oLeft = CLng(Me.oGridlist.GetCellLeft(7, 2) + 20)
                End If
                'set Groupbox
                Me.GroupBox1.Top = CInt(oTop)
                Me.GroupBox1.Left = CInt(oLeft)
                Me.GroupBox1.Visible = True
                FlagFlashActive = True
            Else
                Me.GroupBox1.Visible = False
                FlagFlashActive = False
                Me.Timer1.Stop()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Timer1_Tick", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' One flash per start: the first tick paints the cell Coral, the next restores the background
    ''' and stops the timer. The cell is drawn directly so the whole picture box is not repainted.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Try
            ' The test compares against the current BgColor. If BgColor changes mid-flash, the
            ' restore tick does not match and repaints Coral once more.
            If Me.oGridlist2.BackColorMatrix(5, 2) = m_BgColor Then
                Me.oGridlist2.BackColorMatrix(5, 2) = System.Drawing.Color.Coral
                Me.oGridlist2.DrawCell(5, 2, gDC)
            Else
                Me.oGridlist2.BackColorMatrix(5, 2) = m_BgColor
                Me.oGridlist2.DrawCell(5, 2, gDC)
                ' Stops the timer that raised the tick, so each start gives exactly one Coral and
                ' restore pair.
                sender.stop()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Timer2_Tick", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same one-flash cycle as Timer2, for next year's P/E cell (5,3).
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Try
            If Me.oGridlist2.BackColorMatrix(5, 3) = m_BgColor Then

                Me.oGridlist2.BackColorMatrix(5, 3) = System.Drawing.Color.Coral
                Me.oGridlist2.DrawCell(5, 3, gDC)
            Else

                Me.oGridlist2.BackColorMatrix(5, 3) = m_BgColor
                Me.oGridlist2.DrawCell(5, 3, gDC)
                sender.stop()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Timer3_Tick", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same one-flash cycle as Timer2, for the P/E cell two years out (5,4).
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        Try
            If Me.oGridlist2.BackColorMatrix(5, 4) = m_BgColor Then

                Me.oGridlist2.BackColorMatrix(5, 4) = System.Drawing.Color.Coral
                Me.oGridlist2.DrawCell(5, 4, gDC)
            Else

                Me.oGridlist2.BackColorMatrix(5, 4) = m_BgColor
                Me.oGridlist2.DrawCell(5, 4, gDC)
                sender.stop()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Timer4_Tick", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter is handled here only when autocomplete is on. KeyPress handles it when autocomplete is
    ''' off, so each Enter is processed once.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
       Try
            ' KeyDown runs for every key, but only an Enter with autocomplete on and no pending
            ' guard goes through the symbol check.
            If e.KeyCode = Keys.Enter And m_AutoComplete And Not FlagKeyDown Then
                FlagMouseWheel = False
                Dim text As String = ""
                ' Upper-cased and trimmed, so " abc " is looked up as "ABC".
                text = ComboBox_AutoComplete.Text.ToUpper.Trim
                If text <> "" Then
                    ' "Enter" is the placeholder text. Confirming it, an empty box or an unknown
                    ' symbol clears the symbol and the grids.
                    If text = "ENTER" Then
                        ' Setting "" changes the symbol but starts no request, because "" is never
                        ' in the autocomplete source.
                        SymbolList = ""
                        ComboBox_AutoComplete.Text = "Enter"
                        ComboBox_AutoComplete.Focus()
                        ClearGridlist()
                        FlagMouseWheel = False
                        PictureBox1.Refresh()
                    Else
                        If CheckInAutoComplete(text) Then
                            ' The setter loads only when the value changes, so pressing Enter on
                            ' the symbol already shown does not reload it.
                            SymbolList = text
                        Else
                            SymbolList = ""
                            ComboBox_AutoComplete.Text = "Enter"
                            ComboBox_AutoComplete.Focus()
                            ClearGridlist()
                            FlagMouseWheel = False
                            PictureBox1.Refresh()
                        End If
                    End If
                Else
                    SymbolList = ""
                    ComboBox_AutoComplete.Text = "Enter"
                    ComboBox_AutoComplete.Focus()
                    ClearGridlist()
                    FlagMouseWheel = False
                    PictureBox1.Refresh()
                End If
            End If
            ' Cleared after every key, so the guard that SelectedValueChanged set covers only the
            ' next Enter.
            FlagKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("ComboBox1_KeyDown", ex.Message)
        End Try
    End Sub
    Private Sub ClearGridlist()
    Dim j, k As Short
        Try
            ' Resets only what is shown. arrForecast, num, m_NewID and the year headers keep their
            ' values until the next reply.
            BtPrevious.Enabled = False
            BtNext.Enabled = False
            BtPrevious.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
            BtNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#808080")
            oGridlist.TextMatrix(1, 1) = ""
            For j = 2 To 6
                oGridlist.TextMatrix(5, j) = ""
                oGridlist.TextMatrix(6, j) = ""
                oGridlist.TextMatrix(7, j) = ""
                oGridlist.TextMatrix(8, j) = ""
            Next
            For k = 2 To 5
                oGridlist2.TextMatrix(k, 2) = ""
                oGridlist2.TextMatrix(k, 3) = ""
                oGridlist2.TextMatrix(k, 4) = ""
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("ClearGridlist", ex.Message)
        End Try
    End Sub
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Try
            ' Character 13 is the Enter key. This path runs only with autocomplete off, which
            ' mirrors the KeyDown handler.
            If Asc(e.KeyChar) = 13 And Not m_AutoComplete Then
                FlagMouseWheel = False
                Dim text As String = ""
                text = ComboBox_AutoComplete.Text.ToUpper.Trim
                If text <> "" Then
                    If text = "ENTER" Then
                        SymbolList = ""
                        ComboBox_AutoComplete.Text = "Enter"
                        ComboBox_AutoComplete.Focus()
                        ClearGridlist()
                        FlagMouseWheel = False
                        PictureBox1.Refresh()
                    Else
                        If CheckInAutoComplete(text) Then
                            SymbolList = text
                        Else
                            SymbolList = ""
                            ComboBox_AutoComplete.Text = "Enter"
                            ComboBox_AutoComplete.Focus()
                            ClearGridlist()
                            FlagMouseWheel = False
                            PictureBox1.Refresh()
                        End If
                    End If
                Else
                    SymbolList = ""
                    ComboBox_AutoComplete.Text = "Enter"
                    ComboBox_AutoComplete.Focus()
                    ClearGridlist()
                    FlagMouseWheel = False
                    PictureBox1.Refresh()
                End If
            End If
            FlagKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_KeyPress", ex.Message)
        End Try
    End Sub
    Private Sub ComboBox_AutoComplete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseDown
        Try
            If Not oGridlist Is Nothing Then
                ' Dragging is offered only while no request is pending and a symbol other than the
                ' placeholder is loaded.
                If FlagGetWs = True AndAlso m_SymbolList <> "" AndAlso m_SymbolList <> "Enter" Then
                    RaiseEvent Drag(m_SymbolList, m_NorMalColor)
                End If
            End If
            ' Raised on every press in the symbol box, as the grid MouseDown does for the picture
            ' box.
            RaiseEvent Active()
            
           
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_MouseDown ", ex.Message)
        End Try

    End Sub
    Private Sub ComboBox_AutoComplete_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseUp
        Try
            ' The box is enabled on every mouse release in it.
            ComboBox_AutoComplete.Enabled = True
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseUp ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Wheel scrolling over the closed box changes the selection. The flag stops
    ''' SelectedValueChanged from loading each symbol scrolled past.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        Try
            ' Wheel scrolling inside an open list does not set the flag, so a selection made there
            ' still loads.
            If ComboBox_AutoComplete.DroppedDown = True And ComboBox_AutoComplete.Visible = True Then
                FlagMouseWheel = False
            Else
                FlagMouseWheel = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_MouseWheel", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Selecting from the dropdown loads the symbol immediately and sets FlagKeyDown, so the Enter
    ''' that confirms the same choice is not handled twice in KeyDown.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Try
            ' With autocomplete off, selections never load; only Enter in KeyPress does.
            If m_AutoComplete And Not FlagMouseWheel Then
                ' Set before the symbol check, so the Enter that confirms this same choice is
                ' skipped in KeyDown even when the symbol turns out to be unknown.
                FlagKeyDown = True
                Dim text As String = ""
                text = ComboBox_AutoComplete.Text.ToUpper.Trim
                If text <> "" Then
                    If text = "ENTER" Then
                        SymbolList = ""
                        ComboBox_AutoComplete.Text = "Enter"
                        ComboBox_AutoComplete.Focus()
                        ClearGridlist()
                        PictureBox1.Refresh()
                    Else
                        If CheckInAutoComplete(text) Then
                            SymbolList = text
                        Else
                            SymbolList = ""
                            ComboBox_AutoComplete.Text = "Enter"
                            ComboBox_AutoComplete.Focus()
                            ClearGridlist()
                            PictureBox1.Refresh()
                        End If
                    End If
                Else
                    SymbolList = ""
                    ComboBox_AutoComplete.Text = "Enter"
                    ComboBox_AutoComplete.Focus()
                    ClearGridlist()
                    PictureBox1.Refresh()
                End If
                FlagMouseWheel = False
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("ComboBox1_SelectedValueChanged", ex.Message)
        End Try
    End Sub

    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Dim IsRealnews As Boolean
        Try
            ' Raised for every cell the pointer leaves, before the headline check.
            RaiseEvent MouseLeaveColumn(False)
            IsRealnews = False
            
            ' Only the headline row gets its cell repainted on leave; other rows just get the
            ' default cursor back.
            If Row = 1 Then
                IsRealnews = True
            Else
                Me.PictureBox1.Cursor = Cursors.Default
            End If

            If IsRealnews Then
                GetDC()
                Me.PictureBox1.Cursor = Cursors.Default
                Me.oGridlist.BackColorMatrix(Row, Col) = m_BgColor
                ' Drawn directly with gDC, so only this cell changes without a full refresh.
                Me.oGridlist.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", ex.Message)
        End Try
    End Sub
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
    Dim IsRealnews As Boolean
        Try
            IsRealnews = False
            ' Numeric cell text is not reported, so tooltips are raised only for labels and names.
            If Me.oGridlist.TextMatrix(Row, Col) <> "" AndAlso IsNumeric(Me.oGridlist.TextMatrix(Row, Col).Trim) = False Then
                RaiseEvent MouseOverColumn(Me.oGridlist.TextMatrix(Row, Col).Trim)
            End If

            ' A headline row that holds text shows a hand cursor as a hint that it can be
            ' double-clicked.
            If Row = 1 Then
                ' The check reads column 1 of row 1, the cell that holds the headline text.
                If Me.oGridlist.TextMatrix(Row, 1) <> "" Then
                    IsRealnews = True
                End If
            Else
                Me.PictureBox1.Cursor = Cursors.Default
            End If

            If IsRealnews Then
                GetDC()
                Me.PictureBox1.Cursor = Cursors.Hand
                ' Hover sets the same BgColor as leave, so the visible change is the hand cursor.
                ' The direct redraw keeps the cell painted between refreshes.
                Me.oGridlist.BackColorMatrix(Row, Col) = m_BgColor
                Me.oGridlist.DrawCell(Row, Col, gDC)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
        End Try
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Feeds one fixed NH message through DataIn. It updates the headline only when its symbol
        ' matches the current one, its categories pass ChkCategoryIDNews and no request is
        ' pending.
        DataIn("NH,PTT#- -PTT คุยมีเงินสดในมือ 6 - 7 พันลบ.  เล็งเจรจาขอซื้อกิจการ 4 - 5 ดีลในเอเชีย เน้นขนส่ง-โลจิสติกส์-เหมืองถ่านหิน#19/11/09 11:37#2177799#0200#5000;4300;0;0;0#TRANS#T#F#16#0#Y;;")
    End Sub
End Class
