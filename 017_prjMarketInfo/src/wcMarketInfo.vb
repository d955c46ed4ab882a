' Shows market index figures in a user control that draws a grid onto a picture box through a
' StockGridList. Incoming broadcast text goes into DataIn, which parses it with a Message object.
' The parsed values are formatted and stored in the shared clsMarketInfo object, which then
' rewrites the grid text through RefreshTextMatrix(Me). Most appearance setters store a colour or
' font and, once bLoaded is true, push it into the grid and repaint. The grid is laid out in
' blocks of 13 rows, and the support flags can add up to three more blocks.
Imports System.Net
Imports TorneRel.Libraries.WebService

Partial Public Class wcMarketInfo
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Its pages only have their BackColor set, in SetBgColor, which loops over every page.
    ''' </summary>
    Friend WithEvents tcMarketInfo As System.Windows.Forms.TabControl
    ''' <summary>
    ''' The grid paints into this picture box. GetDC takes its Graphics from this control's handle,
    ''' and DrawTable sizes the columns from its Width.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Holds the grid rows and cells. Any row or cell index used below assumes the row count that
    ''' DrawTable created.
    ''' </summary>
    Public WithEvents oGridlist As TorneRel.Libraries.StockGridView.StockGridList

    ''' <summary>
    ''' Holds the current index values. After a change, RefreshTextMatrix(Me) copies them into the
    ''' grid, so every colour refresh below depends on it not being Nothing.
    ''' </summary>
    Public oMarketInfo As clsMarketInfo
    ''' <summary>
    ''' Parses one incoming message in DataInMsg. MsgType and GetValue then read from that parsed
    ''' state, so the handlers must read it before the next DataIn call.
    ''' </summary>
    Private oMsg As TorneRel.Libraries.BroadcastMsg.Message
    ''' <summary>
    ''' The GetWebService request and the SetMy... properties go through this proxy. Apart from Url
    ''' and SetIProxy, the setters skip their work when it is Nothing.
    ''' </summary>
    Private WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Stays False until the control is ready. While it is False, the appearance setters only store
    ''' their value and do not touch the grid or the picture box.
    ''' </summary>
    Public bLoaded As Boolean

    ''' <summary>
    ''' Sample strings measured by SetMinColumnWidth. It needs at least three slots, filled by
    ''' SetArrText before any measuring.
    ''' </summary>
    Private arrTextColumn() As String
    ''' <summary>
    ''' Receives one rounded pixel width for each of the three columns, measured with the current
    ''' font.
    ''' </summary>
    Private arrMinWidthColumn() As Double

    ''' <summary>
    ''' Only SetMinColumnWidth uses it, for MeasureString. GetDC replaces it and disposes the old
    ''' one, so a measurement fails if GetDC has not run first.
    ''' </summary>
    Private gDC As Graphics  ' DC

    '########################################################################
    ' Webservice
    Private FlagGetWs As Boolean

    ''' <summary>
    ''' Raised by GetWebService straight after it starts the asynchronous request.
    ''' </summary>
    Public Event SetDisplayEndOfDay As SetDisplayEndOfDayEventHandler
    ''' <summary>
    ''' Raised from the Finally block of GetWebService with the arguments "" and "SET", even when
    ''' the request threw.
    ''' </summary>
    Public Event StartGetWs As StartGetWsEventHandler
    ''' <summary>
    ''' Raised by SendErrorMsgToMainApp with the exception message followed by the text from
    ''' GetErrorLineNumber.
    ''' </summary>
    Public Event SendErrorMsg As SendErrorMsgEventHandler

    '########################################################################

    Private oHilightColor As System.Drawing.Color
    Private oUpColor As System.Drawing.Color
    Private oNoChgColor As System.Drawing.Color
    Private oDownColor As System.Drawing.Color
    Private oVolumeColor As System.Drawing.Color
    Private oSubHeaderBgColor As System.Drawing.Color
    Private oValueColor As System.Drawing.Color
    Private oPrevColor As System.Drawing.Color

    Private strKeyAuth As String
    Private strUrl As String
    Private bToolTip As Boolean
    Private intFontSize As Integer
    Private strFontName As String
    Private oBgColor As Color
    Private oGridColor As Color
    Private oFlashColor As Color
    Private bFlash As Boolean

    ''' <summary>
    ''' CurTabIndex stores this value. No code here reads it back into tcMarketInfo.
    ''' </summary>
    Private intCurTabIndex As Integer

    ''' <summary>
    ''' oColor_A, oColor_B and oColor_C are set by SetStandardColor from fixed HTML colour strings.
    ''' </summary>
    Private oColor_A As Color
    Private oColor_B As Color
    Private oColor_C As Color

#Region "Property Grid"
    ''' <summary>
    ''' Changing this colour reapplies SetTableFormat to every grid row from 1 to Rows, then
    ''' repaints. This only happens once the control is loaded.
    ''' </summary>
    Public Property SubHeaderBgColor() As System.Drawing.Color
        Get
            Return oSubHeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Skipping equal values avoids a full reformat and repaint of every row when the value
            ' has not changed.
            If Me.oSubHeaderBgColor <> Value Then
                Me.oSubHeaderBgColor = Value
                If bLoaded = True Then
                    'Set Color to the EndOfDay Grid
                    Dim c As Integer
                    For c = 1 To oGridlist.Rows
                        Me.SetTableFormat(c)
                    Next
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


    Public Property CurTabIndex() As Integer
        Get
            Return Me.intCurTabIndex
        End Get
        Set(ByVal value As Integer)
            If Me.intCurTabIndex <> value Then
                Me.intCurTabIndex = value
            End If
        End Set
    End Property

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return Me.PictureBox1
        End Get
    End Property

    Public Property Flash() As Boolean
        Get
            Return bFlash
        End Get
        Set(ByVal Value As Boolean)
            If Me.bFlash <> Value Then
                Me.bFlash = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The new colour is also pushed straight into the grid, whether or not the control is loaded.
    ''' If oGridlist is not ready, the error is swallowed and only the field keeps the value.
    ''' </summary>
    Public Property FlashColor() As System.Drawing.Color
        Get
            Return Me.oFlashColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.oFlashColor <> Value Then
                Me.oFlashColor = Value
                Try
                    Me.oGridlist.FlashColor = Me.oFlashColor
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property

    Public Property HiLightColor() As System.Drawing.Color
        Get
            Return Me.oHilightColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.oHilightColor <> Value Then
                Me.oHilightColor = Value
            End If
        End Set
    End Property

    Public Property ToolTip() As Boolean
        Get
            Return Me.bToolTip
        End Get
        Set(ByVal Value As Boolean)
            If Me.bToolTip <> Value Then
                Me.bToolTip = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting a different address also points the web-service proxy at it at once. So ws must
    ''' already exist when this runs.
    ''' </summary>
    Public Property Url() As String
        Set(ByVal Value As String)
            If Me.strUrl <> Value Then
                Me.strUrl = Value
                ws.Url = Me.strUrl
            End If
        End Set
        Get
            Return Me.strUrl
        End Get
    End Property

    Public Property KeyAuth() As String
        Set(ByVal Value As String)
            If Me.strKeyAuth <> Value Then
                Me.strKeyAuth = Value
            End If
        End Set
        Get
            Return Me.strKeyAuth
        End Get
    End Property

    ''' <summary>
    ''' UpColor, NoChgColor and DownColor are the colours GetCompareColor returns. Changing one
    ''' rebuilds the grid text through RefreshTextMatrix, so cells pick the new colour up.
    ''' </summary>
    Public Property UpColor() As Color
        Set(ByVal Value As Color)
            If Me.oUpColor <> Value Then
                Me.oUpColor = Value
                If bLoaded = True Then
                    Me.SetFontColor()
                End If
            End If
        End Set
        Get
            Return Me.oUpColor
        End Get
    End Property

    Public Property NoChgColor() As Color
        Set(ByVal Value As Color)
            If Me.oNoChgColor <> Value Then
                Me.oNoChgColor = Value
                If bLoaded = True Then
                    Me.SetFontColor()
                End If
            End If
        End Set
        Get
            Return Me.oNoChgColor
        End Get
    End Property

    Public Property DownColor() As Color
        Set(ByVal Value As Color)
            If Me.oDownColor <> Value Then
                Me.oDownColor = Value
                If bLoaded = True Then
                    Me.SetFontColor()
                End If
            End If
        End Set
        Get
            Return Me.oDownColor
        End Get
    End Property

    Public Property VolumeColor() As Color
        Set(ByVal Value As Color)
            If Me.oVolumeColor <> Value Then
                Me.oVolumeColor = Value
                If bLoaded = True Then
                    Me.SetVolumeColor()
                End If
            End If
        End Set
        Get
            Return Me.oVolumeColor
        End Get
    End Property

    Public Property ValueColor() As Color
        Set(ByVal Value As Color)
            If Me.oValueColor <> Value Then
                Me.oValueColor = Value
                If bLoaded = True Then
                    Me.SetValueColor()
                End If
            End If
        End Set
        Get
            Return Me.oValueColor
        End Get
    End Property

    Public Property PrevColor() As Color
        Set(ByVal Value As Color)
            If Me.oPrevColor <> Value Then
                Me.oPrevColor = Value
                If bLoaded = True Then
                    Me.SetPrevColor()
                End If
            End If
        End Set
        Get
            Return Me.oPrevColor
        End Get
    End Property

    ''' <summary>
    ''' A size change remeasures the sample texts with the new font, resizes the picture box and
    ''' repaints. The order matters: widths are measured after the grid font changes and before
    ''' resizing.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return Me.intFontSize
        End Get
        Set(ByVal Value As Integer)
            If Me.intFontSize <> Value Then
                Me.intFontSize = Value
                If bLoaded = True Then
                    Me.SetFontSize()
                    Me.SetMinColumnWidth()
                    Me.ReSizePictureBox()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike FontSize, this setter has no equality check, so assigning the same name still
    ''' remeasures and repaints when the control is loaded.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return Me.strFontName
        End Get
        Set(ByVal Value As String)
            Me.strFontName = Value
            If bLoaded = True Then
                Me.SetFontName()
                Me.SetMinColumnWidth()
                Me.ReSizePictureBox()
                Me.PictureBox1.Refresh()
            End If
        End Set
    End Property

#End Region

#Region "Setting WebService Property"

    ''' <summary>
    ''' Write-only, like the four properties after it. Only the web-service proxy keeps these
    ''' values.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal value As WebProxy)
            ws.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not ws Is Nothing Then
                ws.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not ws Is Nothing Then
                ws.MyKeepAlive = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then
                ws.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not ws Is Nothing Then
                ws.MyHttpVersion = value
            End If
        End Set
    End Property


#End Region

    ''' <summary>
    ''' When loaded, the text matrix is rebuilt before SetBgColor runs. SetBgColor then overrides
    ''' the back colours of the block header cells and the font colours of selected cells.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return Me.oBgColor
        End Get
        Set(ByVal Value As Color)
            Me.oBgColor = Value
            If bLoaded = True Then
                If Not Me.oMarketInfo Is Nothing Then
                    ' Text colours are regenerated first, so the background changes in SetBgColor
                    ' are applied last and are not overwritten by this refresh.
                    oMarketInfo.RefreshTextMatrix(Me)
                End If
                Me.SetBgColor()
                Me.PictureBox1.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turns the grid border on as well as colouring it, so once loaded, any GridColor assignment
    ''' makes the border visible.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return Me.oGridColor
        End Get
        Set(ByVal Value As Color)
            Me.oGridColor = Value
            If bLoaded = True Then
                Me.SetGridColor()
                Me.PictureBox1.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Input 0 always counts as no change. For example, with CompareValue 1500, an input of 1510
    ''' gives UpColor, 1490 gives DownColor, and 0 gives NoChgColor even though 0 is below 1500.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Color

        If InputValue <> 0 AndAlso InputValue > CompareValue Then
            Return oUpColor
        ElseIf InputValue <> 0 AndAlso InputValue < CompareValue Then
            Return oDownColor
        Else
            Return oNoChgColor
        End If

    End Function

#Region "Public Sub Reset Color, Font Size"

#Region "Grid Color and Font"

    ''' <summary>
    ''' Unlike SetValueColor, SetVolumeColor and SetPrevColor, this one also repaints the picture
    ''' box after rebuilding the text.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            If Not Me.oMarketInfo Is Nothing Then
                Me.oMarketInfo.RefreshTextMatrix(Me)
                If Me.bLoaded = True Then
                    Me.PictureBox1.Refresh()
                End If
            End If
        Catch ex As Exception
            ' DeclaringType names the class, not the method, so every log entry from this control
            ' carries the same source name.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub SetValueColor()
        Try
            If Not Me.oMarketInfo Is Nothing Then
                Me.oMarketInfo.RefreshTextMatrix(Me)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub SetVolumeColor()
        Try
            If Not Me.oMarketInfo Is Nothing Then
                Me.oMarketInfo.RefreshTextMatrix(Me)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub SetPrevColor()
        Try
            If Not Me.oMarketInfo Is Nothing Then
                Me.oMarketInfo.RefreshTextMatrix(Me)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub SetFontName()
        Try
            Me.oGridlist.FontName = Me.strFontName
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub SetFontSize()
        Try
            Me.oGridlist.FontSize = Me.intFontSize
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rows 3, 16, 29 and so on, one every 13 rows, take the background colour in column 1. In each
    ''' block, column 2 of rows 11 to 13 gets BgColor as its font colour through RefreshFontColor.
    ''' The three optional blocks are touched only when their support flag is set, so the rows exist
    ''' only when DrawTable created them.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridlist.BackColor = oBgColor
            oGridlist.BackColorMatrix(3, 1) = oBgColor
            oGridlist.BackColorMatrix(16, 1) = oBgColor
            oGridlist.BackColorMatrix(29, 1) = oBgColor
            oGridlist.BackColorMatrix(42, 1) = oBgColor
            oGridlist.BackColorMatrix(55, 1) = oBgColor
            oGridlist.BackColorMatrix(68, 1) = oBgColor
            oGridlist.BackColorMatrix(81, 1) = oBgColor
            oGridlist.BackColorMatrix(94, 1) = oBgColor
            ' Block starting at 107, matching the extra 13 rows DrawTable adds for this flag.
            If supportSetWB = True Then
                oGridlist.BackColorMatrix(107, 1) = oBgColor
            End If
            If IsSupportSET50FF = True Then
                oGridlist.BackColorMatrix(120, 1) = oBgColor
            End If
            If IsSupportSET100FF = True Then
                oGridlist.BackColorMatrix(133, 1) = oBgColor
            End If

            ' Rows 11, 12 and 13 of the first block, offset by 13 for each later block.
            Me.RefreshFontColor(11, 2, Me.BgColor)
            Me.RefreshFontColor(12, 2, Me.BgColor)
            Me.RefreshFontColor(13, 2, Me.BgColor)
            Me.RefreshFontColor(24, 2, Me.BgColor)
            Me.RefreshFontColor(25, 2, Me.BgColor)
            Me.RefreshFontColor(26, 2, Me.BgColor)
            Me.RefreshFontColor(37, 2, Me.BgColor)
            Me.RefreshFontColor(38, 2, Me.BgColor)
            Me.RefreshFontColor(39, 2, Me.BgColor)
            Me.RefreshFontColor(50, 2, Me.BgColor)
            Me.RefreshFontColor(51, 2, Me.BgColor)
            Me.RefreshFontColor(52, 2, Me.BgColor)
            Me.RefreshFontColor(63, 2, Me.BgColor)
            Me.RefreshFontColor(64, 2, Me.BgColor)
            Me.RefreshFontColor(65, 2, Me.BgColor)
            Me.RefreshFontColor(76, 2, Me.BgColor)
            Me.RefreshFontColor(77, 2, Me.BgColor)
            Me.RefreshFontColor(78, 2, Me.BgColor)
            Me.RefreshFontColor(89, 2, Me.BgColor)
            Me.RefreshFontColor(90, 2, Me.BgColor)
            Me.RefreshFontColor(91, 2, Me.BgColor)
            Me.RefreshFontColor(102, 2, Me.BgColor)
            Me.RefreshFontColor(103, 2, Me.BgColor)
            Me.RefreshFontColor(104, 2, Me.BgColor)
            If supportSetWB = True Then
                Me.RefreshFontColor(115, 2, Me.BgColor)
                Me.RefreshFontColor(116, 2, Me.BgColor)
                Me.RefreshFontColor(117, 2, Me.BgColor)
            End If
            If IsSupportSET50FF = True Then
                Me.RefreshFontColor(128, 2, Me.BgColor)
                Me.RefreshFontColor(129, 2, Me.BgColor)
                Me.RefreshFontColor(130, 2, Me.BgColor)
            End If
            If IsSupportSET100FF = True Then
                Me.RefreshFontColor(141, 2, Me.BgColor)
                Me.RefreshFontColor(142, 2, Me.BgColor)
                Me.RefreshFontColor(143, 2, Me.BgColor)
            End If

            ' Besides the grid, the control, the picture box and each tab page get the same
            ' background so no edges show.
            Me.BackColor = Me.BgColor
            Me.PictureBox1.BackColor = oBgColor
            Dim ii As Integer
            For ii = 0 To Me.tcMarketInfo.TabPages.Count - 1
                Me.tcMarketInfo.TabPages(ii).BackColor = oBgColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub SetGridColor()
        Try
            Me.oGridlist.Border = True
            Me.oGridlist.BorderColor = Me.oGridColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

#Region "Draw Table Preparing"

    ''' <summary>
    ''' Disposes the previous Graphics before taking a new one from the picture box handle. Call it
    ''' again whenever that handle is recreated, or measurements use a stale surface.
    ''' </summary>
    Private Sub GetDC()
        Try
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = Graphics.FromHwnd(PictureBox1.Handle)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each sample is the widest number format a column is expected to show. SetMinColumnWidth
    ''' measures these strings, not live data.
    ''' </summary>
    Private Sub SetArrText()
        Try
            arrTextColumn(0) = "0,000.00"
            arrTextColumn(1) = "0,000.00"
            arrTextColumn(2) = "0,000.00"
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub SetStandardColor()
        Try
            oColor_A = System.Drawing.ColorTranslator.FromHtml("#D4D0C8")
            oColor_B = System.Drawing.ColorTranslator.FromHtml("#C0FFC0")
            oColor_C = System.Drawing.ColorTranslator.FromHtml("#404040")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rows 3, 5, 7, 9, 11, 12 and 13 of each 13-row block, in every column, are left aligned. All
    ''' other rows keep the right alignment given to the columns in DrawTable.
    ''' </summary>
    Private Sub SetTextAlignment()
        Dim intRowIndex As Integer = 0
        Dim intColIndex As Integer = 0
        Try
            For intRowIndex = 1 To oGridlist.Rows
                Select Case intRowIndex
                    ' The same seven offsets repeat every 13 rows up to 143. Rows beyond the
                    ' grid's Rows count are never reached, because the loop stops at Rows.
                    Case 3, 5, 7, 9, 11, 12, 13, 16, 18, 20, 22, 24, 25, 26, 29 _
                        , 31, 33, 35, 37, 38, 39, 42, 44, 46, 48, 50, 51, 52, 55, 57 _
                        , 59, 61, 63, 64, 65, 68, 70, 72, 74, 76, 77, 78, 81, 83, 85 _
                        , 87, 89, 90, 91, 94, 96, 98, 100, 102, 103, 104, 107, 109 _
                        , 111, 113, 115, 116, 117, 120, 122, 124, 126, 128, 129, 130 _
                        , 133, 135, 137, 139, 141, 142, 143
                        For intColIndex = 1 To oGridlist.Cols
                            oGridlist.TextAlignMatrix(intRowIndex, intColIndex) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                        Next
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds three right-aligned numeric columns, turns off headers, selection, sorting and column
    ''' swapping, then adds empty rows one by one. Each new row is formatted at once through
    ''' SetTableFormat.
    ''' </summary>
    Private Sub DrawTable()
        Dim intIndex As Integer = 0
        Dim intRows As Integer
        Try
            '------------------------------------------------------------------
            oGridlist.LeftPos = 0 'Match with header at 1
            oGridlist.TopPos = 1 'Match with header at 1

            For intIndex = 1 To 3
                ' Each width is ColWidth percent of the picture box width. For example, ColWidth
                ' 33 on a 300-pixel box gives round(99) = 99 pixels.
                oGridlist.AddColumn(CStr(intIndex), Math.Round((ColWidth) * Me.PictureBox1.Width / 100), Color.Black, Color.Blue, TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right)
                oGridlist.InitialEditColumn(CStr(intIndex), Math.Round((ColWidth) * Me.PictureBox1.Width / 100), TorneRel.Libraries.StockGridView.StockGridList.TypeColumnSort.NumberNoComma)
            Next intIndex

            oGridlist.ColumnHeaderVisible = False
            oGridlist.CanSelectionRow = False
            oGridlist.PictureBox = Me.PictureBox1

            oGridlist.CanSortByColumn = False
            oGridlist.CanSwapColumn = False
            oGridlist.AutoScrollBar = True


            ' The row count depends on which support flags are set. It is 104 by default and 117,
            ' 130 or 143 when a flag is set. The last flag checked that is true decides, so each
            ' added block is 13 rows.
            intRows = 78
            intRows = 104
            If supportSetWB = True Then
                intRows = 117
            End If
            If bIsSupportSET50FF = True Then
                intRows = 130
            End If
            If bIsSupportSET100FF = True Then
                intRows = 143
            End If
            For intIndex = 1 To intRows
                oGridlist.AddItem("") 'Add an empty row
                SetTableFormat(intIndex)
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each sample string with a font built from strFontName and intFontSize, rounds the
    ''' width, and stores it in arrMinWidthColumn. The font is disposed in Finally even when
    ''' measuring fails.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim oSize As New SizeF
        Dim [oF] As New Font(strFontName, intFontSize)

        Try
            Dim intIndex As Integer
            For intIndex = 0 To 2
                ' If gDC is Nothing or a sample slot is empty, the resulting exception is logged,
                ' and any widths already measured stay in the array.
                oSize = gDC.MeasureString(Me.arrTextColumn(intIndex), [oF])
                Me.arrMinWidthColumn(intIndex) = Math.Round(oSize.Width)
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            [oF].Dispose()
            oSize = New SizeF
        End Try
    End Sub
#End Region


#Region "WebService"

    ''' <summary>
    ''' Does nothing unless FlagGetWs is set. In every case the Finally block clears the flag and
    ''' raises StartGetWs. So after this runs, DataIn drops all messages until the flag is set
    ''' again.
    ''' </summary>
    Private Sub GetWebService()
        Try
            If FlagGetWs = True Then
                Me.ws.ReturnValueAsync(strKeyAuth, "011", "") '011 is EndOfDay_UPDATE
                RaiseEvent SetDisplayEndOfDay()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            Me.FlagGetWs = False
            RaiseEvent StartGetWs("", "SET") 'กรณี None Ping(เสร็จแล้ว)
        End Try

    End Sub

    ''' <summary>
    ''' An empty or non-numeric input becomes "0.00". Otherwise the value is reformatted with
    ''' grouping and two decimals, for example "1234.567" gives "1,234.57". Callers that need a
    ''' number convert the result back with CDbl.
    ''' </summary>
    Public Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse IsNumeric(Value) = False Then
            Value = "0.00"
        Else
            Value = Format(CDbl(Value), "#,##0.00")
        End If
        Return Value
    End Function

    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(strMethodName, ex.Message + ", " + GetErrorLineNumber(ex))
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Messages are processed only while FlagGetWs is True. Each one is parsed once, then sent to
    ''' the handler for its type: IU, IS or MIU. Any other type is ignored.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            If FlagGetWs = False Then Exit Sub

            oMsg.DataInMsg(Text)
            Select Case oMsg.MsgType
                Case "IU" 'Price Change
                    Me.DataInIU(Text)
                Case "IS"
                    Me.DataInIS(Text)
                Case "MIU"
                    Me.DataInMIU(Text)
            End Select

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies one index update into oMarketInfo and derives the previous close, open, high, low and
    ''' the up, unchanged and down percentages. It then rebuilds the grid text and may flash the
    ''' index cell.
    ''' </summary>
    Private Sub DataInIU(ByVal Text As String)
        Dim arrMsg As String()
        Dim dblNewIndex As Double
        Dim arr() As String
        Dim intNewVal As Double
        Try
            ' dblNewIndex receives the index as it was before this update, so the flash check at
            ' the end can detect a change.
            dblNewIndex = 0.0
            intNewVal = 0.0
            Dim _cPrice As clsMarketInfo
            _cPrice = Me.oMarketInfo
            With _cPrice
                dblNewIndex = .SETIndex
                .SETIndex = ChkVal((oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.NewIndexValue))))
                .SETChg = ChkVal((oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.ChangeIndex))))
                .SETPChg = ChkVal(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.ChangePercent))) 'Ticket #1562189
                .SETDeals = ChkVal(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.TurnoverDeals))) 'Ticket #1598482
                ' Total value and volume are divided by 1000 before formatting. For example,
                ' 2500000 becomes "2,500.00".
                .SETAccVal = ChkVal(CStr(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.TotalValue)) / 1000))
                .SETAccVol = ChkVal(CStr(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.TotalVol)) / 1000))

                ' The unscaled total volume decides whether any trading has happened. When it is
                ' zero, Open, High and Low are reset to 0.
                intNewVal = CDbl(ChkVal(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.TotalVol)))) 'for Trade State Checking
                '---------------------------------------------------------------
                .SETUp = ChkVal(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.UpCount)))
                .SETNoChg = ChkVal(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.NoChgCount)))
                .SETDown = ChkVal(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.DownCount)))
                '---------------------------------------------------------------
                .SETVolUp = ChkVal(CStr(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.UpVol)) / 1000))
                .SETVolNoChg = ChkVal(CStr(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.UchcVol)) / 1000))
                .SETVolDown = ChkVal(CStr(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.DownVol)) / 1000))
                '---------------------------------------------------------------
                'Prev calculate
                .SETPrev = .SETIndex - .SETChg
                '===============================================================
                arrMsg = Split(Text, ",")
                ' Splits the second comma field of the raw text on ";". The number of parts
                ' chooses how High and Low are set below. The text must contain at least one
                ' comma, or indexing arrMsg(1) throws and the update is only logged.
                arr = Split(arrMsg(1), ";")
                '---------------------------------------------------------------
                If intNewVal <> 0 Then
                    ' Open is taken from the first update with non-zero volume and then kept,
                    ' until an update with zero volume clears it.
                    If .SETOpen = 0.0 Then
                        .SETOpen = .SETIndex()
                    End If
                Else
                    .SETOpen = 0.0
                End If
                '---------------------------------------------------------------
                If arr.Length <= 17 Then 'SET
                    If intNewVal <> 0 Then
                        If .SETIndex > .SETHigh Then
                            .SETHigh = .SETIndex
                        End If
                        ' A Low of 0 or less means no low has been recorded yet, so the first
                        ' traded index becomes the low.
                        If .SETIndex <= .SETLow OrElse .SETLow <= 0.0 Then
                            .SETLow = .SETIndex
                        End If
                    Else
                        .SETHigh = 0.0
                        .SETLow = 0.0
                    End If
                Else 'mai
                    .SETHigh = ChkVal(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.MaxIndex)))
                    .SETLow = ChkVal(oMsg.GetValue((TorneRel.Libraries.BroadcastMsg.Message.SET_IU.MinIndex)))
                End If
                '---------------------------------------------------------------

                If .SETUp <> 0 AndAlso (.SETUp + .SETDown + .SETNoChg) <> 0 Then
                    .SETPUp = ChkVal(CStr((.SETUp * 100) / (.SETUp + .SETDown + .SETNoChg)))	'% up
                Else
                    .SETPUp = 0
                End If

                If .SETNoChg <> 0 AndAlso (.SETUp + .SETDown + .SETNoChg) <> 0 Then
                    .SETPNoChg = ChkVal(CStr((.SETNoChg * 100) / (.SETUp + .SETDown + .SETNoChg))) '% not change
                Else
                    .SETPNoChg = 0
                End If

                If .SETDown <> 0 AndAlso (.SETUp + .SETDown + .SETNoChg) <> 0 Then
                    .SETPDown = ChkVal(CStr((.SETDown * 100) / (.SETUp + .SETDown + .SETNoChg))) '% down
                Else
                    .SETPDown = 0
                End If


                .RefreshTextMatrix(Me)
                ' The first cell of row 3 flashes only when the index moved and flashing is on.
                If dblNewIndex <> .SETIndex AndAlso Me.Flash = True Then
                    oGridlist.FlashActive(3, 1)
                End If
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#Region "13 June 2013"
    ''' <summary>
    ''' These three auto-properties default to False. Each one enables one extra 13-row block in
    ''' SetBgColor and SetTextAlignment.
    ''' </summary>
    Public Property IsSupportSET50FF As Boolean
    Public Property IsSupportSET100FF As Boolean
    Public Property supportSetWB As Boolean
#End Region

End Class
