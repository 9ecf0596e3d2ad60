' Maps one named property between a simulator fluid phase and a CO-side request described by a
' PropQualif, converting units and scales in both directions. After init, the optional calls
' initHYCO, initHYCOPow, initHYCOexp, initPermissions and SetPetroProp configure the instance.
' getValue and setValue then find the simulator variable through getHyVariable, pick the unit
' through getUnit, and pass each number through HY2CO or CO2HY. Those two share setMultAdd for
' slope, offset and power, and postHY2CO for a per-property multiplier, so the forward and reverse
' maps stay matched. Petro curve properties go through a per-stream utility object instead, and
' three energy functions are computed directly from phase enthalpy, entropy and compressibility.
Imports hyUtils
Imports CapeOpen
Imports ACMLibReference
Imports System.Runtime.InteropServices
Imports Utils = ActiveXtender11.Utils
Imports hycallbacks

Namespace ActiveXtender11
''' <summary>
''' Each instance describes a single property; its fields are written only by the init-style methods
''' and SetPetroProp, and read by the conversion and access methods.
''' </summary>
Class COProperty

    ''' <summary>
    ''' Bit flags combined into m_argGroup and tested by belongsTo; the value 1 &lt;&lt; 3 (8) is
    ''' not assigned to any member.
    ''' </summary>
    Public Enum COargGroup

        ''' <summary>
        ''' belongsTo treats coag_none as matching every property, whatever m_argGroup holds.
        ''' </summary>
        coag_none = 0
        coag_scalarvector = 1 << 0
        coag_Vector = 1 << 1
        coag_scalar = 1 << 2
        coag_noCalcTypeVector = 1 << 4
        coag_petroProp = 1 << 5
        coag_constProp = 1 << 6
        coag_COMThermo = 1 << 7

    End Enum

#Region "members"

    ''' <summary>
    ''' Compared through sameId and CapeId to choose the simulator variable, so it must match the
    ''' names tested in getHyVariable, getValueSpecialProps, propIsSpecial and worksWithoutPhase.
    ''' </summary>
    Private m_name As String
    ''' <summary>
    ''' Holds an OR of COargGroup flags; for example 3 marks a property as both coag_scalarvector
    ''' and coag_Vector.
    ''' </summary>
    Private m_argGroup As Short
    Private m_COMoleUnit As String
    Private m_COMassUnit As String

    ''' <summary>
    ''' init copies the CO units into these, so values pass through by unit name alone until
    ''' initHYCO replaces them.
    ''' </summary>
    Private m_HYMoleUnit As String
    Private m_HYMassUnit As String
    ''' <summary>
    ''' The forward map is CO = mult * HY ^ pow + add, then times postHY2CO; the mole set is used
    ''' only when the basis is "mole" (see setMultAdd).
    ''' </summary>
    Private m_HY2COMoleMult As Double
    Private m_HY2COMassMult As Double
    Private m_HY2COMolePow As Double
    Private m_HY2COMassPow As Double
    ''' <summary>
    ''' A value of 1 applies Exp to the HY value before scaling, and -1 applies Log; any other
    ''' value, including the default 0, applies neither.
    ''' </summary>
    Private m_HY2COexp As Double
    ''' <summary>
    ''' init never sets these, so they stay 0 unless initHYCO supplies them.
    ''' </summary>
    Private m_HY2COMoleAdd As Double
    Private m_HY2COMassAdd As Double

    ''' <summary>
    ''' Both start False in init; SetPetroProp later turns m_canBeSet on.
    ''' </summary>
    Private m_canBeSet As Boolean
    Private m_PhaseCanBeSet As Boolean

    ''' <summary>
    ''' Passed to the utility helper as the property name and also built into the utility object
    ''' name; the value "bptableutility" additionally selects the curve path in getUtilityVariable.
    ''' </summary>
    Private m_HYPetroPropName As String
    Private m_isPetroProp As Boolean
#End Region

#Region "class_initialization"

    ''' <summary>
    ''' Helper that builds the property vector for scalar petro properties in getHyVariable.
    ''' </summary>
    Private m_utHy3 As New UtilsHy3()

#End Region

    ReadOnly Property name() As String
        Get
            Return m_name
        End Get
    End Property

    ''' <summary>
    ''' Returns the flags as decimal text; for example, coag_Vector Or coag_scalar gives "6".
    ''' </summary>
    ReadOnly Property argGroup() As String
        Get
            Return CStr(m_argGroup)
        End Get
    End Property

    ReadOnly Property canBeSet() As Boolean
        Get
            Return m_canBeSet
        End Get
    End Property

    ReadOnly Property phaseCanBeSet() As Boolean
        Get
            Return m_PhaseCanBeSet
        End Get
    End Property

    ''' <summary>
    ''' Must be called first. It resets the mult and pow factors to 1 and clears both permissions,
    ''' but it leaves the Add factors and m_HY2COexp unchanged, so a second init does not undo an
    ''' earlier offset or exp setting.
    ''' </summary>
    Sub init(ByRef aname As String, _
             ByRef aargGroup As Short, _
             Optional ByRef aCOMoleUnit As Object = Nothing, _
             Optional ByRef aCOMassUnit As Object = Nothing)

        m_name = aname
        m_argGroup = aargGroup

        ' A missing unit leaves the field Nothing, and the HY unit copied from it is Nothing too,
        ' so getUnit returns Nothing for that basis.
        If IsNothing(aCOMoleUnit) Then
            m_COMoleUnit = Nothing
        Else
            m_COMoleUnit = aCOMoleUnit
        End If

        m_HYMoleUnit = m_COMoleUnit

        If IsNothing(aCOMassUnit) Then
            m_COMassUnit = Nothing
        Else
            m_COMassUnit = aCOMassUnit
        End If
        m_HYMassUnit = m_COMassUnit

        m_HY2COMoleMult = 1
        m_HY2COMassMult = 1

        m_HY2COMolePow = 1
        m_HY2COMassPow = 1
        m_canBeSet = False
        m_PhaseCanBeSet = False
    End Sub

    ''' <summary>
    ''' Overrides the defaults from init. The HY mole unit is always replaced, while any other
    ''' argument left as Nothing keeps its current value, so a call may change only the mole side.
    ''' </summary>
    Sub initHYCO(ByRef aHYMoleUnit As String, _
                 ByRef aHY2COMoleMult As Object, _
                 Optional ByRef aHY2COMoleAdd As Object = Nothing, _
                 Optional ByRef aHYMassUnit As Object = Nothing, _
                 Optional ByRef aHY2COMassMult As Object = Nothing, _
                 Optional ByRef aHY2COMassAdd As Object = Nothing)


        m_HYMoleUnit = aHYMoleUnit
        If Not IsNothing(aHY2COMoleMult) Then
            m_HY2COMoleMult = aHY2COMoleMult
        End If

        If Not IsNothing(aHY2COMoleAdd) Then
            m_HY2COMoleAdd = aHY2COMoleAdd
        End If
        If Not IsNothing(aHYMassUnit) Then
            m_HYMassUnit = aHYMassUnit
        End If
        If Not IsNothing(aHY2COMassMult) Then
            m_HY2COMassMult = aHY2COMassMult
        End If
        If Not IsNothing(aHY2COMassAdd) Then
            m_HY2COMassAdd = aHY2COMassAdd
        End If

    End Sub

    ''' <summary>
    ''' Sets the powers used by HY2COcore, which CO2HY undoes with the root 1/pow; a Nothing
    ''' argument keeps the 1 set by init.
    ''' </summary>
    Sub initHYCOPow(ByRef aHY2COMolePow As Object, _
                    ByRef aHY2COMassPow As Object)

        If Not IsNothing(aHY2COMolePow) Then
            m_HY2COMolePow = aHY2COMolePow
        End If
        If Not IsNothing(aHY2COMassPow) Then
            m_HY2COMassPow = aHY2COMassPow
        End If
    End Sub

    Sub initHYCOexp(ByRef aHY2COexp As Double)
        m_HY2COexp = aHY2COexp
    End Sub
    ''' <summary>
    ''' Call this after init, since init resets both flags to False; calling it after SetPetroProp
    ''' replaces the True that SetPetroProp gave m_canBeSet.
    ''' </summary>
    Sub initPermissions(ByRef acanBeSet As Boolean, ByRef aPhaseCanBeSet As Boolean)
        m_canBeSet = acanBeSet
        m_PhaseCanBeSet = aPhaseCanBeSet
    End Sub

#Region "class_functions"

    ''' <summary>
    ''' From here on, getHyVariable, getValue and setValue take the petro path for this property and
    ''' treat its values as arrays.
    ''' </summary>
    Sub SetPetroProp(ByRef PetroPropName As String)
        m_HYPetroPropName = PetroPropName
        m_isPetroProp = True
        m_canBeSet = True
    End Sub

    ''' <summary>
    ''' Describes the shape on the simulator side: a scalarvector property is read as a scalar even
    ''' when the CO side wants an array, and a petro property is always an array.
    ''' </summary>
    Function HYvalueIsArray(ByRef q As PropQualif) As Boolean
        HYvalueIsArray = COvalueIsArray(q)

        If belongsTo(COargGroup.coag_scalarvector) Then
            HYvalueIsArray = False
        End If

        If m_isPetroProp Then
            HYvalueIsArray = True
        End If

    End Function


    ''' <summary>
    ''' True for vector properties, and for scalarvector properties when the calculation type is
    ''' "Pure"; a property carrying coag_Vector is an array whatever the calcType.
    ''' </summary>
    Public Function COvalueIsArray(ByRef q As PropQualif) As Boolean
        COvalueIsArray = belongsTo(COargGroup.coag_Vector) Or _
                         (belongsTo(COargGroup.coag_scalarvector) And sameId(q.calcType, "Pure"))

    End Function

    ''' <summary>
    ''' In the array case, compIds must be a string array and values a double array with the same
    ''' bounds. For example, compIds 0..2 with values 0..2 passes, but values 1..3 fails; a missing
    ''' compIds fails at once.
    ''' </summary>
    Function checkValues(ByRef q As PropQualif, ByRef values As Object) As Boolean
        checkValues = True

        Dim lb As Integer
        Dim ub As Integer
        If COvalueIsArray(q) Then
            If IsNothing(q.compIds) Then
                checkValues = False
            Else

                If Not CheckSAFEARRAY(q.compIds, _
                                      VariantType.Array + VariantType.String, _
                                      lb, _
                                      ub) Then
                    checkValues = False

                ElseIf VarType(values) = VariantType.Array + VariantType.Double Then
                    checkValues = (LBound(values) = lb) And (UBound(values) = ub)
                Else
                    checkValues = False
                End If
            End If

        Else
            'check it's a solid array of real!
            If Not CheckSAFEARRAY(values, _
                                  VariantType.Array + VariantType.Double, _
                                  lb, _
                                  ub, _
                                  1) Then
                checkValues = False
            End If

        End If
    End Function

    ''' <summary>
    ''' Only the exact basis "mass" gives the mass unit; "mole", an empty basis or any other basis
    ''' gives the mole unit.
    ''' </summary>
    Function getUnit(ByRef q As PropQualif) As String

        If sameId(q.basis, "mass") Then
            getUnit = m_HYMassUnit
        Else
            getUnit = m_HYMoleUnit
        End If

    End Function

    ''' <summary>
    ''' Computes the factors once through setMultAdd and reuses them for every element, converting
    ''' the array in place over its own bounds.
    ''' </summary>
    Friend Sub HY2COarray(ByRef hyValue As Object, _
                          ByRef q As PropQualif, _
                          ByRef hyphase As HYcallbacks)
        Dim mult As Double
        Dim Add As Double
        Dim Pow As Double
        Call setMultAdd(mult, Add, Pow, q, hyphase)

        Dim j As Integer
        For j = LBound(hyValue) To UBound(hyValue)
            hyValue(j) = HY2COcore(hyValue(j), mult, Add, Pow, q, hyphase)
        Next
    End Sub

    Friend Function HY2CO(ByVal hyValue As Double, _
                       ByRef q As PropQualif, _
                       ByRef hyphase As HYcallbacks) As Double
        Dim mult As Double
        Dim Pow As Double
        Dim Add As Double
        Call setMultAdd(mult, Add, Pow, q, hyphase)

        HY2CO = HY2COcore(hyValue, mult, Add, Pow, q, hyphase)

    End Function

    ''' <summary>
    ''' Applies exp or log first, then the power, then slope and offset, then postHY2CO; CO2HY
    ''' undoes these steps in reverse order. For example, with exp 0, pow 1, mult 1000, Add 0 and a
    ''' post factor of 1, an input of 2.5 becomes 2500.
    ''' </summary>
    Friend Function HY2COcore(ByVal hyValue As Double, _
                       ByRef mult As Double, _
                       ByRef Add As Double, _
                       ByRef pow As Double, _
                       ByRef q As PropQualif, _
                       ByRef hyphase As HYcallbacks) As Double
        Select Case m_HY2COexp
            Case 1
                hyValue = Math.Exp(hyValue)
            Case -1
                hyValue = Math.Log(hyValue)
        End Select

        If (pow <> 1) Then
            hyValue = hyValue ^ pow
        End If

        HY2COcore = mult * hyValue + Add
        HY2COcore *= postHY2CO(hyphase, q)
    End Function

    ''' <summary>
    ''' Inverts HY2COcore: subtract Add, divide by mult, take the 1/pow root, undo the exp or log,
    ''' then divide by postHY2CO. For example, when setting a Liquid2 phase fraction, mult is -1 and
    ''' Add is 1, so 0.3 becomes (0.3 - 1) / -1 = 0.7.
    ''' </summary>
    Friend Function CO2HY(ByVal coValue As Double, _
                          ByRef q As PropQualif, _
                          ByRef hyphase As HYcallbacks) As Double
        'mult could be undetermined for composition in a phase fraction
        'f(x)*mult + Add = coValue  
        'f(x) = (coValue - Add)/mult

        Dim mult As Double
        Dim Add As Double
        Dim pow As Double
        Call setMultAdd(mult, Add, pow, q, hyphase)
        CO2HY = coValue - Add

        ' A zero mult, as set for Solid or Overall phase fraction in setMultAdd, has no inverse,
        ' so the result is forced to 0 rather than dividing by zero.
        If mult Then
            CO2HY = CO2HY / mult
        Else
            CO2HY = 0.0
        End If

        If pow <> 1 Then
            CO2HY = CO2HY ^ (1 / pow)
        End If

        Select Case m_HY2COexp
            Case -1
                CO2HY = Math.Exp(CO2HY)
            Case 1
                CO2HY = Math.Log(CO2HY)
        End Select

        ' For phase fraction, postHY2CO returns 1 whenever q.isSetting is True, so on that path
        ' only compressibility changes the result here.
        CO2HY /= postHY2CO(hyphase, q)

    End Function

    ''' <summary>
    ''' Picks the mole factors only when the basis is exactly "mole"; any other basis, including an
    ''' empty one, uses the mass factors. Phase fraction then overrides mult and Add for a solved
    ''' flash and for the phases named below; Liquid and Vapor otherwise keep the stored 1 and 0.
    ''' </summary>
    Private Function setMultAdd(ByRef mult As Double, _
                                ByRef Add As Double, _
                                ByRef pow As Double, _
                                ByRef q As PropQualif, _
                                ByRef hyphase As HYcallbacks)

        If sameId(q.basis, "mole") Then
            mult = m_HY2COMoleMult
            Add = m_HY2COMoleAdd
            pow = m_HY2COMolePow
        Else
            mult = m_HY2COMassMult
            Add = m_HY2COMassAdd
            pow = m_HY2COMassPow
        End If

        'phase fraction has a reverse slope for liquid2 and add
        'and mult can change!
        If sameId(q.PropNames, "phaseFraction") Then
            ' Writes use fixed maps whatever the flash status; any phase not named below keeps the
            ' stored factors.
            If q.isSetting Then

                ' Setting Liquid2, which is written to the vapour fraction, maps through CO = 1 - HY.
                ' Setting Overall maps to the constant 1, so CO2HY returns 0 whatever is sent.
                ' Setting Solid maps to 0.
                If sameId(q.phases, "Liquid2") Then
                    mult = -1
                    Add = 1
                ElseIf sameId(q.phases, "Solid") Then
                    mult = 0
                    Add = 0
                ElseIf sameId(q.phases, "Overall") Then
                    mult = 0
                    Add = 1
                End If

            ElseIf hyphase.fluid.FlashStatus = HYSYS.FlashStatus_enum.fsFlashOK Then
                mult = 1
                Add = 0

            Else

                ' With an unsolved flash, a Liquid2 read maps through CO = 1 - HY; for example,
                ' 0.25 gives 0.75.
                If sameId(q.phases, "Liquid2") Then
                    mult = -1
                    Add = 1
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' isKnown may be a single Boolean or an array of flags; the result turns False at the first
    ''' element that is False.
    ''' </summary>
    Private Function hyVarIsKnown(ByRef hyvariable As Object) As Boolean
        Dim vIsKnown As Object
        vIsKnown = hyvariable.isKnown

        hyVarIsKnown = True

        If VarType(vIsKnown) = vbBoolean Then
            hyVarIsKnown = vIsKnown

        Else 'must be an array!

            Dim i As Integer

            For i = LBound(vIsKnown) To UBound(vIsKnown)
                If Not vIsKnown(i) Then
                    hyVarIsKnown = False
                    Exit For
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' True only when the callback holds a fluid phase object of the FluidPhase type, not just any
    ''' non-empty phase object.
    ''' </summary>
    Friend Function propIsOnPhase(ByRef hyphase As HYcallbacks) As Boolean
        propIsOnPhase = False
        If Not hyphase.fluidPhase Is Nothing Then
            If TypeOf hyphase.fluidPhase Is HYSYS.FluidPhase Then
                propIsOnPhase = True
            End If
        End If

    End Function


    ''' <summary>
    ''' Returns an extra factor applied after the linear map. For compressibility it is 0.001
    ''' divided by the phase pressure in kPa, so 200 kPa gives 5E-6. For phase fraction read on a
    ''' solved flash with a known non-zero total flow it is 1 / total flow, so a phase flow of 40 in
    ''' a total of 100 yields 0.4. Every other case gives 1.
    ''' </summary>
    Friend Function postHY2CO(ByRef hyphase As HYcallbacks, ByRef q As PropQualif) As Double
        postHY2CO = 1

        If sameId(q.PropNames, "compressibility") Then

            postHY2CO = 0.001 / hyphase.fluidPhase.Pressure.getValue("kPa")

        ElseIf sameId(q.PropNames, "phaseFraction") Then

            If propIsOnPhase(hyphase) Then
                'we set the real phase fractions to always return sum = 1
                'to do this we add a postmultiplier.
                If Not q.isSetting Then
                    If hyphase.fluid.FlashStatus = HYSYS.FlashStatus_enum.fsFlashOK Then
                        If hyphase.fluid.MolarFlow.IsKnown Then
                            ' The 1E-30 threshold keeps a zero or vanishing total flow from
                            ' producing an infinite factor; in that case the factor stays 1.
                            If Math.Abs(hyphase.fluid.MolarFlow.Value) > 1.0E-30 Then
                                'phi_v = V/totFlow
                                'phi_l = L/totFlow
                                'phi_v+phi_l = 1
                                postHY2CO = 1 / hyphase.fluid.MolarFlow.Value
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Matches case-insensitively against three names; getValue sends these to
    ''' getValueSpecialProps, skipping getHyVariable, getUnit and HY2CO.
    ''' </summary>
    Function propIsSpecial(ByVal propName As String) As Boolean
        propIsSpecial = True

        Select Case UCase(propName)

            Case UCase("GibbsFreeEnergy"), UCase("energy"), UCase("HelmholtzfreeEnergy")


            Case Else
                propIsSpecial = False

        End Select


    End Function

    ''' <summary>
    ''' Read path: special cases first, then the simulator variable, its unit and the conversion. It
    ''' returns Nothing when the variable is not fully known, so callers must test for that.
    ''' </summary>
    Friend Function getValue(ByRef hyphase As HYcallbacks, ByRef q As PropQualif)

        ' Only totalFlow is cut short here; phaseFraction without a phase goes on to
        ' getHyVariable, which falls back to the fluid fractions.
        If hyphase.fluidPhase Is Nothing And sameId(name, "totalFlow") Then
            'modification made to catch the case in which total flow is queried 
            'as callback queried by the updateflash call
            getValue = 0.0
            Exit Function
        End If

        If propIsSpecial(m_name) Then
            getValue = getValueSpecialProps(hyphase, q)
            Exit Function
        End If

        Dim hyvariable As Object
        hyvariable = getHyVariable(hyphase, q)

        If Not hyVarIsKnown(hyvariable) Then
            getValue = Nothing

            Exit Function
        End If

        Dim unit As String
        unit = getUnit(q)

        Dim res As Object
        ' Array results come back in the HY unit, and each element is converted with the same q; a
        ' scalarvector property with a Pure calcType takes the scalar branch.
        If HYvalueIsArray(q) Or _
           m_isPetroProp Then
            Dim j As Integer
            res = CType(hyvariable, HYSYS.RealFlexVariable).GetValues(unit)

            For j = LBound(res) To UBound(res)
                res(j) = HY2CO(res(j), q, hyphase)
            Next

        Else
            Dim objvar As HYSYS.RealVariable
            objvar = hyvariable
            ' Only GetValue is guarded. If it fails, L0 returns 0 for totalFlow and phaseFraction
            ' and forwards the error for every other property.
            On Error GoTo L0
            res = objvar.GetValue(unit)
            On Error GoTo 0
            res = HY2CO(res, q, hyphase)
        End If

        Return res

        Exit Function
L0:
        If worksWithoutPhase() Then
            getValue = 0
        Else
            Call forwardError("")
        End If

    End Function


    ''' <summary>
    ''' Example: with m_argGroup 3, coag_Vector (2) gives 2 And 3 = 2, so True, while coag_scalar
    ''' (4) gives 0, so False; coag_none always gives True.
    ''' </summary>
    Function belongsTo(ByRef propGroup As COargGroup) As Boolean
        belongsTo = propGroup = COargGroup.coag_none Or (Not (propGroup And m_argGroup) = 0)
    End Function

    ''' <summary>
    ''' Mirrors getValue: CO values are converted with CO2HY and written in the unit from getUnit,
    ''' element by element for arrays.
    ''' </summary>
    Friend Function setValue(ByRef hyphase As HYcallbacks, ByRef q As PropQualif, ByVal value As Object)
        Dim hyvariable As Object
        hyvariable = getHyVariable(hyphase, q)

        Dim unit As String
        unit = getUnit(q)

        If HYvalueIsArray(q) Or _
           m_isPetroProp Then

            Dim j As Integer
            Dim objvar As HYSYS.RealFlexVariable
            objvar = hyvariable
            For j = LBound(value) To UBound(value)
                value(j) = CO2HY(value(j), q, hyphase)
            Next

            objvar.SetValues(value, unit)

        Else
            Dim objvar As HYSYS.RealVariable
            objvar = hyvariable
            value = CO2HY(value, q, hyphase)
            Call objvar.SetValue(value, unit)
        End If

    End Function


    ''' <summary>
    ''' Returns True unless the callback has no fluid phase; in that case only totalFlow and
    ''' phaseFraction are accepted.
    ''' </summary>
    Friend Function checkPhase(ByRef qual As PropQualif, ByRef hyphase As HYcallbacks, ByRef fluid As Object) As Boolean
        checkPhase = True

        If sameId(name, "phaseFraction") Then
        End If

        'case the phase is not on the property
        If hyphase.fluidPhase Is Nothing Then
            checkPhase = worksWithoutPhase()
        End If

    End Function

    ''' <summary>
    ''' Names the two properties that getValue and getHyVariable can answer without a fluid phase.
    ''' </summary>
    Function worksWithoutPhase() As Boolean
        worksWithoutPhase = sameId(name, "totalFlow") Or sameId(name, "phaseFraction")
    End Function

    Friend Function getFluid(ByRef hyphase As HYcallbacks) As HYSYS.Fluid
        'During insertion we may not have the fluid phase yet
        On Error GoTo L0
        getFluid = hyphase.fluidPhase
        Exit Function
L0:
        getFluid = hyphase.fluidPhase.Parent
    End Function

    ''' <summary>
    ''' Walks from the fluid to its application and returns that application's active document at
    ''' the time of the call.
    ''' </summary>
    Friend Function getSimulationCase(ByRef hyphase As HYcallbacks) As HYSYS.SimulationCase

        getSimulationCase = CType(getFluid(hyphase).Application, HYSYS.Application).ActiveDocument

    End Function



    ''' <summary>
    ''' True for the six curve names that getUtilityVariable maps to curves, compared through CapeId
    ''' in the same way.
    ''' </summary>
    Function isTBPprop(ByRef COpropName As String) As Boolean
        isTBPprop = True
        Select Case CapeId(COpropName)
            Case CapeId("TBPCurve")
            Case CapeId("CutPointCurve")
            Case CapeId("D86CorrectedCurve")
            Case CapeId("D86Curve")
            Case CapeId("D1160AtmCurve")
            Case CapeId("D1160VacCurve")
            Case Else
                isTBPprop = False
        End Select
    End Function

    ''' <summary>
    ''' Keeps one utility object per stream and petro property, named
    ''' "CO_&lt;stream&gt;_&lt;property&gt;" and reused on later calls. Any error shows a popup and
    ''' returns Nothing.
    ''' </summary>
    Friend Function getUtilityVariable(ByRef hyphase As HYcallbacks) As HYSYS.RealFlexVariable
        On Error GoTo L0


        Dim iHaveLocked As Boolean
        Dim simcase As HYSYS.SimulationCase
        Dim po As Object
        simcase = getSimulationCase(hyphase)
        Dim UtilName As String

        UtilName = "CO_" & hyphase.doNotUseStream.name & "_" & m_HYPetroPropName

        ' Only creating a new object sets iHaveLocked, so WaitForTurn runs only after an Add.
        If contains(simcase.UtilityObjects.Names, UtilName) Then
            po = simcase.UtilityObjects.Item(UtilName)
        Else
            po = simcase.UtilityObjects.Add(UtilName, "bptableutility")
            iHaveLocked = True
        End If

        Dim bptu As HYSYS.BPTableUtility

        ' Only this name configures a curve: it attaches the stream, forces a mass-fraction basis
        ' and picks the curve by property name. Any other petro name, or a curve name outside the
        ' six listed, returns Nothing.
        If m_HYPetroPropName = "bptableutility" Then
            bptu = po
            bptu.AttachedStream = hyphase.doNotUseStream

            If bptu.BPCurveBasis <> HYSYS.BPCurveBasis_enum.bpcb_MassFraction Then
                bptu.BPCurveBasis = HYSYS.BPCurveBasis_enum.bpcb_MassFraction
            End If

            Select Case CapeId(name)
                Case CapeId("TBPCurve")
                    getUtilityVariable = bptu.TBPCurve

                Case CapeId("CutPointCurve")
                    getUtilityVariable = bptu.CutPointCurve

                Case CapeId("D86CorrectedCurve")
                    getUtilityVariable = bptu.D86CorrectedCurve

                Case CapeId("D86Curve")
                    getUtilityVariable = bptu.D86Curve

                Case CapeId("D1160AtmCurve")
                    getUtilityVariable = bptu.D1160AtmCurve

                Case CapeId("D1160VacCurve")
                    getUtilityVariable = bptu.D1160VacCurve
            End Select

        End If

        If iHaveLocked Then
            hyphase.container.WaitForTurn()
        End If
        Exit Function
L0:
        Call popUpError(0, "crash getUtilityVariable")

    End Function

    ''' <summary>
    ''' Maps the property name and basis to a variable on the fluid phase, on the fluid itself for
    ''' phase-fraction fallbacks, or on a utility for petro properties; an unlisted name raises
    ''' error 201.
    ''' </summary>
    Friend Function getHyVariable(ByRef hyphase As HYcallbacks, ByRef q As PropQualif) As Object
        Dim phase As Object
        phase = hyphase.fluidPhase
        Dim moleBasis As Boolean

        ' Petro arrays come from the utility object. Scalars come from the helper at the compound
        ' position, or at -1 when no compIds are given; COvalueIsArray(q) is False in that branch.
        If m_isPetroProp Then

            If COvalueIsArray(q) Then
                getHyVariable = getUtilityVariable(hyphase)
            Else
                Dim p As Short
                If IsNothing(q.compIds) Then
                    p = -1
                Else
                    p = q.getCompidPosition()
                End If
                getHyVariable = m_utHy3.getPropertyVector(getFluid(hyphase), _
                                                          m_HYPetroPropName, _
                                                          COvalueIsArray(q), _
                                                          p)
            End If

            Exit Function

        End If

        moleBasis = sameId(q.basis, "mole")
        Select Case CapeId(m_name)
            Case CapeId("temperature")
                getHyVariable = phase.temperature

            Case CapeId("pressure")
                getHyVariable = phase.pressure

            Case CapeId("enthalpy")
                If moleBasis Then
                    getHyVariable = phase.MolarEnthalpy
                Else
                    getHyVariable = phase.MassEnthalpy
                End If

            Case CapeId("entropy")
                If moleBasis Then
                    getHyVariable = phase.MolarEntropy
                Else
                    getHyVariable = phase.MassEntropy
                End If

            Case CapeId("phaseFraction")

                'solid phase fraction is our addition and it is either 1 or 0
                If q.isSetting And sameId(q.phases, "Solid") Then
                    'we cannot set solid phase fraction. Every thing else is
                    'based on resturcture
                    Err.Raise(201, , "Error, Solid Phase Fraction cannot be set.")
                Else

                    getHyVariable = Nothing
                    ' The phase molar flow is used only for reads on a phase of a solved flash
                    ' with a known flow; postHY2CO later divides it by the total flow.
                    If propIsOnPhase(hyphase) Then
                        If (hyphase.fluid.FlashStatus = HYSYS.FlashStatus_enum.fsFlashOK AndAlso _
                            phase.MolarFlow.isknown AndAlso not q.isSetting) Then
                            'phase fraction = phaseflow/totFlow
                            getHyVariable = phase.MolarFlow

                        Else

                            'the molar vf is unknown and we are not setting or
                            'the flash is unsolved.
                        End If
                    End If

                    ' Fallback for writes, unsolved flashes and missing phases: the fluid liquid
                    ' fraction for Liquid and the vapour fraction otherwise, with setMultAdd
                    ' supplying the mapping.
                    If getHyVariable Is Nothing Then
                        If sameId(q.phases, "Liquid") Then
                            getHyVariable = hyphase.fluid.LiquidFraction
                        Else
                            getHyVariable = hyphase.fluid.VapourFraction
                        End If
                    End If
                End If

            ' Needs a fluid phase; getValue returns 0 earlier when there is none.
            Case CapeId("totalFlow")
                If moleBasis Then
                    getHyVariable = phase.MolarFlow
                Else
                    getHyVariable = phase.MassFlow
                End If

            Case CapeId("vaporPressure")

            Case CapeId("surfaceTension")
                getHyVariable = phase.SurfaceTension

            Case CapeId("compressibility")
                getHyVariable = phase.Compressibility

            Case CapeId("compressibilityFactor")
                getHyVariable = phase.Compressibility

            Case CapeId("heatCapacity")
                If moleBasis Then
                    getHyVariable = phase.MolarHeatCapacity
                Else
                    getHyVariable = phase.MassHeatCapacity
                End If

            Case CapeId("viscosity")
                getHyVariable = phase.Viscosity

            Case CapeId("thermalConductivity")
                getHyVariable = phase.thermalConductivity

            Case CapeId("volume")
                If moleBasis Then
                    getHyVariable = phase.MolarVolume
                Else
                    getHyVariable = phase.MassDensity
                End If

            Case CapeId("density")
                If moleBasis Then
                    getHyVariable = phase.MolarDensity
                Else
                    getHyVariable = phase.MassDensity
                End If

            Case CapeId("fraction")
                If moleBasis Then
                    getHyVariable = phase.MolarFractions
                Else
                    getHyVariable = phase.MassFractions
                End If

            Case CapeId("flow")
                If moleBasis Then
                    getHyVariable = phase.MolarFlows
                Else
                    getHyVariable = phase.MassFlows
                End If

            Case Else
                Err.Raise(201, , "ERROR_PROPERTYNOTSUPPORTED" _
                                 & "Please contact support@vendor.example. ")

        End Select

    End Function

    ''' <summary>
    ''' Computes values in the fixed units named in the getValue calls, without getUnit or HY2CO.
    ''' </summary>
    Friend Function getValueSpecialProps(ByRef hyphase As HYcallbacks, ByRef q As PropQualif) As Double
        Dim phase As Object
        phase = hyphase.fluidPhase
        Dim moleBasis As Boolean

        moleBasis = sameId(q.basis, "mole")
        Select Case CapeId(m_name)
            ' Computes G = H - T*S; for example, H of 1000 J/gmole, T of 300 K and S of 2
            ' J/gmole-K give 400. The mass basis uses mass enthalpy and entropy directly.
            Case CapeId("GibbsFreeEnergy")
                Dim temp As Double
                temp = phase.temperature.getValue("K")
                If moleBasis Then
                    'get molar quantities
                    getValueSpecialProps = _
                        phase.MolarEnthalpy.getValue("J/gmole") - _
                        temp * phase.MolarEntropy.getValue("J/gmole-K")

                Else
                    'get mass quantities
                    getValueSpecialProps = _
                        phase.MassEnthalpy.getValue("J/kg") - _
                        temp * phase.MassEntropy.getValue("J/kg-K")
                End If

            ' Computes the molar value H - R*T*(Z - 1). For a mass basis it divides by molecular
            ' weight and multiplies by 1000, so 2000 J/gmole with a weight of 20 gives 100000.
            Case CapeId("energy")
                getValueSpecialProps = _
                    phase.MolarEnthalpy.getValue("J/gmole") - _
                    UcMOLARGASCONSTANT * phase.temperature.getValue("K") * (phase.Compressibility - 1)
                If Not moleBasis Then
                    'get mass qunatities
                    getValueSpecialProps = (getValueSpecialProps / phase.MolecularWeightValue) * 1000
                End If

            ' Computes H - T*(S + R*(Z - 1)), with the same mass-basis conversion as energy.
            Case CapeId("HelmholtzfreeEnergy")
                getValueSpecialProps = _
                    phase.MolarEnthalpy.getValue("J/gmole") - _
                    phase.temperature.getValue("K") * (phase.MolarEntropy.getValue("J/gmole-K") + _
                    UcMOLARGASCONSTANT * (phase.Compressibility - 1))

                If Not moleBasis Then
                    'get mass quantities 
                    getValueSpecialProps = (getValueSpecialProps / phase.MolecularWeightValue) * 1000
                End If
        End Select

    End Function


    ''' <summary>
    ''' Converts each element in place with HY2CO and returns the same array; for activity,
    ''' moleFraction must cover the bounds of values.
    ''' </summary>
    Friend Function HY2COfull(ByRef qual As PropQualif, _
                               ByRef values As Object, _
                               ByRef moleFraction As Object, _
                               ByRef hyphase As HYcallbacks) As Object

        Dim iAmActivity As Boolean
        iAmActivity = sameId(qual.PropNames, "activity")
        Dim i As Short

        For i = LBound(values) To UBound(values)
            values(i) = HY2CO(values(i), qual, hyphase)
            ' Example: a converted value of 0.8 with a mole fraction of 0.25 becomes 0.2.
            If iAmActivity Then
                'Hysys returns a value that is normalized by Xi
                'The whitness test requires that HYacTi=DPL/RTLnCOacTi.
                values(i) *= moleFraction(i)
            End If
        Next

        HY2COfull = values

    End Function

#End Region

End Class
End Namespace
