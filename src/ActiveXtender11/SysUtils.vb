Imports Microsoft.Win32

Namespace ActiveXtender11
''' <summary>
''' Quick access to registery part for operational unit
''' the 32 bits view is read first, then the 64 bits view on a x64 os
''' </summary>
''' <remarks></remarks>
Module SysUtils

    ''' <summary>
    '''read a string in the register
    ''' </summary>
    ''' <param name="SubKeyPath">Sub Path into the hive</param>
    ''' <param name="value">register value</param>
    ''' <param name="hKey"> Localmachine or currentuser</param>
    '''<remarks />
    Function regKeyGetString(ByVal SubKeyPath As String, ByVal value As String,
                                    Optional ByVal hKey As RegistryHive = RegistryHive.LocalMachine) As Object
        On Error GoTo err_Renamed
        Dim registre As RegistryKey

        Dim loc_Rep As String
        Dim Res As Object = Nothing
        Dim viewCount As Integer
        Dim i As Short
        Dim reg64 As RegistryKey
        Dim baseKey As RegistryKey

        ' Number of registry views to try: only the 32-bit view on a 32-bit system, and the 64-bit
        ' view as well on a 64-bit one.
        viewCount = IIf(Environment.Is64BitOperatingSystem, 2, 1)

        baseKey = RegistryKey.OpenBaseKey(hKey, RegistryView.Registry32)
        For i = 1 To viewCount
            registre = Nothing
            If (i <> 1) Then
                If (baseKey IsNot Nothing) Then
                    baseKey.Close()
                End If
                ' The 32-bit base key is closed before the 64-bit one replaces it, so only one
                ' base key is open at a time.
                baseKey = RegistryKey.OpenBaseKey(hKey, RegistryView.Registry64)
            End If
            If baseKey IsNot Nothing Then
                registre = baseKey.OpenSubKey(SubKeyPath, False)
                If (registre IsNot Nothing) Then
                    loc_Rep = registre.GetValue(value, Nothing)
                    ' A value found in the 32-bit view is returned at once, and the 64-bit view is
                    ' never read.
                    If loc_Rep IsNot Nothing Then
                        Res = loc_Rep
                        registre.Close()
                        baseKey.Close()
                        Return Res
                    End If
                    registre.Close()
                End If
            End If
        Next
        If (baseKey IsNot Nothing) Then
            baseKey.Close()
        End If
        ' Reaching here means neither view holds the value, so Nothing is returned.
        If registre Is Nothing Then
            Return Res
        Else
            registre.Close()
            Return Res
        End If

err_Renamed:
        ' On any error both keys are closed, and the function returns Nothing after the popup.
        If (baseKey IsNot Nothing) Then
            baseKey.Close()
        End If
        If (registre IsNot Nothing) Then
            registre.Close()
        End If
        popUpError(100, "regOpenGetList", Nothing)

    End Function

End Module
End Namespace
