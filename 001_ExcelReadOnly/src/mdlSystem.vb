' Shared helpers for a Windows Forms program: typed INI settings read and written through the
' Win32 profile API, text checks that fall back to a caller's default, pattern matching that can
' ignore half-width and full-width differences, and XML storage of objects. The INI writers and
' readers agree on one key layout. Most list writers clear the section, store the last index under
' Count and write each item under its index. The readers rebuild from Count and treat a missing
' Count of -1 as no data. Option settings are saved and loaded by walking an object's properties
' by reflection under the Setting section, and the checks such as IsNumberEx and IsBooleanEx turn
' bad stored text into defaults.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Text

Module mdlSystem
#Region "API"
    ''' <summary>
    ''' Declared with the ANSI entry point; ShellExec passes its window-state code as nShowCmd and
    ''' treats a returned value above 32 as success.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias _
            "ShellExecuteA" (ByVal hWnd As Integer, _
                           ByVal lpOperation As String, _
                           ByVal lpFile As String, _
                           ByVal lpParameters As String, _
                           ByVal lpDirectory As String, _
                           ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Converts a short 8.3 path into its long form, writing into a caller-sized buffer of
    ''' cchBuffer characters and returning the length copied.
    ''' </summary>
    Public Declare Function GetLongPathName Lib "kernel32" Alias "GetLongPathNameA" (ByVal lpszShortPath As String, ByVal lpszLongPath As String, ByVal cchBuffer As Integer) As Integer
    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

    ' 概要: ini ファイルにデータを設定します。 
    ' 戻り値: データが設定された場合、ゼロ以外が返ります。
    ' iniファイルのデータ設定用関数
    <DllImport("KERNEL32.DLL", EntryPoint:="WritePrivateProfileString")>
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    End Function

    ' 概要: ini ファイルから文字列を取得します。 
    ' Get文字列読み込み用
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto)>
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function

    ' 概要: ini ファイルから整数値を取得します。 
    ' Get整数読み込み用
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileInt", CharSet:=CharSet.Auto)>
    Public Function GetPrivateProfileInt(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    End Function

    ' Series of constants defined in SHELLAPI.H that define how links or files are executed
    Public Const ERROR_FILE_NOT_FOUND As Integer = 2       'file not found
    Public Const ERROR_PATH_NOT_FOUND As Integer = 3       'path not found
    Public Const ERROR_BAD_FORMAT As Integer = 11          '.exe file is invalid (Win32 .exe or error in .exe image)
#End Region

#Region "Control"
    ''' <summary>
    ''' Returns the text before the first underscore, so "txtName_2" gives "txtName"; a name with no
    ''' underscore comes back whole.
    ''' </summary>
    Public Function Get_ControlName(ByVal psName As String) As String
        Dim sAns As String
        Dim sName() As String
        sName = Split(psName, "_", , CompareMethod.Binary)
        sAns = sName(0)
        Return sAns
    End Function
    ''' <summary>
    ''' Reads the part after the first underscore as the index, so "txtName_2" gives 2 and
    ''' "txtName_x" gives 0 through IsNumberEx; a name without an underscore has no sName(1) and
    ''' raises an index exception.
    ''' </summary>
    Public Function Get_ControlIndex(ByVal psName As String) As Integer
        Dim iAns As Integer
        Dim sName() As String
        sName = Split(psName, "_", , CompareMethod.Binary)
        iAns = IsNumberEx(sName(1), 0)
        Return iAns
    End Function
#End Region
#Region "ini"
    ''' <summary>
    ''' When the key is Nothing, WritePrivateProfileString removes the whole section; the array and
    ''' list writers use this to clear a section before rewriting it.
    ''' </summary>
    Sub Set_ini_String(ByVal sApp As String, ByVal sKey As String, ByVal sString As String, ByVal sPath As String)
        WritePrivateProfileString(sApp, sKey, sString, sPath)
    End Sub

    Sub Set_ini_Integer(ByVal sApp As String, ByVal sKey As String, ByVal iInt As Integer, ByVal sPath As String)
        WritePrivateProfileString(sApp, sKey, iInt.ToString, sPath)
    End Sub

    ''' <summary>
    ''' The value is stored as "True" or "False", which IsBooleanEx reads back without regard to
    ''' case.
    ''' </summary>
    Sub Set_ini_Boolean(ByVal sApp As String, ByVal sKey As String, ByVal bBol As Boolean, ByVal sPath As String)
        WritePrivateProfileString(sApp, sKey, bBol.ToString, sPath)
    End Sub

    Sub Set_ini_BooleanArray(ByVal sApp As String, ByVal bBoolean As Boolean(), ByVal sPath As String)
        Dim i As Integer

        ' Clearing the section first drops indexes left over from a longer earlier array, so a
        ' shorter array does not read back stale items.
        Set_ini_String(sApp, Nothing, Nothing, sPath)

        If bBoolean Is Nothing Then
            Exit Sub
        End If

        ' Count holds the last index, not the length: three items write Count=2 and keys "0", "1"
        ' and "2", while an empty array writes Count=-1, which the readers treat as no data.
        Set_ini_Integer(sApp, "Count", bBoolean.Length - 1, sPath)
        For i = 0 To bBoolean.Length - 1
            ' With Option Strict Off the integer i is converted to its decimal text to form the
            ' key.
            Set_ini_Boolean(sApp, i, bBoolean(i), sPath)
        Next i
    End Sub

    ''' <summary>
    ''' Uses the same layout as the Boolean writer; Nothing clears the section and writes no Count,
    ''' so Get_ini_StringArray then returns Nothing.
    ''' </summary>
    Sub Set_ini_StringArray(ByVal sApp As String, ByVal sString As String(), ByVal sPath As String)
        Dim i As Integer

        Set_ini_String(sApp, Nothing, Nothing, sPath)

        If sString Is Nothing Then
            Exit Sub
        End If

        Set_ini_Integer(sApp, "Count", sString.Length - 1, sPath)
        For i = 0 To sString.Length - 1
            Set_ini_String(sApp, i, sString(i), sPath)
        Next i
    End Sub

    ''' <summary>
    ''' Uses the same layout for a List; Get_ini_ListString returns an empty list rather than
    ''' Nothing when Count is missing.
    ''' </summary>
    Sub Set_ini_ListString(ByVal sApp As String, ByVal lString As List(Of String), ByVal sPath As String)
        Dim i As Integer

        Set_ini_String(sApp, Nothing, Nothing, sPath)

        If lString Is Nothing Then
            Exit Sub
        End If

        Set_ini_Integer(sApp, "Count", lString.Count - 1, sPath)
        For i = 0 To lString.Count - 1
            Set_ini_String(sApp, i, lString(i), sPath)
        Next i
    End Sub

    ''' <summary>
    ''' Each item goes through Set_ini_Integer, so Get_ini_ListInteger can read it back with
    ''' GetPrivateProfileInt.
    ''' </summary>
    Sub Set_ini_ListInteger(ByVal sApp As String, ByVal lInteger As List(Of Integer), ByVal sPath As String)
        Dim i As Integer

        Set_ini_String(sApp, Nothing, Nothing, sPath)

        If lInteger Is Nothing Then
            Exit Sub
        End If

        Set_ini_Integer(sApp, "Count", lInteger.Count - 1, sPath)
        For i = 0 To lInteger.Count - 1
            Set_ini_Integer(sApp, i, lInteger(i), sPath)
        Next i
    End Sub

    ''' <summary>
    ''' Unlike the list writers, this neither clears the section nor stores a last index. X and Y
    ''' are the real lengths of a two-dimensional array. Nothing and DBNull elements are written as
    ''' empty text.
    ''' </summary>
    Sub Set_ini_Array2(ByVal sApp As String, ByVal aList As System.Array, ByVal sPath As String)
        Dim y As Integer
        Dim x As Integer
        Dim X_Cnt As Integer
        Dim Y_Cnt As Integer

        ' GetLength(0) and GetLength(1) require a two-dimensional array; a one-dimensional array
        ' raises an exception on the second call.
        X_Cnt = aList.GetLength(0)
        Y_Cnt = aList.GetLength(1)
        Set_ini_Integer(sApp, "X", X_Cnt, sPath)
        Set_ini_Integer(sApp, "Y", Y_Cnt, sPath)

        If X_Cnt > -1 And Y_Cnt > -1 Then
            For x = 0 To X_Cnt - 1
                For y = 0 To Y_Cnt - 1
                    ' Keys are "x,y" pairs, so a 2 by 3 array writes X=2, Y=3 and keys "0,0",
                    ' "0,1", "0,2", "1,0", "1,1" and "1,2".
                    Set_ini_String(sApp, x & "," & y, IsNothingEx(aList.GetValue(x, y)), sPath)
                Next
            Next
        End If
    End Sub

    Sub Set_ini_Hashtable(ByVal sApp As String, ByVal hList As Hashtable, ByVal sPath As String)
        Dim i As Integer = 0
        Dim hI As DictionaryEntry

        Set_ini_String(sApp, Nothing, Nothing, sPath)

        If hList Is Nothing Then
            Exit Sub
        End If

        ' Entries are numbered in Hashtable enumeration order, which is not insertion order, so
        ' the same data can be numbered differently between saves.
        Set_ini_Integer(sApp, "Count", hList.Count - 1, sPath)
        For Each hI In hList
            ' Keys and values are stored as text, so Get_ini_Hashtable returns String keys and
            ' values, and a null value becomes empty text.
            Set_ini_String(sApp, i & ":Key", IsNothingEx(hI.Key, ""), sPath)
            Set_ini_String(sApp, i & ":Val", IsNothingEx(hI.Value, ""), sPath)
            i += 1
        Next hI
    End Sub

    ''' <summary>
    ''' Only R, G and B are stored, as in "255,128,0"; the alpha channel is dropped and
    ''' Get_ini_Color reads back an opaque colour.
    ''' </summary>
    Sub Set_ini_Color(ByVal sApp As String, ByVal sKey As String, ByVal cColor As System.Drawing.Color, ByVal sPath As String)
        Dim sColor As String
        sColor = cColor.R & "," & cColor.G & "," & cColor.B
        Set_ini_String(sApp, sKey, sColor, sPath)
    End Sub

    Function Get_ini_String(ByVal sApp As String, ByVal sKey As String, ByVal sDefault As String, ByVal sPath As String) As String
        Dim sBF As New System.Text.StringBuilder
        ' This 255-character capacity is the buffer size passed to GetPrivateProfileString, so a
        ' longer stored value comes back cut short.
        sBF.Capacity = 255
        Dim sAns As String
        sAns = sDefault
        ' When the section or key is missing, the API copies sDefault into the buffer, so the text
        ' returned is then the default.
        GetPrivateProfileString(sApp, sKey, sDefault, sBF, sBF.Capacity, sPath)
        sAns = sBF.ToString
        Return sAns
    End Function

    Function Get_ini_Integer(ByVal sApp As String, ByVal sKey As String, ByVal iDefault As Integer, ByVal sPath As String) As Integer
        Dim iAns As Integer
        ' GetPrivateProfileInt returns iDefault when the key is absent; the list readers pass -1
        ' for Count to detect that no data was written.
        iAns = GetPrivateProfileInt(sApp, sKey, iDefault, sPath)
        Return iAns
    End Function

    Function Get_ini_Boolean(ByVal sApp As String, ByVal sKey As String, ByVal bDefault As Boolean, ByVal sPath As String) As Boolean
        Dim bAns As Boolean
        ' With an empty default, a missing key falls through IsBooleanEx to bDefault, as does any
        ' text other than true or false in any letter case.
        bAns = IsBooleanEx(Get_ini_String(sApp, sKey, "", sPath), bDefault)
        Return bAns
    End Function

    Function Get_ini_StringArray(ByVal sApp As String, ByVal sPath As String) As String()
        Dim sAns As String() = Nothing
        Dim i As Integer
        Dim j As Integer
        j = Get_ini_Integer(sApp, "Count", -1, sPath)

        ' Count is the last index, so Count=2 gives ReDim sAns(2), and three slots are read from
        ' keys "0" to "2"; a missing Count returns Nothing.
        If j > -1 Then
            ReDim sAns(j)
            For i = 0 To sAns.Length - 1
                sAns(i) = Get_ini_String(sApp, i, "", sPath)
            Next i
        End If

        Return sAns
    End Function

    Function Get_ini_BooleanArray(ByVal sApp As String, ByVal sPath As String) As Boolean()
        Dim bAns As Boolean() = Nothing
        Dim i As Integer
        Dim Cnt As Integer

        Cnt = Get_ini_Integer(sApp, "Count", -1, sPath)
        If Cnt > -1 Then
            ReDim bAns(Cnt)
            For i = 0 To bAns.Length - 1
                ' Items missing from the file read as False.
                bAns(i) = Get_ini_Boolean(sApp, i, False, sPath)
            Next i
        End If

        Return bAns
    End Function

    Function Get_ini_ListString(ByVal sApp As String, ByVal sPath As String) As List(Of String)
        Dim i As Integer
        Dim Cnt As Integer
        Dim lList As New List(Of String)
        ' The empty list is assigned first so that the caller gets a usable list even when Count
        ' is absent.
        Get_ini_ListString = lList

        Cnt = Get_ini_Integer(sApp, "Count", -1, sPath)

        If Cnt > -1 Then
            ' The loop runs from 0 to Cnt inclusive because Cnt is the last index that
            ' Set_ini_ListString wrote.
            For i = 0 To Cnt
                lList.Add(Get_ini_String(sApp, i, "", sPath))
            Next i
        End If

        Get_ini_ListString = lList
    End Function

    Function Get_ini_ListInteger(ByVal sApp As String, ByVal sPath As String) As List(Of Integer)
        Dim i As Integer
        Dim Cnt As Integer
        Dim lList As New List(Of Integer)
        Get_ini_ListInteger = lList

        Cnt = Get_ini_Integer(sApp, "Count", -1, sPath)

        If Cnt > -1 Then
            For i = 0 To Cnt
                ' Items missing from the file read as 0.
                lList.Add(Get_ini_Integer(sApp, i, 0, sPath))
            Next i
        End If

        Get_ini_ListInteger = lList
    End Function

    Function Get_ini_Array2(ByVal sApp As String, ByVal sPath As String) As System.Array
        Dim aList As System.Array
        Dim y As Integer
        Dim x As Integer
        Dim X_Cnt As Integer
        Dim Y_Cnt As Integer

        X_Cnt = Get_ini_Integer(sApp, "X", -1, sPath)
        Y_Cnt = Get_ini_Integer(sApp, "Y", -1, sPath)

        aList = Nothing
        ' X and Y hold real lengths here, not last indexes, so the loops stop at X_Cnt - 1. A
        ' section without X or Y returns Nothing, and every cell comes back as a String whatever
        ' the original element type.
        If X_Cnt > -1 And Y_Cnt > -1 Then
            aList = Array.CreateInstance(GetType(String), X_Cnt, Y_Cnt)

            For x = 0 To X_Cnt - 1
                For y = 0 To Y_Cnt - 1
                    aList.SetValue(Get_ini_String(sApp, x & "," & y, "", sPath), x, y)
                Next
            Next
        End If
        Get_ini_Array2 = aList
    End Function

    Function Get_ini_Hashtable(ByVal sApp As String, ByVal sPath As String) As Hashtable
        Dim i As Integer
        Dim Cnt As Integer
        Dim hList As New Hashtable
        Dim sKey As String
        Dim sVal As String

        Cnt = Get_ini_Integer(sApp, "Count", -1, sPath)
        Get_ini_Hashtable = Nothing
        If Cnt > -1 Then
            For i = 0 To Cnt
                sKey = Get_ini_String(sApp, i & ":Key", "", sPath)
                sVal = Get_ini_String(sApp, i & ":Val", "", sPath)
                ' Assigning through Item rather than Add means a repeated key keeps the last value
                ' instead of raising an exception.
                hList.Item(sKey) = sVal
            Next i
        End If

        ' This assignment replaces the Nothing set above, so an empty Hashtable rather than
        ' Nothing is returned when no Count exists.
        Get_ini_Hashtable = hList
    End Function

    Function Get_ini_Color(ByVal sApp As String, ByVal sKey As String, ByVal cDefault As System.Drawing.Color, ByVal sPath As String) As System.Drawing.Color
        Dim sColor() As String
        Try
            ' Option Strict Off converts the three text parts to integers for FromArgb. Fewer than
            ' three parts, non-numeric parts or values outside 0 to 255 raise an exception and
            ' return cDefault, so "255,128" falls back.
            sColor = Split(Get_ini_String(sApp, sKey, "", sPath), ",", , CompareMethod.Binary)
            Return System.Drawing.Color.FromArgb(sColor(0), sColor(1), sColor(2))
        Catch ex As Exception
            Return cDefault
        End Try
    End Function

    Function Get_ini_FilePath(ByVal sApp As String, ByVal sKey As String, ByVal sDefault As String, ByVal sPath As String) As String
        Dim sTemp As String

        sTemp = Get_ini_String(sApp, sKey, sDefault, sPath)
        ' The stored path is used only when a file exists there; otherwise sDefault is returned
        ' without any check that it exists.
        If My.Computer.FileSystem.FileExists(sTemp) = True Then
            Return sTemp
        End If

        Return sDefault
    End Function
#End Region
#Region "判定関数"
    ''' <summary>
    ''' Accepts exactly "hh:mm": two digits, a colon and two digits, with hours up to 24 and minutes
    ''' up to 59. "09:30" passes, "9:30" fails on length and "25:00" fails on the hour.
    ''' </summary>
    Function IsTime(ByVal Expression As String) As Boolean
        Dim bResult As Boolean = False

        If Len(Expression) <> 5 Then
            GoTo CheckClose
        End If
        ' IsNumber checks both parts before the CInt calls below, so those conversions only ever
        ' see digit text.
        If Not IsNumber(Mid(Expression, 1, 2)) Then
            GoTo CheckClose
        End If
        If Not IsNumber(Mid(Expression, 4, 2)) Then
            GoTo CheckClose
        End If
        If Mid(Expression, 3, 1) <> ":" Then
            GoTo CheckClose
        End If

        If CInt(Mid(Expression, 1, 2)) <= 24 And CInt(Mid(Expression, 4, 2)) <= 59 Then
            bResult = True
        End If

CheckClose:
        IsTime = bResult
    End Function

    Function IsBoolean(ByVal Expression As String) As Boolean
        Dim bResult As Boolean = False
        ' UCase makes the check case-insensitive, so "true", "False" and "TRUE" all pass, while
        ' text with surrounding spaces fails.
        Select Case UCase(Expression)
            Case "TRUE", "FALSE"
                bResult = True
        End Select
        IsBoolean = bResult
    End Function

    Function IsBooleanEx(ByVal Expression As String, ByVal bDefault As Boolean) As Boolean
        Select Case UCase(Expression)
            Case "TRUE"
                Return True
            Case "FALSE"
                Return False
            Case Else
                Return bDefault
        End Select
    End Function

    ''' <summary>
    ''' True only for non-blank text made entirely of the ASCII digits 0 to 9; signs, decimal points
    ''' and spaces fail, so "-5" and "1.5" return False.
    ''' </summary>
    Function IsNumber(ByVal Expression As String) As Boolean
        Dim lpindex As Integer
        Dim IsNumb As Boolean = False

        If Trim(Expression) <> "" Then
            For lpindex = 1 To Len(Expression)
                Select Case Mid(Expression, lpindex, 1)
                    Case "0" To "9"
                    Case Else : GoTo DoNUM
                End Select

                ' The flag is set only after the last character passes; the first bad character
                ' jumps past this point and leaves the result False.
                If lpindex = Len(Expression) Then
                    IsNumb = True
                End If

            Next
        End If
DoNUM:
        IsNumber = IsNumb
    End Function

    Function IsNumberEx(ByVal Expression As String, ByVal iDefault As Integer) As Integer
        If IsNumber(Expression) = True Then
            ' CInt on a long digit string such as "99999999999" overflows Int32 and raises an
            ' exception rather than returning the default.
            Return CInt(Expression)
        Else
            Return iDefault
        End If
    End Function

    ''' <summary>
    ''' Uses the same scan as IsNumber, but accepts only the ASCII letters A to Z and a to z.
    ''' </summary>
    Function IsAlphabet(ByVal Expression As String) As Boolean
        Dim lpindex As Integer
        Dim IsAlph As Boolean = False

        If Trim(Expression) <> "" Then
            For lpindex = 1 To Len(Expression)
                Select Case Mid(Expression, lpindex, 1)
                    Case "A" To "Z", "a" To "z"
                    Case Else : GoTo Do_Alpha
                End Select

                If lpindex = Len(Expression) Then
                    IsAlph = True
                End If

            Next
        End If
Do_Alpha:
        IsAlphabet = IsAlph
    End Function

    ''' <summary>
    ''' Returns Expression itself when it is all letters and sDefault otherwise; empty text gets the
    ''' default before the scan.
    ''' </summary>
    Function IsAlphabetEx(ByVal Expression As String, ByVal sDefault As String) As String
        If Expression = "" Then
            Return sDefault
        End If

        If IsAlphabet(Expression) = True Then
            Return Expression
        Else
            Return sDefault
        End If
    End Function

    ''' <summary>
    ''' Also accepts the underscore, so "ab_12" passes while "ab-12" does not.
    ''' </summary>
    Function IsAlpha_Num(ByVal Expression As String) As Boolean
        Dim lpindex As Integer
        Dim IsAlphaNum As Boolean = False

        If Trim(Expression) <> "" Then
            For lpindex = 1 To Len(Expression)
                Select Case Mid(Expression, lpindex, 1)
                    Case "A" To "Z", "a" To "z", "0" To "9", "_"
                    Case Else : GoTo DoAlpha_Num
                End Select

                If lpindex = Len(Expression) Then
                    IsAlphaNum = True
                End If

            Next
        End If
DoAlpha_Num:
        IsAlpha_Num = IsAlphaNum
    End Function

    Function IsAlpha_NumEx(ByVal Expression As String, ByVal sDefault As String) As String
        If Expression = "" Then
            Return sDefault
        End If

        If IsAlpha_Num(Expression) = True Then
            Return Expression
        Else
            Return sDefault
        End If
    End Function

    ''' <summary>
    ''' Two forms pass: plain decimal digits, or "&amp;H" followed by exactly six hex digits to make
    ''' eight characters, as in "&amp;HFF8000". "&amp;HFFF" fails on length.
    ''' </summary>
    Function IsColor(ByVal Expression As String) As Boolean
        Dim lpindex As Integer
        Dim IsOK As Boolean = False
        If Left(Expression, 2) <> "&H" Then
            If IsNumber(Expression) = True Then
                IsOK = True
            End If
        Else
            If Len(Expression) <> 8 Then
                GoTo DoColor
            End If
            lpindex = 2
            ' The index starts at 2 and is raised before each test, so positions 3 to 8, the six
            ' characters after "&H", are checked; UCase lets lowercase hex digits pass too.
            While lpindex <> Len(Expression)
                lpindex = lpindex + 1
                Select Case Mid(UCase(Expression), lpindex, 1)
                    Case "0" To "9", "A" To "F", "a" To "f"
                    Case Else : GoTo DoColor
                End Select
            End While
            IsOK = True
        End If
DoColor:
        IsColor = IsOK
    End Function

    Function IsColorEx(ByVal Expression As String, ByVal sDefault As String) As String
        ' Blank or whitespace-only text gets the default before IsColor is called.
        If Trim(Expression) = "" Then
            Return sDefault
        End If

        If IsColor(Expression) = False Then
            Return sDefault
        End If

        Return Expression
    End Function

    Function IsSampleEx(ByVal Expression As String, ByVal sCheck As String, ByVal sDefault As String) As String
        Dim i As Integer
        Dim arrHead() As String
        Dim ans As String = sDefault

        ' sCheck is a comma-separated list of allowed values such as "A,B,C"; the match is exact
        ' and case-sensitive, so "b" returns sDefault.
        arrHead = Split(sCheck, ",")
        For i = 0 To UBound(arrHead)
            If Expression = arrHead(i) Then
                ans = Expression
                Exit For
            End If
        Next

        Return ans
    End Function

    'Nothing判定
    Function IsNothingEx(ByVal Expression As Object, Optional ByVal sDefault As String = "") As String
        If Expression Is Nothing Then
            Return sDefault
        End If
        If TypeOf Expression Is System.DBNull Then
            Return sDefault
        End If
        ' Text whose ToString is empty is handled like Nothing and also gets the default.
        If Expression.ToString = "" Then
            Return sDefault
        End If
        Return Expression.ToString
    End Function

    '日付か判定
    Function IsDate2(ByVal Expression As String) As Boolean
        Dim sDate As String = Expression
        ' Eight-character input is read as yyyyMMdd and given slashes to form yyyy/MM/dd; text of
        ' any other length goes to IsDate unchanged.
        Select Case Expression.Length
            Case 8
                sDate = Expression.Substring(0, 4) & "/" & Expression.Substring(4, 2) & "/" & Expression.Substring(6, 2)
            Case 10
                sDate = Expression
        End Select
        Return IsDate(sDate)
    End Function

    ''' <summary>
    ''' Reports whether String2, used as a pattern, occurs anywhere in String1. bWide True keeps
    ''' half-width and full-width forms distinct and matches the text literally, bWide False lets
    ''' each character match either width, and bUpLow False ignores case.
    ''' </summary>
    Function IsMach_Regex(String1 As String, String2 As String, bWide As Boolean, bUpLow As Boolean) As Boolean
        Dim r As Regex
        Dim m As Match
        Dim s2 As String = String2
        IsMach_Regex = False

        '全角・半角を区別して検索
        If bWide = True Then
            ' The backslash must be escaped first; otherwise the backslashes added by the later
            ' replacements would be doubled. Only | is not escaped and keeps its regex meaning.
            s2 = Replace(s2, "\", "\\")
            s2 = Replace(s2, "?", "\?")
            s2 = Replace(s2, "*", "\*")
            s2 = Replace(s2, "+", "\+")
            s2 = Replace(s2, ".", "\.")
            s2 = Replace(s2, "{", "\{")
            s2 = Replace(s2, "}", "\}")
            s2 = Replace(s2, "[", "\[")
            s2 = Replace(s2, "]", "\]")
            s2 = Replace(s2, "(", "\(")
            s2 = Replace(s2, ")", "\)")
            s2 = Replace(s2, "^", "\^")
            s2 = Replace(s2, "$", "\$")
        Else
            Dim sw As Char
            Dim chArray As Char() = s2.ToCharArray()
            Dim wNarrow As String = ""
            Dim wWide As String = ""
            Dim sbTemp As New StringBuilder

            ' Each character becomes a bracket class holding its half-width and full-width forms,
            ' so the pattern "A1" becomes "[AＡ][1１]" and matches either width in String1.
            For Each sw In chArray
                wNarrow = StrConv(sw.ToString, vbNarrow) '半角
                wWide = StrConv(sw.ToString, vbWide)     '全角

                wNarrow = Replace(wNarrow, "\", "\\")
                wNarrow = Replace(wNarrow, "?", "\?")
                wNarrow = Replace(wNarrow, "*", "\*")
                wNarrow = Replace(wNarrow, "+", "\+")
                wNarrow = Replace(wNarrow, ".", "\.")
                wNarrow = Replace(wNarrow, "{", "\{")
                wNarrow = Replace(wNarrow, "}", "\}")
                wNarrow = Replace(wNarrow, "[", "\[")
                wNarrow = Replace(wNarrow, "]", "\]")
                wNarrow = Replace(wNarrow, "(", "\(")
                wNarrow = Replace(wNarrow, ")", "\)")
                wNarrow = Replace(wNarrow, "^", "\^")

                ' A pipe is appended bare, so it keeps its regex alternation meaning in this mode
                ' as well.
                If sw.ToString = "|" Then
                    '全角文字と半角文字に含まれない記号
                    sbTemp.Append(wNarrow)
                ElseIf StrConv(sw.ToString, vbNarrow) = StrConv(sw.ToString, vbWide) Then
                    '全角文字と半角文字が同じ文字
                    sbTemp.Append(wNarrow)
                Else
                    ' Only characters whose two widths differ get a bracket class; characters that
                    ' are the same in both widths, such as most kanji, are appended alone by the
                    ' branch above.
                    sbTemp.Append("[" & wNarrow & wWide & "]")
                End If
            Next
            s2 = sbTemp.ToString
        End If

        '大文字・小文字を区別して検索するかどうか
        If bUpLow = False Then
            ' IgnoreCase also applies inside the bracket classes, so case and width differences
            ' can be ignored together.
            r = New Regex(s2, RegexOptions.IgnoreCase)
        Else
            r = New Regex(s2)
        End If
        ' Match finds the first occurrence anywhere in String1; the whole string does not have to
        ' match.
        m = r.Match(String1)
        IsMach_Regex = m.Success
    End Function

    Function CDate2(ByVal Expression As String) As DateTime
        Dim sDate As String = Expression
        ' Eight-character yyyyMMdd text gets slashes inserted and ten-character text is parsed as
        ' it is. Any other length returns Nothing, which for a DateTime is DateTime.MinValue.
        Select Case Expression.Length
            Case 8
                sDate = Expression.Substring(0, 4) & "/" & Expression.Substring(4, 2) & "/" & Expression.Substring(6, 2)
            Case 10
                sDate = Expression
            Case Else
                Return Nothing
        End Select
        ' CDate raises an exception for text of the right length that is not a date, whereas
        ' IsDate2 returns False for it.
        Return CDate(sDate)
    End Function

    '*********************************************************************
    'Purpose    : オプション設定取得
    'Inputs     : oClass:クラスデータ
    '           : sPath:ファイルパス
    'Outputs    : oClass:クラスデータ
    'Note       :
    '*********************************************************************
    Sub Get_OptionSetting(ByRef oClass As Object, ByVal sPath As String)
        ' A Nothing object is ignored without error.
        If oClass Is Nothing Then
            Exit Sub
        End If

        Dim props() As System.Reflection.PropertyInfo
        Dim prop As System.Reflection.PropertyInfo
        Dim i As Integer
        Dim bBoolean As Boolean
        Dim sString As String
        Dim cColor As System.Drawing.Color

        ' Public and non-public, instance and static properties are all visited; each property of
        ' a supported type needs a setter, because SetValue is called on every one of them.
        props = oClass.GetType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static)

        For Each prop In props
            If prop.IsSpecialName = True Then Continue For
            ' Only Int32, Int64, Boolean, String and Color properties are loaded, all from the
            ' fixed section "Setting" and keyed by property name, matching what Set_OptionSetting
            ' writes.
            Select Case prop.PropertyType.Name
                Case "Int32", "Int64"
                    ' The property's current value is the default, so a missing key leaves it
                    ' unchanged; Int64 values pass through GetPrivateProfileInt and an Integer, so
                    ' they are limited to the Int32 range.
                    i = Get_ini_Integer("Setting", prop.Name, prop.GetValue(oClass, Nothing), sPath)
                    prop.SetValue(oClass, i, Nothing)
                Case "Boolean"
                    bBoolean = Get_ini_Boolean("Setting", prop.Name, prop.GetValue(oClass, Nothing), sPath)
                    prop.SetValue(oClass, bBoolean, Nothing)
                Case "String"
                    sString = Get_ini_String("Setting", prop.Name, prop.GetValue(oClass, Nothing), sPath)
                    prop.SetValue(oClass, sString, Nothing)
                Case "Color"
                    ' A stored colour that cannot be parsed leaves the current colour in place.
                    cColor = Get_ini_Color("Setting", prop.Name, prop.GetValue(oClass, Nothing), sPath)
                    prop.SetValue(oClass, cColor, Nothing)
            End Select
        Next
    End Sub

    '*********************************************************************
    'Purpose    : オプション設定保存
    'Inputs     : oClass:クラスデータ
    '           : sPath:ファイルパス
    'Outputs    : 
    'Note       :
    '*********************************************************************
    Sub Set_OptionSetting(ByVal oClass As Object, ByVal sPath As String)
        If oClass Is Nothing Then
            Exit Sub
        End If

        Dim props() As System.Reflection.PropertyInfo
        Dim prop As System.Reflection.PropertyInfo

        props = oClass.GetType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static)

        For Each prop In props
            If prop.IsSpecialName = True Then Continue For
            ' Writes the same types under the same section and key names that Get_OptionSetting
            ' reads, so each saved value is what a later load finds.
            Select Case prop.PropertyType.Name
                Case "Int32", "Int64"
                    Set_ini_Integer("Setting", prop.Name, prop.GetValue(oClass, Nothing), sPath)
                Case "Boolean"
                    Set_ini_Boolean("Setting", prop.Name, prop.GetValue(oClass, Nothing), sPath)
                Case "String"
                    ' A Nothing String is passed as lpString, which makes
                    ' WritePrivateProfileString delete the key, so a later load keeps the object's
                    ' current value.
                    Set_ini_String("Setting", prop.Name, prop.GetValue(oClass, Nothing), sPath)
                Case "Color"
                    Set_ini_Color("Setting", prop.Name, prop.GetValue(oClass, Nothing), sPath)
            End Select
        Next
    End Sub

    '*********************************************************************
    'Purpose    : アプリケーション・ファイル名の取得
    'Inputs     : 
    'Outputs    : 
    'Note       : 
    '*********************************************************************
    Function APP_ExeName() As String
        ' Returns only the file name and extension of the running executable, without its folder.
        Return My.Computer.FileSystem.GetFileInfo(System.Windows.Forms.Application.ExecutablePath).Name
    End Function

    '*********************************************************************
    'Purpose    : 環境変数PATHからのファイル検索
    'Inputs     : sExeName:ファイル名
    'Outputs    : 
    'Note       : 
    '*********************************************************************
    Function Get_ENV_PATH(ByVal sExeName As String) As String
        '環境変数 PATH の値をディレクトリごとに分割し
        Dim arPath() As String = Split(Environment.GetEnvironmentVariable("PATH"), ";")
        '実行するファイル名が存在する
        Dim sFile As String = ""
        ' The result is empty when no directory in PATH holds the file.
        Get_ENV_PATH = ""
        Dim i As Integer = 0
        '各ディレクトリに対し
        While i <= UBound(arPath)
            '実行するファイル名が存在するか調べる
            sFile = arPath(i) & "\" & sExeName
            ' Each PATH entry is joined with a backslash and tried in PATH order, and the full
            ' path from the first directory that holds the file is returned.
            If My.Computer.FileSystem.FileExists(sFile) = True Then
                Exit While
            End If
            i += 1 '無ければ次を探す
            ' Clearing sFile after each miss leaves the result empty when the loop ends without a
            ' match.
            sFile = ""
        End While
        Get_ENV_PATH = sFile
    End Function

    '*********************************************************************
    'Purpose    : バイト数取得関数 - LenB関数の代替関数
    'Inputs     : String
    'Outputs    : Integer
    'Note       : VB.NETには文字単位（1文字）でのバイト数バイトサイズを
    '           : 取得可能な関数が存在しない。
    '*********************************************************************
    Function LenB(ByVal Expression As String) As Integer
        ' Counts bytes in Shift_JIS, where ASCII characters take one byte and full-width
        ' characters take two, so "Aあ" gives 3.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Expression)
    End Function

    '*********************************************************************
    'Purpose    : 配列エンプティーチェック
    'Inputs     : Target by Array
    'Outputs    : Array
    'Note       : 
    '*********************************************************************
    Function Array_ReMake(ByVal sArray As String()) As String()
        Dim i As Integer
        Dim j As Integer
        Dim sRet As String() = Nothing

        ' A one-element array is returned as it is, unless its only item is empty, in which case
        ' the result is Nothing.
        If sArray.Length = 1 Then
            If sArray(0) = "" Then
                Return Nothing
            Else
                Return sArray
            End If
        End If

        ' Empty strings are dropped and order is kept, so {"a", "", "b"} gives {"a", "b"}; if
        ' every item is empty, sRet stays Nothing.
        j = LBound(sArray)

        For i = LBound(sArray) To UBound(sArray)
            If sArray(i) <> "" Then
                ' ReDim Preserve grows the result by one slot for each item kept.
                ReDim Preserve sRet(j)
                sRet(j) = sArray(i)
                j += 1
            End If
        Next
        Return sRet
    End Function

    ''' <summary>
    ''' Finds the first sSt at or after Start and the sEn that balances it, counting nested pairs,
    ''' and puts their positions in iSt and iEn. For "a(b(c)d)e" with "(" and ")" from 0, iSt is 1
    ''' and iEn is 7.
    ''' </summary>
    Function Get_PairChar(ByVal Start As Integer, ByVal String1 As String, ByVal sSt As String, ByVal sEn As String, ByRef iSt As Integer, ByRef iEn As Integer) As Boolean
        Dim Ans As Boolean = False
        Dim Cnt As Integer
        Dim iTemp As Integer
        Dim i As Integer
        Dim e As Integer

        i = Start
        Cnt = 0
        iTemp = -1
        e = -1

        ' When there is no opening delimiter at or after Start, the function returns False and
        ' leaves iSt and iEn unchanged.
        iTemp = String1.IndexOf(sSt, i)
        If iTemp < 0 Then
            Return Ans
        End If

        iSt = iTemp
        Cnt += 1             'カウントアップ
        i = iTemp + 1

        ' Each pass searches from i for the next opener and closer and steps to whichever comes
        ' first; an opener raises the depth and a closer lowers it. In the example the passes find
        ' the opener at 3 (depth 2), the closer at 5 (depth 1) and the closer at 7 (depth 0).
        Do
            iTemp = String1.IndexOf(sSt, i)
            e = String1.IndexOf(sEn, i)

            ' If the closers run out before the depth returns to zero, the function returns False,
            ' though iSt has already been set.
            If e < 0 Then
                Return Ans
            End If

            ' When no openers remain, the next closer is taken.
            If iTemp < 0 And e > 0 Then
                Cnt -= 1          'カウントダウン
                i = e
            ElseIf iTemp < e Then
                Cnt += 1          'カウントアップ
                i = iTemp
            Else
                Cnt -= 1          'カウントダウン
                i = e
            End If

            ' A depth of zero marks the closer that balances the first opener.
            If Cnt = 0 Then
                iEn = i
                Exit Do
            End If

            ' Stepping past the delimiter just handled keeps IndexOf from finding it again.
            i += 1
        Loop

        Return True
    End Function
#End Region

    Public Sub ShellExec(ByVal hWnd As Integer, ByVal FilePath As String, ByVal Parameters As String, ByVal WorkDir As String, ByVal WindowSize As FormWindowState)
        '**************************************************************
        '処理説明 : プログラムを起動する。
        '引    数 : FilePath  - 起動するプログラム(バッチ)名
        '            Parameters - パラメータ
        '            WindowSize - ウインドウサイズ
        '**************************************************************
        Dim returnValue As Integer
        Dim Msg As String
        ' FormWindowState uses Normal=0, Minimized=1 and Maximized=2, while ShellExecute's show
        ' codes are 1 for normal, 2 for minimized and 3 for maximized, so each state is moved up
        ' by one before the call.
        Select Case WindowSize
            Case FormWindowState.Normal : WindowSize = FormWindowState.Minimized
            Case FormWindowState.Minimized : WindowSize = FormWindowState.Maximized
            Case FormWindowState.Maximized : WindowSize = CType(3, FormWindowState)
        End Select
        ' Runs the .exe file

        returnValue = ShellExecute(hWnd, "Open", FilePath, Parameters, WorkDir, WindowSize)
        ' ShellExecute returns a value greater than 32 on success. Codes up to 32 are reported to
        ' the user in a modal error box.
        Msg = ""
        ' Determine if an error occured and display a message to the user
        If returnValue <= 32 Then
            Select Case returnValue
                Case 0
                    '0:The operating system is out of memory or resources.
                    Msg = "メモリ不足です。"
                Case ERROR_FILE_NOT_FOUND
                    '2: The specified file was not found
                    Msg = "ファイルが見つかりません。"
                Case ERROR_PATH_NOT_FOUND
                    '3: The specified path was not found.
                    Msg = "ファイルのパスが見つかりません。"
                Case ERROR_BAD_FORMAT
                    '11: The .exe file is invalid
                    '(non-Win32® .exe or error in .exe image).
                    Msg = "Win32用EXEではないか EXE内にエラーがあります。"
                Case Else
                    ' Any other code is shown with its number placed before the message text.
                    Msg = returnValue & "その他のエラー"
            End Select
            System.Windows.Forms.MessageBox.Show(Msg, "実行エラー", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Returns a random ordering of 0 to Length - 1: each step draws one value uniformly from those
    ''' not yet used and removes it, so every value appears exactly once. Length 3 might give {2, 0,
    ''' 1}.
    ''' </summary>
    Public Function Get_RandomArray(ByVal Length As Integer) As Integer()
        Dim rRand As New Random
        Dim iPot As New List(Of Integer)
        Dim iPos As Integer
        Dim i As Integer
        Dim iIdx As Integer
        For i = 0 To Length - 1
            iPot.Add(i)
        Next

        ' Temp is sized to Length slots; for Length 0 it is an empty array and the While loop does
        ' not run.
        Dim Temp(Length - 1) As Integer

        iIdx = 0
        While iPot.Count > 0
            ' Next(0, Count) excludes its upper bound, so iPos is always a valid index into the
            ' values still left.
            iPos = rRand.Next(0, iPot.Count)
            Temp(iIdx) = iPot(iPos)
            iPot.RemoveAt(iPos)
            iIdx += 1
        End While

        Get_RandomArray = Temp
    End Function

    ''' <summary>
    ''' Writes one HashTable element for each entry under a Setting root, with the key as its Key
    ''' attribute and one child element holding the text of each property of the value;
    ''' Read_Xml_HashTableClass reads this layout back.
    ''' </summary>
    Public Sub Write_Xml_HashTableClass(ByVal sPath As String, ByVal hList As Hashtable)
        If hList Is Nothing Then
            Exit Sub
        End If

        Dim w As New Xml.XmlTextWriter(sPath, System.Text.Encoding.UTF8)
        Dim hI As DictionaryEntry
        Dim hValue As Object
        Dim props() As System.Reflection.PropertyInfo
        Dim prop As System.Reflection.PropertyInfo

        With w
            Try
                '開始
                .WriteStartDocument()
                ' Line breaks and tabs are written by hand because the writer is not set to
                ' indent.
                .WriteWhitespace(vbCrLf)
                .WriteStartElement("Setting") '開始タグ
                .WriteWhitespace(vbCrLf) '空白

                For Each hI In hList
                    If hI.Key IsNot Nothing And hI.Value IsNot Nothing Then
                        hValue = hI.Value
                        .WriteWhitespace(vbTab) '空白
                        .WriteStartElement("HashTable") '開始タグ
                        .WriteAttributeString("Key", hI.Key.ToString)
                        .WriteWhitespace(vbCrLf) '空白

                        ' Properties come from each value's own type, so values of different
                        ' classes can share one table; their order here sets the element order
                        ' that the reader expects.
                        props = hValue.GetType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static)

                        For Each prop In props
                            If prop.IsSpecialName = True Then Continue For
                            .WriteWhitespace(vbTab) '空白
                            .WriteWhitespace(vbTab) '空白
                            ' Each property value is written as text, with Nothing or empty values
                            ' written as empty elements.
                            .WriteElementString(prop.Name, IsNothingEx(prop.GetValue(hValue, Nothing), "")) '単一文字列の項目
                            .WriteWhitespace(vbCrLf) '空白
                        Next

                        .WriteWhitespace(vbTab) '空白
                        .WriteEndElement()
                        .WriteWhitespace(vbCrLf) '空白
                    End If
                Next

                .WriteEndElement() '終了タグ
                .WriteWhitespace(vbCrLf) '空白
                .WriteEndDocument() '終了
            Finally
                ' Closing in Finally releases the file even when writing fails, which can leave a
                ' partial document.
                .Close()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' oClass only supplies the type: for each HashTable element a new instance is created, filled
    ''' from the child elements and added to hList under the Key attribute.
    ''' </summary>
    Public Sub Read_Xml_HashTableClass(ByVal sPath As String, ByVal hList As Hashtable, ByVal oClass As Object)
        Dim r As New Xml.XmlTextReader(sPath)
        Dim sKey As String
        Dim sValue As Object
        Dim props() As System.Reflection.PropertyInfo
        Dim prop As System.Reflection.PropertyInfo
        Dim sTemp As String

        With r
            ' With no resolver, external resources referenced from the document are not fetched.
            .XmlResolver = Nothing
            Try
                .Read()
                '読み込み
                While Not .EOF
                    sKey = ""
                    ' IsStartElement first skips whitespace and other non-content nodes and then
                    ' checks for a HashTable element; any other node is passed over with one Read.
                    If .IsStartElement("HashTable") Then
                        sKey = .GetAttribute("Key")
                        .Read()
                    Else
                        .Read()
                    End If
                    ' An element whose Key attribute is empty or missing is skipped, because VB
                    ' compares Nothing as equal to "".
                    If sKey <> "" Then
                        props = oClass.GetType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static)
                        ' InvokeMember with CreateInstance calls the type's parameterless
                        ' constructor; a type without one raises an exception.
                        sValue = oClass.GetType.InvokeMember(Nothing, Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing)
                        For Each prop In props
                            If prop.IsSpecialName = True Then Continue For
                            ' Child elements are matched in the order of the properties; when the
                            ' next element is not the expected one, a single node is read and that
                            ' property keeps its constructor value, so the file must follow the
                            ' order the writer used for the same type.
                            If .IsStartElement(prop.Name) Then
                                sTemp = .ReadElementString(prop.Name)

                                '型ごとに処理をわける
                                Select Case prop.PropertyType.Name
                                    ' Only Int32, Int64, Boolean and String are converted, with
                                    ' bad numbers becoming 0 and bad Booleans False; elements of
                                    ' other types, such as Color, are read and dropped.
                                    Case "Int32", "Int64"
                                        prop.SetValue(sValue, IsNumberEx(sTemp, 0), Nothing)
                                    Case "Boolean"
                                        prop.SetValue(sValue, IsBooleanEx(sTemp, False), Nothing)
                                    Case "String"
                                        prop.SetValue(sValue, sTemp, Nothing)
                                End Select
                            Else
                                .Read()
                            End If
                        Next
                        ' Add raises an exception for a key already in hList, so a repeated key in
                        ' the file, or a key already present, stops the read.
                        hList.Add(sKey, sValue)
                    End If
                End While
            Finally
                .Close()
            End Try
        End With
    End Sub

    Public Sub Write_Xml_Serialize(ByVal sPath As String, ByVal oClass As Object)
        ' The serializer is built from the runtime type of oClass, so that type must be public and
        ' have a parameterless constructor.
        Dim serializer As New Xml.Serialization.XmlSerializer(oClass.GetType)
        ' FileMode.Create replaces any existing file at sPath.
        Dim fs As New FileStream(sPath, FileMode.Create)

        Try
            serializer.Serialize(fs, oClass)
        Finally
            fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' oClass must already be an instance because its runtime type chooses the serializer; it is
    ''' passed ByRef so the deserialized object can replace it.
    ''' </summary>
    Public Sub Read_Xml_Serialize(ByVal sPath As String, ByRef oClass As Object)
        Dim Serializer As New Xml.Serialization.XmlSerializer(oClass.GetType)
        ' FileMode.Open raises an exception when the file does not exist.
        Dim fs As New FileStream(sPath, FileMode.Open)

        Try
            oClass = Serializer.Deserialize(fs)
        Finally
            fs.Close()
        End Try
    End Sub
End Module
