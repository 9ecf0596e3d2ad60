' Imported COM error interface whose one read-only member, dispatch ID 1, returns an item name
' marshalled as a BSTR.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("678C0B26-7D66-11D2-A67D-00105A42887F")> _
Public Interface ECapePersistenceNotFound

  <DispId(1)> ReadOnly Property itemName() As <MarshalAs(UnmanagedType.BStr)> String
End Interface
End Namespace
