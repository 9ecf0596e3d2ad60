' Imported COM interface giving an option parameter's default as a BSTR string and its option list
' as a VARIANT.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C099F-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeOptionParameterSpec
  <DispId(1)> ReadOnly Property DefaultValue() As <MarshalAs(UnmanagedType.BStr)> String
  <DispId(2)> ReadOnly Property OptionList() As <MarshalAs(UnmanagedType.Struct)> Object
End Interface
End Namespace
