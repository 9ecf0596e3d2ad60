Namespace ActiveXtender11
Friend Module COIdentifiers
    Public Enum COVersions
        COV90 = 90
        COV93 = 93
        COV100 = 100
        COV110 = 110
    End Enum

    'NOTE!
    'As of version 1.1, all identifiers appearing in CAPE-OPEN interfaces are represented as Strings.

    '-----CONSTANTS------------------------------------------------------------
    'Special values for CAPE-OPEN types that are not handled as strings
    '(e.g., integers or enumeration constants) that would otherwise have a value of zero, and
    'are used to indicate that a value is not initialised.

    Public Const CAPE_BAD_INT As Short = -1
    ''' <summary>
    ''' Negative Short codes that paramCAPEType returns in place of CapeParamType members and that
    ''' paramTypeName names.
    ''' </summary>
    Public Const CAPE_BAD_EMPTY As Short = -2
    Public Const CAPE_BAD_NULL As Short = -3
    Public Const CAPE_BAD_OBJECT As Short = -4
    Public Const CAPE_BAD_UNKNOWN As Short = -100

    'CAPE-OPEN parameter types
    Public Const CAPE_ARRAY_STR As String = "Array"
    Public Const CAPE_BOOLEAN_STR As String = "Boolean"
    Public Const CAPE_INT_STR As String = "Integer"
    Public Const CAPE_OPTION_STR As String = "Option"
    Public Const CAPE_REAL_STR As String = "Real"

    'CAPE-OPEN port types
    Public Const INLET_STR As String = "Inlet"
    Public Const OUTLET_STR As String = "Outlet"
    Public Const INLET_OUTLET_STR As String = "Inlet/Outlet"

    'Physical property & attribute names (see CO thermo docs for details)
    Public Const CpMOLECULARWEIGHT As String = "molecularWeight"                                 'C: kg/kgmole; SI
    Public Const CpCASNO As String = "CASNO"                                                     'no units -- string
    Public Const CpCASREGISTRYNUMBER As String = "casRegistryNumber"                             'no units -- string
    Public Const CpIUPACNAME As String = "iupacName"                                             'no units -- string
    Public Const CpSTRUCTUREFORMULA As String = "structureFormula"                               'no units -- string
    Public Const CpCHEMICALFORMULA As String = "chemicalFormula"                                 'no units -- string
    Public Const CpSMILESFORMULA As String = "SMILESformula"                                     'no units -- string
    Public Const CpNORMALBOILINGPOINT As String = "normalBoilingPoint"                           'C:K; SI
    Public Const CpNORMALFREEZINGPOINT As String = "normalFreezingPoint"                         'C:K; SI
    Public Const CpSTANDARDFORMATIONENTHALPYGAS As String = "standardFormationEnthalpyGas"       'C: J/gmole-K; H: Btu/lbmole-R
    Public Const CpSTANDARDENTROPYGAS As String = "standardEntropyGas"                           'C: J/gmole-K; H: Btu/lbmole-R
    Public Const CpCRITICALTEMPERATURE As String = "criticalTemperature"                         'C:K; SI
    Public Const CpCRITICALPRESSURE As String = "criticalPressure"                               'C: Pa; H: psia
    Public Const CpCRITICALVOLUME As String = "criticalVolume"                                   'C: m3/gmole; H: ft3/lbmole
    Public Const CpCRITICALDENSITY As String = "criticalDensity"                                 'C: gmole/m3; H: lbmole/ft3
    Public Const CpCRITICALCOMPRESSIBILITYFACTOR As String = "CriticalCompressibilityFactor"     'no units -- real num
    Public Const CpACENTRICFACTOR As String = "acentricFactor"                                   'no units -- real num
    Public Const CpLIQUIDDENSITYAT25C As String = "liquidDensityAt25C"                           'C: kgmole/m3; H: lbmole/ft3
    Public Const CpLIQUIDVOLUMEAT25C As String = "liquidVolumeAt25C"                             'C: m3/gmole; H: ft3/lbmole
    Public Const CpDIPOLEMOMENT As String = "DipoleMoment"                                       'C: Debye; H: Debye
    Public Const CpGYRATIONRADIUS As String = "GyrationRadius"                                   'C: m; H: m

    'Standard unit values
    Public Const UcMOLARGASCONSTANT As Double = 8.314472      'J/gmole-K

    'User-defined unit abbreviations (CAPE-OPEN temporary naming standard)
    Public Const COuTEMPERATURE As String = "K"
    Public Const PpTEMPERATURE As String = "temperature"
    Public Const COuPRESSURE As String = "Pa"
    Public Const COuFUGACITY As String = "Pa"
    Public Const HYuPRESSURE As String = "kPa"
    Public Const PpPRESSURE As String = "pressure"
    Public Const PpFUGACITY As String = "fugacity"
    Public Const PpLOGFUGACITY As String = "LogFugacity"
    Public Const COuLOGFUGACITY As String = "Pa"

    'Standard props
    Public Const PpENTHALPY As String = "enthalpy"
    Public Const PpENTROPY As String = "entropy"
    Public Const PpVOLUME As String = "volume"
    Public Const PpENERGY As String = "energy"
    Public Const PpFREEENERGY As String = "freeEnergy"

    'Specific props
    Public Const PpGIBBSFREEENERGY As String = "GibbsFreeEnergy"
    Public Const PpHELMHOLTZFREEENERGY As String = "HelmholtzfreeEnergy"

    'User-defined unit abbreviations for props
    Public Const COuVOLUME_ML As String = "m3/gmole"
    Public Const HYuVOLUME_ML As String = "m3/kgmole"
    Public Const COuVOLUME_MS As String = "m3/kg"

    'Physical props
    Public Const PpDENSITY As String = "density"
    Public Const COuDENSITY_ML As String = "gmole/m3"
    Public Const HYuDENSITY_ML As String = "kgmole/m3"
    Public Const COuDENSITY_MS As String = "kg/m3"
    Public Const COuENTHALPY_ML As String = "J/gmole"
    Public Const COuENTHALPY_MS As String = "J/kg"
    Public Const PpDEWPOINTPRESSURE As String = "dewPointPressure"
    Public Const PpDEWPOINTTEMPERATURE As String = "dewPointTemperature"
    Public Const COuENTROPY_ML As String = "J/gmole-K"
    Public Const COuENTROPY_MS As String = "J/kg-K"
    Public Const COuHEATCAPACITY_ML As String = "J/gmole-K"
    Public Const COuHEATCAPACITY_MS As String = "J/kg-K"
    Public Const PpHEATCAPACITY As String = "heatCapacity"
    Public Const PpHEATCAPACITYCV As String = "heatCapacityCV"
    Public Const COuENERGY_ML As String = "J/gmole"
    Public Const COuENERGY_MS As String = "J/kg"
    Public Const PpMASS As String = "mass"
    Public Const PpMOLES As String = "moles"
    Public Const PpMOLFRACTION As String = "molFraction"
    Public Const PpFLOW As String = "flow"
    Public Const PpFRACTION As String = "fraction"
    Public Const PpTOTALFLOW As String = "totalFlow"
    Public Const PpPHASEFRACTION As String = "phaseFraction"
    Public Const COuFLOW_ML As String = "gmole/s"
    Public Const COuPATCHFLOW_ML As String = "kgmole/s"
    Public Const COuFLOW_MS As String = "kg/s"
    Public Const COuSURFACETENSION As String = "N/m"
    Public Const HYuSURFACETENSION As String = "dyne/cm"
    Public Const PpSURFACETENSION As String = "surfaceTension"
    Public Const PpCOMPRESSIBILITYCOEFFICIENT = "compressibility"
    Public Const PpCOMPRESSIBILITYFACTOR = "compressibilityFactor"

    'Transport props
    Public Const COuVISCOSITY As String = "Pa-s"
    Public Const PpVISCOSITY As String = "viscosity"
    Public Const COuTHERMALCONDUCTIVITY As String = "W/m-K"
    Public Const PpTHERMALCONDUCTIVITY As String = "thermalConductivity"
    Public Const COuVAPORPRESSURE As String = "Pa"
    Public Const PpVAPORPRESSURE As String = "vaporPressure"

    'Pseudo-constants:  fugacity coefficients, activities, etc.
    Public Const COuFUGACITYCOEFFICIENT = Nothing
    Public Const COuLOGFUGACITYCOEFFICIENT = Nothing
    Public Const COuACTIVITYCOEFFICIENT = Nothing
    Public Const COuACTIVITY = Nothing

    'Standard props
    Public Const PpFUGACITYCOEFFICIENT As String = "fugacityCoefficient"
    Public Const PpACTIVITYCOEFFICIENT As String = "activityCoefficient"
    Public Const PpACTIVITY As String = "activity"
    Public Const PpLOGFUGACITYCOEFFICIENT As String = "logFugacityCoefficient"

    'Partial derivatives
    Public Const COuDERIVATIVE_INFIX As String = ".D"  'e.g. string of form "prop[.D]partialWRTvar", with prop[] units divided by partialWRTvar[] units.
    Private Const CO_DER As String = ".D"

    'Derivatives of some standard physical props and pseudo-constants
    Public Const COuENTHALPYDTEMPERATURE_ML As String = "J/gmole-K"
    Public Const COuENTHALPYDTEMPERATURE_MS As String = "J/kg-K"
    Public Const PpENTHALPYDTEMPERATURE As String = "enthalpy.Dtemperature"
    Public Const PpHEATCAPACITYDTEMPERATURE As String = "heatCapacity.Dtemperature"
    Public Const PpFUGACITYCOEFFICIENTDTEMPERATURE As String = "fugacityCoefficient.Dtemperature"
    Public Const PpVOLUMEDTEMPERATURE As String = "volume.Dtemperature"
    Public Const PpENTROPYDTEMPERATURE As String = "entropy.Dtemperature"
    Public Const PpDENSITYDTEMPERATURE As String = "density.Dtemperature"
    Public Const PpGIBBSFREEENERGYDTEMPERATURE As String = "GibbsFreeEnergy.Dtemperature"
    Public Const PpENTHALPYDPRESSURE As String = "enthalpy.Dpressure"
    Public Const PpFUGACITYCOEFFICIENTDPRESSURE As String = "fugacityCoefficient.Dpressure"
    Public Const PpVOLUMEDPRESSURE As String = "volume.Dpressure"
    Public Const PpENTROPYDPRESSURE As String = "entropy.Dpressure"
    Public Const PpDENSITYDPRESSURE As String = "density.Dpressure"
    Public Const PpHEATCAPACITYDPRESSURE As String = "heatCapacity.Dpressure"

    'Excess props
    Public Const PpEXCESSENTHALPY As String = "excessEnthalpy"
    Public Const PpEXCESSENTROPY As String = "excessEntropy"
    ''' <summary>
    ''' Same string as PpEXCESSENERGY, so the two names are one identifier in every comparison.
    ''' </summary>
    Public Const PpEXCESSGIBBSFREEENERGY As String = "excessEnergy"
    Public Const PpEXCESSHELMHOLTZFREEENERGY As String = "excessFreeEnergy"
    Public Const PpEXCESSENERGY As String = "excessEnergy"
    Public Const PpEXCESSVOLUME As String = "excessVolume"

    'Diffusion props
    Public Const PpSELFDIFFUSIONCOEFFICIENT As String = "selfDiffusionCoefficient"

    'K-values
    Public Const COuKVALUES = Nothing
    Public Const COuLOGKVALUES = Nothing

    'Standard props
    Public Const PpKVALUES As String = "kvalue"
    Public Const PpLOGKVALUES As String = "logKvalue"


    'Calculation types (CAPE-OPEN temporary naming standard)
    Public Const ctPURE As String = "Pure"
    Public Const ctMIXTURE As String = "Mixture"

    'CAPE-OPEN basis values
    Public Const bsMOLE As String = "mole"
    Public Const bsMASS As String = "mass"

    'CAPE-OPEN phase abbreviations
    Public Const phVAPOR As String = "Vapor"
    Public Const phLIQUID As String = "Liquid"
    Public Const phSOLID As String = "Solid"
    Public Const phVAPORLIQUID As String = "VaporLiquid"
    Public Const phLIQUIDLIQUID As String = "LiquidLiquid"
    Public Const phOVERALL As String = "Overall"
    Public Const phLIQUID1 As String = "Liquid1"
    Public Const phLIQUID2 As String = "Liquid2"

    'CAPE-OPEN flash abbreviations
    Public Const FlTP As String = "TP"
    Public Const FlTVF As String = "TVF"
    Public Const FlPVF As String = "PVF"
    Public Const FlPH As String = "PH"
    Public Const FlTH As String = "TH"
    Public Const FlHVF As String = "HVF"
    Public Const FlPS As String = "PS"
    Public Const FlTS As String = "TS"

    'CAPE-OPEN Petroleum fraction curve names
    Public Const PfWATSONK As String = "WatsonK"
    Public Const PfTRUEVAPORPRESSURE As String = "TrueVaporPressure"
    Public Const PfREIDVAPORPRESSURE As String = "ReidVaporPressure"
    Public Const PfFLASHPOINT As String = "FlashPoint"
    Public Const PfPOURPOINT As String = "PourPoint"
    Public Const PfCLOUDPOINT As String = "CloudPoint"
    Public Const PfFREEZEPOINT As String = "FreezePoint"
    Public Const PfANILINEPOINT As String = "AnilinePoint"
    Public Const PfVISCOSITYAT100F As String = "ViscosityAt100F"
    Public Const PfVISCOSITYAT210F As String = "ViscosityAt210F"
    Public Const PfREFRACTIVEINDEX As String = "RefractiveIndex"
    Public Const PfNORMALPARAFINSINDEX As String = "NormalParafinsIndex"
    Public Const PfCETANEINDEX As String = "CetaneIndex"
    Public Const PfRON As String = "RON"
    Public Const PfMON As String = "MON"
    Public Const PfPARAFFINS As String = "Paraffins"
    Public Const PfOLEFINS As String = "Olefins"
    Public Const PfISOPARAFINS As String = "IsoParafins"
    Public Const PfNAPTHENES As String = "Napthenes"
    Public Const PfAROMATICS As String = "Aromatics"
    Public Const PfMERCAPTANSULPHUR As String = "MercaptanSulphur"
    Public Const PfSULPHUR As String = "Sulphur"
    Public Const PfNICKEL As String = "Nickel"
    Public Const PfNITROGEN As String = "Nitrogen"
    Public Const PfVANADIUM As String = "Vanadium"
    Public Const PfCONRADSONCARBON As String = "ConradsonCarbon"
    Public Const PfASPHALTENES As String = "Asphaltenes"
    Public Const PfCUTPOINTCURVE As String = "CutPointCurve"
    Public Const PfD86CURVE As String = "D86Curve"
    Public Const PfD86CORRECTEDCURVE As String = "D86CorrectedCurve"
    Public Const PfTBPCURVE As String = "TBPCurve"
    Public Const PfD1160VACCURVE As String = "D1160VacCurve"
    Public Const PfD1160ATMCURVE As String = "D1160AtmCurve"
    Public Const PfCRITICALTEMPERATURECURVE As String = "CriticalTemperatureCurve"
    Public Const PfCRITICALPRESSURECURVE As String = "CriticalPressureCurve"
    Public Const PfACENTRICFACTORCURVE As String = "AcentricFactorCurve"
    Public Const PfMOLEWEIGHTCURVE As String = "MoleWeightCurve"
    Public Const PfSPGRCURVE As String = "SPGRCurve"
    Public Const PfMASSDENSITYCURVE As String = "MassDensityCurve"
    Public Const PfPARAFFINSCURVE As String = "ParaffinsCurve"
    Public Const PfOLEFINSCURVE As String = "OlefinsCurve"
    Public Const PfISOPARAFINSCURVE As String = "IsoParafinsCurve"
    Public Const PfNAPTHENESCURVE As String = "NapthenesCurve"
    Public Const PfAROMATICSCURVE As String = "AromaticsCurve"
    Public Const PfSULPHURCURVE As String = "SulphurCurve"
    Public Const PfCRITICALTEMPERATURE As String = "CriticalTemperature"
    Public Const PfCRITICALPRESSURE As String = "CriticalPressure"
    Public Const PfCRITICALVOLUME As String = "CriticalVolume"
    Public Const PfACENTRICITY As String = "Acentricity"
    Public Const PfMOLECULARWEIGHT As String = "MolecularWeight"
    Public Const PfLIQUIDDENSITY As String = "LiquidDensity"
    Public Const PfNORMALBOILINGPOINT As String = "NormalBoilingPoint"
    Public Const PfSPGR As String = "SPGR"

    'Petroleum names
    Public Const HyTPButil As String = "bptableutility"

    'Petroleum name abbreviations
    Public Const PaStateOfAggregation As String = "StateOfAggregation"
    Public Const PaKeyCompoundId As String = "KeyCompoundId"
    Public Const PaExcludedCompoundId As String = "ExcludedCompoundId"
    Public Const PaDensityDescription As String = "DensityDescription"
    Public Const PaUserDescription As String = "UserDescription"
    Public Const PaTypeOfSolid As String = "TypeOfSolid"

    'CAPE-OPEN petroleum name values or descriptions not covered in COThermoDefs.?lb
    Public Const StUnspecified As String = "Unspecified"
    Public Const StNormal As String = "Normal"
    Public Const StRetrograde As String = "Retrograde"

    'Miscellaneous
    Public Const CAPE_UNKNOWNPHASESTATUS As Short = 0
    Public Const CAPE_ATEQUILIBRIUM As Short = 1
    Public Const CAPE_ESTIMATES As Short = 2

    '------FIELDS-------
    Private m_2PhasePropList As Object
    ''' <summary>
    ''' Parallel arrays set by setSupportedPhases, holding phase labels and their states of
    ''' aggregation at matching indices.
    ''' </summary>
    Private m_supPhases As Object
    Private m_supPhasesAgg As Object

    '-----STATE FUNCTIONS-----------------------------------------------------------

    'Converts a CAPE-OPEN identifier string (name or name abbreviation) to the basic canonical form used internally.
    Public Function CapeId(ByRef str_Renamed As Object) As String
        ' Nothing passes through as Nothing; any other value is uppercased, so identifiers that
        ' differ only in case map to the same key.
        If str_Renamed Is Nothing Then
            CapeId = Nothing
        Else
            CapeId = UCase(str_Renamed)
        End If
        'Converts an id into an internal canonic representation not case or type sensitive.
        'The result must be used for comparison or as an array/hash_map key
    End Function

    'Converts to internal canonical form and compares two CAPE-OPEN identifiers
    Public Function sameId(ByRef str1 As Object, ByRef str2 As Object) As Boolean
        ' Equality ignores case; for example, "vapor" and "Vapor" are the same id.
        sameId = CapeId(CStr(str1)) = CapeId(str2)
    End Function


    'Checks if the passed string represents a supported CAPE-OPEN phase name name abbreviation.
    Public Function isCapePhase(ByRef phase As String) As Boolean
        'actually, only phase ids are checked here. In future releases a check of
        ' the real name list will be done instead
        isCapePhase = True
        Select Case CapeId(phase)
            Case CapeId(phVAPOR)
            Case CapeId(phLIQUID)
            Case CapeId(phSOLID)
            Case CapeId(phVAPORLIQUID)
            Case CapeId(phLIQUIDLIQUID)
            Case CapeId(phOVERALL)
            Case CapeId(phLIQUID1)
            Case CapeId(phLIQUID2)
            Case Else
                isCapePhase = False
        End Select
        Exit Function
    End Function

    'Checks if the passed string represents a supported CAPE-OPEN calculation type name.
    Public Function isCapeCalcType(ByRef ctype_Renamed As String) As Boolean
        isCapeCalcType = True
        Select Case CapeId(ctype_Renamed)
            ' An empty calculation type is accepted alongside Mixture.
            Case CapeId(ctMIXTURE), ""
            Case CapeId(ctPURE)
            Case Else
                isCapeCalcType = False
        End Select
        Exit Function
    End Function

    'Checks if the passed string represents a supported CAPE-OPEN basis value.
    Public Function isCapeBasis(ByRef basis As String) As Boolean
        isCapeBasis = True
        Select Case CapeId(basis)
            ' An empty basis is accepted, matching getBasis, which yields no basis for properties
            ' outside acceptsMoleBasis.
            Case ""
            Case CapeId(bsMOLE), CapeId(bsMASS)
            Case Else
                isCapeBasis = False
        End Select
        Exit Function
    End Function


    '---------- Physical property predicates -------------------------------------------------------

    'Checks if the passed string represents a physical property specifiable for a pure substance.
    Public Function maybePure(ByRef propName As String) As Boolean
        maybePure = False 'default if no match found
        ' Temperature and pressure match a case with no body and so stay False, as do flows and
        ' fractions. Every other property counts as specifiable for a pure substance.
        Select Case CapeId(propName)
            Case CapeId(PpTEMPERATURE)
            Case CapeId(PpPRESSURE)
            Case Else
                maybePure = Not measuresFractionsOrFlows(propName)
        End Select
        Exit Function
    End Function


    'Checks if the passed string represents a physical property which could be constant but could also be calculated or set -- i.e. the property is not compulsorily constant
    Public Function mayBeCalculated(ByRef nonConstProp As String) As Boolean
        ' Gives the same result as maybePure for every name.
        mayBeCalculated = Not measuresFractionsOrFlows(nonConstProp) And Not sameId(nonConstProp, PpTEMPERATURE) And Not sameId(nonConstProp, PpPRESSURE)
    End Function

    'Checks whether a (physical or calculated) property is associated to phases (to compositions) or not
    Public Function measuresFractionsOrFlows(ByRef propName As String) As Boolean
        measuresFractionsOrFlows = True
        Select Case CapeId(propName)
            Case CapeId(PpFLOW), CapeId(PpTOTALFLOW), CapeId(PpPHASEFRACTION), CapeId(PpFRACTION)
            Case Else
                measuresFractionsOrFlows = False
        End Select
        Exit Function
    End Function

    'Checks if a property has a quantitative unit with a mass in the numerator
    ' (to be replaced by a real info from PME)
    Public Function hasMassInNumerator(ByRef propName As String) As Boolean
        hasMassInNumerator = True
        ' Density plus the four flow and fraction properties report a mass in the numerator.
        Select Case CapeId(propName)
            Case CapeId(PpDENSITY)
            Case Else
                hasMassInNumerator = measuresFractionsOrFlows(propName)
        End Select
        Exit Function
    End Function

    '  Checks if a property accepts a mixture ?
    Public Function acceptsMixture(ByRef nonConstProp As String) As Boolean
        If measuresFractionsOrFlows(nonConstProp) Then
            acceptsMixture = False
        Else
            acceptsMixture = True
        End If

        Exit Function
    End Function

    'Checks if a property has a quantitative unit with a mass in the denominator
    ' (to be replaced by a real info from PME)
    'N.B.: a CO bug here : volume should have a mass in the denominator.
    Public Function hasMassInDenominator(ByRef propName As String) As Boolean
        hasMassInDenominator = True
        Select Case CapeId(propName)
            ' Volume, enthalpy, entropy and heat capacity report a mass in the denominator, as
            ' does anything rooted in enthalpy, such as "enthalpy.Dtemperature".
            Case CapeId(PpVOLUME), CapeId(PpENTHALPY), CapeId(PpENTROPY), CapeId(PpHEATCAPACITY)
            Case Else
                hasMassInDenominator = hasAsRootProperty(propName, PpENTHALPY)
        End Select
        Exit Function
    End Function


    '--------- Derivative property predicates ---------------------------------------------------

    'Checks if a string represents a well-formed CAPE-OPEN derivative.
    Public Function isDerivative(ByRef prop As String) As Boolean
        Dim wrtPos As Integer
        Dim PropName As String

        wrtPos = 1
        PropName = CapeId(prop)

        ' CO_DER is already uppercase, so testing it against the uppercased name ignores case. A
        ' name counts only if it also matches one of the four known derivative kinds:
        ' "volume.Dtemperature" passes, "volume.Dfoo" does not.
        If (InStr(wrtPos, PropName, CO_DER) >= 1) Then
            If isTderivative(prop) Then
                isDerivative = True
            ElseIf isPderivative(prop) Then
                isDerivative = True
            ElseIf isMolesDerivative(prop) Then
                isDerivative = True
            ElseIf isFractionDerivative(prop) Then
                isDerivative = True
            Else
                isDerivative = False
            End If
        Else
            isDerivative = False
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Builds base &amp; ".D" &amp; variable; for example, "enthalpy" and "temperature" give
    ''' "enthalpy.Dtemperature". The parsers search for CO_DER, so the two constants must stay
    ''' equal.
    ''' </summary>
    Public Function createDerivative(ByRef baseProp As String, ByRef derivProp As String) As String
        'a derivative prop name is : basePropName.Dpropname or
        'basePropName.DmolFraction1
        createDerivative = baseProp & COuDERIVATIVE_INFIX & derivProp
    End Function

    'Checks if a string represents a well-formed  CAPE-OPEN mole-wrt derivative.
    Public Function isMolesDerivative(ByRef prop As String) As Boolean
        Dim wrtPos As Integer
        Dim PropName As String

        wrtPos = 1
        PropName = CapeId(prop)

        ' This is a substring test anywhere in the name, so the text before or after ".Dmoles" is
        ' not checked.
        isMolesDerivative = (InStr(wrtPos, PropName, CapeId(".Dmoles")) >= 1)

        Exit Function
    End Function


    'Checks if a string represents a well-formed CAPE-OPEN mole fraction-wrt derivative.
    Public Function isFractionDerivative(ByRef prop As String) As Boolean
        Dim wrtPos As Integer
        Dim PropName As String

        wrtPos = 1
        PropName = CapeId(prop)

        isFractionDerivative = (InStr(wrtPos, PropName, CapeId(".DmolFraction")) >= 1)


        Exit Function
    End Function


    'Checks if a string represents a temperature derivative.
    Public Function isTderivative(ByRef prop As String) As Boolean
        Dim wrtPos As Integer
        Dim PropName As String

        wrtPos = 1
        PropName = CapeId(prop)

        isTderivative = (InStr(wrtPos, PropName, CapeId(".Dtemperature")) >= 1)

        Exit Function
    End Function


    'Checks if a string represents a pressure derivative.
    Public Function isPderivative(ByRef prop As String) As Boolean
        Dim wrtPos As Integer
        Dim PropName As String

        wrtPos = 1
        PropName = CapeId(prop)

        isPderivative = (InStr(wrtPos, PropName, CapeId(".Dpressure")) >= 1)

        Exit Function
    End Function


    'Extracts the root name from a CAPE-OPEN property identifier, which could be a simple property name or a derivative.
    Public Function getRootProperty(ByRef prop As Object) As String
        Dim wrtPos As Integer

        ' The position is found in the uppercased copy but used to cut the original, which keeps
        ' its case. For example, "enthalpy.Dtemperature" gives 9 and returns "enthalpy". Because
        ' the search ignores case, a lowercase ".d" also counts as the split point.
        wrtPos = InStr(1, CapeId(prop), CO_DER)
        If wrtPos = 0 Then
            getRootProperty = prop
        Else
            getRootProperty = Left(prop, wrtPos - 1)
        End If
        Exit Function
    End Function

    Public Function hasAsRootProperty(ByRef propToTest As Object, ByRef basicProp As String) As Boolean
        hasAsRootProperty = sameId(getRootProperty(propToTest), basicProp)
    End Function

    Public Function acceptsOnlyOverall(ByRef nonConstProp As String) As Boolean
        acceptsOnlyOverall = True
        ' Compared with the raw constants, not their CapeId forms, so a match relies on
        ' Utils.CaseId producing these exact spellings.
        Select Case Utils.CaseId(nonConstProp)
            Case PpTEMPERATURE, PpPRESSURE, PpTOTALFLOW
            Case Else
                acceptsOnlyOverall = False
        End Select

        Exit Function
    End Function

    ''' <summary>
    ''' Overall is accepted for the overall-only properties and for every property that accepts a
    ''' mole basis.
    ''' </summary>
    Public Function acceptsOverall(ByRef nonConstProp As String) As Boolean
        If acceptsOnlyOverall(nonConstProp) Then
            acceptsOverall = True
        Else
            acceptsOverall = acceptsMoleBasis(nonConstProp)

        End If
        Exit Function
    End Function

    'Checks if a property allows Moles or mole fractions
    Public Function acceptsMoleBasis(ByRef nonConstProp As String) As Boolean
        Dim rootProp As String
        Dim normProp As String

        ' The root is tested, so a derivative inherits the answer of its base; for example,
        ' "enthalpy.Dtemperature" accepts a mole basis just as "enthalpy" does.
        rootProp = getRootProperty(nonConstProp)
        acceptsMoleBasis = True
        normProp = CapeId(rootProp)
        Select Case normProp
            Case CapeId(PpDENSITY), CapeId(PpENTHALPY), CapeId(PpENTROPY), CapeId(PpEXCESSENTHALPY), CapeId(PpEXCESSENTROPY), CapeId(PpEXCESSGIBBSFREEENERGY), _
                 CapeId(PpEXCESSHELMHOLTZFREEENERGY), CapeId(PpEXCESSENERGY), CapeId(PpEXCESSVOLUME), _
                 CapeId(PpFLOW), CapeId(PpFRACTION), _
                 CapeId(PpGIBBSFREEENERGY), _
                 CapeId(PpHEATCAPACITY), CapeId(PpHEATCAPACITYCV), CapeId(PpHELMHOLTZFREEENERGY), _
                 CapeId(PpPHASEFRACTION), _
                 CapeId(PpTOTALFLOW), _
                 CapeId(PpVOLUME)
            Case Else
                acceptsMoleBasis = False
        End Select

        Exit Function
    End Function


    Public Function getBasis(ByRef nonConstProp As String) As String
        ' Only a mole basis or no basis is ever produced here; a mass basis is never chosen.
        Return CStr(IIf(acceptsMoleBasis(nonConstProp), bsMOLE, Nothing))
    End Function

    Public Function getValidPhase(ByRef nonConstProp As String) As String
        ' Order matters: two-phase list membership wins over overall-only. Everything else is read
        ' in the phase labelled for the Liquid aggregation state, which needs setSupportedPhases
        ' to have been called first.
        If isTwoPhaseProp(nonConstProp) Then
            getValidPhase = phVAPORLIQUID
        ElseIf acceptsOnlyOverall(nonConstProp) Then
            getValidPhase = phOVERALL
        Else
            getValidPhase = getPhaseLabel(phLIQUID)
        End If
    End Function

    Public Function getCalctype(ByRef nonConstProp As String) As String
        Return CStr(IIf(acceptsMixture(nonConstProp), ctMIXTURE, Nothing))
    End Function

    'Initializes the supported phase list
    Public Function setSupportedPhases(ByRef supPhase As Object, ByRef supPhaseAgg As Object)
        ' No OnError code because no output!
        m_supPhases = supPhase
        ' The two arrays are parallel: entry i of the first is a phase label and entry i of the
        ' second is its state of aggregation, so they must share bounds. getPhaseAgg,
        ' getPhaseLabel and everything built on them need this set first.
        m_supPhasesAgg = supPhaseAgg
    End Function



    Public Function getPhaseAgg(ByRef PhaseLab As String) As String
        Dim phIdx As Integer
        'The original Delphi version has a concatenated list of real phases for
        ' a given state of aggregation (and an Empty phase string...) and does
        ' return Unknownphase in those case (even there are no such cases
        ' in the current implementations).

        For phIdx = LBound(m_supPhases) To UBound(m_supPhases)
            ' Exact = comparison, not sameId, and the first matching entry wins. An unmatched
            ' label falls through to "unknownPhase".
            If PhaseLab = m_supPhases(phIdx) Then
                getPhaseAgg = m_supPhasesAgg(phIdx)
                Exit Function
            End If
        Next

        'The following assignment is def an error.
        getPhaseAgg = "unknownPhase"
        Exit Function

    End Function

    Public Function getPhaseLabel(ByRef PhaseAgg As String) As String
        Dim phIdx As Object

        For phIdx = LBound(m_supPhasesAgg) To UBound(m_supPhasesAgg)
            ' Reverse lookup of getPhaseAgg. When several labels share one aggregation, the lowest
            ' index wins; no match returns "".
            If PhaseAgg = m_supPhasesAgg(phIdx) Then
                getPhaseLabel = m_supPhases(phIdx)
                Exit Function
            End If
        Next

        'The following assignment is def an error.
        getPhaseLabel = ""
        Exit Function

    End Function


    'Checks if a property accepts array values (i.e. pertains to more than one phase)
    Public Function alwaysHasArrayValue(ByRef nonConstProp As String) As Boolean
        Dim rootProp As String
        Dim normProp As String

        rootProp = getRootProperty(nonConstProp)
        alwaysHasArrayValue = True
        normProp = CapeId(rootProp)
        ' Per-component properties. The root is tested, so their derivatives count as well.
        Select Case normProp
            Case CapeId(PpFUGACITY), CapeId(PpFUGACITYCOEFFICIENT), CapeId(PpLOGFUGACITYCOEFFICIENT), _
                 CapeId(PpKVALUES), CapeId(PpLOGKVALUES), _
                 CapeId(PpACTIVITY), CapeId(PpACTIVITYCOEFFICIENT), _
                 CapeId(PpSELFDIFFUSIONCOEFFICIENT), _
                 CapeId(PpFRACTION), CapeId(PpFLOW)
            Case Else
                alwaysHasArrayValue = False
        End Select

        Exit Function

    End Function


    'Checks whether a prop accepts a phase.
    Public Function propAcceptsPhase(ByRef nonConstProp As String, ByRef phaseName As String) As Boolean
        Dim ptmp As Boolean

        ' An empty property or phase name is never accepted.
        If Len(nonConstProp) = 0 Or Len(phaseName) = 0 Then
            propAcceptsPhase = False
        Else
            propAcceptsPhase = True

            ' Overall is matched ignoring case here and defers to acceptsOverall.
            If sameId(phaseName, phOVERALL) Then
                propAcceptsPhase = acceptsOverall(nonConstProp)
            Else
                ptmp = isTwoPhaseProp(nonConstProp)
                If ptmp Then propAcceptsPhase = ptmp
            End If
        End If

        Exit Function
    End Function

    'Checks if a phase name denotes a two-phase specification
    Public Function isTwoPhase(ByRef phaseName As String) As Boolean
        isTwoPhase = True
        Select Case CapeId(phaseName)
            Case CapeId(phVAPORLIQUID), CapeId(phLIQUIDLIQUID)
            Case Else
                isTwoPhase = False
        End Select
        Exit Function
    End Function

    'Checks if a property accepts a two-phase specification
    Public Function acceptsTwoPhase(ByRef nonConstProp As String) As Boolean
        Dim rootProp As String
        Dim normProp As String

        rootProp = getRootProperty(nonConstProp)
        acceptsTwoPhase = True
        normProp = CapeId(rootProp)
        Select Case normProp
            ' The root is tested, so "kvalue.Dtemperature", for example, also accepts a two-phase
            ' specification.
            Case CapeId(PpLOGKVALUES), CapeId(PpKVALUES), CapeId(PpSURFACETENSION)
            Case Else
                acceptsTwoPhase = False
        End Select

        Exit Function
    End Function

    'Inserts a two-phase label list into a list of labels
    Public Sub makeTwoPhaseLab(ByRef twoPhaseLab As Object)
        Dim vap As String
        Dim liq As String

        ' Vapor is added before liquid, and GetTwoPhaseProp receives the pair in that order. An
        ' aggregation missing from the supported table contributes "".
        vap = getPhaseLabel(phVAPOR)
        liq = getPhaseLabel(phLIQUID)
        addToVariant(twoPhaseLab, vap)
        addToVariant(twoPhaseLab, liq)

        Exit Sub
    End Sub

    Public Sub createPropQualif(ByRef q As PropQualif)
        q = New PropQualif()
    End Sub

    Public Sub loadPropQualif(ByRef q As PropQualif, ByVal property_Renamed As Object, ByVal phase As Object, ByVal calcType As Object, ByVal basis As Object, Optional ByVal compIds As Object = Nothing, Optional ByVal isSetting As Boolean = False)
        ' q is always replaced by a fresh PropQualif, so any instance the caller passed in is not
        ' reused.
        createPropQualif(q)
        q.PropNames = property_Renamed
        q.phases = phase
        q.calcType = calcType
        q.basis = basis

        If IsNothing(compIds) Then
            q.compIds = Nothing
        Else
            q.compIds = compIds
        End If

        'Default value and checked parameter type
        If IsNothing(isSetting) Then
            q.isSetting = False
        Else
            q.isSetting = isSetting
        End If
    End Sub

    'Produces a displayable representation of a prop qualifier (generally to be printed in the log file).
    Public Function propQualifToStr(ByRef pq As PropQualif) As String
    End Function

    'Produces a displayable representation of a prop qualifier (generally to be printed in the log file).
    Public Function propQualifToStrAlways(ByRef pq As PropQualif) As String
        Const procname = "propQualifToStr"
        Dim ret As String
        On Error GoTo propQualifToStr_Err

        ' Layout is name,{name,phases,compIds,basis,calcType}. The basis slot is left empty rather
        ' than dropped, so the field count stays fixed.
        ret = variantToStrAlways(pq.PropNames, Nothing, False) & ",{" & variantToStrAlways(pq.PropNames, Nothing, False) & "," & variantToStrAlways(pq.phases, Nothing, False) & "," & variantToStrAlways(pq.compIds, Nothing, False) & ","
        ' Same list as acceptsMoleBasis, but applied to the whole name rather than its root, so a
        ' derivative prints an empty basis slot.
        Select Case CapeId(variantToStrAlways(pq.PropNames, Nothing, False))
            Case CapeId(PpDENSITY), CapeId(PpENTHALPY), CapeId(PpENTROPY), CapeId(PpEXCESSENTHALPY), CapeId(PpEXCESSENTROPY), CapeId(PpEXCESSGIBBSFREEENERGY), _
                CapeId(PpEXCESSHELMHOLTZFREEENERGY), CapeId(PpEXCESSENERGY), CapeId(PpEXCESSVOLUME), _
                CapeId(PpFLOW), CapeId(PpFRACTION), _
                CapeId(PpGIBBSFREEENERGY), _
                CapeId(PpHEATCAPACITY), CapeId(PpHEATCAPACITYCV), CapeId(PpHELMHOLTZFREEENERGY), _
                CapeId(PpPHASEFRACTION), _
                CapeId(PpTOTALFLOW), _
                CapeId(PpVOLUME)
                ret = ret & variantToStrAlways(pq.basis, Nothing, False) & ","
            Case Else
                ret = ret & ","
        End Select
        propQualifToStrAlways = ret & variantToStrAlways(pq.calcType, Nothing, False) & "}"

        Exit Function

' On failure a message box is shown and the function returns without a value.
propQualifToStr_Err:
        MsgBox("crash in " & procname)
        Exit Function
    End Function

    '------- SET/GET PROPERTIES AUTOMATICALLY ADAPTING TO PHASES -----------------------------

    Public Function GetPropAuto(ByRef matobj As CAPEOPEN.ICapeThermoMaterial, ByVal property_Renamed As String, Optional ByRef phase As Object = Nothing) As Object
        Dim value As Object

        ' Phase is ByRef, so a defaulted or retried phase is written back into the caller's
        ' variable.
        If IsNothing(phase) Then phase = getValidPhase(property_Renamed)

        Do
            value = safeGetProp(matobj, property_Renamed, phase, Nothing, getCalctype(property_Renamed), getBasis(property_Renamed))

            ' Only surface tension is retried. When the VaporLiquid request returns Nothing, the
            ' same property is asked for again at Liquid. The second pass never meets the
            ' VaporLiquid test, so the loop runs at most twice.
            If IsNothing(value) And sameId(property_Renamed, PpSURFACETENSION) And phase = phVAPORLIQUID Then
                phase = phLIQUID
            Else
                Return value
            End If
        Loop
    End Function

    'This is a variation that avoids repeating an error message obtained from the Thermo.
    Public Function safeGetProp(ByRef matobj As CAPEOPEN.ICapeThermoMaterial, ByRef property_Renamed As String, ByRef phase As String, ByRef compIds As Object, ByRef calcType As String, ByRef basis As String) As Object
        Dim vTot As Object
        Dim vTPF As Object
        Dim res As Object
        Dim opVar As Object
        Dim t As Double
        Dim p As Double
        ' Any error jumps to the label at the end and returns whatever was assigned so far,
        ' normally Nothing. GetPropAuto treats Nothing as "no value" when deciding whether to
        ' retry.
        On Error GoTo safeGetProp_Err

        ' Membership in the installed two-phase list takes precedence over the phase argument,
        ' which is then not consulted. The phase pair passed on is the vapor and liquid labels
        ' from the supported phase table.
        If isTwoPhaseProp(property_Renamed) Then
            makeTwoPhaseLab(vTPF)
            matobj.GetTwoPhaseProp(property_Renamed, vTPF, basis, res)
            safeGetProp = res
            Exit Function
        End If

        If sameId(phase, phOVERALL) Then
            'In the above is simpler to check for Empty.
            matobj.GetTPFraction(phase, t, p, res)

            ' One GetTPFraction call fills temperature, pressure and the overall fractions; the
            ' property name only picks which of them is returned. Total flow is read as an overall
            ' property. Any other property asked for at Overall returns Nothing.
            Select Case CapeId(property_Renamed)
                Case CapeId(PpTEMPERATURE)
                    opVar = t
                    ' Temperature and pressure arrive as Doubles and are added to vTot through
                    ' addToVariant, so the caller receives the vTot container, not the bare
                    ' Double.
                    addToVariant(vTot, opVar)
                    t = opVar
                    safeGetProp = vTot
                    Exit Function
                Case CapeId(PpPRESSURE)
                    opVar = p
                    addToVariant(vTot, opVar)
                    p = opVar
                    safeGetProp = vTot
                    Exit Function
                Case CapeId(PpFRACTION)
                    safeGetProp = res
                    Exit Function
                Case CapeId(PpTOTALFLOW)
                    matobj.GetOverallProp(property_Renamed, basis, res)
                    safeGetProp = res
                    Exit Function
            End Select

        Else
            ' The phase goes to the material object as given, unlike SetPropAuto, which first maps
            ' it through getPhaseLabel.
            matobj.GetSinglePhaseProp(property_Renamed, phase, basis, res)
            safeGetProp = res

        End If

safeGetProp_Err:
    End Function

    Public Sub SetPropAuto(ByRef matobj As CAPEOPEN.ICapeThermoMaterial, ByVal property_Renamed As String, ByVal val_Renamed As Object, Optional ByRef phase As Object = Nothing)
        Const procname As String = "SetPropAuto"
        Dim ph As String
        On Error GoTo SetPropAuto_Err

        ' A Nothing value is reported through popUpError before the write is attempted.
        If IsNothing(val_Renamed) Then popUpError(100, "Cannot set empty value to " & property_Renamed & "," & variantToStrAlways(phase, Nothing, False), Nothing)
        ph = phase
        ' Overall is matched with = against the exact constant, so only that spelling takes the
        ' overall path.
        If ph = phOVERALL Then
            matobj.SetOverallProp(property_Renamed, getBasis(property_Renamed), SASetProp(val_Renamed))
        Else
            ' Here the phase argument is treated as a state of aggregation and mapped to a label
            ' through the supported phase table. An aggregation missing from that table passes ""
            ' as the phase.
            matobj.SetSinglePhaseProp(property_Renamed, getPhaseLabel(ph), getBasis(property_Renamed), SASetProp(val_Renamed))
        End If

SetPropAuto_Exit:
        Exit Sub
SetPropAuto_Err:
        ' Errors are passed on with this procedure's name rather than swallowed, unlike in
        ' safeGetProp.
        forwardError(procname)
    End Sub

    ''' <summary>
    ''' Copies overall fractions, temperature, pressure and total flow, then runs a TP flash on the
    ''' target. The flash comes last so it works from all four copied values. Each read goes through
    ''' safeGetProp, so a value that cannot be read reaches SetPropAuto as Nothing.
    ''' </summary>
    Public Sub copyMOState(ByRef targetMO As CAPEOPEN.ICapeThermoMaterial, ByRef sourceMO As CAPEOPEN.ICapeThermoMaterial)
        'copy the state from a thermo material object to another
        SetPropAuto(targetMO, PpFRACTION, GetPropAuto(sourceMO, PpFRACTION, phOVERALL), phOVERALL)
        SetPropAuto(targetMO, PpTEMPERATURE, GetPropAuto(sourceMO, PpTEMPERATURE, phOVERALL), phOVERALL)
        SetPropAuto(targetMO, PpPRESSURE, GetPropAuto(sourceMO, PpPRESSURE, phOVERALL), phOVERALL)
        SetPropAuto(targetMO, PpTOTALFLOW, GetPropAuto(sourceMO, PpTOTALFLOW, phOVERALL), phOVERALL)
        ' Late-bound call through CObj: the target must expose CalcEquilibrium at run time, or the
        ' call fails here.
        CObj(targetMO).CalcEquilibrium(FlTP, Nothing)
    End Sub
    '---------- Miscellaneous functions --------------------------

    'Retrieves and trims an object's name for the purposes of the log file and error popups.
    Public Function getCOIdName(ByRef par As Object) As String
        On Error GoTo procerror
        ' Any failure, including a par that does not implement ICapeIdentification, yields the
        ' fallback text instead of an error.
        Return CType(par, CAPEOPEN.ICapeIdentification).ComponentName
procerror:
        Return "<Identif. not available>"
    End Function

    Public Function portDirectionName(ByRef dir_Renamed As CAPEOPEN.CapePortDirection) As String
        Select Case dir_Renamed
            Case CAPEOPEN.CapePortDirection.CAPE_INLET
                portDirectionName = INLET_STR
            Case CAPEOPEN.CapePortDirection.CAPE_OUTLET
                portDirectionName = OUTLET_STR
            Case CAPEOPEN.CapePortDirection.CAPE_INLET_OUTLET
                portDirectionName = INLET_OUTLET_STR
            ' An unknown direction is reported through popUpError, and the function returns
            ' Nothing.
            Case Else
                popUpError(100, "Bad port direction: " & CInt(dir_Renamed), Nothing)
        End Select
    End Function

    Public Function portDirectionVal(ByRef dir_Renamed As String) As CAPEOPEN.CapePortDirection
        Select Case Utils.CaseId(dir_Renamed)
            Case Utils.CaseId(INLET_STR)
                portDirectionVal = CAPEOPEN.CapePortDirection.CAPE_INLET
            Case Utils.CaseId(OUTLET_STR)
                portDirectionVal = CAPEOPEN.CapePortDirection.CAPE_OUTLET
            Case Utils.CaseId(INLET_OUTLET_STR)
                portDirectionVal = CAPEOPEN.CapePortDirection.CAPE_INLET_OUTLET
            ' Case is ignored via Utils.CaseId. An unmatched name is reported, and the result
            ' stays at the enum's zero value.
            Case Else
                popUpError(100, "Bad port direction: " & dir_Renamed, Nothing)
        End Select
    End Function

    Public Function CAPEVBtypesMatch(ByRef vbtype As VariantType, ByRef capeType As CAPEOPEN.CapeParamType) As Boolean
        CAPEVBtypesMatch = paramCAPEType(vbtype) = capeType
    End Function

    Public Function paramCAPEType(ByRef partype As VariantType) As CAPEOPEN.CapeParamType
        Dim t As CAPEOPEN.CapeParamType
        ' Array variant types carry the vbArray flag (8192) added to the element type; for
        ' example, an array of Double is 8192 + 5 = 8197. So anything above 8192 is reported as
        ' CAPE_ARRAY, while exactly 8192 falls through to Case Else.
        If partype > vbArray Then
            t = CAPEOPEN.CapeParamType.CAPE_ARRAY
        Else
            Select Case partype
                Case VariantType.Double
                    t = CAPEOPEN.CapeParamType.CAPE_REAL
                Case VariantType.Integer
                    t = CAPEOPEN.CapeParamType.CAPE_INT
                Case VariantType.Boolean
                    t = CAPEOPEN.CapeParamType.CAPE_BOOLEAN
                Case VariantType.String
                    t = CAPEOPEN.CapeParamType.CAPE_OPTION
                Case VariantType.Short
                    ' The CAPE_BAD_* Short codes stand in for enum results here, and paramTypeName
                    ' turns them back into text.
                    t = CAPE_BAD_INT
                Case VariantType.Object
                    t = CAPE_BAD_OBJECT
                Case VariantType.Empty
                    t = CAPE_BAD_EMPTY
                Case VariantType.Null
                    t = CAPE_BAD_NULL
                Case Else
                    t = CAPE_BAD_UNKNOWN
            End Select
        End If
        paramCAPEType = t
    End Function


    Public Function paramVBType(ByRef partype As CAPEOPEN.CapeParamType) As VariantType
        Dim t As VariantType
        Select Case partype
            Case CAPEOPEN.CapeParamType.CAPE_ARRAY
                t = VariantType.Array
            Case CAPEOPEN.CapeParamType.CAPE_REAL
                t = VariantType.Double
            Case CAPEOPEN.CapeParamType.CAPE_INT
                t = VariantType.Integer
            Case CAPEOPEN.CapeParamType.CAPE_BOOLEAN
                t = VariantType.Boolean
            Case CAPEOPEN.CapeParamType.CAPE_OPTION
                t = VariantType.String
            Case Else
                t = VariantType.Object
        End Select
        paramVBType = t
    End Function

    Public Function paramTypeName(ByRef partype As CAPEOPEN.CapeParamType) As String
        Select Case partype
            Case CAPEOPEN.CapeParamType.CAPE_ARRAY
                paramTypeName = CAPE_ARRAY_STR
            Case CAPEOPEN.CapeParamType.CAPE_REAL
                paramTypeName = CAPE_REAL_STR
            Case CAPEOPEN.CapeParamType.CAPE_INT
                paramTypeName = CAPE_INT_STR
            Case CAPEOPEN.CapeParamType.CAPE_BOOLEAN
                paramTypeName = CAPE_BOOLEAN_STR
            Case CAPEOPEN.CapeParamType.CAPE_OPTION
                paramTypeName = CAPE_OPTION_STR
            Case CAPE_BAD_INT
                paramTypeName = "(Non-long) integer"
            Case CAPE_BAD_EMPTY
                paramTypeName = "Empty"
            Case CAPE_BAD_OBJECT
                paramTypeName = "Interface"
            ' CAPE_BAD_NULL and CAPE_BAD_UNKNOWN have no case of their own and land here as
            ' "<Unknown>".
            Case Else
                paramTypeName = "<Unknown>"
        End Select
    End Function

    Public Function paramType(ByRef partypeName As String) As CAPEOPEN.CapeParamType
        ' Exact, case-sensitive names. An unmatched name leaves the function's default enum value
        ' of zero.
        Select Case partypeName
            Case CAPE_ARRAY_STR
                paramType = CAPEOPEN.CapeParamType.CAPE_ARRAY
            Case CAPE_REAL_STR
                paramType = CAPEOPEN.CapeParamType.CAPE_REAL
            Case CAPE_INT_STR
                paramType = CAPEOPEN.CapeParamType.CAPE_INT
            Case CAPE_BOOLEAN_STR
                paramType = CAPEOPEN.CapeParamType.CAPE_BOOLEAN
            Case CAPE_OPTION_STR
                paramType = CAPEOPEN.CapeParamType.CAPE_OPTION
        End Select

    End Function

    Public Function set2PhasePropList(ByRef propList As Object) As Object

        m_2PhasePropList = propList

    End Function

    Public Function isTwoPhaseProp(ByRef propName As String) As Boolean
        ' The Short index caps usable list bounds at 32767.
        Dim elIdx As Short
        isTwoPhaseProp = False
        ' With no list installed, no property is two-phase, which steers getValidPhase and
        ' safeGetProp away from two-phase handling.
        If Not IsNothing(m_2PhasePropList) Then
            ' there is a 2-phase list installed
            For elIdx = LBound(m_2PhasePropList) To UBound(m_2PhasePropList)
                ' Exact = comparison, not sameId, so the name must match the installed list's
                ' spelling and case.
                If m_2PhasePropList(elIdx) = propName Then
                    isTwoPhaseProp = True
                    Exit Function
                End If
            Next
        End If
    End Function

End Module
End Namespace
