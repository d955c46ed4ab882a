Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService

Public Class WebServiceTests

    <Fact>
    Public Sub DecodeRestoresEscapedSeparators()
        Dim oEncrypt As New EncryptCharacter()
        Assert.Equal("A|B;C,D#E:F ""G"" 'H' <I>", oEncrypt.Decode("A&166B&59C&44D&35E&58F&nbsp;&34G&34 &39H&39 &lt;I&gt;"))
        Assert.Equal("I&I Group", oEncrypt.Decode("I&I Group"))
    End Sub

    <Fact>
    Public Sub ReturnValueAsyncRoundTripsAndAFailureThrowsOnResult()
        Dim ws As New wsRef.Service With {.Url = TestMarket.ServiceUrl}
        Dim reply As String = Nothing
        AddHandler ws.ReturnValueCompleted, Sub(sender, e) reply = e.Result
        ws.ReturnValueAsync("guest", "000", "SYMBOL")
        Assert.True(TestMarket.Pump(Function() reply IsNot Nothing))
        Assert.Contains("PTT", Split(reply, "|"))

        Dim dead As New wsRef.Service With {.Url = "http://127.0.0.1:1/Service.asmx"}
        Dim failure As Exception = Nothing
        AddHandler dead.ReturnValueCompleted, Sub(sender, e)
                                                  Try
                                                      reply = e.Result
                                                  Catch ex As Exception
                                                      failure = ex
                                                  End Try
                                              End Sub
        dead.ReturnValueAsync("guest", "000", "SYMBOL")
        Assert.True(TestMarket.Pump(Function() failure IsNot Nothing))
    End Sub

    <Fact>
    Public Sub UnknownCodeAndBadParameterGiveWsError()
        Dim ws As New wsRef.Service With {.Url = TestMarket.ServiceUrl}
        Assert.Equal("WS_ERROR:Unknown code 999", ws.ReturnValue("guest", "999", ""))
        Assert.StartsWith("WS_ERROR:", ws.ReturnValue("guest", "000", "NOTHING"))
    End Sub

    <Fact>
    Public Sub MainLoadsTheListsFromTheService()
        Dim main As prjMainApp.frmMain = TestMarket.NewMain()
        Assert.True(main.Symbols.Contains("PTT") AndAlso main.Symbols.Contains("AU"))
        Assert.Equal("61", main.Sectors("ENERG"))
        Assert.Equal("3", main.IndustriesSET("FINCIAL"))
        Assert.Equal("108", main.IndustriesMAI("TECH-m"))
    End Sub
End Class
