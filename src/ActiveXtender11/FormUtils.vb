' Helpers for Windows Forms grids and lists: keyboard clipboard handling for a DataGridView,
' bounds-checked reading and writing of cell text, filling and searching combo or list boxes,
' colouring rows or cells, and moving the current cell down a row. clipboardStroke sends key
' chords to the private copy, cut and paste routines. Paste goes through putTextToSelectedCell,
' and cut is a copy followed by clearing the current cell. Both updateCursor overloads end in
' SelectCell. Failures while colouring or selecting list items go to popUpError.
Namespace ActiveXtender11
Module FormUtils
    ''' <summary>
    ''' Copy cut and paste behavior to a grid
    ''' </summary>
    Function clipboardStroke(ByRef grid As DataGridView, ByRef KeyCode As Short, ByRef shift As Boolean, ByRef control As Boolean) As Boolean
        ' Starts as handled. Only a key pressed without Control that matches no combination
        ' returns False, so every Control chord counts as handled, even one that does nothing.
        clipboardStroke = True

        ' This test comes first, so Control+Shift+Insert copies rather than pastes.
        If (control And (KeyCode = Keys.C Or KeyCode = Keys.Insert)) Then 'Copy
            EditCopy(grid)
        ElseIf (control And KeyCode = Keys.X) Or (shift And KeyCode = Keys.Delete) Then 'Cut
            EditCut(grid)
        ElseIf (control And KeyCode = Keys.V) Or (shift And KeyCode = Keys.Insert) Then 'Paste
            EditPaste(grid)
        ElseIf Not control Then
            clipboardStroke = False
        End If
    End Function

    Private Sub EditCut(ByRef grid As DataGridView)
        ' The copy must run before the delete, or the clipboard would receive the already-emptied
        ' value.
        EditCopy(grid)
        EditDelete(grid)
    End Sub

    Private Sub EditCopy(ByRef grid As DataGridView)
        If Not grid.CurrentCell Is Nothing Then
            ' With no current cell or a Nothing value the clipboard keeps its old contents.
            If Not grid.CurrentCell.Value Is Nothing Then
                My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(grid.CurrentCell.Value.ToString)
            End If
        End If
    End Sub

    Private Sub EditPaste(ByRef grid As DataGridView)
        ' Carriage returns and line feeds are removed, so "a" CR LF "b" pastes as "ab" into one
        ' cell. The text goes to the first selected cell, which may differ from the current cell.
        Dim val As String = My.Computer.Clipboard.GetText.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "")
        putTextToSelectedCell(grid, val)
    End Sub

    Private Sub EditDelete(ByRef grid As DataGridView)
        ' The cell that EditCopy copied, so a cut empties what it put on the clipboard.
        If Not grid.CurrentCell Is Nothing Then grid.CurrentCell.Value = String.Empty
    End Sub

    ''' <summary>
    ''' change the foreground color of a grid or list's cell or row
    ''' </summary>
    Public Sub SetFontCellColor(ByRef arow As Integer, ByRef acol As Integer, ByRef acolor As Color, ByRef grid As DataGridView, Optional ByRef CellColor As Boolean = False)
        On Error GoTo FailSub
        If IsNothing(CellColor) Then CellColor = False
        ' Without the flag the whole row takes the colour; with it only the cell.
        If Not CellColor Then grid.Rows(arow).DefaultCellStyle.ForeColor = acolor : Exit Sub

        Dim acell As DataGridViewCell = grid.Rows(arow).Cells(acol)
        ' A fresh style is assigned, which replaces any style set on that cell before. Only
        ' ForeColor is set on it.
        Dim oStyle As New DataGridViewCellStyle
        oStyle.ForeColor = acolor
        acell.Style = oStyle

        Exit Sub

' An error here, for example a row or column index out of range, comes to this label.
FailSub:
        popUpError(100, "setting cell color", "SetFontCellColor")
    End Sub

    Function selectListBox(ByRef List As Object, ByRef itemText As String, Optional ByRef mapping As Object = Nothing) As Short
        On Error GoTo FailSub
        ' Without a mapping, each entry is compared with itemText after both pass through CaseId.
        ' With a mapping, findPosition gives the index.
        Dim i As Integer
        If IsNothing(mapping) Then
            selectListBox = -1
            For i = 0 To List.Items.Count - 1
                If CaseId(List.List(i)) = CaseId(itemText) Then
                    selectListBox = i
                    Exit For
                End If
            Next
        Else
            selectListBox = findPosition(mapping, itemText)
        End If
        ' With no match the result is -1 and the list's selection is left as it was.
        If selectListBox = -1 Then Exit Function
        List.SelectedListIndex = selectListBox
        Exit Function
FailSub:
        popUpError(100, "selectListBox", Nothing)
    End Function

    ''' <summary>
    ''' get current selected cell text from a grid
    ''' </summary>
    Function getSelectedTextFromGrid(ByRef grid As DataGridView) As String
        ' An empty selection and a Nothing value both give an empty string.
        If grid.SelectedCells.Count = 0 Then
            getSelectedTextFromGrid = String.Empty
            Exit Function
        End If

        If grid.SelectedCells(0).Value Is Nothing Then
            getSelectedTextFromGrid = String.Empty
            Exit Function
        Else
            getSelectedTextFromGrid = grid.SelectedCells(0).Value.ToString
        End If
    End Function

    Public Function getTextFromGrid(ByRef grid As DataGridView, row As Integer, col As Integer) As String
        ' An index out of range and an empty cell both return an empty string, so callers cannot
        ' tell them apart.
        If row >= 0 AndAlso row < grid.Rows.Count AndAlso col >= 0 AndAlso col < grid.Rows(row).Cells.Count Then
            If Not grid.Rows(row).Cells(col).Value Is Nothing Then
                getTextFromGrid = grid.Rows(row).Cells(col).Value.ToString
            Else
                getTextFromGrid = String.Empty
            End If
        Else
            getTextFromGrid = String.Empty
        End If
    End Function

    Public Sub putTextToGrid(ByRef grid As DataGridView, row As Integer, col As Integer, ByRef text As String)
        ' Indexes out of range are ignored without any error.
        If row >= 0 AndAlso row < grid.Rows.Count AndAlso col >= 0 AndAlso col < grid.Rows(row).Cells.Count Then grid.Rows(row).Cells(col).Value = text
    End Sub

    Public Sub putTextToSelectedCell(ByRef grid As DataGridView, ByRef text As String)
        If grid.SelectedCells.Count > 0 Then grid.SelectedCells(0).Value = text
    End Sub

    Public Sub putComboFromArray(ByRef comboOrList As Object, ByRef arr As Object)
        ' When varLength reports zero, the existing items stay untouched and are not cleared.
        If varLength(arr, Nothing) = 0 Then Exit Sub

        comboOrList.Items.Clear()

        Dim i As Integer

        ' Using LBound to UBound also handles arrays that do not start at zero.
        For i = LBound(arr) To UBound(arr)
            comboOrList.Items.Add(arr(i))
        Next

        If comboOrList.Items.Count > 0 Then comboOrList.SelectedIndex = 0
    End Sub

    Function findInCombo(ByRef comboOrList As ComboBox, ByRef toFind As String) As Short
        ' toFind is ByRef, so the caller's string is upper-cased as well.
        toFind = toFind.ToUpper

        ' The function result is the loop counter. With no match the loop leaves it at Count, for
        ' example 3 for three items, and the next line turns that into -1.
        For findInCombo = 0 To comboOrList.Items.Count - 1
            If toFind = comboOrList.Items(findInCombo).ToString.ToUpper Then Exit For
        Next

        If findInCombo = comboOrList.Items.Count Then findInCombo = -1
    End Function

    ''' <summary>
    ''' move curent cursor down one row from the current cell.
    ''' if we are of the bottom of the page, scroll down one line
    ''' </summary>
    Public Sub updateCursor(ByRef grid As DataGridView)
        If Not grid.CurrentCell Is Nothing Then
            updateCursor(grid, grid.CurrentCell.RowIndex, grid.CurrentCell.ColumnIndex)
        Else
            ' With no current cell the move starts from 0, so a grid with two or more rows lands
            ' on row 1.
            updateCursor(grid, 0, 0)
        End If
    End Sub

    Public Sub updateCursor(ByRef grid As DataGridView, row As Integer, col As Integer)
        ' On the last row the row stays the same. With 5 rows, row 4 stays 4 and that cell is
        ' reselected.
        If (row < grid.Rows.Count - 1) Then row = row + 1
        SelectCell(grid, row, col)
        grid.Select()
    End Sub

    Public Sub SelectCell(ByRef grid As DataGridView, row As Integer, col As Integer)
        ' The column is checked against Columns.Count, and a position out of range leaves the
        ' current cell unchanged.
        If row >= 0 AndAlso row < grid.Rows.Count AndAlso col >= 0 AndAlso col < grid.Columns.Count Then
            grid.CurrentCell = grid.Rows(row).Cells(col)
        End If
    End Sub

End Module
End Namespace
