' Imported COM collection interface: Item takes a VARIANT identifier and returns an IDispatch
' object, and Count returns the number of items.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C099A-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeCollection
  <DispId(1)> Function Item(<[In](), MarshalAs(UnmanagedType.Struct)> ByVal id As Object) As <MarshalAs(UnmanagedType.IDispatch)> Object
  <DispId(2)> Function Count() As Integer
End Interface
End Namespace
