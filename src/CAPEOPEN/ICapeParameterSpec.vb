' Imported COM interface whose only member reports which CapeParamType a parameter specification
' has.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C099C-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeParameterSpec
  <DispId(1)> ReadOnly Property Type() As CapeParamType
End Interface
End Namespace
