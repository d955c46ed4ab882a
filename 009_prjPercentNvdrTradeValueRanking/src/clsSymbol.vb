''' <summary>
''' One symbol of the ranking: its figures from the "0127" reply, kept up to date by "LE" messages, and the
''' grid row it is shown on.
''' </summary>
Public Class clsSymbol
    Private strSymbol As String = ""
    Private strLast As String = ""
    Private dbChg As Double
    Private dbPerChg As Double
    Private dbPerNVDRTradeValue As Double
    Private dbNVDRTradeValueTotal As Double
    Private dbCeiling As Double
    Private dbFloor As Double
    Private intRow As Integer
    Private intNo As Integer

    Public Property Symbol() As String
        Get
            Return strSymbol
        End Get
        Set(ByVal value As String)
            strSymbol = value
        End Set
    End Property

    Public Property Last() As String
        Get
            Return strLast
        End Get
        Set(ByVal value As String)
            strLast = value
        End Set
    End Property

    Public Property Chg() As Double
        Get
            Return dbChg
        End Get
        Set(ByVal value As Double)
            dbChg = value
        End Set
    End Property

    Public Property PerChg() As Double
        Get
            Return dbPerChg
        End Get
        Set(ByVal value As Double)
            dbPerChg = value
        End Set
    End Property

    Public Property PerNVDRTradeValue() As Double
        Get
            Return dbPerNVDRTradeValue
        End Get
        Set(ByVal value As Double)
            dbPerNVDRTradeValue = value
        End Set
    End Property

    Public Property NVDRTradeValueTotal() As Double
        Get
            Return dbNVDRTradeValueTotal
        End Get
        Set(ByVal value As Double)
            dbNVDRTradeValueTotal = value
        End Set
    End Property

    Public Property Ceiling() As Double
        Get
            Return dbCeiling
        End Get
        Set(ByVal value As Double)
            dbCeiling = value
        End Set
    End Property

    Public Property Floor() As Double
        Get
            Return dbFloor
        End Get
        Set(ByVal value As Double)
            dbFloor = value
        End Set
    End Property

    ''' <summary>
    ''' The grid row the symbol is shown on.
    ''' </summary>
    Public Property Row() As Integer
        Get
            Return intRow
        End Get
        Set(ByVal value As Integer)
            intRow = value
        End Set
    End Property

    ''' <summary>
    ''' The rank, from 1.
    ''' </summary>
    Public Property No() As Integer
        Get
            Return intNo
        End Get
        Set(ByVal value As Integer)
            intNo = value
        End Set
    End Property

    ''' <summary>
    ''' Writes every column of the symbol's row; the grid's format strings shape the numbers.
    ''' </summary>
    Public Sub AddDataToGridlist(ByVal uc As ucPercentNvdrTradeValueRanking)
        Try
            uc.RefreshTextMatrix(intRow, RankingColumn.No, CStr(intNo))
            uc.RefreshTextMatrix(intRow, RankingColumn.Symbol, strSymbol)
            uc.RefreshTextMatrix(intRow, RankingColumn.Last, strLast)
            uc.RefreshTextMatrix(intRow, RankingColumn.Chg, CStr(dbChg))
            uc.RefreshTextMatrix(intRow, RankingColumn.PerChg, CStr(dbPerChg))
            uc.RefreshTextMatrix(intRow, RankingColumn.PerNVDRTradeValue, CStr(dbPerNVDRTradeValue))
            uc.RefreshTextMatrix(intRow, RankingColumn.NVDRTradeValueTotal, CStr(dbNVDRTradeValueTotal))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites Last, Chg and %Chg after a live update and colours them as the load does: Last at the
    ''' ceiling or floor colours No. to Last, otherwise the sign of Chg colours No. to %Chg.
    ''' </summary>
    Public Sub RefreshTextData(ByVal uc As ucPercentNvdrTradeValueRanking)
        Try
            Dim oColor As Color
            Dim intLastCol As Integer = RankingColumn.PerChg
            uc.RefreshTextMatrix(intRow, RankingColumn.Last, strLast)
            uc.RefreshTextMatrix(intRow, RankingColumn.Chg, CStr(dbChg))
            uc.RefreshTextMatrix(intRow, RankingColumn.PerChg, CStr(dbPerChg))
            If strLast = dbCeiling Then
                oColor = uc.CeilingColor
                intLastCol = RankingColumn.Last
            ElseIf strLast = dbFloor Then
                oColor = uc.FloorColor
                intLastCol = RankingColumn.Last
            ElseIf dbChg > 0 Then
                oColor = uc.UpColor
            ElseIf dbChg = 0 Then
                oColor = uc.NoChgColor
            Else
                oColor = uc.DownColor
            End If
            For intCol As Integer = RankingColumn.No To intLastCol
                uc.RefreshFontColor(intRow, intCol, oColor)
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
End Class
