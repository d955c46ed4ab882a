Imports TorneRel.Libraries.StockGridView

Partial Public Class wcMarketInfo
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub ActivatedEventHandler()
    Public Delegate Sub SetDisplayEndOfDayEventHandler()
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)

    ' / Load completed (raised after every end-of-day reply, also a failed one)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' The tab pages in the order of the grid's 13-row blocks. A page that LoadControl removes keeps its place here,
    ''' so every page finds its own block.
    ''' </summary>
    Private arrTabPages() As TabPage

    Private strEndOfDay As String = ""

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oGridlist = New StockGridList
        oMsg = New TorneRel.Libraries.BroadcastMsg.Message
        ws = New TorneRel.Libraries.WebService.wsRef.Service
        oMarketInfo = New clsMarketInfo
        ReDim arrTextColumn(2)
        ReDim arrMinWidthColumn(2)
        arrTabPages = New TabPage() {tpSET, tpSET50, tpSET100, tpMAI, tpSETHD, tpSSET, tpSETCLMV, tpSETTHSI, tpSETWB, tpSET50FF, tpSET100FF}

        AddHandler ws.ReturnValueCompleted, AddressOf ws_ReturnValueCompleted
        AddHandler Me.Click, AddressOf wcMarketInfo_Click
        AddHandler PictureBox1.Click, AddressOf wcMarketInfo_Click
        AddHandler tcMarketInfo.Click, AddressOf wcMarketInfo_Click
        AddHandler Me.Load, AddressOf wcMarketInfo_Load

        ' No request is outstanding yet, so LoadControl may send the first one.
        FlagGetWs = True
        mdlMains.frmMainRef = Me
    End Sub

    ''' <summary>
    ''' The date of the last end-of-day reply (dd/MM/yy), for the host to show.
    ''' </summary>
    Public Property EndOfDay() As String
        Get
            Return Me.strEndOfDay
        End Get
        Set(ByVal value As String)
            Me.strEndOfDay = value
        End Set
    End Property

    Friend ReadOnly Property bSupportSetWB() As Boolean
        Get
            Return Me.supportSetWB
        End Get
    End Property

    ''' <summary>
    ''' Brings the block of the tab page at Index to the top of the grid.
    ''' </summary>
    Public Sub SetDisplayTabIndex(ByVal Index As Integer)
        Try
            oGridlist.StartRow = Array.IndexOf(arrTabPages, tcMarketInfo.TabPages(Index)) * 13
            If oGridlist.VScorllBar.Visible Then
                oGridlist.StartRow = Math.Min(oGridlist.StartRow, oGridlist.VScorllBar.Maximum)
                oGridlist.VScorllBar.Value = oGridlist.StartRow
            End If
            PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub tcMarketInfo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcMarketInfo.SelectedIndexChanged
        ' LoadControl removes pages and selects the saved tab itself; only the user's choice counts here.
        If bLoaded Then
            Me.CurTabIndex = tcMarketInfo.SelectedIndex
            SetDisplayTabIndex(intCurTabIndex)
        End If
    End Sub

    Private Sub wcMarketInfo_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        oGridlist.OnMouseWheel(sender, e)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        ' Before LoadControl, the grid has no columns to resize.
        If bLoaded Then
            ReSizePictureBox()
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The %Ratio cells (column 2 of the last three rows of each block): on the dark track, a bar as long as the
    ''' share of up, unchanged or down stocks, in their colour, with the percentage on it.
    ''' </summary>
    Private Sub oGridlist_CustomDraw(ByVal Row As Integer, ByVal Col As Integer, ByVal Rect As Rectangle, ByRef G As Graphics) Handles oGridlist.CustomDraw
        Dim arrBlock() As String = {"SET", "SET50", "SET100", "MAI", "SETHD", "sSET", "SETCLMV", "SETTHSI", "SETWB", "SET50FF", "SET100FF"}
        Dim arrRatio() As String = {"PUp", "PNoChg", "PDown"}
        Dim arrColor() As Color = {oUpColor, oNoChgColor, oDownColor}
        Try
            ' The grid passes the data row counted from 0, so table row r comes as r - 1.
            Dim intLine As Integer = (Row Mod 13) - 10
            Dim dblRatio As Double = CDbl(CallByName(oMarketInfo, arrBlock(Row \ 13) & arrRatio(intLine), CallType.Get))
            Dim oTrack As New Rectangle(Rect.X + 2, Rect.Y + 2, Rect.Width - 4, Rect.Height - 4)
            Using oBrush As New SolidBrush(oColor_C)
                G.FillRectangle(oBrush, oTrack)
            End Using
            Using oBrush As New SolidBrush(arrColor(intLine))
                G.FillRectangle(oBrush, oTrack.X, oTrack.Y, CInt(oTrack.Width * dblRatio / 100), oTrack.Height)
            End Using
            Using oFont As New Font(strFontName, intFontSize), oFormat As New StringFormat
                oFormat.Alignment = StringAlignment.Center
                oFormat.LineAlignment = StringAlignment.Center
                G.DrawString(Format(dblRatio, "#,##0.00") & " %", oFont, Brushes.White, oTrack, oFormat)
            End Using
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
