''' <summary>Each plot type through frmMain's own plot method, with a file name as Export KML passes it.</summary>
Imports System.Linq

Public Class PlotTests
    ''' <summary>
    ''' Binds the prefix k to the KML namespace, so the XPath queries passed to Texts can name KML
    ''' elements.
    ''' </summary>
    Private Shared ReadOnly Kml As New Xml.XmlNamespaceManager(New Xml.NameTable)

    Shared Sub New()
        Kml.AddNamespace("k", "http://earth.google.com/kml/2.0")
    End Sub

    ''' <summary>Nine points on a 3 x 3 lattice, values rising to the north-east.</summary>
    Friend Shared Function OpenWithData() As ZalbeTra.frmMain
        ' Columns 1 to 4 get longitude 10 to 12, latitude 40 to 42, value i + j + 1 from 1 to 5,
        ' and labels P1 to P9 in row order. Longitude changes slowest, so P1 to P3 all sit at
        ' longitude 10.
        Dim frm As ZalbeTra.frmMain = OpenMain()
        Dim intRow As Integer = 1
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                frm.grdData.SetData(intRow, 1, (10 + i).ToString)
                frm.grdData.SetData(intRow, 2, (40 + j).ToString)
                frm.grdData.SetData(intRow, 3, (i + j + 1).ToString)
                frm.grdData.SetData(intRow, 4, "P" & intRow)
                intRow += 1
            Next
        Next
        ' Gives every plot type usable options: a search radius, and symbol sizes that the symbol
        ' test reads back as corner offsets of 0.05 and 0.2 degrees.
        frm.txtContourSearchRadius.Text = "3"
        frm.txtSymbolSizeMin.Text = "0.05"
        frm.txtSymbolSizeMax.Text = "0.2"
        Return frm
    End Function

    ''' <summary>
    ''' Selects the plot type, calls the named private plot method with a KML path in the scratch
    ''' folder, and loads what it wrote. Deleting the file first keeps a stale file from passing for
    ''' new output.
    ''' </summary>
    Friend Shared Function Plot(ByVal frm As ZalbeTra.frmMain, ByVal intType As Integer, ByVal strMethod As String) As Xml.XmlDocument
        Dim strFile As String = Path.Combine(WorkDir, strMethod & ".kml")
        File.Delete(strFile)
        frm.cboPlotType.SelectedIndex = intType
        CallPrivate(frm, strMethod, strFile)
        Dim doc As New Xml.XmlDocument
        doc.Load(strFile)
        Return doc
    End Function

    ''' <summary>
    ''' Inner text of each node the XPath matches, in document order.
    ''' </summary>
    Private Shared Function Texts(ByVal doc As Xml.XmlDocument, ByVal strPath As String) As String()
        Return doc.SelectNodes(strPath, Kml).Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText).ToArray()
    End Function

    <Fact>
    Public Sub PostPlacesLabelledPlacemarksAfterIgnoreAndEquation()
        Using frm = OpenWithData()
            ' Label choice 4 takes the names from the fourth column, the P labels.
            frm.cboDataLabels.SelectedIndex = 4
            frm.chkDataIgnore.Checked = True
            frm.txtDataIgnore.Text = "4"
            frm.chkEquation.Checked = True
            frm.txtEquation.Text = "x*2"
            Dim doc = Plot(frm, 0, "PlotGooglePost")
            ' Values 1..5 doubled are 2..10; those <= 4 (values 1 and 2) are dropped.
            Assert.Equal({"P3", "P5", "P6", "P7", "P8", "P9"}, Texts(doc, "//k:Placemark/k:name"))
            ' The first record kept, P3, sits at 10,42, written as longitude, latitude and height,
            ' with height 0 for a flat post.
            Assert.Equal("10,42,0", Texts(doc, "//k:Placemark/k:Point/k:coordinates")(0))
            ' The view is centred on the data: longitude 11 is midway between 10 and 12.
            Assert.Equal("11", Texts(doc, "//k:LookAt/k:longitude")(0))
        End Using
    End Sub

    <Fact>
    Public Sub Post3DTakesTheValueAsAbsoluteHeight()
        Using frm = OpenWithData()
            ' Variation 1 uses the value as height, so the last point, value 5 at 12,42, is
            ' written as 12,42,5.
            frm.cboPostVariation.SelectedIndex = 1
            Dim doc = Plot(frm, 0, "PlotGooglePost")
            Assert.Equal("absolute", Texts(doc, "//k:Point/k:altitudeMode")(0))
            Assert.Equal("12,42,5", Texts(doc, "//k:Point/k:coordinates")(8))
        End Using
    End Sub

    <Fact>
    Public Sub ContourTracesAutomaticLevelsWithALegend()
        Using frm = OpenWithData()
            ' Automatic levels over values 1 to 5 give six distinct level names. Each contour ring
            ' below is closed, its first point equal to its last.
            Dim doc = Plot(frm, 1, "PlotGoogleContour")
            Dim strLevels = Texts(doc, "//k:Placemark/k:name")
            Assert.Equal(6, strLevels.Distinct().Count())
            Assert.True(Texts(doc, "//k:PolyStyle/k:fill").All(Function(f) f = "1"))
            For Each strRing In Texts(doc, "//k:LinearRing/k:coordinates")
                Dim strPoints = strRing.Split(" "c)
                Assert.Equal(strPoints.First(), strPoints.Last())
            Next
            ' The legend image is written into the Cache folder and referenced by its full path.
            Dim strLegend = Texts(doc, "//k:ScreenOverlay/k:Icon/k:href")(0)
            Assert.Equal(Path.Combine(WorkDir, "Cache"), Path.GetDirectoryName(strLegend))
            Assert.True(File.Exists(strLegend))
        End Using
    End Sub

    <Fact>
    Public Sub ContourUsesUserLevelsUnfilled()
        Using frm = OpenWithData()
            ' Index 1 in these three lists switches to user levels and unfilled contours. The
            ' levels are taken from the levels grid: the level in column 1, and its colour as the
            ' back colour of a cell style in column 2.
            frm.cboContourLevelType.SelectedIndex = 1
            frm.cboContourStyle.SelectedIndex = 1
            frm.cboContourLevels.SelectedIndex = 1
            frm.grdContourLevels.SetData(1, 1, "2")
            frm.grdContourLevels.SetData(2, 1, "4")
            For intRow = 1 To 2
                Dim style = frm.grdContourLevels.Styles.Add("ContourColor-" & intRow)
                ' Three-argument FromArgb gives an opaque colour: row 1 gets black (0,0,0), row 2
                ' blue (0,0,255).
                style.BackColor = Drawing.Color.FromArgb(0, 0, 255 * (intRow - 1))
                frm.grdContourLevels.SetCellStyle(intRow, 2, style)
            Next
            Dim doc = Plot(frm, 1, "PlotGoogleContour")
            Assert.Equal({"2", "4"}, Texts(doc, "//k:Placemark/k:name").Distinct().ToArray())
            Assert.True(Texts(doc, "//k:PolyStyle/k:fill").All(Function(f) f = "0"))
        End Using
    End Sub

    <Fact>
    Public Sub Trajectory3DJoinsThePointsWithHeights()
        ' Where the decimal separator is a comma, as typed in the grid, the KML still takes a point.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' German culture writes decimals with a comma, so the grid entry 5,5 means 5.5. The old
        ' culture is restored in Finally so later tests run unaffected.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using frm = OpenWithData()
                frm.grdData.SetData(9, 3, "5,5")
                frm.cboTrajectoryVariation.SelectedIndex = 1
                frm.cboPlotType.SelectedIndex = 2
                Dim doc = Plot(frm, 2, "PlotGoogleTrajectory")
                Dim strPoints = Texts(doc, "//k:LineString/k:coordinates")(0).Split(" "c)
                Assert.Equal(9, strPoints.Length)
                ' Row 9's value, edited from 5 to 5,5, comes out as the height 5.5 with a point,
                ' which the comma-separated coordinates need.
                Assert.Equal("12,42,5.5", strPoints(8))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub GraduatedSymbolsScaleWithTheValue()
        Using frm = OpenWithData(), dlg As New DialogAnswerer()
            ' Symbol choice 1 draws a square around each point, its size scaled by the value
            ' between the minimum 0.05 and the maximum 0.2.
            frm.cboSymbol.SelectedIndex = 1
            ' An empty (null) label cell gives an empty name.
            frm.cboDataLabels.SelectedIndex = 4
            frm.grdData.SetData(1, 4, Nothing)
            Dim doc = Plot(frm, 3, "PlotGoogleSymbol")
            Assert.Equal({"", "P2"}, Texts(doc, "//k:Placemark/k:name").Take(2))
            Dim strRings = Texts(doc, "//k:Polygon//k:coordinates")
            Assert.Equal(9, strRings.Length)
            ' Latitude of a ring's first point, parsed from longitude,latitude,height.
            Dim lat = Function(strRing As String) Double.Parse(strRing.Split(" "c)(0).Split(","c)(1))
            ' A square's first corner is its south-west one: value 1 gets the minimum size, value 5 the maximum.
            Assert.Equal(40 - 0.05, lat(strRings(0)), 4)
            Assert.Equal(42 - 0.2, lat(strRings(8)), 4)
            ' A square has four distinct corners; any closing point repeats one of them.
            Assert.Equal(4, strRings(0).Split(" "c).Distinct().Count())
            ' When only one record is kept, its symbol takes the maximum size.
            frm.chkDataIgnore.Checked = True
            frm.txtDataIgnore.Text = "4"
            doc = Plot(frm, 3, "PlotGoogleSymbol")
            ' With the threshold at 4 only the value-5 record, at 12,42, is kept. With no range
            ' left to scale over, it gets the maximum offset of 0.2.
            Assert.Equal(42 - 0.2, lat(Texts(doc, "//k:Polygon//k:coordinates")(0)), 4)
            ' No message box may appear, the single-record case included.
            Assert.Empty(dlg.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub RasterImageOverlaysTheFileOnItsBounds()
        Using frm = OpenWithData()
            frm.txtImageFile.Text = Path.Combine(WorkDir, "overlay.jpg")
            Using bmp As New Drawing.Bitmap(4, 4)
                bmp.Save(frm.txtImageFile.Text, Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            frm.txtImageWest.Text = "10" : frm.txtImageEast.Text = "12" : frm.txtImageSouth.Text = "40" : frm.txtImageNorth.Text = "42"
            ' The rotation of 15 is written negated, as -15, ahead of the four bounds in the
            ' LatLonBox.
            frm.nudImageRotation.Value = 15
            Dim doc = Plot(frm, 4, "PlotGoogleImage")
            Assert.Equal(frm.txtImageFile.Text, Texts(doc, "//k:GroundOverlay/k:Icon/k:href")(0))
            Assert.Equal({"-15", "10", "12", "40", "42"}, Texts(doc, "//k:LatLonBox/*"))
        End Using
    End Sub

    <Fact>
    Public Sub SpiderDrawsLinesFromTheOriginWithDistances()
        Using frm = OpenWithData(), dlg As New DialogAnswerer()
            frm.txtSpiderLon.Text = "11"
            frm.txtSpiderLat.Text = "41"
            frm.cboPlotType.SelectedIndex = 5
            frm.cboDataLabels.SelectedIndex = 4
            frm.grdData.SetData(1, 4, Nothing)
            Dim doc = Plot(frm, 5, "PlotGoogleSpider")
            Assert.Equal({"", "P2"}, Texts(doc, "//k:Placemark/k:name").Take(2))
            ' One line per record, each starting at the origin 11,41 with height 0.
            Assert.Equal(9, Texts(doc, "//k:LineString/k:coordinates").Count(Function(c) c.StartsWith("11,41,0 ")))
            ' The first record, at 10,40, is one degree of longitude and one of latitude away from
            ' the origin, given as 139.601 km.
            Assert.Contains("Distance = 139.601 km", Texts(doc, "//k:Placemark/k:description")(0))
            ' Default labels and the threshold take the Variable column: values 1 to 5, those <= 3 dropped.
            frm.cboDataLabels.SelectedIndex = 0
            frm.chkDataIgnore.Checked = True
            frm.txtDataIgnore.Text = "3"
            doc = Plot(frm, 5, "PlotGoogleSpider")
            ' Names use E notation with two decimals: the records with values 4, 4 and 5 remain,
            ' in grid order.
            Assert.Equal({"4.00E+00", "4.00E+00", "5.00E+00"}, Texts(doc, "//k:Placemark/k:name"))
        End Using
    End Sub

    <Fact>
    Public Sub InvalidInputsAreReportedAndNothingIsWritten()
        ' With an empty grid, and options made invalid before each call, every plot method should
        ' only report problems in a message box.
        Using frm = OpenMain(), dlg As New DialogAnswerer()
            Dim strFile As String = Path.Combine(WorkDir, "invalid.kml")
            File.Delete(strFile)
            ' The empty grid is all the post plot has to report; the later calls each meet one or
            ' more invalid options.
            CallPrivate(frm, "PlotGooglePost", strFile)
            frm.txtContourSearchRadius.Text = "wide"
            CallPrivate(frm, "PlotGoogleContour", strFile)
            frm.txtSymbolSizeMin.Text = "0.5" : frm.txtSymbolSizeMax.Text = "0.1"
            CallPrivate(frm, "PlotGoogleSymbol", strFile)
            frm.txtImageFile.Text = Path.Combine(WorkDir, "missing.jpg")
            frm.txtImageWest.Text = "west"
            ' One call gathers every invalid image input into one message, each line ended by
            ' CrLf: the missing file and all four bounds.
            CallPrivate(frm, "PlotGoogleImage", strFile)
            frm.txtSpiderLon.Text = "" : frm.txtSpiderLat.Text = "41"
            CallPrivate(frm, "PlotGoogleSpider", strFile)
            Assert.Equal({"No data to plot.", "Invalid search radius." & vbCrLf,
                          "Minimum symbol size must be <= maximum symbol size." & vbCrLf,
                          "Invalid image file." & vbCrLf & "Invalid west longitude." & vbCrLf & "Invalid east longitude." & vbCrLf &
                          "Invalid south latitude." & vbCrLf & "Invalid north latitude." & vbCrLf,
                          "Invalid origin longitude." & vbCrLf}, dlg.Messages)
            ' None of the failing calls may create the KML file.
            Assert.False(File.Exists(strFile))
        End Using
    End Sub
End Class
