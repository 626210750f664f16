' Turns the rows of grdData into KML documents, either as one placemark per data point
' (PlotGooglePost) or as filled or outlined contour polygons (PlotGoogleContour). Both methods
' take the longitude, latitude and value columns named in grdDataColumns and read the grid from
' row 1 down. They can rewrite each value through the equation in txtEquation using mcCalc, and
' they drop rows whose value falls at or below the ignore threshold. From the kept points they
' build a Folder holding the geometry and a LookAt whose centre and range come from the data
' extents. An empty strKmlFile hands the finished document to LaunchGE; otherwise it is saved to
' that path. The contour method passes the points to a Contour object, turns each returned Level
' into a placemark, writes automatic levels back into grdContourLevels and adds a legend overlay
' made by CreateLegend.
Imports System.Xml
Imports C1.Win.C1FlexGrid

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Google Earth Methods "

    ''' <summary>
    ''' Builds one Placemark per accepted grid row, each with a label, a description, an icon style
    ''' and a Point geometry. The Point's coordinates read "lon,lat,Z", where Z is the point's value
    ''' in variation mode and the height text otherwise. A blank strKmlFile sends the document to
    ''' LaunchGE; otherwise it is written to that path. Any exception during the process lands in
    ''' the Catch, which restores the cursor and reports the message.
    ''' </summary>
    Private Sub PlotGooglePost(Optional ByVal strKmlFile As String = "")
        Dim blnVariation As Boolean         'Write hi-lo variation to kml file?
        Dim blnSkip As Boolean              'Skip this point?
        Dim mcCalc As mcCalc                'Calc object
        Dim cdsElem As XmlCDataSection      'CDATA section
        Dim dblLongMax As Double            'Longitude maximum
        Dim dblLongMin As Double            'Longitude minimum
        Dim dblLatMax As Double             'Latitude maximum
        Dim dblLatMin As Double             'Latitude minimum
        Dim dblLong As Double               'Longitude
        Dim dblLat As Double                'Latitude
        Dim xmlDoc As XmlDocument           'kml document
        Dim intColLabel As Integer          'Label column index
        Dim intColLong As Integer           'Long. column index
        Dim intColLat As Integer            'Lat. column index
        Dim intColVal As Integer            'Value column index
        Dim intPoint As Integer             'Data array row counter
        Dim intRow As Integer               'Data grid loop counter
        Dim xmlNodDescription As XmlNode
        Dim xmlNodFolder As XmlNode
        Dim xmlNodIcon As XmlNode
        Dim xmlNodIconStyle As XmlNode
        Dim xmlNodDocument As XmlNode
        Dim xmlNodLookAt As XmlNode
        Dim xmlNodPlacemark As XmlNode
        Dim xmlNodPoint As XmlNode
        Dim xmlNodSnippet As XmlNode
        Dim xmlNodStyle As XmlNode
        Dim dblIgnore As Single             'Ignore data <= this value
        Dim sngGridWidthY As Single
        Dim sngGridWidthX As Single
        Dim sngGridCenterY As Single
        Dim sngGridCenterX As Single
        Dim sngGridDistance As Single
        ' Indexed as (column, point): column 1 is longitude, 2 is latitude and 3 is the value. All
        ' are kept as text, and points are numbered from 1, so index 0 is never filled in either
        ' dimension.
        Dim aryData(,) As String            'Data array
        Dim strHeight As String             'Height
        ' Holds the label text for each point and uses the same 1-based numbering as aryData.
        Dim aryLabels() As String           'Labels array
        Dim strError As String              'Error message 
        Dim strVal2 As String
        Dim strEquation As String
        Dim strLabel As String
        Dim strLong As String
        Dim strLat As String
        Dim strVal As String                'Value

        Try

            'Initialize
            intPoint = 0
            dblIgnore = 0
            blnVariation = False
            mcCalc = New mcCalc
            xmlDoc = New XmlDocument

            'Determine if hi-lo variation should be plotted
            If cboPostVariation.SelectedIndex = 1 Then
                ' In variation mode the value becomes the Z coordinate, so a row is only accepted
                ' when its value is numeric as well.
                blnVariation = True
            End If

            'Get postings title
            strLabel = txtTitle.Text.Trim
            ' A blank or whitespace-only title falls back to a fixed folder name.
            If strLabel = "" Then
                strLabel = "Post Map"
            End If

            'Check for errors
            If strError <> "" Then
                MessageBox.Show(strError, m_strTitle, _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            'Wait cursor
            CursorWait()

            'Set status bar
            sbpStatus.Text = "Reading data..."
            sbMain.Refresh()

            'Get data ignore value
            If chkDataIgnore.Checked Then
                ' CSng throws on text that is not numeric, and the outer Catch then reports "Error
                ' creating plot.".
                dblIgnore = CSng(txtDataIgnore.Text)
            End If

            'Get equation
            If chkEquation.Checked Then
                ' Upper-casing lets a lower-case x in the equation be matched too, because
                ' String.Replace is case-sensitive and only looks for "X".
                strEquation = txtEquation.Text.Trim.ToUpper
            End If

            'Determine data columns
            With grdDataColumns
                ' Rows 1 to 3 of column 1 in grdDataColumns hold the names of the longitude,
                ' latitude and value columns, and GetDataColumn turns each name into a grdData
                ' column index.
                intColLong = GetDataColumn(.GetData(1, 1).ToString)
                intColLat = GetDataColumn(.GetData(2, 1).ToString)
                intColVal = GetDataColumn(.GetData(3, 1).ToString)
                ' A result of 0 is handled below as "no label column": the value itself is then
                ' used as the label.
                intColLabel = GetLabelColumn(cboDataLabels.Text)
            End With

            With grdData

                'Size the data array
                ReDim aryData(3, .Rows.Count - 1)
                ' Both arrays are sized for the case where every data row is accepted. Row 0 of
                ' the grid is skipped by the loop, and aryData is trimmed to the real count once
                ' reading is done.
                ReDim aryLabels(.Rows.Count - 1)

                'Read data grid
                For intRow = 1 To (.Rows.Count - 1)

                    'Longitude, Latitude, and Value
                    If Not IsNothing(.GetData(intRow, intColLong)) Then
                        ' An empty cell gives Nothing, which becomes "" here so that the IsNumeric
                        ' test below rejects the row.
                        strLong = .GetData(intRow, intColLong).ToString.Trim
                    Else
                        strLong = ""
                    End If
                    If Not IsNothing(.GetData(intRow, intColLat)) Then
                        strLat = .GetData(intRow, intColLat).ToString.Trim
                    Else
                        strLat = ""
                    End If
                    If Not IsNothing(.GetData(intRow, intColVal)) Then
                        strVal = .GetData(intRow, intColVal).ToString.Trim
                    Else
                        strVal = ""
                    End If

                    'Create point if we have valid coordinates, or, if we
                    'are plotting variation, valid coordinates and value
                    If (Not blnVariation And _
                            IsNumeric(strLong) And _
                            IsNumeric(strLat)) Or _
                            (blnVariation And _
                            IsNumeric(strLong) And _
                            IsNumeric(strLat) And _
                            IsNumeric(strVal)) Then

                        ' Only rows that passed the test above reach this point. In plain mode a
                        ' non-numeric value such as "n/a" is still plotted and shown as the label;
                        ' in variation mode that row was already rejected. The equation is applied
                        ' only when the value is numeric.
                        If chkEquation.Checked And IsNumeric(strVal) Then

                            'Evaluate equation
                            strVal2 = strEquation.Replace("X", "(" & strVal & ")")
                            ' Every X in the upper-cased equation is replaced by the raw value
                            ' text in parentheses, so with a value of -5, "x^2+x" becomes
                            ' "(-5)^2+(-5)". This only runs
                            ' when the value is numeric, so non-numeric values pass through
                            ' unchanged.
                            strVal = mcCalc.evaluate(strVal2).ToString

                        End If

                        'Skip point if data <= ignore value
                        blnSkip = False
                        ' The threshold is compared with the value after the equation has run.
                        ' With an ignore value of 0, the values 0 and -3 are skipped and 0.5 is
                        ' kept. When filtering is on, a non-numeric value is always skipped.
                        If chkDataIgnore.Checked Then
                            If IsNumeric(strVal) Then
                                If CSng(strVal) <= dblIgnore Then
                                    blnSkip = True
                                End If
                            Else
                                blnSkip = True
                            End If
                        End If

                        ' Accepted points are counted from 1, so intPoint always equals the number
                        ' of points stored so far.
                        If Not blnSkip Then

                            'Increment counter
                            intPoint = intPoint + 1

                            'Add longitude/latitude/value to array
                            aryData(1, intPoint) = strLong
                            aryData(2, intPoint) = strLat
                            ' The value is stored as text, so after the equation it is whatever
                            ' mcCalc.evaluate(...).ToString produced.
                            aryData(3, intPoint) = strVal

                            'Label column index?
                            If intColLabel = 0 Then

                                'Use value for label
                                If IsNumeric(strVal) Then
                                    ' Numeric values are written in scientific form with two
                                    ' decimals: 1234.5 gives "1.23E+03" and 0.05 gives "5.00E-02".
                                    aryLabels(intPoint) = CSng(strVal).ToString("0.00E+00")
                                Else
                                    aryLabels(intPoint) = strVal
                                End If

                            Else

                                'Use label column value
                                If Not IsNothing(.GetData(intRow, intColLabel)) Then
                                    ' The label comes from the same grid row as the point,
                                    ' trimmed; an empty cell gives an empty name.
                                    aryLabels(intPoint) = .GetData(intRow, intColLabel).ToString.Trim
                                Else
                                    aryLabels(intPoint) = ""
                                End If

                            End If

                            'Update longitude and latitude extents
                            dblLong = CDbl(strLong)
                            ' These conversions cannot fail, because both strings passed IsNumeric
                            ' before the row was accepted.
                            dblLat = CDbl(strLat)
                            ' The first point sets all four extents so that later Min/Max calls
                            ' never compare against the default value of 0.
                            If intPoint = 1 Then
                                dblLongMin = dblLong
                                dblLongMax = dblLong
                                dblLatMin = dblLat
                                dblLatMax = dblLat
                            Else
                                ' The extents grow as a running minimum and maximum over the
                                ' accepted points only; skipped rows never widen the view.
                                dblLongMin = Math.Min(dblLongMin, dblLong)
                                dblLongMax = Math.Max(dblLongMax, dblLong)
                                dblLatMin = Math.Min(dblLatMin, dblLat)
                                dblLatMax = Math.Max(dblLatMax, dblLat)
                            End If

                        End If
                    End If

                    'Restriction in the free version?
                    If m_blnFree And intPoint = 100 Then
                        ' When m_blnFree is set, reading stops as soon as 100 points have been
                        ' accepted, and any remaining grid rows are never examined.
                        MessageBox.Show("Only the first 100 data points will be plotted.", _
                            m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit For
                    End If

                Next intRow
            End With

            'Resize array
            ReDim Preserve aryData(3, intPoint)

            'Not enough data to plot?
            If intPoint = 0 Then

                'Show grid
                grdData.Visible = True

                ' With no points the extents were never set, so the method stops here, before the
                ' LookAt calculation and before any KML is created.
                CursorDefault()
                MessageBox.Show("No data to plot.", m_strTitle, _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub

            End If

            'Plot extents
            sngGridCenterX = CSng((dblLongMin + dblLongMax) / 2)
            ' The view centre is the midpoint of the bounding box of the accepted points.
            sngGridCenterY = CSng((dblLatMin + dblLatMax) / 2)
            sngGridWidthX = CSng(dblLongMax - dblLongMin)
            sngGridWidthY = CSng(dblLatMax - dblLatMin)
            ' Worked example: longitudes from 10.0 to 10.2 and latitudes from 50.0 to 50.1 give a
            ' centre latitude of 50.05 and a larger width of 0.2. The range is then cos(50.05°) ≈
            ' 0.6421 × 111194.9 × 0.2 × 1.5 ≈ 21420. A single point has zero width on both axes,
            ' which gives a range of 0.
            sngGridDistance = CSng(Math.Cos(sngGridCenterY * Math.PI / 180.0#) * 111194.9 * _
                Math.Max(sngGridWidthX, sngGridWidthY) * 1.5)

            'Altitude mode
            Select Case cboAltitudeMode.SelectedIndex
                Case 0      'Clamped to ground
                    ' When clamped, the Z coordinate is "0". In the other modes the raw txtHeight
                    ' text is placed in the coordinates without any numeric check.
                    strHeight = "0"
                Case Else   'Relative to ground or absolute
                    strHeight = txtHeight.Text.Trim
            End Select

            'Set status bar
            sbpStatus.Text = "Plotting results to Google Earth..."
            sbMain.Refresh()

            'Document node
            xmlNodDocument = xmlDoc.CreateNode(XmlNodeType.Element, "kml", _
                vbNullString)
            ' This creates the root kml element, and the helper then adds the xmlns attribute to
            ' it.
            xmlDoc.AppendChild(xmlNodDocument)
            CreateAttribute(xmlDoc, xmlNodDocument, "xmlns", _
                "http://earth.google.com/kml/2.0")

            'Main folder
            xmlNodFolder = CreateNode(xmlDoc, xmlNodDocument, "Folder")
            CreateElement(xmlDoc, xmlNodFolder, "name", strLabel)
            ' When m_blnFree is set, the folder gets a description whose text is a CDATA section
            ' containing an HTML link and m_strVersion, so the markup is not escaped.
            If m_blnFree Then
                xmlNodDescription = CreateElement(xmlDoc, xmlNodFolder, _
                    "description", "")
                cdsElem = xmlDoc.CreateCDataSection("Created with " & _
                    "<a href=""http://www.plotting-vendor.example/"">ZalbeTra" & _
                    "</a> v" & m_strVersion & ".")
                xmlNodDescription.PrependChild(cdsElem)
            End If
            ' In KML these make the folder visible but leave it collapsed in the places list.
            CreateElement(xmlDoc, xmlNodFolder, "visibility", "1")
            CreateElement(xmlDoc, xmlNodFolder, "open", "0")

            'Add placemarks
            For intRow = 1 To intPoint

                'Placemark
                xmlNodPlacemark = CreateNode(xmlDoc, xmlNodFolder, _
                    "Placemark")

                'Placemark name and description
                CreateElement(xmlDoc, xmlNodPlacemark, "name", _
                    aryLabels(intRow))
                ' A Snippet with maxLines 0 stops the description from being previewed under the
                ' placemark name in the list.
                xmlNodSnippet = CreateElement(xmlDoc, xmlNodPlacemark, _
                    "Snippet", "")
                CreateAttribute(xmlDoc, xmlNodSnippet, "maxLines", "0")
                ' These are the stored strings, so the value shown is the one after the equation
                ' was applied.
                CreateElement(xmlDoc, xmlNodPlacemark, "description", _
                    ("Longitude = " & aryData(1, intRow)) & "<br>" & _
                    ("Latitude = " & aryData(2, intRow)) & "<br>" & _
                    ("Value = " & aryData(3, intRow)))

                'Visibility
                CreateElement(xmlDoc, xmlNodPlacemark, "visibility", "1")

                'Style
                xmlNodStyle = CreateNode(xmlDoc, xmlNodPlacemark, _
                    "Style")

                'Icon style
                xmlNodIconStyle = CreateNode(xmlDoc, xmlNodStyle, _
                    "IconStyle")
                ' The icon scale is the spinner value divided by 100, so 150 gives "1.5".
                ' Invariant culture keeps a period as the decimal separator.
                CreateElement(xmlDoc, xmlNodIconStyle, "scale", _
                    Convert.ToSingle(nudPostIconScale.Value / 100).ToString(CultureInfo.InvariantCulture))

                'Href
                xmlNodIcon = CreateNode(xmlDoc, xmlNodIconStyle, "Icon")
                ' Each case picks a 32×32 region of a built-in palette image using x, y, w and h.
                ' A selected index outside 0–3 leaves the Icon element empty.
                Select Case cboPostIcon.SelectedIndex
                    Case 0
                        CreateElement(xmlDoc, xmlNodIcon, "href", "root://icons/palette-2.png")
                        CreateElement(xmlDoc, xmlNodIcon, "x", "224")
                        CreateElement(xmlDoc, xmlNodIcon, "y", "192")
                        CreateElement(xmlDoc, xmlNodIcon, "w", "32")
                        CreateElement(xmlDoc, xmlNodIcon, "h", "32")
                    Case 1
                        CreateElement(xmlDoc, xmlNodIcon, "href", "root://icons/palette-4.png")
                        CreateElement(xmlDoc, xmlNodIcon, "x", "32")
                        CreateElement(xmlDoc, xmlNodIcon, "y", "128")
                        CreateElement(xmlDoc, xmlNodIcon, "w", "32")
                        CreateElement(xmlDoc, xmlNodIcon, "h", "32")
                    Case 2
                        CreateElement(xmlDoc, xmlNodIcon, "href", "root://icons/palette-4.png")
                        CreateElement(xmlDoc, xmlNodIcon, "x", "0")
                        CreateElement(xmlDoc, xmlNodIcon, "y", "128")
                        CreateElement(xmlDoc, xmlNodIcon, "w", "32")
                        CreateElement(xmlDoc, xmlNodIcon, "h", "32")
                    Case 3
                        CreateElement(xmlDoc, xmlNodIcon, "href", "root://icons/palette-4.png")
                        CreateElement(xmlDoc, xmlNodIcon, "x", "224")
                        CreateElement(xmlDoc, xmlNodIcon, "y", "0")
                        CreateElement(xmlDoc, xmlNodIcon, "w", "32")
                        CreateElement(xmlDoc, xmlNodIcon, "h", "32")
                End Select

                'Geometry (point)
                xmlNodPoint = CreateNode(xmlDoc, xmlNodPlacemark, "Point")

                'Altitude mode
                Select Case cboAltitudeMode.SelectedIndex
                    ' The same combo box also decides the Z value above. An index outside 0–2
                    ' writes no altitudeMode element.
                    Case 0      'Clamped to ground
                        CreateElement(xmlDoc, xmlNodPoint, _
                            "altitudeMode", "clampedToGround")
                    Case 1      'Relative to ground
                        CreateElement(xmlDoc, xmlNodPoint, _
                            "altitudeMode", "relativeToGround")
                    Case 2      'Absolute
                        CreateElement(xmlDoc, xmlNodPoint, _
                            "altitudeMode", "absolute")
                End Select

                'Extrude?
                If chkExtrude.Checked Then
                    ' The extrude setting is written for every placemark. The coordinates that
                    ' follow are converted with CDbl and written in invariant culture so that
                    ' commas only ever separate the parts.
                    CreateElement(xmlDoc, xmlNodPoint, "extrude", "1")
                Else
                    CreateElement(xmlDoc, xmlNodPoint, "extrude", "0")
                End If

                'Coordinates
                If blnVariation Then

                    'Include hi-lo variation in Z coordinate, with a point as the decimal separator
                    CreateElement(xmlDoc, xmlNodPoint, "coordinates", _
                        CDbl(aryData(1, intRow)).ToString(CultureInfo.InvariantCulture) & "," & CDbl(aryData(2, intRow)).ToString(CultureInfo.InvariantCulture) & "," & _
                        CDbl(aryData(3, intRow)).ToString(CultureInfo.InvariantCulture))
                Else

                    'Include single Z coordinate
                    CreateElement(xmlDoc, xmlNodPoint, "coordinates", _
                        CDbl(aryData(1, intRow)).ToString(CultureInfo.InvariantCulture) & "," & CDbl(aryData(2, intRow)).ToString(CultureInfo.InvariantCulture) & "," & _
                        strHeight)

                End If
            Next intRow

            'LookAt node
            xmlNodLookAt = CreateNode(xmlDoc, xmlNodFolder, "LookAt")
            ' The LookAt is added after all placemarks, using the centre and range computed
            ' earlier. A tilt and heading of 0 look straight down with north up.
            CreateElement(xmlDoc, xmlNodLookAt, "longitude", sngGridCenterX.ToString(CultureInfo.InvariantCulture))
            CreateElement(xmlDoc, xmlNodLookAt, "latitude", sngGridCenterY.ToString(CultureInfo.InvariantCulture))
            CreateElement(xmlDoc, xmlNodLookAt, "range", sngGridDistance.ToString(CultureInfo.InvariantCulture))
            CreateElement(xmlDoc, xmlNodLookAt, "tilt", "0")
            CreateElement(xmlDoc, xmlNodLookAt, "heading", "0")

            'Save kml
            If strKmlFile = "" Then
                ' Without a file path the in-memory document is passed to LaunchGE and nothing is
                ' saved here.
                LaunchGE(xmlDoc)
            Else
                xmlDoc.Save(strKmlFile)
            End If

            'Clear status bar
            sbpStatus.Text = ""
            ' The status bar is only cleared after a successful build.
            sbMain.Refresh()

            'Default cursor
            CursorDefault()

        Catch ex As Exception
            ' Every failure after the Try begins ends up here, including bad numeric text and grid
            ' cells that return Nothing.
            CursorDefault()
            MessageBox.Show("Error creating plot." & vbCrLf & vbCrLf & ex.Message, _
                m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Requires m_blnFree to be unset and a positive search radius. Only rows whose three fields
    ''' are all numeric are passed to Contour.ContourData, which returns an XML document of Level
    ''' elements. Each Level becomes a Placemark holding a MultiGeometry of its Polygon children.
    ''' The Folder also gets a legend ScreenOverlay and a LookAt built from the Contour object's
    ''' extents, and the output then goes to LaunchGE or to strKmlFile.
    ''' </summary>
    Private Sub PlotGoogleContour(Optional ByVal strKmlFile As String = "")

        'Not allowed in free version
        If m_blnFree Then
            ' This check runs before anything else, so no input is validated and the cursor is not
            ' changed.
            MessageBox.Show("Contour plots are not enabled in the free version.", _
                m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim mcCalc As mcCalc                        'Calc object
        Dim aryLevelColors() As Color               'Contour level colors
        Dim lineColor As Color                      'Contour line color
        Dim csContour As CellStyle                  'Contour level cell style
        ' Uses the same (column, point) layout as the posting method, but holds Doubles instead of
        ' text.
        Dim aryData(,) As Double                    'Data array
        Dim dblLong As Double                       'Longitude
        Dim dblLat As Double                        'Latitude
        Dim dblVal As Double                        'Value
        Dim xmlDocContour As XmlDocument            'Countour XML
        Dim xmlDoc As XmlDocument                   'kml document
        Dim intColLong As Integer                   'Long. column index
        Dim intColLat As Integer                    'Lat. column index
        Dim intColVal As Integer                    'Value column index
        Dim intPoint As Integer                     'Data array row counter
        Dim intRow As Integer                       'Data grid loop counter
        Dim intLine As Integer                      'Contour line loop counter
        Dim intLevel As Integer                     'Contour levels
        Dim xmlNodeOverlayPos As XmlNode            'Screen overlay position node
        Dim xmlNodeFolder As XmlNode                'Main folder node
        Dim xmlNodeIcon As XmlNode                  'Legend icon node
        Dim xmlNodeDoc As XmlNode                   'Document node
        Dim xmlNodeContour As XmlNode               'Contour node
        Dim xmlNodeContourRing As XmlNode           'Contour ring node
        Dim xmlNodeLineStyle As XmlNode             'Contour line style node
        Dim xmlContourLines As XmlNodeList          'Contour levels (array)
        Dim xmlNodeLook As XmlNode                  'Contour look node
        Dim xmlNodeContourLines As XmlNodeList      'Contour lines (array)
        Dim xmlNodeContourMulti As XmlNode          'Contour multi-geometry node
        Dim xmlNodeBoundary As XmlNode              'Contour boundary node
        Dim xmlNodeLines As XmlNode                 'Contour lines node
        Dim xmlNodeContourPolygon As XmlNode        'Contour polygon node
        Dim xmlNodeChild As XmlNode                 'Contour child node
        Dim xmlNodePolyStyle As XmlNode             'Contour poly style node
        Dim xmlNodeOverlay As XmlNode               'Screen overlay node
        Dim xmlNodeStyle As XmlNode                 'Contour style node
        Dim objContour As Contour                   'Contour object
        Dim aryLevels() As Single                   'Contour levels
        Dim dblIgnore As Single                     'Ignore data <= this value
        Dim sngGridWidthY As Single                 'Latitude width
        Dim sngGridWidthX As Single                 'Longitude width
        Dim sngGridCenterY As Single                'Latitude center
        Dim sngGridCenterX As Single                'Longitude center
        Dim sngGridDistance As Single               'LookAt range
        Dim strCoord As String                      'Text coordinates
        Dim strKmlColor As String                   'KML color
        Dim strKmlLegend As String                  'Legend KML file
        Dim strLevel As String                      'Level text
        Dim strError As String                      'Error message
        Dim strVal2 As String                       'Equation text
        Dim strEquation As String                   'Equation
        Dim strLabel As String                      'Label
        Dim strLong As String                       'Longitude text
        Dim strLat As String                        'Latitude text
        Dim strVal As String                        'Value text

        Try

            'Initialize
            intPoint = 0
            dblIgnore = 0
            mcCalc = New mcCalc
            objContour = New Contour
            ' Both arrays start with a single unused slot; the manual-level branch or the level
            ' readback below resizes them.
            ReDim aryLevels(0)
            ReDim aryLevelColors(0)
            xmlDoc = New XmlDocument

            'Get contour title
            strLabel = txtTitle.Text.Trim
            If strLabel = "" Then
                strLabel = "Contour Map"
            End If

            'Check for errors
            If IsNumeric(txtContourSearchRadius.Text) Then
                ' The radius must be numeric and greater than 0. The error messages are collected
                ' in strError and shown together before the cursor or grid change.
                If CSng(txtContourSearchRadius.Text) <= 0 Then
                    strError = strError & "Search radius must be > 0." & vbCrLf
                End If
            Else
                strError = strError & "Invalid search radius." & vbCrLf
            End If

            'Check for errors
            If strError <> "" Then
                MessageBox.Show(strError, m_strTitle, _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            'Wait cursor
            CursorWait()

            'Hide grid
            grdData.Visible = False

            'Set status bar
            sbpStatus.Text = "Reading data..."
            sbMain.Refresh()

            'Get data ignore value
            If chkDataIgnore.Checked Then
                ' CSng throws on text that is not numeric; the Catch then re-shows the hidden grid
                ' and reports the error.
                dblIgnore = CSng(txtDataIgnore.Text)
            End If

            'Get equation
            If chkEquation.Checked Then
                ' Upper-casing lets a lower-case x be replaced as well, since Replace only looks
                ' for "X".
                strEquation = txtEquation.Text.Trim.ToUpper
            End If

            'Determine data columns
            With grdDataColumns
                ' Column names come from grdDataColumns rows 1 to 3, in the same way as for
                ' posting.
                intColLong = GetDataColumn(.GetData(1, 1).ToString)
                intColLat = GetDataColumn(.GetData(2, 1).ToString)
                intColVal = GetDataColumn(.GetData(3, 1).ToString)
            End With

            With grdData

                'Size the data array
                ReDim aryData(3, .Rows.Count - 1)

                'Read data grid
                For intRow = 1 To (.Rows.Count - 1)

                    'Longitude, Latitude, and Value
                    If Not IsNothing(.GetData(intRow, intColLong)) Then
                        ' Empty cells become "" and so fail the numeric test below.
                        strLong = .GetData(intRow, intColLong).ToString.Trim
                    Else
                        strLong = ""
                    End If
                    If Not IsNothing(.GetData(intRow, intColLat)) Then
                        strLat = .GetData(intRow, intColLat).ToString.Trim
                    Else
                        strLat = ""
                    End If
                    If Not IsNothing(.GetData(intRow, intColVal)) Then
                        strVal = .GetData(intRow, intColVal).ToString.Trim
                    Else
                        strVal = ""
                    End If

                    'Create contour point if we have valid data
                    If IsNumeric(strLong) And IsNumeric(strLat) And IsNumeric(strVal) Then

                        ' Unlike posting, all three fields must be numeric here, because every
                        ' point feeds the gridding step.
                        dblLong = CDbl(strLong)
                        dblLat = CDbl(strLat)
                        dblVal = CDbl(strVal)

                        'Apply equation?
                        If chkEquation.Checked Then

                            'Evaluate equation
                            strVal2 = strEquation.Replace("X", "(" & dblVal.ToString & ")")
                            ' The value is inserted using dblVal.ToString, so -2.5 turns "X*2"
                            ' into "(-2.5)*2". The ignore test that follows compares the result of
                            ' the equation, and when filtering is off every numeric row is kept.
                            dblVal = mcCalc.evaluate(strVal2)

                        End If

                        'Create point if data > ignore value
                        If Not chkDataIgnore.Checked Or (chkDataIgnore.Checked And _
                                dblVal > dblIgnore) Then

                            'Increment counter
                            intPoint = intPoint + 1

                            'Add longitude/latitude/value to array
                            aryData(1, intPoint) = dblLong
                            ' Points are numbered from 1 here, matching the posting method's array
                            ' layout.
                            aryData(2, intPoint) = dblLat
                            aryData(3, intPoint) = dblVal

                        End If
                    End If
                Next intRow
            End With

            'Resize array
            ReDim Preserve aryData(3, intPoint)

            'Not enough data to contour?
            If intPoint = 0 Then

                'Show grid
                grdData.Visible = True

                ' The grid was hidden above, so it is shown again before leaving.
                CursorDefault()
                MessageBox.Show("No data to plot.", m_strTitle, _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub

            End If

            'Set status bar
            sbpStatus.Text = "Contouring data..."
            sbMain.Refresh()

            'Define contour parameters
            With objContour

                'Input data grid method
                .GridMethod = Contour.GridMethodEnum.conInverseDistance

                'Input data grid points, search radius and countour levels
                .GridPointsX = CInt(nudContourGridPointsX.Value)
                ' The spinner values set the resolution of the interpolation grid along each axis.
                .GridPointsY = CInt(nudContourGridPointsY.Value)
                ' The search radius is only applied for inverse-distance gridding, which is the
                ' method assigned just above.
                Select Case .GridMethod
                    Case Contour.GridMethodEnum.conInverseDistance
                        .GridSearchRadius = CSng(txtContourSearchRadius.Text)
                End Select
                ' The combo box index is zero-based, so index 0 asks for one level and index 9 for
                ' ten.
                intLevel = cboContourLevels.SelectedIndex + 1
                .ContourLevels = intLevel

                'Contour color
                Select Case cboContourLevelType.SelectedIndex
                    ' In automatic mode only the end colours are passed on, and the level arrays
                    ' keep their single unused slot.
                    Case 0      'Automatic
                        .ContourColorMin = txtContourColorMin.BackColor
                        .ContourColorMax = txtContourColorMax.BackColor
                    Case 1      'Manual
                        ' In manual mode both arrays get slots 1 to intLevel. Level values come
                        ' from column 1 of grdContourLevels and colours from the back colour of
                        ' the cell in column 2. A non-numeric level makes CSng throw into the
                        ' Catch.
                        ReDim aryLevels(intLevel)
                        ReDim aryLevelColors(intLevel)
                        For intRow = 1 To intLevel
                            aryLevels(intRow) = CSng(grdContourLevels.GetData(intRow, 1).ToString)
                            csContour = grdContourLevels.Styles.Add("ContourColor-" & intRow.ToString)
                            csContour = grdContourLevels.GetCellStyle(intRow, 2)
                            aryLevelColors(intRow) = csContour.BackColor
                        Next
                End Select
                ' Both arrays are passed in either mode.
                .ContourLevelValues = aryLevels
                .ContourColors = aryLevelColors

                'Linear contour levels
                .ContourLevelType = Contour.ContourLevelTypeEnum.conLinear

                'Contour style
                If cboContourStyle.SelectedIndex = 0 Then
                    ' ContourClosed is set from index 0 of cboContourStyle, and the same index
                    ' picks the styles written below.
                    .ContourClosed = True
                Else
                    .ContourClosed = False
                End If

                'Altitude mode
                If cboAltitudeMode.SelectedIndex = 0 Then       'Clamped to ground
                    ' When clamped, the contours sit at elevation 0 with no spacing. Otherwise the
                    ' base elevation comes from txtHeight with a ContourElevationSpacing of 10;
                    ' CSng throws on height text that is not numeric.
                    .ContourElevation = 0.0!
                    .ContourElevationSpacing = 0.0!
                Else                                            'Relative to ground or absolute
                    .ContourElevation = CSng(txtHeight.Text)
                    .ContourElevationSpacing = 10.0!
                End If

                'Create contour
                xmlDocContour = .ContourData(aryData)

                'Determine lookat values
                sngGridCenterX = CSng((.ContourXMin + .ContourXMax) / 2)
                ' These extents are read from the Contour object after ContourData has run, not
                ' collected from the input rows.
                sngGridCenterY = CSng((.ContourYMin + .ContourYMax) / 2)
                sngGridWidthX = CSng(.ContourXMax - .ContourXMin)
                sngGridWidthY = CSng(.ContourYMax - .ContourYMin)
                ' This uses the same range formula as the posting method: cosine of the centre
                ' latitude × 111194.9 × larger width × 1.5.
                sngGridDistance = CSng(Math.Cos(sngGridCenterY * Math.PI / 180.0#) * 111194.9 * _
                    Math.Max(sngGridWidthX, sngGridWidthY) * 1.5)

            End With

            'Set status bar
            sbpStatus.Text = "Plotting results to Google Earth..."
            sbMain.Refresh()

            'KML document root
            xmlNodeDoc = xmlDoc.CreateNode(XmlNodeType.Element, "kml", _
                vbNullString)
            ' The root element and namespace are built the same way as for posting.
            xmlDoc.AppendChild(xmlNodeDoc)
            CreateAttribute(xmlDoc, xmlNodeDoc, "xmlns", _
                "http://earth.google.com/kml/2.0")

            'Create main folder
            xmlNodeFolder = CreateNode(xmlDoc, xmlNodeDoc, "Folder")
            CreateElement(xmlDoc, xmlNodeFolder, "name", strLabel)
            CreateElement(xmlDoc, xmlNodeFolder, "visibility", "1")
            CreateElement(xmlDoc, xmlNodeFolder, "open", "0")

            'Determine number of contour levels
            xmlContourLines = xmlDocContour.GetElementsByTagName("Level")
            ' The level count is taken again from the Level elements the Contour object returned,
            ' and both arrays are rebuilt from that count so the legend matches what was actually
            ' drawn.
            intLevel = xmlContourLines.Count

            'Create an array for contour values and colors
            ReDim aryLevels(intLevel)
            ReDim aryLevelColors(intLevel)

            'Each contour line is placed in a placemark of the same name
            For intRow = 1 To intLevel

                'Get contour level
                xmlNodeContour = xmlContourLines.Item(intRow - 1)

                'Set contour line name and color
                strLevel = xmlNodeContour.Item("value").InnerXml
                ' The colour text is parsed as an integer ARGB and its alpha is forced to 255, so
                ' the grid and legend colours are opaque. Opacity reaches only the KML colour
                ' string, through HexColor with nudOpacity/100, so 60 gives 0.6.
                lineColor = Color.FromArgb(255, _
                    Color.FromArgb(CInt(xmlNodeContour.Item("color").InnerXml)))
                strKmlColor = HexColor(lineColor, _
                    Convert.ToSingle(nudOpacity.Value / 100))

                'Add contour values and colors to arrays
                aryLevels(intRow) = CSng(strLevel)
                ' The opaque colour stored here is what CreateLegend receives.
                aryLevelColors(intRow) = lineColor

                'Update contour grid level color if in automatic mode
                If cboContourLevelType.SelectedIndex = 0 Then

                    'Set value
                    grdContourLevels.SetData(intRow, 1, strLevel)

                    'Create contour color style and assign it to the cell
                    csContour = grdContourLevels.Styles.Add("ContourColor-" & intRow.ToString)
                    ' Each row gets a style named "ContourColor-" plus the row number, whose fore
                    ' colour equals its back colour so the cell shows only the colour.
                    csContour.BackColor = lineColor
                    csContour.ForeColor = csContour.BackColor
                    csContour.Border.Style = BorderStyleEnum.Inset
                    ' The styled colour swatch goes in column 2, next to the level value in column
                    ' 1.
                    grdContourLevels.SetCellStyle(intRow, 2, csContour)

                    'Active cell to column 1
                    grdContourLevels.Col = 1
                End If

                'Create contour level placemark
                xmlNodeLines = CreateNode(xmlDoc, xmlNodeFolder, "Placemark")
                ' One Placemark is created per level, named with the level's value text.
                CreateElement(xmlDoc, xmlNodeLines, "name", strLevel)
                CreateElement(xmlDoc, xmlNodeLines, "visibility", "1")

                'Style node
                xmlNodeStyle = CreateNode(xmlDoc, xmlNodeLines, "Style")

                'Line style
                xmlNodeLineStyle = CreateNode(xmlDoc, xmlNodeStyle, "LineStyle")
                ' Index 0 draws opaque black lines of width 1; index 1 draws lines in the level
                ' colour with width 2.
                Select Case cboContourStyle.SelectedIndex
                    Case 0      'Outline
                        CreateElement(xmlDoc, xmlNodeLineStyle, "color", "FF000000")
                        CreateElement(xmlDoc, xmlNodeLineStyle, "width", "1")
                    Case 1      'Fill
                        CreateElement(xmlDoc, xmlNodeLineStyle, "color", strKmlColor)
                        CreateElement(xmlDoc, xmlNodeLineStyle, "width", "2")
                End Select

                'Poly style
                xmlNodePolyStyle = CreateNode(xmlDoc, xmlNodeStyle, "PolyStyle")
                ' Both styles use the level colour for the polygon. Index 0 writes fill 1 and
                ' index 1 writes fill 0.
                CreateElement(xmlDoc, xmlNodePolyStyle, "color", strKmlColor)
                Select Case cboContourStyle.SelectedIndex
                    Case 0      'Outline
                        CreateElement(xmlDoc, xmlNodePolyStyle, "fill", "1")
                    Case 1      'Fill
                        CreateElement(xmlDoc, xmlNodePolyStyle, "fill", "0")
                End Select

                'Multi-geometry node
                xmlNodeContourMulti = CreateNode(xmlDoc, xmlNodeLines, "MultiGeometry")

                'Create array for list of line segments/polygon for a given contour
                xmlNodeContourLines = xmlDocContour.GetElementsByTagName("Polygon")

                'Add individual line segments/polygons for given contour
                For intLine = 1 To xmlNodeContour.ChildNodes.Count

                    'Polygon
                    xmlNodeChild = xmlNodeContour.ChildNodes.Item(intLine - 1)
                    ' Only Polygon children are turned into geometry, so the value and color
                    ' children of the Level are skipped by this name test.
                    If xmlNodeChild.Name = "Polygon" Then

                        'Get coordinates
                        strCoord = xmlNodeChild.Item("coordinates").InnerXml

                        'Create contour node element
                        xmlNodeContourPolygon = CreateNode(xmlDoc, xmlNodeContourMulti, "Polygon")
                        ' Clamped and relative modes set tessellate to 1, while absolute mode sets
                        ' it to 0. An index outside 0–2 writes neither element.
                        Select Case cboAltitudeMode.SelectedIndex
                            Case 0      'Clamped to ground
                                CreateElement(xmlDoc, xmlNodeContourPolygon, "altitudeMode", _
                                    "clampedToGround")
                                CreateElement(xmlDoc, xmlNodeContourPolygon, "tessellate", "1")
                            Case 1      'Relative to ground
                                CreateElement(xmlDoc, xmlNodeContourPolygon, "altitudeMode", _
                                    "relativeToGround")
                                CreateElement(xmlDoc, xmlNodeContourPolygon, "tessellate", "1")
                            Case 2      'Absolute
                                CreateElement(xmlDoc, xmlNodeContourPolygon, "altitudeMode", _
                                    "absolute")
                                CreateElement(xmlDoc, xmlNodeContourPolygon, "tessellate", "0")
                        End Select

                        'Extrude?
                        If chkExtrude.Checked Then
                            ' The extrude setting applies to every polygon of every level.
                            CreateElement(xmlDoc, xmlNodeContourPolygon, "extrude", "1")
                        Else
                            CreateElement(xmlDoc, xmlNodeContourPolygon, "extrude", "0")
                        End If

                        'Boundary node
                        xmlNodeBoundary = CreateNode(xmlDoc, xmlNodeContourPolygon, "outerBoundaryIs")

                        'Ring node
                        xmlNodeContourRing = CreateNode(xmlDoc, xmlNodeBoundary, "LinearRing")

                        'Add coordinates
                        CreateElement(xmlDoc, xmlNodeContourRing, "coordinates", _
                            strCoord)

                    End If
                Next intLine

            Next intRow

            'Create legend and get kml legend file
            strKmlLegend = CreateLegend(aryLevels, aryLevelColors)

            'Screen overlay node
            xmlNodeOverlay = CreateNode(xmlDoc, xmlNodeFolder, "ScreenOverlay")
            ' The legend image returned by CreateLegend is used as the href of a ScreenOverlay
            ' placed after all level placemarks.
            CreateElement(xmlDoc, xmlNodeOverlay, "name", "Legend")
            xmlNodeIcon = CreateNode(xmlDoc, xmlNodeOverlay, "Icon")
            CreateElement(xmlDoc, xmlNodeIcon, "href", strKmlLegend)
            ' The overlay point (0,1) of the image is pinned to the screen point (0,1), both in
            ' fractions, which anchors the legend's top-left corner to the top-left of the view.
            xmlNodeOverlayPos = CreateElement(xmlDoc, xmlNodeOverlay, "overlayXY", "")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "x", "0")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "y", "1")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "xunits", "fraction")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "yunits", "fraction")
            xmlNodeOverlayPos = CreateElement(xmlDoc, xmlNodeOverlay, "screenXY", "")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "x", "0")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "y", "1")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "xunits", "fraction")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "yunits", "fraction")
            ' In KML a size of 0,0 keeps the image at its native pixel size.
            xmlNodeOverlayPos = CreateElement(xmlDoc, xmlNodeOverlay, "size", "")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "x", "0")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "y", "0")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "xunits", "fraction")
            CreateAttribute(xmlDoc, xmlNodeOverlayPos, "yunits", "fraction")

            'LookAt node
            xmlNodeLook = CreateNode(xmlDoc, xmlNodeFolder, "LookAt")
            ' The centre and range computed from the Contour extents are written in invariant
            ' culture, with a tilt and heading of 0.
            CreateElement(xmlDoc, xmlNodeLook, "longitude", sngGridCenterX.ToString(CultureInfo.InvariantCulture))
            CreateElement(xmlDoc, xmlNodeLook, "latitude", sngGridCenterY.ToString(CultureInfo.InvariantCulture))
            CreateElement(xmlDoc, xmlNodeLook, "range", sngGridDistance.ToString(CultureInfo.InvariantCulture))
            CreateElement(xmlDoc, xmlNodeLook, "tilt", "0")
            CreateElement(xmlDoc, xmlNodeLook, "heading", "0")

            'Save kml
            If strKmlFile = "" Then
                ' Without a file path the document goes to LaunchGE; otherwise it is saved to
                ' strKmlFile.
                LaunchGE(xmlDoc)
            Else
                xmlDoc.Save(strKmlFile)
            End If

            'Clear status bar
            sbpStatus.Text = ""
            sbMain.Refresh()

            'Show grid
            grdData.Visible = True

            'Default cursor
            CursorDefault()

        Catch ex As Exception
            ' The data grid was hidden when reading began, so it is shown again on any failure as
            ' well.
            grdData.Visible = True
            CursorDefault()
            MessageBox.Show("Error creating plot." & vbCrLf & vbCrLf & ex.Message, _
                m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

#End Region

End Class
