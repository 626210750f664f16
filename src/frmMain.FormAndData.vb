Option Strict On
Option Explicit On 

Imports System.ComponentModel
Imports System.IO
Imports C1.Win.C1FlexGrid

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim blnQuit As Boolean = False

        'Set start condition
        m_blnFree = False

        'Set form properties
        Width = 927
        Height = 728

        'Set default tab
        tabPlot.SelectedTab = tpgOptions

        'Set program name
        m_strTitle = "ZalbeTra"
        Text = m_strTitle

        'Get the version
        Dim obVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
        m_strVersion = obVersion.Major & "." & obVersion.Minor & "." & obVersion.Build
        obVersion = Nothing

        'Set start directory
        If Len(CurDir()) > 3 Then m_strStartDir = CurDir() & Path.DirectorySeparatorChar Else m_strStartDir = CurDir()

        'Make a cache if needed
        m_strCache = m_strStartDir & "Cache" & Path.DirectorySeparatorChar
        ' The start directory always ends in the platform's directory separator (a backslash on
        ' Windows): a drive root such as "C:\" (three characters) already has one, and any longer
        ' path gets one added.
        If Directory.Exists(m_strCache) = False Then Directory.CreateDirectory(m_strCache)

        'Set default data
        NewData(10000, 26)

        'Set combobox defaults
        cboAltitudeMode.Items.Add("Clamped to ground")
        cboAltitudeMode.Items.Add("Relative to ground")
        cboAltitudeMode.Items.Add("Absolute")
        cboAltitudeMode.SelectedIndex = 0

        'Set general grid properites
        With grdDataColumns
            .AllowSorting = AllowSortingEnum.None 'Required for saving data
            .Rows.Count = 27 '26 letters + header
            .Cols.Count = 2 'Column 0 has the letter, column 1 has the column
            .Cols(0).Width = 104 'Enough to view the in-cell column selector button
            .Cols(1).Width = .Width - .Cols(0).Width - 24 'Allow for scroll bar
            .SetData(0, 0, "Parameter")
            .SetData(0, 1, "Column")
            Dim intRow As Integer
            For intRow = 1 To .Rows.Count - 1
                ' Row 1 gets "A" (Chr(65)) and row 26 gets "Z" (Chr(90)), matching the letter
                ' headers NewData puts on grdData columns.
                .SetData(intRow, 0, Chr(intRow + 64).ToString)
            Next intRow
        End With

        'Set combobox defaults
        cboPlotType.Items.Add("Post")
        cboPlotType.Items.Add("Contour")
        cboPlotType.Items.Add("Trajectory")
        cboPlotType.Items.Add("Graduated symbol")
        cboPlotType.Items.Add("Raster image")
        cboPlotType.Items.Add("Spider")
        cboPlotType.SelectedIndex = 0
        cboPostIcon.Items.Add("None")
        cboPostIcon.Items.Add("Circle")
        cboPostIcon.Items.Add("Square")
        cboPostIcon.Items.Add("Cross")
        cboPostIcon.SelectedIndex = 1
        cboPostVariation.Items.Add("2D")
        cboPostVariation.Items.Add("3D")
        cboPostVariation.SelectedIndex = 0

        'Set general grid properites
        With grdContourLevels
            .AllowSorting = AllowSortingEnum.None 'Required for saving data
            .Rows.Count = 101 'column header + 100 levels
            .Cols.Count = 3 'Row number, level and color
            .Cols(1).Width = 96
            .Cols(2).Width = 96
            ' Column 0 takes whatever width is left after the two 96 columns and the scroll bar
            ' allowance.
            .Cols(0).Width = .Width - .Cols(1).Width - .Cols(2).Width - 24 'Allow for scroll bar
            .SetData(0, 1, "Level")
            .SetData(0, 2, "Color")
            Dim intRow As Integer
            Dim intCol As Integer

            For intRow = 1 To 100
                .SetData(intRow, 0, intRow.ToString)
                For intCol = 1 To 2
                    .SetData(intRow, intCol, "")
                Next intCol
            Next intRow
        End With

        'Set combobox defaults
        For intCount As Integer = 1 To 100
            cboContourLevels.Items.Add(intCount.ToString)
        Next
        ' Items start at "1", so index 5 selects 6 levels.
        cboContourLevels.SelectedIndex = 5
        cboContourLevelType.Items.Add("Automatic")
        cboContourLevelType.Items.Add("User defined")
        cboContourLevelType.SelectedIndex = 0
        cboContourGridMethod.Items.Add("Inverse distance")
        cboContourGridMethod.SelectedIndex = 0
        cboContourStyle.Items.Add("Filled")
        cboContourStyle.Items.Add("Unfilled")
        cboContourStyle.SelectedIndex = 0
        cboSymbol.Items.Add("Circle")
        cboSymbol.Items.Add("Square")
        cboSymbol.Items.Add("Diamond")
        cboSymbol.SelectedIndex = 0
        cboSymbolVariation.Items.Add("1 variable")
        cboSymbolVariation.Items.Add("2 variable")
        cboSymbolVariation.SelectedIndex = 0
        cboTrajectoryVariation.Items.Add("2D")
        cboTrajectoryVariation.Items.Add("3D")
        cboTrajectoryVariation.SelectedIndex = 0

        'Initialize image file as default
        optImageFile.Checked = True

        'Set combobox defaults
        cboTheme.Items.Add("Photo")
        cboTheme.Items.Add("Topo")
        cboTheme.Items.Add("Urban")
        cboTheme.SelectedIndex = 0
        cboScale.Items.Add("1 meter")
        cboScale.Items.Add("2 meter")
        cboScale.Items.Add("4 meter")
        cboScale.Items.Add("8 meter")
        cboScale.Items.Add("16 meter")
        cboScale.Items.Add("32 meter")
        cboScale.Items.Add("64 meter")
        cboScale.Items.Add("128 meter")
        cboScale.Items.Add("256 meter")
        ' Index 4 is "16 meter".
        cboScale.SelectedIndex = 4

    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Kill throws when no file matches. With no .kml files left, the .vb delete is skipped
        ' too, and the empty Catch hides both cases.
        Try

            'Kill any existing temporary files
            Kill(m_strStartDir & "*.kml")
            Kill(m_strStartDir & "*.vb")
        Catch
        End Try

    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        'Abort if minimized
        If WindowState = FormWindowState.Minimized Then Exit Sub

        'Fit tabPlot to form
        With tabPlot
            .Left = 0
            .Top = 32
            ' The tab fills the client area left between the toolbar and the status bar.
            .Height = Me.ClientSize.Height - tbMain.Height - sbMain.Height - 4 '4 is for the borders
            .Width = Me.ClientSize.Width
        End With

        'Fit fraLine to tab
        fraLine.Width = Me.ClientSize.Width

    End Sub

    Private Sub NewData(ByVal intRows As Integer, ByVal intColumns As Integer)

        'Make new grid style
        Dim myStyle As CellStyle
        myStyle = grdData.Styles.Add("Text")
        myStyle.TextAlign = TextAlignEnum.CenterBottom

        'Apply wait cursor
        CursorWait()

        'Set general grid properites
        With grdData
            .AllowSorting = AllowSortingEnum.None 'Required for saving data
            ' Row 0 and column 0 are headers, so data indexes start at 1 on both axes.
            .Rows.Count = intRows + 1 'Header row plus data rows
            .Cols.Count = intColumns + 1 'Colums representing variables
            .Cols(0).Width = 45 'Enough for 4 numbers
            Dim intRow As Integer
            Dim intCol As Integer

            'Assign column header rows
            For intCol = 1 To intColumns
                .Cols(intCol).Width = 90 'Enough for letter
                .SetCellStyle(0, intCol, myStyle)
                ' Column 1 gets "A". Past 26 columns this runs beyond "Z" into "[" and on.
                .SetData(0, intCol, Chr(intCol + 64).ToString)
            Next intCol

            'Assig row header column
            For intRow = 1 To intRows
                .SetCellStyle(intRow, 0, myStyle)
                .SetData(intRow, 0, intRow.ToString)
                For intCol = 1 To intColumns
                    .SetData(intRow, intCol, "")
                Next intCol
            Next intRow
        End With

        'Update columns of interest
        UpdateDataColumns()

        'Set title
        Text = m_strTitle

        'Apply default cursor
        CursorDefault()

    End Sub

    Private Sub LoadData()

        'Dimension variables
        Dim dlgOpen As OpenFileDialog
        Dim myStyle As CellStyle
        Dim strData(,) As String
        Dim strExtension As String
        Dim strFile As String
        Dim sngSymbolSize As Single
        Dim intColumns As Integer
        Dim intCol As Integer
        Dim intRows As Integer
        Dim intRow As Integer
        Dim i As Integer

        'Initialize objects
        Dim objData As New DataFile

        'Initialize dialog
        dlgOpen = New OpenFileDialog

        'Make a header style (to cell style matches grid)
        myStyle = grdData.Styles.Add("Text")
        myStyle.TextAlign = TextAlignEnum.CenterBottom

        'Initialize dialog
        dlgOpen.Title = "Open"
        dlgOpen.FileName = ""
        dlgOpen.Filter = "All Recognized Types (*.prn;*.txt;*.csv;*.bln;*.dat;*.asc)|*.prn;*.txt;*.csv;*.bln;*.dat;*.asc|" _
            & "Text (Tab delimited) (*.txt)|*.txt|" _
            & "CSV (Comma delimited) (*.csv)|*.csv|" _
            & "Golden Software Blanking (*.bln)|*.bln|" _
            & "All Files (*.*)|*.*"
        dlgOpen.FilterIndex = 1
        dlgOpen.RestoreDirectory = True

        'Show dialog
        If (dlgOpen.ShowDialog <> Windows.Forms.DialogResult.OK) Then Exit Sub

        'Get file selection
        strFile = dlgOpen.FileName
        ' The extension is upper-cased so the Select Case match ignores case.
        strExtension = Path.GetExtension(strFile).ToUpper

        'Apply wait cursor
        CursorWait()

        'Update status bar
        sbpStatus.Text = "Loading " & strFile & "..."
        sbMain.Refresh()

        'Hide grid
        grdData.Visible = False
        ' The grid is repainted hidden before the long load, because the UI thread does not paint
        ' during it.
        Me.Refresh()

        'Open data file
        Select Case strExtension

            ' ".DT1" is not in the recognized filter list, so these files are opened through "All
            ' Files".
            Case ".DT1"
                strData = objData.GetDataFromDted1(strFile, 3)
            Case Else
                strData = objData.GetDataFromText(strFile, strExtension)
        End Select

        'Measure data
        intRows = UBound(strData, 2)
        intColumns = UBound(strData, 1)

        'Abort if error
        If intRows = 0 Then
            MessageBox.Show("Error reading file.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            grdData.Visible = True
            sbpStatus.Text = ""
            CursorDefault()
            Exit Sub
        End If

        'Display data
        NewData(intRows, intColumns)
        ' NewData resets the headers to letters, so file headers are copied only when the first
        ' one is non-empty. Otherwise the letters stay.
        With grdData

            'Assign headers
            If strData(1, 0) <> "" Then
                For intCol = 1 To intColumns
                    .SetData(0, intCol, strData(intCol, 0))
                Next
            End If

            'Load data
            For intRow = 1 To intRows 'First row is the header column
                .SetCellStyle(intRow, 0, myStyle)
                .SetData(intRow, 0, intRow.ToString)
                For intCol = 1 To intColumns
                    .SetData(intRow, intCol, strData(intCol, intRow))
                Next intCol
            Next intRow
        End With

        'Populate other default values
        With objData

            'Set limits from the data extent
            sngSymbolSize = CSng(.DataXMax - .DataXMin + (.DataYMax - .DataYMin) / 2)

            'Update default limits
            txtSymbolSizeMax.Text = CSng(sngSymbolSize * 0.025).ToString
            ' The size base is the X span plus half the Y span, because division binds before
            ' addition. With an X span of 10 and a Y span of 4 the base is 12, giving a max of
            ' 0.3, a min of 0.03 and a search radius of 2.4.
            txtSymbolSizeMin.Text = CSng(sngSymbolSize * 0.0025).ToString
            txtContourSearchRadius.Text = CSng(sngSymbolSize * 0.2).ToString
            txtImageWest.Text = .DataXMin.ToString
            txtImageEast.Text = .DataXMax.ToString
            txtImageSouth.Text = .DataYMin.ToString
            txtImageNorth.Text = .DataYMax.ToString

        End With

        'Update columns of interest
        UpdateDataColumns()

        'Assign data columns to in-cell selector
        For i = 1 To UBound(objData.DataColumns)
            ' DataColumns is read from index 1. Each entry is a grdData column whose header goes
            ' in that grdDataColumns row, so its upper bound must not exceed 26.
            grdDataColumns.SetData(i, 1, grdData.GetData(0, objData.DataColumns(i)))
        Next i

        'Show grid
        grdData.Visible = True

        'Update status bar
        sbpStatus.Text = ""
        sbMain.Refresh()

        'Set title
        Text = m_strTitle & " - " & Path.GetFileName(strFile)

        'Apply default cursor
        CursorDefault()

    End Sub

    Private Sub SaveData()

        'Dimension variables
        Dim fsData As FileStream = Nothing
        Dim swData As StreamWriter = Nothing
        Dim intColumnCount As Integer = 0 'Contains the number of columns of data
        Dim dlgSave As SaveFileDialog
        Dim strFile As String
        Dim strDelimiter As String
        Dim strExtension As String
        Dim i, j, intCol As Integer

        'Initialize dialog
        dlgSave = New SaveFileDialog

        'Force the grid to commit edits by moving active cell
        With grdData
            ' The row always changes (1 to 2, or any row to 1), which ends a pending cell edit so
            ' its value is in the grid before saving.
            If .Row = 1 Then .Row = 2 Else .Row = 1
        End With

        'Initialize dialog
        dlgSave.Title = "Save As"
        dlgSave.DefaultExt = "csv"
        dlgSave.Filter = "Text (Tab delimited) (*.txt)|*.txt|" _
            & "CSV (Comma delimited) (*.csv)|*.csv|" _
            & "Formatted Text (Space delimited) (*.prn)|*.prn|" _
            & "All Files (*.*)|*.*"
        ' Index 2 is CSV, matching DefaultExt.
        dlgSave.FilterIndex = 2

        'Show dialog
        If (dlgSave.ShowDialog <> Windows.Forms.DialogResult.OK) Then Exit Sub

        'Get file selection
        strFile = dlgSave.FileName

        'Get file extension
        strExtension = Path.GetExtension(strFile).ToUpper
        Select Case strExtension

            Case ".TXT"
                strDelimiter = vbTab
            Case ".CSV"
                strDelimiter = ","
            Case ".PRN"
                strDelimiter = " "
            Case Else
                ' Unknown extensions are written space delimited, like .prn.
                strDelimiter = " "
        End Select

        'Apply wait cursor
        CursorWait()

        'Update status bar
        sbpStatus.Text = "Saving " & strFile & "..."
        sbMain.Refresh()

        'Hide grid
        grdData.Visible = False
        Me.Refresh()

        Try

            'Count the columns with stuff in them
            For intCount As Integer = 1 To grdData.Cols.Count - 1
                ' Counting stops at the first column whose row 1 is blank. Columns after that gap
                ' are not saved, even if they hold data.
                If IsNothing(grdData.GetData(1, intCount)) OrElse _
                    grdData.GetData(1, intCount).ToString.Trim = "" Then Exit For
                intColumnCount += 1
            Next intCount

            'Open the data file
            fsData = New FileStream(strFile, FileMode.Create, FileAccess.Write)
            swData = New StreamWriter(fsData)
            Dim strRow As String
            Dim strCol As String

            'Write data
            With grdData

                'Add headers, if needed
                If strDelimiter = "," AndAlso .GetData(0, 1).ToString <> "A" Then
                    ' A header line is written only for CSV, and only when column 1 no longer has
                    ' its default letter "A", that is, when real headers were loaded or typed.
                    strRow = ""
                    For intCol = 1 To intColumnCount
                        If Not IsNothing(.GetData(0, intCol)) Then
                            strCol = .GetData(0, intCol).ToString.Trim
                        Else
                            strCol = ""
                        End If
                        If strCol <> "" Then
                            ' A comma inside a header becomes a space so the header keeps its
                            ' field count.
                            strCol = Replace(strCol, strDelimiter, " ")
                        End If
                        strRow = strRow & strCol & strDelimiter
                    Next intCol
                    ' Each column appends one delimiter, so exactly one trailing character is
                    ' removed.
                    strRow = strRow.Substring(0, strRow.Length - 1) 'Truncate trailing comma
                    swData.WriteLine(strRow)
                End If

                'Add data
                For j = 1 To .Rows.Count - 1
                    ' Only rows with a value in column 1 are written. Blank rows are skipped.
                    If .GetData(j, 1).ToString.Trim <> "" Then
                        strRow = ""
                        For i = 1 To intColumnCount
                            'Handle nulls
                            If Not IsNothing(.GetData(j, i)) Then
                                strCol = .GetData(j, i).ToString.Trim
                            Else
                                strCol = ""
                            End If
                            ' With the space delimiter, embedded spaces are left as they are, so
                            ' such a value is read back as several fields.
                            If strCol <> "" And strDelimiter <> " " Then
                                strCol = Replace(strCol, strDelimiter, " ")
                            End If
                            strRow = strRow & strCol & strDelimiter
                        Next i
                        strRow = strRow.Substring(0, strRow.Length - 1) 'Truncate trailing comma
                        swData.WriteLine(strRow)
                    End If
                Next j
            End With
        Catch ex As Exception

            'Show error
            MessageBox.Show("Error writing file.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally

            'Cleanup
            If Not IsNothing(swData) Then swData.Close()
            ' The writer is closed first so its buffered text is flushed into the file stream
            ' before that stream closes.
            If Not IsNothing(fsData) Then fsData.Close()
        End Try

        'Show grid
        grdData.Visible = True

        'Update status bar
        sbpStatus.Text = ""
        sbMain.Refresh()

        'Set title
        Text = m_strTitle & " - " & Path.GetFileName(strFile)

        'Apply default cursor
        CursorDefault()

    End Sub

    Private Sub UpdateDataColumns()

        'Update data labels combo with column header names
        Dim intMax As Integer = grdData.Cols.Count - 1
        Dim strValue As String
        cboDataLabels.Items.Clear()
        cboDataLabels.Items.Add("Default")

        'Loop through colums
        With grdDataColumns
            For intRow As Integer = 1 To .Rows.Count - 1
                If intRow <= intMax Then
                    ' Row n of grdDataColumns mirrors the header of grdData column n. Rows past
                    ' the grid's last column keep their old value.
                    strValue = grdData.GetData(0, intRow).ToString
                    .SetData(intRow, 1, strValue)
                    ' "Default" takes index 0, so label item n is grdData column n.
                    cboDataLabels.Items.Add(strValue)
                End If
            Next intRow
        End With

        'Set default
        cboDataLabels.SelectedIndex = 0

    End Sub

    Private Sub PlotGoogle()

        'Plot data
        Select Case cboPlotType.SelectedIndex
            ' These indexes follow the order the plot types are added in frmMain_Load. The empty
            ' file name separates this path from ExportKML, which passes the chosen file.
            Case 0 'Post
                PlotGooglePost("")
            Case 1 'Contour
                PlotGoogleContour("")
            Case 2 'Trajectory
                PlotGoogleTrajectory("")
            Case 3 'Graduated symbol
                PlotGoogleSymbol("")
            Case 4 'Raster image
                PlotGoogleImage("")
            Case 5 'Spider
                PlotGoogleSpider("")
        End Select

    End Sub

    Private Sub ExportKML()

        'Dimension variables
        Dim dlgSave As SaveFileDialog
        Dim strFile As String

        'Initialize dialog
        dlgSave = New SaveFileDialog

        'Initialize dialog
        dlgSave.Title = "Save As"
        dlgSave.DefaultExt = "kml"
        dlgSave.Filter = "KML (*.kml)|*.kml|" _
            & "All Files (*.*)|*.*"
        dlgSave.FilterIndex = 1

        'Show dialog
        If dlgSave.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        'Get file selection
        strFile = dlgSave.FileName

        'Plot data
        Select Case cboPlotType.SelectedIndex
            ' Same index order as PlotGoogle. Here the output goes to the file the user picked.
            Case 0 'Post
                PlotGooglePost(strFile)
            Case 1 'Contour
                PlotGoogleContour(strFile)
            Case 2 'Trajectory
                PlotGoogleTrajectory(strFile)
            Case 3 'Graduated symbol
                PlotGoogleSymbol(strFile)
            Case 4 'Raster image
                PlotGoogleImage(strFile)
            Case 5 'Spider
                PlotGoogleSpider(strFile)
        End Select

    End Sub

#Region "Windows Form Designer generated code "

#End Region

End Class
