Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0A9C-7D66-11D2-A67D-00105A42887F")> _
Public Interface ICapeThermoMaterialContext
  ''' <summary>
  ''' The material the next calculation of the package acts on.
  ''' </summary>
  <DispId(1)> Sub SetMaterial(<[In](), MarshalAs(UnmanagedType.IDispatch)> ByVal material As Object)
End Interface
End Namespace
