' Stand-in for the market data web service that the widgets call through wsRef.Service.ReturnValue:
' the sample market of market.xml, its aggregates, and the dispatcher of the service codes.
' Each code computes its reply in Codes/CodeNNN.vb (Partial Public Class Market) from this data.

''' <summary>
''' One listed symbol of market.xml. Xml is its element, for the child data a code needs.
''' </summary>
Public Class Stock
    Public Symbol As String
    Public Name As String
    Public Market As String
    Public Sector As String
    Public Industry As String
    Public Prev As Double
    Public Open As Double
    Public High As Double
    Public Low As Double
    Public Last As Double
    Public Ceiling As Double
    Public Floor As Double
    Public Volume As Double
    Public Value As Double
    Public Shares As Double
    Public Xml As XElement
End Class

''' <summary>
''' An industry, sector or index of market.xml and its members.
''' Its level moves with the members' market value from the previous close level Prev (base 100 when none is stored).
''' </summary>
Public Class Group
    Public Symbol As String
    Public Name As String
    Public Market As String
    Public Industry As String
    Public Id As String
    Public No As Integer
    Public Prev As Double
    Public Xml As XElement
    Public Members As New List(Of Stock)

    Public Function PrevIndex() As Double
        If Me.Prev = 0 Then Return 100
        Return Me.Prev
    End Function

    Public Function Index() As Double
        Dim prevValue As Double = Me.Members.Sum(Function(s) s.Prev * s.Shares)
        If prevValue = 0 Then Return Me.PrevIndex()
        Return Me.PrevIndex() * Me.Members.Sum(Function(s) s.Last * s.Shares) / prevValue
    End Function

    Public Function Change() As Double
        Return Me.Index() - Me.PrevIndex()
    End Function

    Public Function PercentChange() As Double
        Return Me.Change() / Me.PrevIndex() * 100
    End Function

    Public Function Volume() As Double
        Return Me.Members.Sum(Function(s) s.Volume)
    End Function

    Public Function Value() As Double
        Return Me.Members.Sum(Function(s) s.Value)
    End Function

    Public Function Up() As Integer
        Return Me.Members.Where(Function(s) s.Last > s.Prev).Count()
    End Function

    Public Function Down() As Integer
        Return Me.Members.Where(Function(s) s.Last < s.Prev).Count()
    End Function

    Public Function NoChange() As Integer
        Return Me.Members.Where(Function(s) s.Last = s.Prev).Count()
    End Function
End Class

''' <summary>
''' The sample market. Codes and the feed lock the instance (SyncLock market) while they read or move prices.
''' </summary>
Partial Public Class Market
    Public Xml As XDocument
    Public [Date] As String
    Public Time As String
    Public Stocks As New List(Of Stock)
    Public Industries As New List(Of Group)
    Public Sectors As New List(Of Group)
    Public Indices As New List(Of Group)

    Public Shared Function Load(ByVal path As String) As Market
        Dim m As New Market()
        m.Xml = XDocument.Load(path)
        Dim root As XElement = m.Xml.Root
        m.Date = Attr(root, "date")
        m.Time = Attr(root, "time")
        For Each x As XElement In root.Elements("symbol")
            m.Stocks.Add(New Stock With {.Symbol = Attr(x, "symbol").ToUpperInvariant(), .Name = Attr(x, "name"),
                .Market = Attr(x, "market"), .Sector = Attr(x, "sector"), .Industry = Attr(x, "industry"),
                .Prev = Num(x, "prev"), .Open = Num(x, "open"), .High = Num(x, "high"), .Low = Num(x, "low"),
                .Last = Num(x, "last"), .Ceiling = Num(x, "ceiling"), .Floor = Num(x, "floor"),
                .Volume = Num(x, "volume"), .Value = Num(x, "value"), .Shares = Num(x, "shares"), .Xml = x})
        Next
        For Each x As XElement In root.Elements("industry")
            Dim g As Group = NewGroup(x)
            g.Members.AddRange(m.Stocks.Where(Function(s) s.Industry = g.Symbol))
            m.Industries.Add(g)
        Next
        For Each x As XElement In root.Elements("sector")
            Dim g As Group = NewGroup(x)
            g.Market = "SET"
            g.Members.AddRange(m.Stocks.Where(Function(s) s.Sector = g.Symbol))
            m.Sectors.Add(g)
        Next
        For Each x As XElement In root.Elements("index")
            Dim g As Group = NewGroup(x)
            Dim members As String = Attr(x, "members")
            If members = "*" Then
                g.Members.AddRange(m.Stocks.Where(Function(s) s.Market = g.Market))
            Else
                For Each sym As String In members.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    g.Members.Add(m.FindStock(sym))
                Next
            End If
            m.Indices.Add(g)
        Next
        Return m
    End Function

    Private Shared Function NewGroup(ByVal x As XElement) As Group
        Dim no As Integer = 0
        Integer.TryParse(Attr(x, "no"), NumberStyles.Integer, CultureInfo.InvariantCulture, no)
        Return New Group With {.Symbol = Attr(x, "symbol"), .Name = Attr(x, "name"), .Market = Attr(x, "market"),
            .Industry = Attr(x, "industry"), .Id = Attr(x, "id"), .No = no, .Prev = Num(x, "prev"), .Xml = x}
    End Function

    ''' <summary>The attribute's text, "" when absent.</summary>
    Public Shared Function Attr(ByVal x As XElement, ByVal name As String) As String
        Dim a As XAttribute = x.Attribute(name)
        If a Is Nothing Then Return ""
        Return a.Value
    End Function

    ''' <summary>The attribute as an invariant number, 0 when absent or blank.</summary>
    Public Shared Function Num(ByVal x As XElement, ByVal name As String) As Double
        Dim text As String = Attr(x, name)
        If text.Trim() = "" Then Return 0
        Return Double.Parse(text, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>An invariant number with the given decimals and no thousands separators.</summary>
    Public Shared Function Fmt(ByVal value As Double, Optional ByVal decimals As Integer = 2) As String
        Return value.ToString("F" & decimals, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Escapes the separators of a free-text field the way EncryptCharacter.Decode undoes them.</summary>
    Public Shared Function Encode(ByVal text As String) As String
        Return text.Replace("|", "&166").Replace(";", "&59").Replace(",", "&44") _
            .Replace("#", "&35").Replace(":", "&58").Replace("""", "&34").Replace("'", "&39")
    End Function

    ''' <summary>The symbol (any case), Nothing when not listed.</summary>
    Public Function FindStock(ByVal symbol As String) As Stock
        Return Me.Stocks.FirstOrDefault(Function(s) s.Symbol = symbol.Trim().ToUpperInvariant())
    End Function

    ''' <summary>The industry, sector or index of that symbol, Nothing when none.</summary>
    Public Function FindGroup(ByVal symbol As String) As Group
        Dim key As String = symbol.Trim().ToUpperInvariant()
        Return Me.Industries.Concat(Me.Sectors).Concat(Me.Indices) _
            .FirstOrDefault(Function(g) g.Symbol.ToUpperInvariant() = key)
    End Function

    ''' <summary>
    ''' The web method ReturnValue(KeyAuth, Code, Param). An unknown code or a bad parameter gives "WS_ERROR:text".
    ''' </summary>
    Public Function ReturnValue(ByVal KeyAuth As String, ByVal Code As String, ByVal Param As String) As String
        If Param Is Nothing Then Param = ""
        Try
            SyncLock Me
                Select Case Code
                    Case "000" : Return Me.Code000(Param)
                    Case "011" : Return Me.Code011(Param)
                    Case "013" : Return Me.Code013(Param)
                    Case "023" : Return Me.Code023(Param)
                    Case "017" : Return Me.Code017(Param)
                    Case "044" : Return Me.Code044(Param)
                    Case "018" : Return Me.Code018(Param)
                    Case "0118" : Return Me.Code0118(Param)
                    Case "0130" : Return Me.Code0130(Param)
                    Case "0113" : Return Me.Code0113(Param)
                    Case "0114" : Return Me.Code0114(Param)
                    Case "0116" : Return Me.Code0116(Param)
                    Case "0124" : Return Me.Code0124(Param)
                    Case "0127" : Return Me.Code0127(Param)
                    Case "0128" : Return Me.Code0128(Param)
                    Case "094" : Return Me.Code094(Param)
                    Case "095" : Return Me.Code095(Param)
                    Case "032" : Return Me.Code032(Param)
                    Case Else : Return "WS_ERROR:Unknown code " & Code
                End Select
            End SyncLock
        Catch ex As Exception
            Return "WS_ERROR:" & ex.Message
        End Try
    End Function
End Class
