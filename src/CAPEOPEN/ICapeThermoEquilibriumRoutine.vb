' Imported COM interface with one method that runs an equilibrium calculation from two VARIANT
' specifications and a BSTR solution type, returning no value.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0AA0-7D66-11D2-A67D-00105A42887F")> _
Public Interface ICapeThermoEquilibriumRoutine

 <DispId(1)> Sub CalcEquilibrium(<[In](), MarshalAs(UnmanagedType.Struct)> ByVal specification1 As Object, <[In](), MarshalAs(UnmanagedType.Struct)> ByVal specification2 As Object, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal solutionType As String)
End Interface
End Namespace
