' Imported COM error interface whose single read-only member, dispatch ID 1, returns a 16-bit
' position.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
<ComImport(), Guid("E29E42B3-E481-45C6-A737-78F4A7FC0391")> _
Public Interface ECapeBadArgument

  <DispId(1)> ReadOnly Property position as System.Int16
End Interface
End Namespace
