Imports System.Linq

''' <summary>Plot to Google Earth, and the flyover that moves Google Earth's camera.</summary>
Public Class GoogleEarthTests
    <Fact>
    Public Sub PlotToGoogleEarthHandsTheSavedKmlToTheOpener()
        ' The desktop opener is replaced for this test by one that records what it was handed.
        Dim strBin As String = Path.Combine(WorkDir, "bin")
        Dim strHanded As String = Path.Combine(WorkDir, "handed.txt")
        Directory.CreateDirectory(strBin)
        File.WriteAllText(Path.Combine(strBin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & strHanded & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(strBin, "xdg-open")).WaitForExit()
        File.Delete(strHanded)
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", strBin & ":" & strPath)
        Try
            Using frm = PlotTests.OpenWithData()
                frm.miPlotGoogle.PerformClick()
            End Using
            Dim watch As Stopwatch = Stopwatch.StartNew()
            While Not File.Exists(strHanded) And watch.ElapsedMilliseconds < 10000
                Threading.Thread.Sleep(100)
            End While
            Dim strKml As String = File.ReadAllText(strHanded).Trim()
            Assert.Equal(WorkDir, Path.GetDirectoryName(strKml))
            Dim doc As New XmlDocument
            doc.Load(strKml)
            Assert.Equal(9, doc.GetElementsByTagName("Placemark").Count)
        Finally
            Environment.SetEnvironmentVariable("PATH", strPath)
        End Try
    End Sub

    <Fact>
    Public Sub FlyoverFollowsTheTrackAndStopsAtItsEnd()
        Using frm = OpenMain(), frmF As New ZalbeTra.frmFlyover()
            ' A grid of only two columns, as a two-column file gives.
            CallPrivate(frm, "NewData", 3, 2)
            ' North about 1112 m, then east about 852 m.
            Dim track = {{"10", "40"}, {"10", "40.01"}, {"10.01", "40.01"}}
            For i As Integer = 0 To 2
                frm.grdData.SetData(i + 1, 1, track(i, 0))
                frm.grdData.SetData(i + 1, 2, track(i, 1))
            Next
            frmF.MainForm = frm
            frmF.Show()
            frmF.cboSpeed.SelectedIndex = 3
            frmF.nudSpeed.Value = 500
            frmF.nudTilt.Value = 0
            frmF.cboHeading.SelectedIndex = 1
            frmF.cmdStart.PerformClick()
            Assert.True(frmF.tmrFlyover.Enabled)
            Dim tick = Sub() CallPrivate(frmF, "tmrFlyover_Tick", frmF.tmrFlyover, EventArgs.Empty)
            tick()
            tick()
            ' 500 m north of the start: 500 / 6367000 rad is 0.0045 degrees.
            Assert.Contains("Latitude = 40.00450 °", frmF.rtfStatus.Text)
            Assert.Contains("Heading = 0.00 °", frmF.rtfStatus.Text)
            Assert.Contains("Distance = 500 meters", frmF.rtfStatus.Text)
            tick()
            tick()
            ' The fourth tick passes the corner and follows the second segment's bearing, east.
            Assert.InRange(CDbl(frmF.nudHeading.Value), 89.9, 90.1)
            Assert.Contains("Latitude = 40.01000 °", frmF.rtfStatus.Text)
            tick()
            Assert.Contains("Longitude = 10.01000 °", frmF.rtfStatus.Text)
            Assert.False(frmF.tmrFlyover.Enabled)
            Assert.True(frmF.cmdStart.Enabled)
            Assert.False(frmF.cmdResume.Enabled)
        End Using
    End Sub
End Class
