' Collects shared helpers for the component: Win32 declarations for window placement, module
' paths, the temp folder and file lookup; form display and keystroke forwarding into combo boxes;
' error reporting that logs, shows message boxes or re-raises through the VB Err object; and
' late-bound helpers that treat Object values as arrays to grow, insert into, remove from, search,
' compare and format. The error helpers chain together: logError writes a trace line through
' logAlways and then calls raiseError, which stamps Err and re-raises through forwardError. The
' array helpers rely on varLength and safeLBound to treat Nothing as an empty array, and on
' VarType to choose how to resize or compare. The only shared mutable state is the application
' name, which setApplicationName writes and getApplicationName reads for the titles of the popUp
' message boxes.
Option Strict Off
Option Explicit On

Imports System.IO

Namespace ActiveXtender11
Module Utils

    ''' <summary>
    ''' Mirrors the Win32 SYSTEMTIME layout of eight 16-bit fields. fileDate fills it through
    ''' FileTimeToSystemTime, and fileDateMonthDayYear reads wMonth, wDay and wYear from it.
    ''' </summary>
    Public Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure

    ''' <summary>
    ''' Win32 FILETIME, split into the low and high 32-bit halves of a 64-bit tick count. It is only
    ''' passed by reference to the conversion calls and is never combined into one value here.
    ''' </summary>
    Public Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer

    End Structure
    ''' <summary>
    ''' Buffer that FindFirstFile fills. The API writes into it by position, so the field order and
    ''' the fixed-size character arrays must match the native layout. Only ftLastWriteTime is read,
    ''' by fileDate.
    ''' </summary>
    Public Structure WIN32_FIND_DATA
        Dim dwFileAttributes As Integer
        Dim ftCreationTime As FILETIME
        Dim ftLastAccessTime As FILETIME
        Dim ftLastWriteTime As FILETIME
        Dim nFileSizeHigh As Integer
        Dim nFileSizeLow As Integer
        Dim dwReserved0 As Integer
        Dim dwReserved1 As Integer
        ''' <summary>
        ''' Marshalled as an inline array of MAX_PATH characters, so the structure has the size the
        ''' ANSI find API expects.
        ''' </summary>
        <VBFixedString(MAX_PATH), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MAX_PATH)> Dim cFileName() As Char
        <VBFixedString(14), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=14)> Dim cAlternate() As Char
    End Structure
    Public Declare Function SetForegroundWindow Lib "user32" (hWnd As Integer) As Integer

    ''' <summary>
    ''' HRESULT-style success codes: S_FALSE still means success, but with a negative answer.
    ''' </summary>
    Public Const S_OK = 0, S_FALSE = 1
    Public Const WAIT_TIMEOUT = 258
    'windows API constants
    Public Const MAX_PATH As Short = 260

    ''' <summary>
    ''' Compared with the search handle in checkFileExistsCore. As a Short, -1 widens to the Integer
    ''' -1 for that comparison.
    ''' </summary>
    Public Const INVALID_HANDLE_VALUE As Short = -1

    Private Const LAST_ERROR_CODE As Short = 503
    Private Const FORMAT_MESSAGE_FROM_SYSTEM = 4096
    Private Const SWP_NOMOVE As Short = &H2
    Private Const SWP_NOSIZE As Short = &H1
    Private Const SWP_ASYNCWINDOWPOS = &H4000
    Private Const SWPFLAGS As Boolean = SWP_NOMOVE Or SWP_NOSIZE
    Private Const HWND_TOPMOST As Short = -1
    Private Const HWND_NOTOPMOST As Short = -2
    'windows API declarations
    Public Declare Function SetWindowPos Lib "user32" (hWnd As Integer, hWndInsertAfter As Integer, x As Integer, Y As Integer, cx As Integer, cy As Integer, wFlags As Integer) As Integer

    ''' <summary>
    ''' ANSI entry points. The callers preallocate the string buffers these functions write into,
    ''' with lengths that match the size arguments they pass.
    ''' </summary>
    Private Declare Function GetModuleHandle Lib "kernel32" Alias "GetModuleHandleA" (lpModuleName As String) As Integer
    Private Declare Function getModuleFilename Lib "kernel32" Alias "GetModuleFileNameA" (hModule As Integer, lpFileName As String, nSize As Integer) As Integer

    Public Declare Function GetActiveWindow Lib "user32" () As Integer
    Private Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (lpLibFileName As String) As Integer
    Private Declare Function GetProcAddress Lib "kernel32" (hModule As Integer, lpProcName As String) As Integer
    Private Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (nBufferLength As Integer, lpBuffer As String) As Integer

    ''' <summary>
    ''' Set through setApplicationName. While it is empty or unset, getApplicationName falls back to
    ''' the component name.
    ''' </summary>
    Public m_applicationName As String

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds.
    ''' </summary>
    Public Declare Sub KernelSleep Lib "kernel32" Alias "Sleep" (dwMilliseconds As Integer)

    ''' <summary>
    ''' Used only by checkFileExistsCore. Every handle it returns must be released with FindClose.
    ''' </summary>
    Private Declare Function FindFirstFile Lib "kernel32" Alias "FindFirstFileA" (lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer

    Private Declare Function FindClose Lib "kernel32" (hFindFile As Integer) As Integer

    Public Declare Function FileTimeToLocalFileTime Lib "kernel32" (ByRef lpFileTime As FILETIME, ByRef lpLocalFileTime As FILETIME) As Integer

    Public Declare Function FileTimeToSystemTime Lib "kernel32" (ByRef lpFileTime As FILETIME, ByRef lpSystemTime As SYSTEMTIME) As Integer

    Public Declare Function GetLastError Lib "kernel32" () As Integer

    Public Declare Function FormatMessage Lib "kernel32" Alias "FormatMessageA" (dwFlags As Integer, lpSource As Integer, dwMessageId As Integer, dwLanguageId As Integer, lpBuffer As String, nSize As Integer, Arguments As Integer) As Integer

    ''' <summary>
    ''' Selects between ShowDialog (Modal, the default in showUp) and Show (Normal).
    ''' </summary>
    Public Enum FormShowStyle
        Normal
        Modal
    End Enum

    ''' <summary>
    ''' Shows frm modally by default and blocks until it is closed or hidden; with Normal it shows
    ''' frm without blocking.
    ''' </summary>
    Public Function showUp(ByRef frm As System.Windows.Forms.Form, Optional ByRef amode As FormShowStyle = FormShowStyle.Modal, Optional ByRef topMost As Boolean = False)
        If amode = FormShowStyle.Modal Then
            'Note: using showDialog the form will not be showed in taskbar neither it will be maximized or minimized ..
            ' Mono leaves the other forms disabled when a dialog ends by hiding itself, so those
            ' that were enabled are enabled again.
            Dim others As New List(Of System.Windows.Forms.Form)(System.Windows.Forms.Application.OpenForms.OfType(Of System.Windows.Forms.Form)().Where(Function(f) f.Enabled))
            ' The snapshot above must be taken before this call. Afterwards the other forms may be
            ' left disabled, and they would then no longer pass the Enabled filter.
            frm.ShowDialog()
            others.ForEach(Sub(f) f.Enabled = True)

        Else
            frm.Show()
        End If
    End Function
    ''' <summary>
    ''' Treats Escape as a close request and returns True only if the form really became hidden. If
    ''' a closing handler cancels, the form stays visible and the result is False. Every other key
    ''' returns False.
    ''' </summary>
    Public Function accelerators(ByRef frm As System.Windows.Forms.Form, ByRef KeyCode As Short, ByRef shift As Short) As Boolean
        accelerators = False
        If KeyCode = System.Windows.Forms.Keys.Escape Then
            frm.Close()
            accelerators = Not frm.Visible
        End If
    End Function

    ''' <summary>Manage keystroke on combo boxes (for free editing configurations) </summary>
    ''' <param name="keyascii">pressed key as char</param>
    ''' <param name="combo">combobox</param>
    ''' <remarks>
    ''' syntax is: forwardKeyAscii KeyAscii, Combo1, Combo2..
    ''' </remarks>
    Public Sub forwardKeyAscii(ByRef keyascii As Char, ByRef combo As Object)
        ' combo is late bound, so any control that exposes Visible, Focus, Text, SelectionStart
        ' and SelectionLength works; a missing member fails at run time. A hidden control is left
        ' untouched.
        If combo.Visible Then
            combo.Focus()
            ' Any key except Enter replaces the whole text with that one character and puts the
            ' caret after it, so typing starts a fresh entry. Enter instead sets the selection
            ' length to the full text length.
            If keyascii <> Chr(13) Then
                combo.SelectionLength = 0
                combo.Text = keyascii
                combo.SelectionStart = Len(combo.Text)
            Else
                combo.SelectionLength = Len(combo.Text)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Copies a key pressed elsewhere into combo, so the user can start typing without first
    ''' clicking it. The text changes only for key codes above Keys.Help, except NumLock; Enter only
    ''' moves the focus.
    ''' </summary>
    Public Sub forwardKey(ByRef KeyCode As Short, ByRef combo As System.Windows.Forms.ComboBox)
        ' avoid changing combobox contents for spacebar and numlock
        If KeyCode > System.Windows.Forms.Keys.Help And KeyCode <> System.Windows.Forms.Keys.NumLock Then
            combo.Text = Chr(KeyCode)
            combo.Focus()
            combo.SelectionStart = Len(combo.Text)
            combo.SelectionLength = 0
            ' Clearing the text after focusing means each branch below starts from empty and
            ' writes at most one character.
            combo.Text = Nothing
            If KeyCode = System.Windows.Forms.Keys.Delete Then                 ' i.e CANC on numeric keypad 
                combo.Text = Chr(KeyCode)
            ElseIf KeyCode > System.Windows.Forms.Keys.Help And KeyCode <= System.Windows.Forms.Keys.Z Then
                combo.Text = Chr(KeyCode)
            Else
                Select Case KeyCode
                    ' Subtracting NumPad0 gives the digit; NumPad7 gives 7.
                    Case System.Windows.Forms.Keys.NumPad0 To System.Windows.Forms.Keys.NumPad9
                        ' With Option Strict Off, the Integer difference is converted to its
                        ' string form when it is assigned to Text.
                        combo.Text = KeyCode - System.Windows.Forms.Keys.NumPad0
                    Case System.Windows.Forms.Keys.Subtract    ' i.e. '-'
                        combo.Text = "-"
                    Case System.Windows.Forms.Keys.Decimal     ' on numeric keypad
                        combo.Text = "."
                End Select
            End If
            ' The caret goes after whatever was written. If no branch matched, the text stays
            ' empty and the caret sits at 0.
            combo.SelectionStart = Len(combo.Text)
        ElseIf KeyCode = System.Windows.Forms.Keys.Separator Or KeyCode = System.Windows.Forms.Keys.Enter Then
            combo.Focus()
        End If
    End Sub
    ''' <devdoc>
    ''' in case of blank lastError it is retrieved
    ''' </devdoc>
    Public Function getLastWinError(Optional ByRef lastError As Integer = 0) As String
        ' Returns the system message text for lastError, using Err.LastDllError when 0 is passed.
        ' lastError is ByRef, so the caller's variable receives the code that was looked up. When
        ' no code is available, the result is Nothing.
        If lastError = 0 Then
            lastError = Err.LastDllError
            If lastError = 0 Then
                Exit Function
            End If
        End If
        Dim buffer As String
        ' FormatMessage writes into this preallocated buffer and returns the number of characters
        ' written, and Left trims the unused space padding with that count. A failed call returns
        ' 0, which gives an empty string, and treatLastWinError reads that as no error.
        buffer = Space(1200)
        Dim numChars As Integer

        numChars = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, lastError, 0, buffer, 1199, 0)
        getLastWinError = Left(buffer, numChars)
    End Function
    ''' <devdoc>
    ''' return False if real lastWinError occurred
    ''' </devdoc>
    Public Function treatLastWinError(Optional ByRef whileDoing As String = "", Optional ByRef lastError As Integer = 0) As Boolean
        ' Returns True when there is no error text to show. After showing the error popup it
        ' returns the unassigned Boolean default, False. Passing lastError 0 makes it check
        ' Err.LastDllError from the most recent Declare call.
        Dim msg As String

        msg = getLastWinError(lastError)
        If Len(msg) > 0 Then
            popUpError(CShort(lastError), msg, whileDoing)
        Else
            treatLastWinError = True
        End If
    End Function
    Public Sub setApplicationName(ByRef newAppName As String)
        m_applicationName = newAppName
    End Sub
    Public Function getApplicationName() As String
        ' Len of Nothing is 0, so an unset name also falls back to the component name.
        getApplicationName = IIf(Len(m_applicationName) > 0, m_applicationName, "ActiveXtender11")
    End Function
    ''' <summary>
    ''' Stamps the number, the message and the component as source onto Err, then re-raises through
    ''' forwardError. It never returns normally: control passes to the caller's error handler, or to
    ''' a handler further up the call chain.
    ''' </summary>
    Public Sub raiseError(ByRef errNumber As Short, ByRef msg As String, Optional ByRef functName As Object = Nothing)

        If errNumber < vbObjectError Then
            errNumber = errNumber + vbObjectError
        End If
        Err.Number = errNumber
        Err.Description = msg
        Err.Source = "ActiveXtender11"
        forwardError()
    End Sub

    ''' <devdoc>
    ''' Warning :logError should never be used in unit module for standard dispatch process. 
    ''' if an error occurs in a services method it should simply 'check CheckRunningHR or raiseERROR.
    ''' logError otherwise would generate a popup seen by the user
    ''' </devdoc>
    Public Sub logError(ByRef errNumber As Short, ByRef msg As String, Optional ByRef functName As Object = Nothing)
        ' Clears any pending Err first, so the error raised afterwards carries only errNumber and
        ' msg. The message is written to the trace file before the raise, because nothing after
        ' raiseError runs.
        Err.Clear()
        If IsNothing(functName) Then
            functName = Nothing
        End If
        logAlways(functName + " ERROR: " + msg)
        raiseError(errNumber, msg)
    End Sub
    ''' <summary>
    ''' Shows a modal critical message box titled with the application name. errNumber 100 serves as
    ''' a generic code and is left out of the text. For example, popUpError(5, "disk full", "save")
    ''' shows "ERROR 5: disk full (save)", while errNumber 100 gives "ERROR: disk full (save)".
    ''' </summary>
    Public Sub popUpError(ByVal errNumber As Short, ByVal msg As String, Optional ByRef functName As Object = Nothing)
        ' If a VB error is still pending, its number, source and description are appended. Called
        ' from an error handler, the box then reports both the caller's text and the trapped
        ' error.
        If Err.Number > 0 Then
            msg += ". " & Err.Number & ":" & Err.Source & ":" & Err.Description
        End If
        If IsNothing(functName) Then
            functName = ""
        End If
        logVar("popUp" & functName + " ERROR: " + msg)
        Dim strSuffix As String
        If errNumber <> 100 Then
            strSuffix = " " & errNumber
        End If
        ' An empty or Nothing message is replaced, so the box never shows the bare prefix.
        If Len(msg) = 0 Then
            msg = "<UNEXPECTED ERROR>"
        End If
        MsgBox("ERROR" & strSuffix & ": " & msg + IIf(Len(functName) = 0, "", " (" & functName & ")"), MsgBoxStyle.Critical, getApplicationName())
    End Sub
    ''' <summary>
    ''' Shows msg unchanged in an information box titled with the application name.
    ''' </summary>
    Public Sub popUpInfo(ByRef msg As String)
        logVar("popUpWarning: " & msg)
        MsgBox(msg, MsgBoxStyle.Information, getApplicationName())
    End Sub
    ''' <summary>
    ''' Uses the same layout as popUpError with an exclamation icon, but suppresses both 0 and 100
    ''' and never appends a pending Err. For example, (7, "low memory") shows "WARNING 7: low
    ''' memory".
    ''' </summary>
    Public Sub popUpWarning(ByVal errNumber As Short, ByRef msg As String)
        logVar("popUpWarning: " & msg)
        Dim strSuffix As String
        If errNumber <> 0 And errNumber <> 100 Then
            strSuffix = " " & errNumber
        End If
        MsgBox("WARNING" & strSuffix & ": " & msg, MsgBoxStyle.Exclamation, getApplicationName())
    End Sub
    ''' <summary>used in error section to re-raise an error. It adds .</summary>
    ''' <param name="suffixDes">optional description suffix.</param>
    ''' <remarks></remarks>
    Public Sub forwardError(Optional ByRef suffixDes As String = "")
        ' Re-raises with the current Err.Number and description, plus suffixDes. It must be called
        ' while Err still holds the error, before Err.Clear or a statement that resets Err.
        Err.Raise(Err.Number, , Err.Description & suffixDes)
    End Sub
    Public Sub logVar(ByVal [var] As Object, Optional ByRef amode As Object = Nothing)
    End Sub
    Public Sub logTMP(ByRef msg As Object)
    End Sub
    Public Sub popUpTmp(ByRef msg As String, Optional ByRef where As String = "")
    End Sub
    ''' <summary>
    ''' Returns the system temp folder, cut at the first NUL the API wrote into the MAX_PATH buffer.
    ''' GetTempPath returns 0 on failure, and the result is then Nothing. The returned path ends
    ''' with a backslash, which logAlways relies on when it appends the file name.
    ''' </summary>
    Private Function GetFileTmpPath()
        Dim tempPath As String
        tempPath = New String(Chr(0), MAX_PATH)
        If GetTempPath(MAX_PATH, tempPath) <> 0 Then
            GetFileTmpPath = Left(tempPath, InStr(1, tempPath, Chr(0)) - 1)
        Else
            GetFileTmpPath = Nothing
        End If

    End Function
    ''' <devdoc>
    ''' ignore errors in write procedure
    ''' </devdoc>
    Public Sub logAlways(ByVal [var] As Object, Optional ByRef removePreffix As Boolean = False)
        ' Appends one line per call to Unit.trc in the temp folder. The file is opened and closed
        ' on each call, so no file number stays open between calls. Any failure, including one
        ' while formatting var, is caught and shown in a message box instead of being passed on.
        On Error GoTo errorHandler
        Dim msg As String
        Dim freeFileNum As Short

        ' FreeFile gives a VB file number not in use. FileClose must release it on both the normal
        ' path and the error path.
        freeFileNum = FreeFile()
        ' Append mode creates the file if it does not exist and writes after any existing content.
        FileOpen(freeFileNum, GetFileTmpPath() + "Unit" + ".trc", OpenMode.Append, OpenAccess.Write, OpenShare.Default, -1)

        msg = variantToStrAlways([var])
        If Not removePreffix Then
            msg = "ActiveXtender11: " & msg
        End If
        PrintLine(freeFileNum, msg)

        FileClose(freeFileNum)
        Exit Sub
errorHandler:
        FileClose(freeFileNum)
        MsgBox("problem writing trace file" + Err.Description)
    End Sub
    ''' <summary>
    ''' Returns the lower bound of dimension numDim (1 by default). It returns 0 for Nothing, and
    ''' also after a popup for a non-array or for numDim 0. A dimension that does not exist jumps to
    ''' er and yields 0 as well, so callers cannot tell these cases from a real lower bound of 0.
    ''' </summary>
    Public Function safeLBound(ByRef v As Object, Optional ByVal numDim As Object = Nothing) As Integer
        Dim msg As String
        safeLBound = 0
        If IsNothing(v) Then
            Exit Function
        End If
        If Not isArray_Renamed(v) Then
            popUpError(100, "safeLBound called with a variant which is not an array nor empty")
            Exit Function
        End If
        ' Error trapping starts only here, so the popups above are never swallowed. From this
        ' point a bad dimension just returns the default 0.
        On Error GoTo er
        If IsNothing(numDim) Then
            numDim = 1
        End If
        If numDim = 0 Then
            popUpError(100, "safeLBound cannot be used with numDim=0: " & variantToStrAlways(v))
            Exit Function
        End If
        safeLBound = LBound(v, numDim)
        Exit Function
er:
    End Function
    Public Function safeUBound(ByRef v As Object, Optional ByVal numDim As Object = Nothing) As Integer
        ' Computed as lower bound + length - 1. Nothing gives 0 + 0 - 1 = -1, so a loop from
        ' safeLBound to safeUBound runs zero times. Bounds 1 to 5 give 1 + 5 - 1 = 5. A non-array
        ' gives 0 + (-1) - 1 = -2, after two popups.
        safeUBound = safeLBound(v, numDim) + varLength(v, numDim) - 1
    End Function
    ''' <summary>
    ''' Counts the elements along numDim (1 by default) as UBound - LBound + 1; bounds 0 to 3 give
    ''' 4. Nothing counts as 0. A non-array or numDim 0 shows a popup and returns -1, and a
    ''' dimension that does not exist is trapped and also returns -1.
    ''' </summary>
    Public Function varLength(ByRef v As Object, Optional ByVal numDim As Object = Nothing) As Integer
        Dim msg As String

        varLength = -1
        If IsNothing(v) Then
            varLength = 0
            Exit Function
        End If
        If Not isArray_Renamed(v) Then
            popUpError(100, "varLength called with a variant which is not an array nor empty")
            Exit Function
        End If
        On Error GoTo er
        If IsNothing(numDim) Then
            numDim = 1
        End If
        If numDim = 0 Then
            popUpError(100, "varlength cannot be used with numDim=0: " & variantToStrAlways(v))
            Exit Function
        End If
        varLength = UBound(v, numDim) - LBound(v, numDim) + 1
        Exit Function
er:
    End Function
    Public Function isArray_Renamed(ByRef v As Object) As Boolean
        ' VarType sets the Array flag bit on array values, so masking with VariantType.Array
        ' detects an array of any element type. Nothing reports Object, which has no flag, and
        ' gives False.
        isArray_Renamed = (VarType(v) And VariantType.Array) <> 0
    End Function
    Public Function variantToStr(ByRef [var] As Object) As String
    End Function
    ''' <devdoc>
    ''' recover dimensions of a variant
    ''' </devdoc>
    Public Function dimensions(ByRef v As Object) As Short
        ' Detects 0, 1 or 2 dimensions by probing LBound on dimension 2. Success means at least
        ' two, so arrays with three or more dimensions are also reported as 2. Error 13 leaves the
        ' default 0, and any other failure gives 1.
        On Error GoTo er
        If Not isArray_Renamed(v) Then
            dimensions = 0
            Exit Function
        End If
        Dim testInt As Integer
        testInt = LBound(v, 2)
        dimensions = 2
        Exit Function
er:
        If Err.Number = 13 Then
            Exit Function
        End If
        dimensions = 1
    End Function
    ''' <devdoc>
    ''' returns the VariantType of a variant, arrays included
    ''' </devdoc>
    Public Function getVarType(ByRef [var] As Object) As VariantType
        ' For an array, returns the VarType of its first element with the Array flag added, so
        ' Object arrays holding mixed values are typed by their first element. A one-dimensional
        ' array of Doubles gives Double + Array, which varTypeName shows as "Array of double".
        ' Arrays need at least one element, since that first element is read.
        Dim ret As VariantType
        Dim numDim As Short

        numDim = dimensions([var])
        If numDim = 0 Then
            ret = VarType([var])
        ElseIf numDim = 1 Then
            ret = VarType([var](LBound([var], 1))) + VariantType.Array
        ElseIf numDim = 2 Then
            ret = VarType([var](LBound([var], 1), LBound([var], 2))) + VariantType.Array
        Else
            popUpError(100, "Sorry, variants of " & ret & " not supported", "getVarType")
        End If
        getVarType = ret
    End Function
    ''' <devdoc>
    ''' returns variant names
    ''' </devdoc>
    Public Function varTypeName(ByRef vt As VariantType) As String
        ' Maps a VariantType to a readable name and recurses for arrays: Double + Array falls to
        ' Case Else, lies above Array, and becomes "Array of " plus "double". VariantType.Integer
        ' is the 32-bit type, which is why it is labelled long.
        Dim ret As String
        Select Case vt
            Case VariantType.Double
                ret = "double"
            Case VariantType.Integer
                ret = "long"
            Case VariantType.Boolean
                ret = "bool"
            Case VariantType.String
                ret = "string"
            Case VariantType.Short
                ret = "(Non-long) integer"
            Case VariantType.Null
                ret = "null"
            Case VariantType.Empty
                ret = "Empty"
            Case VariantType.Object
                ret = "Variant"
            Case Else
                ' Values not above Array and without a named case, such as Single, Date or Array
                ' alone, are shown with their numeric code.
                If vt > VariantType.Array Then
                    ret = "Array of " & varTypeName(vt - VariantType.Array)
                Else
                    ret = "<Unknown> (" & vt & ")"
                End If
        End Select
        varTypeName = ret
    End Function
    ''' <devdoc>
    ''' returns safearray or single variable value 
    ''' </devdoc>
    Public Function variantToStrAlways(ByRef [var] As Object, Optional ByRef sep As Object = Nothing, Optional ByRef removeBrackets As Boolean = False) As String
        ' Formats any value for logs: scalars directly, one-dimensional arrays as "(a, b, c)", and
        ' two-dimensional arrays as rows in angle brackets inside the parentheses. A 2x2 array
        ' with 1, 2 in row 0 and 3, 4 in row 1 gives "(<1, 2>, <3, 4>)", and with removeBrackets
        ' "1, 2, 3, 4".
        On Error GoTo er
        Dim ret As String
        Dim numDim As Short
        numDim = dimensions([var])

        If Not isArray_Renamed([var]) Then
            ' Str always writes a period as the decimal separator, whatever the locale, and puts a
            ' leading space before non-negative numbers, so 2.5 becomes " 2.5".
            If VarType([var]) = VariantType.Double Or VarType([var]) = VariantType.Single Or VarType([var]) = VariantType.Decimal Then
                variantToStrAlways = Str([var])
                Exit Function
            Else
                variantToStrAlways = [var]
                Exit Function
            End If
        End If
        Dim i As Integer
        Dim j As Integer
        ' The default separator is set once here. It then reaches the recursive calls through the
        ' sep argument.
        If IsNothing(sep) Then
            sep = ", "
        End If
        If Not removeBrackets Then
            ret = "("
        End If
        For i = safeLBound([var], 1) To safeUBound([var], 1)
            If numDim = 2 Then
                If Not removeBrackets Then
                    ret += "<"
                End If
                For j = safeLBound([var], 2) To safeUBound([var], 2)
                    ret += variantToStrAlways([var](i, j), sep, removeBrackets)
                    If j < safeUBound([var], 2) Then
                        ret = ret & sep
                    End If
                Next
                If Not removeBrackets Then
                    ret += ">"
                End If
            Else                'monodimensional  
                ret += variantToStrAlways([var](i), sep, removeBrackets)
            End If
            If i < safeUBound([var], 1) Then
                ret = ret & sep
            End If
        Next
        If Not removeBrackets Then
            ret += ")"
        End If
        variantToStrAlways = ret
        Exit Function
er:

        ' After the message box, the function returns without a value, so the caller receives
        ' Nothing.
        MsgBox("ERROR_UNEXPECTED in variantToStrAlways of " & numDim & "dimensions. VT: '" & VarType([var]))
    End Function


    ''' <devdoc>
    ''' check if a variant is a safearray
    ''' </devdoc>
    Public Function CheckVARIANT(ByRef [var] As Object) As Boolean
        ' Returns True when LBound on dimension 1 succeeds, that is, when var is an array.
        ' Nothing, scalars and anything else make LBound fail, and the trap turns that into False.
        On Error GoTo er
        Dim checkLB As Integer
        CheckVARIANT = True
        checkLB = LBound([var], 1)
        Exit Function
er:
        CheckVARIANT = False
    End Function
    ''' <devdoc>
    ''' check global matching of variants
    ''' </devdoc>
    Public Function equalVariants(ByRef v1 As Object, ByRef v2 As Object) As Boolean
        ' Compares VarType first, so 1 as an Integer and 1 as a Double are unequal. Arrays must
        ' have the same bounds on dimension 1 and are then compared element by element, recursing
        ' into nested arrays; the first mismatch returns False.
        equalVariants = False

        If VarType(v1) = VarType(v2) Then
            ' The Array bit makes this condition non-zero, and therefore true, for any array.
            If (VarType(v1) And VariantType.Array) Then
                If LBound(v1, 1) = LBound(v2, 1) And UBound(v1, 1) = UBound(v2, 1) Then
                    Dim indx As Integer
                    For indx = LBound(v1, 1) To UBound(v1, 1)
                        If (isArray_Renamed(v1(indx))) Then
                            If (Not equalVariants(v1(indx), v2(indx))) Then
                                Exit Function
                            End If
                        Else
                            If v1(indx) <> v2(indx) Then
                                Exit Function
                            End If
                        End If
                    Next indx
                    equalVariants = True
                End If
            Else
                equalVariants = v1 = v2
            End If
        End If
    End Function
    ''' <devdoc>
    ''' If arrays: compare values in variants given a relError value 
    ''' </devdoc>
    Public Function equalDoubleArrays(ByRef v1 As Object, ByRef v2 As Object, Optional ByRef normalize As Object = Nothing, Optional ByRef argRelError As Object = Nothing) As Boolean
        ' Compares two one-dimensional arrays within a relative tolerance of 1e-6 by default;
        ' passing 0 also selects the default. For example, v1 = (100) and v2 = (100.00005) differ
        ' by 0.00005 / 100 = 5e-7, which is within tolerance. Only the upper bounds are compared,
        ' Nothing on either side gives False, and the first failing element stops the loop.
        Dim relError As Object
        If IsNothing(normalize) Then
            normalize = False
        End If
        relError = IIf(IsNothing(argRelError), 0, argRelError)
        If relError = 0 Then
            relError = 0.000001
        End If

        equalDoubleArrays = False
        If Not (IsNothing(v1) Or IsNothing(v2)) Then
            If UBound(v1, 1) = UBound(v2, 1) Then
                equalDoubleArrays = True
                Dim vv2 As Object
                Dim indx As Short
                ' Clone gives a separate array, so the scaling below never alters the caller's v2.
                vv2 = v2.Clone()
                ' Scales a copy of v2 so that its sum matches v1's. v1 = (1, 2, 3) sums to 6 and v2 =
                ' (2, 4, 6) to 12, so the copy becomes (1, 2, 3) and the arrays compare equal. A zero
                ' sum in v2 gives infinities or NaN.
                If normalize Then
                    Dim norm1 As Double
                    Dim norm2 As Double
                    norm1 = 0
                    norm2 = 0
                    For indx = LBound(v1, 1) To UBound(v1, 1)
                        norm1 = norm1 + v1(indx)
                    Next indx
                    For indx = LBound(v2, 1) To UBound(v2, 1)
                        norm2 = norm2 + v2(indx)
                    Next indx
                    For indx = LBound(v2, 1) To UBound(v2, 1)                 'this is for order sake
                        vv2(indx) = vv2(indx) * norm1 / norm2
                    Next indx
                End If
                For indx = LBound(vv2, 1) To UBound(vv2, 1)
                    If Not (VarType(v1(indx)) = VariantType.Integer Or VarType(v1(indx)) = VariantType.Double) Then
                        ' Elements of v1 that are neither Integer nor Double must match exactly,
                        ' and they are compared with the original v2, not the scaled copy.
                        equalDoubleArrays = v1(indx) = v2(indx)
                    Else
                        equalDoubleArrays = CalcRelError(v1(indx), vv2(indx)) <= relError
                    End If
                    If Not equalDoubleArrays Then
                        Exit For
                    End If
                Next indx
            End If
        End If
    End Function
    ''' <devdoc>
    ''' Give Back the Relative Error; if the reference value equals 0, give back the absolute value
    ''' </devdoc>
    Public Function CalcRelError(ByVal reference As Double, ByVal newVal As Double) As Double
        ' For example, reference 4 and newVal 5 give |5 - 4| / 4 = 0.25; reference 0 and newVal
        ' -0.3 give 0.3.
        If reference = 0 Then
            CalcRelError = Math.Abs(newVal)
        Else
            CalcRelError = Math.Abs((newVal - reference) / reference)
        End If
    End Function
    ''' <devdoc>
    ''' Give Back the Relative Error as string; if the reference value equals 0, give back the absolute value
    ''' </devdoc>
    Public Function RelErrorString(ByRef reference As Object, ByRef newVal As Object) As String
        ' For two arrays, joins the per-element results with each one preceded by ", ", so the
        ' text starts with a separator, for example ", 0.25, 0". It walks the bounds of reference.
        ' A Nothing newVal gives a fixed message; otherwise the Double from CalcRelError becomes
        ' text.
        Dim msg As String

        Dim indx As Integer
        If isArray_Renamed(reference) And isArray_Renamed(newVal) Then
            For indx = LBound(reference, 1) To UBound(reference, 1)
                msg = msg & ", " & RelErrorString(reference(indx), newVal(indx))
            Next indx
            RelErrorString = msg
        ElseIf IsNothing(newVal) Then
            RelErrorString = "new value is empty"
        Else
            RelErrorString = CalcRelError(reference, newVal)
        End If
    End Function
    ''' <devdoc>
    ''' normalize a vector of doubles (division by integral)
    ''' </devdoc>
    Public Sub normalizeVariant(ByRef v As Object)
        ' Divides each element in place by the sum of all elements: (1, 3) sums to 4 and becomes
        ' (0.25, 0.75). A sum of 0 produces infinities or NaN. Nothing and empty arrays are left
        ' as they are, because varLength is then 0.
        Dim integral As Double
        Dim i As Object
        Dim indx As Short
        If varLength(v) > 0 Then
            For i = LBound(v, 1) To UBound(v, 1)
                integral = v(i) + integral
            Next
            For i = LBound(v, 1) To UBound(v, 1)
                v(i) = v(i) / integral
            Next
        End If
    End Sub
    ''' <devdoc>
    ''' check if ALL elements of variant are =zero
    ''' </devdoc>
    Public Function allAreZero(ByRef v As Object) As Boolean
        ' Scans dimension 1 and stops at the first non-zero element. An empty array never enters
        ' the loop and returns True. v must be an array, since LBound is called directly.
        Dim i As Int32
        Dim indx As Short

        allAreZero = True

        For i = LBound(v, 1) To UBound(v, 1)
            If v(i) <> 0.0 Then
                allAreZero = False
                Exit For
            End If
        Next
    End Function


    ''' <devdoc>
    ''' check if variable is NOTHING. it corresponds to !isObject(var)
    ''' Obsolete check if parameters with type#Objects can return VarType of NOTHING and SUBTYPE nothing
    ''' </devdoc>
    Public Function isNothing_Renamed(ByRef [var] As Object) As Boolean
        ' Nothing reports VarType Object, and "Is Nothing" then confirms the reference is null. A
        ' non-null value, object or not, gives False.
        isNothing_Renamed = VarType([var]) = VariantType.Object And [var] Is Nothing
    End Function
    ''' <devdoc>
    ''' find pos in v where e element found, -1 if not found
    ''' </devdoc>
    Public Function findPosition(ByRef v As Object, ByRef e As Object) As Short
        ' Returns the index of the first element that matches e, or -1 if none does. Strings are
        ' compared through UCase, so "abc" matches "ABC"; Nothing matches only Nothing; other
        ' values use VB's loose equality. A non-array shows a popup and then returns -1 when
        ' reading its bounds fails.
        Dim msg As String

        Dim isMatching As Boolean
        Dim indx As Integer
        If IsNothing(v) Then
            findPosition = -1
            Exit Function
        End If
        If Not isArray_Renamed(v) Then
            popUpError(100, "findPosition was passed an invalid safearray")
        End If

        On Error GoTo er

        Dim ubnd As Integer
        Dim lbnd As Integer
        lbnd = LBound(v, 1)
        ubnd = UBound(v, 1)
        ' From here on, errors during comparisons, such as comparing incompatible types, reach the
        ' caller instead of returning -1.
        On Error GoTo 0

        findPosition = -1
        For indx = lbnd To ubnd
            If isNothing_Renamed(v(indx)) Or isNothing_Renamed(e) Then
                isMatching = isNothing_Renamed(v(indx)) And isNothing_Renamed(e)
            ElseIf VarType(e) = VariantType.String Then
                isMatching = UCase(e) = UCase(v(indx))
            Else
                isMatching = e = v(indx)
            End If
            If isMatching Then
                findPosition = indx
                Exit Function
            End If
        Next

        Exit Function
er:
        findPosition = -1
    End Function
    ''' <devdoc>
    ''' check if variant contains ELEMENT
    ''' </devdoc>
    Public Function contains(ByRef v As Object, ByRef e As Object) As Boolean
        contains = findPosition(v, e) > -1
    End Function
    ''' <devdoc>
    ''' ffunction version of addToVariant
    ''' </devdoc>
    Public Function faddToVariant(ByRef [var] As Object, ByRef val_Renamed As Object) As Object
        ' Appends through addToVariant, which may replace var with a new array, and returns that
        ' reference, so it can be used as x = faddToVariant(x, v).
        addToVariant([var], val_Renamed)
        faddToVariant = [var]
    End Function
    ''' <summary>
    ''' Allocates an Object array with indices 0 to length - 1, but only for String, Double,
    ''' Integer, Short and Boolean; any other type returns Nothing. The elements start as Nothing
    ''' whatever vbtype says, and length 0 gives an empty array with UBound -1.
    ''' </summary>
    Public Function createArray(ByRef vbtype As VariantType, ByVal length As Short, Optional ByRef startFromValue As Object = Nothing) As Object
        Dim v As Object
        If vbtype = VariantType.String Then
            ReDim v(length - 1)
        ElseIf vbtype = VariantType.Double Then
            ReDim v(length - 1)
        ElseIf vbtype = VariantType.Integer Then
            ReDim v(length - 1)
        ElseIf vbtype = VariantType.Short Then
            ReDim v(length - 1)
        ElseIf vbtype = VariantType.Boolean Then
            ReDim v(length - 1)
        End If
        createArray = v
    End Function
    ''' <summary>
    ''' Resizes var to indices 0 to length - 1 and keeps the existing elements. The type test
    ''' subtracts the Array flag from VarType. Any element type other than those listed shows a
    ''' popup and leaves var unchanged.
    ''' </summary>
    Public Sub extendArray(ByRef [var] As Object, ByVal length As Short)
        Dim vartype1 As VariantType
        vartype1 = VarType([var]) - VariantType.Array
        Select Case vartype1
            Case VariantType.String
                ReDim Preserve [var](length - 1)
            Case VariantType.Double
                ReDim Preserve [var](length - 1)
            Case VariantType.Integer
                ReDim Preserve [var](length - 1)
            Case VariantType.Short
                ReDim Preserve [var](length - 1)
            Case VariantType.Boolean
                ReDim Preserve [var](length - 1)
            Case VariantType.Object
                ReDim Preserve [var](length - 1)
            Case Else
                popUpError(100, "Variant of unknown type :" & varTypeName(vartype1), "extendArray")
        End Select
    End Sub
    ''' <devdoc>
    ''' if val_Renamed is an empty array: automatic dimensioning is managed. 
    ''' That is if v is empty, v is dimensioned as a vector of values with length=1 . 
    ''' v=createArray(VT_STR, 0) can be used before calling addToVariant if an empty vector is required
    ''' </devdoc>
    Public Sub addToVariant(ByRef [var] As Object, ByRef val_Renamed As Object)
        ' Appends val at the end of var, so (a, b) becomes (a, b, val) with val at index 2. When
        ' var is Nothing or empty, a one-element array is created from val's VarType, so val must
        ' then be a String, Double, Integer, Short or Boolean.
        Dim pos As Integer
        Dim vartype1 As VariantType
        vartype1 = VarType(val_Renamed)

        If varLength([var]) < 1 Then
            pos = 0
            [var] = createArray(vartype1, CShort(pos + 1))
        Else
            ' UBound + 1 is the next free index. extendArray then sizes the array to pos + 1
            ' elements, which assumes a lower bound of 0.
            pos = UBound([var], 1) + 1
            extendArray([var], CShort(pos + 1))
        End If
        [var](pos) = val_Renamed
    End Sub
    ''' <devdoc>
    ''' add a new row
    ''' </devdoc>
    Public Sub addToVariant2D(ByRef matrix2D As Object, ByRef newLine As Object)
        ' Stores newLine as a new column of matrix2D. Dimension 1 indexes positions within a line
        ' and dimension 2 counts lines, because ReDim Preserve can change only the last dimension.
        ' Adding (1, 2, 3) twice gives a 3x2 matrix with matrix2D(2, 1) = 3. Every line must have
        ' the same upper bound, since the first dimension cannot change after the first call. An
        ' empty newLine is ignored.
        Dim i As Integer
        Dim indx As Integer
        Dim ubnd As Integer
        Dim vartype1 As VariantType
        If varLength(newLine) < 1 Then
            Exit Sub
        End If
        vartype1 = VarType(newLine(LBound(newLine)))

        Dim lbnd As Integer
        lbnd = LBound(newLine, 1)
        ubnd = UBound(newLine, 1)

        If varLength(matrix2D) < 1 Then
            i = 0
            If vartype1 = VariantType.String Then
                ReDim matrix2D(ubnd, i)
            ElseIf vartype1 = VariantType.Double Then
                ReDim matrix2D(ubnd, i)
            ElseIf vartype1 = VariantType.Integer Then
                ReDim matrix2D(ubnd, i)
            ElseIf vartype1 = VariantType.Short Then
                ReDim matrix2D(ubnd, i)
            ElseIf vartype1 = VariantType.Boolean Then
                ReDim matrix2D(ubnd, i)
            End If
        Else
            i = UBound(matrix2D, 2) + 1
            If vartype1 = VariantType.String Then
                ReDim Preserve matrix2D(ubnd, i)
            ElseIf vartype1 = VariantType.Double Then
                ReDim Preserve matrix2D(ubnd, i)
            ElseIf vartype1 = VariantType.Integer Then
                ReDim Preserve matrix2D(ubnd, i)
            ElseIf vartype1 = VariantType.Short Then
                ReDim Preserve matrix2D(ubnd, i)
            ElseIf vartype1 = VariantType.Boolean Then
                ReDim Preserve matrix2D(ubnd, i)
            End If
        End If
        For indx = lbnd To ubnd
            matrix2D(indx, i) = newLine(indx)
        Next indx
    End Sub
    ''' <devdoc>
    ''' extract i-esima column
    ''' </devdoc>
    Public Function extractColumnFromMatrix(ByRef matrix2D As Object, ByVal colNumber As Short) As Object
        ' Copies matrix2D(i, colNumber) for each index of dimension 1 into a new array typed from
        ' the matrix's first element. With the layout addToVariant2D builds, colNumber selects one
        ' stored line. The copy is indexed from 0, so dimension 1 of the matrix must also start at
        ' 0.
        Dim v As Object
        Dim i As Integer

        Dim ret As Object
        v = createArray(getVarType(matrix2D) - VariantType.Array, CShort(UBound(matrix2D, 1) - LBound(matrix2D, 1) + 1))
        For i = LBound(v, 1) To UBound(v, 1)
            v(i) = matrix2D(i, colNumber)
        Next i

        extractColumnFromMatrix = v
    End Function

    ''' <devdoc>
    ''' vector element insert. It does not return variant content, but operates directly on variant
    ''' </devdoc>
    Public Sub insertIntoVariant(ByRef [var] As Object, ByRef pos As Integer, ByRef newVal As Object)
        ' Inserts newVal at pos and shifts the elements from pos to ubnd up by one: (a, b, c) with
        ' pos 1 becomes (a, newVal, b, c). The array grows only when newVal is a String, Double,
        ' Integer, Short or Boolean. A pos above ubnd shows a popup: pos = ubnd + 1 still appends,
        ' and larger values shift nothing.
        Dim i As Integer

        Dim ubnd As Integer
        ubnd = UBound([var], 1)
        If pos > ubnd Then
            popUpError(100, "variant has less than " & pos & "items", "insertIntoVariant")
        End If

        If VarType(newVal) = VariantType.String Then
            ReDim Preserve [var](ubnd + 1)
        ElseIf VarType(newVal) = VariantType.Double Or VarType(newVal) = VariantType.Integer Or VarType(newVal) = VariantType.Short Or VarType(newVal) = VariantType.Boolean Then
            ReDim Preserve [var](ubnd + 1)
        End If
        ' Walking down from the new last slot copies each element before its source is
        ' overwritten. An upward loop would repeat the same value.
        For i = ubnd + 1 To pos Step -1
            If i = pos Then
                [var](i) = newVal
            Else
                [var](i) = [var](i - 1)
            End If
        Next
    End Sub
    ''' <devdoc>
    ''' remove element from a safe array. If element is not found no error raised
    ''' </devdoc>
    Public Sub removeIfExisting(ByRef safearray As Object, ByRef findAndRemove As Object)
        ' Removes only the first match, found with findPosition's case-insensitive string rule;
        ' any later duplicates stay.
        Dim pos As Short
        pos = findPosition(safearray, findAndRemove)
        If pos >= 0 Then
            removeFromVariant(safearray, pos)
        End If
    End Sub
    ''' <summary>
    ''' Removes the element at pos by shifting the later elements down, so (a, b, c) with pos 0
    ''' becomes (b, c). Removing the only element of an array whose UBound is 0 sets var to Nothing,
    ''' which varLength still counts as 0. The array is shortened only when its first element is a
    ''' String or a Double.
    ''' </summary>
    Public Sub removeFromVariant(ByRef [var] As Object, ByVal pos As Integer)
        Dim i As Integer
        Dim ubnd As Integer


        ubnd = UBound([var], 1)
        If ubnd = 0 Then
            [var] = Nothing
            Exit Sub
        End If
        For i = pos To ubnd - 1
            [var](i) = [var](i + 1)
        Next

        If VarType([var](0)) = VariantType.String Then
            ReDim Preserve [var](ubnd - 1)
        ElseIf VarType([var](0)) = VariantType.Double Then
            ReDim Preserve [var](ubnd - 1)
        End If
    End Sub
    ''' <summary>
    ''' Swaps through a temporary. Equal positions leave the array unchanged.
    ''' </summary>
    Public Sub swapInVariant(ByRef [var] As Object, ByVal pos1 As Integer, ByVal pos2 As Integer)
        Dim tmp As Object
        tmp = [var](pos1)
        [var](pos1) = [var](pos2)
        [var](pos2) = tmp
    End Sub
    ''' <summary>sum all values in double array. example x=sumDoubleArray(z).</summary>
    ''' <returns></returns>
    Public Function sumDoubleArray(ByRef doubleArray As Object) As Object
        ' ret starts as Nothing, which VB's late-bound + treats as zero on the first addition, so
        ' (1.5, 2.5) sums to 4. An empty array returns Nothing.
        Dim i As Integer
        Dim ret As Object
        For i = LBound(doubleArray, 1) To UBound(doubleArray, 1)
            ret = ret + doubleArray(i)
        Next
        sumDoubleArray = ret
    End Function
    ''' <summary>filter array values using a boolean complianceList. if wholeRefValue is an array it is considered 'pointwise', if it is a scalar it compares with its element .</summary>
    ''' <returns></returns>
    Public Function filterArray(ByRef inputArr As Object, ByRef complianceList As Object, ByRef wholeRefValue As Object) As Object
        ' Appends each inputArr(i) whose complianceList(i) equals the reference value: (a, b, c)
        ' with (True, False, True) and True gives (a, c). When nothing matches, the result stays
        ' Nothing. All three arrays are indexed with the same i, so they must share bounds.
        Dim i As Short
        Dim wholeTmp As Object

        For i = LBound(inputArr, 1) To UBound(inputArr, 1)
            If isArray_Renamed(wholeRefValue) Then
                wholeTmp = wholeRefValue(i)
            Else
                wholeTmp = wholeRefValue
            End If
            If complianceList(i) = wholeTmp Then
                addToVariant(filterArray, inputArr(i))
            End If
        Next
    End Function
    ''' <summary>initialise an array dividing the totalFigure in equal parts. totalFigure is set to 1 by default, but it general can be any floating value not only a percentage</summary>
    ''' <returns></returns>
    Public Function equalizeInArray(ByVal numArrayItems As Short, Optional ByRef totalFigure As Object = Nothing) As Object
        ' Fills numArrayItems Doubles with totalFigure / numArrayItems: four items with the
        ' default 1.0 give 0.25 each, and three items of 10 give about 3.333 each. numArrayItems 0
        ' gives an empty array, and no division takes place.
        Dim res(numArrayItems - 1) As Double

        Dim indx As Short

        If IsNothing(totalFigure) Then
            totalFigure = 1.0
        End If
        For indx = 0 To numArrayItems - 1
            res(indx) = totalFigure / numArrayItems
        Next indx
        equalizeInArray = res
    End Function
    ''' <summary>
    ''' True if any bit of optionToCheck is set in optionBits. For example, 5 (binary 101) gives
    ''' True with 4 and False with 2, and a mask of several bits needs only one of them.
    ''' </summary>
    Public Function containsBitOption(ByVal optionBits As Short, ByVal optionToCheck As Short) As Boolean
        containsBitOption = (optionBits And optionToCheck) <> 0
    End Function
    ''' <summary>
    ''' When a equals b, b is returned.
    ''' </summary>
    Public Function Maximum(ByRef a As Object, ByRef b As Object) As Object
        Maximum = IIf(a > b, a, b)
    End Function

    Public Function Minimum(ByRef a As Object, ByRef b As Object) As Object
        Minimum = IIf(a < b, a, b)
    End Function

    ''' <summary>
    ''' whichBound 1 returns the largest element and any other value the smallest, folding Maximum
    ''' or Minimum over the array from its second element. For (3, 9, 4), 1 gives 9 and 0 gives 3.
    ''' Nothing or an empty array returns Nothing.
    ''' </summary>
    Public Function findArrayBound(ByRef anArray As Object, ByRef whichBound As Short) As Object
        Dim i As Short
        Dim BoundValue As Object

        If varLength(anArray) = 0 Then
            Exit Function
        End If

        BoundValue = anArray(LBound(anArray))

        For i = LBound(anArray) + 1 To UBound(anArray)
            If whichBound = 1 Then
                BoundValue = Maximum(BoundValue, anArray(i))
            Else
                BoundValue = Minimum(BoundValue, anArray(i))
            End If
        Next i
        findArrayBound = BoundValue
    End Function


    ''' <summary>
    ''' Returns the default string form of v through implicit conversion.
    ''' </summary>
    Public Function editReal(ByVal v As Double, Optional ByVal decimals As Object = Nothing, Optional ByVal exp As Object = Nothing) As String
        editReal = v

    End Function
    ''' <summary>
    ''' Checks that rgArray has exactly the VarType lngType (element type plus the Array flag) and
    ''' reports its bounds through the ByRef arguments. A type mismatch sets the bounds to 0 and -1
    ''' and returns False. The lower bound must be 0 or 1. With lngSize, the element count must
    ''' equal it (bounds 1 to 3 pass for size 3); without it, the array must be non-empty.
    ''' </summary>
    Public Function CheckSAFEARRAY(ByRef rgArray As Object, ByRef lngType As Integer, ByRef lngLowerBound As Integer, ByRef lngUpperBound As Integer, Optional ByRef lngSize As Object = Nothing) As Boolean
        CheckSAFEARRAY = True                                    ' default value
        If VarType(rgArray) <> lngType Then
            lngLowerBound = 0
            lngUpperBound = -1
            CheckSAFEARRAY = False
        Else
            lngLowerBound = safeLBound(rgArray)
            lngUpperBound = safeUBound(rgArray)
            If Not IsNothing(lngSize) Then
                If Not (lngLowerBound = 0 And lngUpperBound - lngLowerBound = lngSize - 1 Or lngLowerBound = 1 And lngUpperBound - lngLowerBound = lngSize - 1) Then
                    CheckSAFEARRAY = False
                End If
            Else
                If Not ((lngLowerBound = 0 Or lngLowerBound = 1) And lngUpperBound >= lngLowerBound) Then
                    CheckSAFEARRAY = False
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Clamps v into the range Low to up: with 0 to 10, the value 12 gives 10 and -3 gives 0.
    ''' </summary>
    Public Function setDblBounds(ByVal v As Double, ByVal Low As Double, ByVal up As Double) As Double
        setDblBounds = v
        If v < Low Then
            setDblBounds = Low
        End If
        If v > up Then
            setDblBounds = up
        End If
    End Function

    Public Function okMessage(ByRef bool As Boolean) As String
        If bool Then
            okMessage = "OK"
        Else
            okMessage = "Failed"
        End If
    End Function

    '   generic function for percentile
    Public Function ordinal(ByVal i As Short) As String
        ' Chooses the English suffix from the last digit, while the Mod 100 checks force 11, 12
        ' and 13 (and 111, 112 and so on) to "th": 1 gives 1st, 22 gives 22nd, 113 gives 113th,
        ' 104 gives 104th. Mod keeps the sign, so negative input always takes "th".
        Dim j As Short
        Dim ret As String

        ret = CStr(i)
        j = i Mod 10
        If j = 1 And i Mod 100 <> 11 Then
            ret = ret & "st"
        ElseIf j = 2 And i Mod 100 <> 12 Then
            ret = ret & "nd"
        ElseIf j = 3 And i Mod 100 <> 13 Then
            ret = ret & "rd"
        Else
            ret = ret & "th"
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Offset between kelvin and degrees Celsius.
    ''' </summary>
    Public Const K_TO_C As Double = 273.15
    ''' <summary>
    ''' One debye expressed in coulomb metres.
    ''' </summary>
    Public Const DEBYE_TO_SI As Double = 3.335641E-30
    ''' <summary>
    ''' Returns the trimmed input up to and including the last backslash, so "C:\data\run.txt" gives
    ''' "C:\data\". Input without a backslash returns Nothing, and forward slashes do not count as
    ''' separators.
    ''' </summary>
    Public Function extractPath(ByVal pathAndfile As String) As String
        pathAndfile = Trim(pathAndfile)
        Dim i As Integer
        For i = Len(pathAndfile) To 1 Step -1
            If Mid(pathAndfile, i, 1) = "\" Then
                extractPath = Left(pathAndfile, i)
                Exit Function
            End If
        Next i
    End Function
    ''' <devdoc>
    ''' README: do NOT REMOVE this function which seems redudant with System.IO.File.GetFilename
    ''' </devdoc>
    Public Function extractFilename(ByVal pathAndfile As String) As String
        ' InStrRev gives 0 when there is no backslash, and the whole trimmed string is then
        ' returned. Otherwise the part after the last backslash is returned, so "C:\data\run.txt"
        ' gives "run.txt" and a trailing backslash gives an empty string.
        Dim i As Integer
        pathAndfile = Trim(pathAndfile)
        i = InStrRev(pathAndfile, "\")
        extractFilename = Right(pathAndfile, Len(pathAndfile) - i)
    End Function

    ''' <devdoc>
    ''' Note: check if the current file has been really called from MyFileName.dll
    ''' </devdoc>
    Public Function getCurrentDLLPath() As String
        ' Returns the folder of the module found by GetModulePathName, including its last
        ' backslash. If the path has no backslash, the result is Nothing, which LoadLib treats as
        ' an empty folder and therefore as failure.
        Dim i As Integer

        Dim fullpath As String
        fullpath = GetModulePathName("ActiveXtender11")
        fullpath = Trim(fullpath)
        For i = Len(fullpath) To 1 Step -1
            If Mid(fullpath, i, 1) = "\" Then
                getCurrentDLLPath = Left(fullpath, i)
                Exit Function
            End If
        Next i
    End Function

    Public Function getAppPathFilename() As String
        ' Full path of the assembly that contains this code.
        getAppPathFilename = System.Reflection.Assembly.GetExecutingAssembly.Location
    End Function

    ''' <summary>
    ''' Asks Windows for a loaded module with this name. A handle below 1 means none is loaded, and
    ''' the path of this assembly is returned instead. Otherwise GetModuleFileName fills the
    ''' space-padded buffer; if that call fails, a message box is shown and Nothing is returned.
    ''' </summary>
    Public Function GetModulePathName(ByRef moduleName As String) As String
        Dim hModule As Integer
        Dim filename As String
        filename = New String(" ", 252)
        '-- Get handle to the DLL module.
        hModule = GetModuleHandle(moduleName)
        '-- return path to .EXE
        If hModule < 1 Then
            GetModulePathName = getAppPathFilename()
        Else
            '-- Return path of .DLL. Note that filename is zero based.
            If getModuleFilename(hModule, filename, Len(filename) - 1) = 0 Then
                MsgBox("API GetModuleFileName failed")
            Else
                GetModulePathName = filename
            End If
        End If
    End Function

    ''' <devdoc>
    ''' return a function in another library (calling hresults are uncorrect
    ''' </devdoc>

    Public Function LoadLib(ByRef errorMsg As String, ByRef libName As String, Optional ByRef functName As String = "") As Integer
        ' Loads libName.dll from this component's folder and returns its module handle. An unknown
        ' folder returns 0 without setting errorMsg, and a failed load sets errorMsg and returns
        ' the 0 handle. When functName is missing from the library, errorMsg is set but the
        ' non-zero handle is still returned, so callers must check errorMsg as well. The
        ' function's address is only checked for existence and is not returned.
        On Error GoTo er
        Dim libFilename As String
        libFilename = getCurrentDLLPath()
        If libFilename = "" Then
            Exit Function
        End If
        ' For example, the folder "C:\app\" and libName "calc" give "C:\app\calc.dll".
        libFilename = libFilename & libName & ".dll"

        Dim TheFPointer As Integer

        LoadLib = LoadLibrary(libFilename)
        If LoadLib < 1 Then
            errorMsg = "Library not found at " & libFilename
            Exit Function
        End If

        If Len(functName) > 0 Then
            TheFPointer = GetProcAddress(LoadLib, functName)
            If TheFPointer = 0 Then
                errorMsg = "Library could not be executed"
                Exit Function
            End If
        End If
        Exit Function
er:
        popUpError(100, "Loading library" & libName, Nothing)
    End Function


    ''' <summary>
    ''' Gives Major.Minor followed either by ".Revision" or, when appendDescription is set and
    ''' Revision is 10 or more, by a label and the revision. Major 0, Minor 9, Revision 12 give "0.9
    ''' (Beta  12)"; Major 1, Minor 2, Revision 12 give "1.2 (Build  12)"; and Revision 3 gives
    ''' "1.2.3".
    ''' </summary>
    Public Function projectVersion(ByRef appendDescription As Boolean) As String
        projectVersion = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
        If My.Application.Info.Version.Revision < 10 Or Not appendDescription Then
            projectVersion = projectVersion & "." & My.Application.Info.Version.Revision
        Else
            If appendDescription Then
                Dim description As String
                description = "Build"

                If My.Application.Info.Version.Major = 0 Then
                    Select Case My.Application.Info.Version.Minor
                        Case 8
                            description = "Alpha"
                        Case 9
                            description = "Beta"
                    End Select
                End If
                projectVersion = projectVersion & " (" + description + "  " & My.Application.Info.Version.Revision & ")"
            End If
        End If
    End Function

    ''' <summary>
    ''' Formats the local last-write date as the month name, then the day, a comma and the year. A
    ''' missing file leaves the SYSTEMTIME zeroed, which gives "unknown 0, 0".
    ''' </summary>
    Public Function fileDateMonthDayYear(Optional ByVal strfilename As String = "") As String
        Dim t As SYSTEMTIME
        t = fileDate(strfilename)
        Dim sMonth As String
        Select Case t.wMonth
            Case 1
                sMonth = "January"
            Case 2
                sMonth = "February"
            Case 3
                sMonth = "March"
            Case 4
                sMonth = "April"
            Case 5
                sMonth = "May"
            Case 6
                sMonth = "June"
            Case 7
                sMonth = "July"
            Case 8
                sMonth = "August"
            Case 9
                sMonth = "September"
            Case 10
                sMonth = "October"
            Case 11
                sMonth = "November"
            Case 12
                sMonth = "December"
            Case Else
                sMonth = "unknown"
        End Select
        fileDateMonthDayYear = sMonth + " " + CStr(t.wDay) + ", " + CStr(t.wYear)
    End Function
    ''' <summary>
    ''' Defaults to this assembly's own file and looks it up with FindFirstFile. Its last-write
    ''' time, which is in UTC, is converted to local time and then split into calendar fields.
    ''' Missing files and trapped errors return a SYSTEMTIME with every field 0.
    ''' </summary>
    Public Function fileDate(Optional ByVal strfilename As String = "") As SYSTEMTIME
        On Error GoTo er
        Dim FindData As WIN32_FIND_DATA
        If Len(strfilename) = 0 Then
            strfilename = getAppPathFilename()
        End If
        If checkFileExistsCore(strfilename, FindData) Then
            Dim lastWriteTime As FILETIME
            Dim lastWriteTimeLoc As FILETIME
            Dim timeResult As SYSTEMTIME
            lastWriteTime = FindData.ftLastWriteTime
            ' Converting to local time first means the resulting fields give the date as seen in
            ' the local time zone.
            FileTimeToLocalFileTime(lastWriteTime, lastWriteTimeLoc)
            FileTimeToSystemTime(lastWriteTimeLoc, timeResult)
            fileDate = timeResult
        End If
        Exit Function
er:
        Exit Function
    End Function

    Public Function checkFileExists(ByVal strfilename As String) As Boolean
        Dim FindData As WIN32_FIND_DATA
        checkFileExists = checkFileExistsCore(strfilename, FindData)
    End Function
    ''' <summary>
    ''' Returns True when FindFirstFile finds a match for strfilename. A folder matches too, and
    ''' with wildcards any matching entry does; fileData receives the first match. The search handle
    ''' is closed at once, so none stays open.
    ''' </summary>
    Public Function checkFileExistsCore(ByVal strfilename As String, ByRef fileData As WIN32_FIND_DATA) As Boolean
        'For safe use, remove any trailing backslash
        If Right(strfilename, 1) = "\" Then
            strfilename = Left(strfilename, Len(strfilename) - 1)
        End If
        Dim i As Integer
        i = FindFirstFile(strfilename, fileData)
        If INVALID_HANDLE_VALUE = i Then
            checkFileExistsCore = False
        Else
            FindClose(i)
            checkFileExistsCore = True
        End If
    End Function

    Public Function listFilesInPath(ByVal path As String) As String()
        popUpError(100, "not implemented yet. temporarily using filelistbox")
    End Function

    ''' <summary>In VB '\0' terminates a C like String. stringLength return its size </summary>
    ''' <remarks></remarks>
    Public Function stringLength(ByRef str_Renamed As String) As Integer
        ' Returns the 1-based position of the first NUL rather than a count. "abc" followed by a
        ' NUL gives 4, and a string without a NUL gives 0.
        stringLength = InStr(1, str_Renamed, Chr(0))
    End Function
    ''' <summary>Analog of C function removing '\0' from a string.</summary>
    ''' <returns>fixed string</returns>
    ''' <remarks></remarks>
    Public Function fixSystemString(ByRef str_Renamed As String) As String
        ' Keeps the text before the first NUL: "abc" plus a NUL gives 4 - 1 = 3 characters.
        ' Without a NUL, Left receives -1 and raises an argument error, so the input must contain
        ' a NUL.
        fixSystemString = Left(str_Renamed, stringLength(str_Renamed) - 1)
    End Function


    ''' <summary>converts a string to upper case (Nothing stays Nothing).</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CaseId(ByRef str_Renamed As Object) As String
        If str_Renamed Is Nothing Then
            CaseId = Nothing
        Else
            CaseId = UCase(str_Renamed)
        End If

    End Function
    ''' <summary>Case insensitive comparing of 2 strings return True if both equal.</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function sameString(ByVal str1 As String, ByVal str2 As String) As Boolean
        ' Two Nothing strings compare equal, and so do Nothing and "", because VB string equality
        ' treats them alike.
        sameString = CaseId(str1) = CaseId(str2)
    End Function

    ''' <summary>Determines whether the string contained is found within the container string (case insensitive checking).
    ''' returns TRUE if it is, FALSE otherwise </summary>
    ''' <param name="container">supposed container string</param>
    ''' <param name="contained">supposed contained string. empty string is considered 'contained'</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function containsString(ByRef container As String, ByRef contained As String) As Boolean
        containsString = InStr(1, container, contained, CompareMethod.Text) > 0
    End Function
    ''' <sumary>analog of C atoi.
    ''' </sumary>
    Public Function getNumberSuffix(ByRef str_Renamed As String) As Short
        ' Looks only at the last character: "item7" gives 7, "item12" gives 2, and a non-digit
        ' ending or an empty string gives -1.
        getNumberSuffix = -1
        Dim tmp As String
        tmp = Right(str_Renamed, 1)
        If IsNumeric(tmp) Then
            getNumberSuffix = CShort(tmp)
        End If
    End Function
    ''' <summary>makes sum of a character by a short value interpreting the character as an integer value. the result is casted back to a character.</summary>
    ''' <returns>shifted character</returns>
    ''' <remarks></remarks>
    Public Function addCharacter(ByRef caracter As String, ByRef shift As Short) As String
        ' Shifts by character code, so "A" with 2 gives "C". Only the first character of caracter
        ' is used.
        addCharacter = Chr(Asc(caracter) + shift)
    End Function

    ''' <summary>iterate in a string contained a list of tokens using a separator. 
    ''' It is not a normal iterator with getFirst() getNext() methods. risky but useful when string is long</summary>
    ''' <param name="s">current string</param>
    ''' <param name="cursorPos">cursor position.
    ''' initially the cursorPos can be set to 1.
    ''' </param>
    ''' <param name="separator">separator with which extract tokens</param>
    ''' <param name="extractedStr">string extracted. It contains correct string even when cursorPos pointer is greater than s length</param>
    ''' <returns>countinue iterating or not. return FALSE when cursor pos is < len(s)+1</returns>
    ''' <remarks></remarks>
    Public Function iterativeParse(ByRef s As String, ByRef cursorPos As Short, ByRef extractedStr As String, ByVal separator As String) As Boolean
        ' Returns the next token, from cursorPos up to the separator and trimmed, and moves
        ' cursorPos past the separator. Parsing "a, b" with "," from 1 gives "a" (cursor 3), then
        ' "b" (cursor 6), then False with extractedStr unchanged. A trailing separator produces no
        ' empty final token, and an empty separator returns the untrimmed rest of s as a single
        ' token.
        Dim newPos As Integer
        If cursorPos > Len(s) Then
            logTMP("zero")
            iterativeParse = False
            Exit Function
        End If
        If Len(separator) = 0 Then
            logTMP("sep zero")
            extractedStr = Mid(s, cursorPos)
            cursorPos = Len(s) + 1
        Else
            logTMP("ok")
            newPos = InStr(cursorPos, s, separator)
            logTMP(newPos)
            If newPos = 0 Then
                newPos = Len(s) + 1
            End If
            extractedStr = Mid(s, cursorPos, newPos - cursorPos)
            logTMP(extractedStr)
            extractedStr = Trim(extractedStr)
            logTMP(extractedStr)
            cursorPos = newPos + Len(separator)
            logTMP(cursorPos)
        End If
        iterativeParse = True
    End Function

    ''' <summary>
    ''' Current local date and time.
    ''' </summary>
    Public Function getCurrentdate() As System.DateTime
        Dim currentDatetime As Date
        currentDatetime = DateAndTime.Now
        getCurrentdate = currentDatetime
    End Function
    ''' <summary>check license expired in expiringDays</summary>
    ''' <returns></returns>
    Public Function hasExpired(ByRef startDate As System.DateTime, ByRef expiringDays As Short, Optional ByRef expiredFeatureName As String = "") As Boolean
        ' Expired means the whole days returned by DateDiff from startDate to now exceed
        ' expiringDays. With 30, a difference of 31 days has expired and one of 30 has not. The
        ' popup appears for any feature name that is not Nothing, including the default empty
        ' string.
        If DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Day, startDate, DateAndTime.Now) > expiringDays Then
            hasExpired = True
            If Not IsNothing(expiredFeatureName) Then
                popUpError(100, "Sorry, your license to use '" & expiredFeatureName & "' has expired. Please, contact support@vendor.example")
            End If
        Else
            hasExpired = False
        End If
    End Function

End Module
End Namespace
