' Wraps a HYSYS fluid, taken from a process stream, so that it can act as a CAPE-OPEN
' thermodynamic material and also report CAPE-OPEN errors by forwarding every ECape member to the
' shared m_error object. SetStream or SetFluid must run first, because the component names, counts
' and phases used by every later call are cached from the fluid at that point, and init must
' supply the parent before tracing or callbacks are used. PopulateMaterialClass copies flow,
' temperature, pressure and mole fractions from the fluid into m_mo and asks m_equil for a TP
' flash, while PopulateFluid copies the same values back the other way. Property reads go through
' GetPropCore: the requested phase is resolved by setHYcallbacks and getPhase, values come from
' COProperty, handleConversions adjusts mass bases, and checkValuesOK decides between returning
' the values and recording a CAPE-OPEN error under the operation name set by StartMethod.
Imports HYSYS
Namespace ActiveXtender11
<System.Runtime.InteropServices.ProgId("ActiveXtender11.MaterialClass")> _
Partial Public Class MaterialClass
    Implements CAPEOPEN.ICapeIdentification
    Implements CAPEOPEN.ECapeRoot
    Implements CAPEOPEN.ECapeUser
    Implements CAPEOPEN.ECapeUnknown
    Implements CAPEOPEN.ECapeImplementation
    Implements CAPEOPEN.ECapeNoImpl
    Implements CAPEOPEN.ECapeLimitedImpl
    Implements CAPEOPEN.ECapeData
    Implements CAPEOPEN.ECapeLicenceError
    Implements CAPEOPEN.ECapeInvalidArgument
    Implements CAPEOPEN.ECapeComputation
    Implements CAPEOPEN.ECapeFailedInitialisation
    Implements CAPEOPEN.ECapeSolvingError
    Implements CAPEOPEN.ECapeInvalidOperation
    Implements CAPEOPEN.ECapeBadInvOrder
    Implements CAPEOPEN.ECapePersistence
    Implements CAPEOPEN.ECapeIllegalAccess
    Implements CAPEOPEN.ECapePersistenceSystemError
    Implements CAPEOPEN.ECapePersistenceNotFound

    ''' <summary>
    ''' Standard COM HRESULT for a member that is not implemented.
    ''' </summary>
    Private Const E_NOTIMPL As Integer = -2147467263
    ''' <summary>
    ''' Number of entries in ImplementedProps, computed once by initializePropsList.
    ''' </summary>
    Private m_numProps As Integer
    ''' <summary>
    ''' Compound-constant names that isCapeOpenConst accepts; filled in the constructor path before
    ''' otherConsts runs.
    ''' </summary>
    Private m_ImplementedConsts As Collection
    ''' <summary>
    ''' Owner set by init; its hContainer is dereferenced by TraceError, TraceMsg and
    ''' setHYcallbacks, so those fail until init has been called.
    ''' </summary>
    Private m_parent As ActiveXtension
    Private m_PetroFrac As PetroFrac

    ''' <summary>
    ''' Three CAPE-OPEN phase labels, filled by otherConsts.
    ''' </summary>
    Private m_phaseIDs As Object
    Private calcType As String
    ''' <summary>
    ''' Both lists are rebuilt per instance by otherProps and otherConsts; only the constants list
    ''' is consulted by shown lookups (isNonImplementedConst).
    ''' </summary>
    Private m_nonImplementedProps As Collection
    Private m_nonImplementedConsts As Collection

    Private m_name As String
    Private m_ConnectedPortName As String
    Private m_ConnectedPortDirection As String
    Private m_ConnectedPortType As String
    Private m_description As String
    Private m_numcomps As Integer
    Private m_numPhases As Integer
    ''' <summary>
    ''' Zero-based component names copied from the fluid by SetFluid; this order is the reference
    ''' order for every per-compound array, located with findPosition.
    ''' </summary>
    Private m_compIds() As String

    ''' <summary>
    ''' m_mo receives values in PopulateMaterialClass and is read in PopulateFluid; m_matContxt and
    ''' m_equil must also be set before PopulateMaterialClass runs, as it calls both.
    ''' </summary>
    Private m_mo As CAPEOPEN.ICapeThermoMaterial
    Private m_matContxt As CAPEOPEN.ICapeThermoMaterialContext
    Private m_pp As CAPEOPEN.ICapeThermoPropertyRoutine
    Private m_moCapeID As CAPEOPEN.ICapeIdentification
    Private m_phases As CAPEOPEN.ICapeThermoPhases
    Private m_compounds As CAPEOPEN.ICapeThermoCompounds

    Private m_supportedPhases As Object
    Private m_stateOfAggregation As Object
    Private m_keyCompoundId As Object
    Private PhaseStatus As Object
    Private m_pmo As VBPPKGADAPTERLib.matObj
    Private m_equil As CAPEOPEN.ICapeThermoEquilibriumRoutine
    ''' <summary>
    ''' Working HYSYS fluid behind every property read, phase lookup and component query.
    ''' </summary>
    Private m_fluid As HYSYS.Fluid
    ''' <summary>
    ''' Source stream of the fluid; it is renamed by the ComponentName setter, handed to property
    ''' callbacks, and reused when copying fluid data to another MaterialClass.
    ''' </summary>
    Private m_doNotUseStream As HYSYS.ProcessStream
    Private m_utHy3 As UtilsHy3 = New UtilsHy3

    ''' <summary>
    ''' Operation names used when recording CAPE-OPEN errors; SET_PROP is the one used by
    ''' handleConversions.
    ''' </summary>
    Private Const CALC_EQUILIBRIUM As String = "CalcEquilibrium"
    Private Const GET_PROP As String = "GetProp"
    Private Const SET_PROP As String = "SetProp"
    Private Const CALC_PROP As String = "CalcProp"


    ''' <summary>
    ''' Name of the CAPE-OPEN operation in progress; GetPropCore reports errors under it, so a call
    ''' made outside a StartMethod/EndMethod pair reports an empty operation.
    ''' </summary>
    Private m_methodName As String
    Private Sub StartMethod(ByRef methodName As String)
        m_methodName = methodName
    End Sub

    Private Sub EndMethod()
        m_methodName = ""
    End Sub
    REM interface from Hysys
    Friend ReadOnly Property HyFluid As HYSYS.Fluid
        Get
            Return m_fluid
        End Get
    End Property


    ''' <summary>
    ''' Names of the properties implemented for the constant-property group; initializePropsList
    ''' counts them and isCapeOpenProp scans them.
    ''' </summary>
    Public ReadOnly Property ImplementedProps() As Object
        Get
            Return (COProperties.ImplementedCOProperties(COProperty.COargGroup.coag_constProp, True))
        End Get
    End Property

    Friend ReadOnly Property CapeMaterialObject() As CAPEOPEN.ICapeThermoMaterial
        Get
            Return m_mo
        End Get
    End Property

    Public ReadOnly Property name() As String
        Get
            Return (m_name)
        End Get
    End Property
    Public ReadOnly Property ConnectedPortName() As String
        Get
            Return (m_ConnectedPortName)
        End Get
    End Property
    Public ReadOnly Property ConnectedPortType() As String
        Get
            Return (m_ConnectedPortType)
        End Get
    End Property
    Public ReadOnly Property ConnectedPortDirection() As String
        Get
            Return (m_ConnectedPortDirection)
        End Get

    End Property
    Public ReadOnly Property numComponents() As Integer
        Get
            Return (m_numcomps)
        End Get
    End Property

    Public ReadOnly Property componentIds() As String()
        Get
            Return (m_compIds)
        End Get
    End Property
    ''' <summary>
    ''' Returns the same array as componentIds, typed as Object for late-bound callers.
    ''' </summary>
    Public ReadOnly Property componentNames() As Object
        Get
            Return (m_compIds)
        End Get
    End Property

    ''' <summary>
    ''' The description is held only on this object and is not pushed to the fluid or stream.
    ''' </summary>
    Private Property ICapeIdentification_ComponentDescription() As String Implements CAPEOPEN.ICapeIdentification.ComponentDescription
        Get
            Return (m_description)
        End Get
        Set(ByVal RHS As String)
            m_description = RHS
        End Set
    End Property

    ''' <summary>
    ''' Reading returns the current fluid's name; writing updates m_name and renames the source
    ''' stream, so SetStream must have run before a name is assigned.
    ''' </summary>
    Private Property ICapeIdentification_ComponentName() As String Implements CAPEOPEN.ICapeIdentification.ComponentName
        Get
            Return (m_fluid.name)
        End Get
        Set(ByVal RHS As String)
            m_name = RHS
            m_doNotUseStream.name = RHS
        End Set
    End Property

    ''' <summary>
    ''' Every ECapeUser member below forwards to m_error, the error object created in the
    ''' constructor.
    ''' </summary>
    Private ReadOnly Property getECapeUser() As CAPEOPEN.ECapeUser
        Get
            Return m_error
        End Get
    End Property
    Private ReadOnly Property ECapeRoot_name() As String Implements CAPEOPEN.ECapeRoot.name
        Get
            Return CType(m_error, CAPEOPEN.ECapeRoot).name
        End Get
    End Property
    Private ReadOnly Property ECapeUser_code() As Integer Implements CAPEOPEN.ECapeUser.code
        Get
            Return getECapeUser().code
        End Get
    End Property
    Private ReadOnly Property ECapeUser_description() As String Implements CAPEOPEN.ECapeUser.description

        Get
            Return getECapeUser().description
        End Get
    End Property
    Private ReadOnly Property ECapeUser_interfaceName() As String Implements CAPEOPEN.ECapeUser.interfaceName
        Get
            Return getECapeUser().interfaceName
        End Get
    End Property
    Private ReadOnly Property ECapeUser_moreInfo() As String Implements CAPEOPEN.ECapeUser.moreInfo
        Get
            Return getECapeUser().moreInfo
        End Get
    End Property
    Private ReadOnly Property ECapeUser_operation() As String Implements CAPEOPEN.ECapeUser.operation
        Get
            Return getECapeUser().operation
        End Get
    End Property
    Private ReadOnly Property ECapeUser_scope() As String Implements CAPEOPEN.ECapeUser.scope
        Get
            Return getECapeUser().scope
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, which for a Short is 0; it has no Implements clause.
    ''' </summary>
    Private ReadOnly Property ECapeBadArgument_position() As Short
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The ECapeBadInvOrder and ECapePersistenceNotFound members are answered by casting m_error to
    ''' the matching interface.
    ''' </summary>
    Private ReadOnly Property ECapeBadInvOrder_requestedOperation() As String _
                                                                Implements CAPEOPEN.ECapeBadInvOrder.requestedOperation
        Get
            Return CType(m_error, CAPEOPEN.ECapeBadInvOrder).requestedOperation
        End Get
    End Property
    Private ReadOnly Property ECapePersistenceNotFound_itemName() As String _
                                                                Implements CAPEOPEN.ECapePersistenceNotFound.itemName
        Get
            Return CType(m_error, CAPEOPEN.ECapePersistenceNotFound).itemName
        End Get
    End Property

    ''' <summary>
    ''' When no fluid is passed, strm.DuplicateFluid supplies one; because newFluid is ByRef, the
    ''' caller's variable receives that fluid too. SetFluid then refreshes every cached value.
    ''' </summary>
    Friend Sub SetStream(ByRef strm As HYSYS.ProcessStream, Optional ByRef newFluid As HYSYS.Fluid = Nothing)
        m_doNotUseStream = strm
        If newFluid Is Nothing Then
            newFluid = strm.DuplicateFluid()
        End If
        SetFluid(newFluid)
    End Sub
    Friend Sub SetConnectedPortName(ByRef portName As String)
        m_ConnectedPortName = portName
    End Sub
    Friend Sub SetConnectedPortType(ByRef portType As String)
        m_ConnectedPortType = portType
    End Sub
    Friend Sub SetConnectedPortDirection(ByRef portDir As String)
        m_ConnectedPortDirection = portDir

    End Sub
    ''' <summary>
    ''' Caches the fluid name, component and phase counts, and component names in fluid order; for
    ''' example, three components fill m_compIds(0..2). A Nothing fluid clears only m_name and
    ''' leaves the counts and ids from the previous fluid. SetMaterialClass is called in both cases.
    ''' </summary>
    Friend Sub SetFluid(ByRef fld As Object)

        m_fluid = fld
        If Not m_fluid Is Nothing Then
            m_name = m_fluid.name
            m_numcomps = m_fluid.Components.Count
            m_numPhases = m_fluid.FluidPhases.Count
            Dim cp As Component
            ReDim m_compIds(m_numcomps - 1)
            For i As Integer = 0 To m_numcomps - 1
                cp = m_fluid.Components.Item(i)
                m_compIds(i) = cp.name
            Next
        Else
            m_name = Nothing
        End If

        Me.SetMaterialClass()

    End Sub
    ''' <summary>
    ''' Reverse of PopulateMaterialClass: it reads the overall mole flow, temperature, pressure and
    ''' mole fractions from m_mo, extracts scalars with SAGetProp, and writes them into the fluid.
    ''' </summary>
    Friend Sub PopulateFluid()
        Dim value As Object

        m_mo.GetOverallProp("totalFlow", "mole", value)
        Dim molarFlow As Double = SAGetProp(value)

        Dim T As Object
        m_mo.GetOverallProp("temperature", Nothing, T)
        Dim temp_K As Double = SAGetProp(T)

        Dim P As Object
        m_mo.GetOverallProp("pressure", Nothing, P)
        ' The CAPE-OPEN pressure is divided by 1000 for the fluid, for example 101325 becomes
        ' 101.325.
        Dim pres_kPa As Double = SAGetProp(P) / 1000

        Dim MF As Object
        m_mo.GetOverallProp("fraction", "mole", MF)


        ' The flow is set explicitly in gmole/s, while temperature and pressure use the fluid's
        ' default units after K_TO_C is subtracted and the division above.
        m_fluid.MolarFlow.SetValue(molarFlow, "gmole/s")
        m_fluid.Temperature.SetValue(temp_K - K_TO_C)
        m_fluid.Pressure.SetValue(pres_kPa)
        m_fluid.MolarFractions.SetValues(MF)

    End Sub
    ''' <summary>
    ''' Hands back, through PhaseStatus, an Integer array sized by m_numPhases whose elements are
    ''' zero.
    ''' </summary>
    Private Sub fillPhaseStatus(ByRef PhaseStatus As Object)
        Dim thispstatus(m_numPhases - 1) As Integer
        Dim n As Object  'counter
        For n = LBound(m_supportedPhases) To UBound(m_supportedPhases)
            thispstatus(n) = 0
        Next
        PhaseStatus = thispstatus

    End Sub
    ''' <summary>
    ''' Pushes the fluid state into m_mo, with pressure multiplied by 1000 (101.325 becomes 101325)
    ''' and K_TO_C added to temperature, then flashes m_mo at the given temperature and pressure.
    ''' </summary>
    Friend Sub PopulateMaterialClass()
        Dim phaseType As String

        Dim molarFlow As Object = m_fluid.MolarFlow.GetValue("gmole/s")
        Dim temp_K As Object = m_fluid.Temperature.Value + K_TO_C
        Dim pres_KPa As Object = m_fluid.Pressure.Value * 1000

        phaseType = IIf(sameId("T", "phaseFraction"), "Vapor", "Overall")

        SetPropAuto(m_mo, "totalFlow", molarFlow, phaseType)
        SetPropAuto(m_mo, "temperature", temp_K, phaseType)
        SetPropAuto(m_mo, "pressure", pres_KPa, phaseType)

        m_numcomps = m_fluid.Components.Count
        ' Mole fractions are always set on the Overall phase, in the fluid's component order,
        ' which matches m_compIds.
        SetPropAuto(m_mo, "fraction", m_fluid.MolarFractions.Values, "Overall")

        Dim Specv1, Specv2 As Object
        Dim SolnType As String
        MakeFlashSpec("TP", Specv1, Specv2, SolnType)

        ' The context is bound to m_mo before CalcEquilibrium so that the flash acts on the values
        ' just written.
        m_matContxt.SetMaterial(m_mo)
        m_equil.CalcEquilibrium(Specv1, Specv2, SolnType)

    End Sub

    ''' <summary>
    ''' Fills two four-slot string specifications: slot 0 holds the property, slot 2 the phase
    ''' "Overall", and slots 1 and 3 stay Nothing. Only "TP", "TH" and "PH" are recognised; any
    ''' other flash_Type leaves both arrays holding only Nothing and leaves SolnType unchanged.
    ''' </summary>
    Private Sub MakeFlashSpec(ByRef flash_Type As String, ByRef Specv1 As Object, ByRef Specv2 As Object, ByRef SolnType As String)
        'Procedure	Commonly Used Flash_Type Values

        'Single Point Phase Equilibrium	
        'P, H (adiabatic)	(P,H), (P,Liquid2), (P,LiquidLiquid), (P,VaporLiquid), (P,VaporLiquidLiquid)
        'T, H (isoenthalpic)	(T,H), (T,Liquid2), (T,LiquidLiquid), (T,VaporLiquid), (T,VaporLiquidLiquid)
        'T, P (isothermal)	(T,P), (T,Liquid2), (T,LiquidLiquid), (T,VaporLiquid), (T,VaporLiquidLiquid)
        'T, vapor fraction (phaseFraction)	(T,V), (T, VL), (T, VLL)
        'P, vapor fraction (phaseFraction)	(P,V), (P, VL), (P, VLL)

        'P, molar entropy	(P, S)	
        'T, molar entropy	(T, S)	


        Dim speclist1(3), speclist2(3) As String

        Select Case flash_Type
            Case "TP"
                speclist1(0) = "temperature"
                speclist1(1) = Nothing
                speclist1(2) = "Overall"
                speclist1(3) = Nothing
                speclist2(0) = "pressure"
                speclist2(1) = Nothing
                speclist2(2) = "Overall"
                speclist2(3) = Nothing
                SolnType = "Unspecified"
            Case "TH"
                speclist1(0) = "temperature"
                speclist1(1) = Nothing
                speclist1(2) = "Overall"
                speclist1(3) = Nothing
                speclist2(0) = "enthalpy"
                speclist2(1) = Nothing
                speclist2(2) = "Overall"
                speclist2(3) = Nothing
                SolnType = "Unspecified"
            Case "PH"
                speclist1(0) = "pressure"
                speclist1(1) = Nothing
                speclist1(2) = "Overall"
                speclist1(3) = Nothing
                speclist2(0) = "enthalpy"
                speclist2(1) = Nothing
                speclist2(2) = "Overall"
                speclist2(3) = Nothing
                SolnType = "Unspecified"
        End Select

        Specv1 = speclist1
        Specv2 = speclist2
    End Sub

    ''' <summary>
    ''' Two handlers are used: L1 catches failure to create the CapeErrorCO object, and L0 catches
    ''' any later failure. Both report with a message box instead of raising, so construction always
    ''' completes.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        On Error GoTo L1
        m_error = New CapeError.CapeErrorCO
        On Error GoTo L0
        ' Sets the error object's default interface to ICapeThermoMaterial, then builds the
        ' property and constant lists that the lookup functions rely on.
        m_error.m_defaultInterface = "ICapeThermoMaterial"
        initializePropsList()
        Exit Sub
L0:
        MsgBox("ERROR_UNEXPECTED in Material Class constructor")

        Exit Sub
L1:
        MsgBox("Missing file CapeError.dllPlease contact esupport@vendor.example. ")
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub initializePropsList()
        ' Counts the array inclusively; for example, bounds 0..24 give 25.
        m_numProps = UBound(ImplementedProps) - LBound(ImplementedProps) + 1

        otherProps()

        m_ImplementedConsts = New Collection
        With m_ImplementedConsts
            .Add("iupacName")
            .Add("molecularWeight")
            .Add("casRegistryNumber")
            .Add("structureFormula")

            .Add("normalBoilingPoint")
            .Add("liquidDensityAt25C")
            .Add("standardFormationEnthalpyGas")

            .Add("criticalTemperature")
            .Add("criticalPressure")
            .Add("criticalVolume")
            .Add("acentricFactor")
            .Add("criticalDensity")

            .Add("CriticalCompressibilityFactor")
            .Add("DipoleMoment")
            .Add("GyrationRadius")
            .Add("liquidVolumeAt25C")

        End With
        otherConsts()
    End Sub


    ''' <summary>
    ''' Must precede any tracing or callback set-up, since those read m_parent.hContainer.
    ''' </summary>
    Friend Sub init(ByRef parent As Object)
        m_parent = parent
    End Sub

    Friend Sub TraceError(ByVal msg As String, Optional ByRef appendErrDesc As Object = Nothing)
        hyUtils.HyTraceError(m_parent.hContainer, msg, appendErrDesc)
    End Sub

    Friend Sub TraceMsg(ByVal msg As String)
        hyUtils.HyTraceMsg(m_parent.hContainer, msg)
    End Sub
    ''' <summary>
    ''' Writes at slot i and then advances i, so repeated calls fill consecutive slots: starting at
    ''' i = 0, the first call fills slot 0 and leaves i = 1.
    ''' </summary>
    Friend Sub AddString(ByRef safearray As Object, ByRef str_Renamed As String, ByRef i As Integer)
        safearray(i) = str_Renamed
        i = i + 1
    End Sub


    ''' <summary>
    ''' Drops the references to the parent, fluid, lists, material object and PetroFrac.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        m_parent = Nothing
        m_fluid = Nothing
        m_nonImplementedProps = Nothing
        m_nonImplementedConsts = Nothing
        m_mo = Nothing
        m_PetroFrac = Nothing
    End Sub

    ''' <summary>
    ''' Gives target this object's stream together with a duplicate of source's fluid; SetStream
    ''' then rebuilds target's cached name and component ids from that duplicate.
    ''' </summary>
    Private Sub copyFluidProps(ByRef target As MaterialClass, ByRef source As MaterialClass)
        Dim theDup As HYSYS.Fluid

        theDup = source.HyFluid.Duplicate()
        target.SetStream(m_doNotUseStream, theDup)
    End Sub

    ''' <summary>
    ''' Labels each fluid phase with a CAPE-OPEN name and fills phaseRefs in parallel with the phase
    ''' objects. The first ordinary liquid becomes "Liquid" and the next becomes "Liquid2"; for
    ''' example, vapour, liquid, liquid map to Vapor, Liquid, Liquid2. A Liquid2 label requested
    ''' twice shows a message box but is still assigned. Returns Nothing when no phase was counted.
    ''' </summary>
    Private Function getCOPhaseNames(ByRef phaseRefs() As Object) As Object
        'returns the names of the phases as known within the CO environment.
        Dim cophases As String()
        Dim i As Integer
        Dim ph As HYSYS.FluidPhase

        Dim liquid_req As Boolean
        Dim liquid2_req As Boolean

        For Each ph In m_fluid.FluidPhases
            ReDim Preserve cophases(i), phaseRefs(i)
            Select Case ph.PhaseType
                Case PhaseType_enum.ptVapourPhase
                    cophases(i) = "Vapor"
                    phaseRefs(i) = ph
                Case PhaseType_enum.ptLiquidPhase
                    Select Case True
                        Case liquid_req
                            If liquid2_req Then
                                MsgBox("You have a BIG problem with fluid phases." & vbCrLf & _
                                    "Potential conflict spotted.")
                            End If
                            'no liquid/liquid phases in CO yet.
                            liquid2_req = True 'liquid2 would overwrite liquid
                            cophases(i) = "Liquid2"
                        Case Else
                            liquid_req = True
                            cophases(i) = "Liquid"

                    End Select
                    phaseRefs(i) = ph
                Case PhaseType_enum.ptLiquid2Phase
                    If liquid2_req Then
                        MsgBox("You have a BIG problem with fluid phases." & vbCrLf & _
                            "Potential conflict spotted.")
                    End If
                    'liquid2 would overwrite liquid
                    cophases(i) = "Liquid2"
                    liquid2_req = True
                    phaseRefs(i) = ph
                Case PhaseType_enum.ptSolidPhase
                    cophases(i) = "Solid"
                    phaseRefs(i) = ph
                Case Else
                    ' For an unrecognised phase type this decrement cancels the increment below,
                    ' so the next phase reuses the slot.
                    i -= 1
            End Select
            i += 1
        Next
        If i = 0 Then
            getCOPhaseNames = Nothing
        Else
            getCOPhaseNames = cophases
        End If
    End Function
    ''' <summary>
    ''' Compares names after upper-casing both sides, so "methane" matches "Methane". Falls through
    ''' to Nothing when no component matches.
    ''' </summary>
    Private Function compId_To_hyComp(ByVal findCompId As String, ByRef fluid As Object) As Component
        Dim SrchComp As Component
        Dim i As Object
        Dim comps As Components

        comps = fluid.Components()
        For i = 0 To comps.Count - 1
            SrchComp = comps(i)
            If UCase(findCompId) = UCase(SrchComp.name) Then
                Return SrchComp
            End If
        Next
    End Function

    ''' <summary>
    ''' Fills outCasnos position by position and stops at the first id with no CAS number, returning
    ''' False; entries converted before that stay filled.
    ''' </summary>
    Private Function compIds_To_CASnos(ByRef compIds As Object, ByRef outCasnos As Object) As Boolean
        'Compids is a vector of hysys compIds.  Converts
        'that  vector into a vector of CAS numbers.
        'CompIds and casnos are indexed with numbers and both vectors have the same number of elements.
        'Alternately, could define Casnos start index and have casnos be defined if indexed position for the hysys
        'Component is defined regardless if it has an element or not.  This might be easier to implement.
        Dim i As Short
        Dim ind() As Object
        compIds_To_CASnos = True
        ReDim ind(UBound(compIds))

        outCasnos = ind
        For i = LBound(compIds) To UBound(compIds)
            outCasnos(i) = compId_To_CASno(compIds(i))
            If outCasnos(i) = Nothing Then
                compIds_To_CASnos = False
                Exit Function
            End If

        Next i
    End Function

    ''' <summary>
    ''' Resolves the name to a fluid component first; an unknown name leaves the result unset.
    ''' </summary>
    Private Function compId_To_CASno(ByRef CompId As Object) As String
        Dim SrchComp As Component
        SrchComp = compId_To_hyComp(CompId, m_fluid)
        If Not SrchComp Is Nothing Then
            compId_To_CASno = getCASNumberFromHysysID(SrchComp.IDNumber)

        End If
    End Function
    ''' <summary>
    ''' Bundles the container, the resolved phase object, the fluid and the source stream, which
    ''' COProperty uses for getting, setting and phase checks.
    ''' </summary>
    Friend Function setHYcallbacks(ByRef phaseName As String) As hyUtils.HYcallbacks
        setHYcallbacks.container = m_parent.hContainer
        setHYcallbacks.fluidPhase = getPhase(phaseName, m_fluid)
        setHYcallbacks.fluid = m_fluid
        setHYcallbacks.doNotUseStream = m_doNotUseStream

    End Function

    ''' <summary>
    ''' "Overall" returns the whole fluid; any other name is matched against the labels from
    ''' getCOPhaseNames. "VaporLiquid" returns the liquid phase, preferring "Liquid" and otherwise
    ''' "Liquid2", and "LiquidLiquid" returns "Liquid2". For example, with phases Vapor and Liquid2
    ''' only, "VaporLiquid" returns the Liquid2 phase. No match, or any error, gives Nothing.
    ''' </summary>
    Friend Function getPhase(ByRef phaseName As String, ByRef fluid As HYSYS.Fluid) As Object
        'Assume the only cape open phases available are "Vapor" and "Liquid".
        'HYSYS does not have these names.

        On Error GoTo L0
        Dim phaseRefs() As Object
        Dim HyPhases As Object
        Dim liquidLabel As String
        Dim i As Integer
        If sameId(phaseName, "Overall") Then
            Return fluid
        End If

        HyPhases = getCOPhaseNames(phaseRefs)

        If contains(HyPhases, "Liquid") Then
            liquidLabel = "Liquid"
        Else
            liquidLabel = "Liquid2"
        End If

        ' Stops with Nothing when the fluid has no mapped phases.
        If varLength(HyPhases, Nothing) <= 0 Then
            Exit Function
        End If
        For i = LBound(HyPhases) To UBound(HyPhases)
            If sameId(phaseName, HyPhases(i)) Then
                Return phaseRefs(i)
            End If
            If sameId(phaseName, "VaporLiquid") Then
                If sameId(HyPhases(i), liquidLabel) Then
                    Return phaseRefs(i)
                End If
            ElseIf sameId(phaseName, "LiquidLiquid") Then
                If sameId(HyPhases(i), "Liquid2") Then
                    Return phaseRefs(i)
                End If
            End If
        Next i
        Exit Function
L0:
        getPhase = Nothing
    End Function

#Region "constant Functions"
#End Region
    ''' <summary>
    ''' Upper-cases the first letter and lower-cases the rest in place; "vAPOR" becomes "Vapor".
    ''' Strings of length 0 or 1 are left unchanged.
    ''' </summary>
    Private Sub firstCap(ByRef cadena As String)

        If Len(cadena) > 1 Then
            cadena = UCase(Mid(cadena, 1, 1)) + LCase(Mid(cadena, 2))

        End If
    End Sub
    ''' <summary>
    ''' Normalises the caller's arguments in place, since all are ByRef: an empty phase becomes
    ''' "Overall", basis is lower-cased, and calcType and phase get a leading capital. For example,
    ''' phase "liquid" with basis "MASS" becomes "Liquid" and "mass". An empty basis is passed on as
    ''' "mole". The full component list is attached to the result for later per-compound mapping.
    ''' </summary>
    Private Function prepareGetSetParams(ByRef property_Renamed As String, ByRef phase As String, ByRef calcType As String, ByRef basis As String, ByRef compIds As Object, ByRef isSetting As Boolean) As PropQualif
        Dim qual As PropQualif
        If phase = Nothing Then
            phase = "Overall"
        End If
        basis = LCase(basis)

        firstCap(calcType)
        firstCap(phase)
        If basis = Nothing Then
            qual = loadPropQualifCO(property_Renamed, phase, calcType, "mole", compIds, isSetting)
        Else
            qual = loadPropQualifCO(property_Renamed, phase, calcType, basis, compIds, isSetting)
        End If
        qual.allCompids = m_compIds
        Return qual
    End Function
    ''' <summary>
    ''' Returns True only when both the version check and the fluid-package check pass; otherwise it
    ''' returns the Boolean default, False.
    ''' </summary>
    Friend Function exposesCOMThermoProps() As Boolean
        If isHYSYS31() AndAlso fluidPackUsesCOMThermo(m_fluid.FluidPackage) Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Adds K_TO_C to the fluid's temperature value; getPkPa returns the fluid's pressure value
    ''' unchanged.
    ''' </summary>
    Friend Function getTdegK() As Double
        Return (m_fluid.TemperatureValue + K_TO_C)
    End Function
    Friend Function getPkPa() As Double
        Return m_fluid.PressureValue
    End Function
    ''' <summary>
    ''' Checks that the fluid has the requested phase, reads the value through GetPropPM, and for
    ''' array properties reorders it to the requested compounds. It then packs the value with
    ''' SASetProp and returns it only if checkValuesOK accepts it; otherwise it records a CAPE-OPEN
    ''' error under m_methodName.
    ''' </summary>
    Friend Function GetPropCore(ByRef qual As PropQualif) As Object
        Dim coprop As COProperty
        On Error GoTo L0
        coprop = qual.COproperty_Renamed
        Dim errString As String
        Dim val_Renamed As Object
        Dim hyphase As hyUtils.HYcallbacks = setHYcallbacks(qual.phases)
        If coprop.checkPhase(qual, hyphase, m_fluid) Then
            If coprop.HYvalueIsArray(qual) Then
                val_Renamed = GetPropPM(hyphase, qual)
                ' When no compound list was supplied, compIds has VarType Object and the values
                ' stay in full m_compIds order.
                If VarType(val_Renamed) <> VariantType.Object And VarType(qual.compIds) <> VariantType.Object Then
                    val_Renamed = getForSomeComps(val_Renamed, hyphase, qual.compIds)
                End If

            Else
                val_Renamed = GetPropPM(hyphase, qual)
            End If
            val_Renamed = SASetProp(val_Renamed)
            If checkValuesOK(val_Renamed) Then
                GetPropCore = val_Renamed
            Else
                ' Error trapping is switched off before recording the error, so anything raised
                ' while recording it goes to the caller instead of jumping back to L0.
                On Error GoTo 0
                errString = "Values for property " + propQualifToStrAlways(qual) + " are not available"
                setCOError(m_methodName, errString, CAPEOPEN.eCapeErrorInterfaceHR_tag.ECapeUnknownHR, 0, "")
            End If
        Else
            On Error GoTo 0
            errString = "fluid does not have the phase " & qual.phases
            setCOError(m_methodName, errString, CAPEOPEN.eCapeErrorInterfaceHR_tag.ECapeUnknownHR, 0, "")
        End If
        Exit Function
L0:
        ' A trapped error with number 0 is raised afresh as code 200; any other error is passed on
        ' through forwardError.
        If Err.Number = 0 Then
            raiseError(200, "ERROR IN GETPROP. " & Err.Description, Nothing)
        Else
            forwardError("")
        End If
    End Function
    ''' <summary>
    ''' Accepts only an array of Doubles with no element equal to HEmpty. Nothing, scalars and other
    ''' array types return False; for example, {1.2, HEmpty} is rejected.
    ''' </summary>
    Private Function checkValuesOK(ByRef val_Renamed As Object) As Boolean
        checkValuesOK = False
        If Not (IsNothing(val_Renamed) Or VarType(val_Renamed) <> VariantType.Array + VariantType.Double) Then
            Dim i As Integer
            For i = LBound(val_Renamed) To UBound(val_Renamed)
                If val_Renamed(i) = EmptyValue_enum.HEmpty Then
                    Exit Function
                End If
            Next
            checkValuesOK = True
            Return checkValuesOK
        End If

    End Function

    ''' <summary>
    ''' Picks allProps entries by each requested id's position in m_compIds. With m_compIds
    ''' {Methane, Ethane, Propane}, allProps {0.5, 0.3, 0.2} and findIds {Propane, Methane}, the
    ''' result is {0.2, 0.5}. Any id not in m_compIds gives Nothing.
    ''' </summary>
    Friend Function getForSomeComps(ByRef allProps As Object, ByRef hyphase As hyUtils.HYcallbacks, ByRef findIds As Object) As Object
        'get values as an array in the orders submitted on findIds
        Dim i As Object
        Dim pos As Short

        Dim values((UBound(findIds) - LBound(findIds)) + LBound(findIds)) As Double
        For i = LBound(findIds) To UBound(findIds)
            pos = findPosition(m_compIds, findIds(i))
            If pos < 0 Then
                getForSomeComps = Nothing
                Exit Function
            End If
            values(i) = allProps(pos)

        Next
        getForSomeComps = values
    End Function
    ''' <summary>
    ''' Reads through the COProperty attached to the qualifier, then applies the get-direction
    ''' conversions of handleConversions to the value before returning it.
    ''' </summary>
    Private Function GetPropPM(ByRef hyphase As hyUtils.HYcallbacks, ByRef q As PropQualif) As Object
        Dim val_Renamed As Object = Nothing

        Dim coprop As COProperty
        coprop = q.COproperty_Renamed
        val_Renamed = coprop.getValue(hyphase, q)
        handleConversions(q, coprop, val_Renamed, False)  '//can be added to coprop.getvalue
        GetPropPM = val_Renamed
    End Function

    ''' <summary>
    ''' Derivative names are reduced to their root property first. Returns True when FindCOProperty
    ''' finds no property and otherwise False; it does not consult m_nonImplementedProps.
    ''' </summary>
    Friend Function isNonImplementedProp(ByVal propName As String) As Boolean
        Dim prop As COProperty
        If isDerivative(propName) Then
            propName = getRootProperty(propName)
        End If
        prop = FindCOProperty(propName)
        If prop Is Nothing Then
            isNonImplementedProp = True
        End If

    End Function
    ''' <summary>
    ''' Returns True immediately on a match in ImplementedProps; otherwise the result is True
    ''' exactly when isNonImplementedProp reports the name.
    ''' </summary>
    Friend Function isCapeOpenProp(ByVal propName As String) As Boolean
        Dim prop As Object
        isCapeOpenProp = True
        If isDerivative(propName) Then
            propName = getRootProperty(propName)
        End If

        For Each prop In ImplementedProps
            If sameId(propName, prop) Then
                Exit Function
            End If
        Next
        If Not isNonImplementedProp(propName) Then
            isCapeOpenProp = False
        End If

    End Function
    ''' <summary>
    ''' Linear scan of the list built by otherConsts, which the constructor runs.
    ''' </summary>
    Friend Function isNonImplementedConst(ByVal Constname As String) As Boolean
        For Each prop As Object In m_nonImplementedConsts
            If sameId(Constname, prop) Then
                isNonImplementedConst = True
                Exit Function
            End If
        Next
        isNonImplementedConst = False

    End Function
    ''' <summary>
    ''' True when the property's acceptance of a mole basis agrees with whether a basis was given: a
    ''' mole-basis property with basis "" gives False, and a basis-free property with "" gives True.
    ''' </summary>
    Friend Function BasisApplies(ByRef propName As String, ByRef basis As String) As Boolean
        BasisApplies = (acceptsMoleBasis(propName) = (Len(basis) <> 0))
    End Function

    ''' <summary>
    ''' Names on either the non-implemented list or the implemented list give True; all other names
    ''' give False.
    ''' </summary>
    Friend Function isCapeOpenConst(ByVal Constname As String) As Boolean
        isCapeOpenConst = True
        If Not isNonImplementedConst(Constname) Then
            For Each prop As Object In m_ImplementedConsts
                If sameId(Constname, prop) Then
                    Exit Function
                End If
            Next
            isCapeOpenConst = False
        End If
    End Function

    Friend Sub otherConsts()
        'Properties built into the simulator
        m_phaseIDs = New Object(2) {}
        m_phaseIDs(0) = "Vapor" 'Value of argument in calc routines
        m_phaseIDs(1) = "Liquid"
        m_phaseIDs(2) = "VaporLiquid"

        m_nonImplementedConsts = New Collection
        With m_nonImplementedConsts
            .Add("Parachor")
            .Add("associationParameter")
            .Add("diffusionVolume")
            .Add("diffusionCoefficient")
            .Add("vanderwaalsVolume")

            .Add("vanderwaalsArea")
            .Add("energyLennardJones")
            .Add("lengthLennardJones")
            .Add("heatOfVaporizationAtNormalBoilingPoint")
            .Add("normalFreezingPoint")
            .Add("heatOfFusionAtNormalFreezingPoint")

            .Add("idealGasGibbsFreeEnergyOfFormationAt25C")
            .Add("idealGasEnthalpyOfFormationAt25C")
            .Add("standardFormationEnthalpySolid")
            .Add("standardFormationEnthalpyLiquid")
            .Add("standardFreeFormationEnthalpySolid")
            .Add("standardFreeFormationEnthalpyLiquid")

            .Add("standardFreeFormationEnthalpyGas")
            .Add("standardEntropySolid")
            .Add("standardEntropyLiquid")
            .Add("standardEntropyGas")
            .Add("triplePointTemperature")
            .Add("triplePointPressure")


        End With

    End Sub
    ''' <summary>
    ''' The fugacity, activity and K-value names are added only when isHYSYS31 returns False.
    ''' </summary>
    Friend Sub otherProps()
        '****Warning: HYSYS doesn't support these phase properties:
        'Vapor Pressure
        '****HYSYS doesn't support this property
        'Acentric Factor
        m_nonImplementedProps = New Collection
        With m_nonImplementedProps
            .Add("vaporPressure")
            .Add("sublimationPressure")
            .Add("meltingPressure")
            .Add("glassTransitionTemperature")
            .Add("glassTransitionPressure")
            .Add("solidSolidPhaseTransitionTemperature")
            .Add("virialCoefficient")

            .Add("expansivity")
            .Add("jouleThomsonCoefficient")
            .Add("heatOfVaporization")
            .Add("heatOfSublimation")
            .Add("heatOfFusion")
            .Add("heatOfSolidSolidPhaseTransition")
            .Add("volumeChangeUponVaporization")


            .Add("volumeChangeUponSublimation")
            .Add("volumeChangeUponMelting")
            .Add("volumeChangeUponSolidSolidPhaseTransition")
            .Add("idealGasHeatCapacity")
            .Add("idealGasEnthalpy")
            .Add("excessEnthalpy")
            .Add("excessEnergy")


            .Add("excessGibbsFreeEnergy")
            .Add("excessHelmholtzFreeEnergy")
            .Add("excessEntropy")
            .Add("excessVolume")
            .Add("partialMolarEnthalpy")
            .Add("partialMolarEnergy")
            .Add("partialGibbsFreeEnergy")

            .Add("partialHelmholtzFreeEnergy")
            .Add("partialMolarVolume")
            .Add("selfDiffusionCoefficient")
            .Add("bubblePointPressure")
            .Add("BubblePointTemperature")
            .Add("dewPointPressure")
            .Add("dewPointTemperature")

            .Add("moles")
            .Add("mass")
            .Add("energy")
            .Add("freeEnergy")
            .Add("gibbsFreeEnergy")
            .Add("helmholtzFreeEnergy")
            .Add("molecularWeight")


            .Add("WatsonK")
            .Add("TrueVaporPressure")
            .Add("ReidVaporPressure")
            .Add("FlashPoint")
            .Add("PourPoint")
            .Add("CloudPoint")
            .Add("FreezePoint")

            .Add("AnilinePoint")
            .Add("ViscosityAt100F")
            .Add("ViscosityAt210F")
            .Add("RefractiveIndex")
            .Add("NormalParafinsIndex")
            .Add("CetaneIndex")
            .Add("RON")

            .Add("MON")
            .Add("Paraffins")
            .Add("Olefins")
            .Add("IsoParafins")
            .Add("Napthenes")
            .Add("Aromatics")
            .Add("MercaptanSulphur")

            .Add("Sulphur")
            .Add("Nickel")
            .Add("Nitrogen")
            .Add("Vanadium")
            .Add("ConradsonCarbon")
            .Add("Asphaltenes")
            .Add("CutPointCurve")


            .Add("D86Curve")
            .Add("D86CorrectedCurve")
            .Add("TBPCurve")
            .Add("D1160VacCurve")
            .Add("D1160AtmCurve")
            .Add("CriticalTemperatureCurve")
            .Add("CriticalPressureCurve")


            .Add("AcentricFactorCurve")
            .Add("MoleWeightCurve")
            .Add("SPGRCurve")
            .Add("MassDensityCurve")
            .Add("ParaffinsCurve")
            .Add("OlefinsCurve")
            .Add("IsoParafinsCurve")

            .Add("NapthenesCurve")
            .Add("AromaticsCurve")
            .Add("SulphurCurve")
            .Add("CriticalTemperature")
            .Add("CriticalPressure")
            .Add("CriticalVolume")
            .Add("Acentricity")


            .Add("LiquidDensity")
            If Not isHYSYS31() Then
                .Add("fugacity")
                .Add("fugacityCoefficient")
                .Add("activity")
                .Add("activityCoefficient")

                .Add("logFugacityCoefficient")
                .Add("kvalue")
                .Add("logKvalue")
            End If
        End With

    End Sub
    ''' <summary>
    ''' Places each requested compound's value at that compound's index in m_compIds. An id not
    ''' found there makes the function return its initial Nothing.
    ''' </summary>
    Private Function setForAllComps(ByRef qual As PropQualif, ByRef hyphase As hyUtils.HYcallbacks, ByRef values As Object) As Object
        setForAllComps = Nothing
        On Error GoTo L0
        Dim alldefined As Boolean = equalVariants(m_compIds, qual.compIds)
        Dim allValues As Object
        Dim i_req As Object
        Dim i As Short
        If alldefined Then
            allValues = New Object(UBound(m_compIds)) {}
        ElseIf IsNothing(allValues) Then
            allValues = values
        End If
L0:
        For i_req = LBound(qual.compIds) To UBound(qual.compIds)
            i = 0
            i = findPosition(m_compIds, qual.compIds(i_req))
            If i <= -1 Then
                Exit Function
            End If
            allValues(i) = values(i_req)

        Next
        setForAllComps = allValues
    End Function

    ''' <summary>
    ''' Converts the values to the basis HYSYS accepts first, then writes them through the
    ''' COProperty.
    ''' </summary>
    Private Sub SetPropPM(ByRef hyphase As hyUtils.HYcallbacks, ByRef q As PropQualif, ByRef CompId As Object, ByRef values As Object)

        Dim coprop As COProperty
        coprop = q.COproperty_Renamed
        handleConversions(q, coprop, values, True)
        coprop.setValue(hyphase, q, values)
    End Sub
    ''' <summary>
    ''' Works in place through the ByRef values and q; the return value carries nothing. When
    ''' setting, mass-basis enthalpy or entropy is multiplied by the phase molecular weight / 1000
    ''' and the basis switched to mole: 2000 with weight 18 becomes 36. When getting, a mole phase
    ''' fraction is divided by (fluid weight / phase weight): 0.25 with weights 40 and 80 becomes
    ''' 0.5. Setting a mass phase fraction records a CAPE-OPEN error instead.
    ''' </summary>
    Private Function handleConversions(ByRef q As PropQualif, ByRef coprop As COProperty, ByRef values As Object, ByRef setting As Boolean) As Object
        On Error GoTo L1
        If setting Then
            If sameId(q.basis, "mass") Then
                Select Case CapeId(q.PropNames)
                    Case CapeId("enthalpy"), CapeId("entropy")
                        q.basis = "mole"
                        Dim pha As Object = getPhase(q.phases, m_fluid)
                        Dim i As Integer
                        If coprop.COvalueIsArray(q) Then
                            For i = LBound(values) To UBound(values)
                                values(i) = values(i) * (pha.MolecularWeightValue / 1000)
                            Next
                            Exit Function
                        Else
                            values = values * (pha.MolecularWeightValue / 1000)
                            Exit Function
                        End If
                    Case CapeId("phaseFraction")
                        ' Trapping is turned off so that anything raised while recording this
                        ' error does not land in the L1 message box.
                        On Error GoTo 0
                        m_error.setCOError(SET_PROP, _
                            "Sorry, HYSYS does not allow to set a mass phase fraction", 0, 0, "")
                        Exit Function
                End Select
            End If
        Else
            If sameId(q.basis, "mass") Then

                If CapeId(q.PropNames) = CapeId("phaseFraction") Then
                    q.basis = "mole"
                    ' The phase weights are needed below, so a flash is attempted first; if it
                    ' fails, values stay on the mole basis although q.basis already says "mole".
                    If Not flashQuery(q) Then
                        Exit Function
                    End If
                    Dim pha As Object = getPhase(q.phases, m_fluid)
                    Dim i As Integer
                    If coprop.COvalueIsArray(q) Then
                        For i = LBound(values) To UBound(values)
                            values(i) = values(i) / (m_fluid.MolecularWeightValue / pha.MolecularWeightValue)
                        Next
                        Exit Function
                    Else
                        values = values / (m_fluid.MolecularWeightValue / pha.MolecularWeightValue)
                        Exit Function
                    End If
                End If
            End If
        End If
        Exit Function
L1:
        MsgBox("Error in handleConversions.")
    End Function
    ''' <summary>
    ''' Runs an equilibrium flash when the fluid has no phases, or when the requested phase's
    ''' molecular weight is unknown; the result is True when the flash returns 0 or when no flash
    ''' was needed.
    ''' </summary>
    Private Function flashQuery(ByRef q As PropQualif) As Boolean
        If m_fluid.FluidPhases.Count = 0 Then
            Return m_fluid.EquilibriumFlash() = 0
        End If
        If Not getPhase(q.phases, m_fluid).MolecularWeight.IsKnown Then
            Return m_fluid.EquilibriumFlash() = 0
        End If
        Return True
    End Function
    ''' <summary>
    ''' CheckSAFEARRAY must confirm a string array and supply its bounds in i and j. Each id is then
    ''' matched by name against the fluid's components and stored in compVector. The first unmatched
    ''' id returns False, which is detected because a loop that finishes without Exit For leaves its
    ''' counter at numComponents.
    ''' </summary>
    Private Function checkCompIds(ByRef compIds As Object, ByRef compVector() As Component) As Boolean

        Dim i As Integer
        Dim Associatedcomp, j As Integer
        Dim aComponent As HYSYS.Component

        'is it passed by ref?
        If CheckSAFEARRAY(compIds, VariantType.Array + VariantType.String, i, j, Nothing) Then
            ReDim compVector(j)
            checkCompIds = False
            For i = i To j
                For Associatedcomp% = 0 To Me.numComponents - 1
                    aComponent = m_fluid.Components.Item(Associatedcomp%)
                    If sameId(aComponent.name, compIds(i)) Then
                        compVector(i) = aComponent
                        Exit For
                    End If
                Next
                If Associatedcomp% > Me.numComponents - 1 Then
                    'match not found.
                    Exit Function
                End If
            Next
            checkCompIds = True
        End If
    End Function
    ''' <summary>
    ''' Delegates to m_error, so the details become visible through the ECapeUser members above.
    ''' </summary>
    Friend Sub setCOError(ByRef operation As String, Optional ByRef rootName As String = "", Optional ByRef e As CAPEOPEN.eCapeErrorInterfaceHR_tag = 0, Optional ByRef aCode As Integer = 0, Optional ByRef interface_Renamed As String = "")
        m_error.setCOError(operation, rootName, e, aCode, interface_Renamed)
    End Sub
    ''' <summary>
    ''' HYSYS ID numbers in fluid order, sized by m_numcomps from the last SetFluid call.
    ''' </summary>
    Friend Function componentIDNumbers() As Object
        Dim i As Integer, Comp As Component, IDs() As Integer
        ReDim IDs(m_numcomps - 1)

        For i% = 0 To m_numcomps - 1
            Comp = m_fluid.Components.Item(i%)
            IDs(i%) = Comp.IDNumber()
        Next i
        componentIDNumbers = IDs
    End Function
    Friend Sub Terminate()
    End Sub

    ''' <summary>
    ''' Converts each constant from the component's HYSYS value: temperatures get K_TO_C added,
    ''' critical pressure is multiplied by 1000, and critical volume is divided by 1000. Names not
    ''' handled here, including casRegistryNumber, return Nothing.
    ''' </summary>
    Public Function getCompConstFromHy(ByRef coprop As String, ByRef comp As Component) As Object
        Dim cparm As Component
        Dim outval As Object
        cparm = comp
        Select Case CapeId(coprop)
            Case CapeId("iupacName")
                outval = cparm.name
            Case CapeId("molecularWeight")
                outval = cparm.MolecularWeightValue
            Case CapeId("structureFormula")
                outval = Trim(cparm.Formula)
            Case CapeId("normalBoilingPoint")
                outval = cparm.NormalBoilingPointValue + K_TO_C
            Case CapeId("liquidDensityAt25C")
                outval = cparm.StdLiquidDensity.GetValue("kg/m3")
                ' Turns mass density into molar density; 1000 kg/m3 at molecular weight 18 gives
                ' about 55555.6.
                outval = (outval * 1000) / comp.MolecularWeight.Value
            Case CapeId("standardFormationEnthalpyGas")
                outval = cparm.HeatOfFormation.Value
            Case CapeId("criticalTemperature")
                outval = cparm.CriticalTemperature.Value + K_TO_C
            Case CapeId("criticalPressure")
                outval = cparm.CriticalPressure.Value * 1000
            Case CapeId("criticalVolume")
                outval = cparm.CriticalVolume.Value / 1000
            Case CapeId("acentricFactor")
                outval = cparm.Acentricity.Value
            Case CapeId("criticalDensity")
                outval = 1 / (cparm.CriticalVolume.GetValue("m3/gmole"))
            Case CapeId("CriticalCompressibilityFactor")
                ' Computed as Pc × Vc / (UcMOLARGASCONSTANT × Tc), using pressure times 1000,
                ' volume in m3/gmole and temperature in K.
                outval = cparm.CriticalPressure.Value * 1000 * _
                  cparm.CriticalVolume.GetValue("m3/gmole") / (UcMOLARGASCONSTANT * _
                  cparm.CriticalTemperature.GetValue("K"))
            Case CapeId("liquidVolumeAt25C")
                ' Reciprocal of the molar density above, so 55555.6 gives about 1.8E-5; a zero
                ' density would divide by zero here.
                outval = 1 / getCompConstFromHy("liquidDensityAt25C", comp)
            Case CapeId("DipoleMoment")
                outval = cparm.DipoleMomentValue * DEBYE_TO_SI
            Case CapeId("GyrationRadius")
                ' The HYSYS radius of gyration is scaled by 1.0E-10.
                outval = cparm.RadiusOfGyrationValue * 1.0E-10
        End Select
        cparm = Nothing

        getCompConstFromHy = outval
    End Function

End Class
End Namespace
