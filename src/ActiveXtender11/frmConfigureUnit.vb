' Edits a CAPE-OPEN unit through one dialog with connection, variable and adjustable grids and a
' shared entry combo, cboEntries. Display fills the grids through parent_Renamed. Selecting a cell
' records its row and column and loads matching choices into the combo, and keys typed in a grid
' are forwarded to that combo. Enter in the combo checks the text and writes it back through the
' parent (Connect or PutVariableValue), then refills the grid and the trace box. A user close only
' hides the form unless kill_Renamed ran first, and array parameters are edited in a separate
' frmVectors dialog.
#Region "Imports statements"
Imports CapeOpen
#End Region

Namespace ActiveXtender11
Partial Friend Class frmConfigureUnit

#Region "Private member variables"
	''' <summary>
	''' Vector editor for array parameters: created in the Load handler, shown modally by
	''' fgVariables_enterDblClick, and shut down through its own kill_Renamed in
	''' Form_Terminate_Renamed.
	''' </summary>
	Private vectFrm As frmVectors
	''' <summary>
	''' Character code of the last key pressed in cboEntries; only codes 13 (Enter) and 0 start a
	''' commit in cboEntries_KeyPress.
	''' </summary>
	Private cboEntriesKeyPressed As Short
	''' <summary>
	''' Trace text saved when txtTrace is clicked, so keystrokes that are not accelerators can put
	''' the box back to this value.
	''' </summary>
	Private m_traceText As String
    ''' <summary>
    ''' When False, a user close is turned into a hide; kill_Renamed sets it to True so that Close
    ''' really closes the form.
    ''' </summary>
    Private zombie As Boolean
    ''' <summary>
    ''' Lets Display open the unit's own editor automatically only on the first showing.
    ''' </summary>
    Private m_alreadyDisplayed As Boolean
#End Region

    ''' <summary>
    ''' Form_Initialize_Renamed runs after InitializeComponent, so the form starts in the non-zombie
    ''' state.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Form_Initialize_Renamed()
    End Sub

#Region "Methods"
#Region "Public methods"
    ''' <summary>
    ''' Owning extension object; every grid fill, connection, parameter and trace call on this form
    ''' goes through it, so it must be set before Load and Display.
    ''' </summary>
    Public parent_Renamed As ActiveXtension
    ''' <summary>
    ''' Row and column of the last selected connections cell, refreshed by the click, cell-enter,
    ''' cell-leave and key-press handlers and read when Enter commits or Escape restores the combo
    ''' text.
    ''' </summary>
    Public colfgConnections, rowfgConnections As Integer
    ''' <summary>
    ''' Backing field for the last selected row of fgVariables; it and the column field play the
    ''' same role for the variables grid as the connection fields above.
    ''' </summary>
    Dim _rowfgvariables As Integer
    Public Property rowfgVariables() As Integer
        Get
            rowfgVariables = _rowfgvariables
        End Get
        Set(ByVal Value As Integer)
            _rowfgvariables = Value
        End Set
    End Property
    Dim _colfgVariables As Integer
    Public Property colfgVariables() As Integer
        Get
            colfgVariables = _colfgVariables
        End Get
        Set(ByVal Value As Integer)
            _colfgVariables = Value
        End Set
    End Property
    ''' <summary>
    ''' Commits the combo text as the stream attached to one connections row. Columns 0, 1 and 2 of
    ''' that row hold the port name, port type and direction, and the chosen cell receives the
    ''' stream name. An empty combo leaves both the grid and the parent untouched.
    ''' </summary>
    Private Sub updateMatrix(ByRef grid As System.Windows.Forms.DataGridView, ByRef row As Integer, ByRef Col As Integer)
        Dim portTypeText As String = getTextFromGrid(grid, row, 1)
        Dim portDir As String = getTextFromGrid(grid, row, 2)
        Dim portName As String = getTextFromGrid(grid, row, 0)

        ' Example: with "S1" in the combo, "S1" is written into the cell, the parent is asked to
        ' connect the port to S1, and then the whole matrix is rebuilt from the parent's state.
        If Not (cboEntries.Text = vbNullString) Then
            'updates the associated stream selection
            Dim currentMatter As String = cboEntries.Text
            putTextToGrid(grid, row, Col, cboEntries.Text)
            ' Connect is given the text already stored in currentMatter, so the refill that
            ' follows cannot change the name that gets connected.
            parent_Renamed.Connect(portDir, portTypeText, portName, currentMatter)
            parent_Renamed.FillConnectionsMatrix(grid)
            Call parent_Renamed.UpdateTraceWindow(txtTrace, True)
        End If

    End Sub

    ''' <summary>
    ''' Escape puts back the value stored in the grid cell the combo is editing. Up and Down are
    ''' swallowed so that the arrow keys do not step through the combo's items.
    ''' </summary>
    Private Sub cboEntries_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cboEntries.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData keeps the modifier flags above bit 16, so this division gives Shift=1, Control=2
        ' and Alt=4; for example, Ctrl+Shift gives 3.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Select Case KeyCode
            ' Tab 0 is connections and tab 1 is variables; the stored row and column pick the cell
            ' whose text is restored before focus goes back to its grid.
            Case System.Windows.Forms.Keys.Escape 'escape key
                If SSTab1.SelectedIndex = 0 Then
                    'update cboentries
                    cboEntries.Text = getTextFromGrid(fgConnections, rowfgConnections, colfgConnections)
                    fgConnections.Focus()
                ElseIf SSTab1.SelectedIndex = 1 Then
                    'update cboEntries
                    cboEntries.Text = getTextFromGrid(fgVariables, rowfgVariables, colfgVariables)
                    fgVariables.Focus()
                Else
                    'should not happen
                    KeyCode = accelerators(Me, KeyCode, Shift)
                End If

            ' Setting Handled is what stops the combo from moving its selection; clearing the
            ' local KeyCode has no effect outside this method.
            Case System.Windows.Forms.Keys.Up
                KeyCode = 0
                eventArgs.Handled = True

            Case System.Windows.Forms.Keys.Down
                KeyCode = 0
                eventArgs.Handled = True

        End Select
    End Sub

    ''' <summary>
    ''' Commits a typed or picked value when the key is Enter. On the variables tab the text is
    ''' first checked against the parameter's type; a bad value is cleared with a beep and nothing
    ''' is written. Errors raised by the parent calls are shown in the trace box instead of being
    ''' raised further.
    ''' </summary>
    Private Sub cboEntries_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboEntries.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        'reads used defined values from the entry ComboBox
        cboEntriesKeyPressed = KeyAscii
        ' The condition reduces to "key is 13 or 0". Enter (13) gives Not(False And True) = True
        ' and commits; 'a' (97) gives Not(True And True) = False and is left for the combo to
        ' handle normally.
        If Not ((Not (cboEntriesKeyPressed = 13)) And cboEntriesKeyPressed <> 0) Then
            On Error GoTo errLine
            'enter key
            Dim PinValue As Object = Nothing
            Dim pinName As String = Nothing
            If (SSTab1.SelectedIndex = 0) Then
                'user has selected to set the first value
                updateMatrix(fgConnections, rowfgConnections, colfgConnections)
                updateCursor(fgConnections, rowfgConnections, colfgConnections)

            ElseIf SSTab1.SelectedIndex = 1 Then
                'the user is editing the pins defs
                pinName = getTextFromGrid(fgVariables, rowfgVariables, 0)
                ' The type comes from the parameter named in column 0 of the selected row; types
                ' not listed here, such as options, are accepted without any check.
                Select Case parent_Renamed.getParamByName(pinName).Specification.Type
                    Case CapeParamType.CAPE_BOOLEAN
                        ' Accepts any numeric text or true/false in lower or capitalised form, so
                        ' "1" passes and "yes" is cleared.
                        If (Not IsNumeric(cboEntries.Text) And cboEntries.Text <> "true" And cboEntries.Text <> "false" And cboEntries.Text <> "True" And cboEntries.Text <> "False") Then
                            cboEntries.Text = vbNullString
                            Beep()
                            GoTo done
                        End If

                    Case CapeParamType.CAPE_INT
                        If (Not IsNumeric(cboEntries.Text)) Then

                            cboEntries.Text = vbNullString
                            Beep()
                            GoTo done
                        End If

                    ' Arrays cannot be typed here; the combo shows the array marker and the value
                    ' stays for the vector dialog, reached by double-click or a key in column 5.
                    Case CapeParamType.CAPE_ARRAY
                        cboEntries.Text = "[...]"
                        Beep()
                        GoTo done

                    Case CapeParamType.CAPE_REAL
                        If (Not IsNumeric(cboEntries.Text)) Then

                            cboEntries.Text = vbNullString
                            Beep()
                            GoTo done
                        End If

                End Select

                ' Text that is empty after the checks writes nothing, but the cursor is still put
                ' back below.
                If (cboEntries.Text <> vbNullString) Then
                    PinValue = cboEntries.Text
                    putTextToGrid(fgVariables, rowfgVariables, colfgVariables, PinValue)

                    parent_Renamed.PutVariableValue(pinName, PinValue)
                    ' GridChange is set before FillVariablesMatrix so the refill rebuilds the
                    ' parameter layout, since a new value may change which parameters apply.
                    parent_Renamed.GridChange = True
                    parent_Renamed.FillVariablesMatrix(fgVariables, True)
                    Call parent_Renamed.UpdateTraceWindow(txtTrace, True)

                End If
                updateCursor(fgVariables, rowfgVariables, colfgVariables) 'in every case, restores the gridcursor to its original position
            End If
        End If

' A normal run falls through to here and jumps over the error block, so the trace box is written
' only when an error occurred.
DoneWithEntry:
        GoTo done
' The error text goes to the trace box and Err.Description is cleared afterwards.
errLine:
        txtTrace.Text = Err.Description
        Err.Description = vbNullString
' KeyAscii is not changed anywhere in this method, so Handled is set only when the incoming
' character was already Chr(0).
done:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the parent accepts the name and description in the two text boxes;
    ''' the form is then hidden rather than closed, so it can be shown again later. On a refusal it
    ''' stays visible.
    ''' </summary>
    Private Function exitForm() As Boolean
        exitForm = False
        If Me.parent_Renamed.setIdentification(Me.ComponentName.Text, Me.ComponentDescription.Text) Then
            'writes unit name and description to the com layer
            'hides the dialogue
            Me.Hide()
            exitForm = True
        End If
    End Function

    ''' <summary>
    ''' Shows the text of the chosen unit report. If the list is empty the parent is asked once to
    ''' fill it, and the report is requested only when items exist, so an empty list gives an empty
    ''' text box. On Error Resume Next means failures in these calls go unnoticed.
    ''' </summary>
    Private Sub cboUnitReports_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboUnitReports.SelectedIndexChanged
        On Error Resume Next
        If parent_Renamed Is Nothing Then Exit Sub
        ' Example: with no items, the refresh may add two reports; the count is then 2 and the
        ' selected report is fetched in the same call.
        If cboUnitReports.Items.Count = 0 Then parent_Renamed.refreshUnitReportsList(False)
        Dim currentReportResult As String
        If Not parent_Renamed Is Nothing And cboUnitReports.Items.Count > 0 Then
            currentReportResult = parent_Renamed.requestSelectedUnitReport()
        Else
            currentReportResult = ""
        End If
        txtUnitReport.Text = currentReportResult
    End Sub

    ''' <summary>
    ''' Shows or hides the adjustables grid under fgVariables and copies the choice to the parent's
    ''' EnableLogicals as 1 or 0.
    ''' </summary>
    Private Sub chkAdjust_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAdjust.CheckStateChanged
        ' CheckState converts to Boolean as Unchecked = False and Checked or Indeterminate = True.
        Dim Value As Boolean = chkAdjust.CheckState
        With fgVariables
            If Value Then
                parent_Renamed.EnableLogicals.Value = 1
                ' fgVariables loses the adjustable grid's height plus a 5-pixel gap to make room,
                ' and the uncheck branch gives back exactly that amount.
                .Height = .Height - (Me.fgAdjustable.Height + 5)
                parent_Renamed.FillAdjustablesMatrix(fgAdjustable)
            Else
                parent_Renamed.EnableLogicals.Value = 0
                .Height = .Height + (Me.fgAdjustable.Height + 5)
            End If
        End With
        fgAdjustable.Visible = Value
    End Sub

    Private Sub chkAdjust_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles chkAdjust.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub

    ''' <summary>
    ''' After a Yes, the parent resets every parameter; any text it returns is shown to the user,
    ''' and the variables grid and trace are rebuilt afterwards.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdReset.Click
        'resets all default parameters to default values
        Dim msg As String = "This action will reset all the parameters." + vbCr + vbLf + "Proceed anyway?"
        Dim answer As Short = MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Reset Parameters")
        ' Only Yes continues.
        If answer <> MsgBoxResult.No Then 'not NO
            msg = Me.parent_Renamed.ResetAllParams
            If Len(msg) > 0 Then
                MsgBox(msg)
            End If
            ' The same GridChange then FillVariablesMatrix order as in the Enter commit; the reset
            ' may change which parameters are shown.
            parent_Renamed.GridChange = True 'forces the reorganization of params
            parent_Renamed.FillVariablesMatrix(fgVariables, True)
            Call parent_Renamed.UpdateTraceWindow(txtTrace, True)
        End If
    End Sub

    ''' <summary>
    ''' Chr(0) is not Escape, so a double-click on a row whose column 5 shows the array marker opens
    ''' the vector dialog.
    ''' </summary>
    Private Sub fgVariables_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fgVariables.DoubleClick
        Me.fgVariables_enterDblClick(Chr(0))
    End Sub

    Private Sub Form_Initialize_Renamed()
        zombie = False 'this form is not zombie
    End Sub

    ''' <summary>
    ''' Marks the form as zombie before closing, so the FormClosing handler does not cancel this
    ''' close.
    ''' </summary>
    Friend Sub kill_Renamed()
        zombie = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' A user close of a live form is cancelled and sent through exitForm, which hides the form
    ''' when the identification is accepted. Other close reasons, or a zombie form, close normally.
    ''' </summary>
    Private Sub frmConfigureUnit_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' If exitForm refuses, Cancel is still True, so the form stays open for the name or
        ' description to be corrected.
        If UnloadMode = System.Windows.Forms.CloseReason.UserClosing And Not zombie Then
            Cancel = True
            exitForm()
        End If
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Kills the vector form through its own kill_Renamed so its close is not turned into a hide,
    ''' then drops the references to it and to the parent.
    ''' </summary>
    Private Sub Form_Terminate_Renamed()
        If Not vectFrm Is Nothing Then
            vectFrm.kill_Renamed()
            vectFrm = Nothing
        End If
        Me.parent_Renamed = Nothing
    End Sub

    Private Sub Label5_Click()
    End Sub

    ''' <summary>
    ''' On a tab change the combo is emptied and re-enabled, then reloaded for tab 0 or 1 by running
    ''' that grid's click handler; tabs 2 and 3 have no grid cell to edit, so the combo is disabled.
    ''' </summary>
    Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged
        Static PreviousTab As Short
        PreviousTab = SSTab1.SelectedIndex
        On Error GoTo bye
        ' The items are cleared first so that choices from the previous tab, such as stream names,
        ' never show up on another tab.
        cboEntries.Items.Clear()
        cboEntries.Text = ""
        cboEntries.Enabled = True

        'dialogue tab has changed
        Select Case SSTab1.SelectedIndex
            Case 3
                cboEntries.Enabled = False
            Case 0
                fgConnections_ClickEvent(fgConnections, New System.EventArgs())
            Case 1
                fgVariables_ClickEvent(fgVariables, New System.EventArgs())
            Case 2
                cboEntries.Enabled = False
        End Select

        Exit Sub
bye:
        popUpError(100, "changing dialog tab " & CStr(SSTab1.SelectedIndex), Nothing)
        PreviousTab = SSTab1.SelectedIndex
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the unit's own editor through ICapeUtilities. A return of 0 counts as success; the
    ''' unit is then validated, connections and parameters are refreshed, and the solver is
    ''' triggered. Any other return is passed to TraceCOError.
    ''' </summary>
    Private Sub cmdViewUOInterface_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdViewUOInterface.Click
        'shows the UO pop up window (the internal GUI allows you to create
        'connections as well as configure the unit
        'unit port creation
        Dim cci As ICapeUtilities
        Dim editResult As Short
        cci = parent_Renamed.capeunit
        editResult = cci.Edit()
        If (editResult = 0) Then
            'no error code
            'if the Edit completed without error, then unit converged
            'validation is not very useful for an unit producing products per se
            'as opposed to refluxed unit. For refluxed units, validating them early would create errors
            On Error Resume Next
            Dim s As String = Nothing
            ' Validate is reached by late binding on the same object, and On Error Resume Next
            ' above makes any validation failure invisible here.
            CObj(cci).Validate(s)


            ' The editor may have added or removed ports, so GridChange forces the ports to be
            ' rebuilt, and materials left on removed ports are disconnected before the grids are
            ' refilled.
            parent_Renamed.GridChange = True ' forces a ports refresh
            parent_Renamed.DisconnectDanglingMaterials()
            parent_Renamed.FillConnectionsMatrix(fgConnections)
            parent_Renamed.FillVariablesMatrix(fgVariables, True)
            ' The click handler for the visible tab reloads the combo to match the refilled grid;
            ' on other tabs the combo is simply emptied.
            Call parent_Renamed.UpdateTraceWindow(txtTrace, True)
            'fills the grid with updated values

            If SSTab1.SelectedTab Is Me._SSTab1_TabPage0 Then
                Me.fgConnections_ClickEvent(fgConnections, New System.EventArgs())
            ElseIf SSTab1.SelectedTab Is Me._SSTab1_TabPage1 Then
                Me.fgVariables_ClickEvent(fgVariables, New System.EventArgs())
            Else
                cboEntries.Items.Clear()
                cboEntries.Text = ""
            End If

            parent_Renamed.TriggerSolver()
        Else
            parent_Renamed.TraceCOError(Nothing, "")
        End If


    End Sub

    ''' <summary>
    ''' Returns True whenever column 5 of the selected variables row shows the array marker and the
    ''' key is not Escape (27). The caller then treats the key as used, even if the vector form has
    ''' not been created yet or is already visible.
    ''' </summary>
    Private Function fgVariables_enterDblClick(ByRef KeyCode As Char) As Boolean
        'launches the vector frame when a double click occurs on the fgvariables
        Dim varName As String
        Dim pcap As ICapeParameter
        Dim VecSize As Integer
        If getTextFromGrid(fgVariables, rowfgVariables, 5) = "[...]" And KeyCode <> Chr(27) Then
            fgVariables_enterDblClick = True 'detect error signature
            If Not vectFrm Is Nothing Then
                If Not vectFrm.Visible Then
                    'the form has not yet been load or loaded and terminated
                    varName = getTextFromGrid(fgVariables, rowfgVariables, 0)
                    vectFrm.varName = varName
                    pcap = parent_Renamed.getParamByName(varName)
                    ' The dialog's size comes from dimension 0 of the parameter's array
                    ' specification; for example, a ten-element vector gives VecSize = 10.
                    VecSize = CType(pcap.Specification, ICapeArrayParameterSpec).Size(0)

                    With vectFrm
                        ' Shown modally, so the lines below run only after the vector dialog has
                        ' closed.
                        .Display(pcap, FormShowStyle.Modal, VecSize, pcap.Mode)
                    End With
                    Me.Select()
                    ' The trace update uses the dialog's somethingChanged flag, and both the
                    ' variables and adjustables grids are refilled afterwards, since either may
                    ' show the edited values.
                    Call parent_Renamed.UpdateTraceWindow(txtTrace, vectFrm.somethingChanged)
                    parent_Renamed.FillVariablesMatrix(fgVariables, True)
                    parent_Renamed.FillAdjustablesMatrix(fgAdjustable)
                End If
            Else
                'not loaded yet
            End If
        Else
            'we did not process dblclick
        End If
    End Function

    ''' <summary>
    ''' Keys pressed on the grid itself go to the same handler as keys typed into its cell editor.
    ''' </summary>
    Private Sub fgVariables_keyDownRedirection(ByVal eventSender As System.Object, ByVal eventargs As System.Windows.Forms.KeyEventArgs) Handles fgVariables.KeyDown
        fgVariables_KeyDownEvent(eventSender, eventargs)
    End Sub

    ''' <summary>
    ''' Key order: accelerators first, then clipboard keys, then opening the vector dialog, then
    ''' Delete, which is refused with a beep because parameters cannot be removed, and finally every
    ''' other key is forwarded to the combo for editing.
    ''' </summary>
    Private Sub fgVariables_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles fgVariablesEntry.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim handled As Boolean
        If accelerators(Me, KeyCode, Shift) = True Then Exit Sub

        If clipboardStroke(fgVariables, eventArgs.KeyCode, eventArgs.Shift, eventArgs.Control) Then
            'do nothing
        Else
            ' ChrW of the key code makes Escape Chr(27), which the vector check rejects, so Escape
            ' is never taken as a request to open the dialog.
            handled = fgVariables_enterDblClick(ChrW(eventArgs.KeyCode))
            If handled Then
                'fine, we just showed up the vector dialogue.
            Else
                If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then Beep() : Exit Sub

                forwardKey(eventArgs.KeyCode, cboEntries)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares and shows the dialog. Focus starts on row 1, column 3 of the connections grid, all
    ''' three grids and the trace are filled, and the thermo tab and adjust checkbox are set from
    ''' host-version checks. Any error is reported through popUpError and the form is not shown.
    ''' </summary>
    Friend Sub Display(ByRef title As String, ByRef amode As FormShowStyle)
        On Error GoTo Exception
        Dim allUseCOMThermo As Boolean, unknownThermoDesc As String
        MyBase.Text = title 'title bar
        ' Column 3 holds the attached material; the SelectionChanged handler also moves the
        ' current cell to this column.
        rowfgConnections = 1
        colfgConnections = 3

        Call SelectCell(fgConnections, rowfgConnections, colfgConnections)
        ''updates the feed connection dialogue
        parent_Renamed.FillConnectionsMatrix(fgConnections)
        parent_Renamed.FillVariablesMatrix(fgVariables, True)
        parent_Renamed.FillAdjustablesMatrix(fgAdjustable)
        Call parent_Renamed.UpdateTraceWindow(txtTrace, False) 'do not disable the datagridviews
        parent_Renamed.WriteIdentification(ComponentName, ComponentDescription)
        'writes unit name and description to the com layer


        allUseCOMThermo = allStreamsUseCOMThermo()
        ' The thermo tab is shown when isHYSYS31 is False, whatever the streams are, or when at
        ' least one stream fails the check, with a message picked by isHYSYS31. It is removed only
        ' when isHYSYS31 is True and every stream passes.
        If Not isHYSYS31() Or Not allUseCOMThermo Then
            unknownThermoDesc = "For HYSYS to be able to calculate activity values, please manually select the COMThermo models to be used for each phase.  Consult the release notes for more information."
            If isHYSYS31() Then
                lblThermoDescription.Text = "Some streams connected to the unit have been configured with a non-COMThermo fluidpackage.  " & unknownThermoDesc
            Else
                lblThermoDescription.Text = "HYSYS 3.0 is not able to automatically select the fluidpackage which is assigned to the stream connected to the unit.  " & unknownThermoDesc
            End If
            ' The Contains checks make adding and removing the tab page idempotent across repeated
            ' Display calls.
            If Not SSTab1.TabPages.Contains(_SSTab1_TabPage3) Then SSTab1.TabPages.Add(_SSTab1_TabPage3)
        Else
            If SSTab1.TabPages.Contains(_SSTab1_TabPage3) Then SSTab1.TabPages.Remove(_SSTab1_TabPage3)
        End If


        If isHYSYS3() Then
            Me.chkAdjust.Visible = False
        Else
            ' Setting CheckState raises CheckStateChanged when the value differs, which also
            ' resizes fgVariables and fills the adjustables grid.
            Me.chkAdjust.CheckState = Me.parent_Renamed.EnableLogicals.Value
        End If


        Me.cboEntries.Text = vbNullString
        Me.ComponentClass.Text = Me.parent_Renamed.extensionProgID.Value

        ' The list is refreshed first so that the report handler called next finds items and can
        ' load the selected report.
        parent_Renamed.refreshUnitReportsList(False)
        cboUnitReports_SelectedIndexChanged(cboUnitReports, New System.EventArgs())

        If Not m_alreadyDisplayed Then
            m_alreadyDisplayed = True
            ' On the first showing, a unit with no ports opens its own editor straight away so
            ' that ports can be created.
            If parent_Renamed.ports_count = 0 Then cmdViewUOInterface_Click(Me, New System.EventArgs())
        End If

        Call Me.fgConnections_ClickEvent(fgConnections, New System.EventArgs())
        ' The click handler runs before showUp, so the combo already offers the choices for row 1
        ' when the form appears.
        showUp(Me, amode, False)
        Exit Sub
Exception:
        popUpError(100, "CAPE-OPEN Unit socket", "Error displaying the CAPE-OPEN dialog. " & Err.Description)
    End Sub
#End Region
#End Region

#Region "Private methods"
    ''' <summary>
    ''' With no materials connected, the result is True only when isHYSYS31 is True and the
    ''' flowsheet's fluid package passes fluidPackUsesCOMThermo. Otherwise every material must
    ''' report exposesCOMThermoProps; the loop walks the collection from 1 to Count and stops at the
    ''' first failure, so with three materials and a failing second one, the third is never checked.
    ''' </summary>
    Private Function allStreamsUseCOMThermo() As Boolean

        With parent_Renamed
            If .materials.Count = 0 Then
                allStreamsUseCOMThermo = (isHYSYS31() And fluidPackUsesCOMThermo(.hContainer.Flowsheet.FluidPackage))
                Exit Function
            End If
            For i As Integer = 1 To .materials.Count()
                If Not (CType(.materials.Item(i), MaterialClass)).exposesCOMThermoProps Then
                    allStreamsUseCOMThermo = False
                    Exit Function
                End If
            Next
        End With
        allStreamsUseCOMThermo = True
    End Function
#End Region

#Region "Private Event Handlers"
    ''' <summary>
    ''' The vector form is created here and given the same parent; until Load runs,
    ''' fgVariables_enterDblClick finds vectFrm Nothing and shows nothing.
    ''' </summary>
    Private Sub frmConfigureUnit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        vectFrm = New frmVectors()
        vectFrm.parent_Renamed = parent_Renamed
    End Sub

    ''' <summary>
    ''' Picking an item in the list copies it into the text and then fakes an Enter key, so a pick
    ''' takes the same validation and commit path as a typed value.
    ''' </summary>
    Private Sub cboEntries_SelectionChangeCommited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEntries.SelectionChangeCommitted
        cboEntries.Text = cboEntries.SelectedItem
        cboEntries_KeyPress(cboEntries, New System.Windows.Forms.KeyPressEventArgs(Convert.ToChar(13)))
    End Sub

    ''' <summary>
    ''' Remembers the selected connections cell, then fills the combo with the streams the parent
    ''' allows for that row's port type (column 1) and direction (column 2). The combo text starts
    ''' as the cell's current value; it is empty when the cell has no value or nothing is selected.
    ''' </summary>
    Private Sub fgConnections_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fgConnections.Click
        Dim portDir As String
        Dim portTypeText As String
        If fgConnections.SelectedCells.Count > 0 Then
            With fgConnections.SelectedCells.Item(0)
                colfgConnections = .ColumnIndex
                rowfgConnections = .RowIndex
            End With

            portTypeText = getTextFromGrid(fgConnections, fgConnections.SelectedCells.Item(0).RowIndex, 1)
            portDir = getTextFromGrid(fgConnections, fgConnections.SelectedCells.Item(0).RowIndex, 2)
            parent_Renamed.GenerateAttachables(cboEntries, portDir, portTypeText)
            If Not (fgConnections.SelectedCells.Item(0).Value Is Nothing) Then
                cboEntries.Text = fgConnections.SelectedCells.Item(0).Value.ToString()
            Else
                cboEntries.Text = String.Empty
            End If
        Else
            cboEntries.Text = String.Empty
        End If
    End Sub
    Private Sub fgConnections_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles fgConnections.CellEnter
        fgConnections_ClickEvent(fgConnections, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Assigning to a WithEvents field moves its Handles bindings, so the EditingControlShowing
    ''' handler below points the key handlers at the grid's current cell editor.
    ''' </summary>
    Private WithEvents fgConnectionsEntry As New System.Windows.Forms.DataGridViewTextBoxEditingControl

    Private Sub fgConnections_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles fgConnections.EditingControlShowing
        fgConnectionsEntry = CType(fgConnections.EditingControl, System.Windows.Forms.DataGridViewTextBoxEditingControl)
    End Sub

    ''' <summary>
    ''' Ctrl+V (character 22) copies the current cell value into the combo and commits it as if
    ''' Enter had been pressed. Ctrl+C (3) and Ctrl+X (24) are left to the grid. Any other character
    ''' updates the stored cell position and is forwarded to the combo.
    ''' </summary>
    Private Sub fgConnections_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles fgConnectionsEntry.KeyPress
        Select Case eventArgs.KeyChar
            ' up date combo box text
            Case Chr(22) 'ctrl V
                If (fgConnections.CurrentCell IsNot Nothing) Then
                    If (fgConnections.CurrentCell.Value IsNot Nothing) Then
                        cboEntries.Text = fgConnections.CurrentCell.Value.ToString()
                    End If
                End If
                cboEntries_KeyPress(cboEntries, New System.Windows.Forms.KeyPressEventArgs(Convert.ToChar(13)))
                Exit Sub
            Case Chr(3), Chr(24)
                'do nothing, dev are in the standart datagridcontriol
            Case Else
                If fgConnections.SelectedCells.Count > 0 Then
                    With fgConnections.SelectedCells.Item(0)
                        colfgConnections = .ColumnIndex
                        rowfgConnections = .RowIndex
                    End With
                End If
                forwardKeyAscii(eventArgs.KeyChar, cboEntries)
        End Select
    End Sub
    Private Sub fgConnections_keyDownRedirection(ByVal eventsender As Object, ByVal eventargs As System.Windows.Forms.KeyEventArgs) Handles fgConnections.KeyDown
        fgConnections_KeyDownEvent(eventsender, eventargs)
    End Sub

    ''' <summary>
    ''' Delete disconnects the material named in column 3 of the stored row from the port described
    ''' by columns 0 to 2, then rebuilds the grid and the trace. Other keys that are neither
    ''' accelerators nor clipboard keys are forwarded to the combo.
    ''' </summary>
    Private Sub fgConnections_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles fgConnectionsEntry.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim portname, portTypeText, portDir, matName As String
        If accelerators(Me, KeyCode, Shift) = True Then Exit Sub
        If Not clipboardStroke(fgConnections, eventArgs.KeyCode, eventArgs.Shift, eventArgs.Control) Then

            If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
                ' user wants to delete connection
                portDir = getTextFromGrid(fgConnections, rowfgConnections, 2)
                portTypeText = getTextFromGrid(fgConnections, rowfgConnections, 1)
                portname = getTextFromGrid(fgConnections, rowfgConnections, 0)
                matName = getTextFromGrid(fgConnections, rowfgConnections, 3)
                'delete
                cboEntries.Text = vbNullString
                parent_Renamed.Disconnect(portDir, portTypeText, portname, matName)
                parent_Renamed.FillConnectionsMatrix(fgConnections)
                Call parent_Renamed.UpdateTraceWindow(txtTrace, True)
                Exit Sub
            End If
            forwardKey(eventArgs.KeyCode, cboEntries)
        End If
    End Sub

    ''' <summary>
    ''' Saves the position of the cell being left, so commits use the last cell the user was on.
    ''' </summary>
    Private Sub fgConnections_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fgConnections.CellLeave
        If fgConnections.SelectedCells.Count > 0 Then
            With fgConnections.SelectedCells.Item(0)
                colfgConnections = .ColumnIndex
                rowfgConnections = .RowIndex
            End With
        End If
    End Sub

    ''' <summary>
    ''' Records the selected variables cell and fills the combo from column 1: "Boolean" gives the
    ''' parent's true/false list, "Option" gives the option list from the parameter named in column
    ''' 0, and any other type clears the list for free typing. The combo text is then set from the
    ''' selected cell.
    ''' </summary>
    Private Sub fgVariables_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fgVariables.Click
        Dim aParamSpec As ICapeOptionParameterSpec

        If fgVariables.SelectedCells.Count > 0 Then
            With fgVariables.SelectedCells.Item(0)
                colfgVariables = .ColumnIndex
                rowfgVariables = .RowIndex
            End With
        End If

        If getTextFromGrid(fgVariables, rowfgVariables, 1) = "Boolean" Then
            parent_Renamed.GenerateBooleanList(cboEntries)
        ElseIf getTextFromGrid(fgVariables, rowfgVariables, 1) = "Option" Then
            ' The specification is used as ICapeOptionParameterSpec, so this branch depends on
            ' column 1 saying "Option" only for option parameters.
            aParamSpec = parent_Renamed.getParamByName(getTextFromGrid(fgVariables, rowfgVariables, 0)).Specification
            parent_Renamed.OptionListToCombo(cboEntries, aParamSpec.OptionList)
        Else
            cboEntries.Items.Clear()
        End If

        cboEntries.Text = getTextFromGrid(fgVariables, rowfgVariables, colfgVariables)
    End Sub
    Private Sub fgVariables_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles fgVariables.CellEnter
        fgVariables_ClickEvent(fgVariables, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Same WithEvents rebinding as for the connections grid; fgVariables_KeyDownEvent handles this
    ''' editor's KeyDown.
    ''' </summary>
    Private WithEvents fgVariablesEntry As New System.Windows.Forms.DataGridViewTextBoxEditingControl

    Private Sub fgVariables_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles fgVariables.EditingControlShowing
        fgVariablesEntry = CType(fgVariables.EditingControl, System.Windows.Forms.DataGridViewTextBoxEditingControl)
    End Sub

    ''' <summary>
    ''' Like the connections key-press handler, except that a character on an array row opens the
    ''' vector dialog instead of being forwarded to the combo.
    ''' </summary>
    Private Sub fgVariables_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles fgVariablesEntry.KeyPress
        Select Case eventArgs.KeyChar
            Case Chr(22) 'ctrl V
                If (fgVariables.CurrentCell IsNot Nothing) Then
                    If (fgVariables.CurrentCell.Value IsNot Nothing) Then
                        cboEntries.Text = fgVariables.CurrentCell.Value.ToString()
                    End If
                End If
                cboEntries_KeyPress(cboEntries, New System.Windows.Forms.KeyPressEventArgs(Convert.ToChar(13)))
                Exit Sub
            Case Chr(3), Chr(24)
                'do nothing, dev are in the standart datagridcontriol
            Case Else
                If (fgVariables_enterDblClick(eventArgs.KeyChar)) Then
                    'we just initiated a double click
                Else
                    'we did not initiate a dblclick. We thereby forward the character to the cboentries
                    If fgVariables.SelectedCells.Count > 0 Then
                        With fgVariables.SelectedCells.Item(0)
                            colfgVariables = .ColumnIndex
                            rowfgVariables = .RowIndex
                        End With
                    End If
                    forwardKeyAscii(eventArgs.KeyChar, cboEntries)
                End If
        End Select
    End Sub
    Private Sub fgVariables_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fgVariables.CellLeave
        If fgVariables.SelectedCells.Count > 0 Then
            With fgVariables.SelectedCells.Item(0)
                colfgVariables = .ColumnIndex
                rowfgVariables = .RowIndex
            End With
        End If

    End Sub

    Private Sub SSTab1_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SSTab1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub
    Private Sub SSTab2_KeyDown(ByRef KeyCode As Short, ByRef shift As Short)
        accelerators(Me, KeyCode, shift)
    End Sub
    Private Sub SSTab3_KeyDown(ByRef KeyCode As Short, ByRef shift As Short)
        accelerators(Me, KeyCode, shift)
    End Sub
    ''' <summary>
    ''' The saved text is what the key handler puts back, so text typed into the box does not stay.
    ''' </summary>
    Private Sub txtTrace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTrace.Click
        m_traceText = txtTrace.Text 'stores the last value of the text
    End Sub

    Private Sub txtTrace_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtTrace.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim answer As Short = accelerators(Me, KeyCode, Shift)
        ' Any key that accelerators does not report as handled resets the trace box to the text
        ' saved at the last click.
        If answer <> True Then
            txtTrace.Text = m_traceText
        End If
    End Sub

    ''' <summary>
    ''' Cell editor of the adjustables grid, rebound when editing starts; its keys only go through
    ''' the accelerators.
    ''' </summary>
    Private WithEvents fgAdjustableEntry As New System.Windows.Forms.DataGridViewTextBoxEditingControl
    Private Sub fgAdjustable_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles fgAdjustable.EditingControlShowing
        fgAdjustableEntry = CType(fgAdjustable.EditingControl, System.Windows.Forms.DataGridViewTextBoxEditingControl)
    End Sub

    Private Sub fgAdjustable_KeyDownRedirection(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles fgAdjustable.KeyDown
        fgAdjustable_KeyDownEvent(eventSender, eventArgs)
    End Sub
    Private Sub fgAdjustable_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles fgAdjustableEntry.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub cmdViewUOInterface_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdViewUOInterface.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub ComponentDescription_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComponentDescription.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub ComponentName_Keydown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComponentName.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub frmConfigureUnit_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub cmdReset_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmdReset.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub

    Public Sub resetCOMThermo()
    End Sub

    Private Sub lstVapor_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstVapor.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub
    Private Sub lstLiquid_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstLiquid.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub
    Private Sub txtVapor_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtVapor.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub

    Private Sub txtLiquid_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtLiquid.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub
    Private Sub cboUnitReports_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cboUnitReports.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub
    Private Sub txtUnitReport_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtUnitReport.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        KeyCode = accelerators(Me, KeyCode, Shift)
    End Sub
    Private Sub cmdTriggerSolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.parent_Renamed.TriggerSolver()
    End Sub
    ''' <summary>
    ''' Columns 0 to 4 are information only, so any selection there jumps to column 5 of the same
    ''' row; for example, clicking row 4, column 2 selects row 4, column 5. Setting CurrentCell
    ''' raises this event again, but column 5 fails the test, so it does not loop.
    ''' </summary>
    Private Sub fgVariables_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fgVariables.SelectionChanged
        If fgVariables.CurrentCell IsNot Nothing AndAlso fgVariables.CurrentCell.ColumnIndex < 5 Then
            ' Editable Cells
            fgVariables.CurrentCell = fgVariables.Rows.Item(fgVariables.CurrentCell.RowIndex).Cells.Item(5)
        End If
    End Sub
    ''' <summary>
    ''' The same rule for connections: columns 0 to 2 describe the port, and selection moves to
    ''' column 3, the attached material.
    ''' </summary>
    Private Sub fgConnections_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fgConnections.SelectionChanged
        If fgConnections.CurrentCell IsNot Nothing AndAlso fgConnections.CurrentCell.ColumnIndex < 3 Then
            ' Editable Cells
            fgConnections.CurrentCell = fgConnections.Rows.Item(fgConnections.CurrentCell.RowIndex).Cells.Item(3)
        End If
    End Sub
#End Region
End Class
End Namespace
