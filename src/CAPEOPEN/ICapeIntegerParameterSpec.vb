' Imported COM interface giving an integer parameter's default value and its lower and upper
' bounds, all read-only 32-bit integers.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C099E-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeIntegerParameterSpec
  <DispId(1)> ReadOnly Property DefaultValue() As Integer
  <DispId(2)> ReadOnly Property LowerBound() As Integer
  <DispId(3)> ReadOnly Property UpperBound() As Integer
End Interface
End Namespace
