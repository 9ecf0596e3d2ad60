Namespace ActiveXtender11
''' <summary>
''' The CAPE-OPEN side of a material: the thermo material object that holds the fluid's state for
''' the unit, and the error object the ECape members forward to.
''' </summary>
Partial Public Class MaterialClass
    Private m_error As CapeError.CapeErrorCO

    ''' <summary>
    ''' Creates the thermo material object on first use and gives it the fluid's compounds. It is
    ''' also the material's context and equilibrium routine.
    ''' </summary>
    Private Sub SetMaterialClass()
        If m_pmo Is Nothing Then m_pmo = New VBPPKGADAPTERLib.matObj
        m_pmo.SetCompoundList(m_compIds)
        m_mo = m_pmo
        m_matContxt = m_pmo
        m_equil = m_pmo
        m_supportedPhases = m_pmo.PhaseLabels
    End Sub
End Class
End Namespace
