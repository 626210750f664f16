Option Strict Off
Option Explicit On 

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

End Class
