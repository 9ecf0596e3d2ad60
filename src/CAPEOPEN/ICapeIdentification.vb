' Imported COM interface with read-write name and description properties, both marshalled as BSTR
' strings under dispatch IDs 1 and 2.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0990-7D66-11D2-A67D-00105A42887F")> _
Public Interface ICapeIdentification
  <DispId(1)> Property ComponentName() As <MarshalAs(UnmanagedType.BStr)> System.String
  <DispId(2)> Property ComponentDescription() As <MarshalAs(UnmanagedType.BStr)> System.String
End Interface
End Namespace
