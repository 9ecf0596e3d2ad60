Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
''' <summary>
''' No member of it is called; only the type is named.
''' </summary>
<ComImport(), Guid("678C0A9F-7D66-11D2-A67D-00105A42887F")> _
Public Interface ICapeThermoPropertyRoutine
End Interface
End Namespace
