Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C099B-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeUnitReport
  ''' <summary>
  ''' A VARIANT holding the names of the reports the unit can produce.
  ''' </summary>
  <DispId(1)> ReadOnly Property reports() As <MarshalAs(UnmanagedType.Struct)> Object
  <DispId(2)> Property selectedReport() As <MarshalAs(UnmanagedType.BStr)> String
  <DispId(3)> Sub ProduceReport(<[In](), Out(), MarshalAs(UnmanagedType.BStr)> ByRef message As String)
End Interface
End Namespace
