Imports System.IO
Imports draveVo.Utilities.Parser
Imports TorneRel.Libraries.DataProxy
Imports TorneRel.Libraries.Serialization

''' <summary>
''' Example of the two libraries: converts the XML file named on the command line to JSON with
''' DocUtil, then caches a few key/value pairs in a Proxy, saves it, loads it back and prints them.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        If args.Length = 0 Then
            Console.WriteLine("usage: LibrariesExample <file.xml>")
            Return
        End If
        Dim source As String = Path.GetFullPath(args(0))
        Dim folder As String = Path.GetDirectoryName(source)
        Dim target As String = Path.GetFileNameWithoutExtension(source) & ".json"
        Dim json As String = DocUtil.XmlToJson(folder, Path.GetFileName(source), folder, target)
        Console.WriteLine("read " & source & ": " & json)
        Console.WriteLine("saved " & Path.Combine(folder, target))

        Dim cache As New Proxy()
        cache.Title = "PTT"
        cache.UpdateValue(20241216, "34.75")
        cache.UpdateValue(20241213, "34.25")
        cache.UpdateValue(20241212, "34.5")
        Dim file As String = Path.Combine(folder, "proxy.xml")
        cache.Save(file)
        Dim loaded As Proxy = CType(SerializeProvider.Load(file, GetType(Proxy)), Proxy)
        loaded.Pop()
        Console.WriteLine("saved and loaded " & file & ": " & loaded.Title)
        For Each item As ProxyItem In loaded.Items
            Console.WriteLine("  " & item.Key & " = " & item.Value)
        Next
    End Sub
End Module
