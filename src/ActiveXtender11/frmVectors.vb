' Edits the items of a CAPE-OPEN array parameter in a grid, where columns 0 to 2 hold name, lower
' bound and upper bound and column 3 holds the editable value. Display stores the parameter,
' enables the edit buttons by mode, has the parent ActiveXtension fill the grid, shows the
' validation status and opens the form. Keys typed in the grid are forwarded to cboEntries. On
' Enter, cboEntries checks the text against the first item's type, writes it to the selected cell
' and pushes the whole value column back through readAndValidate and the parent. Edits set
' somethingChanged, which Display copies to the parent's GridChange once showUp returns. A close
' by the user runs the Exit logic instead, unless kill_Renamed has marked the form as a zombie.
Option Strict Off
Option Explicit On

Imports CAPEOPEN
Imports CapeError

Namespace ActiveXtender11
Friend Class frmVectors
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Owner that stores and validates the vector values, refills the grid and holds export state;
	''' it must be set before Display, which calls it straight away.
	''' </summary>
	Public parent_Renamed As ActiveXtension
	''' <summary>
	''' Passed to every parent call to identify the vector, and used as the prefix of names given to
	''' appended rows.
	''' </summary>
	Public varName As String

	''' <summary>
	''' Supplies status, validation and item specifications; set by Display and released in
	''' Form_Terminate_Renamed.
	''' </summary>
	Private m_param As ICapeParameter
	''' <summary>
	''' A negative value means no limit; see maxVariables.
	''' </summary>
	Private m_maxVariables As Integer

    ''' <summary>
    ''' Last character code seen by cboEntries_KeyPress; 13 (Enter) and 0 both commit the entry.
    ''' </summary>
    Private cboEntriesKeyPressed As Short
	''' <summary>
	''' Cleared by Display and set by append, remove, reset, commit and export, so the parent learns
	''' whether the grid was touched.
	''' </summary>
	Public somethingChanged As Boolean
    ' A zombie will respond to properties, but not to clicks.
    Dim zombie As Boolean
    ''' <summary>
    ''' Replaced by the grid's current editing control each time editing starts, so the WithEvents
    ''' handlers also receive keys typed inside a cell.
    ''' </summary>
    WithEvents fgValuesEntry As New System.Windows.Forms.DataGridViewTextBoxEditingControl


    Private Sub cmdAppend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAppend.Click
        addRow()
    End Sub

    Private Sub cmdExit_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdExit.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Integer division moves the modifier bits down (Shift &H10000, Ctrl &H20000, Alt
        ' &H40000), giving the 1/2/4 shift mask; Ctrl+S, with KeyData &H20053, yields 2.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub


    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        ' One row is always kept, and only the last row can be removed.
        If fgValues.Rows.Count > 1 Then
            fgValues.Rows.RemoveAt(fgValues.Rows.Count - 1)
            somethingChanged = True
        Else
            Beep()
        End If
    End Sub

    Private Function maxVariables() As Integer
        ' A negative limit becomes 99999, which in practice means unlimited for addRow.
        maxVariables = IIf(m_maxVariables < 0, 99999, m_maxVariables)
    End Function

    Private Function greater(ByRef a As Double, ByRef b As Double) As Boolean

        ' True only when a exceeds b by more than 1e-10; a = 1.00000000002 and b = 1 gives False.
        greater = a - b > 0.0000000001

    End Function
    ''' <summary>
    ''' Gathers the text of column 3 into a 0-based string array and hands it to the parent. The
    ''' parent's result string is returned, and callers treat any non-empty result as invalid
    ''' values.
    ''' </summary>
    Private Function readAndValidate() As String
        On Error GoTo errHandler

        ' With no rows the result stays Nothing, whose Len is 0, so callers see it as valid.
        If fgValues.Rows.Count < 1 Then Exit Function

        Dim before(fgValues.Rows.Count - 1) As String
        Dim i As Integer
        Dim msg As String

        ' The counter runs from 1, so each index is shifted down to fill the 0-based array.
        For i = 1 To fgValues.Rows.Count
            before(i - 1) = getTextFromGrid(fgValues, i - 1, 3)
        Next i
        Dim valArray As Object = before
        txtTrace.Text = "Error validating vector"
        readAndValidate = parent_Renamed.PutVectorVariableValues(varName, valArray)
        ' Refreshes the trace from the parameter's status after the parent has stored the values.
        UpdateTraceWindow(txtTrace)
        Exit Function
errHandler:
        txtTrace.BackColor = ColorTranslator.FromOle(hyRED)
        txtTrace.Text = Err.Description
        ' After an error the function returns its text, so callers see the values as not valid.
        readAndValidate = Err.Description
        ' Cleared so that a later read of Err.Description does not show this error again.
        Err.Description = vbNullString

    End Function


    ''' <summary>
    ''' Sets the message and colour together so text and background always show the same status.
    ''' </summary>
    Friend Sub UpdateTraceWindow(ByRef trace As System.Windows.Forms.TextBox)

        trace.Text = getHYMsg()
        trace.BackColor = ColorTranslator.FromOle(getHYColor)

    End Sub

    Private Function getValidMsg() As String

        ' msgs holds error messages from on-line validation
        Dim msgs As String

        ' Validate writes its message into msgs through its ByRef argument; the Boolean it returns
        ' is ignored here.
        m_param.Validate(msgs)

        getValidMsg = msgs

    End Function

    ''' <summary>
    ''' position is 1-based. addRow passes the current row count, so with 2 rows it reads
    ''' ItemsSpecifications(1); types not listed return Nothing.
    ''' </summary>
    Private Function getParamDefault(ByRef position As Integer) As Object

        Dim ip As ICapeParameterSpec
        ip = DirectCast(m_param.Specification, ICapeArrayParameterSpec).ItemsSpecifications(position - 1)

        Select Case ip.Type
            Case CapeParamType.CAPE_REAL
                getParamDefault = CType(ip, ICapeRealParameterSpec).DefaultValue
            Case CapeParamType.CAPE_INT
                getParamDefault = CType(ip, ICapeIntegerParameterSpec).DefaultValue
            Case CapeParamType.CAPE_BOOLEAN
                getParamDefault = CType(ip, ICapeBooleanParameterSpec).DefaultValue
            Case CapeParamType.CAPE_OPTION
                getParamDefault = CType(ip, ICapeOptionParameterSpec).DefaultValue
        End Select


    End Function

    ''' <summary>
    ''' Only real and integer items have bounds; other types return Nothing, which Convert.ToString
    ''' turns into an empty cell.
    ''' </summary>
    Private Function getLowerBound(ByRef position As Integer) As Object


        Dim ip As ICapeParameterSpec
        ip = DirectCast(m_param.Specification, ICapeArrayParameterSpec).ItemsSpecifications(position - 1)

        Select Case ip.Type
            Case CapeParamType.CAPE_REAL
                getLowerBound = CType(ip, ICapeRealParameterSpec).LowerBound
            Case CapeParamType.CAPE_INT
                getLowerBound = CType(ip, ICapeIntegerParameterSpec).LowerBound
        End Select

    End Function
    Private Function getUpperBound(ByRef position As Integer) As Object


        Dim ip As ICapeParameterSpec
        ip = DirectCast(m_param.Specification, ICapeArrayParameterSpec).ItemsSpecifications(position - 1)

        Select Case ip.Type
            Case CapeParamType.CAPE_REAL
                getUpperBound = CType(ip, ICapeRealParameterSpec).UpperBound
            Case CapeParamType.CAPE_INT
                getUpperBound = CType(ip, ICapeIntegerParameterSpec).UpperBound
        End Select


    End Function

    ' Box Status Message
    ' 1 - "Not Validated"
    ' 2 - "Valid: message from valid method" (valid status)
    ' 3 - "Invalid: reason from valid method" (invalid status)

    Friend Function getHYMsg() As String

        Dim hyMsg As String

        Dim vMsg As String

        ' Only the invalid case keeps the validation message, so "Valid" is shown alone even
        ' though Validate is still called.
        Select Case m_param.ValStatus
            Case CapeValidationStatus.CAPE_NOT_VALIDATED
                hyMsg = "Not Validated. "
            Case CapeValidationStatus.CAPE_INVALID
                hyMsg = "Invalid: "
                vMsg = getValidMsg()
            Case CapeValidationStatus.CAPE_VALID
                hyMsg = "Valid"
                getValidMsg()
        End Select

        ' vMsg is filled only for invalid status, e.g. "Invalid: " followed by the parameter's
        ' reason.
        If Len(vMsg) > 0 Then
            hyMsg = hyMsg & vMsg
        End If

        getHYMsg = hyMsg

    End Function

    Friend Function getHYColor() As Integer

        ' The values are OLE colours in BGR order: &HFF is pure red, and &HFFFF combines red and
        ' green into yellow.
        Const clrGreen As Integer = &H8000 ' hex for green
        Const clrRed As Integer = &HFF ' hex for red
        Const clrYellow As Integer = &HFFFF ' hex for yellow

        Dim hyColor As Integer = clrGreen ' a color for the status message
        ' Not validated is shown in yellow, any other status than valid in red.
        If m_param.ValStatus <> CapeValidationStatus.CAPE_VALID Then hyColor = clrRed
        ' Must follow the red check, because it overrides red for the not-validated state.
        If m_param.ValStatus = CapeValidationStatus.CAPE_NOT_VALIDATED Then hyColor = clrYellow

        getHYColor = hyColor

    End Function

    ''' <summary>
    ''' Hides rather than closes, so the form instance and its state can be shown again.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim msg As String
        Dim response As MsgBoxResult

        ' An empty grid keeps the dialog open, with the reason shown in the trace.
        If fgValues.Rows.Count < 1 Then
            txtTrace.Text = "There should be at least 1 item."
            Exit Sub
        End If

        ' Preset to Yes so valid values close the dialog without a question.
        response = MsgBoxResult.Yes
        msg = readAndValidate
        If Len(msg) > 0 Then
            response = MsgBox("The values are not valid because " & msg & ". Do you want to close the dialog anyway?", MsgBoxStyle.YesNo)
        End If

        If response = MsgBoxResult.Yes Then
            Me.Hide()
        End If


    End Sub

    Private Sub cmdResetArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResetArray.Click

        ' Any answer other than No resets every item to its default through the parameter itself.
        If MsgBox("This action will reset all array items." & vbCrLf & "Proceed anyway?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Reset Array") <> MsgBoxResult.No Then
            m_param.Reset()
            somethingChanged = True

            ' now reflect the value changes to the Matrix variables

            parent_Renamed.FillVectorVariableMatrix(varName, fgValues, lblType, lblAdjustFactor)
            parent_Renamed.UpdateTraceWindow(txtTrace, True)

        End If

    End Sub

    Private Sub fgValues_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles fgValues.EditingControlShowing
        ' Implicit narrowing under Option Strict Off; rebinding the WithEvents field moves the
        ' KeyDown and KeyPress handlers to the new editor.
        fgValuesEntry = fgValues.EditingControl
    End Sub

    Private Sub fgValues_KeyDownRedirection(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles fgValues.KeyDown
        ' Keys pressed on the grid outside edit mode take the same path as keys pressed in a cell
        ' editor.
        fgValues_KeyDownEvent(eventSender, eventArgs)

    End Sub

    Private Sub fgValues_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles fgValuesEntry.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Accelerators are handled first, then clipboard keys. Delete only beeps, and every other
        ' key goes to cboEntries, where the value is actually edited.
        If Not accelerators(Me, KeyCode, Shift) Then
            If Not clipboardStroke(fgValues, eventArgs.KeyCode, eventArgs.Shift, eventArgs.Control) Then

                Dim text As String = getSelectedTextFromGrid(fgValues)
                If eventArgs.KeyCode = Keys.Delete Then
                    Beep()
                Else
                    forwardKey(eventArgs.KeyCode, cboEntries)
                End If
            End If
        End If
    End Sub

    '------------------------------------------------------------------------------------------
    '  display parent  form
    '
    '  inputs:  Par ICapeParameter array parameter
    '           WinMode 1 - modal, 2 - modeless, 0 - just reset
    '           maxVariables maximum number of variables
    '           VarMode   0 if Input, 1 if Output  (output will disable some buttons)
    '------------------------------------------------------------------------------------------
    Friend Overloads Sub Display(ByRef par As ICapeParameter, ByRef winMode As Integer, ByRef amaxVariables As Integer, Optional ByRef varMode As CapeParamMode = CapeParamMode.CAPE_INPUT)

        ' Output parameters are read-only, so the buttons that change the array are disabled.
        If varMode = CapeParamMode.CAPE_OUTPUT Then
            cmdAppend.Enabled = False
            cmdRemove.Enabled = False
            cmdResetArray.Enabled = False
        Else
            cmdAppend.Enabled = True
            cmdRemove.Enabled = True
            cmdResetArray.Enabled = True

        End If

        somethingChanged = False
        ' Yellow pending status shows while the grid is filled, until UpdateTraceWindow replaces
        ' it with the real status.
        txtTrace.Text = "Pending to be Validated"
        txtTrace.BackColor = ColorTranslator.FromOle(hyYELLOW)
        m_maxVariables = amaxVariables

        m_param = par

        ' Put parameter values on grid listing

        parent_Renamed.FillVectorVariableMatrix(varName, fgValues, lblType, lblAdjustFactor)
        ' set selected cell in value column
        SelectCell(fgValues, 0, 3)

        ' wait until we have the results of the validation up above

        UpdateTraceWindow(txtTrace)

        ' winMode chooses modal, modeless or just reset, as described above.
        showUp(Me, winMode, False)

        ' Passes on whatever was changed while the dialog was active, as far as showUp waited for
        ' it.
        parent_Renamed.GridChange = somethingChanged


    End Sub

    Private Sub cboEntries_SelectionChangeCommited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEntries.SelectionChangeCommitted
        ' Copies the picked item into the text and commits it as if Enter had been pressed.
        cboEntries.Text = CType(cboEntries.SelectedItem, String)
        Call cboEntries_KeyPress(cboEntries, New System.Windows.Forms.KeyPressEventArgs(ChrW(Keys.Enter)))
    End Sub

    Private Sub cboEntries_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboEntries.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        cboEntriesKeyPressed = KeyAscii
        ' Character 0 also commits, so the values are validated without a real Enter.
        If cboEntriesKeyPressed = 13 Or cboEntriesKeyPressed = 0 Then
            Dim vp As Object
            Dim msg As String
            ' Every entry is checked against the type of the first item only.
            Select Case CType(DirectCast(m_param.Specification, ICapeArrayParameterSpec).ItemsSpecifications(0), ICapeParameterSpec).Type
                Case CapeParamType.CAPE_REAL, CapeParamType.CAPE_INT
                    If Not IsNumeric(cboEntries.Text) Then
                        cboEntries.Text = vbNullString
                        Beep()
                        ' A rejected entry is cleared and skips the write, the validation and the
                        ' refill.
                        GoTo errProg
                    End If
                Case CapeParamType.CAPE_BOOLEAN
                    ' Boolean entries accept numbers or the lowercase words "true" and "false";
                    ' the comparison is case-sensitive, so "True" is cleared.
                    If Not IsNumeric(cboEntries.Text) And cboEntries.Text <> "true" And cboEntries.Text <> "false" Then
                        cboEntries.Text = vbNullString
                        Beep()
                        GoTo errProg
                    End If
            End Select
            ' Empty text leaves the cell as it was, but the column is still sent for validation.
            If Not cboEntries.Text = vbNullString Then
                vp = cboEntries.Text  ' the "new value"
                putTextToSelectedCell(fgValues, vp)
            End If

            msg = readAndValidate
            If msg <> "" Then
                txtTrace.BackColor = ColorTranslator.FromOle(hyRED)
                txtTrace.Text = msg
            End If
            ' Refill shows the values as the parent now holds them, replacing the raw typed text.
            parent_Renamed.FillVectorVariableMatrix(varName, fgValues, lblType, lblAdjustFactor)
            somethingChanged = True

            updateCursor(fgValues)
            fgValues.Select()

        End If
errProg:
        ' Only a 0 character is marked handled; other keys still reach the combo box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Appends a row with the name, bounds and default value from the item specification, unless
    ''' the row limit is reached; somethingChanged is set even when no row is added.
    ''' </summary>
    Public Sub addRow()
        If fgValues.Rows.Count < maxVariables() Then
            Dim aRow(3) As String
            ' For varName "T" with 3 existing rows, the new row is named "T_3".
            aRow(0) = varName & "_" & fgValues.Rows.Count
            aRow(1) = Convert.ToString(getLowerBound(fgValues.Rows.Count))
            aRow(2) = Convert.ToString(getUpperBound(fgValues.Rows.Count))
            aRow(3) = getParamDefault(fgValues.Rows.Count).ToString
            fgValues.Rows.Add(aRow)
        End If
        somethingChanged = True

    End Sub

    ''' <summary>
    ''' Marks the double-clicked row as the variable to export, but only when the parent enables
    ''' logicals and the items are real numbers.
    ''' </summary>
    Private Sub fgValues_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles fgValues.CellDoubleClick
        Dim varExp As String
        varExp = "ArrayExportedVar"
        ' A double click on a header exports nothing.
        If eventArgs.RowIndex < 0 Then Exit Sub
        ' When export is off, the export label is hidden and nothing is assigned.
        If parent_Renamed.EnableLogicals.Value = 0 Then
            lblAdjustFactor.Visible = False
            Exit Sub
        End If
        ' here export separatedly
        ' first check if the array is of an OK type for export

        If CType(DirectCast(m_param.Specification, ICapeArrayParameterSpec).ItemsSpecifications(0), ICapeParameterSpec).Type <> CapeParamType.CAPE_REAL Then
            lblAdjustFactor.Visible = False
            Exit Sub
        End If

        ' Reached only for real-valued items, the one type accepted for export.
        lblAdjustFactor.Visible = True
        ' ExportedIndex is the 0-based row that was double-clicked, whatever the grid's selection.
        parent_Renamed.ExportedIndex = eventArgs.RowIndex

        ' Column 0 holds the item name built by addRow or the parent's fill.
        lblAdjustFactor.Text = "Variable " & getTextFromGrid(fgValues, parent_Renamed.ExportedIndex, 0) & " has been assigned succesfully to " & varExp

        ' Together with ExportedIndex, this tells the parent which item of which vector is
        ' exported.
        parent_Renamed.VarToExport = varName

        somethingChanged = True

    End Sub


    ''' <summary>
    ''' Loads cboEntries with the choices for the first item's type, boolean or option list, and
    ''' clears it for numbers; it then copies the selected cell's text into it.
    ''' </summary>
    Private Sub fgValues_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fgValues.Click
        Dim opParam As ICapeOptionParameterSpec
        Dim ip As ICapeParameterSpec
        ip = DirectCast(m_param.Specification, ICapeArrayParameterSpec).ItemsSpecifications(0)
        Dim vp As Object

        If ip.Type = CapeParamType.CAPE_BOOLEAN Then
            parent_Renamed.GenerateBooleanList(cboEntries)
        ElseIf ip.Type = CapeParamType.CAPE_OPTION Then
            opParam = DirectCast(ip, ICapeOptionParameterSpec)
            vp = opParam.OptionList
            parent_Renamed.OptionListToCombo(cboEntries, vp)
        Else
            cboEntries.Items.Clear()
        End If
        cboEntries.Text = getSelectedTextFromGrid(fgValues)

    End Sub

    Private Sub fgValues_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles fgValues.CellEnter
        ' Keeps the combo text in step with the cell that has just become current.
        cboEntries.Text = getSelectedTextFromGrid(fgValues)
    End Sub

    Private Sub fgValues_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles fgValuesEntry.KeyPress

        Select Case eventArgs.KeyChar
            ' The current cell's value is copied into the combo and committed as if Enter had been
            ' pressed.
            Case Chr(22) 'Ctrl-V
                If Not (fgValues.CurrentCell Is Nothing) Then
                    If Not (fgValues.CurrentCell.Value Is Nothing) Then
                        cboEntries.Text = fgValues.CurrentCell.Value.ToString
                    End If
                End If
                cboEntries_KeyPress(cboEntries, New System.Windows.Forms.KeyPressEventArgs(ChrW(Keys.Enter)))
            ' Copy and cut characters are ignored here and not forwarded to the combo.
            Case Chr(3) 'Ctrl-C copy
            Case Chr(24) ' Ctrl-X cut
            Case Else ' all data to other control
                forwardKeyAscii(eventArgs.KeyChar, cboEntries)
        End Select
    End Sub

    Private Sub fgValues_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles fgValues.CellLeave

        ' Keeps the combo text in step with the grid's selection as the current cell changes.
        cboEntries.Text = getSelectedTextFromGrid(fgValues)
    End Sub

    Private Sub frmVectors_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim cancel As Boolean = eventArgs.Cancel
        ' A user close is cancelled and runs the Exit logic instead, which may hide the form. A
        ' zombie, or any other close reason, closes normally.
        If eventArgs.CloseReason = CloseReason.UserClosing And Not zombie Then
            cancel = True
            cmdExit_Click(cmdExit, New System.EventArgs())
        End If
        eventArgs.Cancel = cancel
    End Sub

    Private Sub cboEntries_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cboEntries.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub cmdAppend_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdAppend.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub cmdRemove_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdRemove.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub

    Friend Sub kill_Renamed()
        ' Setting zombie first lets the following Close pass through FormClosing without being
        ' cancelled.
        zombie = True
        Close()
    End Sub

    Private Sub Form_Terminate_Renamed()
        ' Drops references to the owner and the parameter.
        parent_Renamed = Nothing
        m_param = Nothing
    End Sub

    Private Sub SSTab1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SSTab1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub txtTrace_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtTrace.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub frmVectors_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub cmdResetArray_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdResetArray.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub fgValues_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fgValues.SelectionChanged
        ' Keeps focus in the value column: a click on column 0 of row 2 moves the current cell to
        ' column 3 of row 2.
        If fgValues.CurrentCell IsNot Nothing AndAlso fgValues.CurrentCell.ColumnIndex < 3 Then
            fgValues.CurrentCell = fgValues.Rows(fgValues.CurrentCell.RowIndex).Cells(3)
        End If
    End Sub
End Class
End Namespace
