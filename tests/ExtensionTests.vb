Imports Xunit
Imports ActiveXtender11

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The assembly runs its tests one at a time. PMEinterfaces.Agent registers in the shared
''' RunningObjects table, so a test run in parallel could find another test's agent.
''' </summary>
Public Class ExtensionTests
    <Fact>
    Public Sub AddingUnitsCreatesTheUnitAndGivesFreeNames()
        Dim t As New TestCase()
        Assert.IsType(Of CapeSample.Splitter)(t.Unit)
        Assert.Equal("XT-100", t.Container.Name)
        ' A second container gets the next free number after XT-100.
        Dim second As HYSYS.ExtnUnitOperationContainer = t.NewContainer()
        TestCase.AddExtension(second, False)
        Assert.Equal("XT-101", second.Name)
    End Sub

    <Fact>
    Public Sub ViewListsPortsAndParameters()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       Assert.Equal({"Feed", "Product1", "Product2"}, TestCase.Column(frm.fgConnections, 0))
                       Assert.Equal({"Inlet", "Outlet", "Outlet"}, TestCase.Column(frm.fgConnections, 2))
                       ' Parameters are listed in this order, which the row indexes used in
                       ' ExportTests rely on.
                       Assert.Equal({"PressureDrop", "ReportDecimals", "ReportComposition", "ReportFlowUnit", "SplitFractions"}, TestCase.Column(frm.fgVariables, 0))
                       Assert.Equal("CapeSample.Splitter", frm.ComponentClass.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub TerminateEndsTheUnitAndClosesTheForms()
        Dim t As New TestCase()
        t.Extension.Connect("Inlet", "Material", "Feed", "Feed")
        Dim shown As frmConfigureUnit = Nothing
        ' The form is captured so it can be checked after Terminate, once WithView is over.
        t.WithView(Sub(frm) shown = frm)
        Dim unit As CapeSample.Splitter = t.Unit
        t.Extension.Terminate()
        Assert.True(shown.IsDisposed)
        ' Terminate also disconnects the Feed port that was connected before the view was opened.
        Assert.Null(CType(CType(unit.ports, CAPEOPEN.ICapeCollection).Item("Feed"), CAPEOPEN.ICapeUnitPort).connectedObject)
    End Sub
End Class
