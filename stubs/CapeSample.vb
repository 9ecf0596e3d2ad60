' Stand-in for a CAPE-OPEN 1.1 unit operation of the kind users plug in, written from the
' extension's calls: a splitter with an inlet port Feed and outlet ports Product1 and Product2, and
' parameters of all five types. Its own editor is not rebuilt: Edit returns 0.
Imports System.Collections.Generic
Imports CAPEOPEN

Namespace CapeSample

''' <summary>
''' A CAPE-OPEN collection: items by 1-based index or by name.
''' </summary>
Public Class CapeCollection
    Implements ICapeCollection
    Private ReadOnly m_items As New List(Of ICapeIdentification)

    Friend Sub Add(ByVal item As ICapeIdentification)
        m_items.Add(item)
    End Sub

    Public Function Item(ByVal id As Object) As Object Implements ICapeCollection.Item
        If TypeOf id Is String Then
            Dim found As ICapeIdentification = m_items.Find(Function(i) i.ComponentName = CStr(id))
            If found Is Nothing Then Throw New ArgumentException("No item " & CStr(id))
            Return found
        End If
        Return m_items(CInt(id) - 1)
    End Function

    Public Function Count() As Integer Implements ICapeCollection.Count
        Return m_items.Count
    End Function
End Class

Public Class UnitPort
    Implements ICapeUnitPort, ICapeIdentification
    Private ReadOnly m_owner As Splitter
    Private ReadOnly m_direction As CapePortDirection
    Private m_connected As Object

    Friend Sub New(ByVal owner As Splitter, ByVal name As String, ByVal direction As CapePortDirection, ByVal description As String)
        m_owner = owner
        ComponentName = name
        m_direction = direction
        ComponentDescription = description
    End Sub

    Public Property ComponentName As String Implements ICapeIdentification.ComponentName
    Public Property ComponentDescription As String Implements ICapeIdentification.ComponentDescription

    Public ReadOnly Property portType() As CapePortType Implements ICapeUnitPort.portType
        Get
            Return CapePortType.CAPE_MATERIAL
        End Get
    End Property

    Public ReadOnly Property direction() As CapePortDirection Implements ICapeUnitPort.direction
        Get
            Return m_direction
        End Get
    End Property

    Public ReadOnly Property connectedObject() As Object Implements ICapeUnitPort.connectedObject
        Get
            Return m_connected
        End Get
    End Property

    Public Sub Connect(ByVal objectToConnect As Object) Implements ICapeUnitPort.Connect
        If m_connected IsNot Nothing Then Throw New InvalidOperationException("Port " & ComponentName & " is already connected")
        If Not TypeOf objectToConnect Is ICapeThermoMaterial Then Throw New ArgumentException("Port " & ComponentName & " takes a thermo material object")
        m_connected = objectToConnect
        m_owner.Invalidate()
    End Sub

    Public Sub Disconnect() Implements ICapeUnitPort.Disconnect
        m_connected = Nothing
        m_owner.Invalidate()
    End Sub
End Class

''' <summary>
''' What a parameter specification does beside its CAPE-OPEN members: convert a value to its type
''' and tell what is wrong with one ("" when nothing is).
''' </summary>
Public MustInherit Class ParameterSpec
    Implements ICapeParameterSpec

    Public MustOverride ReadOnly Property Type() As CapeParamType Implements ICapeParameterSpec.Type
    Friend MustOverride ReadOnly Property DefaultObject() As Object
    Friend MustOverride Function Convert(ByVal value As Object) As Object
    Friend MustOverride Function Check(ByVal value As Object) As String
End Class

Public Class RealSpec
    Inherits ParameterSpec
    Implements ICapeRealParameterSpec
    Private ReadOnly m_lower, m_upper, m_default As Double

    Friend Sub New(ByVal lower As Double, ByVal upper As Double, ByVal defaultValue As Double)
        m_lower = lower
        m_upper = upper
        m_default = defaultValue
    End Sub

    Public Overrides ReadOnly Property Type() As CapeParamType
        Get
            Return CapeParamType.CAPE_REAL
        End Get
    End Property

    Public ReadOnly Property DefaultValue() As Double Implements ICapeRealParameterSpec.DefaultValue
        Get
            Return m_default
        End Get
    End Property

    Public ReadOnly Property LowerBound() As Double Implements ICapeRealParameterSpec.LowerBound
        Get
            Return m_lower
        End Get
    End Property

    Public ReadOnly Property UpperBound() As Double Implements ICapeRealParameterSpec.UpperBound
        Get
            Return m_upper
        End Get
    End Property

    Friend Overrides ReadOnly Property DefaultObject() As Object
        Get
            Return m_default
        End Get
    End Property

    Friend Overrides Function Convert(ByVal value As Object) As Object
        Return CDbl(value)
    End Function

    Friend Overrides Function Check(ByVal value As Object) As String
        If value < m_lower Or value > m_upper Then Return value & " is out of the bounds " & m_lower & " to " & m_upper
        Return ""
    End Function
End Class

Public Class IntegerSpec
    Inherits ParameterSpec
    Implements ICapeIntegerParameterSpec
    Private ReadOnly m_lower, m_upper, m_default As Integer

    Friend Sub New(ByVal lower As Integer, ByVal upper As Integer, ByVal defaultValue As Integer)
        m_lower = lower
        m_upper = upper
        m_default = defaultValue
    End Sub

    Public Overrides ReadOnly Property Type() As CapeParamType
        Get
            Return CapeParamType.CAPE_INT
        End Get
    End Property

    Public ReadOnly Property DefaultValue() As Integer Implements ICapeIntegerParameterSpec.DefaultValue
        Get
            Return m_default
        End Get
    End Property

    Public ReadOnly Property LowerBound() As Integer Implements ICapeIntegerParameterSpec.LowerBound
        Get
            Return m_lower
        End Get
    End Property

    Public ReadOnly Property UpperBound() As Integer Implements ICapeIntegerParameterSpec.UpperBound
        Get
            Return m_upper
        End Get
    End Property

    Friend Overrides ReadOnly Property DefaultObject() As Object
        Get
            Return m_default
        End Get
    End Property

    Friend Overrides Function Convert(ByVal value As Object) As Object
        Return CInt(value)
    End Function

    Friend Overrides Function Check(ByVal value As Object) As String
        If value < m_lower Or value > m_upper Then Return value & " is out of the bounds " & m_lower & " to " & m_upper
        Return ""
    End Function
End Class

Public Class BooleanSpec
    Inherits ParameterSpec
    Implements ICapeBooleanParameterSpec
    Private ReadOnly m_default As Boolean

    Friend Sub New(ByVal defaultValue As Boolean)
        m_default = defaultValue
    End Sub

    Public Overrides ReadOnly Property Type() As CapeParamType
        Get
            Return CapeParamType.CAPE_BOOLEAN
        End Get
    End Property

    Public ReadOnly Property DefaultValue() As Boolean Implements ICapeBooleanParameterSpec.DefaultValue
        Get
            Return m_default
        End Get
    End Property

    Friend Overrides ReadOnly Property DefaultObject() As Object
        Get
            Return m_default
        End Get
    End Property

    Friend Overrides Function Convert(ByVal value As Object) As Object
        Return CBool(value)
    End Function

    Friend Overrides Function Check(ByVal value As Object) As String
        Return ""
    End Function
End Class

Public Class OptionSpec
    Inherits ParameterSpec
    Implements ICapeOptionParameterSpec
    Private ReadOnly m_options As String()
    Private ReadOnly m_default As String

    Friend Sub New(ByVal options As String(), ByVal defaultValue As String)
        m_options = options
        m_default = defaultValue
    End Sub

    Public Overrides ReadOnly Property Type() As CapeParamType
        Get
            Return CapeParamType.CAPE_OPTION
        End Get
    End Property

    Public ReadOnly Property DefaultValue() As String Implements ICapeOptionParameterSpec.DefaultValue
        Get
            Return m_default
        End Get
    End Property

    Public ReadOnly Property OptionList() As Object Implements ICapeOptionParameterSpec.OptionList
        Get
            Return m_options.Clone()
        End Get
    End Property

    Friend Overrides ReadOnly Property DefaultObject() As Object
        Get
            Return m_default
        End Get
    End Property

    Friend Overrides Function Convert(ByVal value As Object) As Object
        Return CStr(value)
    End Function

    Friend Overrides Function Check(ByVal value As Object) As String
        If Array.IndexOf(m_options, value) < 0 Then Return value & " is not one of " & String.Join(", ", m_options)
        Return ""
    End Function
End Class

''' <summary>
''' A one-dimensional array of real items, at most maxSize long; with a required sum the items must
''' add up to it.
''' </summary>
Public Class RealArraySpec
    Inherits ParameterSpec
    Implements ICapeArrayParameterSpec
    Private ReadOnly m_items As Object()
    Private ReadOnly m_default As Double()
    Private ReadOnly m_requiredSum As Double?

    Friend Sub New(ByVal maxSize As Integer, ByVal lower As Double, ByVal upper As Double, ByVal defaultValue As Double(), ByVal requiredSum As Double?)
        m_default = defaultValue
        m_requiredSum = requiredSum
        m_items = New Object(maxSize - 1) {}
        For i As Integer = 0 To maxSize - 1
            m_items(i) = New RealSpec(lower, upper, If(i < defaultValue.Length, defaultValue(i), 0))
        Next
    End Sub

    Public Overrides ReadOnly Property Type() As CapeParamType
        Get
            Return CapeParamType.CAPE_ARRAY
        End Get
    End Property

    Public ReadOnly Property NumDimensions() As Integer Implements ICapeArrayParameterSpec.NumDimensions
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' The largest number of items.
    ''' </summary>
    Public ReadOnly Property Size() As Object Implements ICapeArrayParameterSpec.Size
        Get
            Return New Integer() {m_items.Length}
        End Get
    End Property

    Public ReadOnly Property ItemsSpecifications() As Object Implements ICapeArrayParameterSpec.ItemsSpecifications
        Get
            Return m_items.Clone()
        End Get
    End Property

    Public Function Validate(ByVal value As Object, ByRef message As Object) As Object Implements ICapeArrayParameterSpec.Validate
        message = Check(Convert(value))
        Return message = ""
    End Function

    Friend Overrides ReadOnly Property DefaultObject() As Object
        Get
            Return m_default.Clone()
        End Get
    End Property

    Friend Overrides Function Convert(ByVal value As Object) As Object
        Dim d(UBound(value) - LBound(value)) As Double
        For i As Integer = 0 To d.Length - 1
            d(i) = CDbl(value(LBound(value) + i))
        Next
        Return d
    End Function

    Friend Overrides Function Check(ByVal value As Object) As String
        Dim d As Double() = value
        If d.Length = 0 Or d.Length > m_items.Length Then Return "it needs 1 to " & m_items.Length & " items"
        Dim sum As Double
        For i As Integer = 0 To d.Length - 1
            Dim msg As String = CType(m_items(i), RealSpec).Check(d(i))
            If msg <> "" Then Return "item " & i & ": " & msg
            sum += d(i)
        Next
        If m_requiredSum.HasValue AndAlso Math.Abs(sum - m_requiredSum.Value) > 0.000000001 Then
            Return "the items sum to " & sum & " instead of " & m_requiredSum.Value
        End If
        Return ""
    End Function
End Class

Public Class Parameter
    Implements ICapeParameter, ICapeIdentification
    Private ReadOnly m_owner As Splitter
    Private ReadOnly m_spec As ParameterSpec
    Private m_value As Object
    Private m_status As CapeValidationStatus = CapeValidationStatus.CAPE_NOT_VALIDATED

    Friend Sub New(ByVal owner As Splitter, ByVal name As String, ByVal description As String, ByVal spec As ParameterSpec)
        m_owner = owner
        ComponentName = name
        ComponentDescription = description
        m_spec = spec
        m_value = spec.DefaultObject
    End Sub

    Public Property ComponentName As String Implements ICapeIdentification.ComponentName
    Public Property ComponentDescription As String Implements ICapeIdentification.ComponentDescription
    Public Property Mode As CapeParamMode = CapeParamMode.CAPE_INPUT Implements ICapeParameter.Mode

    Public ReadOnly Property Specification() As Object Implements ICapeParameter.Specification
        Get
            Return m_spec
        End Get
    End Property

    ''' <summary>
    ''' A new value is converted to the parameter's type and waits to be validated.
    ''' </summary>
    Public Property value() As Object Implements ICapeParameter.value
        Get
            If TypeOf m_value Is Array Then Return CType(m_value, Array).Clone()
            Return m_value
        End Get
        Set(ByVal v As Object)
            m_value = m_spec.Convert(v)
            m_status = CapeValidationStatus.CAPE_NOT_VALIDATED
            m_owner.Invalidate()
        End Set
    End Property

    Public ReadOnly Property ValStatus() As CapeValidationStatus Implements ICapeParameter.ValStatus
        Get
            Return m_status
        End Get
    End Property

    Public Function Validate(ByRef message As String) As Boolean Implements ICapeParameter.Validate
        message = m_spec.Check(m_value)
        m_status = If(message = "", CapeValidationStatus.CAPE_VALID, CapeValidationStatus.CAPE_INVALID)
        Return message = ""
    End Function

    Public Sub Reset() Implements ICapeParameter.Reset
        value = m_spec.DefaultObject
    End Sub
End Class

''' <summary>
''' Splits its feed into two products by the split fractions, at the feed's temperature and
''' composition and the feed's pressure less the pressure drop.
''' </summary>
<System.Runtime.InteropServices.ProgId("CapeSample.Splitter")>
Public Class Splitter
    Implements ICapeUnit, ICapeUtilities, ICapeIdentification, ICapeUnitReport, ECapeRoot, ECapeUser

    Private Const SUMMARY_REPORT As String = "Summary"
    Private m_name As String = "Splitter"
    Private ReadOnly m_ports As New CapeCollection
    Private ReadOnly m_params As New CapeCollection
    Private m_status As CapeValidationStatus = CapeValidationStatus.CAPE_NOT_VALIDATED
    Private m_selectedReport As String = SUMMARY_REPORT
    ''' <summary>
    ''' Flow (mol/s), temperature (K) and pressure (Pa) of the feed and each product at the last
    ''' calculation, and the composition; Nothing before one.
    ''' </summary>
    Private m_lastFlows As Double()
    Private m_lastT As Double
    Private m_lastP As Double()
    Private m_lastComposition As Double()
    Private m_errorOperation As String
    Private m_errorDescription As String

    Public Sub New()
        m_ports.Add(New UnitPort(Me, "Feed", CapePortDirection.CAPE_INLET, "Material to split"))
        m_ports.Add(New UnitPort(Me, "Product1", CapePortDirection.CAPE_OUTLET, "First product"))
        m_ports.Add(New UnitPort(Me, "Product2", CapePortDirection.CAPE_OUTLET, "Second product"))
        m_params.Add(New Parameter(Me, "PressureDrop", "Pressure drop from the feed to the products, Pa", New RealSpec(0, 1000000, 0)))
        m_params.Add(New Parameter(Me, "ReportDecimals", "Decimals of the numbers in the report", New IntegerSpec(0, 10, 3)))
        m_params.Add(New Parameter(Me, "ReportComposition", "Whether the report shows the composition", New BooleanSpec(True)))
        m_params.Add(New Parameter(Me, "ReportFlowUnit", "Unit of the flows in the report", New OptionSpec(New String() {"mol/s", "kmol/h"}, "kmol/h")))
        m_params.Add(New Parameter(Me, "SplitFractions", "Fraction of the feed going to each product", New RealArraySpec(10, 0, 1, New Double() {0.5, 0.5}, 1)))
    End Sub

    Friend Sub Invalidate()
        m_status = CapeValidationStatus.CAPE_NOT_VALIDATED
    End Sub

    Private Function fail(ByVal operation As String, ByVal description As String) As Exception
        m_errorOperation = operation
        m_errorDescription = description
        Return New InvalidOperationException(description)
    End Function

    Private Function param(ByVal name As String) As Object
        Return CType(m_params.Item(name), Parameter).value
    End Function

    Private Function material(ByVal portName As String) As ICapeThermoMaterial
        Return CType(m_ports.Item(portName), UnitPort).connectedObject
    End Function

#Region "ICapeIdentification"
    ''' <summary>
    ''' An empty name is refused.
    ''' </summary>
    Public Property ComponentName() As String Implements ICapeIdentification.ComponentName
        Get
            Return m_name
        End Get
        Set(ByVal v As String)
            If Len(v) = 0 Then Throw fail("ComponentName", "The unit needs a name")
            m_name = v
        End Set
    End Property

    Public Property ComponentDescription As String = "Splits its feed into two products" Implements ICapeIdentification.ComponentDescription
#End Region

#Region "ICapeUnit and ICapeUtilities"
    Public ReadOnly Property ports() As Object Implements ICapeUnit.ports
        Get
            Return m_ports
        End Get
    End Property

    Public ReadOnly Property parameters() As Object Implements ICapeUtilities.parameters
        Get
            Return m_params
        End Get
    End Property

    Public ReadOnly Property ValStatus() As CapeValidationStatus Implements ICapeUnit.ValStatus
        Get
            Return m_status
        End Get
    End Property

    ''' <summary>
    ''' In CAPE-OPEN, the host hands its simulation context to the unit here so the unit can later
    ''' use the host's services. This stub drops the value.
    ''' </summary>
    Public WriteOnly Property simulationContext() As Object Implements ICapeUtilities.simulationContext
        Set(ByVal v As Object)
        End Set
    End Property

    Public Sub Initialize() Implements ICapeUnit.Initialize, ICapeUtilities.Initialize
        m_status = CapeValidationStatus.CAPE_NOT_VALIDATED
    End Sub

    Public Sub Terminate() Implements ICapeUnit.Terminate, ICapeUtilities.Terminate
        For i As Integer = 1 To m_ports.Count()
            CType(m_ports.Item(i), UnitPort).Disconnect()
        Next
    End Sub

    ''' <summary>
    ''' The extension keeps the unit's state in its host, so the unit stores nothing itself.
    ''' </summary>
    Public Sub Restore(ByRef storage As Object) Implements ICapeUnit.Restore
    End Sub

    Public Sub Save(ByRef storage As Object) Implements ICapeUnit.Save
    End Sub

    Public Function Edit() As Integer Implements ICapeUtilities.Edit
        Return 0
    End Function

    ''' <summary>
    ''' Valid when every port is connected, every parameter is valid and there is one split
    ''' fraction per product; message tells what is wrong otherwise.
    ''' </summary>
    Public Function Validate(ByRef message As String) As Boolean Implements ICapeUnit.Validate
        Dim problems As New List(Of String)
        For i As Integer = 1 To m_ports.Count()
            Dim port As UnitPort = m_ports.Item(i)
            If port.connectedObject Is Nothing Then problems.Add("port " & port.ComponentName & " is not connected")
        Next
        For i As Integer = 1 To m_params.Count()
            Dim p As Parameter = m_params.Item(i)
            Dim msg As String = ""
            If Not p.Validate(msg) Then problems.Add("parameter " & p.ComponentName & ": " & msg)
        Next
        If CType(param("SplitFractions"), Double()).Length <> m_ports.Count() - 1 Then
            problems.Add("SplitFractions needs one fraction per product")
        End If
        message = String.Join("; ", problems)
        m_status = If(problems.Count = 0, CapeValidationStatus.CAPE_VALID, CapeValidationStatus.CAPE_INVALID)
        Return problems.Count = 0
    End Function

    Public Sub Calculate() Implements ICapeUnit.Calculate
        If m_status <> CapeValidationStatus.CAPE_VALID Then Throw fail("Calculate", "The unit is not valid")
        Try
            Dim T, P, F, x As Object
            Dim feed As ICapeThermoMaterial = material("Feed")
            feed.GetOverallProp("temperature", Nothing, T)
            feed.GetOverallProp("pressure", Nothing, P)
            feed.GetOverallProp("totalFlow", "mole", F)
            feed.GetOverallProp("fraction", "mole", x)
            If Not (T(0) > 0 And P(0) > 0 And F(0) >= 0) Then Throw New ArgumentException("The feed's temperature, pressure or flow is not known")
            Dim fractions As Double() = param("SplitFractions")
            Dim productP As Double = P(0) - param("PressureDrop")
            Dim flows(fractions.Length) As Double
            flows(0) = F(0)
            For i As Integer = 1 To fractions.Length
                Dim product As ICapeThermoMaterial = material("Product" & i)
                flows(i) = F(0) * fractions(i - 1)
                product.SetOverallProp("temperature", Nothing, T)
                product.SetOverallProp("pressure", Nothing, New Double() {productP})
                product.SetOverallProp("totalFlow", "mole", New Double() {flows(i)})
                product.SetOverallProp("fraction", "mole", x)
                CType(product, ICapeThermoEquilibriumRoutine).CalcEquilibrium(New Object() {"temperature", Nothing, "Overall"}, New Object() {"pressure", Nothing, "Overall"}, "Unspecified")
            Next
            m_lastFlows = flows
            m_lastT = T(0)
            m_lastP = New Double() {P(0), productP}
            m_lastComposition = x
        Catch ex As Exception
            Throw fail("Calculate", ex.Message)
        End Try
    End Sub
#End Region

#Region "ICapeUnitReport"
    Public ReadOnly Property reports() As Object Implements ICapeUnitReport.reports
        Get
            Return New String() {SUMMARY_REPORT}
        End Get
    End Property

    Public Property selectedReport() As String Implements ICapeUnitReport.selectedReport
        Get
            Return m_selectedReport
        End Get
        Set(ByVal v As String)
            If v <> SUMMARY_REPORT Then Throw fail("selectedReport", "There is no report " & v)
            m_selectedReport = v
        End Set
    End Property

    ''' <summary>
    ''' The flows of the feed and the products at the last calculation, in the report flow unit.
    ''' </summary>
    Public Sub ProduceReport(ByRef message As String) Implements ICapeUnitReport.ProduceReport
        If m_lastFlows Is Nothing Then
            message = m_name & " has not been calculated."
            Exit Sub
        End If
        Dim fmt As String = "F" & param("ReportDecimals")
        Dim unit As String = param("ReportFlowUnit")
        Dim factor As Double = If(unit = "kmol/h", 3.6, 1)
        Dim lines As New List(Of String)
        For i As Integer = 0 To m_lastFlows.Length - 1
            lines.Add(If(i = 0, "Feed", "Product" & i) & ": " & (m_lastFlows(i) * factor).ToString(fmt) & " " & unit & _
                      " at " & m_lastT.ToString(fmt) & " K and " & m_lastP(Math.Min(i, 1)).ToString(fmt) & " Pa")
        Next
        If param("ReportComposition") Then
            lines.Add("Mole fractions: " & String.Join(" ", Array.ConvertAll(m_lastComposition, Function(v) v.ToString(fmt))))
        End If
        message = String.Join(vbCrLf, lines)
    End Sub
#End Region

#Region "ECapeRoot and ECapeUser: the last error"
    ''' <summary>
    ''' This stub reports ECapeUnknown with code 0 for every error, whereas a CAPE-OPEN component
    ''' names the kind of error it raised. Only description and operation follow what fail recorded.
    ''' </summary>
    Public ReadOnly Property name() As String Implements ECapeRoot.name
        Get
            Return "ECapeUnknown"
        End Get
    End Property

    Public ReadOnly Property code() As Integer Implements ECapeUser.code
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property description() As String Implements ECapeUser.description
        Get
            Return m_errorDescription
        End Get
    End Property

    Public ReadOnly Property scope() As String Implements ECapeUser.scope
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property interfaceName() As String Implements ECapeUser.interfaceName
        Get
            Return "ICapeUnit"
        End Get
    End Property

    Public ReadOnly Property operation() As String Implements ECapeUser.operation
        Get
            Return m_errorOperation
        End Get
    End Property

    Public ReadOnly Property moreInfo() As String Implements ECapeUser.moreInfo
        Get
            Return ""
        End Get
    End Property
#End Region
End Class

End Namespace
