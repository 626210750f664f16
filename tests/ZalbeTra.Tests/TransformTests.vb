''' <summary>Tools > Transform Data, and the rules of the equation evaluator it and the plots rest on.</summary>
Public Class TransformTests
    <Fact>
    Public Sub TransformDataAppliesTheEquationToNumericCellsOfTheColumn()
        Using frm = OpenMain(), frmT As New ZalbeTra.frmTransform()
            frm.grdData.SetData(1, 2, "100")
            frm.grdData.SetData(2, 2, "-3.5")
            frm.grdData.SetData(3, 2, "n/a")
            frm.grdData.SetData(1, 1, "100")
            frmT.MainForm = frm
            frmT.Show()
            ' Index 1 targets grid column 2, as the checks below show, while index 0 later targets
            ' column 1.
            frmT.cboDataColumn.SelectedIndex = 1
            frmT.txtEquation.Text = "x+50+(x*0.1)"
            frmT.cmdTransform.PerformClick()
            ' 100 + 50 + (100 × 0.1) = 160.
            Assert.Equal("160", frm.grdData.GetData(1, 2))
            ' The expected text uses the same ToString formatting the transform writes back.
            Assert.Equal((-3.5 + 50 - 0.35).ToString, frm.grdData.GetData(2, 2))
            ' Non-numeric text is left unchanged rather than failing the transform.
            Assert.Equal("n/a", frm.grdData.GetData(3, 2))
            Assert.Equal("100", frm.grdData.GetData(1, 1))
            ' A negative value is raised as a whole: (-2)^2.
            frm.grdData.SetData(2, 1, "-2")
            frmT.cboDataColumn.SelectedIndex = 0
            frmT.txtEquation.Text = "x^2"
            frmT.cmdTransform.PerformClick()
            Assert.Equal("4", frm.grdData.GetData(2, 1))
        End Using
    End Sub

    <Fact>
    Public Sub EvaluateFollowsPrecedenceUnaryMinusAndExponentForms()
        Dim calc As New ZalbeTra.mcCalc
        ' Multiplication binds first: 2 + 12.
        Assert.Equal(14, calc.evaluate("2+3*4"))
        Assert.Equal(20, calc.evaluate("(2+3)*4"))
        ' Left-associative: (8/2)/2 = 2, not 8/1.
        Assert.Equal(2, calc.evaluate("8/2/2"))
        Assert.Equal(1, calc.evaluate("5-3-1"))
        ' Right-associative: 2^(3^2) = 2^9 = 512, whereas left-to-right would give 64.
        Assert.Equal(512, calc.evaluate("2^3^2"))
        ' Unary minus applies after the power: -(2^2).
        Assert.Equal(-4, calc.evaluate("-2^2"))
        Assert.Equal(0.5, calc.evaluate("2^-1"))
        Assert.Equal(7, calc.evaluate("-3.5*-2"))
        ' Compared to nine decimal places, since 1E-05 has no exact binary value.
        Assert.Equal(1, calc.evaluate("1E-05*100000"), 9)
        Assert.Equal(300, calc.evaluate("3E+02"))
    End Sub

    <Fact>
    Public Sub EvaluateRejectsMalformedInput()
        Dim calc As New ZalbeTra.mcCalc
        ' Trailing operator, unbalanced parentheses, letters, empty input and a doubled operator
        ' must each throw.
        For Each strBad As String In {"2+", "(2", "2)", "ABC", "", "2**3"}
            Assert.ThrowsAny(Of Exception)(Function() calc.evaluate(strBad))
        Next
    End Sub
End Class
