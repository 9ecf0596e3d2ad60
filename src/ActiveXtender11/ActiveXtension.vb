' Hosts a CAPE-OPEN 1.1 unit inside the host's extension container and carries data between the
' host's streams, the unit's ports and parameters, and the configuration forms. Initialize stores
' the container, creates the unit from the ProgID held in a container variable, and then either
' restores the state that Save wrote into container text variables or gives the operation a
' default name. Connect wraps each chosen stream in a MaterialClass kept in m_materials and
' connects that material to the named port. Execute loads the inlet materials from their streams,
' validates and calculates the unit, and copies the outlet materials back into the streams. The
' fields m_status, m_statusMsg and m_invalidParams are shared by UnitValidate, Execute,
' statusText, StatusQuery and the trace window. CapeMonitoring passes listener calls on to an
' agent that is already running.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports CAPEOPEN

Namespace ActiveXtender11
''' <summary>
''' The extension unit operation the host creates. It hosts the CAPE-OPEN 1.1 unit named by the
''' container's variable extensionProgID, connects the host's streams to the unit's ports through
''' material objects, shows the configuration forms and runs the unit when the host solves.
''' </summary>
<ProgId("ActiveXtender11.ActiveXtension")> Public Class ActiveXtension
    Implements HYSYS.ExtnUnitOperation

    ''' <summary>
    ''' Default operation names are this code, a dash and a number: XT-100, XT-101 ...
    ''' </summary>
    Private Const EXTENSION_CODE As String = "XT"
    ' The extension's variables in its container, as ActiveXtender11.EDF lists them.
    Private Const VAR_PROGID As String = "extensionProgID"
    ''' <summary>
    ''' Initialize sets this to 0; the EnableLogicals property hands the variable object itself to
    ''' its callers.
    ''' </summary>
    Private Const VAR_ENABLE_LOGICALS As String = "EnableLogicals"
    ''' <summary>
    ''' Holds a copy of one item of one array parameter, chosen by VarToExport and ExportedIndex:
    ''' mirrorExportedItem writes it and VariableChanged reads a new host value back.
    ''' </summary>
    Private Const VAR_EXPORTED As String = "ArrayExportedVar"
    ''' <summary>
    ''' TriggerSolver writes a new number here each time, so the host sees a changed value and
    ''' solves.
    ''' </summary>
    Private Const VAR_SOLVE As String = "SolveTrigger"
    ''' <summary>
    ''' The text of this variable goes to COGents_InterpretNotification whenever it changes.
    ''' </summary>
    Private Const VAR_NOTIFICATION As String = "Notification"
    ''' <summary>
    ''' The three Saved* variables hold the tab- and line-separated text that Save writes and recall
    ''' parses; both methods must keep that format.
    ''' </summary>
    Private Const VAR_SAVED_PORTS As String = "SavedPorts"
    Private Const VAR_SAVED_PARAMETERS As String = "SavedParameters"
    Private Const VAR_SAVED_IDENTIFICATION As String = "SavedIdentification"

    ''' <summary>
    ''' Set only by Initialize; every member that reads or writes host variables or the flowsheet
    ''' goes through it, so Initialize must run before any of them.
    ''' </summary>
    Private m_container As HYSYS.ExtnUnitOperationContainer
    ''' <summary>
    ''' Nothing before Initialize and again after Terminate; StatusQuery and ports_count check for
    ''' Nothing, while the other members take a live unit for granted.
    ''' </summary>
    Private m_unit As Unit110Wrapper
    ''' <summary>
    ''' One MaterialClass for each connected port, indexed from 1. Connect adds to it, and
    ''' Disconnect and DisconnectDanglingMaterials remove through dropMaterial. connectedStreamName
    ''' finds a port's stream by comparing object identity with the port's connected object.
    ''' </summary>
    Private m_materials As New COMaterials
    ''' <summary>
    ''' View creates the form on first use and reuses it after that; Terminate disposes of it, and
    ''' refreshUnitReportsList does nothing while it is Nothing.
    ''' </summary>
    Private m_form As frmConfigureUnit
    Private m_utHy3 As New UtilsHy3
    ''' <summary>
    ''' Starting at csNotValidated makes statusText report pending validation, in yellow, until
    ''' UnitValidate or Execute first sets a state.
    ''' </summary>
    Private m_status As hyUtils.COStatus_enum = hyUtils.COStatus_enum.csNotValidated
    ''' <summary>
    ''' The detail text that statusText appends, taken from the unit's Validate message or from
    ''' Err.Description.
    ''' </summary>
    Private m_statusMsg As String
    ''' <summary>
    ''' Comma-separated names of the parameters whose own Validate failed, for example "P, T";
    ''' UnitValidate rebuilds it on each call.
    ''' </summary>
    Private m_invalidParams As String
    ''' <summary>
    ''' True at the start, so the first fill of either grid builds its rows. Only
    ''' FillVariablesMatrix sets it back to False.
    ''' </summary>
    Private m_gridChange As Boolean = True
    ''' <summary>
    ''' Indexes the array returned by the parameter's value, the same index that the vector grid
    ''' shows in its row names varName_i.
    ''' </summary>
    Private m_exportedIndex As Integer
    ''' <summary>
    ''' An empty name means no item is exported; mirrorExportedItem and VariableChanged then return
    ''' at once.
    ''' </summary>
    Private m_varToExport As String

#Region "Host calls"
    ''' <summary>
    ''' Works in a fixed order: store the container, record the host build, set the logicals
    ''' variable to 0, create and initialize the unit, and only then restore saved state, since
    ''' recall reads the unit's parameters and ports.
    ''' </summary>
    Public Sub Initialize(ByVal Container As HYSYS.ExtnUnitOperationContainer, ByVal IsRecalling As Boolean) Implements HYSYS.ExtnUnitOperation.Initialize
        m_container = Container
        SetHYSYSversion(Container.SimulationCase.Application.BuildNumber)
        initializeVar(m_container, VAR_ENABLE_LOGICALS, 0)
        m_unit = New Unit110Wrapper
        ' The ProgID is read from the container variable, so that variable must already name a
        ' registered unit. CreateObject raises if it does not, and nothing here catches the error,
        ' so it reaches the host.
        m_unit.setUnit(CreateObject(extensionProgID.Value), COIdentifiers.COVersions.COV110)
        m_unit.wrapInitialize()
        If IsRecalling Then
            recall()
        Else
            ' A new operation gets a name built from EXTENSION_CODE, while a recalled operation
            ' keeps the name the host stored for it.
            PutDefaultName(m_container, EXTENSION_CODE)
        End If
    End Sub

    ''' <summary>
    ''' Sets the stored name and description back first, then the stored parameter values, and
    ''' connects the stored streams again, as the forms do; a stream no longer in the flowsheet
    ''' leaves its port open.
    ''' </summary>
    Private Sub recall()
        ' The limit of 2 keeps a description that contains tabs whole: "Mixer<Tab>a<Tab>b" gives
        ' the name "Mixer" and the description "a<Tab>b". A saved value with no tab gives a single
        ' part and is skipped.
        Dim parts As String() = Split(CStr(findVariable(m_container, VAR_SAVED_IDENTIFICATION).Variable.Value), vbTab, 2)
        If UBound(parts) = 1 Then setIdentification(parts(0), parts(1))
        For Each line As String In Split(CStr(findVariable(m_container, VAR_SAVED_PARAMETERS).Variable.Value), vbLf)
            parts = Split(line, vbTab)
            If UBound(parts) <> 1 Then Continue For
            ' Array values were saved as items joined by semicolons, so they are split again here,
            ' for example "1;2;3" into three texts. PutVectorVariableValues then converts them to
            ' the type of the item.
            If CType(getParamByName(parts(0)).Specification, ICapeParameterSpec).Type = CapeParamType.CAPE_ARRAY Then
                PutVectorVariableValues(parts(0), Split(parts(1), ";"))
            Else
                ' Scalar texts go through PutVariableValue, which converts the text according to
                ' the parameter's type specification.
                PutVariableValue(parts(0), parts(1))
            End If
        Next
        Dim port As ICapeUnitPort
        For Each line As String In Split(CStr(findVariable(m_container, VAR_SAVED_PORTS).Variable.Value), vbLf)
            parts = Split(line, vbTab)
            If UBound(parts) <> 1 Then Continue For
            ' The port's direction and type come from the unit's own port and not from the saved
            ' line; a port name that the unit no longer has gives Nothing here.
            port = getPort(parts(0))
            Connect(portDirectionName(port.direction), portTypeName(port.portType), parts(0), parts(1))
        Next
    End Sub

    ''' <summary>
    ''' Inlet streams go into their material objects, the unit is validated and, when valid,
    ''' calculated; its outlet materials then go back into the product streams. An invalid unit
    ''' leaves the products as they were.
    ''' </summary>
    Public Sub Execute(ByVal Forgetting As Boolean) Implements HYSYS.ExtnUnitOperation.Execute
        ' A Forgetting pass leaves the streams, the materials and m_status untouched.
        If Forgetting Then Exit Sub
        ' Any error while loading inlets or writing outlets ends at failed, which sets
        ' csCalculateFailed and keeps Err.Description for the status text.
        On Error GoTo failed
        Dim i As Integer
        Dim mat As MaterialClass
        For i = 1 To m_materials.Count()
            mat = m_materials.Item(i)
            ' The direction string was stored on the material by Connect, from portDirectionName
            ' of the port.
            If mat.ConnectedPortDirection = INLET_STR Then
                ' The stream is looked up again by the material's name on every solve, and its
                ' current state is then loaded into the material.
                mat.SetStream(HYSYSfindStream(m_container.Flowsheet, mat.name))
                mat.PopulateMaterialClass()
            End If
        Next
        ' UnitValidate has already stored csInvalid or csValidateCrashed, so statusText can build
        ' the message; the colour argument is not used here.
        If Not UnitValidate("") Then
            HyTraceMsg(m_container, "The unit was not calculated. " & statusText(0))
            Exit Sub
        End If
        ' Errors raised by Calculate itself go to their own handler, which traces them through
        ' TraceCOError and so uses the unit's ECapeUser description when it has one.
        On Error GoTo calculateFailed
        m_unit.Calculate()
        ' From here on, errors go back to the generic handler, so a failure while writing outlets
        ' is reported as unexpected and not as a calculation failure.
        On Error GoTo failed
        For i = 1 To m_materials.Count()
            mat = m_materials.Item(i)
            If mat.ConnectedPortDirection = OUTLET_STR Then
                ' PopulateFluid fills HyFluid from the calculated material; only temperature,
                ' pressure, molar flow and molar fractions are then written to the product stream.
                mat.PopulateFluid()
                Dim strm As HYSYS.ProcessStream = HYSYSfindStream(m_container.Flowsheet, mat.name)
                strm.Temperature.Value = mat.HyFluid.Temperature.Value
                strm.Pressure.Value = mat.HyFluid.Pressure.Value
                strm.MolarFlow.Value = mat.HyFluid.MolarFlow.Value
                strm.MolarFractions.Values = mat.HyFluid.MolarFractions.Values
            End If
        Next
        ' Reached only when both the calculation and all outlet copies have finished; statusText
        ' maps this state to green through its Case Else.
        m_status = hyUtils.COStatus_enum.csSolvedOK
        Exit Sub
' Each handler ends in Exit Sub, so control never falls through into the next label.
calculateFailed:
        m_status = hyUtils.COStatus_enum.csCalculateFailed
        m_statusMsg = Err.Description
        TraceCOError(Nothing, CALCULATE_FAILED & " ")
        Exit Sub
failed:
        m_status = hyUtils.COStatus_enum.csCalculateFailed
        m_statusMsg = Err.Description
        HyTraceMsg(m_container, UNEXPECTED_ERROR & "solving: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Tells the host what keeps the unit from being solved, or that it is solved.
    ''' </summary>
    Public Sub StatusQuery(ByVal Status As HYSYS.ObjectStatus) Implements HYSYS.ExtnUnitOperation.StatusQuery
        ' With no unit, before Initialize or after Terminate, no condition is reported at all.
        If m_unit Is Nothing Then Exit Sub
        Dim ports As ICapeCollection = m_unit.ports
        For i As Integer = 1 To ports.Count()
            ' Each open port adds its own missing-information condition, so a unit with two open
            ' ports reports two.
            If CType(ports.Item(i), ICapeUnitPort).connectedObject Is Nothing Then
                Status.AddStatusCondition(HYSYS.StatusLevel_enum.slMissingInformation, 1, "Port " & getCOIdName(ports.Item(i)) & " is not connected")
            End If
        Next
        Dim color As Integer
        ' statusText sets color by reference: red gives an error, yellow (not yet validated, or
        ' validated but not solved) gives a warning, and green gives OK.
        Dim text As String = statusText(color)
        Select Case color
            Case hyRED
                Status.AddStatusCondition(HYSYS.StatusLevel_enum.slError, 2, text)
            Case hyYELLOW
                Status.AddStatusCondition(HYSYS.StatusLevel_enum.slWarning, 3, text)
            Case Else
                Status.AddStatusCondition(HYSYS.StatusLevel_enum.slOK, 0, text)
        End Select
    End Sub

    ''' <summary>
    ''' A new value of ArrayExportedVar goes into the exported array item; the text of Notification
    ''' is a message from the host.
    ''' </summary>
    Public Sub VariableChanged(ByVal Variable As HYSYS.InternalVariableWrapper) Implements HYSYS.ExtnUnitOperation.VariableChanged
        ' Only these two variable names are handled; changes to any other variable are ignored.
        Select Case Variable.Name
            Case VAR_NOTIFICATION
                COGents_InterpretNotification(CStr(Variable.Variable.Value), Me)
            Case VAR_EXPORTED
                If Len(m_varToExport) = 0 Then Exit Sub
                Dim p As ICapeParameter = getParamByName(m_varToExport)
                ' The value is read as a whole array, one item is changed, and the whole array is
                ' written back. A host value equal to the current item, as after
                ' mirrorExportedItem writes it, leaves the parameter untouched.
                Dim values As Object = p.value
                If values(m_exportedIndex) <> Variable.Variable.Value Then
                    values(m_exportedIndex) = Variable.Variable.Value
                    p.value = values
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Accepts every change the host proposes.
    ''' </summary>
    Public Function VariableChanging(ByVal Variable As HYSYS.InternalVariableWrapper) As Boolean Implements HYSYS.ExtnUnitOperation.VariableChanging
        Return True
    End Function

    ''' <summary>
    ''' Stores each port's connected stream and each input parameter's value in the container, one
    ''' a line: name, tab, stream or value (the items of an array separated by semicolons); and the
    ''' unit's name, tab, description.
    ''' </summary>
    Public Sub Save() Implements HYSYS.ExtnUnitOperation.Save
        ' Only connected ports are saved; the stream name comes from m_materials and is "" when
        ' the port's object is not one of those materials.
        Dim lines As String = ""
        Dim ports As ICapeCollection = m_unit.ports
        For i As Integer = 1 To ports.Count()
            If CType(ports.Item(i), ICapeUnitPort).connectedObject IsNot Nothing Then
                lines = lines & getCOIdName(ports.Item(i)) & vbTab & connectedStreamName(ports.Item(i)) & vbLf
            End If
        Next
        setHyVar(m_container, VAR_SAVED_PORTS, lines)
        lines = ""
        Dim params As ICapeCollection = m_unit.parameters
        Dim p As ICapeParameter
        For i As Integer = 1 To params.Count()
            p = params.Item(i)
            ' Output parameters are left out; input and input/output parameters are saved, and
            ' recall sets them back.
            If p.Mode <> CapeParamMode.CAPE_OUTPUT Then
                ' The parentheses pass a copy of the value to the ByRef argument. Array items are
                ' joined with ";", which recall splits again.
                lines = lines & getCOIdName(p) & vbTab & variantToStrAlways((p.value), ";", True) & vbLf
            End If
        Next
        setHyVar(m_container, VAR_SAVED_PARAMETERS, lines)
        ' Name and description are joined by one tab; recall splits with a limit of 2, so only the
        ' name has to be free of tabs.
        setHyVar(m_container, VAR_SAVED_IDENTIFICATION, m_unit.ComponentName & vbTab & m_unit.ComponentDescription)
    End Sub

    ''' <summary>
    ''' The form is created once and keeps a reference back to this object so it can call the Friend
    ''' members; the Modal style is passed to Display.
    ''' </summary>
    Public Sub View() Implements HYSYS.ExtnUnitOperation.View
        If m_form Is Nothing Then
            m_form = New frmConfigureUnit
            m_form.parent_Renamed = Me
        End If
        m_form.Display(m_container.Name, FormShowStyle.Modal)
    End Sub

    ''' <summary>
    ''' Tears down the form first, then the unit, then the materials. m_unit is set to Nothing so
    ''' that StatusQuery and ports_count see that the unit is gone.
    ''' </summary>
    Public Sub Terminate() Implements HYSYS.ExtnUnitOperation.Terminate
        If m_form IsNot Nothing Then
            m_form.kill_Renamed()
            m_form.Dispose()
            m_form = Nothing
        End If
        If m_unit IsNot Nothing Then m_unit.Terminate()
        m_unit = Nothing
        m_materials.Terminate()
    End Sub
#End Region

#Region "Members the forms and modules use"
    ''' <summary>
    ''' The Friend members below are the interface that frmConfigureUnit and COGents use to reach
    ''' the container, the unit and the materials.
    ''' </summary>
    Friend ReadOnly Property hContainer() As HYSYS.ExtnUnitOperationContainer
        Get
            Return m_container
        End Get
    End Property

    Friend ReadOnly Property capeunit() As Unit110Wrapper
        Get
            Return m_unit
        End Get
    End Property

    Friend ReadOnly Property materials() As COMaterials
        Get
            Return m_materials
        End Get
    End Property

    ''' <summary>
    ''' Returns the host variable object and not its value; callers read .Value, as Initialize does.
    ''' </summary>
    Friend ReadOnly Property extensionProgID() As Object
        Get
            Return findVariable(m_container, VAR_PROGID).Variable
        End Get
    End Property

    Friend ReadOnly Property EnableLogicals() As Object
        Get
            Return findVariable(m_container, VAR_ENABLE_LOGICALS).Variable
        End Get
    End Property

    Friend Property ExportedIndex() As Integer
        Get
            Return m_exportedIndex
        End Get
        Set(ByVal Value As Integer)
            m_exportedIndex = Value
        End Set
    End Property

    Friend Property VarToExport() As String
        Get
            Return m_varToExport
        End Get
        Set(ByVal Value As String)
            ' The new name is mirrored at once with the current index, so ExportedIndex must be
            ' set before VarToExport, or the item at the old index is copied.
            m_varToExport = Value
            mirrorExportedItem()
        End Set
    End Property

    ''' <summary>
    ''' ArrayExportedVar takes the value of the exported array item.
    ''' </summary>
    Private Sub mirrorExportedItem()
        If Len(m_varToExport) = 0 Then Exit Sub
        ' Copies the item at m_exportedIndex of the parameter's current value array into
        ' ArrayExportedVar.
        setHyVar(m_container, VAR_EXPORTED, getParamByName(m_varToExport).value(m_exportedIndex))
    End Sub

    ''' <summary>
    ''' True makes the next FillVariablesMatrix (and FillConnectionsMatrix) rebuild the rows.
    ''' </summary>
    Friend Property GridChange() As Boolean
        Get
            Return m_gridChange
        End Get
        Set(ByVal Value As Boolean)
            m_gridChange = Value
        End Set
    End Property

    Friend Function ports_count() As Integer
        ' Returns 0 with no unit, so loops bounded by this count do not run.
        If m_unit Is Nothing Then Return 0
        Return CType(m_unit.ports, ICapeCollection).Count()
    End Function

    ''' <summary>
    ''' The item of the unit's collection (ports or parameters) of that name, or Nothing.
    ''' </summary>
    Private Function itemNamed(ByVal collection As ICapeCollection, ByVal name As String) As Object
        ' CAPE-OPEN collections count from 1. The first item whose name matches exactly wins, and
        ' Nothing comes back when none matches, which getPort and getParamByName pass on.
        For i As Integer = 1 To collection.Count()
            If getCOIdName(collection.Item(i)) = name Then Return collection.Item(i)
        Next
        Return Nothing
    End Function

    Private Function getPort(ByVal portName As String) As ICapeUnitPort
        Return itemNamed(m_unit.ports, portName)
    End Function

    ''' <summary>
    ''' These strings are stored on the materials by Connect and written into the XML that COGents
    ''' builds; any other type becomes "Any".
    ''' </summary>
    Friend Function portTypeName(ByVal t As CapePortType) As String
        Select Case t
            Case CapePortType.CAPE_MATERIAL : Return "Material"
            Case CapePortType.CAPE_ENERGY : Return "Energy"
            Case CapePortType.CAPE_INFORMATION : Return "Information"
            Case Else : Return "Any"
        End Select
    End Function

    ''' <summary>
    ''' The combo lists the flowsheet's material streams.
    ''' </summary>
    Friend Sub GenerateAttachables(ByRef combo As ComboBox, ByRef portDir As String, ByRef portType As String)
        putComboFromArray(combo, m_container.Flowsheet.Streams.Names)
    End Sub

    ''' <summary>
    ''' Connects the port to a material object holding the stream. A port that held a stream is
    ''' first disconnected; a name that is no stream of the flowsheet changes nothing.
    ''' </summary>
    Friend Sub Connect(ByRef portDir As String, ByRef portType As String, ByRef portName As String, ByRef streamName As String)
        ' The stream is checked first, so an unknown name leaves any existing connection of the
        ' port as it was.
        Dim strm As HYSYS.ProcessStream = HYSYSfindStream(m_container.Flowsheet, streamName)
        If strm Is Nothing Then
            HyTraceMsg(m_container, "There is no stream " & streamName & " to connect to port " & portName)
            Exit Sub
        End If
        Dim port As ICapeUnitPort = getPort(portName)
        ' Disconnect also drops every material recorded under this port name, so the old material
        ' does not stay in m_materials.
        If port.connectedObject IsNot Nothing Then Disconnect(portDir, portType, portName, "")
        Dim mat As New MaterialClass
        ' The material learns its owner, stream, and port name, type and direction before the port
        ' connects to it; Execute later reads the direction and FillConnectionsMatrix reads the
        ' stream name.
        mat.init(Me)
        mat.SetStream(strm)
        mat.SetConnectedPortName(portName)
        mat.SetConnectedPortType(portType)
        mat.SetConnectedPortDirection(portDir)
        ' If the unit refuses the material, the error leaves Connect before the material is added
        ' to m_materials.
        port.Connect(mat.CapeMaterialObject)
        m_materials.Add(mat)
    End Sub

    Friend Sub Disconnect(ByRef portDir As String, ByRef portType As String, ByRef portName As String, ByRef matName As String)
        Dim port As ICapeUnitPort = getPort(portName)
        If port IsNot Nothing AndAlso port.connectedObject IsNot Nothing Then port.Disconnect()
        ' The loop runs backward because Remove shifts later items down: with three materials,
        ' removing item 2 moves item 3 into slot 2, which a forward loop would then skip.
        For i As Integer = m_materials.Count() To 1 Step -1
            If CType(m_materials.Item(i), MaterialClass).ConnectedPortName = portName Then dropMaterial(i)
        Next
    End Sub

    ''' <summary>
    ''' The material is terminated before it leaves the collection.
    ''' </summary>
    Private Sub dropMaterial(ByVal i As Integer)
        CType(m_materials.Item(i), MaterialClass).Terminate()
        m_materials.Remove(i)
    End Sub

    ''' <summary>
    ''' Drops each material whose port the unit no longer has or no longer connects to it.
    ''' </summary>
    Friend Sub DisconnectDanglingMaterials()
        Dim mat As MaterialClass
        Dim port As ICapeUnitPort
        ' Backward for the same reason as in Disconnect. A port that the unit dropped, for example
        ' after a parameter change, returns Nothing and its material is dropped; a port that now
        ' holds another object drops it too.
        For i As Integer = m_materials.Count() To 1 Step -1
            mat = m_materials.Item(i)
            port = getPort(mat.ConnectedPortName)
            If port Is Nothing OrElse port.connectedObject IsNot mat.CapeMaterialObject Then dropMaterial(i)
        Next
    End Sub

    ''' <summary>
    ''' One row a port: name, type, direction and the connected stream.
    ''' </summary>
    Friend Sub FillConnectionsMatrix(ByRef grid As DataGridView)
        Dim ports As ICapeCollection = m_unit.ports
        Dim port As ICapeUnitPort
        ' Rows are rebuilt when GridChange is set or the number of ports has changed; otherwise
        ' the existing rows are overwritten in place. This method never clears GridChange.
        If m_gridChange Or grid.Rows.Count <> ports.Count() Then
            grid.Rows.Clear()
            ' DataGridView rejects Rows.Add with a count below 1, hence the guard for a unit with
            ' no ports.
            If ports.Count() > 0 Then grid.Rows.Add(ports.Count())
        End If
        For i As Integer = 1 To ports.Count()
            port = ports.Item(i)
            ' Collection item i goes to grid row i - 1, because grid rows count from 0.
            putTextToGrid(grid, i - 1, 0, getCOIdName(port))
            putTextToGrid(grid, i - 1, 1, portTypeName(port.portType))
            putTextToGrid(grid, i - 1, 2, portDirectionName(port.direction))
            putTextToGrid(grid, i - 1, 3, connectedStreamName(port))
        Next
    End Sub

    ''' <summary>
    ''' Matches by object identity, returning "" for an open port or for a port connected to an
    ''' object that is not in m_materials.
    ''' </summary>
    Friend Function connectedStreamName(ByVal port As ICapeUnitPort) As String
        For i As Integer = 1 To m_materials.Count()
            If CType(m_materials.Item(i), MaterialClass).CapeMaterialObject Is port.connectedObject Then
                Return CType(m_materials.Item(i), MaterialClass).name
            End If
        Next
        Return ""
    End Function

    Friend Function getParamByName(ByRef name As String) As ICapeParameter
        Return itemNamed(m_unit.parameters, name)
    End Function

    ''' <summary>
    ''' One row a parameter: name, type, mode, bounds, value ([...] for an array) and validation.
    ''' </summary>
    Friend Sub FillVariablesMatrix(ByRef grid As DataGridView, ByRef refresh As Boolean)
        Dim params As ICapeCollection = m_unit.parameters
        ' When the row count still fits and refresh is False the grid is left as it is; with
        ' refresh True the values are rewritten in the existing rows.
        If m_gridChange Or grid.Rows.Count <> params.Count() Then
            grid.Rows.Clear()
            If params.Count() > 0 Then grid.Rows.Add(params.Count())
        ElseIf Not refresh Then
            Exit Sub
        End If
        ' Cleared here, so later calls rebuild the rows only when the number of parameters changes
        ' or GridChange is set again.
        m_gridChange = False
        Dim p As ICapeParameter
        Dim spec As ICapeParameterSpec
        Dim msg As String
        For i As Integer = 1 To params.Count()
            p = params.Item(i)
            spec = p.Specification
            putTextToGrid(grid, i - 1, 0, getCOIdName(p))
            putTextToGrid(grid, i - 1, 1, paramTypeName(spec.Type))
            ' Choose counts from 1, so the mode is shifted by one: mode 1 gives "Output".
            putTextToGrid(grid, i - 1, 2, Choose(p.Mode + 1, "Input", "Output", "Input/Output"))
            Select Case spec.Type
                Case CapeParamType.CAPE_REAL
                    ' Only real and integer specifications have bounds; every other type shows
                    ' empty bound cells.
                    putTextToGrid(grid, i - 1, 3, CStr(CType(spec, ICapeRealParameterSpec).LowerBound))
                    putTextToGrid(grid, i - 1, 4, CStr(CType(spec, ICapeRealParameterSpec).UpperBound))
                Case CapeParamType.CAPE_INT
                    putTextToGrid(grid, i - 1, 3, CStr(CType(spec, ICapeIntegerParameterSpec).LowerBound))
                    putTextToGrid(grid, i - 1, 4, CStr(CType(spec, ICapeIntegerParameterSpec).UpperBound))
                Case Else
                    putTextToGrid(grid, i - 1, 3, "")
                    putTextToGrid(grid, i - 1, 4, "")
            End Select
            Select Case spec.Type
                Case CapeParamType.CAPE_ARRAY
                    ' Arrays show only a marker here; their items are edited through
                    ' FillVectorVariableMatrix and PutVectorVariableValues.
                    putTextToGrid(grid, i - 1, 5, "[...]")
                Case CapeParamType.CAPE_BOOLEAN
                    ' Lower case makes "True" show as "true", matching the entries of
                    ' GenerateBooleanList.
                    putTextToGrid(grid, i - 1, 5, LCase(CStr(p.value)))
                Case Else
                    putTextToGrid(grid, i - 1, 5, CStr(p.value))
            End Select
            ' Reset for each row so that a message from the previous parameter cannot appear
            ' against this one.
            msg = ""
            putTextToGrid(grid, i - 1, 6, IIf(p.Validate(msg), "Valid", "Invalid: " & msg))
        Next
    End Sub

    ''' <summary>
    ''' Converts the text to the parameter's type and sets the parameter's value.
    ''' </summary>
    Friend Sub PutVariableValue(ByRef pinName As String, ByRef PinValue As Object)
        Dim p As ICapeParameter = getParamByName(pinName)
        Dim text As String = CStr(PinValue)
        ' CDbl and CInt follow the current culture and raise on non-numeric text; CInt rounds half
        ' to even, so "2.5" gives 2 and "3.5" gives 4. Types not listed here are not set.
        Select Case CType(p.Specification, ICapeParameterSpec).Type
            Case CapeParamType.CAPE_REAL
                p.value = CDbl(text)
            Case CapeParamType.CAPE_INT
                p.value = CInt(text)
            Case CapeParamType.CAPE_BOOLEAN
                ' Numeric text is True when it is not zero ("0" gives False, "2" gives True);
                ' other text is True only for "true" in any case, so "yes" gives False.
                p.value = IIf(IsNumeric(text), Val(text) <> 0, LCase(text) = "true")
            Case CapeParamType.CAPE_OPTION
                p.value = text
        End Select
        forwardMonitoring(p, pinName)
    End Sub

    ''' <summary>
    ''' Tells an attached monitoring listener of a changed parameter.
    ''' </summary>
    Private Sub forwardMonitoring(ByVal p As ICapeParameter, ByVal varName As String)
        ' myMonitoring is set when a "Notify" notification arrives; until then nothing is
        ' forwarded.
        If m_unit.myMonitoring Is Nothing Then Exit Sub
        COGents_ForwardMonitoring(p, (p.value), (m_unit.ComponentName), varName, m_unit.myMonitoring)
    End Sub

    Friend Sub GenerateBooleanList(ByRef combo As ComboBox)
        putComboFromArray(combo, New String() {"true", "false"})
    End Sub

    Friend Sub OptionListToCombo(ByRef combo As ComboBox, ByRef optionList As Object)
        putComboFromArray(combo, optionList)
    End Sub

    ''' <summary>
    ''' Resets every parameter; returns "" or a message naming those that could not be reset.
    ''' </summary>
    Friend Function ResetAllParams() As String
        Dim params As ICapeCollection = m_unit.parameters
        Dim failed As String = ""
        For i As Integer = 1 To params.Count()
            ' Each reset has its own Try, so one failing parameter does not stop the others: two
            ' failures give "These parameters could not be reset: A B".
            Try
                CType(params.Item(i), ICapeParameter).Reset()
            Catch ex As Exception
                failed = failed & " " & getCOIdName(params.Item(i))
            End Try
        Next
        If Len(failed) > 0 Then Return "These parameters could not be reset:" & failed
        Return ""
    End Function

    ''' <summary>
    ''' One row an item of the array parameter: name varName_i, bounds, value and validation.
    ''' Returns the number of rows.
    ''' </summary>
    Friend Function FillVectorVariableMatrix(ByRef varName As String, ByRef grid As DataGridView, ByRef lblType As Label, ByRef lblAdjustFactor As Label) As Short
        Dim p As ICapeParameter = getParamByName(varName)
        Dim items As Object = CType(p.Specification, ICapeArrayParameterSpec).ItemsSpecifications
        Dim values As Object = p.value
        Dim spec As ICapeParameterSpec
        Dim lower, upper As Object
        grid.Rows.Clear()
        ' The number of rows follows the length of the current value, and each item is paired with
        ' the specification at the same index.
        For i As Integer = 0 To varLength(values) - 1
            spec = items(i)
            lower = ""
            upper = ""
            Select Case spec.Type
                Case CapeParamType.CAPE_REAL
                    lower = CType(spec, ICapeRealParameterSpec).LowerBound
                    upper = CType(spec, ICapeRealParameterSpec).UpperBound
                Case CapeParamType.CAPE_INT
                    lower = CType(spec, ICapeIntegerParameterSpec).LowerBound
                    upper = CType(spec, ICapeIntegerParameterSpec).UpperBound
            End Select
            ' An item with no numeric bounds is always "Valid"; with bounds 0 and 10, the value 12
            ' gives "Out of bounds".
            grid.Rows.Add(varName & "_" & i, CStr(lower), CStr(upper), CStr(values(i)), _
                          IIf(Len(CStr(lower)) = 0 OrElse (values(i) >= lower And values(i) <= upper), "Valid", "Out of bounds"))
        Next
        lblType.Text = paramTypeName(CType(items(0), ICapeParameterSpec).Type)
        Return grid.Rows.Count
    End Function

    ''' <summary>
    ''' Sets the array parameter from the grid's texts; returns "" when it is valid, else the
    ''' validation message.
    ''' </summary>
    Friend Function PutVectorVariableValues(ByRef varName As String, ByRef valArray As Object) As String
        Dim p As ICapeParameter = getParamByName(varName)
        ' The type of the first item's specification picks a typed array, so a real array
        ' parameter receives Double values: three texts give a Double array with three slots.
        Dim itemType As CapeParamType = CType(CType(p.Specification, ICapeArrayParameterSpec).ItemsSpecifications(0), ICapeParameterSpec).Type
        Dim n As Integer = varLength(valArray)
        Dim values As Array
        Select Case itemType
            Case CapeParamType.CAPE_REAL : values = New Double(n - 1) {}
            Case CapeParamType.CAPE_INT : values = New Integer(n - 1) {}
            Case CapeParamType.CAPE_BOOLEAN : values = New Boolean(n - 1) {}
            Case Else : values = New String(n - 1) {}
        End Select
        For i As Integer = 0 To n - 1
            ' Boolean items that are not numeric become True only for "true" in any case; every
            ' other text is assigned as it is.
            values(i) = IIf(itemType = CapeParamType.CAPE_BOOLEAN And Not IsNumeric(valArray(i)), LCase(valArray(i)) = "true", valArray(i))
        Next
        p.value = values
        Dim msg As String = ""
        ' The caller gets "" when the parameter validates, and the validation message otherwise.
        If p.Validate(msg) Then msg = ""
        forwardMonitoring(p, varName)
        ' Keeps ArrayExportedVar in step when the array being changed is the exported one.
        If varName = m_varToExport Then mirrorExportedItem()
        Return msg
    End Function

    ''' <summary>
    ''' One row for the exported array item: the unit's item name and the host variable.
    ''' </summary>
    Friend Sub FillAdjustablesMatrix(ByRef grid As DataGridView)
        grid.Rows.Clear()
        ' The row name matches the vector grid's naming, for example "Flows_2" for index 2 of
        ' Flows.
        If Len(m_varToExport) > 0 Then grid.Rows.Add(m_varToExport & "_" & m_exportedIndex, VAR_EXPORTED)
    End Sub

    ''' <summary>
    ''' Validates the unit and keeps its state for UpdateTraceWindow and StatusQuery.
    ''' </summary>
    Friend Function UnitValidate(ByRef msg As String) As Boolean
        ' Any error, including one raised by the unit's Validate, ends at crashed and sets
        ' csValidateCrashed.
        On Error GoTo crashed
        Dim params As ICapeCollection = m_unit.parameters
        Dim paramMsg As String
        m_invalidParams = ""
        ' Each parameter is checked on its own only to collect the names in m_invalidParams; the
        ' unit's own Validate decides the result.
        For i As Integer = 1 To params.Count()
            paramMsg = ""
            If Not CType(params.Item(i), ICapeParameter).Validate(paramMsg) Then
                m_invalidParams = m_invalidParams & IIf(Len(m_invalidParams) > 0, ", ", "") & getCOIdName(params.Item(i))
            End If
        Next
        msg = ""
        ' The result is assigned through the function name so that the crashed handler can set it
        ' to False on the same path.
        UnitValidate = m_unit.Validate(msg)
        m_statusMsg = msg
        m_status = IIf(UnitValidate, hyUtils.COStatus_enum.csValid, hyUtils.COStatus_enum.csInvalid)
        Exit Function
crashed:
        m_status = hyUtils.COStatus_enum.csValidateCrashed
        m_statusMsg = Err.Description
        UnitValidate = False
    End Function

    ''' <summary>
    ''' The unit's state in the hyUtils texts, and its colour.
    ''' </summary>
    Private Function statusText(ByRef color As Integer) As String
        ' A valid unit is yellow because it is validated but not solved; csSolvedOK falls into
        ' Case Else and gives green.
        Select Case m_status
            Case hyUtils.COStatus_enum.csNotValidated
                color = hyYELLOW
                Return hyPENDINGVALIDATION
            Case hyUtils.COStatus_enum.csValidateCrashed
                color = hyRED
                Return VALIDATE_CRASHED & " " & m_statusMsg
            Case hyUtils.COStatus_enum.csInvalid
                color = hyRED
                ' With m_invalidParams "P, T" and the message "bad", the text is hyINVALIDPARAMS
                ' followed by "P, T. bad".
                If Len(m_invalidParams) > 0 Then Return hyINVALIDPARAMS & m_invalidParams & ". " & m_statusMsg
                Return hyFAILEDVALIDATION & ": " & m_statusMsg
            Case hyUtils.COStatus_enum.csValid
                color = hyYELLOW
                Return hyVALIDATED
            Case hyUtils.COStatus_enum.csCalculateFailed
                color = hyRED
                Return CALCULATE_FAILED & " " & m_statusMsg
            Case Else
                color = hyGREEN
                Return hySOLVED
        End Select
    End Function

    Friend Sub UpdateTraceWindow(ByRef trace As TextBox, ByVal changed As Boolean)
        ' With changed set the unit is validated again first, so the text reflects the latest
        ' edit.
        If changed Then UnitValidate("")
        Dim color As Integer
        trace.Text = statusText(color)
        ' The colour constants are read as OLE colours.
        trace.BackColor = ColorTranslator.FromOle(color)
    End Sub

    ''' <summary>
    ''' Asks the host to solve: a new value in the extension's variable that triggers the solver.
    ''' </summary>
    Friend Sub TriggerSolver()
        Dim v As Object = findVariable(m_container, VAR_SOLVE).Variable
        m_utHy3.SetTriggSolve(v, True)
        ' Writes the previous value plus one, or 1 when the value is unknown, so it always differs
        ' from the last value: 4 becomes 5.
        setHyVar(m_container, VAR_SOLVE, IIf(v.IsKnown, v.Value + 1, 1))
    End Sub

    ''' <summary>
    ''' Writes obj's CAPE-OPEN error description, or the unit's when obj is Nothing, to the trace.
    ''' </summary>
    Friend Sub TraceCOError(ByVal obj As Object, ByVal prefix As String)
        ' Err.Description is read first, before other calls can clear Err; an ECapeUser
        ' description from the object replaces it.
        Dim description As String = Err.Description
        If obj Is Nothing Then obj = m_unit.getUnit()
        If TypeOf obj Is ECapeUser Then description = CType(obj, ECapeUser).description
        HyTraceMsg(m_container, prefix & description)
    End Sub

    Friend Sub WriteIdentification(ByRef nameBox As TextBox, ByRef descriptionBox As TextBox)
        nameBox.Text = m_unit.ComponentName
        descriptionBox.Text = m_unit.ComponentDescription
    End Sub

    ''' <summary>
    ''' False, with the reason in the trace, when the unit refuses the name or the description.
    ''' </summary>
    Friend Function setIdentification(ByRef name As String, ByRef description As String) As Boolean
        On Error GoTo refused
        ' Only a changed value is sent, so the unit is not asked to take the name or description
        ' it already has.
        If m_unit.ComponentName <> name Then m_unit.ComponentName = name
        If m_unit.ComponentDescription <> description Then m_unit.ComponentDescription = description
        Return True
refused:
        HyTraceMsg(m_container, "The unit refused its name or description: " & Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' Fills the form's report combo with the unit's reports and selects the unit's selected
    ''' report, or with keepSelection the one selected before when it is still there.
    ''' </summary>
    Friend Sub refreshUnitReportsList(ByVal keepSelection As Boolean)
        If m_form Is Nothing Then Exit Sub
        Dim combo As ComboBox = m_form.cboUnitReports
        Dim previous As String = combo.Text
        combo.Items.Clear()
        Dim reports As Object = m_unit.reports
        ' With no reports the combo stays empty.
        If reports Is Nothing Then Exit Sub
        For Each r As Object In reports
            combo.Items.Add(CStr(r))
        Next
        ' IndexOf gives -1 for a missing entry and Math.Max turns that into 0, the first report.
        combo.SelectedIndex = Math.Max(combo.Items.IndexOf(IIf(keepSelection, previous, m_unit.selectedReport)), 0)
    End Sub

    Friend Function requestSelectedUnitReport() As String
        Dim message As String = ""
        ' The report picked in the combo is set on the unit before ProduceReport fills message;
        ' this needs the form to exist.
        m_unit.selectedReport = m_form.cboUnitReports.Text
        m_unit.ProduceReport(message)
        Return message
    End Function
#End Region
End Class
''' <summary>
''' Forwards each ICapeListener call unchanged to a PMEAgent.Agent that is already running; the
''' ICapeMonitoring subscription calls do nothing.
''' </summary>
<ProgId("ActiveXtender11.CapeMonitoring")> Public Class CapeMonitoring

    Implements PMEinterfaces.ICapeListener
    Implements PMEinterfaces.ICapeMonitoring

    ''' <summary>
    ''' Late-bound reference to the running agent, set in the constructor and again by
    ''' InitPMEListener.
    ''' </summary>
    Dim m_PMEListener As PMEinterfaces.ICapeListener

    Private Sub Class_Initialize_Renamed()
        ' With the path left out, GetObject attaches to an instance of "PMEAgent.Agent" that is
        ' already running rather than starting one. If no agent is running it raises an error, so
        ' the constructor fails too.
        ' The late-bound object is cast to ICapeListener only at run time, because Option Strict
        ' is Off.
        m_PMEListener = GetObject(, "PMEAgent.Agent")
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Looks up the running agent again and replaces the reference held since construction.
    ''' </summary>
    Friend Sub InitPMEListener()
        m_PMEListener = GetObject(, "PMEAgent.Agent")
    End Sub
    Private Sub Class_Terminate_Renamed()
        m_PMEListener = Nothing
    End Sub

    Private Sub PMEinterfaces_ICapeListener_MethodExecuted(ByRef PMCName As String, ByRef methodName As String, ByRef succeeded As Boolean) Implements PMEinterfaces.ICapeListener.MethodExecuted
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
''' Holds a Monitoring_Enum choice for each of four unit methods; each field starts at 0, which is
''' monNo.
''' </summary>
<ProgId("ActiveXtender11.CapeMonitoringInfo")> Public Class CapeMonitoringInfo
    Private m_methInitialize As Monitoring_Enum
    Private m_methCalculate As Monitoring_Enum
    Private m_methValidate As Monitoring_Enum
    Private m_methEdit As Monitoring_Enum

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
