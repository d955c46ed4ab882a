Namespace Warrant
    ''' <summary>
    ''' The pricing figures of a warrant: its Black-Scholes value, premiums, gearing, delta and moneyness. Rates and
    ''' yields are in percent, the variance is a year's (volatility squared), periods are in years. Use one instance a
    ''' warrant: GetDelta gives the delta of that instance's last Black-Scholes value.
    ''' </summary>
    Public Class libWarrant
        Private _Delta As Double = 0

        ''' <summary>
        ''' Years from DateNow to Expiry (days over 365), 0 once expired. Both are dates as "yyyy-MM-dd", with or
        ''' without a time.
        ''' </summary>
        Public Function GetPeriodYears(ByVal DateNow As String, ByVal Expiry As String) As Single
            Dim days As Double = (Date.Parse(Expiry, Globalization.CultureInfo.InvariantCulture).Date - Date.Parse(DateNow, Globalization.CultureInfo.InvariantCulture).Date).TotalDays
            Return CSng(Math.Max(0, days) / 365)
        End Function

        ''' <summary>
        ''' Value of a company warrant ("-W"): the call on ConversionRatio shares, diluted by the new shares its
        ''' exercise adds, Ratio × Nu / (Nu + NoWarrant × Ratio) × call. Nu is the number of listed shares of the
        ''' underlying; without it (0) there is no dilution. The delta is the diluted delta a share.
        ''' </summary>
        Public Function GetBlackSholes(ByVal S As Double, ByVal K As Double, ByVal RiskFreeRate As Double, ByVal DividendYield As Double, ByVal Variance As Double, ByVal Period As Double, ByVal NoWarrant As Double, ByVal Nu As Double, ByVal ConversionRatio As Double) As Double
            Dim Dilution As Double = 1
            If Nu > 0 Then Dilution = Nu / (Nu + NoWarrant * ConversionRatio)
            Dim CallValue As Double = Me.GetBlackSholesC(S, K, RiskFreeRate, DividendYield, Variance, Period, "C")
            _Delta = _Delta * Dilution
            Return ConversionRatio * Dilution * CallValue
        End Function

        ''' <summary>
        ''' Black-Scholes value of one share's option with a continuous dividend yield: a call, or a put for
        ''' OptionType "P". Expired (Period 0), without volatility or without prices it is 0, and so is the delta.
        ''' </summary>
        Public Function GetBlackSholesC(ByVal S As Double, ByVal K As Double, ByVal RiskFreeRate As Double, ByVal DividendYield As Double, ByVal Variance As Double, ByVal Period As Double, ByVal OptionType As String) As Double
            _Delta = 0
            If S <= 0 OrElse K <= 0 OrElse Variance <= 0 OrElse Period <= 0 Then Return 0
            Dim r As Double = RiskFreeRate / 100
            Dim q As Double = DividendYield / 100
            Dim SigmaT As Double = Math.Sqrt(Variance * Period)
            Dim d1 As Double = (Math.Log(S / K) + (r - q + Variance / 2) * Period) / SigmaT
            Dim d2 As Double = d1 - SigmaT
            If OptionType = "P" Then
                _Delta = Math.Exp(-q * Period) * (CumNormal(d1) - 1)
                Return K * Math.Exp(-r * Period) * CumNormal(-d2) - S * Math.Exp(-q * Period) * CumNormal(-d1)
            End If
            _Delta = Math.Exp(-q * Period) * CumNormal(d1)
            Return S * Math.Exp(-q * Period) * CumNormal(d1) - K * Math.Exp(-r * Period) * CumNormal(d2)
        End Function

        ''' <summary>
        ''' What buying a share through the warrant costs over the share price, in %: ((W / Ratio + K) - S) / S × 100.
        ''' </summary>
        Public Function GetAllInPremium(ByVal W As Double, ByVal Ratio As Double, ByVal K As Double, ByVal S As Double) As Double
            If S <= 0 OrElse Ratio <= 0 Then Return 0
            Return ((W / Ratio + K) - S) / S * 100
        End Function

        ''' <summary>
        ''' The warrant price over its Black-Scholes value, in %: (W - BS) / BS × 100.
        ''' </summary>
        Public Function GetPremiumOnBS(ByVal W As Double, ByVal BS As Double) As Double
            Return (W - BS) / BS * 100
        End Function

        ''' <summary>
        ''' The share price over the warrant's price a share: S / (W / Ratio).
        ''' </summary>
        Public Function GerGearingRatio(ByVal S As Double, ByVal W As Double, ByVal Ratio As Double) As Double
            Return S * Ratio / W
        End Function

        Public Function GetDelta() As Double
            Return _Delta
        End Function

        ''' <summary>
        ''' The % change of the warrant price for 1% of the share price: delta × gearing.
        ''' </summary>
        Public Function GerDeltaElasticity(ByVal Gearing As Double) As Double
            Return _Delta * Gearing
        End Function

        ''' <summary>
        ''' How far the share price lies in the money, in % of the exercise price: (S - K) / K × 100 for a call,
        ''' (K - S) / K × 100 for a put ("P"). The ratio scales both prices alike, so it leaves the percentage as it is.
        ''' </summary>
        Public Function GetInOutMoney(ByVal S As Double, ByVal K As Double, ByVal Ratio As Double, ByVal OptionsType As String) As Double
            If K <= 0 Then Return 0
            If OptionsType = "P" Then Return (K - S) / K * 100
            Return (S - K) / K * 100
        End Function

        ''' <summary>
        ''' The standard normal distribution function (Abramowitz and Stegun 26.2.17, error below 7.5E-8).
        ''' </summary>
        Private Shared Function CumNormal(ByVal x As Double) As Double
            Dim t As Double = 1 / (1 + 0.2316419 * Math.Abs(x))
            Dim Density As Double = Math.Exp(-x * x / 2) / Math.Sqrt(2 * Math.PI)
            Dim Tail As Double = Density * t * (0.31938153 + t * (-0.356563782 + t * (1.781477937 + t * (-1.821255978 + t * 1.330274429))))
            If x >= 0 Then Return 1 - Tail
            Return Tail
        End Function
    End Class
End Namespace
