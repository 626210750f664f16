' Shows, hides and enables panels, menu items and grid rows so that only the inputs for the chosen
' plot type and options are offered. PlotType is the central handler: four combo boxes route
' through it, and it hides every type-specific panel before showing one set, then relabels and
' trims the rows of grdDataColumns. Two C1FlexGrid grids are driven through edit events:
' grdContourLevels gets a color-picker button in column 2, and grdDataColumns gets a dropdown of
' grdData's header names in column 1.
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	'-- MISCELLANEOUS EVENT HANDLERS

	Private Sub tabPlot_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabPlot.SelectedIndexChanged
		' Options cannot be shown while label editing is on, so the selection goes back to the
		' data tab and the handler returns before any menu state changes. Setting SelectedTab
		' raises this handler again for the data tab, which takes the Else branch.
		If tabPlot.SelectedTab Is tpgOptions Then
			If miToolsEditLabels.Checked Then
				tabPlot.SelectedTab = tpgData
				MessageBox.Show("Options view not available while editing column labels.", Me.m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			End If

			' Editing and data tools are disabled together with their toolbar buttons while
			' Options is showing; Select All has no toolbar button in this set.
			miEditCut.Enabled = False
			miEditCopy.Enabled = False
			miEditPaste.Enabled = False
			miEditDelete.Enabled = False
			miEditSelectAll.Enabled = False
			miToolsTransformData.Enabled = False
			miToolsEditLabels.Enabled = False

			tbbEditCut.Enabled = False
			tbbEditCopy.Enabled = False
			tbbEditPaste.Enabled = False
			tbbEditDelete.Enabled = False
			tbbToolsTransformData.Enabled = False
			tbbToolsEditLabels.Enabled = False
		Else
			miEditCut.Enabled = True
			miEditCopy.Enabled = True
			miEditPaste.Enabled = True
			miEditDelete.Enabled = True
			miEditSelectAll.Enabled = True
			miToolsTransformData.Enabled = True
			miToolsEditLabels.Enabled = True

			tbbEditCut.Enabled = True
			tbbEditCopy.Enabled = True
			tbbEditPaste.Enabled = True
			tbbEditDelete.Enabled = True
			tbbToolsTransformData.Enabled = True
			tbbToolsEditLabels.Enabled = True

			grdData.Focus()
		End If
	End Sub

	Private Sub cboContourLevelType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboContourLevelType.SelectedIndexChanged
		' Both panels are hidden first, so an index other than 0 or 1, such as -1 when nothing is
		' selected, leaves neither shown.
		pnlContourLevelsAuto.Visible = False
		pnlContourLevelsUser.Visible = False

		Select Case cboContourLevelType.SelectedIndex
			Case 0
				pnlContourLevelsAuto.Visible = True
			Case 1
				pnlContourLevelsUser.Visible = True
		End Select
	End Sub

	Private Sub cboAltitudeMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAltitudeMode.SelectedIndexChanged
		' The height panel starts hidden, so index 0 (clamped to ground) needs no action; the
		' other two modes show it and differ only in its label.
		pnlHeight.Visible = False

		Select Case cboAltitudeMode.SelectedIndex
			Case 0 'Clamped to ground
			Case 1 'Relative to ground
				pnlHeight.Visible = True
				lblHeight.Text = "Height AGL"
			Case 2 'Absolute
				pnlHeight.Visible = True
				lblHeight.Text = "Elevation"
		End Select
	End Sub

	''' <summary>
	''' Shared by the plot type combo and the three variation combos, so changing a variation
	''' rebuilds the whole layout. Every type-specific panel is reset first, then the branch for
	''' cboPlotType.SelectedIndex shows its own set.
	''' </summary>
	Private Sub PlotType(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPlotType.SelectedIndexChanged, cboPostVariation.SelectedIndexChanged, cboSymbolVariation.SelectedIndexChanged, cboTrajectoryVariation.SelectedIndexChanged

		pnlContour.Visible = False
		pnlPost.Visible = False
		pnlSymbol.Visible = False
		pnlSymbolColorMax.Visible = False
		pnlTrajectory.Visible = False
		lblVariation.Visible = False
		cboPostVariation.Visible = False
		cboSymbolVariation.Visible = False
		cboTrajectoryVariation.Visible = False
		fraTransform.Enabled = True
		fraImage.Visible = False
		fraImageParameters.Visible = False
		fraImagePreview.Visible = False

		Me.pnlSpider.Visible = False
		Me.pnlDataLabels.Visible = False

		' The height inputs default to visible and are hidden again only for the post plot's
		' second variation.
		lblHeight.Visible = True
		txtHeight.Visible = True
		lblHeightUnits.Visible = True

		Select Case cboPlotType.SelectedIndex
			Case 0 'Post
				pnlPost.Visible = True
				pnlDataLabels.Visible = True
				lblVariation.Visible = True
				cboPostVariation.Visible = True
				' Variation 1 labels the third data column Elevation (see below), so a clamped
				' altitude mode (0) is switched to absolute (2); that assignment raises
				' cboAltitudeMode_SelectedIndexChanged, which shows pnlHeight, and the height text
				' box and labels are then hidden.
				If cboPostVariation.SelectedIndex = 1 Then
					If cboAltitudeMode.SelectedIndex = 0 Then cboAltitudeMode.SelectedIndex = 2
					lblHeight.Visible = False
					txtHeight.Visible = False
					lblHeightUnits.Visible = False
				End If
				Me.UpdateText()
			Case 1 'Contour
				pnlContour.Visible = True
				Me.UpdateText()
			Case 2 'Trajectory
				pnlTrajectory.Visible = True
				picPreview.BackgroundImage = Nothing
				lblVariation.Visible = True
				cboTrajectoryVariation.Visible = True
				' Trajectory variation 0 is the one with only longitude and latitude rows below,
				' and transforms are disabled for it.
				If cboTrajectoryVariation.SelectedIndex = 0 Then fraTransform.Enabled = False
				Me.UpdateText()
			Case 3 'Symbol
				pnlSymbol.Visible = True
				pnlDataLabels.Visible = True
				lblVariation.Visible = True
				cboSymbolVariation.Visible = True
				' Variation 0 uses a single color; any other variation shows a second swatch and
				' relabels the first as the minimum.
				If cboSymbolVariation.SelectedIndex = 0 Then
					lblSymbolColorMin.Text = "Color"
				Else
					pnlSymbolColorMax.Visible = True
					lblSymbolColorMin.Text = "Minimum color"
				End If
				Me.UpdateText()
			Case 4 'Image
				fraExample.Visible = False
				fraImage.Visible = True
				fraImageParameters.Visible = True
				fraImagePreview.BringToFront()
				fraImagePreview.Visible = True
				Me.UpdateText()
			Case 5 'Spider Diagram
				pnlSpider.Visible = True
				pnlDataLabels.Visible = True
				Me.UpdateText()

		End Select

		'Enable and disable the appropriate columns of the "Data" tab.
		Dim i, l As Integer
		' Each row from 1 down holds a data role with its label in column 0; l is how many of
		' those rows the chosen plot type uses. The Image case (4) sets no l, so it stays 0 and
		' every row is hidden. Example: symbol variation 1 gives l = 4, so rows 1 to 4 show and
		' the rest are hidden.
		With grdDataColumns
			Select Case cboPlotType.SelectedIndex

				Case 0
					l = 3

					.SetData(1, 0, "Longitude")
					.SetData(2, 0, "Latitude")
					If cboPostVariation.SelectedIndex = 0 Then
						.SetData(3, 0, "Variable")
					Else
						.SetData(3, 0, "Elevation")
					End If


				Case 1
					l = 3

					.SetData(1, 0, "Longitude")
					.SetData(2, 0, "Latitude")
					.SetData(3, 0, "Variable")


				Case 2
					If cboTrajectoryVariation.SelectedIndex = 0 Then
						l = 2

						.SetData(1, 0, "Longitude")
						.SetData(2, 0, "Latitude")

					Else
						l = 3

						.SetData(1, 0, "Longitude")
						.SetData(2, 0, "Latitude")
						.SetData(3, 0, "Elevation")
					End If


				Case 3
					If cboSymbolVariation.SelectedIndex = 0 Then
						l = 3

						.SetData(1, 0, "Longitude")
						.SetData(2, 0, "Latitude")
						.SetData(3, 0, "Variable")

					Else
						l = 4

						.SetData(1, 0, "Longitude")
						.SetData(2, 0, "Latitude")
						.SetData(3, 0, "Variable 1")
						.SetData(4, 0, "Variable 2")
					End If

				Case 5

					l = 3

					.SetData(1, 0, "Longitude")
					.SetData(2, 0, "Latitude")
					.SetData(3, 0, "Variable")

			End Select

			For i = 1 To .Rows.Count - 1
				If i <= l Then
					.Rows(i).Visible = True
				Else
					.Rows(i).Visible = False
				End If
			Next
		End With
	End Sub


	'-- CONTOUR LEVELS EVENT HANDLERS

	Private Sub cmdContourColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSymbolColorMin.Click, btnSymbolColorMax.Click, btnContourColorMax.Click, btnContourColorMin.Click, btnTrajectoryColor.Click
		' One handler serves five color buttons; sender decides which swatch text box takes the
		' chosen color as its BackColor, and Cancel leaves all of them unchanged.
		Dim c As New ColorDialog

		If c.ShowDialog = Windows.Forms.DialogResult.OK Then
			If sender.Equals(btnContourColorMin) Then
				txtContourColorMin.BackColor = c.Color
			ElseIf sender.Equals(btnContourColorMax) Then
				txtContourColorMax.BackColor = c.Color
			ElseIf sender.Equals(btnSymbolColorMin) Then
				txtSymbolColorMin.BackColor = c.Color
			ElseIf sender.Equals(btnSymbolColorMax) Then
				txtSymbolColorMax.BackColor = c.Color
			ElseIf sender.Equals(btnTrajectoryColor) Then
				txtTrajectoryColor.BackColor = c.Color
			End If
		End If
	End Sub

	Private Sub cboContourLevels_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboContourLevels.SelectedIndexChanged
		Dim i, l As Integer
		' The combo index is zero-based, so index n shows level rows 1 to n + 1; e.g. index 4
		' shows rows 1 to 5. With no selection (-1) l is 0 and every level row is hidden; header
		' row 0 is never touched.
		l = cboContourLevels.SelectedIndex + 1

		With grdContourLevels
			For i = 1 To .Rows.Count - 1
				If i <= l Then
					.Rows(i).Visible = True
				Else
					.Rows(i).Visible = False
				End If
			Next
		End With
	End Sub

	Private Sub grdContourLevels_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdContourLevels.BeforeEdit
		With grdContourLevels
			' A ComboList of "..." gives the cell an ellipsis button that raises CellButtonClick;
			' clearing it leaves other columns with plain text editing.
			Select Case e.Col
				Case 2
					.ComboList = "..."
				Case Else
					.ComboList = ""
			End Select
		End With
	End Sub

	Private Sub grdContourLevels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdContourLevels.Click
		Select Case grdContourLevels.Col
			Case 2
				' Sending Enter starts editing the clicked color cell, so a single click brings up
				' its ellipsis button.
				System.Windows.Forms.SendKeys.Send("{ENTER}")
		End Select
	End Sub

	Private Sub grdContourLevels_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdContourLevels.CellButtonClick
		'Open a color picker when the user clicks a color selection button.
		With grdContourLevels
			Select Case e.Col
				Case 2
					Dim c As New ColorDialog
					Dim s As C1.Win.C1FlexGrid.CellStyle

					If c.ShowDialog = Windows.Forms.DialogResult.OK Then
						' Each row gets its own named style, so coloring one level does not
						' recolor others. ForeColor matches BackColor so any text in the cell
						' disappears behind the swatch.
						s = .Styles.Add("ContourColor-" & .Row.ToString)
						s.BackColor = c.Color
						s.ForeColor = s.BackColor
						s.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Inset

						.SetCellStyle(.Row, .Col, s)
						.Col = 1
					End If
			End Select
		End With
	End Sub


	'-- DATA COLUMN EVENTS

	Private Sub grdDataColumns_Click(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdDataColumns.BeforeEdit
		' Despite its name this handles BeforeEdit. The list is rebuilt from grdData's header row
		' on every edit, so added or renamed columns show at once; e.g. headers X and Y give
		' "X|Y|", which ComboList shows as a dropdown. sCols starts as Nothing, which & treats as
		' an empty string.
		Dim i As Integer
		Dim sCols As String

		'Get a list of column names.
		For i = 1 To grdData.Cols.Count - 1
			sCols = sCols & grdData.GetData(0, i).ToString & "|"
		Next i

		'Install the list next time the data grid is edited. The user can then click on a column name in the dropdown list.
		With grdDataColumns
			Select Case e.Col
				Case 1
					.ComboList = sCols
				Case Else
					.ComboList = ""
			End Select
		End With
	End Sub


	'--DATA FILTERING EVENT HANDLERS
	Private Sub chkDataIgnore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataIgnore.CheckedChanged
		' The ignore-value text box is shown only while its check box is ticked; hiding it does
		' not clear its text.
		If chkDataIgnore.Checked Then
			txtDataIgnore.Visible = True
		Else
			txtDataIgnore.Visible = False
		End If
	End Sub


	'--EQUATION TRANSFORMATION EVENT HANDLERS
	Private Sub chkEquation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEquation.CheckedChanged
		If chkEquation.Checked Then
			txtEquation.Visible = True
			lblEquation.Visible = True
		Else
			txtEquation.Visible = False
			lblEquation.Visible = False
		End If
	End Sub

	'--CONTOUR LEVELS EVENT HANDLERS

	Private Sub btnLoadLevels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadLevels.Click
		LoadLevels()
	End Sub

	Private Sub btnSaveLevels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveLevels.Click
		SaveLevels()
	End Sub


	'--IMAGE EVENT HANDLERS
	Private Sub btnImageDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImageDownload.Click
		DownloadImage()
	End Sub

	Private Sub optImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImageTerraServer.CheckedChanged, optImageFile.CheckedChanged
		' Both option buttons share this handler, which runs for the button being cleared as well
		' as the one being set; both panels are hidden and then exactly one is shown.
		pnlImageFile.Visible = False
		pnlImageTerraServer.Visible = False

		If optImageFile.Checked Then
			pnlImageFile.Visible = True
		Else
			pnlImageTerraServer.Visible = True
		End If

	End Sub

	Private Sub btnImageLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImageLoad.Click
		Dim dlg As New OpenFileDialog

		'Show open file dialog, and change control focus.
		With dlg
			.Title = "Open"
			.FileName = ""
			' Filter holds description and pattern pairs separated by "|", and FilterIndex 1
			' preselects the first pair, all picture files.
			.Filter = "All Picture Files (*.bmp;*.jpg;*.jpeg;*.tif)|*.bmp;*.jpg;*.jpeg;*.tif|Bitmap Files (*.bmp)|*.bmp|JPEG File Interchange Format (*.jpg;*.jpeg)|*.jpg;*.jpeg|Tag Image File Format (*.tif)|*.tif|All Files (*.*)|*.*"
			.FilterIndex = 1
			.RestoreDirectory = True

			' Cancel leaves the path text box and the current image unchanged.
			If .ShowDialog = Windows.Forms.DialogResult.OK Then
				Dim strFName As String

				'Get full file path.
				strFName = .FileName

				'Load the image file.
				txtImageFile.Text = strFName
				' Bitmap.FromFile keeps the file open while the image is in use, so the previous
				' image is released first.
				If Not IsNothing(picImage.Image) Then picImage.Image.Dispose()
				picImage.Image = Bitmap.FromFile(strFName)
			End If
		End With
	End Sub
End Class
