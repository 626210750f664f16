Imports System.Xml
Imports EARTHLib

Public Class frmFlyover

    Private m_frmMainForm As frmMain
    Private m_dblData(,) As Double 'array with column data
    Private m_objGE As KHInterface 'Google Earth object
    Private m_objViewInfo As KHViewInfo 'View information
    Private m_bln3D As Boolean 'shows that data is 3D
    Private m_intCount As Integer 'total number of points
    Private m_intStep As Integer 'current interval
    Private m_intPosition As Integer 'stores index of current point on the plotted line

    Public Property MainForm() As frmMain
        Get
            Return m_frmMainForm
        End Get
        Set(ByVal Value As frmMain)
            m_frmMainForm = Value
        End Set
    End Property

    Private Sub frmFlyover_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'A Google Earth interface is created in this method and then utilised in the other methods.

        '--------------------------------------------------------------------

        Dim intCount As Integer 'loop counter
        Dim strBuffer As String 'stores column names

        'Minimise mainform
        MainForm.WindowState = FormWindowState.Minimized
        Me.Activate()

        'Make sure Resume and Stop buttons are disabled
        cmdResume.Enabled = False
        cmdStop.Enabled = False

        'Make sure the status is not visible
        fraStatus.Visible = False

        'Fill altitude combo with options
        cboType.Items.Add("Fixed")
        cboType.Items.Add("Variable")
        cboType.SelectedIndex = 0

        'Fill columns combo
        With MainForm.grdData
            For intCount = 1 To .Cols.Count - 1
                'Set column name
                strBuffer = .GetData(0, intCount).ToString
                cboLongitude.Items.Add(strBuffer)
                cboLatitude.Items.Add(strBuffer)
                cboAltitude.Items.Add(strBuffer)
            Next intCount
        End With
        'By default, the longitude, latitude, and altitude columns are the first, second, and third data columns, respectively.
        cboLongitude.SelectedIndex = 0
        cboLatitude.SelectedIndex = 1
        ' With only two data columns the altitude defaults to the last one.
        cboAltitude.SelectedIndex = Math.Min(2, cboAltitude.Items.Count - 1)

        'Fill speed options
        cboSpeed.Items.Add("knots")
        cboSpeed.Items.Add("mph")
        cboSpeed.Items.Add("kph")
        cboSpeed.Items.Add("m/s")
        cboSpeed.SelectedIndex = 0

        'Add heading options
        cboHeading.Items.Add("Fixed")
        cboHeading.Items.Add("Follow trajectory")
        cboHeading.SelectedIndex = 0

        'Create new instance of the google earth interface
        m_objGE = New KHInterfaceClass

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        'Restores the main form and then closes this form

        MainForm.WindowState = FormWindowState.Normal
        Me.Close()

    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        'This method starts the flyover of the datapoints.  Firstly the coordinates of the individual data points
        'are gathered from the data columns.  Then the camera, that is to say Google Earth's internal representation of the viewpoint, pans to the locations.

        '--------------------------------------------------------------
        Dim intCount As Integer 'loop counter
        Dim intLonCol As Integer 'stores column index for Longitude
        Dim intLatCol As Integer 'stores column index for Latitude
        Dim intZCol As Integer 'stores column index for altitude
        Dim intObsCount As Integer = 0 'observation counter
        Dim strMsg As String 'holds warning messages
        Dim objXMLDoc As New XmlDocument 'the XML document
        Dim strX As String 'longitude
        Dim strY As String 'latitude
        Dim strZ As String 'Z-value

        Try

            'Do some input checking
            If strMsg <> "" Then
                MessageBox.Show(strMsg, MainForm.m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            'Clear status output
            rtfStatus.Text = ""

            'Check data type
            If cboType.SelectedIndex = 1 Then m_bln3D = True Else m_bln3D = False

            'Change cursor to hourglass
            Call CursorWait()

            'Loads the column indexes in the variables
            intLonCol = cboLongitude.SelectedIndex + 1
            intLatCol = cboLatitude.SelectedIndex + 1
            If m_bln3D = True Then intZCol = cboAltitude.SelectedIndex + 1

            'Load GRID item values in an array to avoid annoying refreshing and resizing the form
            With MainForm.grdData
                'Dimensioning data array
                ReDim m_dblData(3, .Rows.Count - 1)

                For intCount = 1 To .Rows.Count - 1
                    'Read the coordinate values of the row
                    If IsNothing(.GetData(intCount, intLonCol)) = False Then
                        strX = (.GetData(intCount, intLonCol)).ToString.Trim
                    Else
                        strX = ""
                    End If
                    If IsNothing(.GetData(intCount, intLatCol)) = False Then
                        strY = (.GetData(intCount, intLatCol)).ToString.Trim
                    Else
                        strY = ""
                    End If
                    If m_bln3D = True Then
                        If IsNothing(.GetData(intCount, intZCol)) = False Then
                            strZ = (.GetData(intCount, intZCol)).ToString.Trim
                        Else
                            strZ = ""
                        End If
                    End If
                    'Checks to see if all XYZ variables are non-empty strings that can be converted to numeric values
                    If m_bln3D = False And _
                        IsNumeric(strX) = True And IsNumeric(strY) = True Or _
                        m_bln3D = True And _
                        IsNumeric(strX) = True And IsNumeric(strY) = True And IsNumeric(strZ) = True _
                        Then
                        intObsCount = intObsCount + 1
                        m_dblData(1, intObsCount) = CDbl(strX)
                        m_dblData(2, intObsCount) = CDbl(strY)
                        If m_bln3D = True Then
                            m_dblData(3, intObsCount) = CDbl(strZ)
                        End If
                    End If
                Next intCount
            End With

            'Resetting array size
            ReDim Preserve m_dblData(3, intObsCount)

            'Change cursor to default values
            Call CursorDefault()

            'Quit function if there are fewer than two valid observations, as a flyover needs a line
            If intObsCount < 2 Then
                MessageBox.Show("No data to plot.", MainForm.m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            'Disable buttons
            cmdStart.Enabled = False
            cmdResume.Enabled = False
            cmdStop.Enabled = True
            cmdClose.Enabled = False
            fraOptions.Enabled = False
            fraColumns.Enabled = False

            'Display status flyover is taking place
            fraStatus.Visible = True

            'Shift panel with options to the left
            pnlView.Left = 0

            'Narrow form to the panel
            Me.Width = 312

            'Starting flyover
            m_intCount = intObsCount
            m_intPosition = 1
            ' Position 1 is the start of the first segment. Step 0 makes the first tick reset the
            ' Static distances.
            m_intStep = 0
            tmrFlyover.Interval = CInt(nudRefresh.Value * 1000)
            tmrFlyover.Enabled = True

        Catch objEx As Exception

            MessageBox.Show("An error occurred while starting flyover." & vbNewLine & vbNewLine & objEx.Message, MainForm.m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub

    Private Sub cmdResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResume.Click
        'Resumes flyover after temporary stop

        'Disable buttons
        cmdStart.Enabled = False
        cmdResume.Enabled = False
        cmdStop.Enabled = True
        cmdClose.Enabled = False
        fraOptions.Enabled = False
        fraColumns.Enabled = False

        'Shift panel with options to the left
        pnlView.Left = 0

        'Narrow form to the panel
        Me.Width = 312

        'Start timer again
        tmrFlyover.Interval = CInt(nudRefresh.Value * 1000)
        tmrFlyover.Enabled = True

    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        'Stops the accompanying flyover

        'Stop flyover
        tmrFlyover.Enabled = False

        'Enable some buttons again
        cmdStart.Enabled = True
        cmdResume.Enabled = True
        cmdStop.Enabled = False
        cmdClose.Enabled = True
        fraOptions.Enabled = True
        fraColumns.Enabled = True

        'Shift panel with options to the right
        pnlView.Left = 304
        'Widen form again
        Me.Width = 616

    End Sub

    Private Sub tmrFlyover_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFlyover.Tick
        'Moving along the line from one datapoint to the other.  Firstly, it finds the next segment
        'that needs to be shown and then moves along that segment at certain speed.  The algorithm
        'also accounts for Z-value variations and changes to the heading.
        '------------------------------------------------------------------------

        'Values kept between intervals
        Static dblDistance As Double 'distance travelled along the current line
        ' Static locals keep their values between ticks and across Stop and Resume. Only the first
        ' tick after Start (m_intStep = 1) resets them.
        Static dblLastAlpha As Double 'remaining length of the current line

        'Local variables
        Dim blnComplete As Boolean = False 'determines whether all points have been reached
        Dim sngDistFraction As Single 'fraction of the current line travelled
        Dim dblX1 As Double 'longitude of start point
        Dim dblY1 As Double 'latitude of start point
        Dim sngZ1 As Single 'altitude of start point
        Dim dblX2 As Double 'longitude of end point
        Dim dblY2 As Double 'latitude of end point
        Dim sngZ2 As Single 'altitude of end point
        Dim dblLineLength As Double 'length of current line
        Dim dblX As Double 'longitude
        Dim dblY As Double 'latitude
        Dim sngZ As Single 'altitude
        Dim sngHeading As Single 'heading
        Dim sngTilt As Single 'tilt
        Dim sngSpeed As Single 'speed (m/s)
        Dim sngRefresh As Single 'refresh rate (in seconds)
        Dim dblIntervalDistance As Double 'distance moved per interval (m)
        Dim dblStepDistance As Double 'stores point to point distance temporarily
        Dim dblTotalDistance As Double 'stores cumulated distance temporarily
        Dim strSpeedAmount As String 'temporary holder for formatted speed text
        Dim strSpeedUnit As String 'temporary holder for speed unit
        Dim objXMLDoc As New XmlDocument 'the XML document
        Dim dblLastLon As Double 'longitude of the current point
        Dim dblLastLat As Double 'latitude of the current point
        Dim sngLastZ As Single 'altitude of the current point

        Try

            'Keeping track of number of distance intervals moved
            m_intStep = m_intStep + 1

            'Speed (in meters per second)
            Select Case cboSpeed.SelectedIndex
                Case 0 'Knots
                    sngSpeed = Convert.ToDouble(nudSpeed.Value) * 0.5144
                Case 1 'Miles per hour
                    sngSpeed = Convert.ToDouble(nudSpeed.Value) * 0.447
                Case 2 'Kilometers per hour
                    sngSpeed = Convert.ToDouble(nudSpeed.Value) * 0.2778
                Case 3 'meters per second
                    sngSpeed = Convert.ToSingle(nudSpeed.Value)
            End Select
            sngRefresh = nudRefresh.Value
            ' The timer interval equals the refresh rate, so this is the ground distance per tick.
            ' Example: 100 knots is 51.44 m/s, which at a 1.0 s refresh gives 51.44 m per tick.
            dblIntervalDistance = sngSpeed * sngRefresh

            'Find next segment and line parameters
            Call GetLineParameters(m_intPosition, dblX1, dblY1, sngZ1, dblX2, dblY2, sngZ2, dblLineLength)

            If m_intStep = 1 Then

                'Start at the beginning of the first line
                dblDistance = 0
                dblLastAlpha = 0

            ElseIf dblDistance + dblIntervalDistance <= dblLineLength Then

                'If distance is less then line length then save it for next time
                dblDistance = dblDistance + dblIntervalDistance
                dblLastAlpha = dblLineLength - dblDistance

            Else

                'Otherwise look for the next segment where the entire line can be moved
                dblStepDistance = 0

                While True

                    'Move to the next datapoint index
                    m_intPosition = m_intPosition + 1

                    'Check that data is still available
                    If m_intPosition + 1 > m_intCount Then
                        blnComplete = True
                        Exit While
                    End If

                    'Get next line's parameters
                    Call GetLineParameters(m_intPosition, dblX1, dblY1, sngZ1, dblX2, dblY2, sngZ2, dblLineLength)

                    'And check whether sum of this line's and the last point's distance is enough
                    dblStepDistance = dblStepDistance + dblLineLength
                    ' The test is strictly greater, so a tick ending exactly on a data point keeps
                    ' scanning and starts 0 m into the following segment.
                    If dblStepDistance + dblLastAlpha > dblIntervalDistance Then

                        'If step distance is greater than distance stored in this case then stop scanning
                        'and save the distance travelled along this line
                        dblDistance = dblIntervalDistance - (dblLastAlpha + (dblStepDistance - dblLineLength))
                        dblLastAlpha = dblLineLength - dblDistance

                        'A new datapoint value has been found
                        Exit While

                    End If

                End While

            End If

            'Moving along the line.  If scanning reached the last point then assign the end coordinates
            'to the variables.
            If blnComplete = True Then
                ' On completion the camera is put on the end point of the last fetched segment,
                ' which is the final observation.
                sngDistFraction = 1
            Else
                sngDistFraction = dblDistance / dblLineLength
            End If

            'Linear interpolation of x-y-z location
            dblX = dblX1 + (dblX2 - dblX1) * sngDistFraction
            dblY = dblY1 + (dblY2 - dblY1) * sngDistFraction

            'Get actual z-value
            If m_bln3D = True Then
                sngZ = sngZ1 + (sngZ2 - sngZ1) * sngDistFraction
                ' Writing to the NumericUpDown throws if the altitude is outside 0 to 100000, and
                ' the Catch then stops the flyover.
                nudAltitude.Value = sngZ
            Else
                sngZ = nudAltitude.Value
            End If

            'Assigning heading value
            If cboHeading.SelectedIndex = 0 Then
                sngHeading = nudHeading.Value
            Else
                sngHeading = GetHeading(dblX1, dblY1, dblX2, dblY2)
                ' GetHeading can return values down to -180, which nudHeading accepts because its
                ' range is -360 to 360.
                nudHeading.Value = sngHeading
            End If

            'Assigning tilt value which is stored in the form
            sngTilt = nudTilt.Value

            'Remember the current point for the status output
            dblLastLon = dblX
            dblLastLat = dblY
            sngLastZ = sngZ

            'Arrange Google Earth perspective
            Call GetForwardCoordinates(sngHeading, sngTilt, dblX, dblY, sngZ)
            m_objViewInfo = m_objGE.currentView(1)
            m_objViewInfo.Longitude = dblX
            m_objViewInfo.Latitude = dblY
            ' Range is the slant distance returned by GetForwardCoordinates, not the altitude.
            m_objViewInfo.Range = sngZ
            m_objViewInfo.Tilt = sngTilt
            m_objViewInfo.Azimuth = sngHeading
            m_objGE.setView(m_objViewInfo, 1, 1)

            'Show current status
            ' The first tick shows the start point, so the distance counts the ticks after it.
            dblTotalDistance = (m_intStep - 1) * dblIntervalDistance

            'Convert distance into the most relevant unit
            Select Case cboSpeed.SelectedIndex
                Case 0 'Knots
                    'Convert meters to nautical miles
                    strSpeedAmount = (dblTotalDistance * 0.0005399).ToString("#####0.00")
                    strSpeedUnit = "nm"
                Case 1 'Miles per hour
                    strSpeedAmount = (dblTotalDistance * 0.000621).ToString("#####0.00")
                    strSpeedUnit = "miles"
                Case 2 'Kilometers per hour
                    strSpeedAmount = (dblTotalDistance * 0.001).ToString("#####0.00")
                    strSpeedUnit = "km"
                Case 3 'meters per second
                    strSpeedAmount = (dblTotalDistance).ToString("#######0")
                    strSpeedUnit = "meters"
            End Select
            'Write results to the screen
            rtfStatus.Text = "Longitude = " & dblLastLon.ToString("###0.00000") & " °" & vbCrLf & _
            "Latitude = " & dblLastLat.ToString("###0.00000") & " °" & vbCrLf & _
            "Altitude = " & sngLastZ.ToString("########0") & " meters" & vbCrLf & _
            "Heading = " & sngHeading.ToString("###0.00") & " °" & vbCrLf & _
            "Distance = " & strSpeedAmount & " " & strSpeedUnit

            'Check whether last datapoint was reached yet
            If blnComplete = True Then
                ' Goes through the Stop handler so the buttons, panel and form width return to the
                ' idle layout. There is nothing left to resume, so Resume stays off.
                cmdStop.PerformClick()
                cmdResume.Enabled = False
                Exit Sub
            End If

        Catch objEx As Exception

            'Stop flyover first
            cmdStop.PerformClick()
            ' The timer was stopped on the line above, so further ticks cannot raise more errors
            ' while this modal box is open.
            MessageBox.Show("An error occurred while running flyover." & vbNewLine & vbNewLine & objEx.Message, MainForm.m_strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub

    Private Sub GetForwardCoordinates(ByVal sngHeading As Single, ByVal sngTilt As Single, ByRef dblLon As Double, ByRef dblLat As Double, ByRef sngZ As Single)
        'This method finds the coordinates that are located at a certain distance and heading from the
        'current point, so that the tilted camera looks at the current point.

        '---------------------------------
        'sngHeading: Heading towards which the datapoint(s) need(s) to be computed.  Values need to be between 0 and 360 degrees.
        'sngTilt: current camera angle with regard to the vertical.  Values need to be between 0 and 90 degrees.
        'dblLon: current longitude; longitude of new location comes back
        'dblLat: current latitude; latitude of new location comes back
        'sngZ: altitude (in meters); camera range of new location comes back

        'Local variables
        Dim dblTiltRadians As Double
        Dim dblCorrectionAngle As Double
        Dim dblCameraTravelDistance As Double
        Dim dblCameraTravelAngle As Double
        Dim dblPhi2 As Double
        Dim dblLambda2 As Double

        'Convert degrees to radians
        dblLon = dblLon * Math.PI / 180
        dblLat = dblLat * Math.PI / 180
        dblTiltRadians = sngTilt * Math.PI / 180
        sngHeading = sngHeading * Math.PI / 180
        'The method assumes close positioning of the camera to look at the central location.
        dblCorrectionAngle = Math.PI / 2 - dblTiltRadians
        ' With the correction angle at 90° - tilt, the horizontal offset is Z·tan(tilt) and the
        ' slant range is Z/cos(tilt). A point at that range and tilt therefore sits Z above the
        ' current point. Example: Z 3000 m and tilt 60° give 5196 m ahead and a range of 6000 m.
        dblCameraTravelDistance = sngZ / Math.Tan(dblCorrectionAngle)
        sngZ = sngZ / Math.Sin(dblCorrectionAngle)
        ' Arc length divided by the mean earth radius (6371000 m) gives the angular distance in
        ' radians. For example, 5196 m is about 0.000816 rad.
        dblCameraTravelAngle = dblCameraTravelDistance / 6371000 'earth radius in meters
        'Destination point given distance and bearing on a sphere
        dblPhi2 = Math.Asin(Math.Sin(dblLat) * Math.Cos(dblCameraTravelAngle) + Math.Cos(dblLat) * Math.Sin(dblCameraTravelAngle) * Math.Cos(sngHeading))
        dblLambda2 = dblLon + Math.Atan2(Math.Sin(sngHeading) * Math.Sin(dblCameraTravelAngle) * Math.Cos(dblLat), Math.Cos(dblCameraTravelAngle) - Math.Sin(dblLat) * Math.Sin(dblPhi2))

        'Convert radians to degrees
        dblLon = dblLambda2 * 180 / Math.PI
        dblLat = dblPhi2 * 180 / Math.PI

    End Sub

    Private Sub GetLineParameters(ByVal intPosition As Integer, ByRef dblX1 As Double, ByRef dblY1 As Double, ByRef sngZ1 As Single, ByRef dblX2 As Double, ByRef dblY2 As Double, ByRef sngZ2 As Single, ByRef dblLineLength As Double)
        'This procedure collects the parameters of a certain line segment from a data array for the current index.
        'It returns the start and end coordinates as well as the length of the line.

        '----------------
        'intPosition: current index on data array
        'dblX1: longitude of start point (returns value)
        'dblY1: latitude of start point (returns value)
        'sngZ1:  altitude of start point (returns value)
        'dblX2: longitude of end point (returns value)
        'dblY2: latitude of end point (returns value)
        'sngZ2:  altitude of end point (returns value)
        'dblLineLength: length of current line

        'Return data array values
        dblX1 = m_dblData(1, intPosition)
        ' Callers must keep intPosition+1 within the observations.
        dblX2 = m_dblData(1, intPosition + 1)
        dblY1 = m_dblData(2, intPosition)
        dblY2 = m_dblData(2, intPosition + 1)
        ' In fixed mode the Z outputs are left unset, and callers use nudAltitude instead.
        If m_bln3D = True Then
            sngZ1 = m_dblData(3, intPosition)
            sngZ2 = m_dblData(3, intPosition + 1)
        End If

        'Calculating line length
        dblLineLength = GetLonLatDistance(dblX1, dblY1, dblX2, dblY2)

    End Sub

    Private Function GetHeading(ByVal dblLon1 As Double, ByVal dblLat1 As Double, _
    ByVal dblLon2 As Double, ByVal dblLat2 As Double) As Double
        'This method finds the heading from one point to the other.  Take careful note that
        'the azimuth/heading will change as you follow it (clockwise).

        '----------------------
        'dblLon1: longitude of start point
        'dblLat1: latitude of start point
        'dblLon2: longitude of end point
        'dblLat2: latitude of end point

        'Return value: heading from one location to the next (in degrees)

        'Local variables
        Dim dblHeading As Double 'heading

        'Convert degrees to radians
        dblLon1 = dblLon1 * Math.PI / 180
        dblLat1 = dblLat1 * Math.PI / 180
        dblLon2 = dblLon2 * Math.PI / 180
        dblLat2 = dblLat2 * Math.PI / 180

        'Begin arctan conversion
        dblHeading = Math.Atan2(Math.Sin(dblLon2 - dblLon1) * Math.Cos(dblLat2), _
            Math.Cos(dblLat1) * Math.Sin(dblLat2) - _
            Math.Sin(dblLat1) * Math.Cos(dblLat2) * Math.Cos(dblLon2 - dblLon1)) Mod (2 * Math.PI)

        'Convert radians to degrees
        dblHeading = dblHeading * 180 / Math.PI

        'Return value
        Return dblHeading

    End Function

    Private Sub cboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        'Disables/enables option to select the altitude column and altitude controls depending on whether the user selected
        'fixed or variable altitude values

        If cboType.SelectedIndex = 0 Then
            lblAltitude.Visible = False
            cboAltitude.Visible = False
            nudAltitude.Enabled = True
        Else
            lblAltitude.Visible = True
            cboAltitude.Visible = True
            nudAltitude.Enabled = False
        End If

    End Sub

    Private Sub cboHeading_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHeading.SelectedIndexChanged
        'Disables/enables option to manually define the heading, depending on whether the user selected a fixed
        'or variable heading

        If cboHeading.SelectedIndex = 0 Then
            nudHeading.Enabled = True
            nudHeading.DecimalPlaces = 0
        Else
            nudHeading.Enabled = False
            ' Follow mode shows the computed heading with two decimals.
            nudHeading.DecimalPlaces = 2
        End If

    End Sub

    Private Sub nudRefresh_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudRefresh.ValueChanged
        'This method changes the main flyover timer based on the user's input

        tmrFlyover.Interval = nudRefresh.Value * 1000

    End Sub

End Class
