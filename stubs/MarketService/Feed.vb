' Stand-in for the real-time feed of the market data service (GET /feed): a never-ending text/plain response, one
' broadcast message a line, "TYPE,BODY" with the body fields split by ";" ("#" for NH). While a client listens, at each
' interval one symbol of the Market trades one tick up or down within its ceiling and floor, and the feed sends its LE
' line, then the index, sector and industry lines that change with it; every tenth interval a news line (NH).
Imports System.Net
Imports System.Text
Imports System.Threading

Public Class Feed
    Private Const INTERVAL As Integer = 1000
    Private Const BOARD_LOT As Integer = 100
    Private _Market As Market
    Private _Clients As New List(Of HttpListenerResponse)
    Private _Timer As Timer
    Private _Random As New Random()
    Private _Ticks As Integer

    Public Sub New(ByVal market As Market)
        Me._Market = market
    End Sub

    ''' <summary>
    ''' Opens the feed response and keeps it among the clients; the first client starts the interval.
    ''' </summary>
    Public Sub Serve(ByVal ctx As HttpListenerContext)
        ctx.Response.ContentType = "text/plain; charset=utf-8"
        ctx.Response.SendChunked = True
        ctx.Response.OutputStream.Flush()
        SyncLock Me._Clients
            Me._Clients.Add(ctx.Response)
            If Me._Timer Is Nothing Then Me._Timer = New Timer(AddressOf Me.Tick, Nothing, INTERVAL, INTERVAL)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends the lines of one trade to every client. A client that can't be written to is dropped; with none left
    ''' the interval stops, so prices stand still while nobody listens.
    ''' </summary>
    Private Sub Tick(ByVal state As Object)
        SyncLock Me._Clients
            If Me._Clients.Count = 0 Then Exit Sub
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(String.Join(vbLf, Me.NextLines()) & vbLf)
            For Each response As HttpListenerResponse In Me._Clients.ToList()
                Try
                    response.OutputStream.Write(bytes, 0, bytes.Length)
                    response.OutputStream.Flush()
                Catch ex As Exception
                    Me._Clients.Remove(response)
                    Try
                        response.Abort()
                    Catch
                    End Try
                End Try
            Next
            If Me._Clients.Count = 0 Then
                Me._Timer.Dispose()
                Me._Timer = Nothing
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Moves a random symbol one tick and returns its LE line, the lines of its market's indices, sectors and
    ''' industries, and now and then a news line.
    ''' </summary>
    Private Function NextLines() As List(Of String)
        Dim lines As New List(Of String)
        Dim time As String = Now.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
        SyncLock Me._Market
            Dim s As Stock = Me._Market.Stocks(Me._Random.Next(Me._Market.Stocks.Count))
            Dim before As Double = s.Last
            Dim volume As Double = Me.Trade(s)
            lines.Add(LeLine(s.Symbol, s.Last, volume, s.High, s.Low, s.Open, s.Prev, s.Volume, s.Value, s.Ceiling, s.Floor, time))
            For Each w As XElement In Me._Market.Xml.Root.Elements("warrant").Where(Function(x) Market.Attr(x, "underlying") = s.Symbol)
                lines.Add(Me.TradeWarrant(w, s.Last > before, time))
            Next
            For Each g As Group In Me._Market.Indices.Where(Function(x) x.Members.Contains(s))
                Select Case g.Symbol
                    Case "SET"
                        lines.Add("IU," & Me.IndexFields(g, time, 4))
                    Case "mai"
                        lines.Add("MIU," & Me.IndexFields(g, time, 3))
                    Case Else
                        lines.Add("IS,A;" & g.Id & ";" & Me.IndexFields(g, time, 3))
                End Select
            Next
            If s.Market = "mai" Then
                lines.Add("IM," & Me.LevelFields("mai", Me._Market.Industries.Where(Function(x) x.Market = "mai").ToList(), time, False))
                lines.Add("IVM," & Me.VolumeFields(Me._Market.Industries.Where(Function(x) x.Market = "mai").ToList(), time))
            Else
                lines.Add("SI," & Me.LevelFields("SET", Me._Market.Sectors, time, True))
                lines.Add("SIV," & Me.VolumeFields(Me._Market.Sectors, time))
                lines.Add("IV," & Me.LevelFields("SET", Me._Market.Industries.Where(Function(x) x.Market = "SET").ToList(), time, False))
                lines.Add("IVV," & Me.VolumeFields(Me._Market.Industries.Where(Function(x) x.Market = "SET").ToList(), time))
            End If
            Me._Ticks += 1
            Dim news As List(Of XElement) = Me._Market.Xml.Root.Elements("news").Where(Function(x) Not Market.Attr(x, "headline").Contains("#")).ToList()
            If Me._Ticks Mod 10 = 0 AndAlso news.Count > 0 Then
                Dim n As XElement = news((Me._Ticks \ 10 - 1) Mod news.Count)
                lines.Add("NH," & String.Join("#", Market.Attr(n, "symbol"), Market.Attr(n, "headline"),
                    Date.Parse(Market.Attr(n, "time"), CultureInfo.InvariantCulture).ToString("dd/MM/yy HH:mm", CultureInfo.InvariantCulture),
                    Market.Attr(n, "id"), "", Market.Attr(n, "category"), "", Market.Attr(n, "lang"), "", "", "", ""))
            End If
        End SyncLock
        Return lines
    End Function

    ''' <summary>
    ''' The LE line of a trade: the symbol's prices, the trade's volume, its total volume in board lots and value in
    ''' thousands, ceiling and floor.
    ''' </summary>
    Private Shared Function LeLine(ByVal symbol As String, ByVal last As Double, ByVal volume As Double, ByVal high As Double, ByVal low As Double,
                                   ByVal open As Double, ByVal prev As Double, ByVal totalVolume As Double, ByVal totalValue As Double,
                                   ByVal ceiling As Double, ByVal floor As Double, ByVal time As String) As String
        Return "LE," & String.Join(";", symbol, Market.Fmt(last), Market.Fmt(volume, 0), Market.Fmt(high), Market.Fmt(low), "", time, "",
            Market.Fmt(open), Market.Fmt(prev), Market.Fmt(last - prev), Market.Fmt(If(prev = 0, 0, (last - prev) / prev * 100), 3), "", "", "",
            Market.Fmt(totalVolume / BOARD_LOT, 0), "", Market.Fmt(totalValue / 1000), If(last >= prev, "B", "S"), "", "", "", "", "",
            CStr(BOARD_LOT), "", Market.Fmt(ceiling), Market.Fmt(floor), "")
    End Function

    ''' <summary>
    ''' A trade of a warrant on the symbol just traded: one tick the way its underlying went (a put the other way), within
    ''' its ceiling and floor. Its last and volume in market.xml move with it. Returns its LE line.
    ''' </summary>
    Private Function TradeWarrant(ByVal w As XElement, ByVal up As Boolean, ByVal time As String) As String
        Dim last As Double = Market.Num(w, "last")
        If Market.Attr(w, "type") = "P" Then up = Not up
        If up AndAlso last + TickSize(last) <= Market.Num(w, "ceiling") Then last = Math.Round(last + TickSize(last), 2)
        If Not up AndAlso last - TickSize(last - 0.001) >= Market.Num(w, "floor") Then last = Math.Round(last - TickSize(last - 0.001), 2)
        Dim volume As Double = Me._Random.Next(1, 51) * BOARD_LOT
        w.SetAttributeValue("last", Market.Fmt(last))
        w.SetAttributeValue("volume", Market.Fmt(Market.Num(w, "volume") + volume, 0))
        Return LeLine(Market.Attr(w, "symbol"), last, volume, 0, 0, 0, Market.Num(w, "prev"), Market.Num(w, "volume"), Market.Num(w, "volume") * last,
                      Market.Num(w, "ceiling"), Market.Num(w, "floor"), time)
    End Function

    ''' <summary>
    ''' One trade of a few board lots one tick away from the last price, turned back at the ceiling or floor: the
    ''' symbol's last, high, low, volume, value and deals move with it. Returns the trade's volume.
    ''' </summary>
    Private Function Trade(ByVal s As Stock) As Double
        Dim up As Boolean = Me._Random.Next(2) = 0
        If s.Last + TickSize(s.Last) > s.Ceiling Then up = False
        If s.Last - TickSize(s.Last - 0.001) < s.Floor Then up = True
        If up Then
            s.Last = Math.Round(s.Last + TickSize(s.Last), 2)
        Else
            s.Last = Math.Round(s.Last - TickSize(s.Last - 0.001), 2)
        End If
        Dim volume As Double = Me._Random.Next(1, 51) * BOARD_LOT
        s.High = Math.Max(s.High, s.Last)
        If s.Low = 0 OrElse s.Last < s.Low Then s.Low = s.Last
        s.Volume += volume
        s.Value += volume * s.Last
        s.Xml.SetAttributeValue("deals", Market.Num(s.Xml, "deals") + 1)
        Return volume
    End Function

    ''' <summary>The price step of the band the price lies in.</summary>
    Private Shared Function TickSize(ByVal price As Double) As Double
        If price < 2 Then Return 0.01
        If price < 5 Then Return 0.02
        If price < 10 Then Return 0.05
        If price < 25 Then Return 0.1
        If price < 100 Then Return 0.25
        If price < 200 Then Return 0.5
        If price < 400 Then Return 1
        Return 2
    End Function

    ''' <summary>
    ''' IU / IS / MIU body from the level: index;chg;%chg;deals;volume (shares);value (K฿);up;no change;down;
    ''' volume up;no change;down;time and the spare fields.
    ''' </summary>
    Private Function IndexFields(ByVal g As Group, ByVal time As String, ByVal spares As Integer) As String
        Dim fields As New List(Of String) From {Market.Fmt(g.Index()), Market.Fmt(g.Change()), Market.Fmt(g.PercentChange()),
            Market.Fmt(g.Members.Sum(Function(s) Market.Num(s.Xml, "deals")), 0), Market.Fmt(g.Volume(), 0), Market.Fmt(g.Value() / 1000),
            CStr(g.Up()), CStr(g.NoChange()), CStr(g.Down()),
            Market.Fmt(g.Members.Where(Function(s) s.Last > s.Prev).Sum(Function(s) s.Volume), 0),
            Market.Fmt(g.Members.Where(Function(s) s.Last = s.Prev).Sum(Function(s) s.Volume), 0),
            Market.Fmt(g.Members.Where(Function(s) s.Last < s.Prev).Sum(Function(s) s.Volume), 0), time}
        fields.AddRange(Enumerable.Repeat("", spares))
        Return String.Join(";", fields)
    End Function

    ''' <summary>
    ''' SI / IV / IM body: market;;time;date;count, then the levels from field 5 on, in the groups' order, or for the
    ''' sectors (bySectorNo) at each sector's own field number.
    ''' </summary>
    Private Function LevelFields(ByVal marketName As String, ByVal groups As List(Of Group), ByVal time As String, ByVal bySectorNo As Boolean) As String
        Dim fields As New List(Of String) From {marketName, "", time, Me._Market.Date, CStr(groups.Count)}
        For Each g As Group In groups
            If bySectorNo Then
                While fields.Count <= g.No
                    fields.Add("")
                End While
                fields(g.No) = Market.Fmt(g.Index())
            Else
                fields.Add(Market.Fmt(g.Index()))
            End If
        Next
        Return String.Join(";", fields)
    End Function

    ''' <summary>SIV / IVV / IVM body: id#volume (shares)#value (K฿) entries split by ":";date;time.</summary>
    Private Function VolumeFields(ByVal groups As List(Of Group), ByVal time As String) As String
        Return String.Join(":", groups.Select(Function(g) g.Id & "#" & Market.Fmt(g.Volume(), 0) & "#" & Market.Fmt(g.Value() / 1000))) &
            ";" & Me._Market.Date & ";" & time
    End Function
End Class
