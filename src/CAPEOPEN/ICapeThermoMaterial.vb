Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace CAPEOPEN
''' <summary>
''' Only the members the extension and the units it hosts call are declared. Values are VARIANT arrays in SI units.
''' </summary>
<ComImport(), Guid("678C0A9B-7D66-11D2-A67D-00105A42887F")> _
Public Interface ICapeThermoMaterial
  ''' <summary>
  ''' results is in-out and comes back as an array. CapeSample reads temperature and pressure with a
  ''' basis of Nothing, and totalFlow and fraction with mole. It takes element 0 of the scalar ones.
  ''' </summary>
  <DispId(1)> Sub GetOverallProp(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal [property] As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal basis As String, <[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef results As Object)
  <DispId(2)> Sub GetSinglePhaseProp(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal [property] As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal phaseLabel As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal basis As String, <[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef results As Object)
  ''' <summary>
  ''' temperature and pressure come back through the in-out Doubles, and composition through the
  ''' in-out VARIANT, for the phase that phaseLabel names.
  ''' </summary>
  <DispId(3)> Sub GetTPFraction(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal phaseLabel As String, <[In](), Out()> ByRef temperature As Double, <[In](), Out()> ByRef pressure As Double, <[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef composition As Object)
  ''' <summary>
  ''' phaseLabels is a VARIANT rather than a string, so it can carry the labels of both phases.
  ''' </summary>
  <DispId(4)> Sub GetTwoPhaseProp(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal [property] As String, <[In](), MarshalAs(UnmanagedType.Struct)> ByVal phaseLabels As Object, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal basis As String, <[In](), Out(), MarshalAs(UnmanagedType.Struct)> ByRef derivatives As Object)
  ''' <summary>
  ''' values goes in only. CapeSample passes one-element Double arrays such as {productP} for
  ''' scalars, and the feed's whole fraction array for fraction.
  ''' </summary>
  <DispId(5)> Sub SetOverallProp(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal [property] As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal basis As String, <[In](), MarshalAs(UnmanagedType.Struct)> ByVal values As Object)
  <DispId(6)> Sub SetSinglePhaseProp(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal [property] As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal phaseLabel As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal basis As String, <[In](), MarshalAs(UnmanagedType.Struct)> ByVal values As Object)
End Interface
End Namespace
