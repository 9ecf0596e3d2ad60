Option Strict Off
Option Explicit On
Namespace ActiveXtender11
Module hyUtils
	
	' -----------------------------------------------------------------------
	' MODULE: hyUtils.bas
	' PURPOSE: misc. hysys utilities
	'   (1) hysys-ASeed interface.  HySys3 names for common things (ports, etc)
	'	(2) find objects in flowsheet
	'	(3) access variables
	'	(4) optimizer and spreadsheet access
	'	(5) Error display utility with hysys trace.
	'	(6) basic component list validation
	' -----------------------------------------------------------------------
	' SUBS and FUNCTIONS:
	
	' SubFlowsheets
	'	* HYSYSgetSubflowsheets:  get subflowsheets of flowsheet
	' Find Objects:
	'	* HYSYSfindOperation:  find operation in flowsheet
	'   * HYSYSfindStream:  find stream in flowsheet
	'	* HYSYSfindFromOps:  find operation from operation or feed stream
	' Get Variables:
	'	* findVariable:  find variable object given variable and container
	'	* getHyVar:  get value of current variable with units
	'	* hyvarIsArray:  check if variable is array
	' Set Variables:
	'	* setHyVar:  Set value of current variable with units
	' -----------------------------------------------------------------------

	Const MODULE_LAST_ERROR_CODE As Short = 200

	Enum COStatus_enum
		csNotValidated = 1
		csValidateCrashed = 2
		csInvalid = 3
		csValid = 4
		csCalculateFailed = 5
		csSolvedOK = 7
	End Enum
   
	Public Const HYSYS_SUPPORTS_CASNO As Boolean = False
	Public Const CASNOS_FILENAME As String = "HypCASnos.txt"
	''' <summary>
	''' OLE colour values with red in the low byte: 255 is red, 32768 green, and 65535 red plus
	''' green.
	''' </summary>
	Public Const hyGREEN As Integer = 32768 'H8000
	Public Const hyYELLOW As Integer = 65535 'HFFFF
	Public Const hyRED As Integer = 255 'HFF
	Public Const hyPENDINGVALIDATION As String = "Pending to be Validated"
	Public Const hyFAILEDVALIDATION As String = "Validation Failed"
	Public Const hyINVALIDPARAMS As String = "Invalid Parameters: "
	Public Const hyNOTVALIDATED As String = "Not Validated. "
	Public Const hyNOTVALIDATEDPARAMS As String = "Not Validated Parameters: "
	Public Const hyVALIDATED As String = "Not Solved"
	Public Const hySOLVED As String = "Solved"
	
	Public Const VALIDATE_CRASHED As String = "Internal ERROR in the Unit.Validate()."
	Public Const CALCULATE_FAILED As String = "Calculation method failed. See trace window."
	Private Const WHY_INVALID_MSG As String = ". This is probably because the flowsheet is not converged, or the solver is not active (green semaphore). "
	

	Structure preferredUnit
		Dim HyTypeEnum As HYSYS.UnitConversionType_enum
		Dim preferredUnit_Renamed As String
	End Structure

	Private m_preferredUnits() As preferredUnit

	Public Structure HYcallbacks
		' callbacks
		Dim fluidPhase As Object
		Dim doNotUseStream As HYSYS.ProcessStream
		Dim container As HYSYS.ExtnUnitOperationContainer
		Dim fluid As HYSYS.Fluid
	End Structure
	
	Enum HYSYSbuildVersion_enum
		hbv30 = 4556
		hbv31 = 4810
	End Enum

	Enum HYSYSportDirection
		hpdUnknown = 0
		hpdFeed = 1
		hpdProduct = 2
	End Enum

	Enum HYSYSportType
		hpyTopOrVapor = 1
		hpyBottomOrLiquid = 2
	End Enum

	Enum HYSYSOptimizerStatus
		hosRunning = 0
		hosFailed = 1
		hosSmallDeltaF = 2
		hosSmallDeltax = 3
		hosXoutBounds = 14
		hosProceed = 15
	End Enum

	Enum OptimizerAdjustVarCols
		oavcObjectName = 0
		oavcLowBound = 1
		oavcHighBound = 2
		oavcResetValue = 3
		oavcCurrentValue = 4
		oavcEnabledValue = 5
	End Enum

	Dim m_HYSYSversion As Integer

	' -----------------------------------------------------------------------
	'     COMPONENT LIST LOOKUP Utilities
	' -----------------------------------------------------------------------
	Public Const MIN_TEMP As Short = 5
	Public Const MAX_TEMP As Short = 3000
	Public Const MIN_PRESS As Double = 1.01325
	Public Const HY_MIN_FLOW As Double = 1.0# * (10 ^ - 30)
	Public Const DELTA_T As Double = 0.1 'in Kelvin
	Public Const DELTA_PkPa As Double = 0.002
	Public Const DELTA_PPa As Double = 2 '2PA

	Public Const MAX_COMP_ID As Short = 4000
	' following parameter applies to the interface/public array only
	Private Const COMP_ID_GAP_LENGTH As Short = 2000
	''' <summary>
	''' Ids from this value up are shifted down by COMP_ID_GAP_LENGTH, so id 3999 uses slot 1999.
	''' </summary>
	Private Const COMP_ID_GAP_START As Short = 1000
	Private Const COMP_ID_FIRST As Short = 1
	Private Const COMP_LAST_POS As Short = 2000
	
	''' <summary>
	''' The upper bound is MAX_COMP_ID / 2 = 2000, giving 2001 slots. Lookups scan positions 1 to
	''' 2000, so slot 0 is never searched.
	''' </summary>
	Private m_rgComponentNames(MAX_COMP_ID / 2) As String
	Private m_rgCASNumber(MAX_COMP_ID / 2) As String

	Private m_lastFullCompPosition As Integer ' last component valid in m_rgComponentNames and m_rgCASNumber
	''' <summary>
	''' Called at the start of each public lookup, so the tables load lazily on first use. The
	''' version defaults to build hbv30 only when no version was set earlier.
	''' </summary>
	Private Sub Module_Initialize()
		If m_HYSYSversion = 0 Then
			m_HYSYSversion = hyUtils.HYSYSbuildVersion_enum.hbv30
		End If
		If Not isModuleInitialized Then
			CreateComponentList()
			' The flag is set even when CreateComponentList reported an error, so a failed load is
			' not retried in this session.
			isModuleInitialized = True
		End If
	End Sub
	Private isModuleInitialized As Boolean

   
	'----------------------------------------------
	'         error handling functions
	'----------------------------------------------

	Public Function HyTraceError(ByRef acont As HYSYS.ExtnUnitOperationContainer, ByRef msg As String, Optional ByRef appendErrDesc As Object = Nothing) As String
		
		HyTraceError = HysysTraceError(acont.SimulationCase, acont.name, msg, appendErrDesc)
	End Function

	Public Function HysysTraceError(ByRef simcase As HYSYS.SimulationCase, ByRef pref As String, ByRef msg As String, Optional ByRef appendErrDesc As Object = Nothing) As String
		' The pending error is read before On Error, which clears it.
		Dim errmsg As String
		If Err.Number Then
			errmsg = Err.Source & ": " & Err.Number & ": " & Err.Description
		End If
		On Error GoTo catchError
		' msg is ByRef, so an empty message is also replaced in the caller's variable.
		If Len(msg) = 0 Then
			msg = "Internal Error"
		End If
		Dim doAppend As Boolean
		' A missing appendErrDesc counts as True; any other value is converted to Boolean.
		If IsNothing(appendErrDesc) Then
			doAppend = True
		Else
			doAppend = appendErrDesc
		End If
		' The return value holds the traced text. When Err held a number and appending is on, the
		' Err detail follows as a second line after vbCrLf.
		HysysTraceError = HysysTraceMsg(simcase, pref, msg)
		If doAppend And Len(errmsg) > 0 Then
			HysysTraceError = HysysTraceError & vbCrLf & HysysTraceMsg(simcase, pref, "(" & errmsg & ")")
		End If
		
		Exit Function
catchError: 
		popUpError(100, "UNEXPECTED_ERROR at HysysTraceError" & Err.Description)
	End Function
	
	'trace message using the hysys simulation case
	Public Function HyTraceMsg(ByRef cont As HYSYS.ExtnUnitOperationContainer, ByVal msg As String) As String
		' With no container, nothing is traced, a popup is shown and the function returns Nothing.
		If cont Is Nothing Then
			popUpError(100, "HyTraceMsg failed because ExtnUnitOperationContainer was null")
			GoTo leave
		End If
		HyTraceMsg = HysysTraceMsg(cont.SimulationCase, cont.name, msg)
leave: 
	End Function
	Public Function HysysTraceMsg(ByRef simcase As HYSYS.SimulationCase, ByVal pref As String, ByVal msg As String) As String
		Dim res As String
		res = pref & ": " & msg
		' Without a case the text is still built and returned; only the trace write is skipped.
		If simcase Is Nothing Then
			popUpError(100, "HysysTraceMsg failed because simcase was null: " & pref & ", " & msg)
			GoTo leave
		End If
		simcase.Trace(res, False)
leave: 
		HysysTraceMsg = res
	End Function
	'private helper making sure activeXtender uses same array position on its 
	' internal array as HYSYS ids components, regardless whether support rows were added in the middle of the list
	' (added for old HYSYS 3.1 versions, this can be removed in 3.2 --APW 
	Private Function getLastFullCompIds()
		' as soon as we find the first full position.. mark the last full pos so get the ids at the /end/ of these TABLES
		m_lastFullCompPosition = fromArrayPosToHysysId(m_lastFullCompPosition)
	End Function
	' loads component, with its name, casno and position the APW internal table( m_rgComponentNames , m_rgCASNumber )
	' i = HYSYS's id for the component
	Private Sub loadComponent(ByRef i As Short, ByRef name As String, ByRef casno As String)
		' HYSYS ids from 1000 up are stored 2000 slots lower, so id 3005 lands at position 1005,
		' while ids 1 to 999 keep their own slot. i is ByRef, so the caller's variable is left
		' holding the array position.
		If i >= COMP_ID_GAP_START Then
			i = i - COMP_ID_GAP_LENGTH
		End If
		m_rgComponentNames(i) = name 
		' The file marks a missing registry number with the literal text NULL, which is stored as
		' an empty string instead.
		If casno = "NULL" Then casno = ""
		m_rgCASNumber(i) = casno 
		' Tracks the highest array position loaded so far, not a HYSYS id.
		m_lastFullCompPosition = Maximum(i, m_lastFullCompPosition)
	End Sub
	' getcasNumber: returns casnumber of component of given id
	Public Function getCASNumberFromHysysID(ByRef hysysId As Integer) As String
		' An id with no valid position raises on the array read, and the handler returns Nothing.
		On Error GoTo catchError
		Call Module_Initialize()
		getCASNumberFromHysysID = m_rgCASNumber(fromHysysIdToArrayPos(hysysId))
		Exit Function
catchError: 
	End Function
	' getComponentName: returns name of component of given id
	Public Function getComponentNameFromHysysID(ByRef hysysId As Integer) As String
		On Error GoTo catchError
		Call Module_Initialize()
		getComponentNameFromHysysID = m_rgComponentNames(fromHysysIdToArrayPos(hysysId))
		Exit Function
catchError: 
	End Function

	' returns ID
	Public Function LookUpComponentNameToID(ByRef name As String) As Integer
		Call Module_Initialize()
		LookUpComponentNameToID = LookUpComponentToID(name, False)

	End Function
	Public Function LookUpCASNumberToID(ByRef CasNumber As String) As Integer
		Call Module_Initialize()
		LookUpCASNumberToID = LookUpComponentToID(CasNumber, True)

	End Function
	
	'converts HYSys id to index id
	Private Function fromHysysIdToArrayPos(ByVal hysysId As Integer) As Integer
		' Ids outside 1 to 4000 become -1, which makes the array read in the callers raise. Ids
		' from 1000 up move down 2000, so id 3005 becomes position 1005.
		If hysysId < COMP_ID_FIRST Or hysysId > MAX_COMP_ID Then hysysId = - 1
		If hysysId >= COMP_ID_GAP_START Then hysysId = hysysId - COMP_ID_GAP_LENGTH
		fromHysysIdToArrayPos = hysysId
	End Function
	'converts HYSys index to Id
	Private Function fromArrayPosToHysysId(ByVal ArrayPos As Integer) As Integer
        ' This is the inverse of fromHysysIdToArrayPos for positions 1 to 2000: position 1005
        ' becomes id 3005, position 12 stays 12, and anything outside becomes -1.
        If ArrayPos < 1 Or ArrayPos > COMP_LAST_POS Then ArrayPos = - 1
        If ArrayPos >= COMP_ID_GAP_START Then ArrayPos = ArrayPos + COMP_ID_GAP_LENGTH
        fromArrayPosToHysysId = ArrayPos
    End Function

	' looks up component located in the array position 
	'   returns the component ID
	' searches along m_rgComponentNames (or m_rgCASNumber).
	' Return value:
	'   HYSYS component id, -1 if not found
	Private Function LookUpComponentToID(ByRef nameIn As String, ByRef useCAsno As Boolean) As Integer
		Dim i As Integer
		Dim compName As String, compName2 As String, compName2Up As String
		' Each call is logged and scans up to 2000 entries linearly.
		Call logVar("LookUpComponentToID: SLOW!!")
		'has found a case that compName was not ok when called from slvrparm
		compName2 = Trim(nameIn)
		' Spaces are trimmed first, then only one trailing Chr(0) is removed.
		If Right(compName2, 1) = Chr(0) Then
			compName2 = Left(compName2, Len(compName2) - 1)
		End If
		' Both sides are upper-cased before the binary compare, so the match ignores case.
		compName2Up = UCase(compName2)
		For i = 1 To MAX_COMP_ID / 2
			If useCAsno Then
				compName = UCase(m_rgCASNumber(i))
			Else
				compName = UCase(m_rgComponentNames(i))
			End If
			' The first matching position wins, so duplicate names or registry numbers resolve to
			' the lowest array position.
			If StrComp(compName, compName2Up, CompareMethod.Binary) = 0 Then
				LookUpComponentToID = fromArrayPosToHysysId(i)
				Exit Function
			End If
		Next 
		LookUpComponentToID = - 1
	End Function


	Public Sub CreateComponentList()
		On Error GoTo catchError
		Call logVar("CreateComponentList: VERY SLOW!!")
		' Reset so the highest position reflects only this load; earlier table entries are not
		' cleared.
		m_lastFullCompPosition = 0

		Dim f As Integer, id As Short, name As String, casno As String
		'assume eof will crash on the eof...
		f = FreeFile()
		' The registry file is read from the folder of this DLL. Each record is three fields read
		' in order: id, name and registry number.
		FileOpen(f, getCurrentDLLPath() & (CASNOS_FILENAME), OpenMode.Input, OpenAccess.Read)
		Do Until EOF(f)
			Input(f, id)
			Input(f, name)
			Input(f, casno)
			'don't break now so hyutils is backw campatible
			If Not (False And id = 362) Then
				loadComponent(id, name, casno)
			End If
			If False And id = 362 Then Exit Do
		Loop 
		FileClose(f)
		Exit Sub
' A missing or unreadable file lands here with popup code 0. Components read before the failure
' stay loaded.
catchError:   
		popUpError(0, "Error creating component list")
	End Sub
	
	Public Function TPinLimits(ByVal TinK As Double, ByVal PinkPa As Double) As Boolean
		' Bounds are inclusive: 5 K to 3000 K and at least 1.01325 kPa, with no upper pressure
		' bound.
		TPinLimits = TinK >= MIN_TEMP And TinK <= MAX_TEMP And PinkPa >= MIN_PRESS
	End Function
	Public Function GetHyVersion() As Integer
		GetHyVersion = m_HYSYSversion
	End Function
	Public Sub SetHYSYSversion(ByRef vers As Integer)
		m_HYSYSversion = vers
	End Sub
	Public Function isHYSYS3() As Boolean
		' Compares build numbers, so 4810 counts as both HYSYS 3 and 3.1. Until a version is set
		' or Module_Initialize runs, the stored value is 0 and both return False.
		isHYSYS3 = (m_HYSYSversion >= hyUtils.HYSYSbuildVersion_enum.hbv30)
	End Function
	Public Function isHYSYS31() As Boolean
		isHYSYS31 = (m_HYSYSversion >= hyUtils.HYSYSbuildVersion_enum.hbv31)
	End Function
	' from here its easy, everything should be comthermo
	Public Function isCOMThermo() As Boolean
		isCOMThermo = isHYSYS3()
	End Function
	Public Function fluidPackUsesCOMThermo(ByVal fp As HYSYS.FluidPackage) As Boolean
		' True only when the package type name starts with comproppkg, compared case-sensitively;
		' otherwise the result stays False.
		If Not (InStr(1, fp.PropertyPackage.TypeName, "comproppkg", CompareMethod.Binary) <> 1) Then
			fluidPackUsesCOMThermo = True
		End If
	End Function
	
	
	' -----------------------------------------------------------------------
	'     Hysys Variable  Utilities
	' -----------------------------------------------------------------------
	' findVariable:  finds InternalVariableWrapper given name and container object for given unit operation
	'	hyVar MUST be an InternalVariableWrapper
Public Function findVariable(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef varName As String) As HYSYS.InternalVariableWrapper
		'as uses the name instead of array position since it is less prone to errors
		' vendor extensions variables added in 3.1 or above an extension cannot access
		' those variables earlier version (see versiondescriptor in 3.X notes)
	On Error GoTo catchError
	' Both failure paths show a popup and return Nothing.
	If hycontainer Is Nothing Then
		popUpError(136, "BUG: hyContainer not initialized")
		Exit Function
	End If
	
	' The lookup is by name rather than position. If it raises, the handler reports code 2001.
	Return hycontainer.FindVariable(varName)
catchError:
	popUpError(2001, "EDF variable " & varName & " not found. Check that your ActiveXtender11.EDF is the latest version and has been correctly registered")
End Function

Function initializeVar(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef varName As String, ByRef varval As Object, Optional ByRef unit As String = "") As Boolean
	' Writes only when the variable has no elements or any element is unknown, so values already
	' stored with the case are kept. True means a write happened.
	If valIsEmpty(hycontainer, varName) Then
		setHyVar(hycontainer, varName, varval, unit)
		initializeVar = True
	End If
End Function
' VarIsEmpty:  test for variable empty of values
'    (this allows us to initialize the variable only when empty,
'    so we can recover data from hysys(3.1)
Public Function valIsEmpty(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef varName As String) As Boolean
	Dim i As Integer
    Dim isKnownArray As Object = findVariable(hycontainer, varName).Variable.isKnown
    isKnownArray = SASetProp(isKnownArray)
	' A variable with no elements counts as empty, and so does one with any unknown element.
	If varLength(isKnownArray) = 0 Then
		valIsEmpty = True
		Exit Function
	End If
	For i = LBound(isKnownArray) To UBound(isKnownArray)
		If Not isKnownArray(i) Then
			valIsEmpty = True
			Exit Function
		End If
	Next 
	valIsEmpty = False
End Function
''' <summary>
''' An array of conversion types marks an array variable.
''' </summary>
Public Function hyvarIsArray(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef varName As String) As Boolean
	Dim v As Object
	v = findVariable(hycontainer, varName).Variable.UnitConversionType
	hyvarIsArray = isArray_Renamed(v)
	
End Function
' -------------------------------------------------------------------------
'  WaitTillModifiable:
'	waits a max # of iterations for the variable status to become 
' CanModify or the number of iterations expires.
' 	-before setting the variable. 
'	-status  can be false or true at the end of this call. 
' -------------------------------------------------------------------------
Public Function WaitTillModifiable(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef hvar As HYSYS._HVariable, Optional ByVal maxIterations As Short = 0, Optional ByVal sleepLength As Short = 0) As Boolean
	' Status 1 selects the CanModify test in waitTillVarStatus.
    Return waitTillVarStatus(hycontainer, hvar, 1, maxIterations, sleepLength)
End Function
Public Function waitTillVarStatus(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef hvar As HYSYS._HVariable, ByRef status As Double, Optional ByVal maxIterations As Short = 0, Optional ByVal sleepLength As Short = 0) As Boolean
	' first, wait till hysys allows modifications
	If maxIterations = 0 Then
		' Zero means the default of 15 checks.
		maxIterations = 15
	End If
	If sleepLength = 0 Then
		sleepLength = 500
	End If
	' Status 1 waits for CanModify and -32767 waits for IsKnown; any other status never succeeds
	' and returns False after all iterations. Each pass checks first and then yields with
	' WaitForTurn so HYSYS can update the variable. A negative maxIterations skips the loop and
	' returns False.
	Do While (maxIterations > 0) And (Not waitTillVarStatus)
		' if the value is not "Not known"
		' in an active spreadsheet cell
		If status = 1 Then
			If hvar.CanModify Then
				waitTillVarStatus = True
			End If
		ElseIf status = -32767 Then
			'same thing for value
			If hvar.IsKnown Then
				waitTillVarStatus = True
			End If
		End If
		'in any case -lets allow
		'hysys to update live variables
		hycontainer.WaitForTurn()
		maxIterations = maxIterations - 1
	Loop 
End Function
Public Function waitTillValid(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef root As HYSYS._IRoot, Optional ByVal maxIterations As Short = 0, Optional ByVal sleepLength As Short = 0) As Boolean
	' first, wait till hysys allows modifications
	If maxIterations = 0 Then
		maxIterations = 15
	End If
	If sleepLength = 0 Then
		sleepLength = 500
	End If
	' Each pass tests root.isValid and then yields with WaitForTurn. After maxIterations failed
	' checks the result is False.
	Do While (maxIterations > 0) And (Not waitTillValid)
		If root.isValid Then
			waitTillValid = True
		End If
		'in any case -lets allow
		'hysys to update live variables
		hycontainer.WaitForTurn()
		maxIterations = maxIterations - 1
	Loop
End Function

Public Function setPreferredUnits(ByRef preferredUnits() As preferredUnit)
	m_preferredUnits = preferredUnits
End Function

Public Function getPreferredUnit(ByRef Hytype As HYSYS.UnitConversionType_enum) As String
	On Error GoTo catchError
	Dim i As Integer, v As hyUtils.preferredUnit
	' The first entry for the type wins. With no match, or no table set, the result is Nothing,
	' which callers treat as no unit.
	For i = LBound(m_preferredUnits) To UBound(m_preferredUnits)
		v = m_preferredUnits(i)
		If v.HyTypeEnum = Hytype Then
			getPreferredUnit = v.preferredUnit_Renamed
			Exit Function
		End If
	Next
	Exit Function
catchError: 
End Function

Public Function checkPreferredUnits(ByRef ap As HYSYS.Application, ByRef suffixErrMsg As String)
	checkPreferredUnitsCore(ap.UnitConversionSetManager, "the HYSYS case", suffixErrMsg)
End Function
Public Function checkPreferredUnitsCore(ByRef ucsm As HYSYS.UnitConversionSetManager, ByRef owner As String, ByRef msgSuffix As String)
	Dim v As preferredUnit, ucs As HYSYS.UnitConversionSet
	Dim i As Integer 'should be long --idem
	For i = LBound(m_preferredUnits) To UBound(m_preferredUnits)
		v = m_preferredUnits(i)
		ucs = ucsm.GetUnitConversionSet(v.HyTypeEnum)
		' Every mismatch between a preferred unit and the case's display unit shows its own popup
		' with code 203, and the loop continues.
		If Not sameString(ucs.CurrentDisplayUnit.name, v.preferredUnit_Renamed) Then
			popUpError(MODULE_LAST_ERROR_CODE + 3, "For magnitude '" & ucs.name & "', " & owner & " should be configured to use unit '" & v.preferredUnit_Renamed & "' instead of unit '" & ucs.CurrentDisplayUnit.Name & "'" & msgSuffix)
		End If
	Next 
End Function
Public Function getHYSYunitName(ByRef ap As HYSYS.Application, ByRef uct As HYSYS.UnitConversionType_enum) As String
	getHYSYunitName = ap.UnitConversionSetManager.Item(uct).name
End Function


Public Function hyVarNeedsUnits(ByRef var As HYSYS._IRoot) As Boolean
	On Error GoTo catchError
	' Only real and real flex variables get a unit. Every other type, and any error, returns
	' False, so the value moves without conversion.
	If TypeOf var Is HYSYS.InternalRealFlexVariable Or TypeOf var Is HYSYS.InternalRealVariable Then
		hyVarNeedsUnits = True
	Else
		' assume true?
	End If
	Exit Function
catchError: 
End Function

Public Function getUnitFromHyVar(ByRef hyvar As HYSYS._IRoot, ByRef settingValue As Boolean) As String
	Dim unit As HYSYS.UnitConversionType_enum, unitRes As Object, valArr(0) As Double
	If hyVarNeedsUnits(hyvar) Then
		unitRes = CObj(hyvar).UnitConversionType
		' i have to clear the variable before being able to modify its
		'	unit conversion type
		If isArray_Renamed(unitRes) Then
			' An empty flex variable reports no conversion type. When reading, no unit is
			' returned. When setting, the variable is sized to one element holding 1 so the type
			' can be read, then sized back to zero before the caller writes.
			If varLength(unitRes) = 0 Then
				If Not settingValue Then
					GoTo leave
				End If
				CObj(hyvar).SetBounds(1)
				valArr(0) = 1
				CObj(hyvar).values = valArr
				unitRes = CObj(hyvar).UnitConversionType
				CObj(hyvar).SetBounds(0)
			End If
			' The first element's conversion type is used for the whole array.
			unit = unitRes(0)
		Else
			unit = unitRes
		End If
		getUnitFromHyVar = getPreferredUnit(unit)
	End If
leave: 
End Function
Public Function setHyVariable(ByRef hyvar As HYSYS._IRoot, ByRef varval As Object, Optional ByRef unit As String = "", Optional ByRef varName As String = "")
	' the unit operation will use preferredUnits
	'%CAUTION: if the variable is NOT a real variable, avoid assuming a set unit, several variables are strings
	On Error GoTo catchError
	Dim msgext As String
	' An empty unit becomes the preferred unit for the variable's conversion type. If that is
	' still empty, the value is assigned without conversion.
	If Len(unit) = 0 Then
		unit = getUnitFromHyVar(hyvar, True)
	End If

	'bug fix for setting empty values.  Note: hysys insists on setting
	'	the bounds first.
	If isArray_Renamed(varval) Or IsNothing(varval) Then
		' HYSYS needs the size set before array values are written. Nothing only resizes and
		' writes no values.
		CObj(hyvar).SetBounds(varLength(varval))
		If IsNothing(varval) Then
			GoTo leave
		End If
		If Len(unit) = 0 Then
			CObj(hyvar).Values = varval
			GoTo leave
		End If
		CObj(hyvar).SetValues(varval, unit)
	Else
		If Len(unit) = 0 Then
			CObj(hyvar).Value = varval
			GoTo leave
		End If
		CObj(hyvar).setValue(varval, unit)
		
	End If
	
leave: 
	Exit Function
catchError: 
	' Error code 200; the unit is named in the message only when one was in use.
	If Len(unit) > 0 Then
		msgext = " in units (" & unit & ")"
	End If
	popUpError(MODULE_LAST_ERROR_CODE, "error in setting value ' " & variantToStrAlways(varval) & "' for variable " & varName & msgext)
End Function
' setHyVar: sets variable with units
Public Function setHyVar(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef varName As String, ByRef varval As Object, Optional ByRef unit As String = "")
	' the unit operation will use preferredUnits
	' variable may need unit conversion if it's a real variable (ie. not a string)
	'%CAUTION: if the variable is NOT a real variable, avoid assuming a set unit, several variables are strings
    setHyVar = setHyVariable(findVariable(hycontainer, varName).Variable, varval, unit, varName)
End Function
Public Function getHyVar(ByRef hycontainer As HYSYS.ExtnUnitOperationContainer, ByRef varName As String, Optional ByRef unit As String = "")
	On Error GoTo catchError
	Dim msgext As String
	Dim hyvar As HYSYS.InternalVariableWrapper = findVariable(hycontainer, varName)
	If hyvar Is Nothing Then Exit Function
	
    Dim var As HYSYS._IRoot = hyvar.Variable
	If Len(unit) = 0 Then
		unit = getUnitFromHyVar(var, False)
	End If
	' Read here to test whether the value is an array or Nothing, which decides between
	' GetValues and getValue.
	If TypeOf var Is HYSYS.InternalRealFlexVariable Then getHyVar = CObj(var).Values Else getHyVar = CObj(var).Value

	
    ' With no unit, the value is returned unconverted.
    If Len(unit) = 0 Then Return getHyVar 'the value is already converted
    If isArray_Renamed(getHyVar) Or IsNothing(getHyVar) Then
        Return CObj(var).GetValues(unit)
    Else
        Return CObj(var).getValue(unit)
    End If

catchError: 
	If Len(unit) > 0 Then
		msgext = " in units (" & unit & ")"
	End If
	popUpError(MODULE_LAST_ERROR_CODE, "error in getting value for variable " & varName & msgext)
End Function

Public Function addOptimizerBackdoorPreffix(ByRef suffix As String) As String
	' For example, ":Execute" gives "Optimizer.300:Execute"; every optimizer backdoor path below
	' is built this way.
	addOptimizerBackdoorPreffix = "Optimizer.300" & suffix
End Function
Public Function OptimizerStatus(ByRef sc As HYSYS.SimulationCase) As Double
	Dim bdsc As HYSYS.BackDoor = sc
	OptimizerStatus = bdsc.item(addOptimizerBackdoorPreffix(":Index.301")).Variable.Value
End Function
''' <summary>
''' statusCol is an output: 0 for failed or out of bounds, 1 for an optimum found or ready, and 7
''' for running or any code not listed, such as 4.
''' </summary>
Public Function OptimizerStatusToMsg(ByRef stats As Double, ByRef statusCol As Short) As String
	' NOT OptimizerStatusMsg, but returns the state already read from optimizer
	Select Case stats
		Case HYSYSOptimizerStatus.hosRunning
			OptimizerStatusToMsg = "Optimizer is running"
			statusCol = 7
		Case HYSYSOptimizerStatus.hosSmallDeltax
			OptimizerStatusToMsg = "Optimum found (SmallDeltaX)"
			statusCol = 1
		Case HYSYSOptimizerStatus.hosFailed
			OptimizerStatusToMsg = "Optimizer has failed"
			statusCol = 0
		Case HYSYSOptimizerStatus.hosSmallDeltaF
			OptimizerStatusToMsg = "Optimum found (SmallDeltaF)"
			statusCol = 1
		Case HYSYSOptimizerStatus.hosXoutBounds
			OptimizerStatusToMsg = "Error X. value(s) out of bounds"
			statusCol = 0
		Case HYSYSOptimizerStatus.hosProceed
			OptimizerStatusToMsg = "Optimizer is ready"
			statusCol = 1
		Case Else
			OptimizerStatusToMsg = "Open Optimizer to check status"
			statusCol = 7
	End Select
End Function
Public Function OptimizerStatusMsg(ByRef sc As HYSYS.SimulationCase, ByRef statusCol As Short) As String
	OptimizerStatusMsg = OptimizerStatusToMsg(OptimizerStatus(sc), statusCol)
	
End Function
Public Function OptimizerIsRunning(ByRef sc As HYSYS.SimulationCase) As Boolean
	OptimizerIsRunning = OptimizerStatus(sc) = HYSYSOptimizerStatus.hosRunning
End Function
Public Function OptimizerHasSucceeded(ByRef sc As HYSYS.SimulationCase)
	' Only the two convergence codes count as success; hosProceed does not.
	OptimizerHasSucceeded = True
	Select Case OptimizerStatus(sc)
		Case HYSYSOptimizerStatus.hosSmallDeltaF, HYSYSOptimizerStatus.hosSmallDeltax
		Case Else
			OptimizerHasSucceeded = False
	End Select
End Function
Public Function OptimizerInProceed(ByRef sc As HYSYS.SimulationCase)
	OptimizerInProceed = OptimizerStatus(sc) = HYSYSOptimizerStatus.hosProceed
End Function

Public Function OptimizerTargetValue(ByRef sc As HYSYS.SimulationCase) As Double
	Dim bdsc As HYSYS.BackDoor = sc
	OptimizerTargetValue = bdsc.item(addOptimizerBackdoorPreffix("/ObjectiveFunc.300:ExtraData.200")).Variable.value
End Function

'Return -1 if the object is not found
Public Function OptimizerAdjustedVarIndex(ByRef sc As HYSYS.SimulationCase, ByRef objectName As String) As Short
	Dim objs As Object
	Dim i As Short
	' Stays -1 when no adjusted object has that name. Names compare case-sensitively and the first
	' match wins.
	OptimizerAdjustedVarIndex = -1
	objs = CType(OptimizerAdjustedVars(sc, OptimizerAdjustVarCols.oavcObjectName), HYSYS.InternalObjectFlexVariable).Objects
	For i = LBound(objs) To UBound(objs)
		If objs(i).name = objectName Then
			OptimizerAdjustedVarIndex = i
			Exit For
		End If
	Next 
End Function
Public Function OptimizerAdjustedVars(ByRef sc As HYSYS.SimulationCase, ByRef colName As OptimizerAdjustVarCols) As HYSYS._HFlexVariable
	Dim bdsc As HYSYS.BackDoor = sc
	Dim idx As String
	' Maps each column to its path under Optimizer.300; for example, oavcLowBound reads
	' "Optimizer.300:ExtraData.301.[]". An unknown column shows popup 201.
	Select Case colName
		Case OptimizerAdjustVarCols.oavcObjectName
			idx = ":FlowSheetObject.300.[]"
		Case OptimizerAdjustVarCols.oavcCurrentValue
			idx = ":ExtraData.300.[]"
		Case OptimizerAdjustVarCols.oavcLowBound
			idx = ":ExtraData.301.[]"
		Case OptimizerAdjustVarCols.oavcHighBound
			idx = ":ExtraData.302.[]"
		Case OptimizerAdjustVarCols.oavcResetValue
			idx = ":ExtraData.303.[]"
		Case OptimizerAdjustVarCols.oavcEnabledValue
			idx = ":Boolean.300.[]"
		Case Else
			popUpError(MODULE_LAST_ERROR_CODE + 1, "column " & colName & " not supported", "OptimizerAdjustedVars")
	End Select
	OptimizerAdjustedVars = bdsc.item(addOptimizerBackdoorPreffix(idx)).Variable
End Function
Public Function OptimizerStart(ByRef sc As HYSYS.SimulationCase)
	Dim bdsc As HYSYS.BackDoor = sc
	bdsc.SendBackDoorMessage(addOptimizerBackdoorPreffix(":Execute"))
End Function

' -----------------------------------------------------------------------
'      Find hysys objects
' -----------------------------------------------------------------------

' testDisconnectInColumn: tests connection inside column environment,
'	returns attachment and index within the attachment 
' let go of returned value as soon as possible!
'$WORKAROUND for BUG.. this test is only needed with older (beta?) versions of 2.0
'
Public Function testDisconnectInColumn(ByRef op As HYSYS._IOperation, ByVal dir_Renamed As HYSYSportDirection, ByRef streamName As String, ByRef indexWithinAttachment As Short) As HYSYS.Attachments
	Dim colOp As HYSYS.ColumnOp = op
	' The feed connection removals run inside the column environment. The product connection
	' removals follow the switch back to the parent at EnterParentEnvironment.
	colOp.EnterColumnEnvironment()

	Dim intConFeeds As HYSYS.InterFlowsheetConnections = colOp.FeedConnections
	'nastyness is fixed in 2.1
	Dim nastyness As HYSYS._ICollection
	nastyness = intConFeeds
	intConFeeds.Remove(1)
	intConFeeds.Remove(0)
	colOp.EnterParentEnvironment()
	Dim inconProds As HYSYS.InterFlowsheetConnections
	inconProds = colOp.ProductConnections
	nastyness = inconProds
	inconProds.Remove(0)
	' hysys claims it is an interconnection ("stream") when is attached at a port (bug in hysys 2.3)
	CObj(nastyness).Remove(0)
	nastyness = Nothing
	
	Dim CFs As HYSYS.ColumnFlowsheet = colOp.ColumnFlowsheet
	' all this is needed to remove first and last feed and products...which were
	'	added to the subflowsheet as result of entering the column environmnt
	' remove first and last feed AND PRODUCTS (assuming no interconnections BEYOND THE SIDE OPERS)
	CFs.FeedStreams.Remove("1-2")
	CFs.FeedStreams.Remove(0)
	CFs.VapourProducts.Remove(0)
	' WORK AROUND:  HYSYS ColumnFlowsheet.VapourProducts(<i>).Remove doesn't remove and
	' doesn't provoke error 4123
	Dim attch As HYSYS.Attachments
	attch = CFs.FeedColumnStages
	Dim indx As Short
	If Not CFs Is Nothing Then
		If attch Is Nothing Then
			attch = findStreamInList(CFs.WaterProducts, streamName, indx)
		End If
		If attch Is Nothing Then
			attch = findStreamInList(CFs.LiquidProducts, streamName, indx)
		End If
		If attch Is Nothing Then
			attch = findStreamInList(CFs.VapourProducts, streamName, indx)
		End If
	End If
	
	If Not CFs Is Nothing Then
		attch = findStreamInList(CFs.FeedStreams, streamName, indx)
	End If
	indexWithinAttachment = indx
	testDisconnectInColumn = attch
End Function

' OPERATION POSSIBILITIES:
'	-	Feed is the most probable port to be called on trace mode.  Check the feed
'	-	if it is not found at feed, we look in the VGO feeds and Products
'	-	if not return nothing
Public Function findAttachmentsByStreamName(ByRef op As HYSYS._IOperation, ByVal dir_Renamed As HYSYSportDirection, ByRef streamName As String, ByRef indexWithinAttachment As Short) As HYSYS.Attachments
	' cannot use stream on spreadsheet because it doesn't consider all of them
	On Error Resume Next ' need to avoid errors if feeds/Products not present
	
	' Errors are ignored, so an operation type that lacks one of the collections leaves attch at
	' Nothing and the search moves on.
	Dim attch As HYSYS.Attachments
	indexWithinAttachment = - 1 'not found
	' Column operations are not searched; they return Nothing with index -1.
	If TypeOf op Is HYSYS.ColumnOp Then
		Exit Function
	End If
	
	' hpdUnknown searches the feeds first, then the products.
	If dir_Renamed <> HYSYSportDirection.hpdProduct Then
		If attch Is Nothing Then attch = findStreamInList(CObj(op).FeedStreams, streamName, indexWithinAttachment)
		' Tee operations skip the feeds collection.
		If attch Is Nothing And Not sameString(op.TypeName, "teeOp") Then
			attch = findStreamInList(CObj(op).feeds, streamName, indexWithinAttachment)
		End If
		If attch Is Nothing Then
			attch = findStreamInList(CObj(op).VGOFeedstreams, streamName, indexWithinAttachment)
		End If
	End If
	If dir_Renamed <> HYSYSportDirection.hpdFeed And attch Is Nothing Then
		If attch Is Nothing Then
			attch = findStreamInList(CObj(op).Products, streamName, indexWithinAttachment)
		End If
		' This is needed for newer versions of hysys 3, not sure if old versions would break due to this
		If attch Is Nothing Then attch = findStreamInList(CObj(op).ProductStreams, streamName, indexWithinAttachment)
		'finding the stream in the versions at 2.0.x seems to work
		If attch Is Nothing Then
				attch = findStreamInList(CObj(op).Synthesizedproducts, streamName, indexWithinAttachment)
		End If
	End If
	findAttachmentsByStreamName = attch
End Function
' there are different kind of attachments -> import,  export, feed, product
Private Function findStreamInList(ByRef ats As HYSYS._ICollection, ByRef name As String, ByRef indexWithinAttachment As Short) As HYSYS._ICollection
    ' The index is set even when the name is missing; the collection is returned only for a
    ' position of 0 or more.
    indexWithinAttachment = findPosition(ats.Names, name)
    If (indexWithinAttachment >= 0) Then findStreamInList = ats
End Function


'----------------------------------------------------------------------
' HYSYSreplaceAttachedStream
'	PURPOSE: For existing units, replace the specified attached stream with the
'		new stream. If new stream is not  specified then disconnect th original one.
'	Note 1: It seems that when we disconnect a stream from a unit the stream
'		is removed and no longer appear in the feedStreams list.
'	Note 2: when stream feect/product1 op1 is disconected and reconected to 
'		feed/product2 an error is produced
'	ASSUMPTIONS:
'		-All ports with name currentStreamName should be disconnected
'		-All ports to be connected to new stream are free
'	ALGORITHM
'	case 1: The atttached stream is inside a ColumnOp environment
'		Attachments is always null BUG REPORTED
'		- The actual attachment is diferent from Attachments
'		- Is not possible to modify the  attachments by disconecting streams            
'	case 2: The atttached stream is in Feed or Product ports
'		- If the attachment is a feed:
'			- if it is not array:
'				- disconnectFeedAt(0), disconnectProduct(0)
'				- Connect new stream both to feeds and products
'			- else find position of attachedStream
'				- disconnect it
'				-connect the newstream at the same place
'		- if the atachment is a Product does the same as for Feed
'    if newStreamName attaches to two sides ERROR
' MODIFIED function has been modify to work for 2.4 version of hysys
Public Function HYSYSreplaceAttachedStreamSpecial(ByRef op As HYSYS._IOperation, ByRef currentStreamName As String, ByRef newStreamName As String) As HYSYS.ProcessStream
	'case 1 and 2: easy
	Dim bdop As HYSYS.BackDoor = op
	Dim HysysVar, portVar, backdoorPaths As Object
	Dim i, arrIdx As Short
	Dim intlObjVar As HYSYS.InternalObjectVariable
	Dim intlObjFlVar As HYSYS.InternalObjectFlexVariable
	Dim newStream As HYSYS.ProcessStream, OutValue As Object
	' Each path is tried in order. A single-object variable matches on the stream name; an object
	' list matches on position.
	addToVariant(backdoorPaths, ":MaterialStream.500.[]")
	addToVariant(backdoorPaths, ":MaterialStream.503.[]")
	addToVariant(backdoorPaths, ":MaterialStream.502")
	addToVariant(backdoorPaths, ":MaterialStream.601")
	addToVariant(backdoorPaths, ":MaterialStream.602")
	addToVariant(backdoorPaths, ":MaterialStream.603")
	addToVariant(backdoorPaths, ":MaterialStream.604")
	addToVariant(backdoorPaths, ":MaterialStream.605")
	addToVariant(backdoorPaths, ":Stream.607.[]")
	
	' when the loop leaves, if i is beyond the list then there is no
	' attachment otherwise hysysvar is one of the following values
	For i = 0 To UBound(backdoorPaths)
        HysysVar = bdop.item(backdoorPaths(i))
		If Not HysysVar Is Nothing Then
			portVar = HysysVar.variable
			' Case 1.
	    	' when the attachment is a Property then
	    	' hysysVar has two values:
	    	'	1) is known (type boolean) to track when there is attachment at the port
            '	2) the pointer to the feedstream
			If TypeOf portVar Is HYSYS.InternalObjectVariable Then
				intlObjVar = portVar
				If intlObjVar.isKnown Then
                    ' A known port holding another stream moves on to the next path.
                    If Not sameString(intlObjVar.Object.name, currentStreamName) Then GoTo nextiteration
					Exit For
				End If
				' case 2.
			ElseIf TypeOf portVar Is HYSYS.InternalObjectFlexVariable Then
				intlObjFlVar = portVar
				HysysVar = intlObjFlVar.Objects
                arrIdx = findPosition(HysysVar, currentStreamName)
                If arrIdx >= 0 Then Exit For
			End If
		End If
nextiteration: 
	Next 
	
	If i > UBound(backdoorPaths) Then
		' When no path holds the stream, popup 100 is shown and Nothing is returned.
		popUpError(100, "Stream " & currentStreamName & " is not connected to column " & op.name)
		Exit Function
	End If
    ' An empty new name disconnects the port by writing Nothing.
    If Len(newStreamName) = 0 Then
        newStream = Nothing
    Else
        newStream = HYSYSfindStream(op.Flowsheet, newStreamName)
    End If

    If TypeOf portVar Is HYSYS.InternalObjectVariable Then
        intlObjVar.Object = newStream
    Else
        ' Only the matched position changes; the whole array is then written back through Objects.
        OutValue = intlObjFlVar.Objects
        OutValue(arrIdx) = newStream
        intlObjFlVar.Objects = OutValue
    End If
End Function

'----------------------------------------------------------------------
Private Sub setValueForReplacingAttachment(ByRef OutValue As Object, ByRef newStreamName As String)
	If Len(newStreamName) > 0 Then
		OutValue = newStreamName
	Else
        OutValue = Nothing
    End If
End Sub


'
' HYSYSreplaceAttachedStream
'	PURPOSE: For existing units, replace the specified attached stream with the
'		new stream. If new stream is not  specified then disconnect th original one.
'	Note 1: It seems that when we disconnect a stream from a unit the stream
'		is removed and no longer appear in the feedStreams list.
'	Note 2: when stream feect/product1 op1 is disconected and reconected to 
'		feed/product2 an error is produced
'	ASSUMPTIONS:
'		-All ports with name currentStreamName should be disconnected
'		-All ports to be connected to new stream are free
'	ALGORITHM
'	case 1: The atttached stream is inside a ColumnOp environment
'		Attachments is always null BUG REPORTED
'		- The actual attachment is diferent from Attachments
'		- Is not possible to modify the  attachments by disconecting streams
'	case 2: The atttached stream is in Feed or Product ports
'		- If the attachment is a feed:
'			- if it is not array:
'				- disconnectFeedAt(0), disconnectProduct(0)
'				- Connect new stream both to feeds and products
'			- else find position of attachedStream
'				- disconnect it
'				-connect the newstream at the same place
'		- if the atachment is a Product does the same as for Feed
'	if newStreamName attaches to two sides ERROR
'----------------------------------------------------------------------------
Public Function HYSYSreplaceAttachedStream(ByRef op As HYSYS._IOperation, ByRef currentStreamName As String, ByRef newStreamName As String) As HYSYS.ProcessStream
	Dim attachedAtLeastOnePort As Boolean
	Dim OutValue As Object
	setValueForReplacingAttachment(OutValue, newStreamName)
	attachedAtLeastOnePort = False 'default value
	On Error Resume Next ' helpful if setting False to a property doesn't work
	' Column operations and operations of type fractop go through the backdoor ports. Every other
	' operation is checked port by port below, and each port holding the stream gets OutValue.
	If TypeOf op Is HYSYS.ColumnOp Or sameString(op.TypeName, "fractop") Then
		HYSYSreplaceAttachedStream = HYSYSreplaceAttachedStreamSpecial(op, currentStreamName, newStreamName)
	Else
		' case 2.
		' Try to disconnect stream in Feeds port
		' note we will not find this stream BY NAME if the upstream stream is
		'  different from the feed stream.
		'	When a stream is not  attached should be Nothing,
		'	but when an stream that was not connected are set to nothing an
		'	variant error (13) is rised.
		If Not portIsAttachedTo(CObj(op).FeedStream, currentStreamName) Then GoTo cont_Product
		CObj(op).FeedStream = OutValue
		attachedAtLeastOnePort = True
cont_Product: 
		' that error is solved catching the error here
		If Not portIsAttachedTo(CObj(op).VapourProduct, currentStreamName) Then GoTo cont_otherProduct
		CObj(op).VapourProduct = OutValue
		attachedAtLeastOnePort = True
cont_otherProduct: 
		If Not portIsAttachedTo(CObj(op).LiquidProduct, currentStreamName) Then GoTo cont_Feed
		CObj(op).LiquidProduct = OutValue
		attachedAtLeastOnePort = True
cont_Feed: 
		If Not portIsAttachedTo(CObj(op).ProductStream, currentStreamName) Then GoTo cont_Optional1
		CObj(op).ProductStream = OutValue
		attachedAtLeastOnePort = True

cont_Optional1:
        If Not portIsAttachedTo(CObj(op).FeedStream, currentStreamName) Then GoTo cont_Optional2
        CObj(op).FeedStream = OutValue
        attachedAtLeastOnePort = True

cont_Optional2:
        If Not portIsAttachedTo(CObj(op).LightFeedstream, currentStreamName) Then GoTo cont_Optional3
        CObj(op).LightFeedstream = OutValue
        attachedAtLeastOnePort = True

cont_Optional3:
        If Not portIsAttachedTo(CObj(op).LiquidFeedStream, currentStreamName) Then GoTo cont_Optional4
        CObj(op).LiquidFeedStream = OutValue
        attachedAtLeastOnePort = True
cont_Optional4:
        If Not portIsAttachedTo(CObj(op).VapourFeedStream, currentStreamName) Then GoTo cont_Optional5
        CObj(op).VapourFeedStream = OutValue
        attachedAtLeastOnePort = True

cont_Optional5:
        If Not portIsAttachedTo(CObj(op).SolidProductStream, currentStreamName) Then GoTo cont_Optional6
        CObj(op).SolidProductStream = OutValue
        attachedAtLeastOnePort = True

cont_Optional6:
        If Not portIsAttachedTo(CObj(op).VapourStream, currentStreamName) Then GoTo cont_end
        CObj(op).VapourStream = OutValue
        attachedAtLeastOnePort = True

cont_end:
        ' Popup 100 appears only when no listed port holds a stream of that name.
        If Not attachedAtLeastOnePort Then
            popUpError(100, "Cannot find stream '" & currentStreamName & "' at any port of unit '" & op.name & "'")
        End If
    End If
End Function
Private Function portIsAttachedTo(ByRef strm As HYSYS.ProcessStream, ByRef currentStreamName As String) As Boolean
	portIsAttachedTo = False
	' An empty port is never a match.
	If strm Is Nothing Then Exit Function
	portIsAttachedTo = sameString(strm.name, currentStreamName)
End Function
'

' -----------------------------------------------------------------------
'      Find hysys objects
' -----------------------------------------------------------------------

Public Function HYSYSfindOperation(ByRef fl As HYSYS.Flowsheet, ByRef OpType As HYSYS.OperationClassification_enum, ByVal name As String) As HYSYS._IOperation
	Dim ops As HYSYS.Operations
	
	ops = fl.Item(OpType)
	' Checked by name first, so an absent operation returns Nothing instead of raising.
	If contains(ops.Names, name) Then
		HYSYSfindOperation = ops(name)
	End If
	
End Function
'basic find stream.  does not search in subflowsheets
Public Function HYSYSfindStream(ByRef fl As HYSYS.Flowsheet, ByRef name As String) As HYSYS.ProcessStream
	' Returns Nothing when the top-level flowsheet has no stream of that name.
	Dim s As HYSYS.Streams
	s = fl.Streams
	If contains(s.Names, name) Then
		HYSYSfindStream = s.item(name)
	End If
End Function

 
''' <summary>
''' Breadth-first search that starts at op itself, which is returned if its type name matches.
''' hpdFeed follows feeds to upstream operations; any other direction follows products downstream.
''' Returns Nothing when nothing matches.
''' </summary>
Public Function HYSYSfindFromOps(ByRef op As HYSYS._IOperation, ByRef dir_Renamed As HYSYSportDirection, ByRef OpTypename As String) As HYSYS._IOperation
	Dim q As New Collection
	Dim seen As New Collection
    Dim o As HYSYS._IOperation
	Dim s As HYSYS.ProcessStream
    On Error GoTo catchError
    q.Add(op)
    seen.Add(op, op.name)
    While q.Count > 0
        o = q(1)
        If sameString(o.TypeName, OpTypename) Then Return o
		' IIf evaluates both arguments, so both the attached feeds and the attached products are
		' read for every operation visited.
		For Each s In CType(IIf(dir_Renamed = HYSYSportDirection.hpdFeed, o.AttachedFeeds, o.AttachedProducts), HYSYS.FixedAttachments)
			For Each o In CType(IIf(dir_Renamed = HYSYSportDirection.hpdFeed, s.UpstreamOpers, s.DownstreamOpers), HYSYS.FixedAttachments)
				' An operation met before, through a recycle, is not queued again.
				If Not seen.Contains(o.name) Then seen.Add(o, o.name) : q.Add(o)
			Next o
		Next s
        ' The head of the queue is always item 1, and it is removed only after its neighbours are
        ' queued.
        q.Remove(1)
    End While
	Exit Function
catchError: 
    ' Error code 202.
    popUpError(MODULE_LAST_ERROR_CODE + 2, "UNEXPECTED_ERROR finding an '" & OpTypename & "' from operation '" & op.name)
End Function


 
Public Function HYSYSgetColumnStream(ByRef Col As HYSYS.ColumnOp, ByRef dir_Renamed As HYSYSportDirection, ByRef typ As HYSYSportType) As HYSYS.ProcessStream

	Dim c As HYSYS.ColumnFlowsheet
	Dim ffa As HYSYS.FixedAttachments, fa As HYSYS.Attachments
	Dim i As Short, idx As Short
	
	c = Col.ColumnFlowsheet
	' For feeds, the top port is the first attached feed and the bottom port the last one. With
	' three feeds, top gives index 0 and bottom index 2; with a single feed, bottom gives Nothing.
	If dir_Renamed = HYSYSportDirection.hpdFeed Then
		ffa = Col.AttachedFeeds
	Else
		Dim conns As HYSYS.InterFlowsheetConnections = Col.ProductConnections
		If typ = HYSYSportType.hpyTopOrVapor Then
			fa = c.VapourProducts
		Else
			fa = c.LiquidProducts
		End If
		' Products come from the first vapour or liquid product of the column subflowsheet, then
		' map through the product connections to the external stream in the parent flowsheet.
		If fa.Count > 0 Then
			HYSYSgetColumnStream = fa.Item(0)
			HYSYSgetColumnStream = conns.Item(HYSYSgetColumnStream.name).ExternalStream
		End If
		Exit Function
	End If


	i = ffa.Count
	idx = - 1 ' default index if -1 is not valid
	If typ = HYSYSportType.hpyTopOrVapor Then
		idx = 0
	ElseIf i > 1 Then 
		idx = i - 1
	End If
	If idx >= 0 Then
		HYSYSgetColumnStream = ffa.item(idx)
	End If
End Function


' disconnects all


Public Sub HYSYSdisconnectAll(ByRef operat As HYSYS._IOperation, ByRef dir_Renamed As HYSYSportDirection)
	Dim a As HYSYS.Attachments
	
	If dir_Renamed = HYSYSportDirection.hpdFeed Then
		a = CObj(operat).feeds
    Else
        a = CObj(operat).Products
	End If
	' RemoveAll is repeated until the collection reports zero entries.
	Do While a.Count > 0
		a.RemoveAll()
	Loop 
End Sub
Public Sub HYSYSsetSplitFraction(ByRef teeOp As HYSYS._IOperation, ByVal splitVals As Object)
	Dim ffv As HYSYS.InternalRealFlexVariable
	Dim i As Integer
	Dim foundUnmodifiable As Boolean
	
	ffv = CObj(teeOp).Splits
	normalizeVariant(splitVals)
	' Writable entries take the given fraction, except the last index, which is set empty when
	' every earlier entry was writable. For 0.2, 0.3, 0.5, all writable, this writes 0.2 and 0.3
	' and leaves the last empty. Once an entry is found not writable, the last one gets its
	' explicit value. Unwritable entries are left as they are.
	For i = 0 To varLength(splitVals) - 1
		If ffv.CanModify(i) Then
			If Not foundUnmodifiable And i = UBound(splitVals) Then
				ffv.Variables(i) = HYSYS.EmptyValue_enum.HEmpty
			Else
				ffv.Variables(i) = splitVals(i)
			End If
		Else
			foundUnmodifiable = True
		End If
	Next i
End Sub

'utility to find available hysys name when 
'in a unit, assign unit name automatically
Public Sub PutDefaultName(ByRef container As HYSYS.ExtnUnitOperationContainer, ByRef Code As String)
	Dim aOperations As HYSYS.Operations
    aOperations = container.Flowsheet.Operations()

    Dim bFound As Boolean
	Dim i As Integer
	Dim name As String
	Dim v As String
	
	On Error Resume Next
    Dim operNames() As String = aOperations.Names
	' Numbering starts at 100 and the first free name wins: with XT-100 taken, code XT gets
	' XT-101. Names compare case-sensitively, and the container's own current name counts as taken
	' when it is listed.
	i = 100
	
	Do 
		bFound = False
		name = Code & "-" & i
		For	Each v In aOperations.Names 
			'vendors can write his code here to check if there
			'Operation is unique:
			If v = name Then
				bFound = True
				Exit For
			End If
		Next v
		i = i + 1
	Loop While bFound
	On Error GoTo 0
	container.name = name
End Sub
'SUBFLOWSHEETS FUNCTIONS
'--------------------------------------------------------
'  gets all flowsheets in the case flowsheet
'-----------------------------------------------------------------
Public Function HYSYSgetSubflowsheets(ByRef simcase As HYSYS.SimulationCase, ByRef removeColumns As Boolean, ByRef recursive As Boolean) As Microsoft.VisualBasic.Collection
	Dim newc As Microsoft.VisualBasic.Collection
	Dim fl As HYSYS.Flowsheet
	Dim i As Short
	Dim fls As HYSYS.Flowsheets

	If recursive Then
		popUpError(100, "sorry, getSubflowsheets with recursive not implemented")
	End If
	newc = New Microsoft.VisualBasic.Collection

    fls = simcase.Flowsheet.Flowsheets
    ' With removeColumns set, only subflowsheets of type flowsht are kept; otherwise every direct
    ' child is returned.
    For i = 0 To fls.Count - 1
        fl = fls(i)
        ' handling of columns when removeColumns is false
        ' is performed in getAllObjects (AS_Utils.bas)
        If Not removeColumns Or fl.TypeName = "flowsht" Then
            newc.Add(fl)
        End If
    Next i
    HYSYSgetSubflowsheets = newc
End Function 

' setSpreadCell: set value of given cell of the optimizer spreadsheet
' Call setSpreadCell(simcase,"B18", "rng2")
Public Sub setSpreadCell(ByRef simcase As HYSYS.SimulationCase, ByRef celltag As String, ByRef value As Object)
	Dim oSpreadsheet As HYSYS.SpreadsheetOp, cell As HYSYS.SpreadsheetCell
	
	On Error GoTo catchError
    oSpreadsheet = getOptSpreadsheet(simcase)
    cell = oSpreadsheet.Cell(celltag)
    ' Only String and Double values are written; other numeric types such as Integer fall to popup
    ' 153.
    Select Case VarType(value)
        Case VariantType.String
            cell.CellText = value
        Case VariantType.Double
            cell.CellValue = value
            ' After writing, the value is read back. Above 1 % relative error it is rewritten
            ' times 100, so 0.25 becomes 25. A second mismatch shows popup 154 and leaves the
            ' scaled value in the cell.
            If CalcRelError(value, cell.CellValue) > 0.01 Then
                cell.CellValue = value * 100
                If CalcRelError(value, cell.CellValue) > 0.01 Then
                    popUpError(154, "Unit error when value " & value & "setting in cell " & celltag, "setSpreadCell")
                End If
            End If
        Case Else
            popUpError(153, "Setting unknown type value (" & variantToStrAlways(value) & _
                 "in cell " & celltag, "setSpreadCell")
    End Select
    Exit Sub
catchError:
    popUpError(118, "Cell " & celltag & " in Optimizer spreadsheet could not be modified", "setSpreadCell")
End Sub
Public Function getCellDoubleValue(ByRef cell As HYSYS.SpreadsheetCell, ByRef cellDescription As String) As Double
    Dim errMsg As String
    On Error GoTo catchError
    Dim errcode As Short
    ' -32767 is the result on every failure path.
    getCellDoubleValue = HYSYS.EmptyValue_enum.HEmpty
    ' Label or unknown cells give code 155, an invalid cell 169, and an imported variable that is
    ' invalid 170 or unknown 171.
    If cell.Type = HYSYS.SSCellTypeEnum_enum.ssctLabel Or cell.Type = HYSYS.SSCellTypeEnum_enum.ssctUnknown Then
        ' From here on, errors go to the caller instead of the handler below.
        On Error GoTo 0
        errcode = 155
        errMsg = "should contain a numeric value and it contains '" & cell.CellText & _
            "'. Please review that the HYSYS case fulfill the Extension requirements."
    ElseIf Not cell.IsValid Then
        errcode = 169
        errMsg = "Value of " & cellDescription & "in Optimizer spreadsheet is Invalid" & WHY_INVALID_MSG
    Else
        If cell.AttachmentType = HYSYS.SSCellAttachmentTypeEnum_enum.sscaImport Then
            If Not cell.Variable.IsValid Then
                errcode = 170
                errMsg = "Status of imported " & cellDescription & "in Optimizer spreadsheet is Invalid" & WHY_INVALID_MSG
            ElseIf Not cell.Variable.IsKnown Then
                errcode = 171
                errMsg = "Value of imported " & cellDescription & "in Optimizer spreadsheet is Unknown" & WHY_INVALID_MSG
            Else
                getCellDoubleValue = cell.Variable.value
            End If
        Else
            getCellDoubleValue = cell.CellValue
        End If
    End If
    If errcode > 0 Then
        ' An empty cellDescription suppresses the popup and just returns -32767.
        If Len(cellDescription) = 0 Then
            getCellDoubleValue = HYSYS.EmptyValue_enum.HEmpty
        Else
            popUpError(errcode, errMsg)
        End If
    End If
    Exit Function
catchError:
    popUpError(186, "Value of cell '" & cellDescription & "' in Optimizer spreadsheet is Unknown" & WHY_INVALID_MSG)
End Function
Public Function getSpreadCell(ByRef simcase As HYSYS.SimulationCase, ByRef celltag As String) As HYSYS.SpreadsheetCell
	On Error GoTo catchError
	' A missing spreadsheet shows popup 115 and then popup 185 here.
	getSpreadCell = getOptSpreadsheet(simcase).Cell(celltag)
	Exit Function
catchError: 
	popUpError(185, "Cell " & celltag & " was not found")
End Function

Private Function getOptSpreadsheet(ByRef simcase As HYSYS.SimulationCase) As HYSYS.SpreadsheetOp

    On Error GoTo catchError
    ' The spreadsheet is the logical operation named exactly "Optimizer - Spreadsheet". If it is
    ' absent, popup 115 shows and Nothing is returned.
    Return simcase.Flowsheet.Operations(HYSYS.OperationClassification_enum.oc_Logical).Item("Optimizer - Spreadsheet")
catchError:
    popUpError(115, "The current flowhsheet must have the Optimizer already configured")
End Function

Public Function HYSYSvarRealName(ByVal varName As String, ByRef outVarIndex As Short) As String
	Dim sp As Integer, en As Integer
	
	' For example, "Feed(Temp_3)" returns "Temp_3" and sets outVarIndex to 3. Without both
	' parentheses the trimmed name is returned and outVarIndex is untouched.
	HYSYSvarRealName = Trim(varName)
	sp = InStr(1, HYSYSvarRealName, "(", CompareMethod.Binary)
	en = InStrRev(HYSYSvarRealName, ")")
	If sp > 0 And en > 0 Then
		Dim n As Integer
		' The first underscore anywhere in the trimmed text is used. The text after it, up to the
		' last ")", must parse as Short, or CShort raises to the caller.
		n = InStr(1, HYSYSvarRealName, "_", CompareMethod.Binary)
		If n > 0 Then
			outVarIndex = CShort(Mid(HYSYSvarRealName, n + 1, en - n - 1))
		End If
		HYSYSvarRealName = Mid(HYSYSvarRealName, sp + 1, en - sp - 1)
	End If
End Function
End Module
End Namespace
