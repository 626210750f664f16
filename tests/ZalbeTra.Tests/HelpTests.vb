Imports System.Linq

Public Class HelpTests
    <Fact>
    Public Sub AboutShowsNameVersionAndIcon()
        ' The About box is modal, so this timer runs while the click waits. It reads the name,
        ' version and icon, then closes the box with OK; the asserts run once the click returns.
        Using frm = OpenMain(), tmr As New Timer With {.Interval = 100}
            Dim strName As String = Nothing, strVersion As String = Nothing, img As Drawing.Image = Nothing
            AddHandler tmr.Tick, Sub()
                                     Dim frmA = Application.OpenForms.OfType(Of ZalbeTra.frmAbout).FirstOrDefault()
                                     If frmA Is Nothing OrElse Not frmA.Visible Then Return
                                     strName = frmA.lblName.Text
                                     strVersion = frmA.lblVersion.Text
                                     img = frmA.picIcon.Image
                                     frmA.cmdOK.PerformClick()
                                 End Sub
            tmr.Start()
            frm.miHelpAbout.PerformClick()
            Assert.Equal("ZalbeTra", strName)
            Assert.Equal("Version 1.0.0", strVersion)
            ' The icon is checked only by its width, 48 pixels.
            Assert.Equal(48, img.Width)
        End Using
    End Sub
End Class
