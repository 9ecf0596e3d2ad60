Imports Xunit
Imports ActiveXtender11

Public Class SaveTests
    ''' <summary>
    ''' The three streams connected, a pressure drop of 5000 Pa and the split fractions 0.4 and 0.6,
    ''' the unit renamed "Splitter B", solved and saved.
    ''' </summary>
    Private Shared Function Saved() As TestCase
        Dim t As New TestCase()
        t.ConnectAll()
        ' The feed of 100 kgmole/h at 200 kPa splits 0.4/0.6, so S2 gets 40 kgmole/h at 200 - 5 =
        ' 195 kPa.
        t.Extension.PutVariableValue("PressureDrop", "5000")
        t.Extension.PutVectorVariableValues("SplitFractions", New String() {"0.4", "0.6"})
        t.Extension.setIdentification("Splitter B", "Three-compound split")
        ' The solve runs before Save, so the saved state holds a solved unit with its new name and
        ' values.
        CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
        CType(t.Extension, HYSYS.ExtnUnitOperation).Save()
        Return t
    End Function

    Private Shared Function Port(ByVal x As ActiveXtension, ByVal name As String) As CAPEOPEN.ICapeUnitPort
        Return CType(x.capeunit.ports, CAPEOPEN.ICapeCollection).Item(name)
    End Function

    <Fact>
    Public Sub ARecalledCaseHasTheSameConnectionsAndValuesAndSolvesAlike()
        Dim t As TestCase = Saved()
        ' S2 is spoiled to 1 kgmole/h, so the 40 asserted later can only come from the recalled
        ' unit's own solve.
        t.Stream("S2").MolarFlow.SetValue(1, "kgmole/h")
        Dim recalled As ActiveXtension = TestCase.AddExtension(t.Container, True)
        ' The renaming went to the unit, not to the container, which keeps its own name.
        Assert.Equal("XT-100", t.Container.Name)
        Assert.Equal({"Splitter B", "Three-compound split"}, {recalled.capeunit.ComponentName, recalled.capeunit.ComponentDescription})
        ' Each port is mapped to the name of the stream it is connected to, in the order Feed,
        ' Product1, Product2.
        Assert.Equal({"Feed", "S2", "S3"}, {"Feed", "Product1", "Product2"}.Select(Function(p) recalled.connectedStreamName(Port(recalled, p))).ToArray())
        Assert.Equal(5000.0, recalled.getParamByName("PressureDrop").value)
        Assert.Equal(New Double() {0.4, 0.6}, recalled.getParamByName("SplitFractions").value)
        CType(recalled, HYSYS.ExtnUnitOperation).Execute(False)
        Assert.Equal(40, t.Stream("S2").MolarFlow.GetValue("kgmole/h"), 6)
        Assert.Equal(195, t.Stream("S2").Pressure.GetValue("kPa"), 6)
    End Sub

    <Fact>
    Public Sub AStreamGoneBeforeTheRecallLeavesItsPortOpen()
        Dim t As TestCase = Saved()
        ' S3 is removed after saving, so the recall finds a saved connection to a stream that no
        ' longer exists.
        t.SimCase.Flowsheet.RemoveStream("S3")
        Dim recalled As ActiveXtension = TestCase.AddExtension(t.Container, True)
        ' Only the port of the missing stream is left open, and a trace line names that stream.
        Assert.Null(Port(recalled, "Product2").connectedObject)
        Assert.NotNull(Port(recalled, "Product1").connectedObject)
        Assert.Contains("no stream S3", t.SimCase.TraceLines.Last())
    End Sub
End Class
