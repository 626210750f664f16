' Reads coordinate rows from the data grid and turns them into a KML document. The document is
' either handed to LaunchGE or saved to a file path. PlotGoogleTrajectory draws all kept rows as
' one connected line, optionally taking altitude from a third column. PlotGoogleSymbol draws a
' separate polygon symbol at each row, sized by a value column and optionally coloured by a fourth
' column. Both methods follow the same order: validate form inputs, read and filter grid rows into
' an array while tracking bounds, build the KML tree, add a view centred on the data, then output
' it. They share form state such as the column-mapping grid, the equation and ignore settings, the
' altitude mode and the opacity control.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Google Plots"

    ''' <summary>
    ''' Plots Google trajectory.
    ''' </summary>
    Private Sub PlotGoogleTrajectory(Optional ByVal strKmlFile As String = "")
        ' The free-version gate runs before any input is read, so nothing is validated or drawn
        ' when m_blnFree is set.
        If m_blnFree Then
            MessageBox.Show("Trajectory plots are not enabled in the free version.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Try

            ' Working state for the trajectory: a count of kept rows, the ignore threshold,
            ' whether altitude comes from a data column, and an expression evaluator for the
            ' optional equation.
            Dim intRecordsPresent As Integer
            Dim sngIgnoreValue As Single
            Dim blnIsTrajectoryZ As Boolean
            Dim cCalc As mcCalc

            Dim dblDataLonMinimum As Double
            Dim dblDataLonMaximum As Double
            Dim dblDataValue1 As Double
            Dim dblDataValue2 As Double
            Dim dblDataValue3 As Double

            Dim dblDataLatMinimum As Double
            Dim dblDataLatMaximum As Double

            Dim dblDataValue3Minimum As Double
            Dim dblDataValue3Maximum As Double

            ' Holds kept rows as dblData(field, record): field 1 is longitude, 2 is latitude, 3 is
            ' data altitude, and field index 0 is not used.
            Dim dblData(,) As Double
            Dim intDataColumnX, intDataColumnY, intDataColumnZ As Integer
            Dim row As Integer

            Dim docKml As XmlDocument
            Dim xmlKml As XmlNode
            Dim nodeKml, nodeStyle, nodeLine, nodePoly, nodeTrajectoryLine As XmlNode
            Dim nodeTrajectoryPlacemark, nodeTrajectoryLookAt As XmlNode

            Dim dblPlotLonCenter As Single
            Dim dblPlotLatCenter As Single
            Dim dblPlotLonRange As Single
            Dim dblPlotLatRange As Single
            Dim dblPlotZRange As Single

            Dim strCoordinates As String
            Dim strAltitude As String
            Dim strPlotTitle As String
            Dim strTrajectoryColor As String
            Dim strInvalid As String

            Dim dblDataValue3Equation As Double
            Dim strDataValue3Equation As String
            Dim strEquation As String
            Dim strValueX As String
            Dim strValueY As String
            Dim strValueZ As String

            Dim intLineWidth As Integer

            intRecordsPresent = 0
            sngIgnoreValue = 0
            blnIsTrajectoryZ = False
            cCalc = New mcCalc
            docKml = New XmlDocument

            ' Index 1 of the variation box makes the third mapped column the altitude of each
            ' vertex; any other index draws a flat line at the form's altitude.
            If cboTrajectoryVariation.SelectedIndex = 1 Then blnIsTrajectoryZ = True
            strPlotTitle = txtTitle.Text.Trim
            If strPlotTitle = "" Then strPlotTitle = "Trajectory Map"

            ' IsNumeric checks the control's text, so empty or non-numeric text is reported
            ' separately from a value below 1.
            If IsNumeric(nudTrajectoryWidth.Text) Then
                If nudTrajectoryWidth.Value < 1 Then strInvalid += "Line width must be > 0." & vbCrLf
            Else
                strInvalid += "Invalid line width." & vbCrLf
            End If

            ' strInvalid starts as Nothing, and Visual Basic string comparison treats Nothing as
            ' equal to "". So only an added message stops the plot.
            If strInvalid <> "" Then
                MessageBox.Show(strInvalid, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            CursorWait()
            sbpStatus.Text = "Reading data..."
            sbMain.Refresh()

            ' CSng throws on non-numeric ignore text; the outer Catch reports that as a plot
            ' error.
            If chkDataIgnore.Checked Then sngIgnoreValue = CSng(txtDataIgnore.Text) 'Get value for ignore
            If chkEquation.Checked Then strEquation = txtEquation.Text.Trim.ToUpper 'Get equation variable

            ' Rows 1 to 3 in column 1 of grdDataColumns hold the names of the chosen X, Y and Z
            ' columns, which GetDataColumn maps to column indexes in grdData.
            intDataColumnX = GetDataColumn(grdDataColumns.GetData(1, 1).ToString)
            intDataColumnY = GetDataColumn(grdDataColumns.GetData(2, 1).ToString)
            If blnIsTrajectoryZ Then intDataColumnZ = GetDataColumn(grdDataColumns.GetData(3, 1).ToString)

            With grdData
                ' Grid row 0 is the header, so there are at most Rows.Count - 1 data records, and
                ' records are stored from index 1 upward.
                ReDim dblData(3, .Rows.Count - 1)

                'read data from grid
                For row = 1 To .Rows.Count - 1
                    ' An empty cell becomes "", which IsNumeric rejects, so the row is skipped
                    ' below rather than throwing.
                    If Not IsNothing(.GetData(row, intDataColumnX)) Then strValueX = .GetData(row, intDataColumnX).ToString.Trim Else strValueX = ""
                    If Not IsNothing(.GetData(row, intDataColumnY)) Then strValueY = .GetData(row, intDataColumnY).ToString.Trim Else strValueY = ""
                    If blnIsTrajectoryZ Then
                        If Not IsNothing(.GetData(row, intDataColumnZ)) Then strValueZ = .GetData(row, intDataColumnZ).ToString.Trim Else strValueZ = ""
                    End If

                    'does data look ok?
                    If ((Not blnIsTrajectoryZ) And IsNumeric(strValueX) And IsNumeric(strValueY)) Or (blnIsTrajectoryZ And IsNumeric(strValueX) And IsNumeric(strValueY) And IsNumeric(strValueZ)) Then
                        ' Only rows whose required columns all parse as numbers get here; any
                        ' other row is dropped without a message.
                        dblDataValue1 = CDbl(strValueX)
                        dblDataValue2 = CDbl(strValueY)
                        If blnIsTrajectoryZ Then dblDataValue3 = CDbl(strValueZ)

                        'if specified, evaluate equation and reassign variables
                        If chkEquation.Checked Then
                            ' Every X in the upper-cased equation is replaced by the value in
                            ' parentheses. For example, "X*2+1" with a value of -3 becomes
                            ' "(-3)*2+1", which mcCalc evaluates to -5.
                            strDataValue3Equation = strEquation.Replace("X", "(" & dblDataValue3.ToString & ")")
                            dblDataValue3Equation = cCalc.evaluate(strDataValue3Equation)
                            dblDataValue3 = dblDataValue3Equation
                        End If

                        'if data does not fail ignore test, add data to array
                        If ((Not chkDataIgnore.Checked) Or (chkDataIgnore.Checked And Not blnIsTrajectoryZ) Or (chkDataIgnore.Checked And blnIsTrajectoryZ And dblDataValue3 > sngIgnoreValue)) Then
                            ' The ignore test only filters in Z mode, and it keeps a row only when
                            ' its altitude is strictly greater than the threshold; with a
                            ' threshold of 0, a value of 0 is dropped. Kept records are packed
                            ' from index 1, so skipped rows leave no gaps.
                            intRecordsPresent += 1
                            dblData(1, intRecordsPresent) = dblDataValue1
                            dblData(2, intRecordsPresent) = dblDataValue2
                            If blnIsTrajectoryZ Then dblData(3, intRecordsPresent) = dblDataValue3

                            'set maxima and minima
                            If intRecordsPresent = 1 Then
                                ' The first kept record seeds all minima and maxima; starting from
                                ' the default 0 would make bounds wrong for data that does not
                                ' span zero.
                                dblDataLonMinimum = dblDataValue1
                                dblDataLonMaximum = dblDataValue1
                                dblDataLatMinimum = dblDataValue2
                                dblDataLatMaximum = dblDataValue2
                                If blnIsTrajectoryZ Then
                                    dblDataValue3Minimum = dblDataValue3
                                    dblDataValue3Maximum = dblDataValue3
                                End If
                            Else
                                dblDataLonMinimum = Min(dblDataLonMinimum, dblDataValue1)
                                dblDataLonMaximum = Max(dblDataLonMaximum, dblDataValue1)
                                dblDataLatMinimum = Min(dblDataLatMinimum, dblDataValue2)
                                dblDataLatMaximum = Max(dblDataLatMaximum, dblDataValue2)
                                If blnIsTrajectoryZ Then
                                    dblDataValue3Minimum = Min(dblDataValue3Minimum, dblDataValue3)
                                    dblDataValue3Maximum = Max(dblDataValue3Maximum, dblDataValue3)
                                End If
                            End If
                        End If
                    End If
                Next

            End With

            'resize array to records present
            ReDim Preserve dblData(3, intRecordsPresent)

            ' ReDim Preserve may only change the last dimension, which is the record index here.
            ' With no kept records the grid is shown and the method returns before any KML is
            ' built.
            If intRecordsPresent = 0 Then
                'show grid
                grdData.Visible = True
                CursorDefault()
                MessageBox.Show("No data to plot.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            'find map center and range
            dblPlotLonCenter = (dblDataLonMinimum + dblDataLonMaximum) / 2
            ' The view centre is the middle of the bounding box. For example, longitudes -4 to -2
            ' give a centre of -3.
            dblPlotLatCenter = (dblDataLatMinimum + dblDataLatMaximum) / 2
            dblPlotLonRange = dblDataLonMaximum - dblDataLonMinimum
            ' The view distance takes the larger span in degrees, multiplies it by 111194.9 metres
            ' per degree and by the cosine of the centre latitude, then adds half again. For
            ' example, at latitude 60 with spans of 2 and 1, this gives 0.5 * 111194.9 * 2 * 1.5,
            ' about 166792. A single point gives a span of 0 and so a distance of 0.
            dblPlotLatRange = dblDataLatMaximum - dblDataLatMinimum
            'add small margin to longitude range
            dblPlotZRange = Cos(dblPlotLatCenter * PI / 180) * 111194.9 * Max(dblPlotLonRange, dblPlotLatRange) * 1.5

            'create colors 
            strTrajectoryColor = HexColor(txtTrajectoryColor.BackColor, nudOpacity.Value / 100)

            ' Assigns the Decimal control value to an Integer through implicit conversion, which
            ' Option Strict Off allows; the value was checked to be at least 1 above.
            intLineWidth = nudTrajectoryWidth.Value

            ' Clamped mode (index 0) writes altitude 0. The other modes copy the height text
            ' unparsed into every coordinate triple that does not take altitude from the data.
            If cboAltitudeMode.SelectedIndex = 0 Then
                strAltitude = "0"
            Else
                strAltitude = txtHeight.Text.Trim
            End If

            sbpStatus.Text = "Plotting results to Google Earth..."
            sbMain.Refresh()

            ' The KML root is built by hand. Results of CreateNode are kept as parents for further
            ' children, while the CreateElement calls add leaf values under them.
            xmlKml = docKml.CreateNode(XmlNodeType.Element, "kml", Nothing)
            docKml.AppendChild(xmlKml)
            CreateAttribute(docKml, xmlKml, "xmlns", "http://earth.google.com/kml/2.0")

            'create Folder element for points
            nodeKml = CreateNode(docKml, xmlKml, "Folder")
            CreateElement(docKml, nodeKml, "name", strPlotTitle)
            CreateElement(docKml, nodeKml, "visibility", "1")
            CreateElement(docKml, nodeKml, "open", "0")

            ' One Placemark carries the whole trajectory and its own inline Style.
            nodeTrajectoryPlacemark = CreateNode(docKml, nodeKml, "Placemark")
            CreateElement(docKml, nodeTrajectoryPlacemark, "name", "Trajectory")
            CreateElement(docKml, nodeTrajectoryPlacemark, "visibility", "1")

            'output style
            nodeStyle = CreateNode(docKml, nodeTrajectoryPlacemark, "Style")
            'line style
            nodeLine = CreateNode(docKml, nodeStyle, "LineStyle")
            ' Line and polygon styles share one colour, so the walls drawn when extrude is on
            ' match the line.
            CreateElement(docKml, nodeLine, "color", strTrajectoryColor)
            CreateElement(docKml, nodeLine, "width", intLineWidth.ToString)
            'poly style
            nodePoly = CreateNode(docKml, nodeStyle, "PolyStyle")
            CreateElement(docKml, nodePoly, "color", strTrajectoryColor)
            CreateElement(docKml, nodePoly, "fill", "1")

            'create coordinates string
            strCoordinates = ""
            ' Each vertex is written as longitude,latitude,altitude, with a space between
            ' vertices, for example "-3.1,55.9,0 -3.2,55.8,0".
            For row = 1 To intRecordsPresent
                If blnIsTrajectoryZ Then
                    ' In Z mode each vertex takes its altitude from the data, and the altitude
                    ' field is not used. KML numbers take a point as the decimal separator.
                    strCoordinates += dblData(1, row).ToString(CultureInfo.InvariantCulture) & "," & dblData(2, row).ToString(CultureInfo.InvariantCulture) & "," & dblData(3, row).ToString(CultureInfo.InvariantCulture) & " "
                Else
                    strCoordinates += dblData(1, row).ToString(CultureInfo.InvariantCulture) & "," & dblData(2, row).ToString(CultureInfo.InvariantCulture) & "," & strAltitude & " "
                End If
            Next
            ' Removes the trailing space left by the last vertex.
            strCoordinates = strCoordinates.TrimEnd
            nodeTrajectoryLine = CreateNode(docKml, nodeTrajectoryPlacemark, "LineString")
            'altitude mode
            Select Case cboAltitudeMode.SelectedIndex
                Case 0
                    CreateElement(docKml, nodeTrajectoryLine, "altitudeMode", "clampedToGround")
                    CreateElement(docKml, nodeTrajectoryLine, "tessellate", "1")

                Case 1
                    CreateElement(docKml, nodeTrajectoryLine, "altitudeMode", "relativeToGround")
                    CreateElement(docKml, nodeTrajectoryLine, "tessellate", "1")

                Case 2
                    CreateElement(docKml, nodeTrajectoryLine, "altitudeMode", "absolute")
                    CreateElement(docKml, nodeTrajectoryLine, "tessellate", "0")
            End Select

            'extrude?
            If chkExtrude.Checked Then
                ' Extrude set to 1 joins each vertex to the ground.
                CreateElement(docKml, nodeTrajectoryLine, "extrude", "1")
            Else
                CreateElement(docKml, nodeTrajectoryLine, "extrude", "0")
            End If


            CreateElement(docKml, nodeTrajectoryLine, "coordinates", strCoordinates)

            ' LookAt sits inside the Folder beside the Placemark; tilt 0 and heading 0 give a
            ' straight-down view with north at the top.
            nodeTrajectoryLookAt = CreateNode(docKml, nodeKml, "LookAt")
            CreateElement(docKml, nodeTrajectoryLookAt, "longitude", dblPlotLonCenter.ToString(CultureInfo.InvariantCulture))
            CreateElement(docKml, nodeTrajectoryLookAt, "latitude", dblPlotLatCenter.ToString(CultureInfo.InvariantCulture))
            CreateElement(docKml, nodeTrajectoryLookAt, "range", dblPlotZRange.ToString(CultureInfo.InvariantCulture))
            CreateElement(docKml, nodeTrajectoryLookAt, "tilt", "0")
            CreateElement(docKml, nodeTrajectoryLookAt, "heading", "0")

            'do we launch Google Earth or write the kml to disk? 
            If strKmlFile = "" Then
                ' With the default empty path the document goes to LaunchGE; any other value is
                ' passed to XmlDocument.Save as the output file path.
                LaunchGE(docKml)
            Else
                docKml.Save(strKmlFile)
            End If

            sbpStatus.Text = ""
            sbMain.Refresh()
            CursorDefault()

        Catch ex As Exception
            ' Any failure from parsing, equation evaluation, XML building or saving ends here; the
            ' status text and cursor are reset before the message.
            sbpStatus.Text = ""
            CursorDefault()
            MessageBox.Show("Error creating plot." & vbCrLf & vbCrLf & ex.Message, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Plots Google symbols.
    ''' </summary>
    Private Sub PlotGoogleSymbol(Optional ByVal strKmlFile As String = "")
        ' The same free-version gate applies to symbol plots and returns before any input is read.
        If m_blnFree Then
            MessageBox.Show("Graduated symbol plots are not enabled in the free version.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try

            Dim intRecordsPresent As Integer
            Dim sngIgnoreValue As Single
            ' True when a fourth column drives symbol colour; symbol size always follows the third
            ' column.
            Dim blnSymbolsVaryZ As Boolean
            Dim clrSymbolColorMinimum As Color
            Dim clrSymbolColorMaximum As Color
            Dim clrGradientColor As Color
            Dim cCalc As mcCalc

            Dim dblDataLonMinimum As Double
            Dim dblDataLonMaximum As Double
            Dim dblDataValue1 As Double
            Dim dblDataValue2 As Double
            Dim dblDataValue3 As Double
            Dim dblDataValue4 As Double

            Dim dblDataLatMinimum As Double
            Dim dblDataLatMaximum As Double

            Dim dblDataValue1Minimum As Double
            Dim dblDataValue1Maximum As Double
            Dim dblDataValue2Minimum As Double
            Dim dblDataValue2Maximum As Double
            ' dblValueArray holds kept records as fields 1 to 4 (X, Y, Z and W); strValueArray
            ' holds each record's label at the same record index.
            Dim dblValueArray(,) As Double
            Dim dblSymbolArray(,) As Double
            Dim strValueArray() As String
            Dim strValue1 As String
            Dim strValue2 As String
            Dim intDataColumnX, intDataColumnY, intDataColumnZ, intDataColumnW, intDataLabelColumn As Integer
            Dim row As Integer
            Dim i As Integer

            Dim docKml As XmlDocument
            Dim xmlKml As XmlNode
            Dim nodeKml, nodeStyle, nodeLine, nodePoly, nodeSymbol, nodePlacemark As XmlNode
            Dim nodeLookAt, nodeOuterBoundary, nodeCoordinates As XmlNode

            Dim strTitle As String
            Dim dblPlotLonCenter As Single
            Dim dblPlotLatCenter As Single
            Dim dblPlotLonRange As Single
            Dim dblPlotLatRange As Single
            Dim dblPlotZRange As Single

            Dim strCoordinates As String
            Dim strGradientColor As String
            Dim strAltitude As String
            Dim sngSymbolSizeMinimum As Single
            Dim sngSymbolSizeMaximum As Single
            Dim sngSymbolSize As Single
            Dim strInvalid As String

            Dim dblDataValue3Equation As Double
            Dim dblDataValue4Equation As Double
            Dim strDataValue3Equation As String
            Dim strDataValue4Equation As String
            Dim strEquation As String
            Dim strValueX As String
            Dim strValueY As String
            Dim strValueZ As String
            Dim strValueW As String

            intRecordsPresent = 0
            sngIgnoreValue = 0
            blnSymbolsVaryZ = False
            cCalc = New mcCalc

            docKml = New XmlDocument

            strTitle = txtTitle.Text.Trim
            If strTitle = "" Then strTitle = "Graduated Symbol Map"

            If cboSymbolVariation.SelectedIndex = 1 Then blnSymbolsVaryZ = True

            ' Both sizes must parse, both must be above zero, and the minimum must not exceed the
            ' maximum; for example, a minimum of 5 and a maximum of 2 is rejected. All messages
            ' are shown together.
            If IsNumeric(txtSymbolSizeMin.Text) And IsNumeric(txtSymbolSizeMax.Text) Then
                sngSymbolSizeMinimum = CSng(txtSymbolSizeMin.Text)
                sngSymbolSizeMaximum = CSng(txtSymbolSizeMax.Text)
                If sngSymbolSizeMinimum <= 0 Or sngSymbolSizeMaximum <= 0 Then strInvalid += "Symbol sizes must be > 0." & vbCrLf
                If sngSymbolSizeMinimum > sngSymbolSizeMaximum Then strInvalid += "Minimum symbol size must be <= maximum symbol size." & vbCrLf
            Else
                strInvalid += "Invalid symbol size(s)." & vbCrLf
            End If

            If strInvalid <> "" Then
                MessageBox.Show(strInvalid, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            CursorWait()
            sbpStatus.Text = "Reading data..."
            sbMain.Refresh()

            If chkDataIgnore.Checked Then sngIgnoreValue = CSng(txtDataIgnore.Text) 'Get value for ignore
            If chkEquation.Checked Then strEquation = txtEquation.Text.Trim.ToUpper 'Get equation variable

            intDataColumnX = GetDataColumn(grdDataColumns.GetData(1, 1).ToString)
            intDataColumnY = GetDataColumn(grdDataColumns.GetData(2, 1).ToString)
            ' Unlike the trajectory, the symbol plot always requires the third mapped column.
            intDataColumnZ = GetDataColumn(grdDataColumns.GetData(3, 1).ToString)
            If blnSymbolsVaryZ Then intDataColumnW = GetDataColumn(grdDataColumns.GetData(4, 1).ToString)

            ' GetLabelColumn returning 0 selects the formatted value as each placemark's name; any
            ' other result names a grid column to copy text from.
            intDataLabelColumn = GetLabelColumn(cboDataLabels.Text)

            ' Header row 0 supplies the value captions used in descriptions. A header of "A" gives
            ' the generic captions; otherwise the first letter is capitalised, so "depth" becomes
            ' "Depth". strValue2 is only read when colours vary.
            If grdData.GetData(0, intDataColumnZ).ToString = "A" Then
                strValue1 = "Value 1"
                strValue2 = "Value 2"
            Else
                strValue1 = grdData.GetData(0, intDataColumnZ).ToString
                strValue1 = Mid(strValue1, 1, 1).ToUpper & Mid(strValue1, 2)

                If blnSymbolsVaryZ Then
                    strValue2 = grdData.GetData(0, intDataColumnW).ToString
                    strValue2 = Mid(strValue2, 1, 1).ToUpper & Mid(strValue2, 2)
                End If
            End If

            With grdData
                ' Both arrays are sized for every grid row and then filled from index 1 with kept
                ' records only.
                ReDim dblValueArray(4, .Rows.Count - 1)
                ReDim strValueArray(.Rows.Count - 1)

                'read data from grid
                For row = 1 To .Rows.Count - 1
                    If Not IsNothing(.GetData(row, intDataColumnX)) Then strValueX = .GetData(row, intDataColumnX).ToString.Trim Else strValueX = ""
                    If Not IsNothing(.GetData(row, intDataColumnY)) Then strValueY = .GetData(row, intDataColumnY).ToString.Trim Else strValueY = ""
                    If Not IsNothing(.GetData(row, intDataColumnZ)) Then strValueZ = .GetData(row, intDataColumnZ).ToString.Trim Else strValueZ = ""
                    If blnSymbolsVaryZ Then
                        If Not IsNothing(.GetData(row, intDataColumnW)) Then strValueW = .GetData(row, intDataColumnW).ToString.Trim Else strValueZ = ""
                    End If

                    'does data look ok?
                    If ((Not blnSymbolsVaryZ) And IsNumeric(strValueX) And IsNumeric(strValueY) And IsNumeric(strValueZ)) Or _
                       (blnSymbolsVaryZ And IsNumeric(strValueX) And IsNumeric(strValueY) And IsNumeric(strValueZ) And IsNumeric(strValueW)) Then
                        ' Rows without numeric X, Y and Z (and W when colours vary) never reach
                        ' this point.
                        dblDataValue1 = CDbl(strValueX)
                        dblDataValue2 = CDbl(strValueY)
                        dblDataValue3 = CDbl(strValueZ)
                        If blnSymbolsVaryZ Then dblDataValue4 = CDbl(strValueW)

                        'if specified, evaluate equation and reassign variables
                        If chkEquation.Checked Then
                            ' The equation changes only the size value and, when colours vary, the
                            ' colour value; longitude and latitude are never transformed.
                            strDataValue3Equation = strEquation.Replace("X", "(" & dblDataValue3.ToString & ")")
                            dblDataValue3Equation = cCalc.evaluate(strDataValue3Equation)
                            dblDataValue3 = dblDataValue3Equation

                            If blnSymbolsVaryZ Then
                                strDataValue4Equation = strEquation.Replace("X", "(" & dblDataValue4.ToString & ")")
                                dblDataValue4Equation = cCalc.evaluate(strDataValue4Equation)
                                dblDataValue4 = dblDataValue4Equation
                            End If
                        End If

                        'if data does not fail ignore test, add data to array
                        If ((Not chkDataIgnore.Checked) Or _
                            (chkDataIgnore.Checked And Not blnSymbolsVaryZ And dblDataValue3 > sngIgnoreValue) Or _
                            (chkDataIgnore.Checked And blnSymbolsVaryZ And dblDataValue3 > sngIgnoreValue And dblDataValue4 > sngIgnoreValue)) Then

                            ' With ignore on, a row is kept only if its size value, and its colour
                            ' value when colours vary, are strictly above the threshold.
                            intRecordsPresent += 1
                            dblValueArray(1, intRecordsPresent) = dblDataValue1
                            dblValueArray(2, intRecordsPresent) = dblDataValue2
                            dblValueArray(3, intRecordsPresent) = dblDataValue3
                            If blnSymbolsVaryZ Then dblValueArray(4, intRecordsPresent) = dblDataValue4

                            If intDataLabelColumn = 0 Then
                                ' Without a label column the name is the size value in scientific
                                ' format; for example, 1234.5 becomes "1.23E+03". Convert.ToString
                                ' turns an empty cell into "".
                                strValueArray(intRecordsPresent) = dblDataValue3.ToString("0.00E+00")
                            Else
                                strValueArray(intRecordsPresent) = Convert.ToString(.GetData(row, intDataLabelColumn)).Trim
                            End If

                            'set maxima and minima
                            If intRecordsPresent = 1 Then
                                ' The first kept record seeds the position bounds and the value
                                ' ranges that later scale size and colour.
                                dblDataLonMinimum = dblDataValue1
                                dblDataLonMaximum = dblDataValue1
                                dblDataLatMinimum = dblDataValue2
                                dblDataLatMaximum = dblDataValue2
                                dblDataValue1Minimum = dblDataValue3
                                dblDataValue1Maximum = dblDataValue3
                                If blnSymbolsVaryZ Then
                                    dblDataValue2Minimum = dblDataValue4
                                    dblDataValue2Maximum = dblDataValue4
                                End If
                            Else
                                dblDataLonMinimum = Min(dblDataLonMinimum, dblDataValue1)
                                dblDataLonMaximum = Max(dblDataLonMaximum, dblDataValue1)
                                dblDataLatMinimum = Min(dblDataLatMinimum, dblDataValue2)
                                dblDataLatMaximum = Max(dblDataLatMaximum, dblDataValue2)
                                dblDataValue1Minimum = Min(dblDataValue1Minimum, dblDataValue3)
                                dblDataValue1Maximum = Max(dblDataValue1Maximum, dblDataValue3)
                                If blnSymbolsVaryZ Then
                                    dblDataValue2Minimum = Min(dblDataValue2Minimum, dblDataValue4)
                                    dblDataValue2Maximum = Max(dblDataValue2Maximum, dblDataValue4)
                                End If
                            End If
                        End If
                    End If
                Next

            End With

            'resize array to records present
            ReDim Preserve dblValueArray(4, intRecordsPresent)

            ' No kept rows means nothing to scale or draw, so the grid is shown and the method
            ' returns before building KML.
            If intRecordsPresent = 0 Then
                'show grid
                grdData.Visible = True
                CursorDefault()
                MessageBox.Show("No data to plot.", m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            'find map center and range
            dblPlotLonCenter = (dblDataLonMinimum + dblDataLonMaximum) / 2
            ' The centre and view distance use the same bounding-box rule as the trajectory plot.
            dblPlotLatCenter = (dblDataLatMinimum + dblDataLatMaximum) / 2
            dblPlotLonRange = dblDataLonMaximum - dblDataLonMinimum
            dblPlotLatRange = dblDataLatMaximum - dblDataLatMinimum
            'add small margin to longitude range
            dblPlotZRange = Cos(dblPlotLatCenter * PI / 180) * 111194.9 * Max(dblPlotLonRange, dblPlotLatRange) * 1.5

            'create colors 
            clrSymbolColorMinimum = txtSymbolColorMin.BackColor
            clrSymbolColorMaximum = txtSymbolColorMax.BackColor
            ' When colours do not vary, every symbol uses this single colour built from the
            ' minimum colour box.
            strGradientColor = HexColor(clrSymbolColorMinimum, nudOpacity.Value / 100)
            'get symbol sizes
            sngSymbolSizeMinimum = txtSymbolSizeMin.Text
            sngSymbolSizeMaximum = txtSymbolSizeMax.Text

            ' Polygon vertices have no altitude column here, so every vertex uses this altitude
            ' value.
            If cboAltitudeMode.SelectedIndex = 0 Then
                strAltitude = "0"
            Else
                strAltitude = txtHeight.Text.Trim
            End If

            sbpStatus.Text = "Plotting results to Google Earth..."
            sbMain.Refresh()

            'output KML file
            xmlKml = docKml.CreateNode(XmlNodeType.Element, "kml", Nothing)
            docKml.AppendChild(xmlKml)
            CreateAttribute(docKml, xmlKml, "xmlns", "http://earth.google.com/kml/2.0")

            'create Folder element for symbols
            nodeKml = CreateNode(docKml, xmlKml, "Folder")
            CreateElement(docKml, nodeKml, "name", strTitle)
            CreateElement(docKml, nodeKml, "visibility", "1")
            CreateElement(docKml, nodeKml, "open", "0")

            'output points and descriptions
            For row = 1 To intRecordsPresent
                ' Each kept record becomes its own Placemark, with its own style and polygon.
                dblDataValue1 = dblValueArray(1, row)
                dblDataValue2 = dblValueArray(2, row)
                dblDataValue3 = dblValueArray(3, row)
                If blnSymbolsVaryZ Then dblDataValue4 = dblValueArray(4, row)

                'output placemark
                nodePlacemark = CreateNode(docKml, nodeKml, "Placemark")
                ' The label chosen while reading the grid becomes the placemark name.
                CreateElement(docKml, nodePlacemark, "name", strValueArray(row))
                If Not blnSymbolsVaryZ Then
                    ' The description uses HTML line breaks. Coordinates are shown with four
                    ' decimals, so 12.3 becomes "12.3000"; values appear as computed after any
                    ' equation.
                    CreateElement(docKml, nodePlacemark, "description", _
                                  "Longitude = " & dblDataValue1.ToString("###0.0000") & _
                                  "<br>" & _
                                  "Latitude = " & dblDataValue2.ToString("###0.0000") & _
                                  "<br>" & _
                                  strValue1 & " = " & dblDataValue3.ToString)
                Else
                    CreateElement(docKml, nodePlacemark, "description", _
                                  "Longitude = " & dblDataValue1.ToString("###0.0000") & _
                                  "<br>" & _
                                  "Latitude = " & dblDataValue2.ToString("###0.0000") & _
                                  "<br>" & _
                                  strValue1 & " = " & dblDataValue3.ToString & _
                                  "<br>" & _
                                  strValue2 & " = " & dblDataValue4.ToString)
                End If
                CreateElement(docKml, nodePlacemark, "visibility", "1")

                'output style
                nodeStyle = CreateNode(docKml, nodePlacemark, "Style")
                'line style
                nodeLine = CreateNode(docKml, nodeStyle, "LineStyle")
                ' Every symbol gets a one-pixel outline; FF000000 in KML's colour order is opaque
                ' black.
                CreateElement(docKml, nodeLine, "color", "FF000000")
                CreateElement(docKml, nodeLine, "width", "1")
                'poly style
                nodePoly = CreateNode(docKml, nodeStyle, "PolyStyle")

                If Not blnSymbolsVaryZ Then
                    ' A uniform fill is used when colours do not vary.
                    CreateElement(docKml, nodePoly, "color", strGradientColor)
                Else
                    'color at the value's position in its range
                    ' When every colour value is the same, each symbol takes the maximum colour.
                    clrGradientColor = GetGradientColor(clrSymbolColorMinimum, clrSymbolColorMaximum, If(dblDataValue2Maximum > dblDataValue2Minimum, (dblDataValue4 - dblDataValue2Minimum) / (dblDataValue2Maximum - dblDataValue2Minimum), 1))
                    strGradientColor = HexColor(clrGradientColor, nudOpacity.Value / 100)
                    CreateElement(docKml, nodePoly, "color", strGradientColor)
                End If

                ' Fill is always on, so the symbol shows as a filled polygon.
                CreateElement(docKml, nodePoly, "fill", "1")

                ' Symbol size scales linearly with the value's place in its range. For example,
                ' with sizes 1 to 5 and values from 10 to 20, a value of 15 gives 0.5 * (5 - 1) +
                ' 1 = 3. The smallest value always gets the minimum size and the largest always
                ' gets the maximum; when every value is the same, each symbol gets the maximum.
                sngSymbolSize = If(dblDataValue1Maximum > dblDataValue1Minimum, (dblDataValue3 - dblDataValue1Minimum) / (dblDataValue1Maximum - dblDataValue1Minimum), 1) * (sngSymbolSizeMaximum - sngSymbolSizeMinimum) + sngSymbolSizeMinimum

                'output symbol
                Select Case cboSymbol.SelectedIndex
                    ' The symbol box picks the shape builder. Each builder returns points with
                    ' longitude in row 1 and latitude in row 2, numbered from 1, centred on the
                    ' record's position and sized by sngSymbolSize.
                    Case 0
                        dblSymbolArray = GetCircle(dblDataValue1, dblDataValue2, sngSymbolSize, 108)

                    Case 1
                        dblSymbolArray = GetSquare(dblDataValue1, dblDataValue2, sngSymbolSize)

                    Case 2
                        dblSymbolArray = GetDiamond(dblDataValue1, dblDataValue2, sngSymbolSize)
                End Select

                strCoordinates = ""
                ' Vertices are written with six decimals using the invariant culture, so the
                ' decimal separator is always a point.
                For i = 1 To UBound(dblSymbolArray, 2)
                    strCoordinates += dblSymbolArray(1, i).ToString("###0.000000", CultureInfo.InvariantCulture) & "," & dblSymbolArray(2, i).ToString("###0.000000", CultureInfo.InvariantCulture) & "," & strAltitude & " "
                Next
                'need to close polygon
                strCoordinates += dblSymbolArray(1, 1).ToString("###0.000000", CultureInfo.InvariantCulture) & "," & dblSymbolArray(2, 1).ToString("###0.000000", CultureInfo.InvariantCulture) & "," & strAltitude & " "
                ' A LinearRing must end on its first point, which the line above repeats; the
                ' trailing space is then removed.
                strCoordinates = strCoordinates.TrimEnd
                ' The Polygon is given the same altitude-mode, tessellate and extrude choices as
                ' the trajectory line.
                nodeSymbol = CreateNode(docKml, nodePlacemark, "Polygon")
                'altitude mode
                Select Case cboAltitudeMode.SelectedIndex
                    Case 0
                        CreateElement(docKml, nodeSymbol, "altitudeMode", "clampedToGround")
                        CreateElement(docKml, nodeSymbol, "tessellate", "1")

                    Case 1
                        CreateElement(docKml, nodeSymbol, "altitudeMode", "relativeToGround")
                        CreateElement(docKml, nodeSymbol, "tessellate", "1")

                    Case 2
                        CreateElement(docKml, nodeSymbol, "altitudeMode", "absolute")
                        CreateElement(docKml, nodeSymbol, "tessellate", "0")
                End Select

                'extrude?
                If chkExtrude.Checked Then
                    CreateElement(docKml, nodeSymbol, "extrude", "1")
                Else
                    CreateElement(docKml, nodeSymbol, "extrude", "0")
                End If

                ' The ring is nested under outerBoundaryIs, as KML expects for a polygon outline.
                nodeOuterBoundary = CreateNode(docKml, nodeSymbol, "outerBoundaryIs")
                nodeCoordinates = CreateNode(docKml, nodeOuterBoundary, "LinearRing")
                CreateElement(docKml, nodeCoordinates, "coordinates", strCoordinates)

            Next

            ' A single LookAt is added after all placemarks and centres the view on the whole data
            ' set.
            nodeLookAt = CreateNode(docKml, nodeKml, "LookAt")
            CreateElement(docKml, nodeLookAt, "longitude", dblPlotLonCenter.ToString(CultureInfo.InvariantCulture))
            CreateElement(docKml, nodeLookAt, "latitude", dblPlotLatCenter.ToString(CultureInfo.InvariantCulture))
            CreateElement(docKml, nodeLookAt, "range", dblPlotZRange.ToString(CultureInfo.InvariantCulture))
            CreateElement(docKml, nodeLookAt, "tilt", "0")
            CreateElement(docKml, nodeLookAt, "heading", "0")

            'do we launch Google Earth or write the kml to disk? 
            If strKmlFile = "" Then
                ' An empty path sends the document to LaunchGE; otherwise it is saved to the given
                ' file.
                LaunchGE(docKml)
            Else
                docKml.Save(strKmlFile)
            End If

            sbpStatus.Text = ""
            sbMain.Refresh()
            CursorDefault()

        Catch ex As Exception
            ' Errors anywhere in reading, evaluating or output land here; the status and cursor
            ' are restored before reporting.
            sbpStatus.Text = ""
            CursorDefault()
            MessageBox.Show("Error creating plot." & vbCrLf & vbCrLf & ex.Message, m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

End Class
