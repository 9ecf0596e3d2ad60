' Declares empty placeholder classes and a property qualifier whose one method returns
' findPosition applied to allCompids and the first entry of compIds.
Imports Microsoft.Win32


Namespace ActiveXtender11

Class PetroFrac

End Class

<System.Runtime.InteropServices.ProgId("ActiveXtender11.PetroPropWrapper")>
Public Class PetroPropWrapper

End Class

Class PropCache
End Class

Class PropQualif
    Public PropNames, phases, calcType, basis, COproperty_Renamed, compIds, allCompids As Object
    Public isSetting As Boolean

    Public Function getCompidPosition() As Short
        getCompidPosition = findPosition(allCompids, compIds(0))
    End Function
End Class
End Namespace
