Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN

''' <summary>
''' These values cross COM as integers, so they must stay as declared to match the CAPE-OPEN type
''' library.
''' </summary>
<Guid("678C0B04-7D66-11D2-A67D-00105A42887F"), TypeIdentifier("4a5e2e81-c093-11d4-9f1b-0010a4d198c2", "CAPEOPEN.CapeValidationStatus")> _
Public Enum CapeValidationStatus
  CAPE_NOT_VALIDATED = 0
  CAPE_INVALID = 1
  CAPE_VALID = 2
End Enum

  ''' <summary>
  ''' Says whether a parameter can be read, written or both.
  ''' </summary>
  <Guid("678C0B03-7D66-11D2-A67D-00105A42887F"), TypeIdentifier("4a5e2e81-c093-11d4-9f1b-0010a4d198c2", "CAPEOPEN.CapeParamMode")> _
  Public Enum CapeParamMode
    CAPE_INPUT = 0
    CAPE_OUTPUT = 1
    CAPE_INPUT_OUTPUT = 2
  End Enum

  ''' <summary>
  ''' Tells which specialised spec interface a parameter's Specification object supports.
  ''' </summary>
  <Guid("678C0B02-7D66-11D2-A67D-00105A42887F"), TypeIdentifier("4a5e2e81-c093-11d4-9f1b-0010a4d198c2", "CAPEOPEN.CapeParamType")> _
  Public Enum CapeParamType
    CAPE_REAL = 0
    CAPE_INT = 1
    CAPE_OPTION = 2
    CAPE_BOOLEAN = 3
    CAPE_ARRAY = 4
  End Enum

''' <summary>
''' Port direction as seen from the unit.
''' </summary>
<Guid("678C0B05-7D66-11D2-A67D-00105A42887F"), TypeIdentifier("4a5e2e81-c093-11d4-9f1b-0010a4d198c2", "CAPEOPEN.CapePortDirection")> _
Public Enum CapePortDirection
  CAPE_INLET = 0
  CAPE_OUTLET = 1
  CAPE_INLET_OUTLET = 2
End Enum

''' <summary>
''' Kind of object a port carries.
''' </summary>
<Guid("678C0B06-7D66-11D2-A67D-00105A42887F"), TypeIdentifier("4a5e2e81-c093-11d4-9f1b-0010a4d198c2", "CAPEOPEN.CapePortType")> _
Public Enum CapePortType
  CAPE_MATERIAL = 0
  CAPE_ENERGY = 1
  CAPE_INFORMATION = 2
  CAPE_ANY = 3
End Enum


End Namespace
