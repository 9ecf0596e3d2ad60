' Converts property values between plain scalars and the arrays used to exchange them. Setting
' wraps a Double, Integer, String or Boolean into a one-element typed array, and getting reads
' element 0 back. A flat object array can also be cut into one per-component block. Every routine
' shows a message box when an error occurs, and the function then returns its default value.
Imports Microsoft.Win32

Namespace ActiveXtender11
Module SetGetProp

    Public Function SASetProp(ByVal vnt As Object) As Object
        On Error GoTo Err_Renamed
        Dim varT As Integer
        Dim oneD() As Double
        Dim oneI() As Integer
        Dim oneS() As String
        Dim oneL() As Boolean
        varT = VarType(vnt)
        ReDim oneD(0), oneI(0), oneS(0), oneL(0)

        ' VarType sets the vbArray bit for any array, so arrays are returned unchanged and never
        ' wrapped twice.
        If varT And vbArray Then
            SASetProp = vnt
            Exit Function
        End If

        Select Case varT
            Case vbDouble
                oneD(0) = vnt
                SASetProp = oneD
            Case vbInteger
                oneI(0) = vnt
                SASetProp = oneI
            Case vbString
                oneS(0) = vnt
                SASetProp = oneS
            Case vbBoolean
                oneL(0) = vnt
                SASetProp = oneL
            ' Any other scalar type, such as Single or Date, leaves the result as Nothing.
            Case Else
                Exit Function
        End Select

        Exit Function

Err_Renamed:
        MsgBox("ERROR_UNEXPECTED in SASetProp")
    End Function


    Public Function SAGetProp(ByVal vnt As Object) As Object
        On Error GoTo Err_Renamed
        Dim varT As Integer

        varT = VarType(vnt)

        If (varT And vbArray) = 0 Then
            SAGetProp = vnt
            Exit Function
        End If

        ' Subtracting vbArray leaves the element type, e.g. a Double array gives 8192 + 5 - 8192 =
        ' 5 = vbDouble; arrays of other element types return Nothing.
        Select Case varT - vbArray
            Case vbDouble
                SAGetProp = vnt(0)
            Case vbInteger
                SAGetProp = vnt(0)
            Case vbString
                SAGetProp = vnt(0)
            Case vbBoolean
                SAGetProp = vnt(0)
            Case Else
                Exit Function
        End Select

        Exit Function

Err_Renamed:
        MsgBox("ERROR_UNEXPECTED in SAGetProp")
    End Function

    Public Function SAGetConstProp(ByRef vnt As Object, ByRef numComps As Integer, ByRef reqProp As Integer) As Object
        On Error GoTo Err_Renamed
        Dim varT, i As Integer
        Dim loc_rr As Object

        ' The input must be an object array that passes the dimensions and varLength checks with
        ' at least numComps*(reqProp+1) elements, otherwise the message is shown and Nothing is
        ' returned.
        If (VarType(vnt) = (vbObject + vbArray)) AndAlso (dimensions(vnt) = 1) AndAlso
                    ((varLength(vnt, Nothing)) >= (numComps * (reqProp + 1))) Then

            ReDim loc_rr(numComps - 1)
            For i = 0 To numComps - 1
                ' Copies block reqProp of size numComps, e.g. numComps=3, reqProp=2 needs 9
                ' elements and copies indices 6, 7 and 8.
                loc_rr(i) = vnt((numComps * reqProp) + i)
            Next
            SAGetConstProp = loc_rr
            Exit Function
        Else
            GoTo Err_Renamed
        End If

Err_Renamed:
        MsgBox("Wrong argument for SAGetProp (" + variantToStrAlways(vnt) +
                ". It must be a 1 dimension array of variants")
    End Function

    Public Function SAGetSingleDoubleProp(ByVal vnt As Object) As Double
        On Error GoTo Err_Renamed
        Dim varT As Integer

        varT = VarType(vnt)

        ' An array of any element type yields its element 0 converted to Double.
        If varT And vbArray Then
            SAGetSingleDoubleProp = vnt(0)
            Exit Function
        End If
        ' A scalar that is not a Double returns 0 without any message.
        If Not (vbDouble = varT) Then
            Exit Function
        End If

        SAGetSingleDoubleProp = vnt

        Exit Function

Err_Renamed:
        MsgBox("ERROR_UNEXPECTED in SAGetSingleDoubleProp")
    End Function
End Module
End Namespace
