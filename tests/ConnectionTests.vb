Imports System.Windows.Forms
Imports Xunit
Imports ActiveXtender11

''' <summary>
''' Every test edits the port grid through the editor inside WithView, then checks the unit's ports
''' and the extension's materials once the callback has returned.
''' </summary>
Public Class ConnectionTests
    ''' <summary>
    ''' Goes through the materials from index 1 to Count and returns the CAPE material object of the
    ''' first one whose name equals streamName. Returns Nothing when no material has that name.
    ''' </summary>
    Private Function MaterialObjectOf(ByVal t As TestCase, ByVal streamName As String) As Object
        For i As Integer = 1 To t.Extension.materials.Count()
            Dim mat As MaterialClass = t.Extension.materials.Item(i)
            If mat.name = streamName Then Return mat.CapeMaterialObject
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub StreamsChosenInTheGridConnectToThePorts()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       ' The third argument picks the port's row: 0 Feed, 1 Product1, 2 Product2,
                       ' in the order ViewListsPortsAndParameters checks. The chosen stream name
                       ' then shows in column 3.
                       TestCase.EnterInCell(frm, 0, 0, "Feed")
                       TestCase.EnterInCell(frm, 0, 1, "S2")
                       Assert.Equal({"Feed", "S2", ""}, TestCase.Column(frm.fgConnections, 3))
                   End Sub)
        ' Checked after WithView, so these connections outlast the editing callback.
        Assert.Same(MaterialObjectOf(t, "Feed"), t.Port("Feed").connectedObject)
        Assert.Same(MaterialObjectOf(t, "S2"), t.Port("Product1").connectedObject)
        Assert.Null(t.Port("Product2").connectedObject)
    End Sub

    <Fact>
    Public Sub AnotherStreamReplacesTheFirstOnAPort()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       TestCase.EnterInCell(frm, 0, 1, "S2")
                       TestCase.EnterInCell(frm, 0, 1, "S3")
                       Assert.Equal({"", "S3", ""}, TestCase.Column(frm.fgConnections, 3))
                   End Sub)
        ' Only S3's material is left, so the stream that was replaced does not keep its material
        ' beside the new one.
        Assert.Equal(1, t.Extension.materials.Count())
        Assert.Same(MaterialObjectOf(t, "S3"), t.Port("Product1").connectedObject)
    End Sub

    <Fact>
    Public Sub DeleteDisconnectsThePort()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       TestCase.EnterInCell(frm, 0, 0, "Feed")
                       TestCase.EnterInCell(frm, 0, 1, "S2")
                       ' Selects the stream cell of row 0, so the Delete key clears only Feed; S2
                       ' on Product1 stays.
                       TestCase.ClickCell(frm.fgConnections, 0, 3)
                       TestCase.Raise(frm.fgConnections, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                       Assert.Equal({"", "S2", ""}, TestCase.Column(frm.fgConnections, 3))
                   End Sub)
        Assert.Null(t.Port("Feed").connectedObject)
        ' Only S2's material is left, so the deleted connection took its material with it.
        Assert.Equal(1, t.Extension.materials.Count())
    End Sub

    <Fact>
    Public Sub ANameThatIsNoStreamLeavesThePortAsItWas()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       TestCase.EnterInCell(frm, 0, 0, "Feed")
                       TestCase.EnterInCell(frm, 0, 0, "Nowhere")
                       Assert.Equal("Feed", TestCase.Column(frm.fgConnections, 3)(0))
                   End Sub)
        Assert.Same(MaterialObjectOf(t, "Feed"), t.Port("Feed").connectedObject)
        ' The unknown name changes neither the grid nor the port. Its only trace is a line in the
        ' case's trace.
        Assert.Contains(t.SimCase.TraceLines, Function(l) l.Contains("no stream Nowhere"))
    End Sub

    <Fact>
    Public Sub MaterialsOnPortsTheUnitLetGoAreDroppedAfterItsEditor()
        Dim t As New TestCase()
        t.WithView(Sub(frm)
                       TestCase.EnterInCell(frm, 0, 0, "Feed")
                       ' Disconnects on the unit's own port, not through the grid. The grid shows
                       ' the change only after the unit's interface button is clicked, and no
                       ' material is left once the view is done.
                       t.Port("Feed").Disconnect()
                       frm.cmdViewUOInterface.PerformClick()
                       Assert.Equal("", TestCase.Column(frm.fgConnections, 3)(0))
                   End Sub)
        Assert.Equal(0, t.Extension.materials.Count())
    End Sub
End Class
