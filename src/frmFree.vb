''' <summary>
''' Keeps the OK button disabled from load until the first tick of tmrRegister, and opens a fixed
''' web address when the link label is clicked.
''' </summary>
Public Class frmFree

	Private Sub frmRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		cmdOK.Enabled = False
		tmrRegister.Enabled = True
	End Sub

	Private Sub tmrRegister_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRegister.Tick
		cmdOK.Enabled = True
	End Sub

	Private Sub llWebsite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llWebsite.LinkClicked
		System.Diagnostics.Process.Start("http://www.mapvendor.example")
	End Sub
End Class
