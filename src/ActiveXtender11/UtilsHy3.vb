' Thin wrappers over the HYSYS COM object model that set a variable's TriggerSolve flag, add a
' named property vector to a fluid and return one of its values, and run a property package's
' array calculation. Option Strict Off permits the late-bound calls made through Object.
Option Strict Off
Option Explicit On

Namespace ActiveXtender11
 <System.Runtime.InteropServices.ProgId("ActiveXtender11.UtilsHy3")>
Public Class UtilsHy3

 Public Sub SetTriggSolve(ByRef var As Object, ByRef bol As Boolean)

  Dim resp As HYSYS.InternalRealVariable

  ' The cast throws if var is not an InternalRealVariable, so the flag is set only on such
  ' objects.
  resp = CType(var, HYSYS.InternalRealVariable)
  var.TriggerSolve = bol

 End Sub

 Public Function getPropertyVector(ByRef afluid As HYSYS._Fluid, ByRef HYpetroPropName As String,
                                   ByRef isFluid As Boolean, ByRef compPosition As Short) As HYSYS.RealFlexVariable
  Dim propvect As HYSYS.PropertyVector

  propvect = CType(CType(afluid, Object).PropertyVectors, HYSYS.PropertyVectors).Add(HYpetroPropName)

  ' False returns the vector's point property; True returns the coefficients of the curve at
  ' compPosition.
  If Not isFluid Then
   getPropertyVector = propvect.PointProperty
  Else
   getPropertyVector = CType(propvect.GenericPropertyCollection.Item(compPosition), HYSYS.CurveProperty).Coefficients
  End If

 End Function

 Public Function COMThermoPropertyCalculation(ByRef HyPropPackage As Object, ByRef T As Double, ByRef p As Double,
                                              ByRef moleFraction As Object, PhaseTypeModelEnum As Integer,
                                              ByRef COMThermoPropName As String) As Object

  On Error GoTo IError

  Dim compropPkg As HYSYS.COMPropPkg
  Dim phaseType As HYSYS.PhaseType_enum

  compropPkg = CType(HyPropPackage, HYSYS.PropPackage)
  ' Only 4 selects vapour; any other value, such as 0 or 5, computes liquid properties.
  phaseType = CType(IIf(PhaseTypeModelEnum = 4, HYSYS.PhaseType_enum.ptVapourPhase, HYSYS.PhaseType_enum.ptLiquidPhase), HYSYS.PhaseType_enum)
  COMThermoPropertyCalculation = compropPkg.PropertyArrayCalculation(T, p, moleFraction, phaseType, COMThermoPropName)
  Exit Function

IError:
  ' Any failure above lands here, so callers get Nothing rather than an exception and must test
  ' for it.
  COMThermoPropertyCalculation = Nothing

 End Function

End Class
End Namespace
