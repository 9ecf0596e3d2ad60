Imports Xunit
Imports ActiveXtender11

''' <summary>
''' The unit's own editor, its reports, its name and description, through the configuration form.
''' </summary>
Public Class UnitTests
    <Fact>
    Public Sub TheUnitsEditorLeadsToRefreshedGridsAndASolve()
        Dim t As New TestCase()
        t.ConnectAll()
        t.WithView(Sub(frm)
                       ' The unit's parameter is changed directly, as its own editor would, so the
                       ' grid must be refreshed from the unit.
                       t.Param("PressureDrop").value = 5000
                       ' The refresh happens when the editor button is clicked, and the grid shows
                       ' 5000 straight after.
                       frm.cmdViewUOInterface.PerformClick()
                       Assert.Equal("5000", TestCase.Column(frm.fgVariables, 5)(0))
                   End Sub)
        ' With the default fractions of 0.5, S2 gets half of the 100 kgmole/h feed.
        Assert.Equal(50, t.Stream("S2").MolarFlow.GetValue("kgmole/h"), 6)
        ' The 5000 Pa set through the editor brings the pressure to 200 - 5 = 195 kPa.
        Assert.Equal(195, t.Stream("S2").Pressure.GetValue("kPa"), 6)
    End Sub

    <Fact>
    Public Sub TheReportListShowsTheUnitsReportWithTheCalculatedFlows()
        Dim t As New TestCase()
        t.ConnectAll()
        ' The unit is solved before the view opens, so the report has flows to show.
        CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
        t.WithView(Sub(frm)
                       Assert.Equal({"Summary"}, frm.cboUnitReports.Items.Cast(Of String)().ToArray())
                       ' The index is set to -1 and then to 0, so the selection really changes and
                       ' the report is loaded even if item 0 was already selected.
                       frm.cboUnitReports.SelectedIndex = -1
                       frm.cboUnitReports.SelectedIndex = 0
                       ' Product1 gets 50 kmol/h, half of the 100 kmol/h feed with the default
                       ' fractions.
                       Assert.Contains("Product1: 50.000 kmol/h", frm.txtUnitReport.Text)
                       Assert.Contains("Feed: 100.000 kmol/h", frm.txtUnitReport.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ANewNameReachesTheUnitWhenTheFormCloses()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       Assert.Equal("Splitter", frm.ComponentName.Text)
                       frm.ComponentName.Text = "Splitter 7"
                       frm.ComponentDescription.Text = "Splits the feed"
                       ' The new name and description reach the unit only when the form closes,
                       ' and the close hides the form.
                       frm.Close()
                       Assert.False(frm.Visible)
                   End Sub)
        Assert.Equal("Splitter 7", t.Unit.ComponentName)
        Assert.Equal("Splits the feed", t.Unit.ComponentDescription)
    End Sub

    <Fact>
    Public Sub AnEmptyNameKeepsTheFormOpenAndTheOldName()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       frm.ComponentName.Text = ""
                       ' Closing with an empty name is refused, and the form stays open.
                       frm.Close()
                       Assert.True(frm.Visible)
                       ' The old name is put back in the form, and afterwards the unit still has
                       ' it and a trace line reports the refusal.
                       frm.ComponentName.Text = "Splitter"
                   End Sub)
        Assert.Equal("Splitter", t.Unit.ComponentName)
        Assert.Contains(t.SimCase.TraceLines, Function(l) l.Contains("refused its name"))
    End Sub
End Class
