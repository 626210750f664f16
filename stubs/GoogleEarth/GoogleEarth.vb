' Stand-in for Google Earth, the host program that opens the KML files ZalbeTra hands on. It is
' registered as the desktop opener's handler for .kml files and reports what it was handed: the
' file, its folder name, how many placemarks and overlays it holds, and its LookAt.
Module GoogleEarth
    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then Console.Error.WriteLine("usage: GoogleEarth.exe FILE.kml") : Return 2
        Dim doc As New XmlDocument
        doc.Load(args(0))
        Dim lookAt As XmlNode = doc.SelectSingleNode("//*[local-name()='LookAt']")
        Console.WriteLine("Google Earth stand-in opened " & IO.Path.GetFullPath(args(0)))
        Console.WriteLine("  folder: " & Text(doc.SelectSingleNode("/*/*[local-name()='Folder']/*[local-name()='name']")))
        Console.WriteLine("  placemarks: " & doc.SelectNodes("//*[local-name()='Placemark']").Count)
        Console.WriteLine("  overlays: " & doc.SelectNodes("//*[local-name()='GroundOverlay' or local-name()='ScreenOverlay']").Count)
        If lookAt Is Nothing Then
            Console.WriteLine("  look at: none")
        Else
            Console.WriteLine("  look at: longitude " & Text(lookAt.SelectSingleNode("*[local-name()='longitude']")) &
                ", latitude " & Text(lookAt.SelectSingleNode("*[local-name()='latitude']")) &
                ", range " & Text(lookAt.SelectSingleNode("*[local-name()='range']")))
        End If
        Return 0
    End Function

    Private Function Text(ByVal node As XmlNode) As String
        If node Is Nothing Then Return ""
        Return node.InnerText
    End Function
End Module
