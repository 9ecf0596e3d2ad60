' Imported COM interface giving a real parameter's default value and its lower and upper bounds,
' all read-only doubles.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C099D-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeRealParameterSpec
  <DispId(1)> ReadOnly Property DefaultValue() As Double
  <DispId(2)> ReadOnly Property LowerBound() As Double
  <DispId(3)> ReadOnly Property UpperBound() As Double
End Interface
End Namespace
