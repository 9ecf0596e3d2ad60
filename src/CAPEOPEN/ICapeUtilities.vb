Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0A9B-0100-11D2-A67D-00105A42887F")> _
Public Interface ICapeUtilities
  <DispId(1)> ReadOnly Property parameters() As <MarshalAs(UnmanagedType.IDispatch)> Object
  <DispId(2)> WriteOnly Property simulationContext() As <MarshalAs(UnmanagedType.IDispatch)> Object
  <DispId(3)> Sub Initialize()
  <DispId(4)> Sub Terminate()
  ''' <summary>
  ''' Opens the component's own editor. 0 means it closed without error.
  ''' </summary>
  <DispId(5)> Function Edit() As Integer
End Interface
End Namespace
