' Stand-in for the host program's type library HYSYS: bare declarations of the types that only
' unused utilities use, with what the compiler needs.
Namespace HYSYS

Public Enum BPCurveBasis_enum
    bpcb_MassFraction = 0
End Enum

Public Enum FlashStatus_enum
    fsFlashOK = 0
    fsNotFlashed = 1
End Enum

Public Enum PhaseType_enum
    ptVapourPhase = 1
    ptLiquidPhase = 2
    ptLiquid2Phase = 3
    ptSolidPhase = 4
End Enum

Public Enum SSCellAttachmentTypeEnum_enum
    sscaImport = 0
End Enum

Public Enum SSCellTypeEnum_enum
    ssctUnknown = 0
    ssctLabel = 1
End Enum

Public Interface _IRoot
    ReadOnly Property isValid() As Boolean
End Interface

Public Interface FluidPhase
    ReadOnly Property PhaseType() As PhaseType_enum
End Interface

Public Interface Flowsheets
    ReadOnly Property Count() As Integer
    Default ReadOnly Property Item(ByVal i As Object) As Flowsheet
End Interface

Public Interface UnitConversionSet
    ReadOnly Property name() As String
    ReadOnly Property CurrentDisplayUnit() As Object
End Interface

Public Interface UnitConversionSetManager
    Function GetUnitConversionSet(ByVal t As UnitConversionType_enum) As UnitConversionSet
    ReadOnly Property Item(ByVal t As UnitConversionType_enum) As UnitConversionSet
End Interface

Public Interface _IOperation
    ReadOnly Property TypeName() As String
    ReadOnly Property name() As String
    ReadOnly Property Flowsheet() As Flowsheet
    ReadOnly Property AttachedFeeds() As Object
    ReadOnly Property AttachedProducts() As Object
End Interface

Public Interface _ICollection
    ReadOnly Property Names() As Object
End Interface

Public Interface _HVariable
    ReadOnly Property CanModify() As Boolean
    ReadOnly Property IsKnown() As Boolean
End Interface

Public Interface _HFlexVariable
End Interface

Public Interface _Fluid
End Interface

Public Interface Attachments
    ReadOnly Property Count() As Integer
    Function Item(ByVal i As Object) As ProcessStream
    Sub RemoveAll()
End Interface

Public Interface FixedAttachments
    Inherits IEnumerable
    ReadOnly Property Count() As Integer
    Function item(ByVal idx As Short) As ProcessStream
End Interface

Public Interface InterFlowsheetConnections
    Sub Remove(ByVal i As Integer)
    Function Item(ByVal name As String) As Object
End Interface

Public Interface ColumnFlowsheet
    ReadOnly Property FeedStreams() As Object
    ReadOnly Property VapourProducts() As Object
    ReadOnly Property LiquidProducts() As Object
    ReadOnly Property WaterProducts() As Object
    ReadOnly Property FeedColumnStages() As Attachments
End Interface

Public Interface ColumnOp
    Inherits _IOperation
    Sub EnterColumnEnvironment()
    Sub EnterParentEnvironment()
    ReadOnly Property FeedConnections() As InterFlowsheetConnections
    ReadOnly Property ProductConnections() As InterFlowsheetConnections
    ReadOnly Property ColumnFlowsheet() As ColumnFlowsheet
End Interface

Public Interface BackDoor
    Function item(ByVal moniker As Object) As Object
    Sub SendBackDoorMessage(ByVal message As String)
End Interface

Public Interface InternalObjectVariable
    ReadOnly Property isKnown() As Boolean
    Property [Object]() As Object
End Interface

Public Interface InternalObjectFlexVariable
    Property Objects() As Object
End Interface

Public Interface SpreadsheetCell
    Property CellText() As String
    Property CellValue() As Double
    ReadOnly Property Type() As SSCellTypeEnum_enum
    ReadOnly Property IsValid() As Boolean
    ReadOnly Property AttachmentType() As SSCellAttachmentTypeEnum_enum
    ReadOnly Property Variable() As RealVariable
End Interface

Public Interface SpreadsheetOp
    Function Cell(ByVal tag As String) As SpreadsheetCell
End Interface

Public Interface BPTableUtility
    WriteOnly Property AttachedStream() As ProcessStream
    Property BPCurveBasis() As BPCurveBasis_enum
    ReadOnly Property TBPCurve() As RealFlexVariable
    ReadOnly Property CutPointCurve() As RealFlexVariable
    ReadOnly Property D86CorrectedCurve() As RealFlexVariable
    ReadOnly Property D86Curve() As RealFlexVariable
    ReadOnly Property D1160AtmCurve() As RealFlexVariable
    ReadOnly Property D1160VacCurve() As RealFlexVariable
End Interface

Public Interface COMPropPkg
    Function PropertyArrayCalculation(ByVal T As Double, ByVal p As Double, ByVal moleFraction As Object, ByVal phaseType As PhaseType_enum, ByVal name As String) As Object
End Interface

Public Interface CurveProperty
    ReadOnly Property Coefficients() As RealFlexVariable
End Interface

Public Interface PropertyVector
    ReadOnly Property PointProperty() As RealFlexVariable
    ReadOnly Property GenericPropertyCollection() As Object
End Interface

Public Interface PropertyVectors
    Function Add(ByVal name As String) As PropertyVector
End Interface


End Namespace
