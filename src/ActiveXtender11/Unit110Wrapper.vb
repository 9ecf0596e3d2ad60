' Wraps a CAPE-OPEN unit operation and forwards the unit, identification, report and utilities
' calls to it. setUnit must run first: it records the version and stores the unit under each
' interface. Unit and utilities calls reach the wrapped unit only when that version is COV110.
' Initialize, Calculate, Validate and Edit tell an optional listener whether the call succeeded,
' and on failure hand over to forwardError.
Imports CAPEOPEN

Namespace ActiveXtender11

''' <summary>
''' implements forwarding to a unit operation 1.1 and interfaces with validation status
''' </summary>
''' <remarks></remarks>
Class Unit110Wrapper
    Implements ICapeUnit, ICapeIdentification, ICapeUnitReport, ICapeUtilities
    'the referenced unit operation
    Dim m_unit110 As ICapeUnit
    ''' <summary>
    ''' The same object as m_unit110 seen through ICapeUtilities, assigned only for COV110.
    ''' </summary>
    Dim m_Ut110 As ICapeUtilities
    'version
    Dim m_unitVersion As COIdentifiers.COVersions
    ''' <summary>
    ''' Stays Nothing when the unit lacks the report interface, because setUnit assigns it under
    ''' Resume Next.
    ''' </summary>
    Dim m_unitRep As ICapeUnitReport
    Dim m_unitId As ICapeIdentification

    ''' <summary>
    ''' Receives MethodExecuted calls with the component name, the method name and a success flag.
    ''' </summary>
    Dim m_Listener As PMEinterfaces.ICapeListener
    Friend Property myMonitoring() As CapeMonitoring
        Get
            myMonitoring = m_Listener
        End Get
        Set(ByVal Value As CapeMonitoring)
            m_Listener = Value
        End Set
    End Property

    ''' <summary>
    ''' m_unitId is set by setUnit for every version, so name and description work before any
    ''' version check.
    ''' </summary>
    Public Property ComponentDescription() As String Implements CAPEOPEN.ICapeIdentification.ComponentDescription
        Get
            ComponentDescription = m_unitId.ComponentDescription
        End Get
        Set(ByVal Value As String)

            m_unitId.ComponentDescription = Value
        End Set
    End Property

    Public Property ComponentName() As String Implements CAPEOPEN.ICapeIdentification.ComponentName
        Get
            ComponentName = m_unitId.ComponentName
        End Get
        Set(ByVal Value As String)
            m_unitId.ComponentName = Value
        End Set
    End Property

    Public ReadOnly Property parameters() As Object Implements CAPEOPEN.ICapeUtilities.parameters
        Get
            If m_unitVersion = COIdentifiers.COVersions.COV110 Then
                parameters = m_Ut110.parameters
            End If
        End Get
    End Property

    Public ReadOnly Property ports() As Object Implements CAPEOPEN.ICapeUnit.ports
        Get
            If m_unitVersion = COIdentifiers.COVersions.COV110 Then
                ports = m_unit110.ports
            End If
        End Get
    End Property

    Public WriteOnly Property simulationContext() As Object Implements CAPEOPEN.ICapeUtilities.simulationContext
        Set(ByVal Value As Object)
            On Error Resume Next
            If m_unitVersion = COIdentifiers.COVersions.COV110 Then
                m_Ut110.simulationContext = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ValStatus() As CAPEOPEN.CapeValidationStatus Implements CAPEOPEN.ICapeUnit.ValStatus
        Get
            If m_unitVersion = COIdentifiers.COVersions.COV110 Then ValStatus = m_unit110.ValStatus
        End Get
    End Property
    ''' <summary>
    ''' Cleared before the call so that a failing call under Resume Next, or a result that is not an
    ''' array, gives Nothing.
    ''' </summary>
    Public ReadOnly Property reports() As Object Implements CAPEOPEN.ICapeUnitReport.reports
        Get
            On Error Resume Next
            If m_unitRep IsNot Nothing Then
                reports = Nothing
                reports = m_unitRep.reports
                If (Not isArray_Renamed(reports)) Then reports = Nothing
            End If
        End Get
    End Property
    Public Property selectedReport() As String Implements CAPEOPEN.ICapeUnitReport.selectedReport
        Get
            If m_unitRep IsNot Nothing Then
                selectedReport = m_unitRep.selectedReport
            End If
        End Get
        Set(ByVal Value As String)
            If m_unitRep IsNot Nothing Then
                m_unitRep.selectedReport = Value
            End If
        End Set
    End Property

    Private Sub Class_Initialize_Renamed()
        'nothing to do
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_Listener = Nothing
        m_unit110 = Nothing
        m_unitId = Nothing
        m_unitRep = Nothing
    End Sub
    ''' <summary>
    ''' Assignments before On Error Resume Next raise to the caller if the unit lacks that
    ''' interface; only the report interface is optional.
    ''' </summary>
    Friend Sub setUnit(ByRef unit As Object, ByRef v As COIdentifiers.COVersions)
        'configuration registration
        m_unitVersion = v
        If (v = COIdentifiers.COVersions.COV110) Then
            m_unit110 = unit
            m_Ut110 = unit
        End If
        m_unitId = unit
        On Error Resume Next
        m_unitRep = unit
    End Sub
    Friend Sub wrapInitialize()
        On Error GoTo Err_Renamed
        If (m_unitVersion = COIdentifiers.COVersions.COV110) Then
            m_Ut110.Initialize()
        End If
        ' The listener is told of success only after the unit's call has returned without error.
        If m_Listener IsNot Nothing Then
            m_Listener.MethodExecuted(m_unitId.ComponentName, "initialize", True)
        End If
        Exit Sub
Err_Renamed:
        If m_Listener IsNot Nothing Then
            m_Listener.MethodExecuted(m_unitId.ComponentName, "initialize", False)
        End If
        forwardError("")
    End Sub
    Public Sub Calculate() Implements CAPEOPEN.ICapeUnit.Calculate
        On Error GoTo Err_Renamed
        If m_unitVersion = COIdentifiers.COVersions.COV110 Then m_unit110.Calculate()
        If m_Listener IsNot Nothing Then
            m_Listener.MethodExecuted(m_unitId.ComponentName, "calculate", True)
        End If
        Exit Sub
Err_Renamed:
        If m_Listener IsNot Nothing Then
            m_Listener.MethodExecuted(m_unitId.ComponentName, "calculate", False)
        End If
        forwardError("")
    End Sub

    Public Sub Initialize() Implements CAPEOPEN.ICapeUnit.Initialize,
                ICapeUtilities.Initialize
        On Error GoTo Err_Renamed
        If m_unitVersion = COIdentifiers.COVersions.COV110 Then
            m_Ut110.Initialize()
        End If
        If m_Listener IsNot Nothing Then
            m_Listener.MethodExecuted(m_unitId.ComponentName, "initialize", True)
        End If
        Exit Sub
Err_Renamed:
        If m_Listener IsNot Nothing Then
            m_Listener.MethodExecuted(m_unitId.ComponentName, "initialize", False)
        End If
        forwardError("")
    End Sub

    ''' <summary>
    ''' Save and Restore do nothing and never reach the wrapped unit.
    ''' </summary>
    Private Sub ICapeUnit_Restore(ByRef storage As Object) Implements CAPEOPEN.ICapeUnit.Restore
    End Sub

    Private Sub ICapeUnit_Save(ByRef storage As Object) Implements CAPEOPEN.ICapeUnit.Save
    End Sub

    ''' <summary>
    ''' No error handler and no listener call here, so errors from the unit's Terminate reach the
    ''' caller.
    ''' </summary>
    Public Sub Terminate() Implements CAPEOPEN.ICapeUnit.Terminate,
                 ICapeUtilities.Terminate
        If m_unitVersion = COIdentifiers.COVersions.COV110 Then
            m_Ut110.Terminate()
        End If
    End Sub
    Public Function Validate(ByRef message As String) As Boolean Implements CAPEOPEN.ICapeUnit.Validate
        On Error GoTo Err_Renamed
        ' For any version other than COV110, Validate stays False and message is untouched.
        If m_unitVersion = COIdentifiers.COVersions.COV110 Then Validate = m_unit110.Validate(message)
        Validate = Not (Not (Validate)) 'type the variable
        ' The listener gets the actual validation result, not a fixed True.
        If m_Listener IsNot Nothing Then m_Listener.MethodExecuted(m_unitId.ComponentName, "validate", Validate)
        Exit Function
Err_Renamed:
        If m_Listener IsNot Nothing Then m_Listener.MethodExecuted(m_unitId.ComponentName, "validate", False)
        forwardError("")
    End Function
    Public Function Edit() As Integer Implements CAPEOPEN.ICapeUtilities.edit
        On Error GoTo Err_Renamed
        ' Returns 1 when the version is not COV110 and the unit's Edit is not called.
        Edit = 1
        If m_unitVersion = COIdentifiers.COVersions.COV110 Then
            Edit = DirectCast(m_unit110, CAPEOPEN.ICapeUtilities).Edit()
        End If
        If m_Listener IsNot Nothing Then
            m_Listener.MethodExecuted(m_unitId.ComponentName, "edit", True)
        End If
        Exit Function
Err_Renamed:
        If m_Listener IsNot Nothing Then
            m_Listener.MethodExecuted(m_unitId.ComponentName, "edit", False)
        End If
        forwardError("")

    End Function
    ''' <summary>
    ''' Without a report interface nothing is produced and message keeps its value.
    ''' </summary>
    Public Sub ProduceReport(ByRef message As String) Implements CAPEOPEN.ICapeUnitReport.ProduceReport
        If m_unitRep IsNot Nothing Then m_unitRep.ProduceReport(message)
    End Sub

    ''' <summary>
    ''' Returns Nothing for any version other than COV110.
    ''' </summary>
    Friend Function getUnit() As Object
        If (m_unitVersion = COIdentifiers.COVersions.COV110) Then
            getUnit = m_unit110
        End If
    End Function


End Class
End Namespace
