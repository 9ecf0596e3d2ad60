Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Namespace ActiveXtender11
''' <summary>
''' Passes each listener notification straight on to the running PME agent. The subscription methods
''' of ICapeMonitoring do nothing here.
''' </summary>
<ProgId("ActiveXtender11.CapeMonitoring")> Public Class CapeMonitoring

    Implements PMEinterfaces.ICapeListener
    Implements PMEinterfaces.ICapeMonitoring

    Dim m_PMEListener As PMEinterfaces.ICapeListener

    Private Sub Class_Initialize_Renamed()
        Dim o As Object
        ' With the path left out, GetObject attaches to an instance of "PMEAgent.Agent" that is
        ' already running rather than starting one. If no agent is running it raises an error, so
        ' the constructor fails too.
        o = GetObject(, "PMEAgent.Agent")
        ' The late-bound object is cast to ICapeListener only at run time, because Option Strict
        ' is Off.
        m_PMEListener = o
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Repeats the constructor's lookup and replaces the stored agent reference with a fresh one.
    ''' </summary>
    Friend Sub InitPMEListener()
        Dim o As Object
        o = GetObject(, "PMEAgent.Agent")
        m_PMEListener = o
    End Sub
    Private Sub Class_Terminate_Renamed()
        m_PMEListener = Nothing
    End Sub

    Private Sub PMEinterfaces_ICapeListener_MethodExecuted(ByRef PMCName As String, ByRef methodName As String, ByRef succeeded As Boolean) Implements PMEinterfaces.ICapeListener.MethodExecuted
        ' All arguments are ByRef, so anything the agent writes back reaches the original caller.
        m_PMEListener.MethodExecuted(PMCName, methodName, succeeded)
    End Sub

    Private Sub PMEinterfaces_ICapeListener_MOPropertyChange(ByRef MaterialObjectName As String, ByRef propertyName As String, ByRef phaseName As String, ByRef basisName As String, ByRef value As Object) Implements PMEinterfaces.ICapeListener.MOPropertyChange
        m_PMEListener.MOPropertyChange(MaterialObjectName, propertyName, phaseName, basisName, value)
    End Sub

    Private Sub PMEinterfaces_ICapeListener_SetVariableChanged(ByRef PMCName As String, ByRef varName As String, ByRef value As Object, ByRef errorDescription As String) Implements PMEinterfaces.ICapeListener.SetVariableChanged
        m_PMEListener.SetVariableChanged(PMCName, varName, value, errorDescription)
    End Sub

    Private Sub PMEinterfaces_ICapeListener_SimulationFinished(ByRef PMCName As String, ByRef succeeded As Boolean) Implements PMEinterfaces.ICapeListener.SimulationFinished
        m_PMEListener.SimulationFinished(PMCName, succeeded)
    End Sub

    Private Sub ICapeListener_Terminate()
    End Sub

    Private Sub PMEinterfaces_ICapeMonitoring_AddCallerReference(ByRef callerobject As String, ByRef objReference As PMEinterfaces.ICapeListener) Implements PMEinterfaces.ICapeMonitoring.AddCallerReference
    End Sub

    Private Sub PMEinterfaces_ICapeMonitoring_AddMethodListener(ByRef callerobject As String, ByRef PMCName As String, ByRef PMCmethodname As String, ByRef onlyFailed As Boolean) Implements PMEinterfaces.ICapeMonitoring.AddMethodListener
    End Sub
    Private Sub PMEinterfaces_ICapeMonitoring_AddMOPropertyListener(ByRef callerobject As String, ByRef PMCName As String, ByRef matObjName As String, ByRef propertyName As String) Implements PMEinterfaces.ICapeMonitoring.AddMOPropertyListener
    End Sub
    Private Sub PMEinterfaces_ICapeMonitoring_AddParameterListener(ByRef callerobject As String, ByRef PMCName As String, ByRef parameterName As String, ByRef onlyFailed As Boolean) Implements PMEinterfaces.ICapeMonitoring.AddParameterListener
    End Sub

    Private Sub PMEinterfaces_ICapeMonitoring_AddSimulationFinished(ByRef callerobject As String, ByRef PMCName As String, ByRef onlyFailed As Boolean) Implements PMEinterfaces.ICapeMonitoring.AddSimulationFinished
    End Sub

    Private Sub ICapeMonitoring_Terminate()
    End Sub

    Private Sub PMEinterfaces_ICapeMonitoring_UnsubscribeListener(ByRef callerobject As String, ByRef PMCName As String) Implements PMEinterfaces.ICapeMonitoring.UnsubscribeListener
    End Sub

End Class
''' <summary>
''' Holds one monitoring choice each for Initialize, Calculate, Validate and Edit. An unset field
''' reads as monNo, the enum member with value 0.
''' </summary>
<ProgId("ActiveXtender11.CapeMonitoringInfo")> Public Class CapeMonitoringInfo
    Private m_methInitialize As Monitoring_Enum
    Private m_methCalculate As Monitoring_Enum
    Private m_methValidate As Monitoring_Enum
    Private m_methEdit As Monitoring_Enum

    ''' <summary>
    ''' Friend, so only code in this assembly can change these choices.
    ''' </summary>
    Friend Property MethEdit() As Monitoring_Enum
        Get
            MethEdit = m_methEdit
        End Get
        Set(ByVal Value As Monitoring_Enum)
            m_methEdit = Value
        End Set
    End Property
    Friend Property MethValidate() As Monitoring_Enum
        Get
            MethValidate = m_methValidate
        End Get
        Set(ByVal Value As Monitoring_Enum)
            m_methValidate = Value
        End Set
    End Property
    Friend Property MethCalculate() As Monitoring_Enum
        Get
            MethCalculate = m_methCalculate
        End Get
        Set(ByVal Value As Monitoring_Enum)
            m_methCalculate = Value
        End Set
    End Property
    Friend Property MethInitialize() As Monitoring_Enum
        Get
            MethInitialize = m_methInitialize
        End Get
        Set(ByVal Value As Monitoring_Enum)
            m_methInitialize = Value
        End Set
    End Property
End Class
End Namespace
