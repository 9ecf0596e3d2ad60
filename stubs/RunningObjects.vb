' Stand-in for the Visual Basic run-time's GetObject, which under Mono cannot attach to a running
' component ("Cannot create ActiveX component"). It sits in the extension's namespace, so the
' extension's calls bind to it unchanged: GetObject(, progId) gives the object running under that
' ProgId and raises error 429 when none runs. A program that starts registers itself here.
Imports System.Collections.Generic

Namespace ActiveXtender11

Public Module RunningObjects
    Private ReadOnly m_running As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Sub RegisterRunning(ByVal progId As String, ByVal obj As Object)
        m_running(progId) = obj
    End Sub

    Public Sub RevokeRunning(ByVal progId As String)
        m_running.Remove(progId)
    End Sub

    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If [Class] IsNot Nothing AndAlso m_running.ContainsKey([Class]) Then Return m_running([Class])
        Err.Raise(429, , "Cannot create ActiveX component.")
        Return Nothing
    End Function
End Module

End Namespace
