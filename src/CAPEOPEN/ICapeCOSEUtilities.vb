' Imported COM interface exposing a VARIANT list of named values and a default indexed property
' that looks up one value by its BSTR name, so obj(name) works in Visual Basic.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0A9F-0100-11D2-A67D-00105A42887F")> _
Public Interface ICapeCOSEUtilities

  <DispId(1)> ReadOnly Property NamedValueList() As <MarshalAs(UnmanagedType.Struct)> Object
  <DispId(2)> Default ReadOnly Property NamedValue(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal name As String) As <MarshalAs(UnmanagedType.Struct)> Object
End Interface
End Namespace
