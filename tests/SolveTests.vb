Imports Xunit
Imports ActiveXtender11

Public Class SolveTests
    ''' <summary>
    ''' Feed, S2 and S3 on the unit's ports, a pressure drop of 5000 Pa and the split fractions, set
    ''' through the members the forms use.
    ''' </summary>
    Private Shared Function Configured(ByVal ParamArray fractions As String()) As TestCase
        Dim t As New TestCase()
        t.ConnectAll()
        t.Extension.PutVariableValue("PressureDrop", "5000")
        t.Extension.PutVectorVariableValues("SplitFractions", fractions)
        Return t
    End Function

    <Fact>
    Public Sub SolvingSplitsTheFeedIntoTheProducts()
        Dim t As TestCase = Configured("0.4", "0.6")
        CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
        Dim s2 As HYSYS.ProcessStream = t.Stream("S2")
        ' 0.4 × 100 kgmole/h gives 40 kgmole/h.
        Assert.Equal(40, s2.MolarFlow.GetValue("kgmole/h"), 6)
        ' The 5000 Pa pressure drop is taken from the feed's 200 kPa, giving 195 kPa.
        Assert.Equal(195, s2.Pressure.GetValue("kPa"), 6)
        ' The temperature and the 0.3/0.7 composition are those of the feed, passed on unchanged.
        Assert.Equal(25, s2.Temperature.GetValue("C"), 6)
        Assert.Equal(New Double() {0.3, 0.7}, s2.MolarFractions.Values)
        ' The other fraction, 0.6 × 100, gives 60 kgmole/h.
        Assert.Equal(60, t.Stream("S3").MolarFlow.GetValue("kgmole/h"), 6)
        Assert.Equal("slOK: " & hySOLVED, t.Status())
    End Sub

    <Fact>
    Public Sub FractionsNotSummingToOneCalculateNothing()
        Dim t As TestCase = Configured("0.4", "0.6")
        CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
        ' 0.4 + 0.5 sums to 0.9, which fails validation.
        t.Extension.PutVectorVariableValues("SplitFractions", New String() {"0.4", "0.5"})
        ' The feed is doubled, so a calculation would give 80 for S2. Finding 40 and 60 below
        ' shows the products were left untouched.
        t.Stream("Feed").MolarFlow.SetValue(200, "kgmole/h")
        CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
        Assert.Equal(40, t.Stream("S2").MolarFlow.GetValue("kgmole/h"), 6)
        Assert.Equal(60, t.Stream("S3").MolarFlow.GetValue("kgmole/h"), 6)
        Assert.StartsWith("slError: " & hyINVALIDPARAMS & "SplitFractions", t.Status())
        Assert.Contains("not calculated", t.SimCase.TraceLines.Last())
        Assert.Contains("sum to 0.9", t.SimCase.TraceLines.Last())
    End Sub

    <Fact>
    Public Sub AFailedCalculationLeavesTheProductsAndTracesTheUnitsError()
        Dim t As TestCase = Configured("0.4", "0.6")
        CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
        ' The new stream has no temperature, pressure or flow set.
        t.SimCase.Flowsheet.AddMaterialStream("Unknown")
        ' The feed port is moved to that stream, so the next solve fails while validation still
        ' passes.
        t.Extension.Connect("Inlet", "Material", "Feed", "Unknown")
        CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
        Assert.Equal(40, t.Stream("S2").MolarFlow.GetValue("kgmole/h"), 6)
        ' The trace line starts with the container's name, XT-100, and then gives the unit's own
        ' error text.
        Assert.Equal("XT-100: " & CALCULATE_FAILED & " The feed's temperature, pressure or flow is not known", t.SimCase.TraceLines.Last())
        Assert.StartsWith("slError: " & CALCULATE_FAILED, t.Status())
    End Sub

    <Fact>
    Public Sub AnUnconnectedOutletIsReported()
        Dim t As New TestCase()
        t.Extension.Connect("Inlet", "Material", "Feed", "Feed")
        ' Product2 is never connected. Validation stops the solve, so S2, which is connected,
        ' still gets no flow.
        t.Extension.Connect("Outlet", "Material", "Product1", "S2")
        CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
        Assert.False(t.Stream("S2").MolarFlow.IsKnown)
        Assert.StartsWith("slMissingInformation: Port Product2 is not connected", t.Status())
        Assert.Contains("port Product2 is not connected", t.SimCase.TraceLines.Last())
    End Sub
End Class
