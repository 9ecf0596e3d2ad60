' Imported COM interface for an array parameter's specification: the dimension count, size and
' per-item specifications come back as VARIANTs, and Validate checks a VARIANT value, returning a
' VARIANT result and writing a message through the in-out argument.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C09A9-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeArrayParameterSpec
  <DispId(1)> ReadOnly Property NumDimensions() As Integer
  <DispId(2)> ReadOnly Property Size() As <MarshalAs(UnmanagedType.Struct)> Object
  <DispId(3)> ReadOnly Property ItemsSpecifications() As <MarshalAs(UnmanagedType.Struct)> Object
  <DispId(4)> Function Validate(<[In](), MarshalAs(UnmanagedType.Struct)> ByVal value As Object, <[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef message As Object) As <MarshalAs(UnmanagedType.Struct)> Object
End Interface
End Namespace
