' Holds helper and menu code for the main form. DownloadImage builds a map bitmap from TerraServer
' tiles: it keeps a local tile cache, stitches the tiles into one image and can save the result.
' Smaller helpers interpolate colours, build XML nodes, format alpha-blue-green-red hex colours,
' split text lines and return closed or open outline polygons in degree coordinates. LoadLevels
' and SaveLevels read and write the same padded .clr text format for the contour grid. Menus and
' tbMain_ButtonClick route user commands, and the toolbar sends its toggle commands back through
' the menu handler. Option Strict Off is needed because text box strings are assigned straight to
' numeric coordinate fields.
Option Strict Off
Option Explicit On 

Imports System
Imports System.IO
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Security.Cryptography

Imports ZalbeTra.com.terraserver_usa


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Code to download the images and create the bitmap
    Private Function DownloadImage() As Boolean
        Dim bolCreate As Boolean
        Dim bolArea As Boolean
        Dim g As Graphics
        Dim bmp As Image
        Dim sfd As New SaveFileDialog()
        Dim strFileName As String

        ' The wait cursor is restored on both the success path and the exception path, and the
        ' status text is cleared after the Try in every case.
        CursorWait()
        Try
            Dim BBox As com.terraserver_usa.AreaBoundingBox
            Dim LonLatNorthWest As com.terraserver_usa.LonLatPt
            Dim LonLatSouthEast As com.terraserver_usa.LonLatPt
            Dim LonLatCenter As com.terraserver_usa.LonLatPt
            Dim intTheme As Integer
            Dim intTileX As Integer
            Dim intTileY As Integer
            Dim intEndTileX As Integer
            Dim intEndTileY As Integer
            Dim intStartTileX As Integer
            Dim intStartTileY As Integer
            Dim intTotal As Integer
            Dim intIndex As Integer
            Dim Scale As New com.terraserver_usa.Scale
            Dim intMetersPerPixel As Single
            Dim intHWidth As Single
            Dim intWidth As Integer
            Dim intHHeight As Single
            Dim intHeight As Integer
            Dim strFile As String
            Dim TileID As com.terraserver_usa.TileId
            Dim img As Image
            Dim intPixelFormat As System.Drawing.Imaging.PixelFormat
            Dim intX As Integer
            Dim intY As Integer
            Dim ptLatLon As New com.terraserver_usa.LonLatPt
            Dim terraservice As com.terraserver_usa.TerraService
            Dim utmCenter As com.terraserver_usa.UtmPt = New com.terraserver_usa.UtmPt()
            Dim intAttempts As Integer

            'Calculate the 4 longitude and latitude points
            LonLatNorthWest = New com.terraserver_usa.LonLatPt
            LonLatSouthEast = New com.terraserver_usa.LonLatPt
            LonLatCenter = New com.terraserver_usa.LonLatPt

            'Get the Theme
            Select Case cboTheme.Text
                Case "Photo" : intTheme = 1
                Case "Topo" : intTheme = 2
                Case "Relief" : intTheme = 3
                Case "Urban" : intTheme = 4
            End Select

            'Get the Scale
            Select Case cboScale.SelectedIndex
                Case 0 : Scale = com.terraserver_usa.Scale.Scale1m : intMetersPerPixel = 1
                Case 1 : Scale = com.terraserver_usa.Scale.Scale2m : intMetersPerPixel = 2
                Case 2 : Scale = com.terraserver_usa.Scale.Scale4m : intMetersPerPixel = 4
                Case 3 : Scale = com.terraserver_usa.Scale.Scale8m : intMetersPerPixel = 8
                Case 4 : Scale = com.terraserver_usa.Scale.Scale16m : intMetersPerPixel = 16
                Case 5 : Scale = com.terraserver_usa.Scale.Scale32m : intMetersPerPixel = 32
                Case 6 : Scale = com.terraserver_usa.Scale.Scale64m : intMetersPerPixel = 64
                Case 7 : Scale = com.terraserver_usa.Scale.Scale128m : intMetersPerPixel = 128
                Case 8 : Scale = com.terraserver_usa.Scale.Scale256m : intMetersPerPixel = 256
            End Select


            bolCreate = False

            'Connect to terraserver
            sbpStatus.Text = " Connecting to TerraServer..."
            sbMain.Refresh()
            ' Two attempts are made to create the service proxy and failures are swallowed; if
            ' both fail, bolCreate stays False and the whole tile block is skipped.
            For intAttempts = 1 To 2
                Try
                    terraservice = New com.terraserver_usa.TerraService
                    bolCreate = True
                    Exit For
                Catch
                End Try
            Next

            If (bolCreate) Then
                ' Going by the assignments, the point named NorthWest gets the west longitude and
                ' the south latitude, and SouthEast gets the east longitude and the north
                ' latitude.
                LonLatNorthWest.Lon = txtImageWest.Text
                LonLatSouthEast.Lon = txtImageEast.Text
                LonLatNorthWest.Lat = txtImageSouth.Text
                LonLatSouthEast.Lat = txtImageNorth.Text

                LonLatCenter.Lon = (LonLatNorthWest.Lon + LonLatSouthEast.Lon) / 2
                LonLatCenter.Lat = (LonLatNorthWest.Lat + LonLatSouthEast.Lat) / 2

                ' Width is measured along the centre latitude and height along the centre
                ' longitude, both through GetLonLatDistance. Dividing by metres per pixel gives
                ' the pixel size, for example 2000 m at 4 m per pixel gives 500 px.
                intHWidth = GetLonLatDistance(LonLatNorthWest.Lon, LonLatCenter.Lat, _
                                              LonLatSouthEast.Lon, LonLatCenter.Lat)
                intHHeight = GetLonLatDistance(LonLatCenter.Lon, LonLatNorthWest.Lat, _
                                               LonLatCenter.Lon, LonLatSouthEast.Lat)

                intWidth = CInt(intHWidth / intMetersPerPixel)
                intHeight = CInt(intHHeight / intMetersPerPixel)

                sbpStatus.Text = " Constructing initial bitmap image..."
                sbMain.Refresh()

                intPixelFormat = System.Drawing.Imaging.PixelFormat.Format32bppRgb
                bmp = New Bitmap(intWidth, intHeight, intPixelFormat)
                g = Graphics.FromImage(bmp)
                ' With the default prepend order a point is scaled, then translated, then rotated,
                ' so (x, y) becomes (-x, y), then (-x, y - H), then (x, H - y). The net effect is
                ' a vertical flip, with y counted up from the bottom edge.
                g.RotateTransform(180)
                g.TranslateTransform(0, -intHeight)
                g.ScaleTransform(-1, 1)
                ' Any area that no tile covers stays dark grey.
                g.FillRectangle(Brushes.DarkGray, New Rectangle(0, 0, intWidth, intHeight))

                '***CODE to get start and end tile x and y and then loop through and calculate
                'real x and y
                bolArea = False
                ' The area lookup gets up to five tries; the first four failures are swallowed, and
                ' the fifth goes to the error message below.
                For intAttempts = 1 To 5
                    Try
                        BBox = terraservice.GetAreaFromPt(LonLatCenter, intTheme, Scale, intWidth, intHeight)
                        bolArea = True
                        Exit For
                    Catch When intAttempts < 5
                    End Try
                Next

                If (bolArea) Then
                    ' Columns run from the northwest to the northeast corner tile, and rows from
                    ' the southwest up to the northwest corner tile, so row numbers grow
                    ' northward. For example, X 10 to 12 and Y 20 to 21 give intTotal = 3 * 2 = 6.
                    intStartTileX = BBox.NorthWest.TileMeta.Id.X
                    intEndTileX = BBox.NorthEast.TileMeta.Id.X
                    intEndTileY = BBox.NorthWest.TileMeta.Id.Y
                    intStartTileY = BBox.SouthWest.TileMeta.Id.Y
                    intTotal = (intEndTileX - intStartTileX + 1) * (intEndTileY - intStartTileY + 1)

                    intIndex = 0
                    For intTileX = intStartTileX To intEndTileX
                        For intTileY = intStartTileY To intEndTileY
                            intIndex = intIndex + 1

                            ' Theme, scale and scene come from the corner tile's id; only X and Y
                            ' change from one tile to the next.
                            TileID = BBox.NorthWest.TileMeta.Id
                            TileID.X = intTileX
                            TileID.Y = intTileY
                            ' The cache name is built from every id field, so each tile maps to
                            ' exactly one file. m_strCache is joined directly to the name and must
                            ' end with a path separator.
                            strFile = m_strCache & "T" & CType(TileID.Theme, String) & _
                                      "-S" & CType(TileID.Scale, String) & _
                                      "-Z" & CType(TileID.Scene, String) & _
                                      "-X" & CType(TileID.X, String) & _
                                      "-Y" & CType(TileID.Y, String) & ".jpg"
                            If File.Exists(strFile) Then
                                sbpStatus.Text = " Loading image " & intIndex & " of " & intTotal & "..."
                                sbMain.Refresh()
                                ' A cached tile is read from disk instead of being downloaded.
                                img = Image.FromFile(strFile)
                            Else
                                sbpStatus.Text = " Downloading image " & intIndex & " of " & intTotal & "..."
                                sbMain.Refresh()
                                ' The downloaded bytes are decoded and then written to the cache
                                ' as JPEG, so the next request for the same tile loads it from
                                ' disk.
                                img = Image.FromStream(New MemoryStream(terraservice.GetTile(TileID)))
                                If Not IsNothing(img) Then
                                    img.Save(strFile, System.Drawing.Imaging.ImageFormat.Jpeg)
                                End If
                            End If


                            If Not IsNothing(img) Then
                                ' The tile is flipped here because the graphics space is also
                                ' flipped vertically, so the two flips cancel and the tile appears
                                ' upright.
                                img.RotateFlip(System.Drawing.RotateFlipType.RotateNoneFlipY)

                                ' For example, column 1 with 200 px tiles and an XOffset of 30
                                ' gives intX = 200 - 30 = 170. Row 0 with a YOffset of 150 gives
                                ' intY = -(200 - 150) = -50, measured from the bottom.
                                intX = ((intTileX - intStartTileX) * img.Width) - BBox.NorthWest.Offset.XOffset
                                intY = ((intTileY - intStartTileY) * img.Height) - ((img.Height) - BBox.SouthWest.Offset.YOffset)
                                g.DrawImage(img, intX, intY, img.Width, img.Height)
                            End If

                            img.Dispose()
                        Next
                    Next
                End If
            End If

            ' The bitmap is displayed even when the tile lookup failed, in which case it stays
            ' plain grey.
            picImage.Image = bmp
            g.Dispose()

            ' When m_blnFree is set, the image stays on screen without a save dialog and the
            ' function returns False. Otherwise it returns True only after the user saves the
            ' image.
            If Not m_blnFree Then
                sfd.Title = "Save As"
                sfd.DefaultExt = "jpg"
                sfd.Filter = "JPEG File Interchange Format(*.jpg)|*.jpg|All Files (*.*)|*.*"
                sfd.FilterIndex = 1
                If sfd.ShowDialog() = DialogResult.OK Then
                    strFileName = sfd.FileName
                    picImage.Image.Save(strFileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                    txtImageFile.Text = strFileName
                    DownloadImage = True
                End If

                ' When the dialog is cancelled, strFileName is unset and File.Exists returns False
                ' for it. In that case, or whenever no saved file exists, the picture is cleared
                ' and the bitmap released.
                If Not DownloadImage Or Not File.Exists(strFileName) Then
                    picImage.Image = Nothing
                    bmp.Dispose()
                End If
            End If


            CursorDefault()
        Catch ex As Exception
            If Not IsNothing(g) Then g.Dispose()
            CursorDefault()
            MessageBox.Show("Error creating map." & ControlChars.Cr & ex.Message & ControlChars.Cr & ex.StackTrace, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

        sbpStatus.Text = ""

    End Function

    ''' <summary>
    ''' Each channel is interpolated linearly; array slot 0 is unused. For example, blue (0,0,255)
    ''' to red (255,0,0) at ratio 0.5 gives CInt(127.5) = 128 for both red and blue. A ratio outside
    ''' 0 to 1 can push a channel past 0 to 255, which FromArgb rejects.
    ''' </summary>
    Private Function GetGradientColor(ByVal clrMin As Color, ByVal clrMax As Color, ByVal sngRatio As Single) As Color
        Dim intColorCurrent(3, 2) As Integer
        Dim intColor(3) As Integer
        Dim i As Integer

        intColorCurrent(1, 1) = clrMin.R
        intColorCurrent(2, 1) = clrMin.G
        intColorCurrent(3, 1) = clrMin.B
        intColorCurrent(1, 2) = clrMax.R
        intColorCurrent(2, 2) = clrMax.G
        intColorCurrent(3, 2) = clrMax.B

        For i = 1 To 3
            intColor(i) = CInt(intColorCurrent(i, 1) + (intColorCurrent(i, 2) - intColorCurrent(i, 1)) * sngRatio)
        Next

        Return Color.FromArgb(intColor(1), intColor(2), intColor(3))
    End Function

    ''' <summary>
    ''' Creates an element with no namespace, appends it as the last child of node and returns it so
    ''' further children can be added under it.
    ''' </summary>
    Private Function CreateNode(ByRef doc As XmlDocument, ByRef node As XmlNode, ByVal strName As String) As XmlNode
        Dim nodeNew As XmlNode
        nodeNew = doc.CreateNode(XmlNodeType.Element, strName, Nothing)
        node.AppendChild(nodeNew)
        Return nodeNew
    End Function

    ''' <summary>
    ''' Same as CreateNode, but also sets the element's text content before appending it.
    ''' </summary>
    Private Function CreateElement(ByRef doc As XmlDocument, ByRef node As XmlNode, ByVal strName As String, ByVal strValue As String) As XmlNode
        Dim nodeNew As XmlNode
        nodeNew = doc.CreateNode(XmlNodeType.Element, strName, Nothing)
        nodeNew.InnerText = strValue
        node.AppendChild(nodeNew)
        Return nodeNew
    End Function

    ''' <summary>
    ''' Creates an attribute in doc, sets its value and adds it to node's attribute collection.
    ''' </summary>
    Private Function CreateAttribute(ByRef doc As XmlDocument, ByRef node As XmlNode, ByVal strName As String, ByVal strValue As String) As XmlAttribute
        Dim attr As XmlAttribute
        attr = doc.CreateAttribute(strName)
        attr.Value = strValue
        node.Attributes.Append(attr)
        Return attr
    End Function

    Private Function HexColor(ByVal clr As Color, ByVal sngOpacity As Single) As String
        Dim intA As Byte
        Dim strA As String
        Dim strB As String
        Dim strG As String
        Dim strR As String

        ' Opacity 1 gives 255, 0.5 gives 127 and 0 gives 0; opacity must be at most 1.
        intA = CByte(Math.Max(sngOpacity * 256 - 1, 0))
        ' Hex returns uppercase digits without padding, so a single-digit value such as 15 becomes
        ' "F" and is padded to "0F" below.
        strA = Hex(intA)
        strB = Hex(clr.B)
        strG = Hex(clr.G)
        strR = Hex(clr.R)

        If (strA.Length < 2) Then strA = "0" & strA
        If (strB.Length < 2) Then strB = "0" & strB
        If (strG.Length < 2) Then strG = "0" & strG
        If (strR.Length < 2) Then strR = "0" & strR

        ' The channels are returned in alpha, blue, green, red order; opaque pure red gives
        ' "FF0000FF".
        Return strA & strB & strG & strR
    End Function

    Private Function GetArray(ByVal strLine As String, Optional ByVal strDelimiter As String = "") As String()
        ' Runs of spaces are collapsed before splitting, because each Replace only halves a run.
        ' Trimming and collapsing mean that spaced columns give one field per value. For example,
        ' "1.5\t2  3" contains a tab, so it splits into "1.5" and "2 3".
        strLine = strLine.Trim()
        While strLine Like "*  *" = True
            strLine = Replace(strLine, "  ", " ")
        End While
        ' With no delimiter given, tab wins over comma and comma wins over space. An empty line
        ' yields one empty element.
        If strDelimiter = "" Then
            If InStr(strLine, vbTab) > 0 Then
                strDelimiter = vbTab
            ElseIf InStr(strLine, ",") > 0 Then
                strDelimiter = ","
            Else
                strDelimiter = " "
            End If
        End If
        Return Split(strLine, strDelimiter)
    End Function

    Friend Sub LaunchGE(ByRef doc As XmlDocument)
        Dim strFile As String

        ' The file name comes from the day, hour, minute and second, so a second save within the
        ' same second overwrites the first. m_strStartDir must end with a separator.
        strFile = m_strStartDir & Now.ToString("ddHHmmss") & ".kml"
        doc.Save(strFile)

        Dim psiGE As New ProcessStartInfo(strFile)
        ' Shell execute lets the system's default handler for .kml open the saved file.
        psiGE.UseShellExecute = True
        ' Mono's shell execute can't open a document, so on Unix the desktop's opener gets the file.
        If Environment.OSVersion.Platform = PlatformID.Unix Then psiGE = New ProcessStartInfo("xdg-open", """" & strFile & """") With {.UseShellExecute = False}
        Process.Start(psiGE)
    End Sub

    ''' <summary>
    ''' Row 1 of the result holds x (longitude) and row 2 holds y (latitude). Index 0 is unused, and
    ''' the first point is not repeated at the end.
    ''' </summary>
    Private Function GetCircle(ByRef dblX As Double, ByRef dblY As Double, ByRef sngRadius As Single, ByRef intPoints As Integer) As Double(,)
        Dim intI As Integer
        Dim intIndex As Integer
        Dim dblAngle As Double
        Dim dblCos As Double
        Dim dblData(,) As Double

        ReDim dblData(2, intPoints)
        'By using a negative index the polygon is drawn clockwise (correct) rather than CCW.
        For intI = 1 To intPoints
            intIndex = intPoints - (intI - 1)
            ' The angle starts at 0 and steps by 360/intPoints degrees. With 4 points, indexes 4,
            ' 3, 2 and 1 get the north, east, south and west points.
            dblAngle = (360 / intPoints) * (intI - 1) * (3.141593 / 180)
            dblData(2, intIndex) = dblY + Math.Cos(dblAngle) * sngRadius
            dblCos = Math.Cos(dblData(2, intIndex) * Math.PI / 180)
            ' Tan times cos reduces to sin, so the x offset is r·sin(angle). Dividing by the
            ' cosine of the point's own latitude widens the longitude offset so it covers about
            ' the same ground distance as r in latitude.
            dblData(1, intIndex) = dblX + Math.Tan(dblAngle) * (Math.Cos(dblAngle) * sngRadius) / dblCos
        Next

        Return dblData
    End Function


    ''' <summary>
    ''' Returns a closed ring of five points: southwest, southeast, northeast, northwest, then
    ''' southwest again. Each half-width is divided by the cosine of its corner's latitude; at 60°
    ''' the cosine is 0.5, so r = 0.01 gives an x offset of 0.02.
    ''' </summary>
    Private Function GetSquare(ByRef dblX As Double, ByRef dblY As Double, ByRef sngRadius As Single) As Double(,)
        Dim dblData(,) As Double
        Dim dblCos As Double

        ReDim dblData(2, 5)
        dblData(2, 1) = dblY - sngRadius
        dblCos = Math.Cos(dblData(2, 1) * Math.PI / 180)
        dblData(1, 1) = dblX - sngRadius / dblCos
        dblData(2, 2) = dblY - sngRadius
        dblCos = Math.Cos(dblData(2, 2) * Math.PI / 180)
        dblData(1, 2) = dblX + sngRadius / dblCos
        dblData(2, 3) = dblY + sngRadius
        dblCos = Math.Cos(dblData(2, 3) * Math.PI / 180)
        dblData(1, 3) = dblX + sngRadius / dblCos
        dblData(2, 4) = dblY + sngRadius
        dblCos = Math.Cos(dblData(2, 4) * Math.PI / 180)
        dblData(1, 4) = dblX - sngRadius / dblCos
        dblData(2, 5) = dblY - sngRadius
        dblCos = Math.Cos(dblData(2, 5) * Math.PI / 180)
        dblData(1, 5) = dblX - sngRadius / dblCos

        Return dblData
    End Function


    ''' <summary>
    ''' Returns a closed ring: south, east, north, west, then south again. The east and west points
    ''' sit on the centre latitude, and their offset is widened by that latitude's cosine.
    ''' </summary>
    Private Function GetDiamond(ByRef dblX As Double, ByRef dblY As Double, ByRef sngRadius As Single) As Double(,)
        Dim dblData(,) As Double
        Dim dblCos As Double

        ReDim dblData(2, 5)
        dblData(2, 1) = dblY - sngRadius
        dblCos = Math.Cos(dblData(2, 1) * Math.PI / 180)
        dblData(1, 1) = dblX
        dblData(2, 2) = dblY
        dblCos = Math.Cos(dblData(2, 2) * Math.PI / 180)
        dblData(1, 2) = dblX + sngRadius / dblCos
        dblData(2, 3) = dblY + sngRadius
        dblCos = Math.Cos(dblData(2, 3) * Math.PI / 180)
        dblData(1, 3) = dblX
        dblData(2, 4) = dblY
        dblCos = Math.Cos(dblData(2, 4) * Math.PI / 180)
        dblData(1, 4) = dblX - sngRadius / dblCos
        dblData(2, 5) = dblY - sngRadius
        dblCos = Math.Cos(dblData(2, 5) * Math.PI / 180)
        dblData(1, 5) = dblX

        Return dblData
    End Function

    Private Sub LoadLevels()
        Dim ofd As New OpenFileDialog()
        Dim strFile As String
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim intIndex As Integer
        Dim intR As Integer
        Dim intG As Integer
        Dim intB As Integer
        Dim sngLevel As Single
        Dim strLines() As String
        Dim cellStyle As C1.Win.C1FlexGrid.CellStyle

        ofd.Title = "Open"
        ofd.FileName = ""
        ofd.Filter = "Color files (*.clr)|*.clr|All Files (*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        If ofd.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        strFile = ofd.FileName
        ' The grid is hidden while rows are written and shown again after the Finally, even when
        ' reading fails.
        grdContourLevels.Visible = False
        Try
            fs = New FileStream(strFile, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)

            Do While sr.Peek() <> -1
                ' Each line is split on single spaces. Only lines with at least four fields are
                ' kept, so the three-field "ColorMap 1 1" header that SaveLevels writes is
                ' skipped.
                strLines = GetArray(sr.ReadLine, " ")
                With grdContourLevels
                    ' Rows are filled from 1, with at most 100 levels. A field that fails to
                    ' convert jumps to the Catch, leaving earlier rows loaded and the combo box
                    ' unchanged.
                    If (UBound(strLines) > 2 And intIndex < 100) Then
                        intIndex = intIndex + 1
                        sngLevel = CSng(strLines(0))
                        intR = CInt(strLines(1))
                        intG = CInt(strLines(2))
                        intB = CInt(strLines(3))
                        .SetData(intIndex, 1, sngLevel.ToString)
                        cellStyle = .Styles.Add("ContourColor-" & intIndex.ToString())
                        ' The colour is stored as a per-row cell style in column 2. The text
                        ' colour matches the background, so only the colour shows.
                        cellStyle.BackColor = Color.FromArgb(255, intR, intG, intB)
                        cellStyle.ForeColor = cellStyle.BackColor
                        cellStyle.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.None
                        .SetCellStyle(intIndex, 2, cellStyle)
                        .Col = 1
                    End If
                End With
            Loop
            ' The combo box index is the row count minus one; with no rows loaded it becomes -1,
            ' which clears the selection.
            cboContourLevels.SelectedIndex = intIndex - 1
        Catch ex As Exception
            MessageBox.Show("Error reading file.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            If Not IsNothing(sr) Then sr.Close()
            If Not IsNothing(fs) Then fs.Close()
        End Try
        grdContourLevels.Visible = True
    End Sub

    Private Sub SaveLevels()
        Dim sfd As New SaveFileDialog()
        Dim strFile As String
        Dim fs As FileStream
        Dim sw As StreamWriter
        Dim intIndex As Integer
        Dim intR As Integer
        Dim intG As Integer
        Dim intB As Integer
        Dim sngLevel As Single
        Dim cellStyle As C1.Win.C1FlexGrid.CellStyle

        ' Whichever row is current, the grid's current row is switched to the other of rows 1 and
        ' 2 before the data is read.
        If grdContourLevels.Row = 1 Then
            grdContourLevels.Row = 2
        Else
            grdContourLevels.Row = 1
        End If

        sfd.Title = "Save As"
        sfd.DefaultExt = "clr"
        sfd.Filter = "Color files (*.clr)|*.clr|All Files (*.*)|*.*"
        sfd.FilterIndex = 1
        If sfd.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        strFile = sfd.FileName
        Try
            ' FileMode.Create replaces any existing file.
            fs = New FileStream(strFile, FileMode.Create, FileAccess.Write)
            sw = New StreamWriter(fs)
            sw.WriteLine("ColorMap 1 1")
            ' Rows 1 to SelectedIndex + 1 are written, and rows whose level is blank are skipped.
            For intIndex = 1 To cboContourLevels.SelectedIndex + 1
                With grdContourLevels
                    If (Convert.ToString(.GetData(intIndex, 1)).Trim <> "") Then
                        sngLevel = CSng(.GetData(intIndex, 1).ToString)
                        cellStyle = .Styles.Add("ContourColor-" & intIndex.ToString)
                        cellStyle = .GetCellStyle(intIndex, 2)
                        intR = cellStyle.BackColor.R
                        intG = cellStyle.BackColor.G
                        intB = cellStyle.BackColor.B
                        ' The level is padded to 12 characters and each channel to 4. For example,
                        ' level 100 in red writes "         100 255   0   0", which LoadLevels
                        ' reads back as four fields.
                        sw.WriteLine(sngLevel.ToString.PadLeft(12) & _
                                     intR.ToString.PadLeft(4) & _
                                     intG.ToString.PadLeft(4) & _
                                     intB.ToString.PadLeft(4))
                    End If
                End With
            Next
        Catch ex As Exception
            MessageBox.Show("Error writing file.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            If Not IsNothing(sw) Then sw.Close()
            If Not IsNothing(fs) Then fs.Close()
        End Try
    End Sub

    Private Sub TransformData()
        ' Opens the transform dialog modally with this form as owner, and gives it a reference to
        ' this form through MainForm.
        Dim frmT As New frmTransform()

        frmT.MainForm = Me
        frmT.ShowDialog(Me)
    End Sub


    Private Sub UpdateText()

    End Sub

#Region " Form Menus "
    ''' <summary>
    ''' One handler serves every menu item and picks the action by comparing the sender against each
    ''' item.
    ''' </summary>
    Private Sub Menus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
                miFileNew.Click, miFileOpen.Click, miFileSaveAs.Click, miFileExit.Click, _
                miEditCut.Click, miEditCopy.Click, miEditPaste.Click, miEditDelete.Click, miEditSelectAll.Click, _
                miViewData.Click, miViewOptions.Click, _
                miPlotGoogle.Click, miPlotExport.Click, _
                miToolsEditLabels.Click, miToolsTransformData.Click, miToolsFlyover.Click, _
                miHelpUsersGuide.Click, miHelpAbout.Click

        If sender.Equals(miFileNew) Then
            NewData(10000, 26)
        ElseIf sender.Equals(miFileOpen) Then
            LoadData()
        ElseIf sender.Equals(miFileSaveAs) Then
            SaveData()
        ElseIf sender.Equals(miFileExit) Then
            Me.Close()
        ElseIf sender.Equals(miEditCut) Then
            GridCut(grdData)
        ElseIf sender.Equals(miEditCopy) Then
            GridCopy(grdData)
        ElseIf sender.Equals(miEditPaste) Then
            GridPaste(grdData)
        ElseIf sender.Equals(miEditDelete) Then
            GridDelete(grdData)
        ElseIf sender.Equals(miEditSelectAll) Then
            ' The selection starts at row 1 and column 1, so the fixed row 0 and column 0 are left
            ' out.
            grdData.Select(1, 1, grdData.Rows.Count - 1, grdData.Cols.Count - 1)
        ElseIf sender.Equals(miViewOptions) Then
            tabPlot.SelectedTab = tpgOptions
        ElseIf sender.Equals(miViewData) Then
            tabPlot.SelectedTab = tpgData
        ElseIf sender.Equals(miPlotGoogle) Then
            PlotGoogle()
        ElseIf sender.Equals(miPlotExport) Then
            ExportKML()

        ElseIf sender.Equals(miToolsTransformData) Then
            TransformData()
        ElseIf sender.Equals(miToolsEditLabels) Then
            ' Turning label editing on sets the fixed row count to 0, which makes the header row
            ' editable, and disables plotting. Turning it off restores the fixed header and calls
            ' UpdateDataColumns. The menu check and the toolbar button are kept in step.
            If (Not miToolsEditLabels.Checked) Then
                miToolsEditLabels.Checked = True
                tbbToolsEditLabels.Pushed = True

                miPlot.Enabled = False
                tbbPlotGoogle.Enabled = False

                grdData.Rows.Fixed = 0
            Else
                miToolsEditLabels.Checked = False
                tbbToolsEditLabels.Pushed = False

                miPlot.Enabled = True
                tbbPlotGoogle.Enabled = True

                grdData.Rows.Fixed = 1
                UpdateDataColumns()
            End If
        ElseIf sender.Equals(miToolsFlyover) Then
            ' When m_blnFree is set, the flyover dialog is blocked.
            If m_blnFree Then
                MessageBox.Show("Flyover not enabled in the free version.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim frmF As New frmFlyover()
            frmF.MainForm = Me
            frmF.ShowDialog(Me)

        ElseIf sender.Equals(miHelpUsersGuide) Then
            Dim strFile As String

            strFile = m_strStartDir & "UserGuide.pdf"
            If IO.File.Exists(strFile) Then
                ' On Unix the guide is opened through xdg-open; elsewhere the file is started
                ' directly.
                If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start(New ProcessStartInfo("xdg-open", """" & strFile & """") With {.UseShellExecute = False}) Else Process.Start(strFile)
            Else
                MessageBox.Show("Unable to find User's Guide " & strFile & ".", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        ElseIf sender.Equals(miHelpAbout) Then
            Dim frmHelp As New frmAbout()

            frmHelp.ProgramName = "ZalbeTra"
            ' The icon is read from a resource embedded in the executing assembly.
            frmHelp.IconStream = Assembly.GetExecutingAssembly.GetManifestResourceStream("ZalbeTra.ZalbeTra.ico")
            frmHelp.UserName = m_strUserName
            frmHelp.ShowDialog(Me)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Mirrors the menu commands. Save calls the same SaveData as Save As.
    ''' </summary>
    Private Sub tbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick

        If e.Button Is tbbFileNew Then
            NewData(10000, 26)
        ElseIf e.Button Is tbbFileOpen Then
            LoadData()
        ElseIf e.Button Is tbbFileSave Then
            SaveData()
        ElseIf e.Button Is tbbEditCut Then
            GridCut(grdData)
        ElseIf e.Button Is tbbEditCopy Then
            GridCopy(grdData)
        ElseIf e.Button Is tbbEditPaste Then
            GridPaste(grdData)
        ElseIf e.Button Is tbbEditDelete Then
            GridDelete(grdData)
        ElseIf e.Button Is tbbToolsTransformData Then
            ' These two buttons go through PerformClick, so the toggle and dialog logic in Menus
            ' stays in one place.
            miToolsTransformData.PerformClick()
        ElseIf e.Button Is tbbToolsEditLabels Then
            miToolsEditLabels.PerformClick()
        ElseIf e.Button Is tbbPlotGoogle Then
            PlotGoogle()
        End If

    End Sub

End Class
