' Keeps a lazily built registry of COProperty descriptors that hold a name, argument-group flags,
' unit names, permissions and extra numeric settings. Every public entry point calls
' Module_Initialize first, so the list is filled on first use and reused afterwards.
' FindCOProperty resolves a name against the registry, loadPropQualifCO uses it to attach a
' descriptor to a freshly loaded PropQualif, and ImplementedCOProperties lists registered names
' filtered by group flags.
Imports System.Runtime.InteropServices

Namespace ActiveXtender11
Module COProperties
    ''' <summary>
    ''' Holds descriptors in registration order, which is the order FindCOProperty scans and
    ''' ImplementedCOProperties reports.
    ''' </summary>
    Private m_propertiesList As Collection

    Private isModuleInitialized As Boolean

    ''' <summary>
    ''' Fills the registry only on the first call; any later call returns at once, so the list is
    ''' never rebuilt or duplicated.
    ''' </summary>
    Private Sub Module_Initialize()
        If Not isModuleInitialized Then
            CreatePropertiesList()
            isModuleInitialized = True
        End If
    End Sub

    Private Sub CreatePropertiesList()
        m_propertiesList = New Collection
        Dim aProperty As COProperty
        Dim aproptypes As Short
        Dim aprocateg As Short
        Dim aprostate As Short

        ' Each CreateCOProperty call already appends to the list; aProperty is kept only for
        ' configuring the property just created, and properties with no follow-up calls keep
        ' whatever init gave them.
        aProperty = CreateCOProperty("enthalpy", _
            COProperty.COargGroup.coag_scalarvector, "J/gmole", "J/kg")
        aProperty.initPermissions(True, False)


        aProperty = CreateCOProperty("entropy", _
            COProperty.COargGroup.coag_scalarvector, "J/gmole-K", "J/kg-K")
        aProperty.initPermissions(True, False)

        aProperty = CreateCOProperty("fraction", _
            COProperty.COargGroup.coag_Vector)
        aProperty.initPermissions(True, False)

        aProperty = CreateCOProperty("flow", _
            COProperty.COargGroup.coag_Vector, "gmole/s", "kg/s")
        ' At or above version 3870 flow gets the same permission flags as enthalpy and entropy;
        ' below it both flags are False.
        If hyUtils.GetHyVersion() >= 3870 Then 'hysys 2004
            aProperty.initPermissions(True, False)
        Else
            aProperty.initPermissions(False, False)
        End If
        aProperty.initHYCO("kgmole/s", 1000.0#, 0)

        aProperty = CreateCOProperty("phaseFraction", _
            COProperty.COargGroup.coag_scalar)
        aProperty.initPermissions(True, True)

        aProperty = CreateCOProperty("totalFlow", _
            COProperty.COargGroup.coag_scalar, "gmole/s", "kg/s")
        aProperty.initPermissions(True, False)
        aProperty.initHYCO("kgmole/s", 1000.0#, 0)

        aProperty = CreateCOProperty("temperature", _
            COProperty.COargGroup.coag_scalar, "K")
        aProperty.initPermissions(True, False)

        aProperty = CreateCOProperty("pressure", _
            COProperty.COargGroup.coag_scalar, "Pa")
        aProperty.initPermissions(True, False)
        aProperty.initHYCO("kPa", 1000.0#)

        ' From surfaceTension on, most scalar and scalar-vector properties are registered without
        ' an initPermissions call.
        aProperty = CreateCOProperty("surfaceTension", _
            COProperty.COargGroup.coag_scalar, "N/m")
        aProperty.initHYCO("dyne/cm", 1 / 1000)

        aProperty = CreateCOProperty("compressibility", _
            COProperty.COargGroup.coag_scalar)
        aProperty = CreateCOProperty("compressibilityFactor", _
            COProperty.COargGroup.coag_scalar)
        aProperty = CreateCOProperty("heatCapacity", _
            COProperty.COargGroup.coag_scalarvector, "J/gmole-K", "J/kg-K")
        aProperty = CreateCOProperty("viscosity", _
            COProperty.COargGroup.coag_scalarvector, "Pa-s")
        aProperty = CreateCOProperty("thermalConductivity", _
            COProperty.COargGroup.coag_scalarvector, "W/m-K")
        aProperty = CreateCOProperty("volume", _
            COProperty.COargGroup.coag_scalarvector, "m3/gmole", "kg/m3")
        ' Volume is the only property set up with initHYCOPow, passed 1 and -1.
        aProperty.initHYCOPow(1.0#, -1.0#)

        aProperty = CreateCOProperty("density", _
            COProperty.COargGroup.coag_scalarvector, "gmole/m3", "kg/m3")
        aProperty.initHYCO("kgmole/m3", 1000.0#)

        ' Flags are combined with Or so one property can belong to several groups; aprocateg is
        ' used for the dew point pair, aproptypes for the critical and petroleum scalars, and
        ' aprostate for the six distillation curves.
        aprocateg = COProperty.COargGroup.coag_constProp Or COProperty.COargGroup.coag_scalar
        aproptypes = COProperty.COargGroup.coag_constProp Or COProperty.COargGroup.coag_petroProp Or COProperty.COargGroup.coag_scalar
        aprostate = COProperty.COargGroup.coag_constProp Or COProperty.COargGroup.coag_petroProp Or COProperty.COargGroup.coag_Vector
        aProperty = CreateCOProperty("dewPointTemperature", _
            aprocateg, "K")

        aProperty = CreateCOProperty("dewPointPressure", _
            aprocateg, "Pa")

        aProperty = CreateCOProperty("CriticalTemperature", _
            aproptypes, "K")
        aProperty.SetPetroProp("Critical Temperature")
        aProperty = CreateCOProperty("CriticalPressure", _
            aproptypes, "Pa")
        aProperty.SetPetroProp("Critical Pressure")
        aProperty.initHYCO("kPa", 1000.0#)
        aProperty = CreateCOProperty("CriticalVolume", _
            aproptypes, "m3/gmole")
        aProperty.SetPetroProp("Critical Volume")
        aProperty.initHYCO("m3/kgmole", 0.001)
        aProperty = CreateCOProperty("Acentricity", _
            aproptypes)
        aProperty.SetPetroProp("Acentricity")
        ' MolecularWeight is tagged with a petroleum property name but registered with
        ' coag_scalarvector alone, so it carries neither the coag_constProp nor the coag_petroProp
        ' flag.
        aProperty = CreateCOProperty("MolecularWeight", _
            COProperty.COargGroup.coag_scalarvector)
        aProperty.SetPetroProp("Molecular Weight")
        aProperty = CreateCOProperty("LiquidDensity", _
            aproptypes, "gmole/m3", "kg/m3")
        aProperty.SetPetroProp("Standard Liquid Density")
        aProperty.initHYCO("kgmole/m3", 1000.0#)
        aProperty = CreateCOProperty("NormalBoilingPoint", _
            aproptypes, "K")
        aProperty.SetPetroProp("Boiling Temperature")
        aProperty = CreateCOProperty("SPGR", _
            aproptypes, "gmole/m3", "kg/m3")
        aProperty.SetPetroProp("SPGR")
        aProperty.initHYCO("kgmole/m3", 1000.0#)


        ' All six curve properties share the same SetPetroProp argument and differ only in name
        ' and unit; CutPointCurve is the one without a unit.
        aProperty = CreateCOProperty("CutPointCurve", _
            aprostate)
        aProperty.SetPetroProp("bptableutility")
        aProperty = CreateCOProperty("D86Curve", _
            aprostate, "K")
        aProperty.SetPetroProp("bptableutility")
        aProperty = CreateCOProperty("D86CorrectedCurve", _
            aprostate, "K")
        aProperty.SetPetroProp("bptableutility")
        aProperty = CreateCOProperty("TBPCurve", _
            aprostate, "K")
        aProperty.SetPetroProp("bptableutility")
        aProperty = CreateCOProperty("D1160VacCurve", _
            aprostate, "K")
        aProperty.SetPetroProp("bptableutility")
        aProperty = CreateCOProperty("D1160AtmCurve", _
            aprostate, "K")
        aProperty.SetPetroProp("bptableutility")

        ' These eight thermodynamic properties are registered only when isHYSYS3 returns True;
        ' otherwise FindCOProperty returns Nothing for their names and they appear in no filtered
        ' list.
        If hyUtils.isHYSYS3() Then
            aProperty = CreateCOProperty("fugacityCoefficient", _
                COProperty.COargGroup.coag_COMThermo Or COProperty.COargGroup.coag_Vector)
            aProperty.initHYCOexp(1)
            aProperty = CreateCOProperty("LogFugacity", _
                COProperty.COargGroup.coag_COMThermo Or COProperty.COargGroup.coag_Vector, "Pa")
            ' Fugacity uses factor 1000, while LogFugacity passes factor 1 and ln(1000) ≈ 6.9078
            ' as the third argument, matching on a log scale because ln(1000·f) = ln f + ln 1000.
            aProperty.initHYCO("", 1, Math.Log(1000))
            aProperty = CreateCOProperty("fugacity", _
                COProperty.COargGroup.coag_COMThermo Or COProperty.COargGroup.coag_Vector, "Pa")
            aProperty.initHYCOexp(1)
            aProperty.initHYCO("", 1000)
            aProperty = CreateCOProperty("logFugacityCoefficient", _
                COProperty.COargGroup.coag_COMThermo Or COProperty.COargGroup.coag_Vector)
            aProperty = CreateCOProperty("activityCoefficient", _
                COProperty.COargGroup.coag_COMThermo Or COProperty.COargGroup.coag_Vector)
            aProperty.initHYCOexp(1)
            aProperty = CreateCOProperty("activity", _
                COProperty.COargGroup.coag_COMThermo Or COProperty.COargGroup.coag_Vector)
            aProperty.initHYCOexp(1)
            aProperty = CreateCOProperty("kvalue", _
                COProperty.COargGroup.coag_COMThermo Or COProperty.COargGroup.coag_Vector)
            aProperty.initHYCOexp(1)
            aProperty = CreateCOProperty("logKvalue", _
                COProperty.COargGroup.coag_COMThermo Or COProperty.COargGroup.coag_Vector)
        End If
    End Sub

    ''' <summary>
    ''' Builds the qualifier in two steps: COIdentifiers.loadPropQualif fills p from the raw
    ''' arguments, passing isSetting through ByRef, then the descriptor is looked up by the string
    ''' form of the property argument; an unknown name leaves COproperty_Renamed as Nothing.
    ''' </summary>
    Public Function loadPropQualifCO(ByVal property_Renamed As Object, _
                ByVal phase As Object, ByVal calcType As Object, _
                ByVal basis As Object, _
                Optional ByVal compIds As Object = Nothing, _
                Optional ByRef isSetting As Boolean = False) As _
                PropQualif
        Module_Initialize()
        Dim p As PropQualif
        COIdentifiers.loadPropQualif(p, property_Renamed, phase, calcType, basis, compIds, _
            isSetting)
        p.COproperty_Renamed = FindCOProperty(CStr(property_Renamed))
        Return p
    End Function

    ''' <summary>
    ''' Initialises the descriptor with the given name, flags and optional units (Nothing when
    ''' omitted), appends it to the registry and returns it so the caller can add permissions or
    ''' settings.
    ''' </summary>
    Private Function CreateCOProperty(ByRef aname As String, ByRef aargGroup As Short, _
                    Optional ByRef aCOMoleUnit As Object = Nothing, _
                    Optional ByRef aCOMassUnit As Object = Nothing) As COProperty
        Dim aProperty As New COProperty
        aProperty.init(aname, aargGroup, aCOMoleUnit, aCOMassUnit)
        m_propertiesList.Add(aProperty)
        Return aProperty
    End Function

    ''' <summary>
    ''' Scans linearly and returns the first descriptor whose name COIdentifiers.sameId accepts, so
    ''' matching rules are those of sameId; no match returns Nothing.
    ''' </summary>
    Public Function FindCOProperty(ByVal propName As String) As COProperty
        Module_Initialize()
        Dim aProp As COProperty
        For Each aProp In m_propertiesList
            If COIdentifiers.sameId(aProp.name, propName) Then
                Return aProp
            End If
        Next aProp
        Return Nothing
    End Function

    ''' <summary>
    ''' Sizes the array for every registered property, fills it with the names that pass the filter
    ''' and then trims it to the number written; the result is a String array returned as Object.
    ''' </summary>
    Public ReadOnly Property ImplementedCOProperties(ByVal filterGroup As COProperty.COargGroup, Optional ByVal reverse As Boolean = False) As Object
        Get
            Module_Initialize()
            Dim propNames() As String
            ReDim propNames(m_propertiesList.Count - 1)
            Dim j As Integer = 0
            Dim aCOprop As COProperty
            For Each aCOprop In m_propertiesList
                ' With reverse False a name is kept when belongsTo is True; with reverse True it
                ' is kept when belongsTo is False, giving the complement of the group.
                If aCOprop.belongsTo(filterGroup) <> reverse Then
                    propNames(j) = aCOprop.name
                    j = j + 1
                End If
            Next aCOprop
            ' With 40 registered and 6 matching, j is 6 and the array is cut to indexes 0 to 5;
            ' with none matching, the bound -1 gives an empty array.
            ReDim Preserve propNames(j - 1)
            Return propNames
        End Get
    End Property

End Module
End Namespace
