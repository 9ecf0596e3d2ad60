' Stand-in for the type library of a PME monitoring agent (PMEinterfaces): the two interfaces as
' the extension calls and implements them, and an agent with ProgId PMEAgent.Agent that records
' what it is told.
Imports System.Collections.Generic

Namespace PMEinterfaces

Public Interface ICapeListener
    Sub MethodExecuted(ByRef PMCName As String, ByRef methodName As String, ByRef succeeded As Boolean)
    Sub MOPropertyChange(ByRef MaterialObjectName As String, ByRef propertyName As String, ByRef phaseName As String, ByRef basisName As String, ByRef value As Object)
    Sub SetVariableChanged(ByRef PMCName As String, ByRef varName As String, ByRef value As Object, ByRef errorDescription As String)
    Sub SimulationFinished(ByRef PMCName As String, ByRef succeeded As Boolean)
End Interface

Public Interface ICapeMonitoring
    Sub AddCallerReference(ByRef callerobject As String, ByRef objReference As ICapeListener)
    Sub AddMethodListener(ByRef callerobject As String, ByRef PMCName As String, ByRef PMCmethodname As String, ByRef onlyFailed As Boolean)
    Sub AddMOPropertyListener(ByRef callerobject As String, ByRef PMCName As String, ByRef matObjName As String, ByRef propertyName As String)
    Sub AddParameterListener(ByRef callerobject As String, ByRef PMCName As String, ByRef parameterName As String, ByRef onlyFailed As Boolean)
    Sub AddSimulationFinished(ByRef callerobject As String, ByRef PMCName As String, ByRef onlyFailed As Boolean)
    Sub UnsubscribeListener(ByRef callerobject As String, ByRef PMCName As String)
End Interface

''' <summary>
''' A monitoring agent: each notification becomes one line of Received.
''' </summary>
<System.Runtime.InteropServices.ProgId("PMEAgent.Agent")>
Public Class Agent
    Implements ICapeListener
    Public ReadOnly Received As New List(Of String)

    ''' <summary>
    ''' The agent runs, so that GetObject(, "PMEAgent.Agent") attaches to it, until it stops.
    ''' </summary>
    Public Sub Start()
        ActiveXtender11.RegisterRunning("PMEAgent.Agent", Me)
    End Sub

    Public Sub [Stop]()
        ActiveXtender11.RevokeRunning("PMEAgent.Agent")
    End Sub

    Public Sub MethodExecuted(ByRef PMCName As String, ByRef methodName As String, ByRef succeeded As Boolean) Implements ICapeListener.MethodExecuted
        Received.Add("MethodExecuted(" & PMCName & ", " & methodName & ", " & succeeded & ")")
    End Sub

    Public Sub MOPropertyChange(ByRef MaterialObjectName As String, ByRef propertyName As String, ByRef phaseName As String, ByRef basisName As String, ByRef value As Object) Implements ICapeListener.MOPropertyChange
        Received.Add("MOPropertyChange(" & MaterialObjectName & ", " & propertyName & ", " & phaseName & ", " & basisName & ")")
    End Sub

    Public Sub SetVariableChanged(ByRef PMCName As String, ByRef varName As String, ByRef value As Object, ByRef errorDescription As String) Implements ICapeListener.SetVariableChanged
        Received.Add("SetVariableChanged(" & PMCName & ", " & varName & ", " & errorDescription & ")")
    End Sub

    Public Sub SimulationFinished(ByRef PMCName As String, ByRef succeeded As Boolean) Implements ICapeListener.SimulationFinished
        Received.Add("SimulationFinished(" & PMCName & ", " & succeeded & ")")
    End Sub
End Class

End Namespace
