' Shows a ranking grid for one value id, where each row holds a rank, a symbol and a value fetched
' from a web service. The host sets ValueId, Symbol and MarketType and then calls ShowData.
' ShowData sends a request only when one of those three keys changed since the last request;
' otherwise it just scrolls back to the remembered row. The reply arrives asynchronously in
' ws_ReturnValueCompleted, which fills the grid through DrawData, highlights the current symbol's
' row and scrolls to it. Fonts, colors and web service settings are all copied from the
' ucFundamentalStatus given to the constructor.
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.EncryptCharacter

Public Class frmRanking
    Private WithEvents oGridDetail As StockGridList
    Private WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service
    Private wcFund As ucFundamentalStatus

    Private ColumnLength As Integer = 3
    ''' <summary>
    ''' The keys used by the last request. ShowData compares them with the m_ fields to decide
    ''' whether a new request is needed.
    ''' </summary>
    Private TempValueId As String = ""
    Private TempSymbol As String = ""
    Private TempMarketType As String = ""

    Private TextTitle = "Fundamental Status Ranking :: "
    ''' <summary>
    ''' Index 0 is a placeholder, and the column loops start at 1. Widths are percentages of the
    ''' PictureBox width: a 300 pixel box gives columns of 60, 120 and 120 pixels.
    ''' </summary>
    Private arrColumnName() As String = {"", "No.", "Symbol", "Value"}
    Private arrColumnWidth() As String = {"", "20", "40", "40"}
    ''' <summary>
    ''' The zero-based index, within the last reply, of the row whose symbol equals Symbol. It stays
    ''' 0 when no row matches.
    ''' </summary>
    Private intPosVertical As Integer
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Private oEncpryt As New EncryptCharacter

    ''' <summary>
    ''' Whether the vertical scroll bar was visible after the last draw. ScrollPos reads it and
    ''' scrolls to the top when it is False.
    ''' </summary>
    Private bvScrollBar As Boolean = False

    Private m_ValueId As String = ""
    ''' <summary>
    ''' The setter only stores a changed value and triggers nothing. Changes take effect on the next
    ''' ShowData call.
    ''' </summary>
    Property ValueId() As String
        Get
            Return m_ValueId
        End Get
        Set(ByVal value As String)
            If m_ValueId <> value Then
                m_ValueId = value
            End If
        End Set
    End Property

    Private m_Symbol As String = ""
    Property Symbol() As String
        Get
            Return m_Symbol
        End Get
        Set(ByVal value As String)
            If m_Symbol <> value Then
                m_Symbol = value
            End If
        End Set
    End Property

    Private m_MarketType As String = ""
    Property MarketType() As String
        Get
            Return m_MarketType
        End Get
        Set(ByVal value As String)
            If m_MarketType <> value Then
                m_MarketType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Order matters here. The grid must exist before InitializeForm styles it, and wcFund must be
    ''' assigned before InitialWebService reads its proxy settings.
    ''' </summary>
    Public Sub New(ByVal _wcFund As ucFundamentalStatus)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        oGridDetail = New StockGridList
        bvScrollBar = False
        ws = New TorneRel.Libraries.WebService.wsRef.Service
        wcFund = _wcFund
        InitialWebService()
        InitializeForm()
    End Sub

    ''' <summary>
    ''' Copies connection settings from the host's proxy. Any error, for example a host proxy that
    ''' is Nothing, is swallowed, and this proxy keeps its defaults.
    ''' </summary>
    Public Sub InitialWebService()
        Try
            ws.Url = wcFund.ws.Url
            ws.Proxy = wcFund.ws.Proxy
            ws.Timeout = wcFund.ws.Timeout
            ws.MyKeepAlive = wcFund.ws.MyKeepAlive
            ws.SoapVersion = wcFund.ws.SoapVersion
            ws.MyHttpVersion = wcFund.ws.MyHttpVersion
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs once from the constructor. DrawColumn adds the columns here, while SetStyleForm later
    ''' only recolors them.
    ''' </summary>
    Private Sub InitializeForm()
        Try
            SetFont()
            DrawColumn()
            SetGridList()
            SetBgColor()
            SetGridColor()
            SetHeaderBgColor()
            SetFontHeaderColor()
            Me.PictureBox.Refresh()
        Catch ex As Exception
            Throw New Exception("Sub InitializeForm", ex)
        End Try
    End Sub

    Private Sub SetFont()
        Try
            oGridDetail.FontName = wcFund.FontName
            oGridDetail.FontSize = wcFund.FontSize
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetBgColor()
        Try
            oGridDetail.BackColor = wcFund.BgColor
            PictureBox.BackColor = wcFund.BgColor
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetGridColor()
        Try
            oGridDetail.ColumnBorderColor = wcFund.GridColor
            oGridDetail.BorderColor = wcFund.GridColor
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Column 3 is the Value column. It is painted with the sort header color to match the
    ''' down-trend marker that DrawColumn puts on it.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim iLoop As Integer
        Try
            With oGridDetail
                For iLoop = 1 To .Cols
                    If iLoop = 3 Then
                        .BackColorMatrix(0, iLoop) = wcFund.SortHeaderBgColor
                    Else
                        .BackColorMatrix(0, iLoop) = wcFund.HeaderBgColor
                    End If
                Next
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Colors row 0 across all columns and column 1 down every row, so the rank numbers share the
    ''' header font color. It also colors the sort polygon.
    ''' </summary>
    Public Sub SetFontHeaderColor()
        Dim iLoopRow As Integer
        Dim iLoopCol As Integer
        Try
            With oGridDetail
                For iLoopCol = 1 To .Cols
                    .ForeColorMatrix(0, iLoopCol) = wcFund.FontHeaderColor
                Next iLoopCol
                For iLoopRow = 1 To .Rows
                    .ForeColorMatrix(iLoopRow, 1) = wcFund.FontHeaderColor
                Next iLoopRow
                .PolygonColor = wcFund.FontHeaderColor
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetGridList()
        Try
            With oGridDetail
                .ColumnBorder3D = Windows.Forms.Border3DStyle.Adjust
                .PictureBox = PictureBox
                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanResizeColumn = True
                .CanSwapColumn = False
                .CanSortByColumn = False
                .TopPos = 0
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the styling part of InitializeForm without re-adding columns. ShowData calls it on
    ''' each new request, so color or font changes made on wcFund show up then.
    ''' </summary>
    Public Sub SetStyleForm()
        Try
            'call Set Font Style
            SetFont()
            'call Set Background Color
            SetBgColor()
            'call Set GridColor
            SetGridColor()
            'call Set Backgorund Header Color
            SetHeaderBgColor()
            'call Set Font Header Color
            SetFontHeaderColor()
            'call Refresh
            Me.PictureBox.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmRanking_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' When the user closes it, the window is hidden instead of closed so that it can be shown
        ' again with its grid and remembered keys intact; the host must dispose it itself.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The form itself receives the wheel events, so they are forwarded for the grid to scroll.
    ''' </summary>
    Private Sub frmRanking_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        Try
            oGridDetail.OnMouseWheel(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When the keys are unchanged, no request is sent and the grid keeps its rows. Only the
    ''' remembered row is scrolled back into view, and a position of 0 needs no scroll.
    ''' </summary>
    Public Sub ShowData()
        Try
            If TempMarketType <> m_MarketType OrElse _
                TempSymbol <> m_Symbol OrElse _
                TempValueId <> m_ValueId Then
                TempMarketType = m_MarketType
                TempSymbol = m_Symbol
                TempValueId = m_ValueId
                ' The grid is cleared before the request, so an empty or failed reply leaves it
                ' empty.
                ClearGrid()
                SetStyleForm()
                EnableLoading()
                SetTitleForm()
                GetWebService()
            Else
                If intPosVertical <> 0 Then
                    ScrollPos(intPosVertical)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Sub ShowForm", ex)
        End Try
    End Sub

    Private Sub EnableLoading()
        PictureBox.UseWaitCursor = True
    End Sub

    Private Sub DisableLoading()
        PictureBox.UseWaitCursor = False
    End Sub

    Private Sub GetWebService()
        Try
            ' The request is asynchronous and the rows arrive in ws_ReturnValueCompleted. The
            ' parameter string joins symbol, value id and market type with "|" in that order.
            ' A fresh proxy is used for each request so that replies to earlier requests are not
            ' handled.
            ws = New TorneRel.Libraries.WebService.wsRef.Service
            InitialWebService()
            ws.ReturnValueAsync(wcFund.KeyAuth, "0116", m_Symbol & "|" & m_ValueId & "|" & m_MarketType)
        Catch ex As Exception
            Throw New Exception("Sub GetWebService Ranking", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the newest proxy only, because Handles follows whatever object the WithEvents field
    ''' ws currently holds.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            ' InStr with text comparison returns 0 when the marker is absent in any letter case. A
            ' reply is drawn only when it is non-empty and contains no "WS_ERROR".
            If e.Result <> "" AndAlso InStr(e.Result, "WS_ERROR", CompareMethod.Text) <= 0 Then
                DrawData(e.Result)
            Else
                Me.Text = TextTitle & "No data."
            End If
        Catch ex As Exception
            ' A reply that DrawData cannot parse, such as a row with fewer than three fields,
            ' clears any rows already added.
            ClearGrid()
            Me.Text = TextTitle & "No data."
        Finally
            PictureBox.Refresh()
            ' Visibility must be read after the refresh, because the grid decides on its scroll
            ' bar while redrawing. ScrollPos depends on this value.
            bvScrollBar = oGridDetail.VScorllBar.Visible
            ScrollPos(intPosVertical)
            DisableLoading()
        End Try
    End Sub

    Private Sub SetTitleForm()
        Try
            Me.Text = TextTitle & wcFund.GetValueName(m_ValueId)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clamps y to the scroll bar's range, so a row index past the end scrolls to the maximum.
    ''' Setting StartRow from the final bar value keeps the grid and the bar in step.
    ''' </summary>
    Private Sub ScrollPos(ByVal y As Integer)
        Try
            'evalete y
            If y > oGridDetail.VScorllBar.Maximum Then
                y = oGridDetail.VScorllBar.Maximum
            ElseIf y < oGridDetail.VScorllBar.Minimum Then
                y = oGridDetail.VScorllBar.Minimum
            End If

            If bvScrollBar Then
                oGridDetail.VScorllBar.Value = y
            Else
                oGridDetail.VScorllBar.Value = 0
            End If
            oGridDetail.VScorllBar.Refresh()
            oGridDetail.StartRow = oGridDetail.VScorllBar.Value
            PictureBox.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds the three columns and writes their captions into row 1. StepFirstRow = 2 makes data
    ''' start below that caption row, matching the row numbers DrawData uses.
    ''' </summary>
    Private Sub DrawColumn()
        Dim iLoop As Byte
        Try
            oGridDetail.PictureBox = PictureBox
            oGridDetail.ColumnHeaderVisible = True
            oGridDetail.CanSwapColumn = False
            oGridDetail.CanResizeColumn = True
            oGridDetail.CanSortByColumn = False
            oGridDetail.ColumnBorder3D = Windows.Forms.Border3DStyle.Adjust
            oGridDetail.CanSelectionRow = False
            oGridDetail.AutoScrollBar = True

            oGridDetail.StepFirstRow = 2
            oGridDetail.StepFirstCol = 1

            For iLoop = 1 To arrColumnName.Length - 1
                ' For example, with a 300 pixel box the Symbol column gets Math.Round(300 * 40 /
                ' 100) = 120 pixels. The width is passed as a number to AddColumn and as a string
                ' to InitialEditColumn.
                oGridDetail.AddColumn(arrColumnName(iLoop), CInt(Math.Round(PictureBox.Width * CDbl(arrColumnWidth(iLoop)) / 100)))
                oGridDetail.InitialEditColumn(arrColumnName(iLoop), CStr(Math.Round(PictureBox.Width * CDbl(arrColumnWidth(iLoop)) / 100)), StockGridList.TypeColumnSort.None)
                'Set Caption Column
                oGridDetail.TextMatrix(1, iLoop) = arrColumnName(iLoop)
                oGridDetail.ForeColorMatrix(1, iLoop) = wcFund.FontHeaderColor
                oGridDetail.FontBoldMatrix(1, iLoop) = True
                oGridDetail.TextAlignMatrix(1, iLoop) = StockGridList.TextAlign.AlignCenter_Center

                ' Only the Value column shows the down-trend polygon and sort color, marking the
                ' ranking as descending by value.
                If iLoop = 3 Then
                    oGridDetail.GetColumnByName(arrColumnName(iLoop)).TypeDrawPolygon = StockGridList.TypeSort.DownTrend
                    oGridDetail.BackColorMatrix(1, iLoop) = wcFund.SortHeaderBgColor
                    oGridDetail.GetColumnByName(arrColumnName(iLoop)).DrawPolygon = True
                Else
                    oGridDetail.BackColorMatrix(1, iLoop) = wcFund.HeaderBgColor
                    oGridDetail.GetColumnByName(arrColumnName(iLoop)).DrawPolygon = False
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Sub DrawColumn", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rows are separated by "|" and fields by ";", in the order encoded symbol, rank, value. For
    ''' example, "A;1;1234.5|B;2;98" fills grid row 2 with "1.", the decoded A and 1234.5, and grid
    ''' row 3 with "2.", the decoded B and 98.
    ''' </summary>
    Private Sub DrawData(ByVal Text As String)
        Dim arrData() As String
        Dim dataArr() As String
        Dim iLoop As Integer
        Dim iLoopRow As Integer
        Dim iLoopCol As Integer

        Try
            ' An empty reply leaves intPosVertical as it was.
            If Text = "" Then
                Exit Sub
            End If
            arrData = Text.Split("|")
            ' Reset so that a reply without the current symbol scrolls to the top.
            intPosVertical = 0
            For iLoop = 0 To UBound(arrData)
                dataArr = arrData(iLoop).Split(";")
                ' Reply row 0 goes to grid row 2, because row 1 holds the captions.
                iLoopRow = iLoop + 2
                oGridDetail.AddItem("")
                oGridDetail.TextAlignMatrix(iLoopRow, 1) = StockGridList.TextAlign.AlignCenter_Center
                oGridDetail.TextAlignMatrix(iLoopRow, 2) = StockGridList.TextAlign.AlignLeft_Center
                oGridDetail.TextAlignMatrix(iLoopRow, 3) = StockGridList.TextAlign.AlignRight_Center
                oGridDetail.FormatStringMatrix(iLoopRow, 1) = "#,##0"
                oGridDetail.FormatStringMatrix(iLoopRow, 2) = ""
                oGridDetail.FormatStringMatrix(iLoopRow, 3) = "#,##0.00"
                oGridDetail.TextMatrix(iLoopRow, 1) = dataArr(1) & "."
                oGridDetail.TextMatrix(iLoopRow, 2) = " " & oEncpryt.Decode(dataArr(0))
                oGridDetail.TextMatrix(iLoopRow, 3) = dataArr(2)

                ' The raw field is compared before decoding, so the row is highlighted only if
                ' Symbol holds the same form as the reply's first field. When several rows match,
                ' the last one sets the scroll position.
                If dataArr(0) = m_Symbol Then
                    intPosVertical = iLoop
                    For iLoopCol = 1 To oGridDetail.Cols
                        oGridDetail.BackColorMatrix(iLoopRow, iLoopCol) = wcFund.SubHeaderBgColor
                    Next iLoopCol
                End If
            Next iLoop
            ' Called after all rows are added so that the scroll range covers the new row count
            ' before ScrollPos clamps to it.
            oGridDetail.SetDefaultScrollBar()
        Catch ex As Exception
            Throw New Exception("Sub DrawData", ex)
        End Try
    End Sub

    Private Sub ClearGrid()
        oGridDetail.RemoveAllItem()
    End Sub

    ''' <summary>
    ''' Resets the cursor whenever the pointer is over any column except the rank column.
    ''' </summary>
    Private Sub oGridDetail_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridDetail.MouseOver
        Try
            If Not oGridDetail Is Nothing Then
                If Col <> 1 Then
                    PictureBox.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
