' Stand-in server for the TerraService web service (TerraServer), which is gone. It answers
' GetAreaFromPt and GetTile as document/literal SOAP on 127.0.0.1 at the port given as its
' argument: the point is converted to UTM, tiles are 200 pixels square at the scale's metres per
' pixel, and each tile is a blank JPEG marked with its id.
Imports System.Globalization
Imports System.IO
Imports System.Net

''' <summary>
''' Serves one request at a time in an endless loop: the first element inside the SOAP body picks
''' the operation, and its reply is wrapped in an element named after that operation plus Response,
''' in the service namespace, then sent back in a SOAP envelope with the connection closed. An
''' unknown operation, a missing field or any other exception while parsing or answering becomes a
''' SOAP fault with status 500. GetAreaFromPt feeds the point through ToUtm, and Corner turns each
''' corner's UTM metres into tile indices and pixel offsets. GetTile draws the tile id onto the
''' image it returns.
''' </summary>
Module TerraServer
    Private Const ServiceNamespace As String = "http://terraserver-usa.com/terraserver/"
    Private Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const TileSize As Integer = 200
    Private ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

    Sub Main(ByVal args() As String)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("TerraServer stand-in at http://127.0.0.1:" & args(0) & "/TerraService.asmx")
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim strBody As String
            Try
                Dim req As New XmlDocument
                req.Load(ctx.Request.InputStream)
                Dim nsm As New XmlNamespaceManager(req.NameTable)
                nsm.AddNamespace("s", SoapNamespace)
                nsm.AddNamespace("t", ServiceNamespace)
                Dim call_ As XmlNode = req.SelectSingleNode("/s:Envelope/s:Body/*", nsm)
                Select Case call_.LocalName
                    Case "GetAreaFromPt"
                        strBody = GetAreaFromPt(call_, nsm)
                    Case "GetTile"
                        strBody = "<GetTileResult>" & Convert.ToBase64String(GetTile(call_.SelectSingleNode("t:id", nsm), nsm)) & "</GetTileResult>"
                    Case Else
                        Throw New NotSupportedException(call_.LocalName)
                End Select
                Console.WriteLine(call_.LocalName & " answered")
                strBody = "<" & call_.LocalName & "Response xmlns=""" & ServiceNamespace & """>" & strBody & "</" & call_.LocalName & "Response>"
            Catch ex As Exception
                ctx.Response.StatusCode = 500
                strBody = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & Global.System.Security.SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"
            End Try
            Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SoapNamespace & """><soap:Body>" & strBody & "</soap:Body></soap:Envelope>")
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.KeepAlive = False
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Sub

    Private Function Number(ByVal node As XmlNode, ByVal strPath As String, ByVal nsm As XmlNamespaceManager) As Double
        Return Double.Parse(node.SelectSingleNode(strPath, nsm).InnerText, Invariant)
    End Function

    ''' <summary>Metres per pixel of a Scale name such as Scale16m.</summary>
    Private Function MetresPerPixel(ByVal strScale As String) As Integer
        Return Integer.Parse(strScale.Substring(5).TrimEnd("m"c), Invariant)
    End Function

    ''' <summary>The tiles and pixel offsets at the corners of a width x height pixel area centred on the point.</summary>
    Private Function GetAreaFromPt(ByVal call_ As XmlNode, ByVal nsm As XmlNamespaceManager) As String
        Dim dblLon As Double = Number(call_, "t:center/t:Lon", nsm)
        Dim dblLat As Double = Number(call_, "t:center/t:Lat", nsm)
        Dim strTheme As String = call_.SelectSingleNode("t:theme", nsm).InnerText
        Dim strScale As String = call_.SelectSingleNode("t:scale", nsm).InnerText
        Dim intMpp As Integer = MetresPerPixel(strScale)
        Dim dblEasting, dblNorthing As Double
        Dim intZone As Integer = ToUtm(dblLon, dblLat, dblEasting, dblNorthing)
        Dim dblHalfWidth As Double = Number(call_, "t:displayPixWidth", nsm) / 2 * intMpp
        Dim dblHalfHeight As Double = Number(call_, "t:displayPixHeight", nsm) / 2 * intMpp
        Dim dblWest As Double = dblEasting - dblHalfWidth
        Dim dblEast As Double = dblEasting + dblHalfWidth - intMpp
        Dim dblNorth As Double = dblNorthing + dblHalfHeight
        Dim dblSouth As Double = dblNorthing - dblHalfHeight + intMpp
        Return "<GetAreaFromPtResult>" &
            Corner("NorthWest", dblWest, dblNorth, strTheme, strScale, intZone, intMpp) &
            Corner("NorthEast", dblEast, dblNorth, strTheme, strScale, intZone, intMpp) &
            Corner("SouthWest", dblWest, dblSouth, strTheme, strScale, intZone, intMpp) &
            "</GetAreaFromPtResult>"
    End Function

    ''' <summary>The tile holding a UTM point and the point's pixel offset from that tile's top left.</summary>
    Private Function Corner(ByVal strName As String, ByVal dblEasting As Double, ByVal dblNorthing As Double, ByVal strTheme As String, ByVal strScale As String, ByVal intZone As Integer, ByVal intMpp As Integer) As String
        Dim dblTile As Double = TileSize * intMpp
        Dim intX As Integer = CInt(Math.Floor(dblEasting / dblTile))
        Dim intY As Integer = CInt(Math.Floor(dblNorthing / dblTile))
        Dim intXOffset As Integer = CInt(Math.Floor((dblEasting - intX * dblTile) / intMpp))
        Dim intYOffset As Integer = CInt(Math.Floor(((intY + 1) * dblTile - dblNorthing) / intMpp))
        Return String.Format(Invariant, "<{0}><TileMeta><Id><Theme>{1}</Theme><Scale>{2}</Scale><Scene>{3}</Scene><X>{4}</X><Y>{5}</Y></Id></TileMeta>" &
            "<Offset><XOffset>{6}</XOffset><YOffset>{7}</YOffset></Offset></{0}>", strName, strTheme, strScale, intZone, intX, intY, intXOffset, intYOffset)
    End Function

    ''' <summary>A blank JPEG tile marked with its id.</summary>
    Private Function GetTile(ByVal id As XmlNode, ByVal nsm As XmlNamespaceManager) As Byte()
        Dim strId As String = String.Format(Invariant, "T{0} {1} Z{2}{3}X{4} Y{5}", id.SelectSingleNode("t:Theme", nsm).InnerText,
            id.SelectSingleNode("t:Scale", nsm).InnerText, id.SelectSingleNode("t:Scene", nsm).InnerText, vbLf,
            id.SelectSingleNode("t:X", nsm).InnerText, id.SelectSingleNode("t:Y", nsm).InnerText)
        Using bmp As New Bitmap(TileSize, TileSize), g As Graphics = Graphics.FromImage(bmp), ms As New MemoryStream
            g.Clear(Color.WhiteSmoke)
            g.DrawRectangle(Pens.Silver, 0, 0, TileSize - 1, TileSize - 1)
            g.DrawString(strId, SystemFonts.DefaultFont, Brushes.Gray, 6, 6)
            bmp.Save(ms, Imaging.ImageFormat.Jpeg)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>Converts WGS84 longitude and latitude to UTM easting and northing (metres); returns the zone.</summary>
    Private Function ToUtm(ByVal dblLon As Double, ByVal dblLat As Double, ByRef dblEasting As Double, ByRef dblNorthing As Double) As Integer
        Const a As Double = 6378137, f As Double = 1 / 298.257223563, k0 As Double = 0.9996
        Dim intZone As Integer = CInt(Math.Floor((dblLon + 180) / 6)) + 1
        Dim e2 As Double = f * (2 - f), ep2 As Double = e2 / (1 - e2)
        Dim phi As Double = dblLat * Math.PI / 180
        Dim dLambda As Double = (dblLon - (intZone * 6 - 183)) * Math.PI / 180
        Dim n As Double = a / Math.Sqrt(1 - e2 * Math.Sin(phi) ^ 2)
        Dim t As Double = Math.Tan(phi) ^ 2, c As Double = ep2 * Math.Cos(phi) ^ 2, aa As Double = Math.Cos(phi) * dLambda
        Dim m As Double = a * ((1 - e2 / 4 - 3 * e2 ^ 2 / 64 - 5 * e2 ^ 3 / 256) * phi - (3 * e2 / 8 + 3 * e2 ^ 2 / 32 + 45 * e2 ^ 3 / 1024) * Math.Sin(2 * phi) +
            (15 * e2 ^ 2 / 256 + 45 * e2 ^ 3 / 1024) * Math.Sin(4 * phi) - 35 * e2 ^ 3 / 3072 * Math.Sin(6 * phi))
        dblEasting = 500000 + k0 * n * (aa + (1 - t + c) * aa ^ 3 / 6 + (5 - 18 * t + t ^ 2 + 72 * c - 58 * ep2) * aa ^ 5 / 120)
        dblNorthing = k0 * (m + n * Math.Tan(phi) * (aa ^ 2 / 2 + (5 - t + 9 * c + 4 * c ^ 2) * aa ^ 4 / 24 + (61 - 58 * t + t ^ 2 + 600 * c - 330 * ep2) * aa ^ 6 / 720))
        If dblLat < 0 Then dblNorthing += 10000000
        Return intZone
    End Function
End Module
