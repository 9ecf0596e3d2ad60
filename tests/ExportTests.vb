Imports System.Windows.Forms
Imports Xunit
Imports ActiveXtender11

''' <summary>
''' Exporting an item of the split fractions to the host as ArrayExportedVar, on a host older than
''' 3.0 (the test case's host has build number 0).
''' </summary>
Public Class ExportTests
    ''' <summary>
    ''' Double-clicks the name of the second fraction in frmVectors with nothing selected there, as
    ''' Mono's grid is after a value was entered.
    ''' </summary>
    Private Shared Sub DoubleClickSecondFraction(ByVal frm As frmConfigureUnit)
        ' Tab 1 holds fgVariables. Row 4 is SplitFractions, fifth in the parameter order checked
        ' in ExtensionTests.
        frm.SSTab1.SelectedIndex = 1
        TestCase.ClickCell(frm.fgVariables, 4, 5)
        ' The callback is set up before the double-click below that opens frmVectors, so it is
        ' ready when that form appears.
        TestCase.WhenShown(Of frmVectors)(Sub(vec)
                                              vec.fgValues.ClearSelection()
                                              ' DataGridViewCellEventArgs takes column then row,
                                              ' so (0, 1) is the name cell of the item with index
                                              ' 1, the value 0.7 in the export test.
                                              TestCase.Raise(vec.fgValues, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 1))
                                          End Sub)
        TestCase.Raise(frm.fgVariables, "OnDoubleClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub CheckingAdjustEnablesLogicalsAndShowsTheGrid()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       frm.SSTab1.SelectedIndex = 1
                       Assert.True(frm.chkAdjust.Visible)
                       ' A single raised click turns Adjust on, which afterwards reads 1.0 in the
                       ' host variable EnableLogicals.
                       TestCase.Raise(frm.chkAdjust, "OnClick", EventArgs.Empty)
                       Assert.True(frm.fgAdjustable.Visible)
                   End Sub)
        Assert.Equal(1.0, t.Container.FindVariable("EnableLogicals").Variable.Value)
    End Sub

    <Fact>
    Public Sub AnExportedItemIsSeenAndSetByTheHost()
        Dim t As New TestCase()
        t.Extension.PutVectorVariableValues("SplitFractions", New String() {"0.3", "0.7"})
        t.WithView(Sub(frm)
                       TestCase.Raise(frm.chkAdjust, "OnClick", EventArgs.Empty)
                       DoubleClickSecondFraction(frm)
                       ' The exported item is named with its zero-based index, _1 for the second
                       ' fraction. Column 1 gives the host variable it is exported through.
                       Assert.Equal({"SplitFractions_1"}, TestCase.Column(frm.fgAdjustable, 0))
                       Assert.Equal({"ArrayExportedVar"}, TestCase.Column(frm.fgAdjustable, 1))
                   End Sub)
        Assert.Equal(1, t.Extension.ExportedIndex)
        Dim exported As HYSYS.InternalRealVariable = t.Container.FindVariable("ArrayExportedVar").Variable
        Assert.Equal(0.7, exported.Value)
        ' Writing the host variable changes only item 1 of the parameter; item 0 keeps 0.3.
        exported.Value = 0.6
        Assert.Equal(New Double() {0.3, 0.6}, t.Param("SplitFractions").value)
    End Sub

    <Fact>
    Public Sub WithLogicalsOffNothingIsExported()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       ' chkAdjust is never clicked here, so logicals stay off. The double-click
                       ' leaves the grid empty, VarToExport empty and the host variable unknown.
                       DoubleClickSecondFraction(frm)
                       Assert.Equal(0, frm.fgAdjustable.Rows.Count)
                   End Sub)
        Assert.True(String.IsNullOrEmpty(t.Extension.VarToExport))
        Assert.False(CType(t.Container.FindVariable("ArrayExportedVar").Variable, HYSYS.InternalRealVariable).IsKnown)
    End Sub
End Class
