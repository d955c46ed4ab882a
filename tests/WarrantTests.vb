Imports System.Drawing
Imports prjMainApp
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.Warrant

Public Class WarrantTests
    Implements IDisposable

    Private window As New Form With {.Size = New Size(1000, 900)}

    ''' <summary>
    ''' The warrant page of a new main app, its saved page (the settings' defaults) loaded as of the market's day,
    ''' 2024-03-15. Its pages are shown in a window of their own, so the main app's Load does not add every other page;
    ''' behind another page when hidden.
    ''' </summary>
    Private Function LoadPage(ByRef main As frmMain, Optional ByVal hidden As Boolean = False) As prjWarrantMultiPage.wcWarrant
        With prjMainApp.My.MySettings.Default
            .WarrantSymbols = "PTT-W1;KBANK-C1;CPALL-P1;SET50-C1"
            .WarrantTradings = "253;253;90;253"
            .WarrantDividends = ";;;"
            .WarrantRiskFreeRates = "2.5;2.5;2.5;2.5"
        End With
        main = TestMarket.NewMain()
        Dim widget As prjWarrantMultiPage.wcWarrant = main.AddWarrantPage()
        widget.DateNow = "2024-03-15"
        If hidden Then main.tcWidgets.TabPages.Insert(0, "Other")
        Me.window.Controls.Add(main.tcWidgets)
        Me.window.Show()
        Assert.True(Me.Loaded(widget, 5), String.Join(" / ", main.lstLog.Items.Cast(Of String)()))
        Return widget
    End Function

    ''' <summary>Pumps until column col shows a Black-Scholes value and no request is outstanding.</summary>
    Private Function Loaded(ByVal widget As prjWarrantMultiPage.wcWarrant, ByVal col As Integer) As Boolean
        Return TestMarket.Pump(Function() widget.gridlist.TextMatrix(15, col) <> "" AndAlso widget.FlagGetWs)
    End Function

    ''' <summary>Releases the left button on the middle of a cell of the grid, as a click ends.</summary>
    Private Sub Click(ByVal widget As prjWarrantMultiPage.wcWarrant, ByVal row As Integer, ByVal col As Integer)
        Dim grid As StockGridList = widget.gridlist
        Raise(widget.PictureBox, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, grid.GetCellLeft(row, col) + 5, grid.GetCellTop(row, col) + grid.RowHeight \ 2, 0))
    End Sub

    ''' <summary>An LE line as the feed sends it (29 fields: board lot, ceiling and floor near the end).</summary>
    Private Function LeLine(ByVal symbol As String, ByVal last As String, ByVal prev As String, ByVal chg As String, ByVal pchg As String, ByVal turnover As String) As String
        Return "LE," & String.Join(";", symbol, last, "1000", last, last, "", "16:31:05", "", prev, prev, chg, pchg, "", "", "", turnover,
            "", "0", "B", "", "", "", "", "", "100", "", "99.00", "0.01", "")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.window.Close()
    End Sub

    <Fact>
    Public Sub SavedPageLoadsOnStartWithItsFigures()
        Dim main As frmMain = Nothing
        Dim grid As StockGridList = Me.LoadPage(main).gridlist

        ' PTT-W1: 1,630 days (4.47 years) to 31/08/2028, stock 34.25, exercise 32, dividend 2.00/34.25 = 5.84%,
        ' volatility 22.34% over 253 days; diluted by 2,000 million warrants on 28,563 million shares:
        ' 0.93456 × call 4.0905 = 3.8228, delta 0.93456 × 0.40488 = 0.3784, gearing 34.25 / 5.45 = 6.28.
        Assert.Equal({"PTT-W1", "15/03/24 16:30:00", "5.20", "5.45", "4.81", "34.25", "31/08/28", "1.0000", "32.00", "4.47",
                      "5.84", "2.50", "253", "22.34%", "3.8228", "9.34", "42.57", "6.28", "0.3784", "2.3780", "125,000",
                      "2,000,000,000", "(P) 3.20", "58.72", "7.03"}, Column(grid, 2, 1, 25))
        ' The put CPALL-P1: discount (7.05 + 60 - 55.75) × 1 = 11.30, in the money (60 - 55.75) / 60 = 7.08%.
        Assert.Equal({"CPALL-P1", "90", "(D) 11.30", "160.28", "7.08"}, Column(grid, 4, 1, 25).Where(Function(t, i) {0, 12, 22, 23, 24}.Contains(i)).ToArray())
        ' SET50-C1 follows the SET50 index level.
        Assert.Equal({"SET50-C1", "882.11"}, {grid.TextMatrix(1, 5), grid.TextMatrix(6, 5)})
        Assert.Equal("KBANK-C1", grid.TextMatrix(1, 3))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ChoosingAWarrantAndEnterFillsItsColumnAndIsSaved()
        Dim main As frmMain = Nothing
        Dim widget As prjWarrantMultiPage.wcWarrant = Me.LoadPage(main)
        Dim grid As StockGridList = widget.gridlist

        Me.Click(widget, 1, 3)
        Assert.True(widget.Combobox.Visible)
        Assert.Equal(grid.GetCellLeft(1, 3), widget.Combobox.Left)
        Enter(widget.Combobox, "advanc-w1")
        Assert.True(Me.Loaded(widget, 3))

        ' ADVANC-W1 expired on 08/03/2024: no period and no value, so premium, gearing and delta are 0.
        Assert.Equal({"ADVANC-W1", "15/03/24 16:30:00", "31.50", "32.00", "1.59", "212.00", "08/03/24", "1.0000", "180.00", "0.00",
                      "3.63", "2.50", "253", "19.40%", "0.0000", "0.00", "0.00", "0.00", "0.0000", "0.0000", "",
                      "100,000,000", "(P) 0.00", "0.00", "17.78"}, Column(grid, 3, 1, 25))
        Assert.Equal("PTT-W1;ADVANC-W1;CPALL-P1;SET50-C1", prjMainApp.My.MySettings.Default.WarrantSymbols)
        Assert.Equal("253;253;90;253", prjMainApp.My.MySettings.Default.WarrantTradings)

        ' Space moves the editor to the next column, CPALL-P1's.
        widget.OnSpaceBar()
        Assert.Equal(grid.GetCellLeft(1, 4), widget.Combobox.Left)
        Assert.Equal("CPALL-P1", widget.Combobox.Text)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub EditingDividendRateAndTradingDaysRecalculates()
        Dim main As frmMain = Nothing
        Dim widget As prjWarrantMultiPage.wcWarrant = Me.LoadPage(main)
        Dim grid As StockGridList = widget.gridlist
        Dim dividend As TextBox = Part(Of TextBox)(widget, "TextBox_Dividend")
        Dim rate As TextBox = Part(Of TextBox)(widget, "TextBox_RiskFreeRate")
        Dim days As ComboBox = Part(Of ComboBox)(widget, "ComboBox1")

        ' No dividend: 0.93456 × call 9.0912 = 8.4964, delta 0.93456 × 0.73121 = 0.6834.
        Me.Click(widget, 11, 2)
        Assert.True(dividend.Visible)
        dividend.Text = "0"
        Raise(dividend, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal({"0.00", "8.4964", "0.6834"}, {grid.TextMatrix(11, 2), grid.TextMatrix(15, 2), grid.TextMatrix(19, 2)})

        ' A risk-free rate of 5%.
        Me.Click(widget, 12, 2)
        rate.Text = "5"
        Raise(rate, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal({"5.00", "10.1988", "0.7506"}, {grid.TextMatrix(12, 2), grid.TextMatrix(15, 2), grid.TextMatrix(19, 2)})

        ' 90 trading days: the service's volatility of the last 90 closes, the dividend kept.
        Me.Click(widget, 13, 2)
        Assert.True(days.Visible)
        days.Text = "90"
        GetType(ComboBox).GetMethod("OnDropDownClosed", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(days, New Object() {EventArgs.Empty})
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(13, 2) = "90" AndAlso widget.FlagGetWs AndAlso grid.TextMatrix(14, 2) <> "22.34%"))
        Assert.Equal({"0.00", "5.00", "20.98%"}, {grid.TextMatrix(11, 2), grid.TextMatrix(12, 2), grid.TextMatrix(14, 2)})
        Assert.Equal("90;253;90;253", prjMainApp.My.MySettings.Default.WarrantTradings)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub EmptyEntryClearsUnknownSendsNothingAndAnErrorReplyIsLogged()
        Dim main As frmMain = Nothing
        Dim widget As prjWarrantMultiPage.wcWarrant = Me.LoadPage(main)
        Dim grid As StockGridList = widget.gridlist

        Me.Click(widget, 1, 2)
        Enter(widget.Combobox, "")
        Assert.Equal({"Enter"}.Concat(Enumerable.Repeat("", 24)).ToArray(), Column(grid, 2, 1, 25))
        Assert.Equal(";KBANK-C1;CPALL-P1;SET50-C1", prjMainApp.My.MySettings.Default.WarrantSymbols)

        ' A warrant the list does not hold is not asked for.
        Me.Click(widget, 1, 2)
        Enter(widget.Combobox, "XYZ-W1")
        Assert.True(widget.FlagGetWs)
        Assert.Equal("Enter", grid.TextMatrix(1, 2))

        ' One the list holds and the service does not: its error reply is reported and no figure is shown.
        widget.Combobox.AutoCompleteCustomSource.Add("ZZZ-W1")
        Me.Click(widget, 1, 2)
        Enter(widget.Combobox, "zzz-w1")
        Assert.True(TestMarket.Pump(Function() Logged(main, "WebService_ReturnValueCompleted") AndAlso widget.FlagGetWs))
        Assert.Equal(Enumerable.Repeat("", 24).ToArray(), Column(grid, 2, 1, 25).Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub PageBoxSwitchesPagesAndUpdatesOfTheHiddenPageShowOnReturn()
        Dim main As frmMain = Nothing
        Dim widget As prjWarrantMultiPage.wcWarrant = Me.LoadPage(main)
        Dim grid As StockGridList = widget.gridlist
        Dim pages As ComboBox = widget.Parent.Controls.OfType(Of ComboBox)().Single()

        pages.SelectedIndex = 1
        Assert.Equal(Enumerable.Repeat("Enter", 4).ToArray(), Enumerable.Range(2, 4).Select(Function(c) grid.TextMatrix(1, c)).ToArray())
        Me.Click(widget, 1, 2)
        Enter(widget.Combobox, "KBANK-C1")
        Assert.True(Me.Loaded(widget, 2))
        Assert.Equal("KBANK-C1", grid.TextMatrix(1, 2))

        widget.DataIn(LeLine("PTT-W1", "5.60", "5.20", "0.40", "7.69", "1300"))
        Assert.Equal("KBANK-C1", grid.TextMatrix(1, 2))
        pages.SelectedIndex = 0
        Assert.Equal({"PTT-W1", "5.60"}, {grid.TextMatrix(1, 2), grid.TextMatrix(4, 2)})
        Assert.Equal("PTT-W1;KBANK-C1;CPALL-P1;SET50-C1", prjMainApp.My.MySettings.Default.WarrantSymbols)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub PageChosenWhileAWarrantLoadsShowsOnceItIsIn()
        Dim main As frmMain = Nothing
        Dim widget As prjWarrantMultiPage.wcWarrant = Me.LoadPage(main)
        Dim grid As StockGridList = widget.gridlist
        Dim pages As ComboBox = widget.Parent.Controls.OfType(Of ComboBox)().Single()

        pages.SelectedIndex = 1
        Me.Click(widget, 1, 2)
        Enter(widget.Combobox, "KBANK-C1")
        pages.SelectedIndex = 0
        Assert.True(TestMarket.Pump(Function() widget.FlagGetWs))
        Assert.Equal({"PTT-W1", "KBANK-C1", "CPALL-P1", "SET50-C1"}, Enumerable.Range(2, 4).Select(Function(c) grid.TextMatrix(1, c)).ToArray())
        pages.SelectedIndex = 1
        Assert.Equal("KBANK-C1", grid.TextMatrix(1, 2))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub LeAndIsLinesRecalculateAndFlash()
        Dim main As frmMain = Nothing
        Dim widget As prjWarrantMultiPage.wcWarrant = Me.LoadPage(main)
        Dim grid As StockGridList = widget.gridlist

        ' The warrant's own price: last, change, turnover, premium and gearing move; the price cell flashes.
        widget.DataIn(LeLine("PTT-W1", "5.60", "5.20", "0.40", "7.69", "1300"))
        Assert.Equal({"5.60", "7.69", "1,300", "6.12"}, {grid.TextMatrix(4, 2), grid.TextMatrix(5, 2), grid.TextMatrix(21, 2), grid.TextMatrix(18, 2)})
        Assert.Equal(Now.ToString("dd/MM/yy") & " 16:31:05", grid.TextMatrix(2, 2))
        Assert.Equal(widget.FlashColor, grid.BackColorMatrix(4, 2))
        Assert.True(TestMarket.Pump(Function() grid.BackColorMatrix(4, 2) = widget.BgColor, 3000))

        ' The underlying's price: the stock price cell of every warrant on PTT flashes, the value follows.
        widget.DataIn(LeLine("PTT", "35.00", "33.25", "1.75", "5.26", "20000"))
        Assert.Equal({"35.00", "4.1115"}, {grid.TextMatrix(6, 2), grid.TextMatrix(15, 2)})
        Assert.Equal(widget.FlashColor, grid.BackColorMatrix(6, 2))
        Assert.Equal("120.00", grid.TextMatrix(6, 3))

        ' The SET50 index (group 95) moves SET50-C1.
        widget.DataIn("IS,A;95;900.00;19.86;2.26;1000;2000;3000;1;1;1;1;1;1;16:31:05;;;")
        Assert.Equal("900.00", grid.TextMatrix(6, 5))
        Assert.True(TestMarket.Pump(Function() grid.BackColorMatrix(6, 2) = widget.BgColor AndAlso grid.BackColorMatrix(6, 5) = widget.BgColor, 3000))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub PageShownAfterFeedLinesArriveRedraws()
        Dim main As frmMain = Nothing
        Dim widget As prjWarrantMultiPage.wcWarrant = Me.LoadPage(main, True)
        Dim grid As StockGridList = widget.gridlist
        Dim paints As Integer = 0
        AddHandler widget.PictureBox.Paint, Sub() paints += 1

        ' The price flashes and its colour comes back while the page has never been shown.
        Assert.False(widget.IsHandleCreated)
        widget.DataIn(LeLine("PTT-W1", "5.60", "5.20", "0.40", "7.69", "1300"))
        Assert.True(TestMarket.Pump(Function() grid.BackColorMatrix(4, 2) = widget.BgColor, 3000))

        main.tcWidgets.SelectedIndex = 1
        Assert.True(TestMarket.Pump(Function() paints > 0, 3000))
        paints = 0
        widget.DataIn(LeLine("PTT-W1", "5.65", "5.20", "0.45", "8.65", "1400"))
        Assert.True(TestMarket.Pump(Function() paints > 0, 3000))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub FormulasGiveTheValuesWorkedByHand()
        Dim lib1 As New libWarrant()

        ' S = K = 100, r 5%, σ 20%, one year: d1 = 0.35, d2 = 0.15; call 10.4506 (delta N(d1) = 0.6368), put 5.5735.
        Assert.Equal(10.4506, lib1.GetBlackSholesC(100, 100, 5, 0, 0.04, 1, "C"), 4)
        Assert.Equal(0.6368, lib1.GetDelta(), 4)
        Assert.Equal(5.5735, lib1.GetBlackSholesC(100, 100, 5, 0, 0.04, 1, "P"), 4)
        Assert.Equal(-0.3632, lib1.GetDelta(), 4)
        ' With a 2% dividend yield, half a year, S 50, K 55, σ 30%: call 2.4289, put 7.1076.
        Assert.Equal(2.4289, lib1.GetBlackSholesC(50, 55, 3, 2, 0.09, 0.5, "C"), 4)
        Assert.Equal(7.1076, lib1.GetBlackSholesC(50, 55, 3, 2, 0.09, 0.5, "P"), 4)

        ' A company warrant on 2 shares, 100 warrants on 800 shares: 2 × 800 / 1000 × 10.4506 = 16.7210, delta 0.8 × 0.6368.
        Assert.Equal(16.721, lib1.GetBlackSholes(100, 100, 5, 0, 0.04, 1, 100, 800, 2), 3)
        Assert.Equal(0.5095, lib1.GetDelta(), 4)
        Assert.Equal(8, lib1.GerGearingRatio(100, 25, 2), 6)
        Assert.Equal(4.0757, lib1.GerDeltaElasticity(8), 4)

        ' Warrant 25 for 2 shares at 90 against a share of 100: (12.5 + 90 - 100) / 100 = 2.5%; 25 over 20 is +25%.
        Assert.Equal(2.5, lib1.GetAllInPremium(25, 2, 90, 100), 6)
        Assert.Equal(25, lib1.GetPremiumOnBS(25, 20), 6)
        Assert.Equal(11.1111, lib1.GetInOutMoney(100, 90, 2, "C"), 4)
        Assert.Equal(-11.1111, lib1.GetInOutMoney(100, 90, 2, "P"), 4)

        ' 91 days are 0.2493 of a year; an expired warrant has none, is worth nothing and has no delta.
        Assert.Equal(0.2493, lib1.GetPeriodYears("2024-3-15", "2024-06-14"), 4)
        Assert.Equal(0, lib1.GetPeriodYears("2024-03-15 16:30:00", "2024-03-08"))
        Assert.Equal(0, lib1.GetBlackSholes(212, 180, 2.5, 3.63, 0.0376, 0, 100, 2974, 1))
        Assert.Equal(0, lib1.GetDelta())
    End Sub
End Class
