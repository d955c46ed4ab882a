Imports System.IO
Imports System.Xml
Imports draveVo.Utilities.Parser

Public Class DocUtilTests

    Private Function TempFolder() As String
        ' A new GUID in N format gives each test a folder of its own, so files written by other
        ' tests are not seen.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub XmlFileToJsonFileAndBack()
        Dim folder As String = TempFolder()
        File.WriteAllText(Path.Combine(folder, "in.xml"), "<quote symbol=""PTT""><last>34.5</last><last>34.75</last></quote>")
        Dim json As String = DocUtil.XmlToJson(folder, "in.xml", folder, "out.json")
        ' Attributes become "@" keys, repeated elements become one array and all values become
        ' strings; the same text is written to out.json, which GetJson reads back.
        Assert.Equal("{""quote"":{""@symbol"":""PTT"",""last"":[""34.5"",""34.75""]}}", json)
        Assert.Equal(json, DocUtil.GetJson(folder, "out.json"))
        Dim doc As XmlDocument = DocUtil.JsonToXml(json)
        Assert.Equal("PTT", doc.DocumentElement.GetAttribute("symbol"))
        ' Converting the JSON back gives the original markup, with the attribute and both last
        ' elements in order.
        Assert.Equal("<quote symbol=""PTT""><last>34.5</last><last>34.75</last></quote>", DocUtil.JsonToXmlString(json))
        DocUtil.SaveXML(folder, "back.xml", doc)
        Assert.Equal("34.75", DocUtil.GetXML(folder, "back.xml").SelectNodes("/quote/last")(1).InnerText)
    End Sub

    <Fact>
    Public Sub EmptyMissingAndMalformedInputsGiveTheDocumentedFallbacks()
        Dim folder As String = TempFolder()
        Assert.Null(DocUtil.GetXML("", "a.xml"))
        Assert.Null(DocUtil.GetXML(Nothing))
        Assert.Equal("", DocUtil.XmlToJson(CType(Nothing, XmlDocument)))
        Assert.Equal("", DocUtil.GetJson(folder, "missing.json"))
        ' Two top-level properties would make two root elements; JsonToXml gives Nothing for that.
        Assert.Null(DocUtil.JsonToXml("{""a"":1,""b"":2}"))
        File.WriteAllText(Path.Combine(folder, "empty.xml"), "")
        ' An empty file gives an empty document, not Nothing.
        Assert.False(DocUtil.GetXML(folder, "empty.xml").HasChildNodes)
        Dim broken As XmlDocument = DocUtil.GetXML("<a><b></a>")
        Assert.NotNull(broken)
        DocUtil.SaveXML(Path.Combine(folder, "none.xml"), Nothing)
        Assert.False(File.Exists(Path.Combine(folder, "none.xml")))
        DocUtil.SaveJson(folder, "", "{}")
        Assert.Empty(Directory.GetFiles(folder, "*.json"))
    End Sub
End Class
