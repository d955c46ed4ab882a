' Keeps one warrant's quote, terms and derived analytics as formatted strings and writes them into
' one column of a wcWarrant grid, with rows 1 to 25 each holding a fixed field. Callers fill the
' properties and then call either ShowData, which only writes the stored values, or Calculate_Bt,
' which first works out the period, pricing, ratios and discount/premium through a libWarrant
' instance and then writes every row. Calculate_Bt also flashes changed price cells and applies
' the grid's colour helpers. RefreshVolume is shared by both paths to write the volume row. Most
' numeric getters return the stored text reformatted with two decimals and thousands separators.
Imports System.Threading
Imports System.Globalization
Imports System.Timers
Imports System.Threading.Thread
Imports TorneRel.Libraries.Warrant
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' Each instance maps to one grid column chosen by Column. Text-backed numeric fields start at
''' "0.00" so the CDbl calls in the display methods have something to parse before any data arrives.
''' </summary>
Public Class Warrant
#Region "Property"

    Dim _Share As String = ""
    Dim _LastUpdate As String
    Dim _Prev As String = "0.00"
    Dim _Chg As String = "0.00"
    Dim _LastPrice As String = "0.00"
    Dim _PerCentChange As String = "0.00"
    Dim _LastStkPrice As String = "0.00"
    Dim _ExpirationDate
    Dim _ConversionRatio
    Dim _ExcercisePrice As String = "0.00"
    Dim _Period As Single
    Dim _DividentYield As String
    Dim _RiskFreeRate As String
    Dim _Trading As String
    Dim _Volatility As Single
    Dim _BlackScholes
    Dim _AllInPremium
    Dim _PremiumOnBS
    Dim _GearingRatio
    Dim _Delta
    Dim _DeltaElasticity
    Dim _Turnover
    Dim _NoWarrant

    Dim _DiscountPremium As Double
    Dim _InOutMoney As String

    Dim _Column As Integer
    ''' <summary>
    ''' The ceiling and floor defaults are numeric text, so their getters return them formatted with
    ''' two decimals rather than passing them through.
    ''' </summary>
    Dim _Ceiling As String = "99,999"
    Dim _Floor As String = "-0.001"
    Dim _StkCeiling As String = "99,999"
    Dim _StkFloor As String = "-0.001"
    Dim _StkChg As String = "0.00"
    ''' <summary>
    ''' BoardLot defaults to 1, so RefreshVolume's lot multiplication leaves the turnover unchanged
    ''' until a lot size is set.
    ''' </summary>
    Dim _BoardLot As Integer = 1
    Dim _PrevStkPrice As Double = CDbl("0.00")
    ''' <summary>
    ''' Only "P" changes behaviour: it picks the put-style discount formula and is passed on to
    ''' GetInOutMoney. Any other value, including this default, takes the other formula.
    ''' </summary>
    Dim _OptionsType As String = "N"
    'oGreek
    Dim _StrX As Single
    Dim _StrW As String
    Dim _StrS As Single
    Dim _Ssq As Single
    Dim _Nu As Double
    Dim _StrQ As Single
    Dim _StrK As Double
    Dim _ItemOne As String
    ''' <summary>
    ''' When True, Calculate_Bt compares the new prices with the grid and starts flash timers for
    ''' changed cells. Calculate_Bt resets it to False after row 5 is written, so only the first run
    ''' after it is set can flash.
    ''' </summary>
    Public FlagPassDataIn As Boolean
    ''' <summary>
    ''' Calculate_Bt sets this back to False after it finishes writing the grid.
    ''' </summary>
    Public doUpdateDataIn As Boolean
    Dim _PerDiscountPremium As Double
    Public under_symbol As String = ""

    Public Property OptionsType() As String
        Get
            Return _OptionsType
        End Get
        Set(ByVal Value As String)
            _OptionsType = Value
        End Set
    End Property


    Public Property PerDiscountPremium() As Double
        Get
            Return _PerDiscountPremium
        End Get
        Set(ByVal Value As Double)
            _PerDiscountPremium = Value
        End Set
    End Property

    ''' <summary>
    ''' The value goes in and out as text but is stored as a Double, so setting an empty or
    ''' non-numeric string makes CDbl throw.
    ''' </summary>
    Public Property PrevStkPrice() As String
        Get
            Return CStr(_PrevStkPrice)
        End Get
        Set(ByVal Value As String)
            _PrevStkPrice = CDbl(Value)
        End Set
    End Property

    Public Property ItemOne() As String
        Get
            Return _ItemOne
        End Get
        Set(ByVal Value As String)
            _ItemOne = Value
        End Set
    End Property

    Public Property BoardLot() As Integer
        Get
            Return _BoardLot
        End Get
        Set(ByVal Value As Integer)
            _BoardLot = Value
        End Set
    End Property

    Public Property Share() As String
        Get
            Return _Share
        End Get
        Set(ByVal Value As String)
            _Share = Value
        End Set
    End Property

    ''' <summary>
    ''' Numeric text comes back as "#,##0.00", for example "1234.5" becomes "1,234.50". Non-numeric
    ''' text is returned unchanged. Prev, LastPrice, PerCentChange and the ceiling/floor getters
    ''' follow the same rule.
    ''' </summary>
    Public Property Chg() As String
        Get
            If IsNumeric(_Chg) Then
                Chg = Format(CDbl(_Chg), "#,##0.00")
            Else
                Chg = _Chg
            End If
        End Get
        Set(ByVal Value As String)
            _Chg = Value
        End Set
    End Property

    Public Property LastUpdate() As String
        Get
            Return _LastUpdate
        End Get
        Set(ByVal Value As String)
            _LastUpdate = Value
        End Set
    End Property

    Public Property Prev() As String
        Get
            If IsNumeric(_Prev) Then
                Prev = Format(CDbl(_Prev), "#,##0.00")
            Else
                Prev = _Prev
            End If
        End Get
        Set(ByVal Value As String)
            _Prev = Value
        End Set
    End Property

    Public Property LastPrice() As String
        Get
            If IsNumeric(_LastPrice) Then
                LastPrice = Format(CDbl(_LastPrice), "#,##0.00")
            Else
                LastPrice = _LastPrice
            End If
        End Get
        Set(ByVal Value As String)
            _LastPrice = Value
        End Set
    End Property

    Public Property PerCentChange() As String
        Get
            If IsNumeric(_PerCentChange) Then
                PerCentChange = Format(CDbl(_PerCentChange), "#,##0.00")
            Else
                PerCentChange = _PerCentChange
            End If
        End Get
        Set(ByVal Value As String)
            _PerCentChange = Value
        End Set
    End Property

    ''' <summary>
    ''' The Double is stored in a String field and read back rounded to two decimals, for example
    ''' 12.3456 returns 12.35.
    ''' </summary>
    Public Property LastStkPrice() As Double
        Get
            If IsNumeric(_LastStkPrice) Then
                LastStkPrice = CDbl(Format(CDbl(_LastStkPrice), "#,##0.00"))
            Else
                LastStkPrice = _LastStkPrice
            End If
        End Get
        Set(ByVal Value As Double)
            _LastStkPrice = Value
        End Set
    End Property

    Public Property ExpirationDate() As String
        Get
            Return _ExpirationDate
        End Get
        Set(ByVal Value As String)
            _ExpirationDate = Value
        End Set
    End Property

    Public Property ConversionRatio() As String
        Get
            Return _ConversionRatio
        End Get
        Set(ByVal Value As String)
            _ConversionRatio = Value
        End Set
    End Property

    ''' <summary>
    ''' Only short decimal parts are padded. "5.5" returns "5.50" and "5" returns "5.00", but
    ''' "5.125" or "1000.50" come back as given with no thousands separator.
    ''' </summary>
    Public Property ExcercisePrice() As String
        Get
            If IsNumeric(_ExcercisePrice) Then
                If _ExcercisePrice.Contains(".") Then
                    If _ExcercisePrice.Split(".")(1).Length = 1 Then
                        ExcercisePrice = Format(CDbl(_ExcercisePrice), "#,##0.00")
                    Else
                        ExcercisePrice = _ExcercisePrice
                    End If
                Else
                    ExcercisePrice = Format(CDbl(_ExcercisePrice), "#,##0.00")
                End If

            Else
                ExcercisePrice = _ExcercisePrice
            End If
        End Get
        Set(ByVal Value As String)
            _ExcercisePrice = Value
        End Set
    End Property

    Public Property Period() As Single
        Get
            Return _Period
        End Get
        Set(ByVal Value As Single)
            _Period = Value
        End Set
    End Property

    Public Property DividentYield() As String
        Get
            Return _DividentYield
        End Get
        Set(ByVal Value As String)
            _DividentYield = Value
        End Set
    End Property

    Public Property RiskFreeRate() As String
        Get
            Return _RiskFreeRate
        End Get
        Set(ByVal Value As String)
            _RiskFreeRate = Value
        End Set
    End Property

    Public Property Trading() As String
        Get
            Return _Trading
        End Get
        Set(ByVal Value As String)
            _Trading = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter rounds to two decimals, for example 35.456 returns 35.46. This rounded value is
    ''' what Calculate_Bt squares.
    ''' </summary>
    Public Property Volatility() As Single
        Get
            If IsNumeric(_Volatility) Then
                Volatility = CSng(Format(CDbl(_Volatility), "#,##0.00"))
            Else
                Volatility = _Volatility
            End If
        End Get
        Set(ByVal Value As Single)
            _Volatility = Value
        End Set
    End Property

    Public Property BlackScholes() As String
        Get
            Return _BlackScholes
        End Get
        Set(ByVal Value As String)
            _BlackScholes = Value
        End Set
    End Property

    Public Property AllInPremium() As String
        Get
            Return _AllInPremium
        End Get
        Set(ByVal Value As String)
            _AllInPremium = Value
        End Set
    End Property

    Public Property PremiumOnBS() As String
        Get
            Return _PremiumOnBS
        End Get
        Set(ByVal Value As String)
            _PremiumOnBS = Value
        End Set
    End Property

    Public Property GearingRatio() As String
        Get
            Return _GearingRatio
        End Get
        Set(ByVal Value As String)
            _GearingRatio = Value
        End Set
    End Property

    Public Property Delta() As String
        Get
            Return _Delta
        End Get
        Set(ByVal Value As String)
            _Delta = Value
        End Set
    End Property

    Public Property DeltaElasticity() As String
        Get
            Return _DeltaElasticity
        End Get
        Set(ByVal Value As String)
            _DeltaElasticity = Value
        End Set
    End Property

    Public Property Turnover() As String
        Get
            Return _Turnover
        End Get
        Set(ByVal Value As String)
            _Turnover = Value
        End Set
    End Property

    Public Property NoWarrant() As String
        Get
            Return _NoWarrant
        End Get
        Set(ByVal Value As String)
            _NoWarrant = Value
        End Set
    End Property

    Public Property DiscountPremium() As Double
        Get
            Return _DiscountPremium
        End Get
        Set(ByVal Value As Double)
            _DiscountPremium = Value
        End Set
    End Property

    Public Property InOutMoney() As String
        Get
            Return _InOutMoney
        End Get
        Set(ByVal Value As String)
            _InOutMoney = Value
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return _Column
        End Get
        Set(ByVal Value As Integer)
            _Column = Value
        End Set
    End Property

    Public Property Ceiling() As String
        Get
            If IsNumeric(_Ceiling) Then
                Ceiling = Format(CDbl(_Ceiling), "#,##0.00")
            Else
                Ceiling = _Ceiling
            End If
        End Get
        Set(ByVal Value As String)
            _Ceiling = Value
        End Set
    End Property

    Public Property Floor() As String
        Get
            If IsNumeric(_Floor) Then
                Floor = Format(CDbl(_Floor), "#,##0.00")
            Else
                Floor = _Floor
            End If
        End Get
        Set(ByVal Value As String)
            _Floor = Value
        End Set
    End Property
    Public Property StkCeiling() As String
        Get
            If IsNumeric(_StkCeiling) Then
                StkCeiling = Format(CDbl(_StkCeiling), "#,##0.00")
            Else
                StkCeiling = _StkCeiling
            End If
        End Get
        Set(ByVal Value As String)
            _StkCeiling = Value
        End Set
    End Property

    Public Property StkFloor() As String
        Get
            If IsNumeric(_StkFloor) Then
                StkFloor = Format(CDbl(_StkFloor), "#,##0.00")
            Else
                StkFloor = _StkFloor
            End If
        End Get
        Set(ByVal Value As String)
            _StkFloor = Value
        End Set
    End Property
    Public Property StkChg() As String
        Get
            If IsNumeric(_StkChg) Then
                StkChg = Format(CDbl(_StkChg), "#,##0.00")
            Else
                StkChg = _StkChg
            End If
        End Get
        Set(ByVal Value As String)
            _StkChg = Value
        End Set
    End Property

    Public Property StrX() As Single
        Get
            Return _StrX
        End Get
        Set(ByVal Value As Single)
            _StrX = Value
        End Set
    End Property

    Public Property StrW() As String
        Get
            Return _StrW
        End Get
        Set(ByVal Value As String)
            _StrW = Value
        End Set
    End Property

    Public Property StrS() As Single
        Get
            Return _StrS
        End Get
        Set(ByVal Value As Single)
            _StrS = Value
        End Set
    End Property

    Public Property Ssq() As Single
        Get
            Return _Ssq
        End Get
        Set(ByVal Value As Single)
            _Ssq = Value
        End Set
    End Property

    Public Property Nu() As Double
        Get
            Return _Nu
        End Get
        Set(ByVal Value As Double)
            _Nu = Value
        End Set
    End Property

    Public Property StrK() As Double
        Get
            Return _StrK
        End Get
        Set(ByVal Value As Double)
            _StrK = Value
        End Set
    End Property

#End Region


#Region "Methods"

    ''' <summary>
    ''' Sets the culture of the calling thread, not just this object, so the "," and "." in the
    ''' formatted strings parse back the same way in the later CDbl calls.
    ''' </summary>
    Public Sub New()
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
    End Sub

    ''' <summary>
    ''' Writes the stored values as they are, with no recalculation. Unlike Calculate_Bt, several
    ''' rows use CDbl or FormatNumber directly. An empty or non-numeric value such as NoWarrant or
    ''' DividentYield therefore throws, gets logged, and leaves all later rows unwritten.
    ''' </summary>
    Public Sub ShowData(ByVal War As wcWarrant)
        Try
            With War
                .gridlist.TextMatrix(1, Me.Column) = Me.Share
                If IsDate(Me.LastUpdate) Then
                    .gridlist.TextMatrix(2, Me.Column) = CDate(Me.LastUpdate).ToString("dd/MM/yy HH:mm:ss")
                Else
                    .gridlist.TextMatrix(2, Me.Column) = Me.LastUpdate
                End If

                .gridlist.TextMatrix(3, Me.Column) = Format(CDbl(Me.Prev), "#,##0.00")

                .gridlist.TextMatrix(4, Me.Column) = FormatNumber(Me.LastPrice, 2, TriState.True)

                ' A zero previous price makes the percent change meaningless, so "N/A" is shown
                ' instead.
                If CDbl(Me.Prev) = 0 Then
                    .gridlist.TextMatrix(5, Me.Column) = "N/A"
                Else
                    If IsNumeric(Me.PerCentChange) Then
                        .gridlist.TextMatrix(5, Me.Column) = Format(CDbl(Me.PerCentChange), "#,##0.00")
                    Else
                        .gridlist.TextMatrix(5, Me.Column) = Me.PerCentChange
                    End If
                End If

                .gridlist.FormatStringMatrix(6, Me.Column) = "#,##0.00"
                .gridlist.TextMatrix(6, Me.Column) = Format(Me.LastStkPrice, "#,##0.00")

                ' An unset expiry, where CStr gives "", is stored back as "" so the date test
                ' below falls through and writes an empty cell.
                If CStr(Me.ExpirationDate) = "" Then
                    Me.ExpirationDate = ""
                End If
                If IsDate(Me.ExpirationDate) Then
                    .gridlist.TextMatrix(7, Me.Column) = CDate(Me.ExpirationDate).ToString("dd/MM/yy")
                Else
                    .gridlist.TextMatrix(7, Me.Column) = Me.ExpirationDate
                End If
                .gridlist.TextMatrix(8, Me.Column) = FormatNumber(Me.ConversionRatio, 4, TriState.True)

                .gridlist.TextMatrix(9, Me.Column) = Me.ExcercisePrice

                .gridlist.TextMatrix(10, Me.Column) = Me.Period.ToString("0.00")

                .gridlist.TextMatrix(11, Me.Column) = FormatNumber(Me.DividentYield, 2, TriState.True)

                .gridlist.TextMatrix(12, Me.Column) = FormatNumber(Me.RiskFreeRate, 2, TriState.True)

                .gridlist.TextMatrix(13, Me.Column) = Me.Trading

                .gridlist.TextMatrix(14, Me.Column) = Format(Me.Volatility, "#,##0.00") & "%"
                .gridlist.TextMatrix(15, Me.Column) = Me.BlackScholes

                .gridlist.TextMatrix(16, Me.Column) = Format(CDbl(Me.AllInPremium), "#,##0.00")

                .gridlist.TextMatrix(17, Me.Column) = Format(CDbl(Me.PremiumOnBS), "#,##0.00")

                .gridlist.TextMatrix(18, Me.Column) = FormatNumber(Me.GearingRatio, 2, TriState.True)

                .gridlist.TextMatrix(19, Me.Column) = Format(CDbl(Me.Delta), "#,##0.0000")

                .gridlist.TextMatrix(20, Me.Column) = Format(CDbl(Me.DeltaElasticity), "#,##0.0000")
                Me.RefreshVolume(War)

                .gridlist.TextMatrix(22, Me.Column) = CDbl(Me.NoWarrant).ToString("#,##0")

                ' A positive value is labelled "(D)" and zero or negative is labelled "(P)". Both
                ' show the absolute value, so -1.5 appears as "(P) 1.50".
                If Me.DiscountPremium > 0 Then
                    .gridlist.TextMatrix(23, Me.Column) = "(D) " & FormatNumber(System.Math.Abs(Me.DiscountPremium), 2, TriState.True)
                Else
                    .gridlist.TextMatrix(23, Me.Column) = "(P) " & FormatNumber(System.Math.Abs(Me.DiscountPremium), 2, TriState.True)
                End If

                .gridlist.TextMatrix(24, Me.Column) = FormatNumber(System.Math.Abs(Me.PerDiscountPremium), 2, TriState.True)

                .gridlist.TextMatrix(25, Me.Column) = Me.InOutMoney
            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' One libWarrant per Warrant instance supplies every pricing and ratio calculation in
    ''' Calculate_Bt.
    ''' </summary>
    Dim libWarrant As New libWarrant
    ''' <summary>
    ''' Steps run in a fixed order: normalise wcWar.DateNow, derive Period, price the warrant,
    ''' derive the ratios and discount/premium, then write every grid row and apply colours. Any
    ''' exception is logged through DetectErrorMsg and ends the method, possibly before the grid is
    ''' touched.
    ''' </summary>
    Public Sub Calculate_Bt(ByRef wcWar As wcWarrant)
        Dim Long_WarType As Byte
        Dim BS_Cal As Double
        Dim Str_S_Price As String
        Dim Str_W_Price As String
        Try
            If Not Prev = "" Then
                Str_S_Price = FormatNumber(Prev, 2, TriState.True)
            End If
            If Not LastPrice = "" Then
                Str_W_Price = FormatNumber(LastPrice, 4, TriState.True)
            End If
            ' Volatility is a percentage, so 35 gives (0.35)^2 = 0.1225.
            Ssq = (Volatility / 100) ^ 2
            LastStkPrice = CDbl(Format(StrS, "0.00"))
            ' When _booBudistDate is False, DateNow is rebuilt as year-month-day without zero
            ' padding. Years of 2540 or more are shifted down by 543, so 2567-03-05 becomes
            ' "2024-3-5".
            If _booBudistDate = False Then
                If CDate(wcWar.DateNow).Year < 2540 Then
                    wcWar.DateNow = CDate(wcWar.DateNow).Year & "-" & CDate(wcWar.DateNow).Month & "-" & CDate(wcWar.DateNow).Day
                Else
                    wcWar.DateNow = CDate(wcWar.DateNow).Year - 543 & "-" & CDate(wcWar.DateNow).Month & "-" & CDate(wcWar.DateNow).Day
                End If
            Else
                Dim outputFormat As String = "yyyy-MM-dd HH:mm:ss"     ' Can be any known date and time format, e.g, "dd-MM-yy"
                Dim parsedDate As DateTime = New DateTime()
                Dim s As String = wcWar.DateNow

                Dim Language As String = ""
                ' The pattern is picked from the separators present: both "-" and ":" mean full
                ' date-time, "-" alone means date only, and anything else is treated as time only.
                ' A time-only parse takes the current date. If parsing fails, DateNow is left as
                ' it was.
                If InStr(s, "-", CompareMethod.Text) > 0 AndAlso InStr(s, ":", CompareMethod.Text) > 0 Then
                    Language = "yyyy-MM-dd HH:mm:ss"
                ElseIf InStr(s, "-", CompareMethod.Text) > 0 AndAlso InStr(s, ":", CompareMethod.Text) = 0 Then
                    Language = "yyyy-MM-dd"
                Else
                    Language = "HH:mm:ss"
                End If
                If DateTime.TryParseExact(s, Language, CultureInfo.InvariantCulture, DateTimeStyles.None, parsedDate) Then
                    If outputFormat <> "" Then
                        wcWar.DateNow = parsedDate.ToString(outputFormat, oGlobalCulture)
                    Else
                        wcWar.DateNow = parsedDate.ToString()
                    End If
                End If
            End If
            ' ItemOne holds the expiry date. Without it nothing after this point runs, including
            ' the grid writes.
            If ItemOne = "" Then Exit Sub
            Try
                ' If the library call throws, the fallback counts days to expiry over 365, rounded
                ' to two places; 73 days gives 0.2.
                Period = libWarrant.GetPeriodYears(wcWar.DateNow, CDate(ItemOne).ToString("yyyy-MM-dd"))
            Catch ex As Exception
                Period = Math.Round(CDbl(DateDiff(DateInterval.Day, CDate(wcWar.DateNow), CDate(CDate(ItemOne).ToString("yyyy-MM-dd")))) / 365, 2)
            End Try

            ' A share name containing "-W" or no marker uses the first pricing call; only "-C"
            ' selects the second, which is passed the "C" flag.
            If InStr(Share, "-W") > 0 Then
                Long_WarType = 1
            ElseIf InStr(Share, "-C") > 0 Then
                Long_WarType = 2
            Else
                Long_WarType = 1
            End If
            Try
                Select Case Long_WarType
                    Case 1 'Warrant(Call)
                        BS_Cal = libWarrant.GetBlackSholes(Me.StrS, Me.StrK, Me.RiskFreeRate, Me.DividentYield, Me.Ssq, Me.Period, Me.NoWarrant, Me.Nu, Me.ConversionRatio)
                    Case 2 'CAll Warrant(Put)
                        BS_Cal = libWarrant.GetBlackSholesC(Me.StrS, Me.StrK, Me.RiskFreeRate, Me.DividentYield, Me.Ssq, Me.Period, "C")
                End Select
            Catch ex As Exception
                BS_Cal = 0
            Finally

            End Try

            BlackScholes = FormatNumber(BS_Cal, 4, TriState.True)

            AllInPremium = libWarrant.GetAllInPremium(Me.StrW, Me.ConversionRatio, Me.StrK, Me.StrS)
            If BS_Cal <> 0 Then
                PremiumOnBS = libWarrant.GetPremiumOnBS(Me.StrW, BS_Cal)

                ' With a zero StrW, GearingRatio keeps whatever value it already held.
                If (StrW <> 0) Then
                    GearingRatio = libWarrant.GerGearingRatio(CDbl(StrS), StrW, ConversionRatio)
                End If

                Delta = libWarrant.GetDelta()
                DeltaElasticity = libWarrant.GerDeltaElasticity(GearingRatio)
            Else ' แก้ไขเรื่องการ Div 0 ของ warrant ที่หมดอายุไปแล้ว
                PremiumOnBS = 0
                GearingRatio = 0
                Delta = 0
                DeltaElasticity = 0
            End If

            ' These normalise the ratio strings to fixed decimals, so a zero from the branch above
            ' becomes "0.00" or "0.0000". An empty value is left empty.
            If GearingRatio <> "" Then GearingRatio = CDbl(GearingRatio).ToString("0.00")
            If Delta <> "" Then Delta = CDbl(Delta).ToString("0.0000")
            If DeltaElasticity <> "" Then DeltaElasticity = CDbl(DeltaElasticity).ToString("0.0000")
            ' Turnover must be numeric or blank here. A zero becomes blank so RefreshVolume leaves the
            ' volume row unchanged.
            If Turnover <> "" AndAlso CDbl(Turnover) = 0 Then
                Turnover = ""
            End If
            Dim lKeisuu As Double = 0
            ' This holds the warrant price per conversion unit, for example 0.50 / 2 = 0.25. It
            ' stays 0 when either value is zero, which avoids dividing by zero.
            If CDbl(LastPrice) <> 0 AndAlso CDbl(ConversionRatio) <> 0 Then
                lKeisuu = CDbl(LastPrice) / CDbl(ConversionRatio)
            End If
            ' Worked call case: stock 11.00, exercise 10.00 and the 0.25 above with ratio 2 give
            ' (11 - 10.25) * 2 = 1.50. The put case reverses the subtraction. The result is
            ' rounded to two places before it is stored.
            If OptionsType = "P" Then
                DiscountPremium = FormatNumber(((lKeisuu + (CDbl(ExcercisePrice))) - LastStkPrice) * CDbl(ConversionRatio), 2, TriState.True)
            Else
                DiscountPremium = FormatNumber((LastStkPrice - (lKeisuu + (CDbl(ExcercisePrice)))) * CDbl(ConversionRatio), 2, TriState.True)

            End If

            ' With 1.50 and a last price of 0.50 this gives 300.00 percent. It is 0 when either
            ' the discount/premium or the price is zero.
            If (Not DiscountPremium = 0) AndAlso IsNumeric(LastPrice) AndAlso CDbl(LastPrice) <> 0 Then
                PerDiscountPremium = FormatNumber((DiscountPremium / CDbl(LastPrice)) * 100, 2, TriState.True)
            Else
                PerDiscountPremium = 0
            End If

            If ExcercisePrice <> "" AndAlso ConversionRatio <> "" Then
                InOutMoney = libWarrant.GetInOutMoney(Me.LastStkPrice, Me.ExcercisePrice, Me.ConversionRatio, Me.OptionsType)
            End If

            ' The library result is reformatted to two decimals. A non-numeric result makes CDbl
            ' throw, so the method ends before any grid cell is written.
            If InOutMoney <> "" Then
                InOutMoney = FormatNumber(CDbl(InOutMoney), 2, TriState.True)
            End If

            With wcWar
                .gridlist.TextMatrix(1, Me.Column) = Me.Share
                If IsDate(Me.LastUpdate) Then
                    .gridlist.TextMatrix(2, Me.Column) = CDate(Me.LastUpdate).ToString("dd/MM/yy HH:mm:ss")
                Else
                    .gridlist.TextMatrix(2, Me.Column) = Me.LastUpdate
                End If

                .gridlist.TextMatrix(3, Me.Column) = Format(CDbl(Me.Prev), "#,##0.00")
                If FlagPassDataIn Then

                    ' Row 4 is compared as formatted text and row 6 as a number. A difference
                    ' starts a 500 ms timer whose Elapsed events call clsFlashActive.FlashActive
                    ' for that cell.
                    If Not .gridlist.TextMatrix(4, Me.Column) = Me.LastPrice Then
                        If FlagPassDataIn Then
                            Dim aTimer As New System.Timers.Timer
                            Dim oFlash As New clsFlashActive(wcWar, Me, 4, Me.Column)
                            aTimer.Enabled = True
                            aTimer.Interval = 500
                            AddHandler aTimer.Elapsed, AddressOf oFlash.FlashActive
                        End If
                    End If
                    If Not CDbl(.gridlist.TextMatrix(6, Me.Column)) = Me.LastStkPrice Then
                        If FlagPassDataIn Then
                            Dim aTimer As New System.Timers.Timer
                            Dim oFlash As New clsFlashActive(wcWar, Me, 6, Me.Column)
                            aTimer.Enabled = True
                            aTimer.Interval = 500
                            AddHandler aTimer.Elapsed, AddressOf oFlash.FlashActive
                        End If
                    End If
                End If
                .gridlist.TextUnderlineMatrix(4, Me.Column) = True
                .gridlist.TextMatrix(4, Me.Column) = ChkVal(Me.LastPrice)
                If CDbl(Me.Prev) = 0 Then
                    .gridlist.TextMatrix(5, Me.Column) = "N/A"
                Else
                    If IsNumeric(Me.PerCentChange) Then
                        .gridlist.TextMatrix(5, Me.Column) = Format(CDbl(Me.PerCentChange), "#,##0.00")
                    Else
                        .gridlist.TextMatrix(5, Me.Column) = Me.PerCentChange
                    End If
                End If
                FlagPassDataIn = False

                .gridlist.FormatStringMatrix(6, Me.Column) = "#,##0.00"

                ' ChkVal replaces unusable values with "0.00" before CDbl. This lets empty or
                ' non-numeric fields here and in rows 10 to 22 show zero instead of aborting the
                ' update.
                .gridlist.TextMatrix(6, Me.Column) = CDbl(ChkVal(CStr(LastStkPrice))).ToString("#,##0.00")

                If IsDate(Me.ExpirationDate) Then
                    .gridlist.TextMatrix(7, Me.Column) = CDate(Me.ExpirationDate).ToString("dd/MM/yy")
                Else
                    .gridlist.TextMatrix(7, Me.Column) = Me.ExpirationDate
                End If

                .gridlist.TextMatrix(8, Me.Column) = FormatNumber(Me.ConversionRatio, 4, TriState.True)
                .gridlist.TextMatrix(9, Me.Column) = Me.ExcercisePrice

                .gridlist.TextMatrix(10, Me.Column) = CDbl(ChkVal(CStr(Period))).ToString("0.00")

                .gridlist.TextMatrix(11, Me.Column) = Format(CDbl(ChkVal(CStr(DividentYield))), "0.00")

                .gridlist.TextMatrix(12, Me.Column) = Format(CDbl(ChkVal(CStr(RiskFreeRate))), "0.00")

                .gridlist.TextMatrix(13, Me.Column) = Me.Trading

                .gridlist.TextMatrix(14, Me.Column) = Format(Me.Volatility, "#,##0.00") & "%"

                .gridlist.TextMatrix(15, Me.Column) = Me.BlackScholes

                .gridlist.TextMatrix(16, Me.Column) = Format(CDbl(Me.AllInPremium), "#,##0.00")

                .gridlist.TextMatrix(17, Me.Column) = Format(CDbl(Me.PremiumOnBS), "#,##0.00")

                .gridlist.TextMatrix(18, Me.Column) = Format(CDbl(ChkVal(CStr(GearingRatio))), "0.00")

                .gridlist.TextMatrix(19, Me.Column) = Format(CDbl(Me.Delta), "#,##0.0000")

                .gridlist.TextMatrix(20, Me.Column) = Format(CDbl(Me.DeltaElasticity), "#,##0.0000")

                Me.RefreshVolume(wcWar)

                .gridlist.TextMatrix(22, Me.Column) = CDbl(ChkVal(CStr(NoWarrant))).ToString("#,##0")

                If DiscountPremium > 0 Then
                    .gridlist.TextMatrix(23, Me.Column) = "(D) " & FormatNumber(System.Math.Abs(Me.DiscountPremium), 2, TriState.True)
                Else
                    .gridlist.TextMatrix(23, Me.Column) = "(P) " & FormatNumber(System.Math.Abs(Me.DiscountPremium), 2, TriState.True)
                End If

                .gridlist.TextMatrix(25, Me.Column) = Me.InOutMoney
                .gridlist.TextMatrix(24, Me.Column) = FormatNumber(System.Math.Abs(Me.PerDiscountPremium), 2, TriState.True)


                ' The colour helpers run only after every row of the column holds its new text.
                .SetFontColor(Me.Column)
                .SetNormalColor(Me.Column)
                .SetDatetimeColor(Me.Column)
                .SetPrevColor(Me.Column)
                .SetVolumeColor(Me.Column)
                Me.doUpdateDataIn = False
            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
            Exit Sub
        End Try
    End Sub

#Region "Function/Sub"

    ''' <summary>
    ''' Turns empty or non-numeric input into "0.00" and otherwise returns "#,##0.00" text, for
    ''' example "1234.5" becomes "1,234.50". Callers can parse the result back with CDbl under the
    ''' culture set in the constructor.
    ''' </summary>
    Private Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            ChkVal = "0.00"
            Exit Function
        End If
        ChkVal = Format(CDbl(Value), "#,##0.00")
    End Function
    ''' <summary>
    ''' An empty Turnover leaves row 21 as it is. Calculate_Bt relies on this by blanking a zero
    ''' turnover.
    ''' </summary>
    Public Sub RefreshVolume(ByRef oWar As wcWarrant)
        Dim GrvVol As String = ""
        Try
            If Turnover <> "" Then
                ' With DisplayVolume on, the turnover is shown as given. Otherwise it is
                ' multiplied by BoardLot, so 250 with a lot of 100 shows "25,000". Both are
                ' displayed without decimals.
                If oWar.DisplayVolume Then
                    GrvVol = ChkVal(Turnover)
                    oWar.gridlist.TextMatrix(21, Column) = CDbl(GrvVol).ToString("#,##0")
                Else
                    GrvVol = CDbl(ChkVal(Turnover)) * BoardLot
                    oWar.gridlist.TextMatrix(21, Column) = CDbl(GrvVol).ToString("#,##0")
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
            Exit Sub
        End Try
    End Sub

#End Region

#End Region

End Class
