' Stand-in for the host program's type library HYSYS. It is not the host: it holds the types and
' members the extension uses, with values kept in the host's internal units (temperature C,
' pressure kPa, molar flow kgmole/s) and converted for the units the code names. A case's trace
' lines are kept so that a run can show them. Setting a variable whose TriggerSolve is on makes
' the container run the extension's Execute, as the host's solver would. Types that only unused
' utilities declare are bare declarations (HYSYSBare.vb).
Imports System.Collections.Generic

Namespace HYSYS

''' <summary>
''' Lets the extension's code run and be tested without the host program. Each
''' ExtnUnitOperationContainer reads its definition file and wraps every listed variable in an
''' InternalVariableWrapper, which sets itself as the variable's Owner. Writing the variable then
''' goes through Changed or the setter to OnVariableChanged. That calls the extension's
''' VariableChanged first, then Execute if the variable is an InternalRealVariable with TriggerSolve
''' set. The container does nothing until Extension is assigned. A SimulationCase builds its
''' Application and one Flowsheet. The Flowsheet holds the containers and the streams, and each
''' stream owns a Fluid. The Fluid keeps its temperature, pressure and flow in RealVariables, and
''' its molar fractions in a RealFlexVariable sized to the package's component count, with every
''' item unknown.
''' </summary>
Public Enum EmptyValue_enum
    HEmpty = -32767
End Enum

Public Enum UnitConversionType_enum
    uctUnitless = 0
    uctTemperature = 1
    uctPressure = 2
    uctMolarFlow = 3
End Enum

Public Enum OperationClassification_enum
    oc_All = 0
    oc_Logical = 1
End Enum

Public Enum StatusLevel_enum
    slOK = 0
    slWarning = 1
    slMissingInformation = 2
    slError = 3
End Enum

''' <summary>
''' What the host calls on an extension unit operation.
''' </summary>
Public Interface ExtnUnitOperation
    Sub Initialize(ByVal Container As ExtnUnitOperationContainer, ByVal IsRecalling As Boolean)
    Sub Execute(ByVal Forgetting As Boolean)
    Sub StatusQuery(ByVal Status As ObjectStatus)
    Sub VariableChanged(ByVal Variable As InternalVariableWrapper)
    Function VariableChanging(ByVal Variable As InternalVariableWrapper) As Boolean
    Sub Save()
    Sub View()
    Sub Terminate()
End Interface

''' <summary>
''' Converts between the units the code names and the host's internal unit of each kind.
''' </summary>
Friend Module Units
    Private Sub Find(ByVal unit As String, ByRef kind As UnitConversionType_enum, ByRef factor As Double, ByRef offset As Double)
        factor = 1
        offset = 0
        Select Case unit
            Case "", "unitless" : kind = UnitConversionType_enum.uctUnitless
            Case "C" : kind = UnitConversionType_enum.uctTemperature
            Case "K" : kind = UnitConversionType_enum.uctTemperature : offset = -273.15
            Case "kPa" : kind = UnitConversionType_enum.uctPressure
            Case "Pa" : kind = UnitConversionType_enum.uctPressure : factor = 0.001
            Case "kgmole/s" : kind = UnitConversionType_enum.uctMolarFlow
            Case "gmole/s" : kind = UnitConversionType_enum.uctMolarFlow : factor = 0.001
            Case "kgmole/h" : kind = UnitConversionType_enum.uctMolarFlow : factor = 1 / 3600
            Case Else : Throw New ArgumentException("Unknown unit " & unit)
        End Select
    End Sub

    Friend Function Kind(ByVal internalUnit As String) As UnitConversionType_enum
        Dim k As UnitConversionType_enum, f, o As Double
        Find(internalUnit, k, f, o)
        Return k
    End Function

    ''' <summary>
    ''' An empty unit means the value is already in the internal unit.
    ''' </summary>
    Friend Function ToInternal(ByVal v As Double, ByVal unit As String, ByVal internalUnit As String) As Double
        If unit = "" Then Return v
        Dim k As UnitConversionType_enum, f, o As Double
        Find(unit, k, f, o)
        If k <> Kind(internalUnit) Then Throw New ArgumentException("Unit " & unit & " does not fit a value in " & internalUnit)
        Return v * f + o
    End Function

    Friend Function FromInternal(ByVal v As Double, ByVal unit As String, ByVal internalUnit As String) As Double
        If unit = "" Then Return v
        Dim k As UnitConversionType_enum, f, o As Double
        Find(unit, k, f, o)
        If k <> Kind(internalUnit) Then Throw New ArgumentException("Unit " & unit & " does not fit a value in " & internalUnit)
        Return (v - o) / f
    End Function
End Module

''' <summary>
''' A variable of the extension: its wrapper tells the container when it changes.
''' </summary>
Friend Interface OwnedVariable
    Property Owner() As InternalVariableWrapper
End Interface

Public Class RealVariable
    Implements _IRoot
    Private m_value As Double = EmptyValue_enum.HEmpty
    Private ReadOnly m_unit As String

    Public Sub New(Optional ByVal internalUnit As String = "")
        m_unit = internalUnit
    End Sub

    Public Property Value() As Double
        Get
            Return m_value
        End Get
        Set(ByVal v As Double)
            m_value = v
            Changed()
        End Set
    End Property

    Protected Overridable Sub Changed()
    End Sub

    Public Function GetValue(ByVal unit As String) As Double
        If Not IsKnown Then Return EmptyValue_enum.HEmpty
        Return FromInternal(m_value, unit, m_unit)
    End Function

    Public Sub SetValue(ByVal v As Double, Optional ByVal unit As String = "")
        Value = ToInternal(v, unit, m_unit)
    End Sub

    Public ReadOnly Property IsKnown() As Boolean
        Get
            Return m_value <> EmptyValue_enum.HEmpty
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean Implements _IRoot.isValid
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property UnitConversionType() As UnitConversionType_enum
        Get
            Return Kind(m_unit)
        End Get
    End Property
End Class

Public Class RealFlexVariable
    Implements _IRoot
    Private m_values As Double() = New Double() {}
    Private ReadOnly m_unit As String

    Public Sub New(Optional ByVal internalUnit As String = "")
        m_unit = internalUnit
    End Sub

    Public Property Values() As Object
        Get
            Return m_values.Clone()
        End Get
        Set(ByVal v As Object)
            Dim n As Integer = varCount(v)
            Dim d(n - 1) As Double
            For i As Integer = 0 To n - 1
                d(i) = CDbl(v(LBound(v) + i))
            Next
            m_values = d
            Changed()
        End Set
    End Property

    Private Shared Function varCount(ByVal v As Object) As Integer
        If v Is Nothing Then Return 0
        Return UBound(v) - LBound(v) + 1
    End Function

    Protected Overridable Sub Changed()
    End Sub

    Public Function GetValues(ByVal unit As String) As Object
        Dim d(m_values.Length - 1) As Double
        For i As Integer = 0 To m_values.Length - 1
            d(i) = If(m_values(i) = EmptyValue_enum.HEmpty, m_values(i), FromInternal(m_values(i), unit, m_unit))
        Next
        Return d
    End Function

    Public Sub SetValues(ByVal v As Object, Optional ByVal unit As String = "")
        Dim d(varCount(v) - 1) As Double
        For i As Integer = 0 To d.Length - 1
            d(i) = ToInternal(CDbl(v(LBound(v) + i)), unit, m_unit)
        Next
        Values = d
    End Sub

    ''' <summary>
    ''' New items are unknown.
    ''' </summary>
    Public Sub SetBounds(ByVal n As Integer)
        Dim old As Integer = m_values.Length
        ReDim Preserve m_values(n - 1)
        For i As Integer = old To n - 1
            m_values(i) = EmptyValue_enum.HEmpty
        Next
    End Sub

    Protected Sub SetItem(ByVal i As Integer, ByVal v As Double)
        m_values(i) = v
        Changed()
    End Sub

    Public ReadOnly Property IsKnown() As Object
        Get
            Dim k(m_values.Length - 1) As Boolean
            For i As Integer = 0 To m_values.Length - 1
                k(i) = m_values(i) <> EmptyValue_enum.HEmpty
            Next
            Return k
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean Implements _IRoot.isValid
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property UnitConversionType() As Object
        Get
            Dim k(m_values.Length - 1) As UnitConversionType_enum
            For i As Integer = 0 To m_values.Length - 1
                k(i) = Kind(m_unit)
            Next
            Return k
        End Get
    End Property
End Class

''' <summary>
''' A real variable of the extension, held by its container.
''' </summary>
Public Class InternalRealVariable
    Inherits RealVariable
    Implements OwnedVariable
    Friend Property Owner As InternalVariableWrapper Implements OwnedVariable.Owner
    Public Property TriggerSolve As Boolean

    Protected Overrides Sub Changed()
        If Owner IsNot Nothing Then Owner.Container.OnVariableChanged(Owner)
    End Sub
End Class

Public Class InternalRealFlexVariable
    Inherits RealFlexVariable
    Implements OwnedVariable
    Friend Property Owner As InternalVariableWrapper Implements OwnedVariable.Owner

    Public ReadOnly Property CanModify(ByVal i As Integer) As Boolean
        Get
            Return True
        End Get
    End Property

    Public WriteOnly Property Variables(ByVal i As Integer) As Double
        Set(ByVal v As Double)
            SetItem(i, v)
        End Set
    End Property

    Protected Overrides Sub Changed()
        If Owner IsNot Nothing Then Owner.Container.OnVariableChanged(Owner)
    End Sub
End Class

Public Class InternalTextVariable
    Implements _IRoot, OwnedVariable
    Friend Property Owner As InternalVariableWrapper Implements OwnedVariable.Owner
    Private m_value As String

    Public Property Value() As String
        Get
            Return m_value
        End Get
        Set(ByVal v As String)
            m_value = v
            If Owner IsNot Nothing Then Owner.Container.OnVariableChanged(Owner)
        End Set
    End Property

    Public ReadOnly Property IsKnown() As Boolean
        Get
            Return m_value IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean Implements _IRoot.isValid
        Get
            Return True
        End Get
    End Property
End Class

Public Class InternalVariableWrapper
    Private ReadOnly m_name As String
    Private ReadOnly m_variable As Object
    Friend ReadOnly Container As ExtnUnitOperationContainer

    Friend Sub New(ByVal name As String, ByVal variable As Object, ByVal container As ExtnUnitOperationContainer)
        m_name = name
        m_variable = variable
        Me.Container = container
        CType(variable, OwnedVariable).Owner = Me
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property Variable() As Object
        Get
            Return m_variable
        End Get
    End Property
End Class

''' <summary>
''' Holds an extension in a flowsheet: its name and the variables that its definition file lists,
''' one a line as "kind name" with kind Text, Real or RealFlex.
''' </summary>
Public Class ExtnUnitOperationContainer
    Private m_name As String
    Private ReadOnly m_flowsheet As Flowsheet
    Private ReadOnly m_variables As New Dictionary(Of String, InternalVariableWrapper)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' The extension the host created for this operation; it hears of changed variables.
    ''' </summary>
    Public Property Extension As ExtnUnitOperation

    Public Sub New(ByVal flowsheet As Flowsheet, ByVal definitionFile As String)
        m_flowsheet = flowsheet
        flowsheet.AddOperation(Me)
        For Each line As String In IO.File.ReadAllLines(definitionFile)
            Dim parts As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length <> 2 Then Continue For
            Dim v As Object
            Select Case parts(0)
                Case "Text" : v = New InternalTextVariable()
                Case "Real" : v = New InternalRealVariable()
                Case "RealFlex" : v = New InternalRealFlexVariable()
                Case Else : Throw New IO.InvalidDataException("Unknown kind of variable: " & line)
            End Select
            m_variables(parts(1)) = New InternalVariableWrapper(parts(1), v, Me)
        Next
    End Sub

    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(ByVal v As String)
            m_name = v
        End Set
    End Property

    Public ReadOnly Property Flowsheet() As Flowsheet
        Get
            Return m_flowsheet
        End Get
    End Property

    Public ReadOnly Property SimulationCase() As SimulationCase
        Get
            Return m_flowsheet.SimulationCase
        End Get
    End Property

    Public Function FindVariable(ByVal varName As String) As InternalVariableWrapper
        If Not m_variables.ContainsKey(varName) Then Throw New KeyNotFoundException("No variable " & varName)
        Return m_variables(varName)
    End Function

    ''' <summary>
    ''' The host would update its live variables here; the stand-in has nothing pending.
    ''' </summary>
    Public Sub WaitForTurn()
    End Sub

    Friend Sub OnVariableChanged(ByVal w As InternalVariableWrapper)
        If Extension Is Nothing Then Exit Sub
        Extension.VariableChanged(w)
        Dim rv As InternalRealVariable = TryCast(w.Variable, InternalRealVariable)
        If rv IsNot Nothing AndAlso rv.TriggerSolve Then Extension.Execute(False)
    End Sub
End Class

''' <summary>
''' Collects what an extension tells the host in StatusQuery.
''' </summary>
Public Class ObjectStatus
    Public ReadOnly Conditions As New List(Of KeyValuePair(Of StatusLevel_enum, String))

    Public Sub AddStatusCondition(ByVal level As StatusLevel_enum, ByVal code As Integer, ByVal message As String)
        Conditions.Add(New KeyValuePair(Of StatusLevel_enum, String)(level, message))
    End Sub
End Class

Public Class Application
    Private ReadOnly m_case As SimulationCase
    Private ReadOnly m_build As Integer

    Friend Sub New(ByVal simCase As SimulationCase, ByVal buildNumber As Integer)
        m_case = simCase
        m_build = buildNumber
    End Sub

    Public ReadOnly Property ActiveDocument() As SimulationCase
        Get
            Return m_case
        End Get
    End Property

    Public ReadOnly Property BuildNumber() As Integer
        Get
            Return m_build
        End Get
    End Property

    Public ReadOnly Property UnitConversionSetManager() As UnitConversionSetManager
        Get
            ' This stub gives Nothing, where the host returns its unit conversion set manager, so
            ' any call made through this property fails here.
            Return Nothing
        End Get
    End Property
End Class

Public Class SimulationCase
    Private ReadOnly m_app As Application
    Private ReadOnly m_flowsheet As Flowsheet
    Public ReadOnly TraceLines As New List(Of String)

    Public Sub New(ByVal package As FluidPackage, Optional ByVal buildNumber As Integer = 0)
        m_app = New Application(Me, buildNumber)
        m_flowsheet = New Flowsheet(Me, package)
    End Sub

    Public ReadOnly Property Application() As Application
        Get
            Return m_app
        End Get
    End Property

    Public ReadOnly Property Flowsheet() As Flowsheet
        Get
            Return m_flowsheet
        End Get
    End Property

    Public Sub Trace(ByVal text As String, ByVal flag As Boolean)
        TraceLines.Add(text)
    End Sub

    Public ReadOnly Property UtilityObjects() As Object
        Get
            ' This stub gives Nothing, unlike the host, which returns the case's collection of
            ' utility objects.
            Return Nothing
        End Get
    End Property
End Class

Public Class Flowsheet
    Private ReadOnly m_case As SimulationCase
    Private ReadOnly m_package As FluidPackage
    Private ReadOnly m_streams As New List(Of ProcessStream)
    Private ReadOnly m_operations As New List(Of ExtnUnitOperationContainer)

    Friend Sub New(ByVal simCase As SimulationCase, ByVal package As FluidPackage)
        m_case = simCase
        m_package = package
    End Sub

    Friend ReadOnly Property SimulationCase() As SimulationCase
        Get
            Return m_case
        End Get
    End Property

    Friend Sub AddOperation(ByVal op As ExtnUnitOperationContainer)
        m_operations.Add(op)
    End Sub

    ''' <summary>
    ''' A material stream of the flowsheet's fluid package, its state unknown.
    ''' </summary>
    Public Function AddMaterialStream(ByVal name As String) As ProcessStream
        Dim s As New ProcessStream(name, m_package)
        m_streams.Add(s)
        Return s
    End Function

    Public Sub RemoveStream(ByVal name As String)
        m_streams.RemoveAll(Function(s) s.Name = name)
    End Sub

    Public ReadOnly Property Streams() As Streams
        Get
            Return New Streams(m_streams)
        End Get
    End Property

    ''' <summary>
    ''' The extension operations count as unit operations, so none is logical.
    ''' </summary>
    Public Function Operations(Optional ByVal classification As OperationClassification_enum = OperationClassification_enum.oc_All) As Operations
        Dim ops As New Dictionary(Of String, Object)
        If classification = OperationClassification_enum.oc_All Then
            For Each op As ExtnUnitOperationContainer In m_operations
                If op.Name IsNot Nothing Then ops(op.Name) = op
            Next
        End If
        Return New Operations(ops)
    End Function

    Public ReadOnly Property Item(ByVal classification As OperationClassification_enum) As Operations
        Get
            Return Operations(classification)
        End Get
    End Property

    Public ReadOnly Property FluidPackage() As FluidPackage
        Get
            Return m_package
        End Get
    End Property

    Public ReadOnly Property TypeName() As String
        Get
            Return "Flowsheet"
        End Get
    End Property

    Public ReadOnly Property Flowsheets() As Flowsheets
        Get
            ' This stub gives Nothing, where the host returns the collection of the flowsheet's
            ' subflowsheets.
            Return Nothing
        End Get
    End Property
End Class

Public Class Streams
    Private ReadOnly m_streams As List(Of ProcessStream)

    Friend Sub New(ByVal streams As List(Of ProcessStream))
        m_streams = streams
    End Sub

    Public ReadOnly Property Names() As String()
        Get
            Return m_streams.ConvertAll(Function(s) s.Name).ToArray()
        End Get
    End Property

    ''' <summary>
    ''' A name that is no stream raises, as the host's collections do.
    ''' </summary>
    Public ReadOnly Property Item(ByVal name As String) As ProcessStream
        Get
            Dim found As ProcessStream = m_streams.Find(Function(s) s.Name = name)
            If found Is Nothing Then Throw New ArgumentException("No item " & name)
            Return found
        End Get
    End Property
End Class

Public Class Operations
    Private ReadOnly m_ops As Dictionary(Of String, Object)

    Friend Sub New(ByVal ops As Dictionary(Of String, Object))
        m_ops = ops
    End Sub

    Public ReadOnly Property Names() As String()
        Get
            Return New List(Of String)(m_ops.Keys).ToArray()
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return m_ops(name)
        End Get
    End Property
End Class

Public Class ProcessStream
    Private ReadOnly m_fluid As Fluid

    Friend Sub New(ByVal name As String, ByVal package As FluidPackage)
        m_fluid = New Fluid(name, package)
    End Sub

    Public Property Name() As String
        Get
            Return m_fluid.Name
        End Get
        Set(ByVal v As String)
            m_fluid.Name = v
        End Set
    End Property

    ''' <summary>
    ''' A copy of the stream's fluid: changing it leaves the stream as it is.
    ''' </summary>
    Public Function DuplicateFluid() As Fluid
        Return m_fluid.Duplicate()
    End Function

    Public ReadOnly Property Temperature() As RealVariable
        Get
            Return m_fluid.Temperature
        End Get
    End Property

    Public ReadOnly Property Pressure() As RealVariable
        Get
            Return m_fluid.Pressure
        End Get
    End Property

    Public ReadOnly Property MolarFlow() As RealVariable
        Get
            Return m_fluid.MolarFlow
        End Get
    End Property

    Public ReadOnly Property MolarFractions() As RealFlexVariable
        Get
            Return m_fluid.MolarFractions
        End Get
    End Property

    Public ReadOnly Property UpstreamOpers() As Object
        Get
            ' This stub gives Nothing, unlike the host, which returns the operations attached
            ' upstream of the stream. DownstreamOpers below does the same.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property DownstreamOpers() As Object
        Get
            Return Nothing
        End Get
    End Property
End Class

Public Class Fluid
    Public Property Name As String
    Private ReadOnly m_package As FluidPackage
    Public ReadOnly Property Temperature As New RealVariable("C")
    Public ReadOnly Property Pressure As New RealVariable("kPa")
    Public ReadOnly Property MolarFlow As New RealVariable("kgmole/s")
    Public ReadOnly Property MolarFractions As New RealFlexVariable()

    Friend Sub New(ByVal name As String, ByVal package As FluidPackage)
        Me.Name = name
        m_package = package
        MolarFractions.SetBounds(package.Components.Count)
    End Sub

    Public Function Duplicate() As Fluid
        Dim f As New Fluid(Name, m_package)
        f.Temperature.Value = Temperature.Value
        f.Pressure.Value = Pressure.Value
        f.MolarFlow.Value = MolarFlow.Value
        f.MolarFractions.Values = MolarFractions.Values
        Return f
    End Function

    Public ReadOnly Property Components() As Components
        Get
            Return m_package.Components
        End Get
    End Property

    ''' <summary>
    ''' The stand-in does not split a fluid into phases.
    ''' </summary>
    Public ReadOnly Property FluidPhases() As FluidPhases
        Get
            Return New FluidPhases()
        End Get
    End Property

    Public ReadOnly Property FluidPackage() As FluidPackage
        Get
            Return m_package
        End Get
    End Property

    Public ReadOnly Property TemperatureValue() As Double
        Get
            Return Temperature.Value
        End Get
    End Property

    Public ReadOnly Property PressureValue() As Double
        Get
            Return Pressure.Value
        End Get
    End Property

    ' The stand-in has no flash: a fluid is never flashed and what a flash gives stays unknown.
    Public ReadOnly Property FlashStatus As FlashStatus_enum = FlashStatus_enum.fsNotFlashed
    Public ReadOnly Property MolecularWeightValue As Double = EmptyValue_enum.HEmpty
    Public ReadOnly Property VapourFraction As New RealVariable()
    Public ReadOnly Property LiquidFraction As New RealVariable()

    Public Function EquilibriumFlash() As Integer
        ' This stub returns 1 and leaves the fluid untouched, where the host runs a flash and
        ' updates the fluid's state.
        Return 1
    End Function

    Public ReadOnly Property Application() As Object
        Get
            Return Nothing
        End Get
    End Property
End Class

Public Class FluidPhases
    Implements IEnumerable
    Private ReadOnly m_phases As New List(Of FluidPhase)

    Public ReadOnly Property Count() As Integer
        Get
            Return m_phases.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_phases.GetEnumerator()
    End Function
End Class

Public Class FluidPackage
    Private ReadOnly m_components As Components
    Private ReadOnly m_propertyPackage As PropPackage

    Public Sub New(ByVal name As String, ByVal componentNames As String())
        m_components = New Components(componentNames)
        m_propertyPackage = New PropPackage(name)
    End Sub

    Public ReadOnly Property Components() As Components
        Get
            Return m_components
        End Get
    End Property

    Public ReadOnly Property PropertyPackage() As PropPackage
        Get
            Return m_propertyPackage
        End Get
    End Property
End Class

Public Class PropPackage
    Private ReadOnly m_typeName As String

    Friend Sub New(ByVal typeName As String)
        m_typeName = typeName
    End Sub

    Public ReadOnly Property TypeName() As String
        Get
            Return m_typeName
        End Get
    End Property
End Class

Public Class Components
    Private ReadOnly m_items As New List(Of Component)

    Friend Sub New(ByVal names As String())
        For i As Integer = 0 To names.Length - 1
            m_items.Add(New Component(names(i), i + 1))
        Next
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal i As Integer) As Component
        Get
            Return m_items(i)
        End Get
    End Property
End Class

Public Class Component
    Private ReadOnly m_name As String
    Private ReadOnly m_id As Integer

    Friend Sub New(ByVal name As String, ByVal id As Integer)
        m_name = name
        m_id = id
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property IDNumber() As Integer
        Get
            Return m_id
        End Get
    End Property

    ' Constants that only unused utilities read; the stand-in leaves them unknown.
    Public ReadOnly Property MolecularWeightValue As Double = EmptyValue_enum.HEmpty
    Public ReadOnly Property NormalBoilingPointValue As Double = EmptyValue_enum.HEmpty
    Public ReadOnly Property DipoleMomentValue As Double = EmptyValue_enum.HEmpty
    Public ReadOnly Property RadiusOfGyrationValue As Double = EmptyValue_enum.HEmpty
    Public ReadOnly Property Formula As String = ""
    Public ReadOnly Property MolecularWeight As New RealVariable()
    Public ReadOnly Property StdLiquidDensity As New RealVariable()
    Public ReadOnly Property HeatOfFormation As New RealVariable()
    Public ReadOnly Property Acentricity As New RealVariable()
    Public ReadOnly Property CriticalTemperature As New RealVariable("C")
    Public ReadOnly Property CriticalPressure As New RealVariable("kPa")
    Public ReadOnly Property CriticalVolume As New RealVariable()
End Class

End Namespace
