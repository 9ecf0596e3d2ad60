' Stand-in for a property package adapter's thermo material object (VBPPKGADAPTERLib.matObj). It
' keeps the overall state set on it (temperature K, pressure Pa, total flow mol/s, mole fractions)
' and is its own context and equilibrium routine. Its TP equilibrium is plain: one phase, labelled
' Vapor, holds the overall state, since a real thermo package would outgrow all its callers.
Imports CAPEOPEN

Namespace VBPPKGADAPTERLib

''' <summary>
''' CAPE-OPEN thermo material objects also define a mass basis for fraction, flow and totalFlow, but
''' this stub accepts only a mole basis and throws ArgumentException for any other.
''' </summary>
<System.Runtime.InteropServices.ProgId("VBPPKGADAPTERLib.matObj")>
Public Class matObj
    Implements ICapeThermoMaterial, ICapeThermoMaterialContext, ICapeThermoEquilibriumRoutine

    Private Const PHASE As String = "Vapor"
    Private m_compounds As String() = New String() {}
    Private m_temperature As Double = Double.NaN
    Private m_pressure As Double = Double.NaN
    Private m_totalFlow As Double = Double.NaN
    Private m_fractions As Double()
    ''' <summary>
    ''' Set by an equilibrium calculation, cleared when the state changes.
    ''' </summary>
    Private m_presentPhase As String
    Private m_material As matObj

    Public ReadOnly Property PhaseLabels() As String()
        Get
            Return New String() {PHASE}
        End Get
    End Property

    ''' <summary>
    ''' The compounds of the material, in the order of its composition arrays. The state is cleared.
    ''' </summary>
    Public Sub SetCompoundList(ByVal ids As Object)
        m_compounds = New String(UBound(ids) - LBound(ids)) {}
        For i As Integer = 0 To m_compounds.Length - 1
            m_compounds(i) = CStr(ids(LBound(ids) + i))
        Next
        m_temperature = Double.NaN
        m_pressure = Double.NaN
        m_totalFlow = Double.NaN
        m_fractions = Nothing
        m_presentPhase = Nothing
    End Sub

    Private Shared Sub CheckMole(ByVal prop As String, ByVal basis As String)
        If LCase(basis) <> "mole" Then Throw New ArgumentException(prop & " is available on a mole basis only")
    End Sub

    Private Shared Function Known(ByVal v As Double, ByVal prop As String) As Double()
        If Double.IsNaN(v) Then Throw New InvalidOperationException(prop & " has not been set")
        Return New Double() {v}
    End Function

    Private Function Fractions() As Double()
        If m_fractions Is Nothing Then Throw New InvalidOperationException("fraction has not been set")
        Return DirectCast(m_fractions.Clone(), Double())
    End Function

    Private Shared Function ToDoubles(ByVal values As Object) As Double()
        Dim d(UBound(values) - LBound(values)) As Double
        For i As Integer = 0 To d.Length - 1
            d(i) = CDbl(values(LBound(values) + i))
        Next
        Return d
    End Function

    Public Sub GetOverallProp(ByVal [property] As String, ByVal basis As String, ByRef results As Object) Implements ICapeThermoMaterial.GetOverallProp
        Select Case LCase([property])
            Case "temperature" : results = Known(m_temperature, [property])
            Case "pressure" : results = Known(m_pressure, [property])
            Case "totalflow"
                CheckMole([property], basis)
                results = Known(m_totalFlow, [property])
            Case "fraction"
                CheckMole([property], basis)
                results = Fractions()
            Case "flow"
                CheckMole([property], basis)
                Dim x As Double() = Fractions()
                Dim total As Double = Known(m_totalFlow, "totalFlow")(0)
                For i As Integer = 0 To x.Length - 1
                    x(i) *= total
                Next
                results = x
            Case Else
                Throw New NotImplementedException("Property " & [property] & " is not available")
        End Select
    End Sub

    Public Sub SetOverallProp(ByVal [property] As String, ByVal basis As String, ByVal values As Object) Implements ICapeThermoMaterial.SetOverallProp
        Dim d As Double() = ToDoubles(values)
        Select Case LCase([property])
            Case "temperature" : m_temperature = d(0)
            Case "pressure" : m_pressure = d(0)
            Case "totalflow"
                CheckMole([property], basis)
                m_totalFlow = d(0)
            Case "fraction"
                CheckMole([property], basis)
                If d.Length <> m_compounds.Length Then Throw New ArgumentException("fraction needs " & m_compounds.Length & " values")
                m_fractions = d
            Case Else
                Throw New NotImplementedException("Property " & [property] & " cannot be set")
        End Select
        m_presentPhase = Nothing
    End Sub

    Private Sub CheckPresent(ByVal phaseLabel As String)
        If phaseLabel <> m_presentPhase Then Throw New ArgumentException("Phase " & phaseLabel & " is not present")
    End Sub

    Public Sub GetSinglePhaseProp(ByVal [property] As String, ByVal phaseLabel As String, ByVal basis As String, ByRef results As Object) Implements ICapeThermoMaterial.GetSinglePhaseProp
        CheckPresent(phaseLabel)
        If LCase([property]) = "phasefraction" Then
            results = New Double() {1}
        Else
            GetOverallProp([property], basis, results)
        End If
    End Sub

    Public Sub SetSinglePhaseProp(ByVal [property] As String, ByVal phaseLabel As String, ByVal basis As String, ByVal values As Object) Implements ICapeThermoMaterial.SetSinglePhaseProp
        If phaseLabel <> PHASE Then Throw New ArgumentException("Phase " & phaseLabel & " is not known")
        If LCase([property]) = "phasefraction" Then
            If ToDoubles(values)(0) <> 1 Then Throw New ArgumentException("The one phase holds the whole material")
        Else
            SetOverallProp([property], basis, values)
        End If
        m_presentPhase = phaseLabel
    End Sub

    Public Sub GetTPFraction(ByVal phaseLabel As String, ByRef temperature As Double, ByRef pressure As Double, ByRef composition As Object) Implements ICapeThermoMaterial.GetTPFraction
        If phaseLabel <> "Overall" Then CheckPresent(phaseLabel)
        temperature = Known(m_temperature, "temperature")(0)
        pressure = Known(m_pressure, "pressure")(0)
        composition = Fractions()
    End Sub

    Public Sub GetTwoPhaseProp(ByVal [property] As String, ByVal phaseLabels As Object, ByVal basis As String, ByRef derivatives As Object) Implements ICapeThermoMaterial.GetTwoPhaseProp
        Throw New NotImplementedException("The package knows one phase only, so no two-phase property is available")
    End Sub

    Public Sub SetMaterial(ByVal material As Object) Implements ICapeThermoMaterialContext.SetMaterial
        m_material = DirectCast(material, matObj)
    End Sub

    ''' <summary>
    ''' A TP equilibrium of the material set in the context, or of this one.
    ''' </summary>
    Public Sub CalcEquilibrium(ByVal specification1 As Object, ByVal specification2 As Object, ByVal solutionType As String) Implements ICapeThermoEquilibriumRoutine.CalcEquilibrium
        ' Only the first element of each specification, the property name, is read. The basis and
        ' phase label that CAPE-OPEN equilibrium specifications also carry are ignored in this
        ' stub.
        Dim specs As String = LCase(CStr(specification1(0)) & "," & CStr(specification2(0)))
        If specs <> "temperature,pressure" And specs <> "pressure,temperature" Then
            Throw New NotImplementedException("Only a TP equilibrium is available")
        End If
        Dim target As matObj = If(m_material, Me)
        Known(target.m_temperature, "temperature")
        Known(target.m_pressure, "pressure")
        target.Fractions()
        target.m_presentPhase = PHASE
    End Sub
End Class

End Namespace
