' Stand-in for ComponentOne's C1FlexGrid (C1.Win.C1FlexGrid), which no registry here serves: a
' small owner-drawn grid on Windows Forms with only the members ZalbeTra calls. Row 0 and column 0
' are fixed header cells that hold data like any other cell.

Public Enum AllowDraggingEnum
    None
End Enum

Public Enum AllowSortingEnum
    None
End Enum

Public Enum HighLightEnum
    WithFocus
End Enum

Public Enum TextAlignEnum
    General
    CenterBottom
End Enum

Public Enum BorderStyleEnum
    Flat
    None
    Inset
End Enum

''' <summary>
''' Unlike C1FlexGrid's RowColEventArgs, this one has no Cancel property, so a BeforeEdit handler
''' cannot stop the edit in this stub.
''' </summary>
Public Class RowColEventArgs
    Inherits EventArgs

    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Col As Integer

    Public Sub New(ByVal intRow As Integer, ByVal intCol As Integer)
        Row = intRow
        Col = intCol
    End Sub
End Class

Public Delegate Sub RowColEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)

Public Class CellBorder
    Public Property Style As BorderStyleEnum
End Class

Public Class CellStyle
    Public Property BackColor As Color = Color.Empty
    Public Property ForeColor As Color = Color.Empty
    Public Property TextAlign As TextAlignEnum
    Public ReadOnly Property Border As New CellBorder
End Class

Public Class CellStyleCollection
    Private ReadOnly m_styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Reads tab-separated entries of the form Name{BackColor:Control;ForeColor:ControlText;...};
    ''' the colours are kept, the other keys are not used here.
    ''' </summary>
    Public Sub New(ByVal strDefinition As String)
        For Each strEntry As String In strDefinition.Split(ControlChars.Tab)
            Dim intBrace As Integer = strEntry.IndexOf("{"c)
            If intBrace <= 0 Then Continue For
            Dim objStyle As CellStyle = Add(strEntry.Substring(0, intBrace))
            For Each strPair As String In strEntry.Substring(intBrace + 1).TrimEnd("}"c).Split(";"c)
                Dim strParts() As String = strPair.Split(":"c)
                If strParts.Length <> 2 Then Continue For
                If strParts(0) = "BackColor" Then objStyle.BackColor = Color.FromName(strParts(1))
                If strParts(0) = "ForeColor" Then objStyle.ForeColor = Color.FromName(strParts(1))
            Next
        Next
    End Sub

    ''' <summary>Hands back the style of that name, made new when there is none yet.</summary>
    Public Function Add(ByVal strName As String) As CellStyle
        Dim objStyle As CellStyle = Nothing
        If Not m_styles.TryGetValue(strName, objStyle) Then
            objStyle = New CellStyle
            m_styles(strName) = objStyle
        End If
        Return objStyle
    End Function
End Class

Public Class Row
    Public Property Visible As Boolean = True
    Friend Data() As Object
    Friend Styles() As CellStyle
End Class

Public Class Column
    Public Property Width As Integer = 85
End Class

Public Class RowCollection
    Private ReadOnly m_grid As C1FlexGrid
    Private m_intFixed As Integer = 1
    Friend ReadOnly Items As New List(Of Row)

    Friend Sub New(ByVal grid As C1FlexGrid)
        m_grid = grid
    End Sub

    Public Property Count As Integer
        Get
            Return Items.Count
        End Get
        Set(ByVal value As Integer)
            If value < Items.Count Then Items.RemoveRange(value, Items.Count - value)
            While Items.Count < value
                Items.Add(New Row With {.Data = New Object(m_grid.Cols.Count - 1) {}})
            End While
            m_grid.Changed()
        End Set
    End Property

    ''' <summary>Rows above this index are header rows: always shown and not editable.</summary>
    Public Property Fixed As Integer
        Get
            Return m_intFixed
        End Get
        Set(ByVal value As Integer)
            m_intFixed = value
            m_grid.Changed()
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Row
        Get
            Return Items(intIndex)
        End Get
    End Property
End Class

Public Class ColumnCollection
    Private ReadOnly m_grid As C1FlexGrid
    Friend ReadOnly Items As New List(Of Column)

    Friend Sub New(ByVal grid As C1FlexGrid)
        m_grid = grid
    End Sub

    Public Property Count As Integer
        Get
            Return Items.Count
        End Get
        Set(ByVal value As Integer)
            If value < Items.Count Then Items.RemoveRange(value, Items.Count - value)
            While Items.Count < value
                Items.Add(New Column)
            End While
            For Each objRow As Row In m_grid.Rows.Items
                ReDim Preserve objRow.Data(value - 1)
                If objRow.Styles IsNot Nothing Then ReDim Preserve objRow.Styles(value - 1)
            Next
            m_grid.Changed()
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Column
        Get
            Return Items(intIndex)
        End Get
    End Property
End Class

<System.ComponentModel.DesignerCategory("Code")>
Public Class C1FlexGrid
    Inherits Control
    Implements System.ComponentModel.ISupportInitialize

    Public Event BeforeEdit As RowColEventHandler
    Public Event CellButtonClick As RowColEventHandler

    Private ReadOnly m_rows As RowCollection
    Private ReadOnly m_cols As ColumnCollection
    Private m_styles As New CellStyleCollection("")
    Private m_intRow As Integer = 1, m_intCol As Integer = 1, m_intRowSel As Integer = 1, m_intColSel As Integer = 1
    Private m_blnRedraw As Boolean = True
    Private m_blnPainting As Boolean
    Private m_blnDragging As Boolean
    Private m_strComboList As String = ""
    Private m_strColumnInfo As String = ""
    Private ReadOnly m_vScroll As New VScrollBar
    Private ReadOnly m_hScroll As New HScrollBar
    Private ReadOnly m_txtEditor As New TextBox With {.Visible = False, .BorderStyle = BorderStyle.None}
    Private ReadOnly m_cboEditor As New ComboBox With {.Visible = False, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly m_btnCell As New Button With {.Visible = False, .Text = "...", .FlatStyle = FlatStyle.System}
    Private m_intEditRow As Integer = -1
    Private m_intEditCol As Integer

    Public Sub New()
        m_rows = New RowCollection(Me)
        m_cols = New ColumnCollection(Me)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        Controls.AddRange(New Control() {m_vScroll, m_hScroll, m_txtEditor, m_cboEditor, m_btnCell})
        AddHandler m_vScroll.ValueChanged, Sub() Invalidate()
        AddHandler m_hScroll.ValueChanged, Sub() Invalidate()
        AddHandler m_txtEditor.KeyDown, AddressOf Editor_KeyDown
        AddHandler m_txtEditor.LostFocus, Sub() FinishEditing(True)
        AddHandler m_cboEditor.SelectionChangeCommitted, Sub() FinishEditing(True)
        AddHandler m_cboEditor.KeyDown, AddressOf Editor_KeyDown
        AddHandler m_btnCell.Click, AddressOf CellButton_Click
        ' A new grid has 10 columns and 50 rows, the first of each fixed.
        m_cols.Count = 10
        m_rows.Count = 50
    End Sub

#Region " Data and selection "

    Public ReadOnly Property Rows As RowCollection
        Get
            Return m_rows
        End Get
    End Property

    Public ReadOnly Property Cols As ColumnCollection
        Get
            Return m_cols
        End Get
    End Property

    Public Function GetData(ByVal intRow As Integer, ByVal intCol As Integer) As Object
        Return m_rows.Items(intRow).Data(intCol)
    End Function

    Public Function SetData(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objValue As Object) As Boolean
        m_rows.Items(intRow).Data(intCol) = objValue
        Repaint()
        ' Always returns True and stores the value as given; C1FlexGrid's SetData returns False
        ' when the value cannot be assigned.
        Return True
    End Function

    Public Sub SetCellStyle(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objStyle As CellStyle)
        With m_rows.Items(intRow)
            If .Styles Is Nothing Then .Styles = New CellStyle(m_cols.Count - 1) {}
            .Styles(intCol) = objStyle
        End With
        Repaint()
    End Sub

    Public Function GetCellStyle(ByVal intRow As Integer, ByVal intCol As Integer) As CellStyle
        Dim objStyles() As CellStyle = m_rows.Items(intRow).Styles
        If objStyles Is Nothing Then Return Nothing
        Return objStyles(intCol)
    End Function

    Public Property Styles As CellStyleCollection
        Get
            Return m_styles
        End Get
        Set(ByVal value As CellStyleCollection)
            m_styles = value
            Repaint()
        End Set
    End Property

    ''' <summary>Setting the cursor row also collapses the selection onto it.</summary>
    Public Property Row As Integer
        Get
            Return m_intRow
        End Get
        Set(ByVal value As Integer)
            FinishEditing(True)
            m_intRow = value
            m_intRowSel = value
            ShowCell(value, m_intCol)
        End Set
    End Property

    Public Property Col As Integer
        Get
            Return m_intCol
        End Get
        Set(ByVal value As Integer)
            FinishEditing(True)
            m_intCol = value
            m_intColSel = value
            ShowCell(m_intRow, value)
        End Set
    End Property

    Public Property RowSel As Integer
        Get
            Return m_intRowSel
        End Get
        Set(ByVal value As Integer)
            m_intRowSel = value
            Repaint()
        End Set
    End Property

    Public Property ColSel As Integer
        Get
            Return m_intColSel
        End Get
        Set(ByVal value As Integer)
            m_intColSel = value
            Repaint()
        End Set
    End Property

    Public Shadows Sub [Select](ByVal intRow As Integer, ByVal intCol As Integer, ByVal intRowSel As Integer, ByVal intColSel As Integer)
        FinishEditing(True)
        m_intRow = intRow
        m_intCol = intCol
        m_intRowSel = intRowSel
        m_intColSel = intColSel
        ShowCell(intRow, intCol)
    End Sub

    ''' <summary>
    ''' Lays tab-separated cells, rows separated by carriage returns, from Row and Col on, inside
    ''' the selection.
    ''' </summary>
    Public WriteOnly Property Clip As String
        Set(ByVal value As String)
            Dim strLines() As String = value.Split(ControlChars.Cr)
            Dim intLines As Integer = strLines.Length
            If intLines > 1 AndAlso strLines(intLines - 1) = "" Then intLines -= 1
            For i As Integer = 0 To intLines - 1
                If Math.Min(m_intRow, m_intRowSel) + i > Math.Max(m_intRow, m_intRowSel) Then Exit For
                Dim strCells() As String = strLines(i).Split(ControlChars.Tab)
                For j As Integer = 0 To strCells.Length - 1
                    If Math.Min(m_intCol, m_intColSel) + j > Math.Max(m_intCol, m_intColSel) Then Exit For
                    SetData(Math.Min(m_intRow, m_intRowSel) + i, Math.Min(m_intCol, m_intColSel) + j, strCells(j))
                Next
            Next
        End Set
    End Property

    Public Property Redraw As Boolean
        Get
            Return m_blnRedraw
        End Get
        Set(ByVal value As Boolean)
            m_blnRedraw = value
            Repaint()
        End Set
    End Property

    ''' <summary>"" edits as text, "A|B|" gives a drop-down of A and B, "..." gives a cell button.</summary>
    Public Property ComboList As String
        Get
            Return m_strComboList
        End Get
        Set(ByVal value As String)
            m_strComboList = If(value, "")
        End Set
    End Property

    ''' <summary>
    ''' These three are only stored; in C1FlexGrid, AllowDragging and AllowSorting let the user move
    ''' columns or rows and sort by clicking a header, which this stub never does.
    ''' </summary>
    Public Property AllowDragging As AllowDraggingEnum
    Public Property AllowSorting As AllowSortingEnum
    Public Property HighLight As HighLightEnum

    ''' <summary>Comma-separated layout; its first field is the column count.</summary>
    Public Property ColumnInfo As String
        Get
            Return m_strColumnInfo
        End Get
        Set(ByVal value As String)
            m_strColumnInfo = value
            Dim intCols As Integer
            If Integer.TryParse(value.Split(","c)(0), intCols) Then m_cols.Count = intCols
        End Set
    End Property

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

#End Region

#Region " Layout and painting "

    Private ReadOnly Property RowHeight As Integer
        Get
            Return Font.Height + 4
        End Get
    End Property

    Friend Sub Changed()
        m_intRow = Math.Max(0, Math.Min(m_intRow, m_rows.Count - 1))
        m_intRowSel = Math.Max(0, Math.Min(m_intRowSel, m_rows.Count - 1))
        m_intCol = Math.Max(0, Math.Min(m_intCol, m_cols.Count - 1))
        m_intColSel = Math.Max(0, Math.Min(m_intColSel, m_cols.Count - 1))
        Repaint()
    End Sub

    Private Sub Repaint()
        If m_blnRedraw And Not m_blnPainting Then
            m_blnPainting = True
            Invalidate()
        End If
    End Sub

    ''' <summary>The visible rows below the fixed ones, in order; the vertical scroll bar moves over them.</summary>
    Private Function ScrollRows() As List(Of Integer)
        Dim lstRows As New List(Of Integer)
        For i As Integer = m_rows.Fixed To m_rows.Count - 1
            If m_rows.Items(i).Visible Then lstRows.Add(i)
        Next
        Return lstRows
    End Function

    Private Function DataArea() As Rectangle
        Dim rect As Rectangle = ClientRectangle
        If m_vScroll.Visible Then rect.Width -= m_vScroll.Width
        If m_hScroll.Visible Then rect.Height -= m_hScroll.Height
        Return rect
    End Function

    ''' <summary>The rows and columns on screen with their top and left edges.</summary>
    Private Sub Arrange(ByVal lstRows As List(Of Integer), ByRef intRows() As Integer, ByRef intTops() As Integer, ByRef intCols() As Integer, ByRef intLefts() As Integer)
        Dim rect As Rectangle = DataArea()
        Dim lstR As New List(Of Integer), lstT As New List(Of Integer)
        Dim lstC As New List(Of Integer), lstL As New List(Of Integer)
        Dim y As Integer = 0
        For i As Integer = 0 To Math.Min(m_rows.Fixed, m_rows.Count) - 1
            If m_rows.Items(i).Visible Then lstR.Add(i) : lstT.Add(y) : y += RowHeight
        Next
        For i As Integer = m_vScroll.Value To lstRows.Count - 1
            If y >= rect.Height Then Exit For
            lstR.Add(lstRows(i)) : lstT.Add(y) : y += RowHeight
        Next
        Dim x As Integer = 0
        If m_cols.Count > 0 Then lstC.Add(0) : lstL.Add(0) : x = m_cols.Items(0).Width
        For j As Integer = 1 + m_hScroll.Value To m_cols.Count - 1
            If x >= rect.Width Then Exit For
            lstC.Add(j) : lstL.Add(x) : x += m_cols.Items(j).Width
        Next
        intRows = lstR.ToArray : intTops = lstT.ToArray : intCols = lstC.ToArray : intLefts = lstL.ToArray
    End Sub

    Private Sub UpdateScrollBars(ByVal lstRows As List(Of Integer))
        Dim intTotalWidth As Integer = 0
        For Each objCol As Column In m_cols.Items
            intTotalWidth += objCol.Width
        Next
        Dim intFixedHeight As Integer = Math.Min(m_rows.Fixed, m_rows.Count) * RowHeight
        Dim blnV As Boolean = intFixedHeight + lstRows.Count * RowHeight > ClientSize.Height
        Dim blnH As Boolean = intTotalWidth > ClientSize.Width - If(blnV, m_vScroll.Width, 0)
        blnV = blnV Or intFixedHeight + lstRows.Count * RowHeight > ClientSize.Height - If(blnH, m_hScroll.Height, 0)
        m_vScroll.Visible = blnV
        m_hScroll.Visible = blnH
        m_vScroll.SetBounds(ClientSize.Width - m_vScroll.Width, 0, m_vScroll.Width, ClientSize.Height - If(blnH, m_hScroll.Height, 0))
        m_hScroll.SetBounds(0, ClientSize.Height - m_hScroll.Height, ClientSize.Width - If(blnV, m_vScroll.Width, 0), m_hScroll.Height)
        Dim intPage As Integer = Math.Max(1, (DataArea.Height - intFixedHeight) \ RowHeight)
        m_vScroll.Maximum = Math.Max(0, lstRows.Count - 1)
        m_vScroll.LargeChange = intPage
        m_vScroll.Value = Math.Max(0, Math.Min(m_vScroll.Value, lstRows.Count - intPage))
        m_hScroll.Maximum = Math.Max(0, m_cols.Count - 2)
        m_hScroll.LargeChange = 1
        If m_hScroll.Value > m_hScroll.Maximum Then m_hScroll.Value = m_hScroll.Maximum
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        m_blnPainting = False
        If Not m_blnRedraw Then Return
        Dim lstRows As List(Of Integer) = ScrollRows()
        UpdateScrollBars(lstRows)
        Dim intRows As Integer() = Nothing, intTops As Integer() = Nothing, intCols As Integer() = Nothing, intLefts As Integer() = Nothing
        Arrange(lstRows, intRows, intTops, intCols, intLefts)
        Dim g As Graphics = e.Graphics
        g.Clear(BackColor)
        For i As Integer = 0 To intRows.Length - 1
            For j As Integer = 0 To intCols.Length - 1
                DrawCell(g, intRows(i), intCols(j), New Rectangle(intLefts(j), intTops(i), m_cols.Items(intCols(j)).Width, RowHeight))
            Next
        Next
        PlaceEditor()
    End Sub

    Private Sub DrawCell(ByVal g As Graphics, ByVal intRow As Integer, ByVal intCol As Integer, ByVal rect As Rectangle)
        ' Only column 0 counts as a fixed column here; C1FlexGrid takes the number of fixed
        ' columns from Cols.Fixed, which this ColumnCollection lacks.
        Dim blnFixed As Boolean = intRow < m_rows.Fixed Or intCol = 0
        Dim blnSelected As Boolean = Not blnFixed AndAlso _
            intRow >= Math.Min(m_intRow, m_intRowSel) AndAlso intRow <= Math.Max(m_intRow, m_intRowSel) AndAlso _
            intCol >= Math.Min(m_intCol, m_intColSel) AndAlso intCol <= Math.Max(m_intCol, m_intColSel) AndAlso _
            Not (intRow = m_intRow And intCol = m_intCol) AndAlso ContainsFocus
        Dim objBase As CellStyle = m_styles.Add(If(blnFixed, "Fixed", If(blnSelected, "Highlight", "Normal")))
        Dim clrBack As Color = If(objBase.BackColor.IsEmpty, If(blnFixed, SystemColors.Control, If(blnSelected, SystemColors.Highlight, BackColor)), objBase.BackColor)
        Dim clrFore As Color = If(objBase.ForeColor.IsEmpty, If(blnSelected, SystemColors.HighlightText, ForeColor), objBase.ForeColor)
        Dim objStyle As CellStyle = GetCellStyle(intRow, intCol)
        If objStyle IsNot Nothing Then
            If Not objStyle.BackColor.IsEmpty Then clrBack = objStyle.BackColor
            If Not objStyle.ForeColor.IsEmpty Then clrFore = objStyle.ForeColor
        End If
        Using brBack As New SolidBrush(clrBack)
            g.FillRectangle(brBack, rect)
        End Using
        Dim objBorder As BorderStyleEnum = If(objStyle Is Nothing, BorderStyleEnum.Flat, objStyle.Border.Style)
        If objBorder = BorderStyleEnum.Inset Then
            ControlPaint.DrawBorder3D(g, rect, Border3DStyle.SunkenOuter)
        ElseIf objBorder = BorderStyleEnum.Flat Then
            g.DrawLine(SystemPens.ControlDark, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
            g.DrawLine(SystemPens.ControlDark, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
        End If
        Dim objValue As Object = GetData(intRow, intCol)
        If objValue IsNot Nothing Then
            Dim intFlags As TextFormatFlags = TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter
            If objStyle IsNot Nothing AndAlso objStyle.TextAlign = TextAlignEnum.CenterBottom Then intFlags = intFlags Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.Bottom
            TextRenderer.DrawText(g, objValue.ToString, Font, Rectangle.Inflate(rect, -2, -1), clrFore, intFlags)
        End If
        If intRow = m_intRow And intCol = m_intCol And Not blnFixed Then
            Using penCursor As New Pen(SystemColors.Highlight, 2)
                g.DrawRectangle(penCursor, rect.X + 1, rect.Y + 1, rect.Width - 3, rect.Height - 3)
            End Using
        End If
    End Sub

    ''' <summary>The screen rectangle of a cell, or an empty one when it is scrolled out of view.</summary>
    Private Function CellBounds(ByVal intRow As Integer, ByVal intCol As Integer) As Rectangle
        Dim intRows As Integer() = Nothing, intTops As Integer() = Nothing, intCols As Integer() = Nothing, intLefts As Integer() = Nothing
        Arrange(ScrollRows(), intRows, intTops, intCols, intLefts)
        Dim i As Integer = Array.IndexOf(intRows, intRow)
        Dim j As Integer = Array.IndexOf(intCols, intCol)
        If i < 0 Or j < 0 Then Return Rectangle.Empty
        Return New Rectangle(intLefts(j), intTops(i), m_cols.Items(intCol).Width, RowHeight)
    End Function

    Private Function HitTest(ByVal pt As Point, ByRef intRow As Integer, ByRef intCol As Integer) As Boolean
        Dim intRows As Integer() = Nothing, intTops As Integer() = Nothing, intCols As Integer() = Nothing, intLefts As Integer() = Nothing
        Arrange(ScrollRows(), intRows, intTops, intCols, intLefts)
        intRow = -1 : intCol = -1
        For i As Integer = 0 To intRows.Length - 1
            If pt.Y >= intTops(i) And pt.Y < intTops(i) + RowHeight Then intRow = intRows(i)
        Next
        For j As Integer = 0 To intCols.Length - 1
            If pt.X >= intLefts(j) And pt.X < intLefts(j) + m_cols.Items(intCols(j)).Width Then intCol = intCols(j)
        Next
        Return intRow >= 0 And intCol >= 0
    End Function

    ''' <summary>Scrolls so that the cell is on screen.</summary>
    Private Sub ShowCell(ByVal intRow As Integer, ByVal intCol As Integer)
        Dim lstRows As List(Of Integer) = ScrollRows()
        Dim intIndex As Integer = lstRows.IndexOf(intRow)
        If intIndex >= 0 And IsHandleCreated Then
            UpdateScrollBars(lstRows)
            If intIndex < m_vScroll.Value Then m_vScroll.Value = intIndex
            If intIndex >= m_vScroll.Value + m_vScroll.LargeChange Then m_vScroll.Value = Math.Min(m_vScroll.Maximum, intIndex - m_vScroll.LargeChange + 1)
            If intCol >= 1 And intCol - 1 < m_hScroll.Value Then m_hScroll.Value = intCol - 1
            If intCol >= 1 And intCol < m_cols.Count Then
                ' The right edge of the cell's column, from the fixed column across the scrolled ones.
                Dim intRight As Integer = m_cols.Items(0).Width
                For j As Integer = m_hScroll.Value + 1 To intCol
                    intRight += m_cols.Items(j).Width
                Next
                While m_hScroll.Value < intCol - 1 And intRight > DataArea.Width
                    intRight -= m_cols.Items(m_hScroll.Value + 1).Width
                    m_hScroll.Value += 1
                End While
            End If
        End If
        Repaint()
    End Sub

#End Region

#Region " Mouse, keys and editing "

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        Dim intRow, intCol As Integer
        If e.Button <> MouseButtons.Left OrElse Not HitTest(e.Location, intRow, intCol) Then Return
        If intRow < m_rows.Fixed Or intCol = 0 Then Return
        Dim blnCurrent As Boolean = intRow = m_intRow And intCol = m_intCol And m_intRowSel = m_intRow And m_intColSel = m_intCol
        If (ModifierKeys And Keys.Shift) = Keys.Shift Then
            RowSel = intRow
            ColSel = intCol
        Else
            [Select](intRow, intCol, intRow, intCol)
        End If
        m_blnDragging = True
        If blnCurrent Then StartEditing(Nothing)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim intRow, intCol As Integer
        If m_blnDragging AndAlso HitTest(e.Location, intRow, intCol) AndAlso intRow >= m_rows.Fixed AndAlso intCol > 0 Then
            If intRow <> m_intRowSel Or intCol <> m_intColSel Then
                RowSel = intRow
                ColSel = intCol
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        m_blnDragging = False
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        StartEditing(Nothing)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        m_vScroll.Value = Math.Max(0, Math.Min(m_vScroll.Maximum - m_vScroll.LargeChange + 1, m_vScroll.Value - Math.Sign(e.Delta) * 3))
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        Repaint()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        Repaint()
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Select Case keyData And Keys.KeyCode
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Enter
                Return True
        End Select
        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        Dim intRow As Integer = m_intRowSel
        Dim intCol As Integer = m_intColSel
        Select Case e.KeyCode
            Case Keys.Enter, Keys.F2
                StartEditing(Nothing)
                Return
            Case Keys.Up : intRow = NextRow(intRow, -1)
            Case Keys.Down : intRow = NextRow(intRow, 1)
            Case Keys.PageUp : intRow = NextRow(intRow, -m_vScroll.LargeChange)
            Case Keys.PageDown : intRow = NextRow(intRow, m_vScroll.LargeChange)
            Case Keys.Left : intCol = Math.Max(1, intCol - 1)
            Case Keys.Right : intCol = Math.Min(m_cols.Count - 1, intCol + 1)
            Case Else
                Return
        End Select
        e.Handled = True
        If e.Shift Then
            m_intRowSel = intRow
            m_intColSel = intCol
            ShowCell(intRow, intCol)
        Else
            [Select](intRow, intCol, intRow, intCol)
        End If
    End Sub

    Private Function NextRow(ByVal intRow As Integer, ByVal intStep As Integer) As Integer
        Dim lstRows As List(Of Integer) = ScrollRows()
        If lstRows.Count = 0 Then Return intRow
        Dim intIndex As Integer = Math.Max(0, lstRows.IndexOf(intRow))
        Return lstRows(Math.Max(0, Math.Min(lstRows.Count - 1, intIndex + intStep)))
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If Not Char.IsControl(e.KeyChar) Then
            StartEditing(e.KeyChar.ToString)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Raises BeforeEdit, whose handler may set ComboList, then opens the editor that ComboList
    ''' names over the cursor cell. Header cells are not edited.
    ''' </summary>
    Private Sub StartEditing(ByVal strTyped As String)
        If m_intRow < m_rows.Fixed Or m_intCol < 1 Or m_intRow >= m_rows.Count Or m_intCol >= m_cols.Count Then Return
        FinishEditing(True)
        RaiseEvent BeforeEdit(Me, New RowColEventArgs(m_intRow, m_intCol))
        m_intEditRow = m_intRow
        m_intEditCol = m_intCol
        Dim strValue As String = Convert.ToString(GetData(m_intRow, m_intCol))
        If m_strComboList = "..." Then
            m_btnCell.Visible = True
            PlaceEditor()
            m_btnCell.Focus()
        ElseIf m_strComboList.Contains("|") Then
            m_cboEditor.Items.Clear()
            For Each strItem As String In m_strComboList.Split("|"c)
                If strItem <> "" Then m_cboEditor.Items.Add(strItem)
            Next
            m_cboEditor.SelectedIndex = m_cboEditor.Items.IndexOf(strValue)
            m_cboEditor.Visible = True
            PlaceEditor()
            m_cboEditor.Focus()
            m_cboEditor.DroppedDown = True
        Else
            m_txtEditor.Text = If(strTyped, strValue)
            m_txtEditor.Visible = True
            PlaceEditor()
            m_txtEditor.Focus()
            m_txtEditor.SelectionStart = m_txtEditor.TextLength
        End If
    End Sub

    Private Sub PlaceEditor()
        If m_intEditRow < 0 Then Return
        Dim rect As Rectangle = CellBounds(m_intEditRow, m_intEditCol)
        m_txtEditor.Bounds = Rectangle.Inflate(rect, -2, -2)
        m_cboEditor.Bounds = rect
        m_btnCell.Bounds = New Rectangle(rect.Right - 22, rect.Top, 22, rect.Height)
    End Sub

    ''' <summary>Closes the editor, keeping its text in the cell when blnKeep is set.</summary>
    Private Sub FinishEditing(ByVal blnKeep As Boolean)
        If m_intEditRow < 0 Then Return
        Dim intRow As Integer = m_intEditRow
        m_intEditRow = -1
        If blnKeep And m_txtEditor.Visible Then SetData(intRow, m_intEditCol, m_txtEditor.Text)
        If blnKeep And m_cboEditor.Visible And m_cboEditor.SelectedIndex >= 0 Then SetData(intRow, m_intEditCol, m_cboEditor.SelectedItem.ToString)
        Dim blnFocus As Boolean = ContainsFocus
        m_txtEditor.Visible = False
        m_cboEditor.Visible = False
        m_btnCell.Visible = False
        If blnFocus Then Focus()
        Repaint()
    End Sub

    Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Enter
                FinishEditing(True)
            Case Keys.Escape
                FinishEditing(False)
            Case Keys.Up, Keys.Down
                If sender Is m_cboEditor Then Return
                FinishEditing(True)
                OnKeyDown(e)
            Case Else
                Return
        End Select
        e.Handled = True
    End Sub

    Private Sub CellButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intRow As Integer = m_intEditRow
        If intRow < 0 Then Return
        RaiseEvent CellButtonClick(Me, New RowColEventArgs(intRow, m_intEditCol))
        FinishEditing(False)
    End Sub

#End Region

End Class
