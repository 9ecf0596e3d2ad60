' Wraps a one-based VB Collection of material objects behind add, index, count, enumerate and
' remove calls, with Terminate tearing the whole set down; Add and Item swallow errors, so a
' failed lookup leaves Item returning Nothing.
Imports System

Namespace ActiveXtender11
Class COMaterials
    Implements IEnumerable
    Private m_COMaterials As Collection
    Public Sub New()
        m_COMaterials = New Collection
    End Sub
    Public Sub Add(ByRef COMaterial As Object)
        'here it is not an object but a variant
        On Error Resume Next
        m_COMaterials.Add(COMaterial)
    End Sub
    Public Function Item(ByRef index As Integer) As Object
        'here it is not an object but a variant
        On Error Resume Next
        Item = m_COMaterials.Item(index)
    End Function
    Public Function Count() As Integer
        Return m_COMaterials.Count
    End Function
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return m_COMaterials.GetEnumerator
    End Function
    Public Sub Remove(ByRef index As Integer)
        m_COMaterials.Remove(index)
    End Sub
    Public Sub Terminate()
        Dim i As Integer
        ' Count is read once, so with 3 items the loop runs three times, each pass terminating and
        ' removing whatever is currently first.
        For i = 1 To m_COMaterials.Count
            DirectCast(m_COMaterials.Item(1), MaterialClass).Terminate()
            m_COMaterials.Remove(1)
        Next
        m_COMaterials = Nothing
    End Sub

    Private Sub Class_Terminate_Renamed()
    End Sub
End Class
End Namespace
