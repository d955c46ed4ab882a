' Keeps a grid of market index figures on a picture box up to date and spreads the index blocks
' over tab pages. DataInMIU reads fields from the current message into the shared oMarketInfo
' object, works out the derived fields, and then hands the control to that object's
' RefreshTextMatrix so the grid can be updated. The per-cell helpers here redraw one cell at a
' time through gDC, which they fetch with GetDC first. LoadControl builds the grid once, and
' SetTableFormat gives each row its layout. Exceptions are logged and not rethrown.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView
Imports System.Math

Partial Public Class wcMarketInfo
    Inherits System.Windows.Forms.UserControl

#Region " Global Variables Declaration "

    ''' <summary>
    ''' Percentage of the picture box width given to each of the three columns. For example, a width
    ''' of 600 gives Round(33.33 * 600 / 100) = 200 pixels per column.
    ''' </summary>
    Private Const ColWidth As Double = 33.333333333333336
#End Region

    ''' <summary>
    ''' Raised with no arguments when the control is clicked.
    ''' </summary>
    Public Event Activated As ActivatedEventHandler

    ''' <summary>
    ''' The caption of this tab may be replaced in SetTableFormat when a custom name is configured.
    ''' </summary>
    Friend WithEvents tpSETTHSI As System.Windows.Forms.TabPage
    ''' <summary>
    ''' This tab and the next two are removed in LoadControl when their index is not supported.
    ''' </summary>
    Friend WithEvents tpSETWB As System.Windows.Forms.TabPage
    Friend WithEvents tpSET50FF As System.Windows.Forms.TabPage
    Friend WithEvents tpSET100FF As System.Windows.Forms.TabPage

    ''' <summary>
    ''' The numbers come from oMsg. Text is only used to count the ';' fields in its second
    ''' comma-separated part, so it must contain a comma. Otherwise arr(1) throws, the error is
    ''' logged, and the fields from High/Low onward keep their old values.
    ''' </summary>
    Private Sub DataInMIU(ByVal Text As String)
        Try
            Dim arr() As String
            Dim arr1() As String
            Dim tmpMAIIndex As Double = 0
            Dim tmpAccVal As Double = 0
            With oMarketInfo

                ' The old index is kept so that the flash at the end only fires on a real change.
                tmpMAIIndex = .MAIIndex
                .MAIIndex = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIIndex))
                .MAIChg = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIChg))
                .MAIPChg = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIPChg))
                .MAIDeals = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIDeals))
                ' Value is scaled after ChkVal, while volume is divided before it. For example,
                ' 2500000 becomes 2500 in both cases.
                .MAIAccVal = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIAccVal)) / 1000
                .MAIAccVol = ChkVal(CStr(oMsg.GetValue(Message.SET_MIU.MAIAccVol) / 1000))
                .MAIUp = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIUp))
                .MAINoChg = ChkVal(oMsg.GetValue(Message.SET_MIU.MAINoChg))
                .MAIDown = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIDown))

                ' The unscaled accumulated value decides whether any trading has happened yet.
                tmpAccVal = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIAccVal))
                ' Prev is derived from the index and its change. For example, 350.5 - 2.5 = 348.
                .MAIPrev = .MAIIndex - .MAIChg
                arr = Split(Text, ",")

                arr1 = Split(arr(1), ";")


                ' Open is zero until trading value appears. The first message with a nonzero value
                ' then fixes Open at that index, and it is not overwritten afterwards.
                If tmpAccVal = 0 Then
                    .MAIOpen = 0
                Else
                    If .MAIOpen = 0 Then .MAIOpen = .MAIIndex
                End If

                ' With 16 or fewer fields, High and Low are tracked from the index stream, and a
                ' Low of zero or less counts as unset. For example, Low 0 with index 350 gives
                ' 350, and a later 349 lowers it to 349. Longer messages carry High and Low
                ' directly.
                If arr1.Length <= 16 Then
                    If tmpAccVal <> 0 Then
                        If .MAIIndex > .MAIHigh Then .MAIHigh = .MAIIndex
                        If .MAIIndex <= .MAILow OrElse .MAILow <= 0 Then .MAILow = .MAIIndex
                    Else
                        .MAIHigh = 0
                        .MAILow = 0
                    End If
                Else
                    .MAIHigh = ChkVal(oMsg.GetValue(Message.SET_MIU.MAIHigh))
                    .MAILow = ChkVal(oMsg.GetValue(Message.SET_MIU.MAILow))
                End If

                ' Breadth percentages are taken over the total of up, unchanged and down counts,
                ' and a zero total is skipped. For example, 300/100/100 gives 60, 20 and 20.
                If .MAIUp <> 0 AndAlso (.MAIUp + .MAINoChg + .MAIDown) <> 0 Then
                    .MAIPUp = ChkVal(CStr(.MAIUp * 100 / (.MAIUp + .MAINoChg + .MAIDown)))
                Else
                    .MAIPUp = 0
                End If
                If .MAINoChg <> 0 AndAlso (.MAIUp + .MAINoChg + .MAIDown) <> 0 Then
                    .MAIPNoChg = ChkVal(CStr(.MAINoChg * 100 / (.MAIUp + .MAINoChg + .MAIDown)))
                Else
                    .MAIPNoChg = 0
                End If
                If .MAIDown <> 0 AndAlso (.MAIUp + .MAINoChg + .MAIDown) <> 0 Then
                    .MAIPDown = ChkVal(CStr(.MAIDown * 100 / (.MAIUp + .MAINoChg + .MAIDown)))
                Else
                    .MAIPDown = 0
                End If
                ' Volumes are in thousands, like the accumulated volume.
                .MAIVolUp = ChkVal(CStr(oMsg.GetValue(Message.SET_MIU.MAIVolUp) / 1000))
                .MAIVolNoChg = ChkVal(CStr(oMsg.GetValue(Message.SET_MIU.MAIVolNoChg) / 1000))
                .MAIVolDown = ChkVal(CStr(oMsg.GetValue(Message.SET_MIU.MAIVolDown) / 1000))
                ' All fields are set before this call, so the grid sees one consistent set of
                ' values.
                .RefreshTextMatrix(Me)

                ' Row 42 is the third row of the MAI block that starts at row 40, which is where
                ' its index is shown.
                If tmpMAIIndex <> .MAIIndex Then
                    If Flash Then
                        oGridlist.FlashActive(42, 1)
                    End If
                End If

            End With


        Catch objException As Exception
            ' The declaring type name identifies the source of the logged exception.
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the cell text and redraws the cell immediately.
    ''' </summary>
    Public Sub DrawCustomTextMatrix(ByVal Row As Integer, ByVal Col As Integer)
        Try
            GetDC()
            oGridlist.TextMatrix(Row, Col) = ""
            oGridlist.DrawCell(Row, Col, gDC)
        Catch objException As Exception
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Old and new values are compared after numbers are formatted to two decimals, so "1234.5"
    ''' against "1,234.50" causes no redraw. When the values do differ, the raw Value is stored, not
    ''' the formatted text.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal R As Integer, ByVal C As Integer, ByVal Value As String)
        Try
            Dim strNew As String
            Dim strOld As String = oGridlist.TextMatrix(R, C)
            strNew = Value
            If IsNumeric(strOld) Then
                strOld = Format(CDbl(strOld), "#,##0.00")
            End If
            If IsNumeric(strNew) Then
                strNew = Format(CDbl(strNew), "#,##0.00")
            End If
            If strOld <> strNew Then
                GetDC()
                oGridlist.TextMatrix(R, C) = Value
                oGridlist.DrawCell(R, C, gDC)
            End If
        Catch objException As Exception
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Only a real colour change triggers a redraw.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal R As Integer, ByVal C As Integer, ByVal Color As Color)
        Try
            If oGridlist.ForeColorMatrix(R, C) <> Color Then
                GetDC()
                oGridlist.ForeColorMatrix(R, C) = Color
                oGridlist.DrawCell(R, C, gDC)
            End If
        Catch objException As Exception
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other helpers, this always redraws. The Byte parameters limit row and column to
    ''' 0–255, which covers the 143 grid rows.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal R As Byte, ByVal C As Byte, ByVal Color As Color)
        Try
            GetDC()
            oGridlist.BackColorMatrix(R, C) = Color
            oGridlist.DrawCell(R, C, gDC)
        Catch objException As Exception
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Each of columns 1–3 gets one third of the width, but never less than its minimum.
    ''' arrMinWidthColumn is zero-based, so column 1 reads element 0.
    ''' </summary>
    Private Sub ReSizePictureBox()
        Try
            Dim dblWidth As Double = 0
            For bytCol As Byte = 1 To 3
                dblWidth = Math.Round(ColWidth * PictureBox1.Width / 100)
                If dblWidth < arrMinWidthColumn(bytCol - 1) Then
                    dblWidth = arrMinWidthColumn(bytCol - 1)
                End If
                oGridlist.ColumnWidth(bytCol) = CInt(dblWidth)
            Next
        Catch objException As Exception
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        End Try
    End Sub

    ''' <summary>
    ''' Rows 1–143 form 11 blocks of 13 rows, and a row's position within its block picks its
    ''' format. Position 1 is the title and positions 2, 4, 6, 8 and 10 are headers. Positions 11–13
    ''' get custom drawing in column 2. For example, row 92 = 7*13 + 1 is the title of the eighth
    ''' block.
    ''' </summary>
    Private Sub SetTableFormat(ByVal Row As Integer)
        Dim i As Integer
        Try
            Select Case Row
                Case 1, 14, 27, 40, 53, 66, 79, 92, 105, 118, 131
                    oGridlist.TextUnderlineMatrix(Row, 1) = True
                    Select Case Row
                        Case 1
                            oGridlist.TextMatrix(Row, 1) = "SET"
                        Case 14
                            oGridlist.TextMatrix(Row, 1) = "SET50"
                        Case 27
                            oGridlist.TextMatrix(Row, 1) = "SET100"
                        Case 40
                            oGridlist.TextMatrix(Row, 1) = "MAI"
                        Case 53
                            oGridlist.TextMatrix(Row, 1) = "SETHD"
                        Case 66
                            oGridlist.TextMatrix(Row, 1) = "SSET"
                        Case 79
                            oGridlist.TextMatrix(Row, 1) = "SETCLMV"
                        Case 92
                            ' When the custom name is used, the tab caption is renamed to match
                            ' the grid title.
                            If Not mdlMains.bIsSupportSETTHSIChangeName Then
                                oGridlist.TextMatrix(Row, 1) = "SETTHSI"
                            Else
                                oGridlist.TextMatrix(Row, 1) = mdlMains.strSETTHSIUseName
                                tpSETTHSI.Text = mdlMains.strSETTHSIUseName
                            End If
                        Case 105
                            ' The titles of optional blocks stay empty when the index is not
                            ' supported, but they are still styled below.
                            If supportSetWB Then
                                oGridlist.TextMatrix(Row, 1) = "SETWB"
                            End If
                        Case 118
                            If IsSupportSET50FF Then
                                oGridlist.TextMatrix(Row, 1) = mdlMains.strSET50FFUseName
                            End If
                        Case 131
                            If IsSupportSET100FF Then
                                oGridlist.TextMatrix(Row, 1) = mdlMains.strSET100FFUseName
                            End If
                    End Select
                    oGridlist.MergeColumnMatrix(Row, 2) = 2
                    oGridlist.FontBoldMatrix(Row, 1) = True
                    oGridlist.BackColorMatrix(Row, 1) = oColor_B
                    oGridlist.ForeColorMatrix(Row, 1) = Color.Black
                    oGridlist.TextAlignMatrix(Row, 1) = StockGridList.TextAlign.Left
                ' The main header rows are styled across every column, up to oGridlist.Cols.
                Case 2, 15, 28, 41, 54, 67, 80, 93, 106, 119, 132
                    oGridlist.TextMatrix(Row, 1) = "Index"
                    oGridlist.TextMatrix(Row, 2) = "Chg"
                    oGridlist.TextMatrix(Row, 3) = "%Chg"
                    For i = 1 To oGridlist.Cols
                        oGridlist.TextAlignMatrix(Row, i) = StockGridList.TextAlign.Center
                        oGridlist.ForeColorMatrix(Row, i) = Color.Black
                        oGridlist.FontBoldMatrix(Row, i) = True
                        oGridlist.BackColorMatrix(Row, i) = oColor_A
                    Next
                Case 3, 16, 29, 42, 55, 68, 81, 94, 107, 120, 133
                    oGridlist.TextUnderlineMatrix(Row, 1) = True
                ' The remaining header rows use SubHeaderBgColor with white bold text.
                Case 4, 17, 30, 43, 56, 69, 82, 95, 108, 121, 134
                    oGridlist.TextMatrix(Row, 1) = "Prev"
                    oGridlist.TextMatrix(Row, 2) = "Open"
                    oGridlist.TextMatrix(Row, 3) = "High"
                    For i = 1 To oGridlist.Cols
                        oGridlist.ForeColorMatrix(Row, i) = Color.White
                        oGridlist.BackColorMatrix(Row, i) = SubHeaderBgColor
                        oGridlist.FontBoldMatrix(Row, i) = True
                        oGridlist.TextAlignMatrix(Row, i) = StockGridList.TextAlign.Center
                    Next
                Case 6, 19, 32, 45, 58, 71, 84, 97, 110, 123, 136
                    oGridlist.TextMatrix(Row, 1) = "Low"
                    oGridlist.TextMatrix(Row, 2) = "P/E *"
                    oGridlist.TextMatrix(Row, 3) = "P/BV *"
                    For i = 1 To oGridlist.Cols
                        oGridlist.ForeColorMatrix(Row, i) = Color.White
                        oGridlist.BackColorMatrix(Row, i) = SubHeaderBgColor
                        oGridlist.FontBoldMatrix(Row, i) = True
                        oGridlist.TextAlignMatrix(Row, i) = StockGridList.TextAlign.Center
                    Next
                Case 8, 21, 34, 47, 60, 73, 86, 99, 112, 125, 138
                    oGridlist.TextMatrix(Row, 1) = "Deals"
                    oGridlist.TextMatrix(Row, 2) = "AccVal(M฿)"
                    oGridlist.TextMatrix(Row, 3) = "AccVol(K)"
                    For i = 1 To oGridlist.Cols
                        oGridlist.FontBoldMatrix(Row, i) = True
                        oGridlist.ForeColorMatrix(Row, i) = Color.White
                        oGridlist.BackColorMatrix(Row, i) = SubHeaderBgColor
                        oGridlist.TextAlignMatrix(Row, i) = StockGridList.TextAlign.Center
                    Next
                ' Here the styling loop runs before the captions are set.
                Case 10, 23, 36, 49, 62, 75, 88, 101, 114, 127, 140
                    For i = 1 To oGridlist.Cols
                        oGridlist.BackColorMatrix(Row, i) = oColor_A
                        oGridlist.FontBoldMatrix(Row, i) = True
                        oGridlist.ForeColorMatrix(Row, i) = Color.Black
                        oGridlist.TextAlignMatrix(Row, i) = StockGridList.TextAlign.Center
                    Next
                    oGridlist.TextMatrix(Row, 1) = "Stock"
                    oGridlist.TextMatrix(Row, 2) = "%Ratio"
                    oGridlist.TextMatrix(Row, 3) = "Vol(K)"
                ' Value rows need no static formatting.
                Case 5, 7, 9, 18, 20, 22, 31, 33, 35, 44, 46, 48, 57, 59, 61, 70, 72, 74, 83, 85, 87, 96, 98, 100, 109, 111, 113, 122, 124, 126, 135, 137, 139
                Case 11, 12, 13, 24, 25, 26, 37, 38, 39, 50, 51, 52, 63, 64, 65, 76, 77, 78, 89, 90, 91, 102, 103, 104, 115, 116, 117, 128, 129, 130, 141, 142, 143
                    ' Only column 2 of the last three rows of each block is drawn by custom code.
                    oGridlist.CustomDrawMatrix(Row, 2) = True
            End Select
        Catch objException As Exception
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        End Try
    End Sub

    ''' <summary>
    ''' bLoaded makes the build run once. The Finally block sets it even after an error, so a failed
    ''' load is not retried and the picture box is still refreshed. Tabs are removed before
    ''' SetTabPages selects a tab, and ReSizePictureBox, which reads arrMinWidthColumn, runs after
    ''' SetMinColumnWidth.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                If Not supportSetWB Then
                    tcMarketInfo.TabPages.Remove(tpSETWB)
                End If
                If Not IsSupportSET50FF Then
                    tcMarketInfo.TabPages.Remove(tpSET50FF)
                End If
                If Not IsSupportSET100FF Then
                    tcMarketInfo.TabPages.Remove(tpSET100FF)
                End If
                GetDC()
                SetStandardColor()
                DrawTable()
                SetTextAlignment()
                GetWebService()
                SetGridColor()
                SetBgColor()
                SetFontName()
                SetFontSize()
                SetArrText()
                SetMinColumnWidth()
                ReSizePictureBox()
                SetTabPages()
            End If
        Catch objException As Exception
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        Finally
            PictureBox1.Refresh()
            bLoaded = True
        End Try
    End Sub

    ''' <summary>
    ''' intCurTabIndex must fall within the tabs left after removals. Otherwise the exception is
    ''' logged and the display index is not applied.
    ''' </summary>
    Private Sub SetTabPages()
        Try
            tcMarketInfo.SelectedIndex = intCurTabIndex
            SetDisplayTabIndex(intCurTabIndex)
        Catch objException As Exception
            mdlMains.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, objException)
        End Try
    End Sub

    Private Sub wcMarketInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Activated()
    End Sub

    Private Sub wcMarketInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
End Class
