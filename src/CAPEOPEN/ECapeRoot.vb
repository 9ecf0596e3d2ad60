' Imported COM error interface exposing one read-only name, dispatch ID 1, marshalled as a BSTR.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0B10-7D66-11D2-A67D-00105A42887F")> _
Public Interface ECapeRoot

  <DispId(1)> ReadOnly Property name() As <MarshalAs(UnmanagedType.BStr)> String
End Interface
End Namespace
