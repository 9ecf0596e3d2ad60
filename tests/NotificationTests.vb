Imports Xunit
Imports ActiveXtender11

''' <summary>
''' Messages the host sends through the extension's variable Notification, and monitoring by a PME
''' agent.
''' </summary>
Public Class NotificationTests
    ''' <summary>
    ''' Messages reach the extension by writing them as the value of the host variable Notification.
    ''' </summary>
    Private Shared Sub Notify(ByVal t As TestCase, ByVal message As String)
        t.Container.FindVariable("Notification").Variable.Value = message
    End Sub

    <Fact>
    Public Sub RDATARevalidatesTheUnit()
        Dim t As New TestCase()
        Notify(t, "WDATA")
        Assert.EndsWith("slWarning: " & hyPENDINGVALIDATION, t.Status())
        Notify(t, "RDATA")
        ' With no port connected, revalidation fails and lists one reason per port, in port order,
        ' joined by "; ".
        Assert.EndsWith("slError: " & hyFAILEDVALIDATION & ": port Feed is not connected; port Product1 is not connected; port Product2 is not connected", t.Status())
    End Sub

    <Fact>
    Public Sub DisconnectPortLeavesEveryPortUnconnected()
        Dim t As New TestCase()
        t.ConnectAll()
        Notify(t, "DisconnectPort")
        Assert.Null(t.Port("Feed").connectedObject)
        Assert.Null(t.Port("Product1").connectedObject)
        Assert.Null(t.Port("Product2").connectedObject)
        ' Disconnecting every port also drops every material the extension kept for them.
        Assert.Equal(0, t.Extension.materials.Count())
    End Sub

    <Fact>
    Public Sub AnUnknownMessageRaisesError100()
        Dim t As New TestCase()
        Try
            Notify(t, "Hello")
            Assert.Fail("no error")
        Catch ex As Exception When Not TypeOf ex Is Xunit.Sdk.XunitException
            Assert.Equal(100, Err.Number)
            Assert.Equal("notification message Hello is not valid", ex.Message)
        End Try
    End Sub

    <Fact>
    Public Sub ARunningAgentHearsOfTheUnitsCallsAndParameterChanges()
        Dim agent As New PMEinterfaces.Agent
        ' Registers the agent under PMEAgent.Agent in RunningObjects, so GetObject finds it when
        ' "Notify" is handled. The Finally block revokes it so later tests see no agent, as
        ' NotifyWithoutARunningAgentRaisesError429 needs.
        agent.Start()
        Try
            Dim t As New TestCase()
        t.ConnectAll()
            Notify(t, "Notify")
            CType(t.Extension, HYSYS.ExtnUnitOperation).Execute(False)
            t.Extension.PutVariableValue("PressureDrop", "5000")
            Assert.Contains("MethodExecuted(Splitter, calculate, True)", agent.Received)
            ' The agent records errorDescription last, so an empty description leaves ", )" at the
            ' end of the line.
            Assert.Contains("SetVariableChanged(Splitter, PressureDrop, )", agent.Received)
        Finally
            agent.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub NotifyWithoutARunningAgentRaisesError429()
        Dim t As New TestCase()
        Try
            Notify(t, "Notify")
            Assert.Fail("no error")
        Catch ex As Exception When Not TypeOf ex Is Xunit.Sdk.XunitException
            ' With no agent registered, the GetObject stub raises error 429.
            Assert.Equal(429, Err.Number)
        End Try
    End Sub
End Class
