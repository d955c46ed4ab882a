''' <summary>
''' One ranked symbol of the "0124" reply: the chosen figure at the start and the end of the period, its
''' change, and the grid row it is shown on.
''' </summary>
Public Class clsSymbol
    Private strSymbol As String = ""
    Private dbNetProfitFirst As Double
    Private dbNetProfitLast As Double
    Private dbChg As Double
    Private dbPerChg As Double
    Private strDateOf As String = ""
    Private intRowIndex As Integer
    Private strFullNameSymbo As String = ""

    Public Property Symbol() As String
        Get
            Return strSymbol
        End Get
        Set(ByVal value As String)
            strSymbol = value
        End Set
    End Property

    Public Property NetProfitFirst() As Double
        Get
            Return dbNetProfitFirst
        End Get
        Set(ByVal value As Double)
            dbNetProfitFirst = value
        End Set
    End Property

    Public Property NetProfitLast() As Double
        Get
            Return dbNetProfitLast
        End Get
        Set(ByVal value As Double)
            dbNetProfitLast = value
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

    Public Property DateOf() As String
        Get
            Return strDateOf
        End Get
        Set(ByVal value As String)
            strDateOf = value
        End Set
    End Property

    ''' <summary>
    ''' The grid row: the rank plus 1, since row 1 is the header.
    ''' </summary>
    Public Property rowIndex() As Integer
        Get
            Return intRowIndex
        End Get
        Set(ByVal value As Integer)
            intRowIndex = value
        End Set
    End Property

    ''' <summary>
    ''' The company name, from the host's dicSymbols.
    ''' </summary>
    Public Property FullNameSymbo() As String
        Get
            Return strFullNameSymbo
        End Get
        Set(ByVal value As String)
            strFullNameSymbo = value
        End Set
    End Property
End Class
