' COM-visible enumerations, each bound to a fixed GUID, for parameter validation status, parameter
' mode and type, port direction and type, and error HRESULTs. Their numeric values form the COM
' contract, so members must not be renumbered.
Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN

<Guid("678C0B04-7D66-11D2-A67D-00105A42887F")> _
Public Enum CapeValidationStatus
  ''' <summary>
  ''' Zero is the enum default, so an unset status reads as not validated.
  ''' </summary>
  CAPE_NOT_VALIDATED = 0
  CAPE_INVALID = 1
  CAPE_VALID = 2
End Enum

  <Guid("678C0B03-7D66-11D2-A67D-00105A42887F")> _
  Public Enum CapeParamMode
    CAPE_INPUT = 0
    CAPE_OUTPUT = 1
    CAPE_INPUT_OUTPUT = 2
  End Enum

  <Guid("678C0B02-7D66-11D2-A67D-00105A42887F")> _
  Public Enum CapeParamType
    CAPE_REAL = 0
    CAPE_INT = 1
    CAPE_OPTION = 2
    CAPE_BOOLEAN = 3
    CAPE_ARRAY = 4
  End Enum

<Guid("678C0B05-7D66-11D2-A67D-00105A42887F")> _
Public Enum CapePortDirection
  CAPE_INLET = 0
  CAPE_OUTLET = 1
  CAPE_INLET_OUTLET = 2
End Enum

<Guid("678C0B06-7D66-11D2-A67D-00105A42887F")> _
Public Enum CapePortType
  CAPE_MATERIAL = 0
  CAPE_ENERGY = 1
  CAPE_INFORMATION = 2
  CAPE_ANY = 3
End Enum


''' <summary>
''' Error kinds as HRESULTs, counted up from &H80040500. Only the members the code uses are declared.
''' </summary>
<Guid("678C0B01-7D66-11D2-A67D-00105A42887F")> _
Public Enum eCapeErrorInterfaceHR_tag
  ECapeUnknownHR = &H80040501
End Enum

End Namespace
