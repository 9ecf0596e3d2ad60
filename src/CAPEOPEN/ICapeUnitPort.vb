Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0999-0093-11D2-A67D-00105A42887F")> _
Public Interface ICapeUnitPort
  ''' <summary>
  ''' Every CapeSample port reports CAPE_MATERIAL.
  ''' </summary>
  <DispId(1)> ReadOnly Property portType() As CapePortType
  <DispId(2)> ReadOnly Property direction() As CapePortDirection
  ''' <summary>
  ''' Nothing while the port is not connected.
  ''' </summary>
  <DispId(3)> ReadOnly Property connectedObject() As <MarshalAs(UnmanagedType.IDispatch)> Object
  ''' <summary>
  ''' CapeSample's ports accept only an ICapeThermoMaterial and refuse a second Connect before
  ''' Disconnect. Both calls set their unit back to not validated.
  ''' </summary>
  <DispId(4)> Sub Connect(<[In](), MarshalAs(UnmanagedType.IDispatch)> ByVal objectToConnect As Object)
  <DispId(5)> Sub Disconnect()
End Interface
End Namespace
