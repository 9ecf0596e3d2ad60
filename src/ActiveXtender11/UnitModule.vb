' Shared constants for the ActiveXtender11 namespace: message fragments for error reports, a
' module name, a log file name, and switches for debugging, logging and a test mode.
Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace ActiveXtender11
 Module UnitModule

  ''' <summary>
  ''' Being Const, each switch is fixed at build time, so turning one on needs a rebuild.
  ''' </summary>
  Public Const DEBUGGING As Boolean = False
  Public Const MODULE_NAME As String = "ActiveXtender11"
  Public Const LOG_FILENAME As String = "Unit"
  Public Const NO_CO_REPORT_PROVIDED As String = "No CAPE-OPEN report provided by the Unit"
  Public Const LOGGING As Boolean = False
  Public Const LOGGING_TMP As Boolean = False
  Public Const TEST_HYPOS As Boolean = False
  ''' <summary>
  ''' The trailing space lets the failing action's text be appended directly.
  ''' </summary>
  Public Const UNEXPECTED_ERROR As String = "Unexpected error when "
  Public Const UNEXPECTED_PLUG_ERROR As String = "The unit generated a unexpected error when "
  Public Const CONTACT_VENDOR As String = "Please contact the Unit Vendor. "
  Public Const CONTACT_SUPPORT As String = "Please contact esupport@vendor.example. "
 End Module

End Namespace
