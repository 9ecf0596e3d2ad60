' Imported COM interface whose single read-only member gives a Boolean parameter's default value.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C09A8-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeBooleanParameterSpec
  <DispId(1)> ReadOnly Property DefaultValue() As Boolean
End Interface
End Namespace
