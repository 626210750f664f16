' Builds KML documents from the form's inputs and either opens them in Google Earth through
' LaunchGE or saves them to a given path. It also draws a colour-key bitmap for legends.
' PlotGoogleImage turns an image file and four edge coordinates into one ground overlay.
' PlotGoogleSpider reads longitude, latitude and optional Z columns from grdData, with the column
' names taken from grdDataColumns, and draws one line from a fixed origin to each accepted point;
' GetDataColumn and GetLabelColumn map header text to grdData column indices for it. Both plot
' methods are refused while m_blnFree is True, show a busy cursor and status text while they work,
' and report any exception in a message box instead of raising it.
Imports System.Data
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Microsoft.Win32
Imports EARTHLib
Imports System.Math

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Private Variables "

    '==================
    '= Private Variables
    '==================

#End Region

#Region " User Interface Elements "

    '=================================
    '= User Interface Elements
    '=================================

#End Region

#Region " Code Required by the Google Earth KML Import Tool "

    '==============================================
    'Name: PlotGoogleImage
    'Date Created: 01/30/2007
    'Purpose: Write a TerraServer image overlay 
    '         to Google Earth
    'Date Modified: 07/30/07
    '==============================================
    Private Sub PlotGoogleImage(Optional ByVal strKmlFile As String = "")
        ' When m_blnFree is set the method stops here, before anything is validated, written or
        ' launched.
        If m_blnFree = True Then
            MessageBox.Show("Raster images are not enabled in the free version.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Dim newDoc As New XmlDocument
            Dim objKmlNode, objFolderNode, objOverlayNode, objIconNode, objBoxNode As XmlNode
            Dim strOpacity As String
            Dim strTitle As String
            Dim strImage As String
            Dim strMessage As String

            strTitle = txtTitle.Text.Trim
            If (strTitle = "") Then
                strTitle = "TerraServer Image"
            End If

            ' Each check appends its own line to strMessage instead of stopping, so the user sees
            ' every bad field in one box; any message aborts before the cursor or status bar
            ' changes.
            strImage = txtImageFile.Text
            If (File.Exists(strImage) = False) Then
                strMessage &= "Invalid image file." & vbCrLf
            End If
            If (IsNumeric(txtImageWest.Text) = False) Then
                strMessage &= "Invalid west longitude." & vbCrLf
            End If
            If (IsNumeric(txtImageEast.Text) = False) Then
                strMessage &= "Invalid east longitude." & vbCrLf
            End If
            If (IsNumeric(txtImageSouth.Text) = False) Then
                strMessage &= "Invalid south latitude." & vbCrLf
            End If
            If (IsNumeric(txtImageNorth.Text) = False) Then
                strMessage &= "Invalid north latitude." & vbCrLf
            End If
            If (strMessage <> "") Then
                MessageBox.Show(strMessage, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' KML colours are written as aabbggrr hex, so this byte becomes the alpha in front of
            ' white ("ffffff"), which leaves the image's own colours untinted. The percentage maps
            ' onto 0–255: 100 gives 255 ("FF"), 50 gives 127 ("7F") and 0 gives 0.
            strOpacity = Hex(CByte(Math.Max((nudImageOpacity.Value / 100) * 256 - 1, 0)))
            ' Hex drops leading zeros, so alpha values below 16 are padded to keep the colour
            ' eight digits long; e.g. 5% gives 0.05 × 256 − 1 = 11.8, rounded to 12, then "C",
            ' then "0C".
            If (strOpacity.Length() < 2) Then strOpacity = "0" + strOpacity

            ' The wait cursor and status text set here are reset both on success and in the Catch
            ' block, so every exit after this point restores them.
            Call CursorWait()
            sbpStatus.Text = "Plotting image to Google Earth..."
            sbMain.Refresh()

            ' The result is one kml root holding one Folder, which holds one GroundOverlay with
            ' its Icon and LatLonBox; CreateNode and CreateElement append each child under the
            ' node they are given.
            objKmlNode = newDoc.CreateNode(XmlNodeType.Element, "kml", Nothing)
            newDoc.AppendChild(objKmlNode)
            CreateAttribute(newDoc, objKmlNode, "xmlns", "http://earth.google.com/kml/2.0")

            objFolderNode = CreateNode(newDoc, objKmlNode, "Folder")
            CreateElement(newDoc, objFolderNode, "name", strTitle)
            CreateElement(newDoc, objFolderNode, "visibility", "1")
            CreateElement(newDoc, objFolderNode, "open", "0")

            objOverlayNode = CreateNode(newDoc, objFolderNode, "GroundOverlay")
            CreateElement(newDoc, objOverlayNode, "name", "Image")
            CreateElement(newDoc, objOverlayNode, "visibility", "1")
            CreateElement(newDoc, objOverlayNode, "drawOrder", "0")
            CreateElement(newDoc, objOverlayNode, "color", strOpacity & "ffffff")

            objIconNode = CreateNode(newDoc, objOverlayNode, "Icon")
            ' The image path is written as the link exactly as it was typed into txtImageFile.
            CreateElement(newDoc, objIconNode, "href", strImage)
            objBoxNode = CreateNode(newDoc, objOverlayNode, "LatLonBox")
            ' The control value is negated before writing, because KML measures LatLonBox rotation
            ' anticlockwise. KML numbers take a point as the decimal separator.
            CreateElement(newDoc, objBoxNode, "rotation", (-nudImageRotation.Value).ToString(CultureInfo.InvariantCulture))
            ' CDbl reads the edge text in the current culture, the same way IsNumeric accepted it
            ' above, and the value is then written back out in invariant form.
            CreateElement(newDoc, objBoxNode, "west", CDbl(txtImageWest.Text).ToString(CultureInfo.InvariantCulture))
            CreateElement(newDoc, objBoxNode, "east", CDbl(txtImageEast.Text).ToString(CultureInfo.InvariantCulture))
            CreateElement(newDoc, objBoxNode, "south", CDbl(txtImageSouth.Text).ToString(CultureInfo.InvariantCulture))
            CreateElement(newDoc, objBoxNode, "north", CDbl(txtImageNorth.Text).ToString(CultureInfo.InvariantCulture))

            ' An empty path, the default, opens the plot in Google Earth through LaunchGE; any
            ' other value is taken as a file path and the KML is saved there instead.
            If (strKmlFile = "") Then
                Call LaunchGE(newDoc)
            Else
                newDoc.Save(strKmlFile)
            End If

            sbpStatus.Text = ""
            sbMain.Refresh()
            Call CursorDefault()
        Catch ex As Exception
            sbpStatus.Text = ""
            Call CursorDefault()
            MessageBox.Show("Error creating plot." & vbCrLf & vbCrLf & ex.Message, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    '==============================================
    'Name: PlotGoogleSpider
    'Date Created: 01/30/2007
    'Purpose: Write a spider plot to Google Earth
    'Date Modified: 01/22/2010
    '==============================================
    Private Sub PlotGoogleSpider(Optional ByVal strKmlFile As String = "")
        If m_blnFree = True Then
            MessageBox.Show("Spider plots are not enabled in the free version.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Dim intLonColumn As Integer
            Dim intLatColumn As Integer
            Dim intZColumn As Integer
            Dim intLabelColumn As Integer
            Dim intCount As Integer = 0
            Dim sngMinZ As Single = 0
            Dim dblMinZ As Double
            Dim dblMaxZ As Double
            Dim dblMinLon As Double
            Dim dblMaxLon As Double
            Dim dblMinLat As Double
            Dim dblMaxLat As Double
            Dim j As Integer
            Dim sngLon As Single
            Dim sngLat As Single
            Dim sngWidth As Single
            Dim sngHeight As Single
            Dim sngZoom As Single
            Dim strLineColor As String
            Dim intLineWidth As Integer
            Dim blnDataZ As Boolean = False
            Dim newDoc As New XmlDocument
            Dim objKmlNode, objFolderNode, objLookAtNode As XmlNode
            Dim objPlacemarkNode, objLineNode, objStyleNode, objLineStyleNode, objPolyStyleNode As XmlNode
            Dim strLabels() As String
            Dim dblZ(,) As Double
            Dim strCoordString As String
            Dim strZ As String
            Dim strKmlName As String
            Dim strKmlEquationZ As String
            Dim strEquation As String
            Dim mcEquation As New mcCalc
            Dim dblLon1 As Double
            Dim dblLon2 As Double
            Dim dblLat1 As Double
            Dim dblLat2 As Double
            Dim dblZ1 As Double
            Dim dblZ2 As Double
            Dim dblDistance As Double
            Dim strLon As String
            Dim strLat As String
            Dim strZValue As String
            Dim strMessage As String

            strKmlName = txtTitle.Text.Trim
            If (strKmlName = "") Then
                strKmlName = "Spider Map"
            End If

            ' Both the Text and the Value of nudSpiderWidth are checked, so typed text that is not
            ' a number is caught, and widths below 1 are refused.
            If (IsNumeric(nudSpiderWidth.Text) = True) Then
                If (nudSpiderWidth.Value < 1) Then
                    strMessage &= "Line width must be > 0." & vbCrLf
                End If
            Else
                strMessage &= "Invalid line width." & vbCrLf
            End If
            If (IsNumeric(txtSpiderLon.Text) = False) Then
                strMessage &= "Invalid origin longitude." & vbCrLf
            End If
            If (IsNumeric(txtSpiderLat.Text) = False) Then
                strMessage &= "Invalid origin latitude." & vbCrLf
            End If
            If (strMessage <> "") Then
                MessageBox.Show(strMessage, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Call CursorWait()
            sbpStatus.Text = "Reading data..."
            sbMain.Refresh()

            ' The threshold text is converted without a numeric check, so non-numeric text throws
            ' and the Catch block reports it as a plot error.
            If (chkDataIgnore.Checked = True) Then
                sngMinZ = CSng(txtDataIgnore.Text)
            End If

            ' Upper-casing the equation means an "x" typed in either case is replaced by the row's
            ' Z value further down.
            If (chkEquation.Checked = True) Then
                strKmlEquationZ = txtEquation.Text.Trim.ToUpper
            End If

            With grdDataColumns
                ' Column 1 of grdDataColumns holds the grdData header text chosen for longitude
                ' (row 1), latitude (row 2) and Z (row 3).
                intLonColumn = GetDataColumn(.GetData(1, 1).ToString)
                intLatColumn = GetDataColumn(.GetData(2, 1).ToString)
                ' Z is read when row 3 names a data column and the threshold, the equation or the
                ' default (Z value) labels use it, so a plot labelled from a text column still runs.
                blnDataZ = (GetDataColumn(.GetData(3, 1).ToString) < grdData.Cols.Count) And (chkDataIgnore.Checked Or chkEquation.Checked Or cboDataLabels.SelectedIndex = 0)
                If (blnDataZ = True) Then
                    intZColumn = GetDataColumn(.GetData(3, 1).ToString)
                End If
                ' A label column of 0 means the first combo entry is selected, and labels are then
                ' built from Z.
                intLabelColumn = GetLabelColumn(cboDataLabels.Text)
            End With

            With grdData
                ' Both arrays are sized for every grid row and filled from index 1, leaving index
                ' 0 unused. In dblZ, row 1 holds longitude, row 2 latitude and row 3 Z, and the
                ' second index counts accepted points, not grid rows.
                ReDim dblZ(3, .Rows.Count - 1)
                ReDim strLabels(.Rows.Count - 1)
                ' Grid row 0 holds the headers, so data starts at row 1. Empty cells become "",
                ' which IsNumeric rejects.
                For j = 1 To .Rows.Count - 1
                    If (IsNothing(.GetData(j, intLonColumn)) = False) Then
                        strLon = .GetData(j, intLonColumn).ToString.Trim
                    Else
                        strLon = ""
                    End If
                    If (IsNothing(.GetData(j, intLatColumn)) = False) Then
                        strLat = .GetData(j, intLatColumn).ToString.Trim
                    Else
                        strLat = ""
                    End If
                    If (blnDataZ = True) Then
                        If (IsNothing(.GetData(j, intZColumn)) = False) Then
                            strZValue = .GetData(j, intZColumn).ToString.Trim
                        Else
                            strZValue = ""
                        End If
                    End If
                    ' A row is used only when its longitude and latitude are numeric, and its Z
                    ' too when a Z column is in use; other rows are skipped silently and take no
                    ' index.
                    If ((blnDataZ = False And IsNumeric(strLon) = True And IsNumeric(strLat) = True) Or (blnDataZ = True And IsNumeric(strLon) = True And IsNumeric(strLat) = True And IsNumeric(strZValue) = True)) Then
                        dblLon1 = CDbl(strLon)
                        dblLat1 = CDbl(strLat)
                        If (blnDataZ = True) Then
                            dblZ1 = CDbl(strZValue)
                        End If
                        If (chkEquation.Checked = True) Then
                            ' Z is wrapped in parentheses before substitution so a negative value
                            ' keeps its sign; e.g. "X*2+1" with Z = −3 becomes "(-3)*2+1". The
                            ' result replaces Z for the threshold, the label and the plotted
                            ' altitude.
                            strEquation = strKmlEquationZ.Replace("X", "(" & dblZ1.ToString & ")")
                            dblZ1 = mcEquation.evaluate(strEquation)
                        End If
                        ' With the threshold on and Z present, a point is kept only when its Z,
                        ' after any equation, is strictly greater than the threshold; e.g. with a
                        ' threshold of 10, Z = 10 is dropped and Z = 10.01 is kept. Without Z the
                        ' threshold is ignored.
                        If (chkDataIgnore.Checked = False Or (chkDataIgnore.Checked = True And blnDataZ = False) Or (chkDataIgnore.Checked = True And blnDataZ = True And dblZ1 > sngMinZ)) Then
                            intCount = intCount + 1
                            dblZ(1, intCount) = dblLon1
                            dblZ(2, intCount) = dblLat1
                            If (blnDataZ = True) Then
                                dblZ(3, intCount) = dblZ1
                            End If
                            If (intLabelColumn = 0) Then
                                ' Z labels use two-decimal scientific notation, so 1234.5 shows as
                                ' "1.23E+03". Convert.ToString in the other branch turns an empty
                                ' label cell into "".
                                strLabels(intCount) = dblZ1.ToString("0.00E+00")
                            Else
                                strLabels(intCount) = Convert.ToString(.GetData(j, intLabelColumn)).Trim
                            End If
                            ' The first accepted point seeds the bounds so they do not start from
                            ' zero; later points only widen them. The extent sets the camera's
                            ' centre and range after the loop.
                            If (intCount = 1) Then
                                dblMinLon = dblLon1
                                dblMaxLon = dblLon1
                                dblMinLat = dblLat1
                                dblMaxLat = dblLat1
                                If (blnDataZ = True) Then
                                    dblMinZ = dblZ1
                                    dblMaxZ = dblZ1
                                End If
                            Else
                                dblMinLon = Min(dblMinLon, dblLon1)
                                dblMaxLon = Max(dblMaxLon, dblLon1)
                                dblMinLat = Min(dblMinLat, dblLat1)
                                dblMaxLat = Max(dblMaxLat, dblLat1)
                                If (blnDataZ = True) Then
                                    dblMinZ = Min(dblMinZ, dblZ1)
                                    dblMaxZ = Max(dblMaxZ, dblZ1)
                                End If
                            End If
                        End If
                    End If
                Next j
            End With
            ' The second dimension is cut back to the number of accepted points; ReDim Preserve
            ' can change only the last dimension of an array.
            ReDim Preserve dblZ(3, intCount)

            ' If no row passed, the method returns before any KML is built, with the grid shown so
            ' the user can check the data.
            If (intCount = 0) Then
                grdData.Visible = True
                Call CursorDefault()
                MessageBox.Show("No data to plot.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' The camera is centred on the middle of the points' bounding box, not on the origin.
            sngLon = (dblMinLon + dblMaxLon) / 2
            sngLat = (dblMinLat + dblMaxLat) / 2
            sngWidth = dblMaxLon - dblMinLon
            sngHeight = dblMaxLat - dblMinLat
            ' The larger span in degrees is multiplied by 111194.9, by the cosine of the centre
            ' latitude and by 1.5; e.g. a 2° span centred at 60° gives 0.5 × 111194.9 × 2 × 1.5 ≈
            ' 166,792. A single point has no span and gives a range of 0.
            sngZoom = Cos(sngLat * PI / 180) * 111194.9 * (Max(sngWidth, sngHeight)) * 1.5

            ' The colour comes from the swatch's back colour, with opacity passed as a 0–1
            ' fraction; the same string styles both the line and the fill.
            strLineColor = HexColor(txtSpiderColor.BackColor, nudOpacity.Value / 100)

            intLineWidth = nudSpiderWidth.Value

            ' The origin is the shared start of every line and the reference point for each
            ' placemark's distance.
            dblLon2 = CDbl(txtSpiderLon.Text)
            dblLat2 = CDbl(txtSpiderLat.Text)

            'Determine Z value parameter
            If (cboAltitudeMode.SelectedIndex = 0) Then
                strZ = "0"
            Else
                strZ = txtHeight.Text.Trim
            End If

            sbpStatus.Text = "Plotting results to Google Earth..."
            sbMain.Refresh()

            objKmlNode = newDoc.CreateNode(XmlNodeType.Element, "kml", Nothing)
            newDoc.AppendChild(objKmlNode)
            CreateAttribute(newDoc, objKmlNode, "xmlns", "http://earth.google.com/kml/2.0")

            objFolderNode = CreateNode(newDoc, objKmlNode, "Folder")
            CreateElement(newDoc, objFolderNode, "name", strKmlName)
            CreateElement(newDoc, objFolderNode, "visibility", "1")
            CreateElement(newDoc, objFolderNode, "open", "0")

            ' Each accepted point becomes its own Placemark, with a style, a description and a
            ' two-point LineString, all inside the one Folder.
            For j = 1 To intCount
                dblLon1 = dblZ(1, j)
                dblLat1 = dblZ(2, j)
                If (blnDataZ = True) Then
                    dblZ1 = dblZ(3, j)
                End If

                'Calculate distance between points
                dblDistance = GetLonLatDistance(dblLon2, dblLat2, dblLon1, dblLat1)

                objPlacemarkNode = CreateNode(newDoc, objFolderNode, "Placemark")
                CreateElement(newDoc, objPlacemarkNode, "name", strLabels(j))
                ' The description is HTML with <br> breaks. It gives the point's coordinates to
                ' four decimals and its distance from the origin, divided by 1000, as km to three
                ' decimals.
                CreateElement(newDoc, objPlacemarkNode, "description", "Longitude = " & dblLon1.ToString("###0.0000") & "<br>Latitude = " & dblLat1.ToString("###0.0000") & "<br>Distance = " & (dblDistance / 1000).ToString("##,##0.000") & " km")
                CreateElement(newDoc, objPlacemarkNode, "visibility", "1")

                objStyleNode = CreateNode(newDoc, objPlacemarkNode, "Style")
                objLineStyleNode = CreateNode(newDoc, objStyleNode, "LineStyle")
                CreateElement(newDoc, objLineStyleNode, "color", strLineColor)
                CreateElement(newDoc, objLineStyleNode, "width", intLineWidth.ToString)
                objPolyStyleNode = CreateNode(newDoc, objStyleNode, "PolyStyle")
                CreateElement(newDoc, objPolyStyleNode, "color", strLineColor)
                CreateElement(newDoc, objPolyStyleNode, "fill", "1")

                ' With a Z column, Z becomes the altitude at the data end. dblZ2 is never
                ' assigned, so the origin end stays at 0.
                If (blnDataZ) Then
                    strCoordString = dblLon2.ToString(CultureInfo.InvariantCulture) & "," & dblLat2.ToString(CultureInfo.InvariantCulture) & "," & dblZ2.ToString(CultureInfo.InvariantCulture) & " " & dblLon1.ToString(CultureInfo.InvariantCulture) & "," & dblLat1.ToString(CultureInfo.InvariantCulture) & "," & dblZ1.ToString(CultureInfo.InvariantCulture)
                Else
                    ' KML coordinates are lon,lat,alt tuples separated by spaces. The origin comes
                    ' first and the data point second, giving a two-point line. KML numbers take a
                    ' point as the decimal separator.
                    strCoordString = dblLon2.ToString(CultureInfo.InvariantCulture) & "," & dblLat2.ToString(CultureInfo.InvariantCulture) & "," & strZ & " " & dblLon1.ToString(CultureInfo.InvariantCulture) & "," & dblLat1.ToString(CultureInfo.InvariantCulture) & "," & strZ
                End If

                objLineNode = CreateNode(newDoc, objPlacemarkNode, "LineString")
                ' Modes 0 and 1 let the line follow the terrain with tessellate 1, and absolute
                ' altitude turns tessellation off. Any other index writes neither element.
                Select Case cboAltitudeMode.SelectedIndex
                    Case 0
                        CreateElement(newDoc, objLineNode, "altitudeMode", "clampedToGround")
                        CreateElement(newDoc, objLineNode, "tessellate", "1")
                    Case 1
                        CreateElement(newDoc, objLineNode, "altitudeMode", "relativeToGround")
                        CreateElement(newDoc, objLineNode, "tessellate", "1")
                    Case 2
                        CreateElement(newDoc, objLineNode, "altitudeMode", "absolute")
                        CreateElement(newDoc, objLineNode, "tessellate", "0")
                End Select
                If (chkExtrude.Checked = True) Then
                    CreateElement(newDoc, objLineNode, "extrude", "1")
                Else
                    CreateElement(newDoc, objLineNode, "extrude", "0")
                End If
                CreateElement(newDoc, objLineNode, "coordinates", strCoordString)
            Next j

            ' The LookAt is added after the placemarks inside the Folder, and tilt 0 with heading
            ' 0 looks straight down with north up.
            objLookAtNode = CreateNode(newDoc, objFolderNode, "LookAt")
            CreateElement(newDoc, objLookAtNode, "longitude", sngLon.ToString(CultureInfo.InvariantCulture))
            CreateElement(newDoc, objLookAtNode, "latitude", sngLat.ToString(CultureInfo.InvariantCulture))
            CreateElement(newDoc, objLookAtNode, "range", sngZoom.ToString(CultureInfo.InvariantCulture))
            CreateElement(newDoc, objLookAtNode, "tilt", "0")
            CreateElement(newDoc, objLookAtNode, "heading", "0")

            ' Output works as in PlotGoogleImage: an empty path launches Google Earth, and any
            ' other path receives the saved KML.
            If (strKmlFile = "") Then
                Call LaunchGE(newDoc)
            Else
                newDoc.Save(strKmlFile)
            End If

            sbpStatus.Text = ""
            sbMain.Refresh()
            Call CursorDefault()
        Catch ex As Exception
            sbpStatus.Text = ""
            Call CursorDefault()
            MessageBox.Show("Error creating plot." & vbCrLf & vbCrLf & ex.Message, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    '=========================================
    'Name: GetDataColumn
    'Date Created: 01/30/2007
    'Purpose: Returns the data grid column 
    '         based on the specified label
    '=========================================
    Private Function GetDataColumn(ByVal strLabel As String) As Integer
        ' Returns the first column from 1 whose row-0 header equals strLabel. When none matches,
        ' the For loop runs out and j ends at Cols.Count, one past the last column;
        ' PlotGoogleSpider tests for that value to tell whether a Z column was found. Column 0 is
        ' never checked.
        Dim j As Integer

        With grdData
            For j = 1 To .Cols.Count - 1
                If (.GetData(0, j).ToString = strLabel) Then
                    Exit For
                End If
            Next j
        End With
        Return j
    End Function

    '=========================================
    'Name: GetLabelColumn
    'Date Created: 02/09/2008
    'Purpose: Returns the data grid column for
    '         the label column
    '=========================================
    Private Function GetLabelColumn(ByVal strLabel As String) As Integer
        Dim j As Integer

        ' Selection 0 returns 0, which PlotGoogleSpider reads as "label from Z". Any other
        ' selection is looked up by header text as in GetDataColumn, and gives Cols.Count when no
        ' header matches.
        If (cboDataLabels.SelectedIndex = 0) Then
            j = 0
        Else
            With grdData
                For j = 1 To .Cols.Count - 1
                    If (.GetData(0, j).ToString = strLabel) Then
                        Exit For
                    End If
                Next j
            End With
        End If

        Return j
    End Function

    '==============================================
    'Name: CreateLegend
    'Date Created: 01/10/2007
    'Purpose: Create a legend for a Dotmap or 
    '         Gridmap
    '==============================================
    Private Function CreateLegend(ByVal sngValue() As Single, ByVal clrColor() As Color) As String
        Dim objBitmap As Bitmap
        Dim objGraphics As Graphics
        Dim j As Integer
        Dim X, Y As Integer
        Dim intBoxWidth As Integer
        Dim intBoxHeight As Integer
        Dim intImageWidth As Integer
        Dim intImageHeight As Integer
        Dim objBrush As SolidBrush
        Dim objPen As SolidBrush
        Dim objFont As Font
        Dim strFile As String
        ' Both arrays are read from index 1 to UBound(sngValue), so index 0 is unused and clrColor
        ' needs at least as many entries.
        Dim intNumberOfKeys As Integer = UBound(sngValue)

        intBoxWidth = 60
        intBoxHeight = 20
        ' Neighbouring boxes overlap by one pixel so they share a border; e.g. 5 keys give a width
        ' of 5 × 59 + 1 = 296, with boxes at x = 0, 59, 118, 177 and 236, the last ending at 295.
        intImageWidth = intNumberOfKeys * (intBoxWidth - 1) + 1
        ' The top 20-pixel band holds the coloured boxes and the lower band holds the value text.
        intImageHeight = intBoxHeight * 2

        objBitmap = New Bitmap(intImageWidth, intImageHeight, Imaging.PixelFormat.Format32bppRgb)
        objGraphics = Graphics.FromImage(objBitmap)
        ' A black fill, then a dark grey fill inset by one pixel, leaves a one-pixel black frame
        ' around the image.
        objGraphics.FillRectangle(Brushes.Black, New Rectangle(0, 0, intImageWidth, intImageHeight))
        objGraphics.FillRectangle(Brushes.DarkGray, New Rectangle(1, 1, intImageWidth - 2, intImageHeight - 2))
        For j = 1 To intNumberOfKeys
            X = (j - 1) * intBoxWidth - (j - 1)
            Y = 0
            objBrush = New SolidBrush(clrColor(j))
            ' Each box is filled black and then with its colour inset by one pixel, which gives it
            ' a black outline.
            objGraphics.FillRectangle(Brushes.Black, New Rectangle(X, Y, intBoxWidth, intBoxHeight))
            objGraphics.FillRectangle(objBrush, New Rectangle(X + 1, Y + 1, intBoxWidth - 2, intBoxHeight - 2))
            objPen = New SolidBrush(Color.Black)
            objFont = New Font("Arial", 8)
            ' Each value is drawn 7 pixels into its box and 17 pixels above the image bottom, at y
            ' = 23 in the lower band, in two-decimal scientific notation.
            objGraphics.DrawString(sngValue(j).ToString("0.00E+00"), objFont, objPen, X + 7, intImageHeight - 17)
            objBrush.Dispose()
            objPen.Dispose()
            objFont.Dispose()
        Next j
        ' The file name is m_strCache followed by the day, hour, minute and second. The path is
        ' returned so callers can refer to the saved image.
        strFile = m_strCache & Now.ToString("ddHHmmss") & ".tif"
        objBitmap.Save(strFile, System.Drawing.Imaging.ImageFormat.Tiff)
        objGraphics.Dispose()
        objBitmap.Dispose()
        Return strFile
    End Function

#End Region

End Class
