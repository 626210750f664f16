' Starts the main form and provides clipboard-style cut, copy, paste and delete for a C1FlexGrid
' selection, plus a distance between two longitude/latitude points. Cut, copy and delete sort the
' selection corners so their loops always run from top-left to bottom-right. Cut and copy write
' the block as tab-separated columns and line-separated rows, and they record in module state
' whether the selection was a single cell. A later paste reads that flag to decide whether to fill
' its whole target range with one value. The distance routine chains degree-to-radian conversion,
' squared sine, a clamp and arcsine in the haversine formula.
Imports C1.Win.C1FlexGrid

Module Module1
    ''' <summary>
    ''' Written only by GridCut and GridCopy and read by GridPaste, so it keeps its value between
    ''' calls; it is False until the first cut or copy.
    ''' </summary>
    Private mblnSingleCell As Boolean

    Friend Sub Main()
        Application.EnableVisualStyles()
        Application.DoEvents()

        Application.Run(New frmMain())
    End Sub

    Friend Sub CursorDefault()
        Cursor.Current = Cursors.Default
    End Sub

    Friend Sub CursorWait()
        Cursor.Current = Cursors.WaitCursor
    End Sub

    ''' <summary>
    ''' Builds the same clipboard text as GridCopy, then blanks every cell in the selection.
    ''' </summary>
    Friend Sub GridCut(ByRef grd As C1FlexGrid)
        CursorWait()

        Dim i, j As Integer
        Dim intLastRow, intLastCol As Integer
        Dim intTempRow, intTempCol As Integer
        Dim intHold As Integer

        intLastRow = grd.Row
        intLastCol = grd.Col
        intTempRow = grd.RowSel
        intTempCol = grd.ColSel

        ' Checked before sorting the corners; equality does not depend on which corner is which.
        If intLastRow = intTempRow And intLastCol = intTempCol Then
            mblnSingleCell = True
        Else
            mblnSingleCell = False
        End If

        ' A selection dragged upward has RowSel above Row; with Row=5 and RowSel=2 the loops run
        ' over rows 2 to 5.
        If intLastRow > intTempRow Then
            intHold = intLastRow
            intLastRow = intTempRow
            intTempRow = intHold
        End If

        If intLastCol > intTempCol Then
            intHold = intLastCol
            intLastCol = intTempCol
            intTempCol = intHold
        End If

        Dim strData As String
        strData = ""

        For i = intLastRow To intTempRow
            For j = intLastCol To intTempCol
                ' An empty cell adds no text but still gets its tab, so columns stay aligned in
                ' the pasted result.
                If Not IsNothing(grd.GetData(i, j)) Then
                    strData = strData & grd.GetData(i, j).ToString
                Else
                    strData = strData & String.Empty
                End If

                ' Separators go only between cells and between rows, so a 2x2 block becomes
                ' "a<Tab>b<NewLine>c<Tab>d" with nothing trailing.
                If j < intTempCol Then
                    strData = strData & vbTab
                End If
            Next j

            If i < intTempRow Then
                strData = strData & vbNewLine
            End If
        Next i

        ' The text reaches the clipboard before any cell is cleared; cleared cells hold "" rather
        ' than Nothing.
        Clipboard.SetDataObject(strData)

        ' clear grid contents
        grd.Redraw = False
        For i = intLastRow To intTempRow
            For j = intLastCol To intTempCol
                grd.SetData(i, j, "")
            Next j
        Next i
        ' Turning Redraw off during the loop avoids a repaint for each cell.
        grd.Redraw = True

        CursorDefault()
    End Sub

    ''' <summary>
    ''' Same selection sorting and text format as GridCut, but leaves the cells unchanged.
    ''' </summary>
    Friend Sub GridCopy(ByRef grd As C1FlexGrid)
        CursorWait()

        Dim i, j As Integer
        Dim intLastRow, intLastCol As Integer
        Dim intTempRow, intTempCol As Integer
        Dim intHold As Integer

        intLastRow = grd.Row
        intLastCol = grd.Col
        intTempRow = grd.RowSel
        intTempCol = grd.ColSel

        If intLastRow = intTempRow And intLastCol = intTempCol Then
            mblnSingleCell = True
        Else
            mblnSingleCell = False
        End If

        If intLastRow > intTempRow Then
            intHold = intLastRow
            intLastRow = intTempRow
            intTempRow = intHold
        End If

        If intLastCol > intTempCol Then
            intHold = intLastCol
            intLastCol = intTempCol
            intTempCol = intHold
        End If

        Dim strData As String
        strData = ""

        For i = intLastRow To intTempRow
            For j = intLastCol To intTempCol
                If Not IsNothing(grd.GetData(i, j)) Then
                    strData = strData & grd.GetData(i, j).ToString
                Else
                    strData = strData & String.Empty
                End If

                If j < intTempCol Then
                    strData = strData & vbTab
                End If
            Next j

            If i < intTempRow Then
                strData = strData & vbNewLine
            End If
        Next i

        Clipboard.SetDataObject(strData)

        CursorDefault()
    End Sub

    Friend Sub GridPaste(ByRef grd As C1FlexGrid)
        CursorWait()

        Dim clipBoardData As System.Windows.Forms.IDataObject
        clipBoardData = Clipboard.GetDataObject()

        If Not clipBoardData.GetDataPresent(DataFormats.Text) Then
            Exit Sub
        End If

        Dim i, j As Integer
        Dim intLastRow, intLastCol As Integer
        Dim intTempRow, intTempCol As Integer
        Dim intHold As Integer

        intLastRow = grd.Row
        intLastCol = grd.Col
        intTempRow = grd.RowSel
        intTempCol = grd.ColSel

        If intLastRow > intTempRow Then
            intHold = intLastRow
            intLastRow = intTempRow
            intTempRow = intHold
        End If

        If intLastCol > intTempCol Then
            intHold = intLastCol
            intLastCol = intTempCol
            intTempCol = intHold
        End If

        grd.Redraw = False
        ' The active cell moves to the top-left corner because the Clip assignment fills the grid
        ' starting there.
        grd.Row = intLastRow
        grd.Col = intLastCol

        ' A single-cell target is stretched to the grid's last row and column so pasted text with
        ' many rows and columns has room to land.
        If intLastRow = intTempRow And intLastCol = intTempCol Then
            ' not to scroll free, to be able to paste more rows
            grd.RowSel = grd.Rows.Count - 1
            grd.ColSel = grd.Cols.Count - 1
        Else
            ' scroll free for a better visualization
            grd.RowSel = intTempRow
            grd.ColSel = intTempCol
        End If

        Dim strException, strChar As String
        Dim strTransfer As String = ""
        strException = clipBoardData.GetData(DataFormats.Text).ToString

        ' Only line feeds are removed; carriage returns remain as row breaks, so
        ' "a<Tab>b<CR><LF>c" becomes "a<Tab>b<CR>c".
        For i = 1 To Len(strException)
            strChar = Mid(strException, i, 1)
            If Not (strChar = vbLf) And Not (strChar = vbCrLf) Then
                strTransfer = strTransfer & strChar
            End If
        Next i

        grd.Clip = strTransfer

        ' mblnSingleCell is set by the last GridCut or GridCopy, not by this paste's target. When
        ' it is True and the clipboard still holds a single cell (no tab or line break), every
        ' cell in the target range is overwritten with that cell's text.
        If mblnSingleCell And InStr(strTransfer, vbTab) = 0 And InStr(strTransfer, vbCr) = 0 Then
            For i = intLastRow To intTempRow
                For j = intLastCol To intTempCol
                    grd.SetData(i, j, strTransfer)
                Next j
            Next i
        End If

        ' Restores the selection the user had, replacing the range that was stretched for the Clip
        ' assignment.
        grd.Row = intLastRow
        grd.Col = intLastCol
        grd.RowSel = intTempRow
        grd.ColSel = intTempCol

        grd.Redraw = True

        CursorDefault()
    End Sub

    ''' <summary>
    ''' Blanks the sorted selection without touching the clipboard or mblnSingleCell.
    ''' </summary>
    Friend Sub GridDelete(ByRef grd As C1FlexGrid)
        CursorWait()

        Dim i, j As Integer
        Dim intLastRow, intLastCol As Integer
        Dim intTempRow, intTempCol As Integer
        Dim intHold As Integer

        intLastRow = grd.Row
        intLastCol = grd.Col
        intTempRow = grd.RowSel
        intTempCol = grd.ColSel

        If intLastRow > intTempRow Then
            intHold = intLastRow
            intLastRow = intTempRow
            intTempRow = intHold
        End If

        If intLastCol > intTempCol Then
            intHold = intLastCol
            intLastCol = intTempCol
            intTempCol = intHold
        End If

        grd.Redraw = False
        For i = intLastRow To intTempRow
            For j = intLastCol To intTempCol
                grd.SetData(i, j, "")
            Next j
        Next i
        grd.Redraw = True

        CursorDefault()
    End Sub

    ''' <summary>
    ''' Example: two equator points one degree apart give dLon=0.017453, a=7.615e-5, c=0.017453, and
    ''' a distance of about 111,125 in R's unit.
    ''' </summary>
    Public Function GetLonLatDistance(ByVal dblLon1 As Double, ByVal dblLat1 As Double, ByVal dblLon2 As Double, ByVal dblLat2 As Double) As Double
        'Return the distance between two (longitude, latitude) points.
        Dim a, c, dLat, dLon As Double
        Dim R As Double = 6367000

        dLon = AsRadians(dblLon2) - AsRadians(dblLon1)
        dLat = AsRadians(dblLat2) - AsRadians(dblLat1)

        a = Sin2(dLat / 2) + Math.Cos(AsRadians(dblLat1)) * Math.Cos(AsRadians(dblLat2)) * Sin2(dLon / 2)
        ' The clamp keeps rounding from pushing the value past 1, where Arcsin would take the
        ' square root of a negative number.
        c = 2 * Arcsin(GetMin(1, Math.Sqrt(a)))

        GetLonLatDistance = R * c

    End Function

    Private Function AsRadians(ByVal dblDegrees As Double) As Double
        'Convert the given angle in degrees to radians=degrees*PI/180
        AsRadians = dblDegrees * 0.017453292519943278

    End Function

    ''' <summary>
    ''' Uses the identity sin²x = (1 − cos 2x) / 2; for x = π/6 this gives (1 − 0.5) / 2 = 0.25,
    ''' which is 0.5².
    ''' </summary>
    Private Function Sin2(ByVal dblX As Double) As Double
        'Return the square of the SIN of the given angle (radians).
        Sin2 = (1 - Math.Cos(2 * dblX)) / 2

    End Function

    ''' <summary>
    ''' Computes Atan(x / √(1 − x²)). At x = 1 the division gives +Infinity and Atan returns π/2, so
    ''' the clamped value from GetLonLatDistance still yields c = π.
    ''' </summary>
    Private Function Arcsin(ByVal dblX As Double) As Double
        'Return the arc-SIN of a given value (radians)
        Arcsin = Math.Atan(dblX / Math.Sqrt(-dblX * dblX + 1))

    End Function

    ''' <summary>
    ''' When the two values are equal, dblX is returned.
    ''' </summary>
    Private Function GetMin(ByVal dblX As Double, ByVal dblY As Double) As Double
        'Return the smaller of 2 numbers.
        If dblX <= dblY Then
            GetMin = dblX
        Else
            GetMin = dblY
        End If

    End Function
End Module
