Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit
Imports ActiveXtender11

Public Class ParameterTests
    <Fact>
    Public Sub ANumberTypedForARealSetsTheParameterAndItsCell()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       ' Tab 1 is the variables grid, and row 0 of its value column 5 holds
                       ' PressureDrop; the value is committed by the Enter that EnterInCell raises
                       ' on the combo.
                       TestCase.EnterInCell(frm, 1, 0, "5000")
                       Assert.Equal("5000", TestCase.Column(frm.fgVariables, 5)(0))
                   End Sub)
        Assert.Equal(5000.0, t.Param("PressureDrop").value)
    End Sub

    <Fact>
    Public Sub TextThatIsNoNumberIsRefusedForAReal()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       ' Text that is not a number is refused at commit: the combo is emptied, and
                       ' both the grid cell and the parameter keep their default 0.
                       TestCase.EnterInCell(frm, 1, 0, "much")
                       Assert.Equal("", frm.cboEntries.Text)
                       Assert.Equal("0", TestCase.Column(frm.fgVariables, 5)(0))
                   End Sub)
        Assert.Equal(0.0, t.Param("PressureDrop").value)
    End Sub

    <Fact>
    Public Sub CutTakesTheCurrentCellWhenMoreCellsAreSelected()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       frm.SSTab1.SelectedIndex = 1
                       ' The current cell is row 1, whose value is 3. Row 0 is then added to the
                       ' selection, so two cells are selected.
                       TestCase.ClickCell(frm.fgVariables, 1, 5)
                       frm.fgVariables.Rows(0).Cells(5).Selected = True
                       ' Ctrl+X raised on the grid acts only on the current cell. The clipboard
                       ' gets 3 and only row 1 is emptied, while row 0 still shows 0.
                       TestCase.Raise(frm.fgVariables, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.X))
                       Assert.Equal("3", My.Computer.Clipboard.GetText())
                       Assert.Equal({"0", ""}, TestCase.Column(frm.fgVariables, 5).Take(2))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AValueOutOfBoundsLeavesTheUnitInvalidAndTheTraceRed()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       ' PressureDrop is given -5, which the unit refuses as out of bounds.
                       TestCase.EnterInCell(frm, 1, 0, "-5")
                       ' The trace box turns red and names the failing parameter after the
                       ' hyINVALIDPARAMS prefix.
                       Assert.Equal(ColorTranslator.FromOle(hyRED), frm.txtTrace.BackColor)
                       Assert.StartsWith(hyINVALIDPARAMS & "PressureDrop", frm.txtTrace.Text)
                   End Sub)
        Assert.Equal(CAPEOPEN.CapeValidationStatus.CAPE_INVALID, t.Unit.ValStatus)
    End Sub

    <Fact>
    Public Sub TheOptionListIsOfferedAndAChoiceTaken()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       frm.SSTab1.SelectedIndex = 1
                       TestCase.ClickCell(frm.fgVariables, 3, 5)
                       ' The items are sorted before they are compared, so the order the combo
                       ' lists the two units in does not matter.
                       Assert.Equal({"kmol/h", "mol/s"}, frm.cboEntries.Items.Cast(Of String)().OrderBy(Function(o) o).ToArray())
                       frm.cboEntries.SelectedIndex = frm.cboEntries.FindStringExact("mol/s")
                       ' In WinForms, setting SelectedIndex from code does not raise
                       ' SelectionChangeCommitted, so the test raises it here as a user's choice
                       ' would.
                       TestCase.Raise(frm.cboEntries, "OnSelectionChangeCommitted", EventArgs.Empty)
                   End Sub)
        Assert.Equal("mol/s", t.Param("ReportFlowUnit").value)
    End Sub

    <Fact>
    Public Sub ResetBringsTheDefaultsBack()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       TestCase.EnterInCell(frm, 1, 0, "5000")
                       TestCase.EnterInCell(frm, 1, 2, "false")
                       ' The answer is queued before the click. The confirmation box is modal, so
                       ' PerformClick returns only after the timer presses Yes.
                       TestCase.AnswerMessageBox("Yes")
                       frm.cmdReset.PerformClick()
                       ' Rows 0 to 2 go back to 0, 3 and true, which undoes both the 5000 and the
                       ' false entered above.
                       Assert.Equal({"0", "3", "true"}, TestCase.Column(frm.fgVariables, 5).Take(3).ToArray())
                   End Sub)
        Assert.Equal(0.0, t.Param("PressureDrop").value)
        Assert.Equal(True, t.Param("ReportComposition").value)
    End Sub
End Class
