Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0998-0100-11D2-A67D-00105A42887F")> _
Public Interface ICapeUnit
  <DispId(1)> ReadOnly Property ports() As <MarshalAs(UnmanagedType.IDispatch)> Object
  <DispId(2)> ReadOnly Property ValStatus() As CapeValidationStatus
  <DispId(3)> Sub Calculate()
  ''' <summary>
  ''' message is in-out and carries the reason back when the unit is not valid.
  ''' </summary>
  <DispId(4)> Function Validate(<[In](), Out(), MarshalAs(UnmanagedType.BStr)> ByRef message As String) As Boolean
  <DispId(5)> Sub Initialize()
  <DispId(6)> Sub Terminate()
  <DispId(7)> Sub Restore(<[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef storage As Object)
  <DispId(8)> Sub Save(<[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef storage As Object)
End Interface
End Namespace
