''' <summary>
''' Applies a formula in X, typed by the user, to one column of the grid on MainForm, which must be
''' set before the form loads. Loading lists the row-0 text of grid column 1 onward, so list
''' position n maps to grid column n + 1. Transform puts each numeric cell's value in place of X,
''' evaluates the text with mcCalc and writes the result back.
''' </summary>
Public Class frmTransform
    Inherits System.Windows.Forms.Form
    Private m_frmMainForm As frmMain
    Property MainForm() As frmMain
        Get
            MainForm = m_frmMainForm
        End Get
        Set(ByVal Value As frmMain)
            m_frmMainForm = Value
        End Set
    End Property
    Private Sub frmTransform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intIndex As Integer

        For intIndex = 1 To MainForm.grdData.Cols.Count - 1
            Me.cboDataColumn.Items.Add(MainForm.grdData.GetData(0, intIndex).ToString())
        Next
        ' Fails if the grid has no column after the index column, because the list is then empty.
        Me.cboDataColumn.SelectedIndex = 0
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmdTransform_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTransform.Click
        'perform the transformation of data on the grid using the given euquation
        Dim objCalc As New mcCalc
        Dim dblData As Double
        Dim intCol As Integer = Me.cboDataColumn.SelectedIndex + 1 'the first col is the indext col.
        Dim intRow As Integer
        Dim strCurEquation As String
        Dim strNewEquation As String = Me.txtEquation.Text.Trim.ToUpper
        Dim strData As String

        With Me.MainForm.grdData
            ' Row 0 holds the headers and is skipped; cells that fail IsNumeric stay unchanged.
            For intRow = 1 To .Rows.Count - 1
                strData = Convert.ToString(.GetData(intRow, intCol)).Trim
                If IsNumeric(strData) Then
                    dblData = CDbl(strData)
                    ' The parentheses keep each value grouped: with "X^2" and a cell of -3, the
                    ' text becomes "(-3)^2". Because the equation was uppercased, a lowercase x is
                    ' replaced as well.
                    strCurEquation = strNewEquation.Replace("X", "(" & dblData.ToString & ")")
                    dblData = objCalc.evaluate(strCurEquation)
                    .SetData(intRow, intCol, dblData.ToString)
                End If
            Next
        End With
    End Sub

End Class
