Imports System.Windows.Forms
Imports Xunit
Imports ActiveXtender11

Public Class VectorTests
    ''' <summary>
    ''' Opens the split fractions in frmVectors from the variables grid, as a double click on their
    ''' [...] cell does, and runs the action on it.
    ''' </summary>
    Private Shared Sub WithSplitFractions(ByVal t As TestCase, ByVal action As Action(Of frmVectors))
        t.WithView(Sub(frm)
                       frm.SSTab1.SelectedIndex = 1
                       ' Row 4 of the value column is the [...] cell of SplitFractions.
                       TestCase.ClickCell(frm.fgVariables, 4, 5)
                       ' The action is registered before the double click, so the timer finds
                       ' frmVectors once the double click has shown it.
                       TestCase.WhenShown(Of frmVectors)(action)
                       TestCase.Raise(frm.fgVariables, "OnDoubleClick", EventArgs.Empty)
                   End Sub)
    End Sub

    Private Shared Sub SetItem(ByVal vec As frmVectors, ByVal row As Integer, ByVal text As String)
        ' Column 3 of fgValues holds the item values, and the Enter raised on the combo commits
        ' the text typed there.
        TestCase.ClickCell(vec.fgValues, row, 3)
        vec.cboEntries.Text = text
        TestCase.Raise(vec.cboEntries, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    <Fact>
    Public Sub TheRowsAreTheItems()
        Dim t As New TestCase()
        WithSplitFractions(t, Sub(vec)
                                  ' There is one row per item, named after the parameter with the
                                  ' item's index added.
                                  Assert.Equal({"SplitFractions_0", "SplitFractions_1"}, TestCase.Column(vec.fgValues, 0))
                                  Assert.Equal({"0", "0"}, TestCase.Column(vec.fgValues, 1))
                                  Assert.Equal({"1", "1"}, TestCase.Column(vec.fgValues, 2))
                                  ' The value column starts at the default array of 0.5 and 0.5.
                                  Assert.Equal({"0.5", "0.5"}, TestCase.Column(vec.fgValues, 3))
                                  Assert.Equal("Real", vec.lblType.Text)
                              End Sub)
    End Sub

    <Fact>
    Public Sub ChangedItemsReachTheParameter()
        Dim t As New TestCase()
        WithSplitFractions(t, Sub(vec)
                                  ' The items are changed one at a time, and Exit closes the
                                  ' dialog, which puts the new array into the parameter.
                                  SetItem(vec, 0, "0.4")
                                  SetItem(vec, 1, "0.6")
                                  vec.cmdExit.PerformClick()
                                  Assert.False(vec.Visible)
                              End Sub)
        Assert.Equal(New Double() {0.4, 0.6}, t.Param("SplitFractions").value)
    End Sub

    <Fact>
    Public Sub FractionsNotSummingToOneGiveAValidationMessage()
        Dim t As New TestCase()
        WithSplitFractions(t, Sub(vec)
                                  SetItem(vec, 0, "0.4")
                                  ' 0.4 plus the 0.5 left in item 1 gives 0.9, and the trace
                                  ' reports this as soon as the item is committed.
                                  Assert.Contains("sum to 0.9", vec.txtTrace.Text)
                                  ' No is given to the box raised on Exit, and the dialog stays
                                  ' open.
                                  TestCase.AnswerMessageBox("No")
                                  vec.cmdExit.PerformClick()
                                  Assert.True(vec.Visible)
                                  ' Yes is queued for the next box. The parameter then holds 0.4
                                  ' and 0.5, so this answer lets the unsummed array through.
                                  TestCase.AnswerMessageBox("Yes")
                              End Sub)
        Assert.Equal(New Double() {0.4, 0.5}, t.Param("SplitFractions").value)
    End Sub

    <Fact>
    Public Sub TextThatIsNoNumberIsRefusedForARealItem()
        Dim t As New TestCase()
        WithSplitFractions(t, Sub(vec)
                                  ' Text that is not a number is refused at commit, and it never
                                  ' shows in the trace.
                                  SetItem(vec, 0, "abc")
                                  Assert.Equal("", vec.cboEntries.Text)
                                  Assert.DoesNotContain("abc", vec.txtTrace.Text)
                              End Sub)
    End Sub

    <Fact>
    Public Sub APastedItemThatIsNoNumberKeepsTheDialogOnExit()
        Dim t As New TestCase()
        WithSplitFractions(t, Sub(vec)
                                  My.Computer.Clipboard.SetText("abc")
                                  TestCase.ClickCell(vec.fgValues, 0, 3)
                                  ' Ctrl+V raised on the grid puts the text straight into the cell
                                  ' without the combo's check, so the grid holds "abc" until Exit.
                                  TestCase.Raise(vec.fgValues, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.V))
                                  Assert.Equal("abc", TestCase.Column(vec.fgValues, 3)(0))
                                  ' Exit raises a box about the bad item, and No keeps the dialog
                                  ' open.
                                  TestCase.AnswerMessageBox("No")
                                  vec.cmdExit.PerformClick()
                                  Assert.True(vec.Visible)
                                  TestCase.AnswerMessageBox("Yes")
                              End Sub)
    End Sub

    <Fact>
    Public Sub AppendAndRemoveChangeTheRows()
        Dim t As New TestCase()
        WithSplitFractions(t, Sub(vec)
                                  ' Append adds a third row, named with the next index.
                                  vec.cmdAppend.PerformClick()
                                  Assert.Equal({"SplitFractions_0", "SplitFractions_1", "SplitFractions_2"}, TestCase.Column(vec.fgValues, 0))
                                  vec.cmdRemove.PerformClick()
                                  ' Two removes take the three rows down to one.
                                  vec.cmdRemove.PerformClick()
                                  Assert.Equal(1, vec.fgValues.Rows.Count)
                                  ' A box is expected once the action ends, and its Yes is queued
                                  ' for it.
                                  TestCase.AnswerMessageBox("Yes")
                              End Sub)
    End Sub

    <Fact>
    Public Sub ResetBringsTheDefaultArrayBack()
        Dim t As New TestCase()
        WithSplitFractions(t, Sub(vec)
                                  SetItem(vec, 0, "0.4")
                                  ' The reset asks for confirmation in a modal box, so the answer
                                  ' is queued before the click.
                                  TestCase.AnswerMessageBox("Yes")
                                  vec.cmdResetArray.PerformClick()
                                  ' Both items go back to 0.5, and the assertion after the view
                                  ' shows that the parameter also holds the default array again.
                                  Assert.Equal({"0.5", "0.5"}, TestCase.Column(vec.fgValues, 3))
                              End Sub)
        Assert.Equal(New Double() {0.5, 0.5}, t.Param("SplitFractions").value)
    End Sub
End Class
