''' <summary>
''' Opens the main form and checks what its Load prepares: a data grid of 10000 numbered rows under
''' a lettered header A to Z, the columns grid with its Longitude row, and six plot types with
''' Post's panel shown.
''' </summary>
Public Class MainFormTests
    <Fact>
    Public Sub LoadSetsUpGridsAndPlotTypes()
        Using frm = OpenMain()
            Assert.Equal(10001, frm.grdData.Rows.Count)
            Assert.Equal(27, frm.grdData.Cols.Count)
            Assert.Equal("A", frm.grdData.GetData(0, 1))
            Assert.Equal("Z", frm.grdData.GetData(0, 26))
            Assert.Equal("10000", frm.grdData.GetData(10000, 0))
            Assert.Equal(27, frm.grdDataColumns.Rows.Count)
            Assert.Equal("Longitude", frm.grdDataColumns.GetData(1, 0))
            Assert.Equal("B", frm.grdDataColumns.GetData(2, 1))
            Assert.Equal(6, frm.cboPlotType.Items.Count)
            Assert.Equal("Post", frm.cboPlotType.Text)
            Assert.True(frm.pnlPost.Visible)
        End Using
    End Sub
End Class
