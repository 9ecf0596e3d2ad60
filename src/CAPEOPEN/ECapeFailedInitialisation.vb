Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
''' <summary>
''' Marks the kind of a CAPE-OPEN error; the details come through ECapeRoot and ECapeUser.
''' </summary>
<ComImport(), Guid("678C0B20-7D66-11D2-A67D-00105A42887F")> _
Public Interface ECapeFailedInitialisation
End Interface
End Namespace
