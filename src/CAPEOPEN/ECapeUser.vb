' Imported COM error interface with six read-only details: an integer code and five BSTR strings
' for description, scope, interface name, operation and more information. Dispatch IDs 1 to 6 must
' match the COM definition because late-bound callers use them.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0B11-7D66-11D2-A67D-00105A42887F")> _
Public Interface ECapeUser
  <DispId(1)> ReadOnly Property code() As Integer
  <DispId(2)> ReadOnly Property description() As <MarshalAs(UnmanagedType.BStr)> String
  <DispId(3)> ReadOnly Property scope() As <MarshalAs(UnmanagedType.BStr)> String
  <DispId(4)> ReadOnly Property interfaceName() As <MarshalAs(UnmanagedType.BStr)> String
  <DispId(5)> ReadOnly Property operation() As <MarshalAs(UnmanagedType.BStr)> String
  <DispId(6)> ReadOnly Property moreInfo() As <MarshalAs(UnmanagedType.BStr)> String
End Interface
End Namespace
