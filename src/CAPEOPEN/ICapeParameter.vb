' Imported COM interface for a parameter: its specification as an IDispatch object, a read-write
' VARIANT value, a validation status and mode typed by the local enums, Validate returning a
' Boolean with a BSTR message through the in-out argument, and Reset.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C09A0-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeParameter
  <DispId(1)> ReadOnly Property Specification() As <MarshalAs(UnmanagedType.IDispatch)> Object
  <DispId(2)> Property value() As <MarshalAs(UnmanagedType.Struct)> Object
  <DispId(3)> ReadOnly Property ValStatus() As CapeValidationStatus
  <DispId(4)> Property Mode() As CapeParamMode
  <DispId(5)> Function Validate(<[In](), Out(), MarshalAs(UnmanagedType.BStr)> ByRef message As String) As Boolean
  <DispId(6)> Sub Reset()
End Interface
End Namespace
