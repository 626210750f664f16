' Builds the main form through the designer's InitializeComponent and, on disposal, releases the
' designer's component container before the base Form cleanup runs.
Imports EARTHLib
Imports C1.Win.C1FlexGrid

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	Private m_blnFree As Boolean = True

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit Dispose call, never from the
        ' finalizer.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whether or not components exist.
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
