' Stand-in service code 044 (013 wcForm246): a symbol's Form 246-2 filings (insiders' acquisitions and disposals)
' from market.xml, sorted as the request asks.

Partial Public Class Market
    ''' <summary>
    ''' Param "SYMBOL|sort column|sort option": column 1 date, 2 person, 3 acquired/disposed, 4 % traded, 5 % held
    ''' (the widget's grid columns), option 1 ascending, 2 descending; rows of equal key stay newest first.
    ''' Reply: "date;person;acquired/disposed;% traded;% held|…", "" when the symbol has no filing.
    ''' An unknown symbol or sort gives WS_ERROR.
    ''' </summary>
    Private Function Code044(ByVal Param As String) As String
        Dim parts() As String = Param.Split("|"c)
        Dim stock As Stock = Me.FindStock(parts(0))
        If stock Is Nothing Then Return "WS_ERROR:Unknown symbol " & parts(0)
        Dim column As Integer
        Dim sortOption As Integer
        If parts.Length <> 3 OrElse Not Integer.TryParse(parts(1), column) OrElse column < 1 OrElse column > 5 _
            OrElse Not Integer.TryParse(parts(2), sortOption) OrElse sortOption < 1 OrElse sortOption > 2 Then
            Return "WS_ERROR:Bad sort " & Param
        End If

        Dim names() As String = {"date", "person", "action", "percent", "total"}
        Dim filings As IEnumerable(Of XElement) = Me.Xml.Root.Elements("form246") _
            .Where(Function(x) Attr(x, "symbol") = stock.Symbol) _
            .OrderByDescending(Function(x) Attr(x, "date"))
        Dim key As Func(Of XElement, Object)
        If column >= 4 Then
            key = Function(x) Num(x, names(column - 1))
        Else
            key = Function(x) Attr(x, names(column - 1))
        End If
        If sortOption = 1 Then
            filings = filings.OrderBy(key)
        Else
            filings = filings.OrderByDescending(key)
        End If
        Return String.Join("|", filings.Select(Function(x) String.Join(";", Attr(x, "date"), Attr(x, "person"),
            Attr(x, "action"), Fmt(Num(x, "percent")), Fmt(Num(x, "total")))))
    End Function
End Class
