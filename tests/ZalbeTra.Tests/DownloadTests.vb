Imports System.Linq

''' <summary>
''' Binding port 0 lets the system pick a free port. Stopping the listener at once leaves that port
''' number for the server process, which gets it as its argument below.
''' </summary>
Public Class DownloadTests
    <Fact>
    Public Sub DownloadStitchesTilesSavesTheImageAndCachesTheTiles()
        ' The stand-in server listens on a free port, and the service address setting points there.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim intPort As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        ZalbeTra.My.MySettings.Default("ZalbeTra_com_terraserver_usa_TerraService") = "http://127.0.0.1:" & intPort & "/TerraService.asmx"
        ' The server runs under mono from the test output folder. Its standard output is
        ' redirected so the lines it prints for each service call can be collected.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TerraServer.exe") & """ " & intPort) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim calls As New List(Of String)
        Using server As Process = Process.Start(psi)
            AddHandler server.OutputDataReceived, Sub(s, e)
                                                      If e.Data IsNot Nothing Then SyncLock calls : calls.Add(e.Data) : End SyncLock
                                                  End Sub
            server.BeginOutputReadLine()
            Dim watch As Stopwatch = Stopwatch.StartNew()
            ' Waits up to 15 s for a first line, as a sign the server is ready, then clears it so
            ' only calls made by the downloads are counted.
            While calls.Count = 0 And watch.ElapsedMilliseconds < 15000
                Threading.Thread.Sleep(100)
            End While
            SyncLock calls : calls.Clear() : End SyncLock
            Dim strJpg As String = Path.Combine(WorkDir, "download.jpg")
            File.Delete(strJpg)
            Try
                Using frm = OpenMain(), dlg As New DialogAnswerer(strJpg)
                    ' Emptying the tile cache makes the first download fetch every tile from the
                    ' server.
                    For Each strTile In Directory.GetFiles(Path.Combine(WorkDir, "Cache"), "*.jpg")
                        File.Delete(strTile)
                    Next
                    frm.txtImageWest.Text = "-100" : frm.txtImageEast.Text = "-99.96"
                    frm.txtImageSouth.Text = "40" : frm.txtImageNorth.Text = "40.03"
                    frm.cboScale.SelectedIndex = 4
                    CallPrivate(frm, "DownloadImage")
                    Assert.Empty(dlg.Messages)
                    Assert.Equal(strJpg, frm.txtImageFile.Text)
                    ' About 3.4 km by 3.3 km at 16 m a pixel.
                    Using img = Drawing.Image.FromFile(strJpg)
                        Assert.InRange(img.Width, 205, 220)
                        Assert.InRange(img.Height, 200, 215)
                    End Using
                    ' Each tile fetched stays in the cache, and each one needs one GetTile call,
                    ' so the file count must equal the call count.
                    Dim intTiles As Integer = Directory.GetFiles(Path.Combine(WorkDir, "Cache"), "T1-S4-Z14-*.jpg").Length
                    Assert.InRange(intTiles, 4, 9)
                    SyncLock calls
                        Assert.Equal(intTiles, calls.Where(Function(c) c.StartsWith("GetTile")).Count())
                        calls.Clear()
                    End SyncLock
                    ' Second run: the save dialog gets the same name again, and with every tile
                    ' cached, only the area lookup reaches the server.
                    dlg.FileNames.Enqueue(strJpg)
                    File.Delete(strJpg)
                    CallPrivate(frm, "DownloadImage")
                    Assert.True(File.Exists(strJpg))
                    ' Gives the output reader time to deliver late lines before the list is
                    ' checked.
                    Threading.Thread.Sleep(200)
                    SyncLock calls
                        Assert.Equal({"GetAreaFromPt answered"}, calls)
                    End SyncLock
                    ' With no service at the address, the failure is reported.
                    free.Start()
                    ZalbeTra.My.MySettings.Default("ZalbeTra_com_terraserver_usa_TerraService") = "http://127.0.0.1:" & CType(free.LocalEndpoint, Net.IPEndPoint).Port & "/TerraService.asmx"
                    free.Stop()
                    CallPrivate(frm, "DownloadImage")
                    Assert.StartsWith("Error creating map.", Assert.Single(dlg.Messages))
                End Using
            Finally
                server.Kill()
            End Try
        End Using
    End Sub
End Class
