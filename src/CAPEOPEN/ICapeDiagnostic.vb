' Imported COM interface with two methods, each taking a BSTR message, one to show it as a pop-up
' and one to log it.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0A9D-0100-11D2-A67D-00105A42887F")> _
Public Interface ICapeDiagnostic

  <DispId(1)> Sub PopUpMessage(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal message As System.String)

  <DispId(2)> Sub LogMessage(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal message As System.String)

End Interface
End Namespace
