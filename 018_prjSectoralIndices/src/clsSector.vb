''' <summary>
''' One sector record of the "023" reply: SECTOR carries every field, MOST the last, volume and value (its change
''' is the SECTOR record's), GAINER and LOSER the last, change and % change.
''' </summary>
Public Class clsSector
    ''' <summary>
    ''' Starts as "" so a sector record built without a name reads as empty text rather than
    ''' Nothing; the setter still stores whatever it is given.
    ''' </summary>
    Private _Sector As String = ""
    ''' <summary>
    ''' Numeric fields start at 0, so a field that a record's kind does not carry (High on a GAINER
    ''' record, for instance) reads as 0 rather than as missing.
    ''' </summary>
    Private _Prev As Double
    Private _Last As Double
    Private _Chg As Double
    Private _PChg As Double
    Private _High As Double
    Private _Low As Double
    ''' <summary>
    ''' Long, so volumes above Integer.MaxValue fit without overflow; Value stays Double.
    ''' </summary>
    Private _Volume As Long
    Private _Value As Double

    ''' <summary>
    ''' Plain getters and setters with no checks: the values kept are exactly what the reply parsing
    ''' writes.
    ''' </summary>
    Public Property Sector() As String
        Get
            Return _Sector
        End Get
        Set(ByVal value As String)
            _Sector = value
        End Set
    End Property

    Public Property Prev() As Double
        Get
            Return _Prev
        End Get
        Set(ByVal value As Double)
            _Prev = value
        End Set
    End Property

    Public Property Last() As Double
        Get
            Return _Last
        End Get
        Set(ByVal value As Double)
            _Last = value
        End Set
    End Property

    Public Property Chg() As Double
        Get
            Return _Chg
        End Get
        Set(ByVal value As Double)
            _Chg = value
        End Set
    End Property

    Public Property PChg() As Double
        Get
            Return _PChg
        End Get
        Set(ByVal value As Double)
            _PChg = value
        End Set
    End Property

    Public Property High() As Double
        Get
            Return _High
        End Get
        Set(ByVal value As Double)
            _High = value
        End Set
    End Property

    Public Property Low() As Double
        Get
            Return _Low
        End Get
        Set(ByVal value As Double)
            _Low = value
        End Set
    End Property

    Public Property Volume() As Long
        Get
            Return _Volume
        End Get
        Set(ByVal value As Long)
            _Volume = value
        End Set
    End Property

    Public Property Value() As Double
        Get
            Return _Value
        End Get
        Set(ByVal value As Double)
            _Value = value
        End Set
    End Property

End Class
