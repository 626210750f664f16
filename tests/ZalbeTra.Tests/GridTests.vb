Imports System.Reflection

''' <summary>The data grid jobs: File New, Open and Save As, the Edit menu, column mapping and label editing.</summary>
Public Class GridTests
    ''' <summary>
    ''' Writes a jagged array into the data grid from row 1, column 1, leaving the header row and
    ''' the row-number column alone. Rows may differ in length.
    ''' </summary>
    Private Shared Sub Fill(ByVal frm As ZalbeTra.frmMain, ByVal strRows()() As String)
        For i As Integer = 0 To strRows.Length - 1
            For j As Integer = 0 To strRows(i).Length - 1
                frm.grdData.SetData(i + 1, j + 1, strRows(i)(j))
            Next
        Next
    End Sub

    <Fact>
    Public Sub FileNewClearsTheGridQuickly()
        Using frm = OpenMain()
            Fill(frm, {New String() {"10", "20", "5"}})
            frm.grdData.SetData(0, 1, "Lon")
            Dim watch As Stopwatch = Stopwatch.StartNew()
            frm.miFileNew.PerformClick()
            ' A loose 5 s bound on clearing, since the grid keeps all of its 10000 data rows.
            Assert.InRange(watch.ElapsedMilliseconds, 0, 5000)
            Assert.Equal("", frm.grdData.GetData(1, 1))
            ' New also restores the letter header that Lon replaced above.
            Assert.Equal("A", frm.grdData.GetData(0, 1))
            Assert.Equal(10001, frm.grdData.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FileOpenReadsHeadersDataAndExtent()
        Dim strFile As String = Path.Combine(WorkDir, "open.csv")
        File.WriteAllLines(strFile, {"Name,Lon,Lat,Depth", "a,10,40,5", "b,20,44,7", "c,15,42,9"})
        Using frm = OpenMain(), dlg As New DialogAnswerer(strFile)
            frm.miFileOpen.PerformClick()
            ' The grid shrinks to fit the file: one header row and three data rows.
            Assert.Equal(4, frm.grdData.Rows.Count)
            Assert.Equal("Depth", frm.grdData.GetData(0, 4))
            Assert.Equal("20", frm.grdData.GetData(2, 2))
            ' Rows 1 to 3 of the columns grid take the Lon, Lat and Depth headers; Name is not
            ' among them.
            Assert.Equal("Lon", frm.grdDataColumns.GetData(1, 1))
            Assert.Equal("Lat", frm.grdDataColumns.GetData(2, 1))
            Assert.Equal("Depth", frm.grdDataColumns.GetData(3, 1))
            ' The image bounds come from the data extent: west is the least longitude, 10, and
            ' north is the greatest latitude, 44.
            Assert.Equal("10", frm.txtImageWest.Text)
            Assert.Equal("44", frm.txtImageNorth.Text)
            ' The size base is the X span plus half the Y span: 10 + 2 = 12.
            Assert.Equal(CSng(12 * 0.025).ToString, frm.txtSymbolSizeMax.Text)
            Assert.Equal("ZalbeTra - open.csv", frm.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsWritesEachDelimiter()
        Dim strCsv As String = Path.Combine(WorkDir, "saved.csv")
        Dim strTxt As String = Path.Combine(WorkDir, "saved.txt")
        File.Delete(strCsv)
        File.Delete(strTxt)
        ' The first answer saves to the .csv name and the second to the .txt name. The two outputs
        ' differ in delimiter, as the assertions below show.
        Using frm = OpenMain(), dlg As New DialogAnswerer(strCsv, strTxt)
            Fill(frm, {New String() {"10", "40", "5"}, New String() {"", "", ""}, New String() {"11", "41", "6,5"}})
            frm.grdData.SetData(0, 1, "Lon")
            frm.miFileSaveAs.PerformClick()
            frm.miFileSaveAs.PerformClick()
        End Using
        ' The CSV keeps the header, skips the empty middle row and turns a comma inside a value
        ' into a space. The tab file has no header and keeps the comma.
        Assert.Equal({"Lon,B,C", "10,40,5", "11,41,6 5"}, File.ReadAllLines(strCsv))
        Assert.Equal({"10" & vbTab & "40" & vbTab & "5", "11" & vbTab & "41" & vbTab & "6,5"}, File.ReadAllLines(strTxt))
    End Sub

    <Fact>
    Public Sub EditMenuCutsCopiesPastesAndDeletes()
        Using frm = OpenMain()
            frm.tabPlot.SelectedTab = frm.tpgData
            ' An empty (null) cell is copied as an empty field.
            Fill(frm, {New String() {"1", "2"}, New String() {Nothing, "4"}})
            ' Select takes the rows and columns of two opposite corners, here the 2 x 2 block at
            ' the top left.
            frm.grdData.Select(1, 1, 2, 2)
            frm.miEditCopy.PerformClick()
            frm.grdData.Select(5, 3, 5, 3)
            frm.miEditPaste.PerformClick()
            Assert.Equal("1", frm.grdData.GetData(5, 3))
            Assert.Equal("2", frm.grdData.GetData(5, 4))
            Assert.Equal("4", frm.grdData.GetData(6, 4))
            ' Row 7 is past the pasted 2 x 2 block and stays empty.
            Assert.Equal("", frm.grdData.GetData(7, 3))

            frm.grdData.Select(1, 1, 2, 2)
            frm.miEditCut.PerformClick()
            ' Cut empties the source block yet leaves it on the clipboard for the paste at row 10.
            Assert.Equal("", frm.grdData.GetData(1, 2))
            frm.grdData.Select(10, 1, 10, 1)
            frm.miEditPaste.PerformClick()
            Assert.Equal("1", frm.grdData.GetData(10, 1))
            Assert.Equal("2", frm.grdData.GetData(10, 2))
            Assert.Equal("4", frm.grdData.GetData(11, 2))

            ' One cell copied here fills a selected block; a block copied elsewhere afterwards keeps its shape.
            frm.grdData.Select(10, 1, 10, 1)
            frm.miEditCopy.PerformClick()
            frm.grdData.Select(20, 1, 21, 2)
            frm.miEditPaste.PerformClick()
            ' A single copied cell repeats over the selected 2 x 2 block, so even its far corner,
            ' 21,2, gets 1.
            Assert.Equal("1", frm.grdData.GetData(21, 2))
            Clipboard.SetText("7" & vbTab & "8" & vbCrLf & "9" & vbTab & "10")
            frm.miEditPaste.PerformClick()
            Assert.Equal({"7", "8", "9", "10"}, {frm.grdData.GetData(20, 1), frm.grdData.GetData(20, 2), frm.grdData.GetData(21, 1), frm.grdData.GetData(21, 2)})

            frm.miEditSelectAll.PerformClick()
            frm.miEditDelete.PerformClick()
            Assert.Equal("", frm.grdData.GetData(6, 4))
            Assert.Equal("A", frm.grdData.GetData(0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ColumnsGridOffersTheDataColumnNames()
        Using frm = OpenMain()
            frm.grdData.SetData(0, 2, "Lat")
            frm.tabPlot.SelectedTab = frm.tpgOptions
            frm.grdDataColumns.Focus()
            frm.grdDataColumns.Select(2, 1, 2, 1)
            ' Enter is sent through the protected OnKeyDown by reflection, as the focused grid
            ' would get it from the keyboard, so the grid builds its drop-down list.
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.grdDataColumns, {New KeyEventArgs(Keys.Enter)})
            ' The list is every data header joined by bars, with Lat in place of B, and a bar
            ' after the last one.
            Assert.StartsWith("A|Lat|C|", frm.grdDataColumns.ComboList)
            Assert.EndsWith("|Z|", frm.grdDataColumns.ComboList)
        End Using
    End Sub

    <Fact>
    Public Sub EditLabelsOpensTheHeaderRowAndRereadsIt()
        Using frm = OpenMain()
            frm.tabPlot.SelectedTab = frm.tpgData
            frm.miToolsEditLabels.PerformClick()
            ' Editing labels makes the header row an ordinary editable row and turns plotting off
            ' until editing ends.
            Assert.Equal(0, frm.grdData.Rows.Fixed)
            Assert.False(frm.miPlot.Enabled)
            frm.grdData.SetData(0, 1, "Easting")
            frm.miToolsEditLabels.PerformClick()
            ' The second click ends editing, fixes the header row again and passes the new name on
            ' to the columns grid and the label choices.
            Assert.Equal(1, frm.grdData.Rows.Fixed)
            Assert.True(frm.miPlot.Enabled)
            Assert.Equal("Easting", frm.grdDataColumns.GetData(1, 1))
            Assert.Contains("Easting", frm.cboDataLabels.Items.Cast(Of String))
        End Using
    End Sub
End Class
