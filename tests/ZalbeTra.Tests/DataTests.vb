Imports System.Linq

''' <summary>File > Open for each format DataFile reads, the Contour class, and the .clr level files.</summary>
Public Class DataTests
    Private Shared Function Open(ByVal strFile As String) As ZalbeTra.frmMain
        Dim frm As ZalbeTra.frmMain = OpenMain()
        Using dlg As New DialogAnswerer(strFile)
            frm.miFileOpen.PerformClick()
        End Using
        Return frm
    End Function

    <Fact>
    Public Sub OpenReadsEachTextFormatAndFindsTheCoordinateColumns()
        Dim strTxt = Path.Combine(WorkDir, "tab.txt"), strCsv = Path.Combine(WorkDir, "plain.csv")
        Dim strPrn = Path.Combine(WorkDir, "space.prn"), strBln = Path.Combine(WorkDir, "outline.bln")
        File.WriteAllLines(strTxt, {"Site" & vbTab & "X" & vbTab & "Y" & vbTab & "Z", "s1" & vbTab & "-120" & vbTab & "35" & vbTab & "7", "s2" & vbTab & "-119" & vbTab & "36" & vbTab & "8"})
        File.WriteAllLines(strCsv, {"500,-120,35,7", "600,-119,36,8"})
        ' Aligned columns: leading and repeated spaces.
        File.WriteAllLines(strPrn, {"-120 35 7", "  -119   36   8"})
        ' A title line with fewer fields than the data is no header.
        Dim strTitled = Path.Combine(WorkDir, "titled.csv")
        File.WriteAllLines(strTitled, {"Survey 2026", "-120,35,7", "-119,36,8"})
        File.WriteAllLines(strBln, {"3 1", "-120 35", "-119 36", "-120 35"})
        Using frm = Open(strTxt)
            Assert.Equal({"X", "Y", "Z"}, {1, 2, 3}.Select(Function(i) frm.grdDataColumns.GetData(i, 1)))
            Assert.Equal("s2", frm.grdData.GetData(2, 1))
            Assert.Equal("-120", frm.txtImageWest.Text)
        End Using
        ' 500 is no longitude, so the coordinates start in the second column; without a header the letters stay.
        Using frm = Open(strCsv)
            Assert.Equal({"B", "C", "D"}, {1, 2, 3}.Select(Function(i) frm.grdDataColumns.GetData(i, 1)))
            Assert.Equal("A", frm.grdData.GetData(0, 1))
            Assert.Equal("36", frm.txtImageNorth.Text)
        End Using
        Using frm = Open(strPrn)
            Assert.Equal(3, frm.grdData.Rows.Count)
            Assert.Equal("8", frm.grdData.GetData(2, 3))
        End Using
        Using frm = Open(strTitled)
            Assert.Equal(3, frm.grdData.Rows.Count)
            Assert.Equal("A", frm.grdData.GetData(0, 1))
        End Using
        Using frm = Open(strBln)
            Assert.Equal(4, frm.grdData.Rows.Count)
            Assert.Equal("36", frm.grdData.GetData(2, 2))
            Assert.Equal("-120", frm.txtImageWest.Text)
            Assert.Equal("36", frm.txtImageNorth.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OpenReadsADtedFileEveryThirdPoint()
        ' A DTED level 1 file: 3428 header bytes, then one record per longitude line of 1201
        ' big-endian heights between an 8-byte head and a 4-byte checksum.
        Dim strFile = Path.Combine(WorkDir, "cell.dt1")
        Dim bytes(3428 + 3 * 2414 - 1) As Byte
        Text.Encoding.ASCII.GetBytes("UHL10100000E0400000N00300030").CopyTo(bytes, 0)
        Text.Encoding.ASCII.GetBytes("00031201").CopyTo(bytes, 47)
        For intLine = 0 To 2
            For intPoint = 0 To 1200
                bytes(3428 + intLine * 2414 + 8 + intPoint * 2 + 1) = CByte(10 * intLine + intPoint Mod 7)
            Next
        Next
        ' The seventh point 300 m high (&H012C), the eighth 255 m, the tenth 5 m below sea level (signed magnitude).
        bytes(3428 + 8 + 12) = 1 : bytes(3428 + 8 + 13) = &H2C : bytes(3428 + 8 + 15) = 255
        bytes(3428 + 8 + 18) = &H80 : bytes(3428 + 8 + 19) = 5
        File.WriteAllBytes(strFile, bytes)
        Using frm = Open(strFile)
            Assert.Equal(402, frm.grdData.Rows.Count)
            Assert.Equal({"300", "-5"}, {3, 4}.Select(Function(i) frm.grdData.GetData(i, 3)))
            Assert.Equal({"10.00000", "40.00000", "0"}, {1, 2, 3}.Select(Function(i) frm.grdData.GetData(1, i)))
            Assert.Equal({"10.00000", "40.00250", "3"}, {1, 2, 3}.Select(Function(i) frm.grdData.GetData(2, i)))
            Assert.Equal("41.00000", frm.grdData.GetData(401, 2))
        End Using
        ' The same tile with its origin at 40 degrees south.
        bytes(19) = AscW("S"c)
        File.WriteAllBytes(strFile, bytes)
        Using frm = Open(strFile)
            Assert.Equal("-40.00000", frm.grdData.GetData(1, 2))
            Assert.Equal("-39.00000", frm.grdData.GetData(401, 2))
        End Using
    End Sub

    <Fact>
    Public Sub ContourGridsAndTracesAKnownField()
        ' z = x on a 5 x 5 lattice from 0 to 4: the levels are vertical lines.
        Dim dblRaw(3, 25) As Double
        For i = 0 To 24
            dblRaw(1, i + 1) = i Mod 5 : dblRaw(2, i + 1) = i \ 5 : dblRaw(3, i + 1) = i Mod 5
        Next
        Dim objContour As New ZalbeTra.Contour With {.GridPointsX = 5, .GridPointsY = 5, .GridSearchRadius = 0.5F,
            .ContourLevels = 3, .ContourLevelType = ZalbeTra.Contour.ContourLevelTypeEnum.conLinear,
            .ContourColorMin = Drawing.Color.Black, .ContourColorMax = Drawing.Color.White,
            .ContourLevelValues = New Single(0) {}, .ContourColors = New Drawing.Color(0) {}, .ContourClosed = True}
        Dim doc = objContour.ContourData(dblRaw)
        Dim levels = doc.GetElementsByTagName("Level").Cast(Of XmlNode).ToList()
        Assert.Equal({"0.6", "2.3", "4"}, levels.Select(Function(l) l("value").InnerText))
        Assert.Equal(Drawing.Color.White.ToArgb.ToString, levels(2)("color").InnerText)
        ' The filled polygons start at the lowest level, 15% up the range.
        Assert.Equal(0.6, CDbl(objContour.ContourXMin), 5)
        Assert.Equal(4.0, CDbl(objContour.ContourXMax), 5)
        For Each level In levels
            For Each polygon As XmlNode In level.SelectNodes("Polygon")
                Dim strPoints = polygon("coordinates").InnerText.Split(" "c)
                Assert.Equal(strPoints.First(), strPoints.Last())
                ' Each polygon lies east of its level's line x = level.
                Assert.True(strPoints.All(Function(p) Double.Parse(p.Split(","c)(0)) >= Double.Parse(level("value").InnerText) - 0.000001))
            Next
        Next
        ' Where the decimal separator is a comma, coordinates still take a point.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            doc = objContour.ContourData(dblRaw)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Contains("0.6,", doc.GetElementsByTagName("coordinates")(0).InnerText)
    End Sub

    <Fact>
    Public Sub SavedLevelsLoadBackWithTheirColours()
        Dim strFile = Path.Combine(WorkDir, "levels.clr")
        File.Delete(strFile)
        Using frm = OpenMain(), dlg As New DialogAnswerer(strFile)
            frm.cboPlotType.SelectedIndex = 1
            frm.cboContourLevelType.SelectedIndex = 1
            ' Three rows counted, the third empty (null): it is skipped.
            frm.cboContourLevels.SelectedIndex = 2
            frm.grdContourLevels.SetData(1, 1, "100.5")
            frm.grdContourLevels.SetData(2, 1, "200")
            frm.grdContourLevels.SetData(3, 1, Nothing)
            For intRow = 1 To 2
                Dim style = frm.grdContourLevels.Styles.Add("ContourColor-" & intRow)
                style.BackColor = Drawing.Color.FromArgb(intRow, 128, 255)
                frm.grdContourLevels.SetCellStyle(intRow, 2, style)
            Next
            frm.btnSaveLevels.PerformClick()
            Assert.Empty(dlg.Messages)
        End Using
        Assert.Equal({"ColorMap 1 1", "       100.5   1 128 255", "         200   2 128 255"}, File.ReadAllLines(strFile))
        Using frm = OpenMain(), dlg As New DialogAnswerer(strFile)
            frm.cboPlotType.SelectedIndex = 1
            frm.cboContourLevelType.SelectedIndex = 1
            frm.btnLoadLevels.PerformClick()
            Assert.Equal(1, frm.cboContourLevels.SelectedIndex)
            Assert.Equal("200", frm.grdContourLevels.GetData(2, 1))
            Assert.Equal(Drawing.Color.FromArgb(2, 128, 255).ToArgb, frm.grdContourLevels.GetCellStyle(2, 2).BackColor.ToArgb)
            Assert.False(frm.grdContourLevels.Rows(3).Visible)
        End Using
    End Sub
End Class
