' Collects shared helpers: reading and writing INI files through the Win32 profile APIs, checking
' and defaulting strings, regex search that can ignore character width, and saving object
' properties to INI or XML. The INI writers and readers come in matched pairs that agree on one
' layout. List-like data gets its own section, with a "Count" key holding the last index (length
' minus one) and one key per index, and each list writer deletes the whole section first. The
' "...Ex" checkers return the input when it passes and a caller-given default otherwise, and the
' INI and XML readers use them to turn stored text back into typed values. The option-setting pair
' and the XML HashTable pair walk an object's properties by reflection, so the same type must be
' used on both sides for names and order to line up.
Imports System.Reflection
Imports System.Runtime.InteropServices

Module mdlSystem

    ''<summary>iniファイルコントロール名を分ける</summary>
    Public Function Get_ControlName(ByVal psName As String) As String
        Dim stemp() As String
        stemp = Split(psName, "_")
        ' Keeps the text before the first underscore, e.g. "Button_3" gives "Button"; a name with
        ' no underscore comes back whole.
        Dim sRet As String = stemp(0)
        Return sRet
    End Function

    ''<summary>iniファイルコントロール番号を分ける</summary>
    Public Function Get_ControlIndex(ByVal psName As String) As Integer
        Dim stemp() As String
        stemp = Split(psName, "_")
        ' The part after the first underscore becomes the index through IsNumberEx, so "Button_3"
        ' gives 3 and "Button_x" gives 0; a name with no underscore splits into a single part, and
        ' stemp(1) then throws IndexOutOfRangeException.
        Dim iRet As Integer = IsNumberEx(stemp(1), 0)
        Return iRet
    End Function

#Region " [ XP Find ] "

    ''' <summary>
    ''' Win32 error codes that ShellExecute can return as its result; ShellExec maps them to
    ''' messages.
    ''' </summary>
    Public Const ERROR_FILE_NOT_FOUND = 2
    Public Const ERROR_PATH_NOT_FOUND = 3
    Public Const ERROR_BAD_FORMAT = 11
    ''' <summary>
    ''' ANSI entry point of ShellExecute; hWnd is taken as a 32-bit Integer, and nShowCmd is a Win32
    ''' show-window code, which ShellExec derives from a FormWindowState.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias _
                    "ShellExecuteA" (ByVal hWnd As Integer, _
                                    ByVal lpOperation As String, _
                                    ByVal lpFile As String, _
                                    ByVal lpParameters As String, _
                                    ByVal lpDirectory As String, _
                                    ByVal nShowCmd As Integer) As Integer
    ''' <summary>
    ''' ANSI imports for converting between the short (8.3) and long forms of a path.
    ''' </summary>
    Public Declare Function GetLongPathName Lib "kernel32" Alias "GetLongPathNameA" (ByVal lpszShortPath As String, ByVal lpszLongPath As String, ByVal cchBuffer As Integer) As Integer
    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

#End Region

#Region " [ Ini ] "

    ''<summary>Ini set</summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="WritePrivateProfileString")> _
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    End Function
    ''<summary>Ini get string</summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto)> _
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function
    ''<summary>Ini get integer</summary>
    <DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileInt", CharSet:=CharSet.Auto)> _
    Public Function GetPrivateProfileInt(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    End Function

#Region " [ 書き込み ] "

    ''<summary>iniファイル書き込み(string)</summary>
    Public Sub Set_ini_String(ByVal sApp As String, _
                               ByVal sKey As String, _
                               ByVal sString As String, _
                               ByVal sPath As String)
        ' Passing Nothing for sKey removes the whole section, and Nothing for sString removes just
        ' that key; the list writers below depend on this standard WritePrivateProfileString
        ' behaviour.
        WritePrivateProfileString(sApp, sKey, sString, sPath)
    End Sub

    ''<summary>iniファイル書き込み(integer)</summary>
    Public Sub Set_ini_Integer(ByVal sApp As String, _
                               ByVal sKey As String, _
                               ByVal iInt As Integer, _
                               ByVal sPath As String)
        ' Stored as decimal text so that GetPrivateProfileInt can parse it back in
        ' Get_ini_Integer.
        WritePrivateProfileString(sApp, sKey, iInt.ToString, sPath)
    End Sub

    ''<summary>iniファイル書き込み(boolean)</summary>
    Public Sub Set_ini_Boolean(ByVal sApp As String, _
                               ByVal sKey As String, _
                               ByVal bBol As Boolean, _
                               ByVal sPath As String)
        ' Boolean.ToString writes "True" or "False", which IsBooleanEx in Get_ini_Boolean matches
        ' regardless of letter case.
        WritePrivateProfileString(sApp, sKey, bBol.ToString, sPath)
    End Sub

    ''<summary>iniファイル書き込み(ArrayBoolean)</summary>
    Public Sub Set_ini_BooleanArray(ByVal sApp As String, _
                                    ByVal bBoolean() As Boolean, _
                                    ByVal sPath As String)

        ' Clears the section first, so entries left from a longer earlier array do not survive; a
        ' Nothing array therefore leaves the section removed, and Get_ini_BooleanArray then
        ' returns Nothing.
        Set_ini_String(sApp, Nothing, Nothing, sPath)
        If bBoolean Is Nothing Then Exit Sub
        ' Count holds the last index, not the length: three items store Count=2 with keys 0, 1 and
        ' 2, and an empty array stores -1, which the readers treat as no data.
        Set_ini_Integer(sApp, "Count", bBoolean.Length - 1, sPath)
        For i As Integer = 0 To bBoolean.Length - 1
            ' The Integer index is converted implicitly to the key string "0", "1" and so on.
            Set_ini_Boolean(sApp, i, bBoolean(i), sPath)
        Next

    End Sub

    ''<summary>iniファイル書き込み(ArrayString)</summary>
    Public Sub Set_ini_StringArray(ByVal sApp As String, _
                                   ByVal sString() As String, _
                                   ByVal sPath As String)

        ' Same section layout as Set_ini_BooleanArray; read back with Get_ini_StringArray or
        ' Get_ini_ListString.
        Set_ini_String(sApp, Nothing, Nothing, sPath)
        If sString Is Nothing Then Exit Sub
        Set_ini_Integer(sApp, "Count", sString.Length - 1, sPath)
        For i As Integer = 0 To sString.Length - 1
            ' Each element is stored as plain text; anything that does not fit the 255-character
            ' buffer in Get_ini_String comes back cut short.
            Set_ini_String(sApp, i, sString(i), sPath)
        Next

    End Sub

    ''<summary>iniファイル書き込み(ListString)</summary>
    Public Sub Set_ini_ListString(ByVal sApp As String, _
                                  ByVal lString As List(Of String), _
                                  ByVal sPath As String)

        ' Writes the same layout as the array writers, so Get_ini_ListString and
        ' Get_ini_StringArray can both read it.
        Set_ini_String(sApp, Nothing, Nothing, sPath)
        If lString Is Nothing Then Exit Sub
        Set_ini_Integer(sApp, "Count", lString.Count - 1, sPath)
        For i As Integer = 0 To lString.Count - 1
            Set_ini_String(sApp, i, lString(i), sPath)
        Next

    End Sub

    ''<summary>iniファイル書き込み(ListInteger)</summary>
    Public Sub Set_ini_ListInteger(ByVal sApp As String, _
                                   ByVal lInteger As List(Of Integer), _
                                   ByVal sPath As String)

        ' Integer version of the same layout; each value is written as decimal text and read back
        ' by Get_ini_ListInteger.
        Set_ini_String(sApp, Nothing, Nothing, sPath)
        If lInteger Is Nothing Then Exit Sub
        Set_ini_Integer(sApp, "Count", lInteger.Count - 1, sPath)
        For i As Integer = 0 To lInteger.Count - 1
            Set_ini_Integer(sApp, i, lInteger(i), sPath)
        Next

    End Sub

    ''<summary>iniファイル書き込み(Array2)配列にして保存</summary>
    Public Sub Set_ini_Array2(ByVal sApp As String, _
                              ByVal aList As Array, _
                              ByVal sPath As String)

        Dim iFor1 As Integer
        Dim iFor2 As Integer
        ' Unlike the one-dimensional writers, X and Y store the full length of each dimension, not
        ' the last index, and Get_ini_Array2 uses them directly as lengths. The array must have
        ' exactly two dimensions, or GetLength(1) throws.
        Dim Limt1 As Integer = aList.GetLength(0)
        Dim Limt2 As Integer = aList.GetLength(1)

        Set_ini_Integer(sApp, "X", Limt1, sPath)
        Set_ini_Integer(sApp, "Y", Limt2, sPath)
        If Limt1 > -1 And Limt2 > -1 Then
            For iFor1 = 0 To Limt1 - 1
                For iFor2 = 0 To Limt2 - 1
                    ' Keys are "row,column", e.g. cell (1,2) goes under "1,2". Nothing or DBNull
                    ' cells are written as empty text through IsNothingEx. The section is not
                    ' cleared first, but the reader only looks at keys inside the stored X by Y
                    ' bounds.
                    Set_ini_String(sApp, iFor1 & "," & iFor2, IsNothingEx(aList.GetValue(iFor1, iFor2)), sPath)
                Next
            Next
        End If

    End Sub

    ''<summary>iniファイル書き込み(HashTable)</summary>
    Public Sub Set_ini_Hashtable(ByVal sApp As String, _
                                 ByVal hList As Hashtable, _
                                 ByVal sPath As String)

        Dim de As DictionaryEntry
        Dim i As Integer = 0

        ' Cleared like the list writers; entries are numbered in whatever order the Hashtable
        ' enumerates them, which need not be insertion order.
        Set_ini_String(sApp, Nothing, Nothing, sPath)
        If hList Is Nothing Then Exit Sub
        Set_ini_Integer(sApp, "Count", hList.Count - 1, sPath)
        For Each de In hList
            ' Each entry takes two keys, e.g. the first pair goes to "0:Key" and "0:Val"; both are
            ' stored as text, so Get_ini_Hashtable rebuilds a table of strings.
            Set_ini_String(sApp, i & ":Key", IsNothingEx(de.Key), sPath)
            Set_ini_String(sApp, i & ":Val", IsNothingEx(de.Value), sPath)
            i += 1
        Next

    End Sub

    ''<summary>iniファイル書き込み(Color)</summary>
    Public Sub Set_ini_Color(ByVal sApp As String, _
                               ByVal sKey As String, _
                               ByVal cColor As Color, _
                               ByVal sPath As String)
        ' Stored as "R,G,B" decimal text, e.g. R=255, G=128, B=0 gives "255,128,0"; the alpha
        ' channel is not written.
        Dim sString As String = cColor.R & "," & cColor.G & "," & cColor.B
        Set_ini_String(sApp, sKey, sString, sPath)
    End Sub

#End Region

#Region " [ 読み込み ] "

    ''<summary>iniファイル読み込み(string)</summary>
    Public Function Get_ini_String(ByVal sApp As String, _
                                   ByVal sKey As String, _
                                   ByVal sDefault As String, _
                                   ByVal sPath As String) As String
        Dim sb As New Text.StringBuilder
        ' The API writes at most Capacity characters including the terminating null, so values
        ' longer than 254 characters come back truncated.
        sb.Capacity = 255
        Get_ini_String = sDefault
        ' sDefault is handed to the API, which copies it into the buffer when the section or key
        ' is missing; the returned count is ignored, and the buffer's text is the result.
        GetPrivateProfileString(sApp, sKey, sDefault, sb, sb.Capacity, sPath)
        Get_ini_String = sb.ToString
    End Function

    ''<summary>iniファイル読み込み(integer)</summary>
    Public Function Get_ini_Integer(ByVal sApp As String, _
                                    ByVal sKey As String, _
                                    ByVal iDefault As Integer, _
                                    ByVal sPath As String) As Integer
        ' GetPrivateProfileInt returns iDefault when the key is absent.
        Get_ini_Integer = GetPrivateProfileInt(sApp, sKey, iDefault, sPath)
    End Function

    ''<summary>iniファイル読み込み(boolean)</summary>
    Public Function Get_ini_Boolean(ByVal sApp As String, _
                                    ByVal sKey As String, _
                                    ByVal bDefault As Boolean, _
                                    ByVal sPath As String) As Boolean
        ' Reads the raw text with an empty default, so a missing key, or any text other than
        ' true/false in some letter case, falls back to bDefault.
        Get_ini_Boolean = IsBooleanEx(Get_ini_String(sApp, sKey, "", sPath), bDefault)
    End Function


    ''<summary>iniファイル読み込み(ArrayString)</summary>
    Public Function Get_ini_StringArray(ByVal sApp As String, _
                                        ByVal sPath As String) As String()

        Dim iFor As Integer
        Dim iCount As Integer
        Dim oList() As String = Nothing

        ' A missing Count yields -1, so the function returns Nothing rather than an empty array.
        iCount = Get_ini_Integer(sApp, "Count", -1, sPath)
        If iCount > -1 Then
            ' ReDim takes an upper bound, so Count=2 allocates three elements, and the loop reads
            ' keys 0 to 2.
            ReDim oList(iCount)
            For iFor = 0 To oList.Length - 1
                ' A missing element key reads as an empty string.
                oList(iFor) = Get_ini_String(sApp, iFor, "", sPath)
            Next
        End If

        Return oList
    End Function

    ''<summary>iniファイル読み込み(ArrayBolean)</summary>
    Public Function Get_ini_BooleanArray(ByVal sApp As String, _
                                         ByVal sPath As String) As Boolean()

        Dim iFor As Integer
        Dim iCount As Integer
        Dim oList() As Boolean = Nothing

        iCount = Get_ini_Integer(sApp, "Count", -1, sPath)
        If iCount > -1 Then
            ReDim oList(iCount)
            For iFor = 0 To oList.Length - 1
                ' Missing or unrecognised element values become False.
                oList(iFor) = Get_ini_Boolean(sApp, iFor, False, sPath)
            Next
        End If

        Return oList
    End Function

    ''<summary>iniファイル読み込み(ListString)</summary>
    Public Function Get_ini_ListString(ByVal sApp As String, _
                                       ByVal sPath As String) As List(Of String)

        Dim iFor As Integer
        Dim iCount As Integer
        Dim oList As New List(Of String)
        Get_ini_ListString = oList

        ' Unlike the array readers, a missing Count gives an empty list, never Nothing, because
        ' oList was created up front.
        iCount = Get_ini_Integer(sApp, "Count", -1, sPath)
        If iCount > -1 Then
            ' Count is the last index, so the loop runs up to and including it.
            For iFor = 0 To iCount
                oList.Add(Get_ini_String(sApp, iFor, "", sPath))
            Next
        End If

        Return oList
    End Function


    ''<summary>iniファイル読み込み(ListInteger)</summary>
    Public Function Get_ini_ListInteger(ByVal sApp As String, _
                                        ByVal sPath As String) As List(Of Integer)

        Dim iFor As Integer
        Dim iCount As Integer
        Dim oList As New List(Of Integer)
        Get_ini_ListInteger = oList

        iCount = Get_ini_Integer(sApp, "Count", -1, sPath)
        If iCount > -1 Then
            For iFor = 0 To iCount
                ' Missing element keys read as 0 through GetPrivateProfileInt's default.
                oList.Add(Get_ini_Integer(sApp, iFor, 0, sPath))
            Next
        End If

        Return oList

    End Function

    ''<summary>iniファイル読み込み(Array2)配列にして読み込む</summary>
    Public Function Get_ini_Array2(ByVal sApp As String, _
                                   ByVal sPath As String) As Array

        Dim aList As Array
        Dim iFor1 As Integer
        Dim iFor2 As Integer
        Dim Limt1 As Integer
        Dim Limt2 As Integer

        ' X and Y are the dimension lengths written by Set_ini_Array2; a missing key gives -1, and
        ' the function then returns Nothing.
        Limt1 = Get_ini_Integer(sApp, "X", -1, sPath)
        Limt2 = Get_ini_Integer(sApp, "Y", -1, sPath)
        aList = Nothing
        If Limt1 > -1 And Limt2 > -1 Then
            ' Always builds a String array, whatever element type was saved; e.g. X=2, Y=3 creates
            ' a 2-by-3 array filled from keys "0,0" through "1,2".
            aList = Array.CreateInstance(GetType(String), Limt1, Limt2)
            For iFor1 = 0 To Limt1 - 1
                For iFor2 = 0 To Limt2 - 1
                    aList.SetValue(Get_ini_String(sApp, iFor1 & "," & iFor2, "", sPath), iFor1, iFor2)
                Next
            Next
        End If

        Return aList
    End Function

    ''<summary>iniファイル読み込み(HashTable)</summary>
    Public Function Get_ini_Hashtable(ByVal sApp As String, _
                                      ByVal sPath As String) As Hashtable

        Dim hList As New Hashtable
        Dim iFor As Integer
        Dim iCount As Integer
        Dim sKey As String
        Dim sVal As String

        iCount = Get_ini_Integer(sApp, "Count", -1, sPath)
        ' hList is still returned below, so a missing Count gives an empty Hashtable rather than
        ' Nothing.
        Get_ini_Hashtable = Nothing
        If iCount > -1 Then
            For iFor = 0 To iCount
                sKey = Get_ini_String(sApp, iFor & ":Key", "", sPath)
                sVal = Get_ini_String(sApp, iFor & ":Val", "", sPath)
                ' Assigning through the indexer means a key repeated in the file keeps its last
                ' value instead of throwing; keys and values are both Strings.
                hList(sKey) = sVal
            Next
        End If

        Return hList
    End Function

    '<summary>iniファイル読み込み(Color)</summary>
    Public Function Get_ini_Color(ByVal sApp As String, _
                                   ByVal sKey As String, _
                                   ByVal cDefault As Color, _
                                   ByVal sPath As String) As Color
        Try
            ' The text must hold at least three comma-separated parts that convert to integers;
            ' any parts after the third are ignored.
            Dim stemp() As String = Split(Get_ini_String(sApp, sKey, "", sPath), ",")
            Get_ini_Color = Color.FromArgb(stemp(0), stemp(1), stemp(2))
        Catch ex As Exception
            ' Any failure, such as a missing key, non-numeric parts or a component outside 0 to
            ' 255, lands here and returns cDefault; a parsed color is always fully opaque.
            Return cDefault
        End Try
    End Function

    ''<summary>iniファイル値がファイルかどうか読み込み(存在しない場合デフォルト)</summary>
    Public Function Get_ini_FilePath(ByVal sApp As String, _
                                     ByVal sKey As String, _
                                     ByVal sDefault As String, _
                                     ByVal sPath As String) As String
        ' The stored value is kept only if a file exists at that path; otherwise sDefault is
        ' returned without checking that it exists.
        Dim sRet As String = Get_ini_String(sApp, sKey, sDefault, sPath)
        If My.Computer.FileSystem.FileExists(sRet) Then
            Return sRet
        Else
            Return sDefault
        End If
    End Function

#End Region

#End Region

#Region " [ Check ] "

    ''<summary>IsTime(9:00)のように指定された場合 TRUE</summary>
    Public Function IsTime(ByVal Expression As String) As Boolean
        Dim bRet As Boolean = False

        ' Accepts only the five-character form "HH:MM", so the hour needs two digits: "09:00"
        ' passes, while "9:00" has length 4 and returns False.
        If Len(Expression) <> 5 Then
            Exit Function
        End If
        If IsNumber(Mid(Expression, 1, 2)) = False Then
            Exit Function
        End If
        If IsNumber(Mid(Expression, 4, 2)) = False Then
            Exit Function
        End If
        If Mid(Expression, 3, 1) <> ":" Then
            Exit Function
        End If
        ' Hours up to 24 pass, so "24:00" and "24:30" are accepted; minutes are capped at 59.
        If CInt(Mid(Expression, 1, 2)) > 24 Then
            Exit Function
        End If
        If CInt(Mid(Expression, 4, 2)) > 59 Then
            Exit Function
        End If
        bRet = True

        Return bRet
    End Function

    ''<summary>IsBoolean(TRUE,FALSE)のように指定された場合 TRUE</summary>

    Public Function IsBoolean(ByVal Expression As String) As Boolean
        Dim bRet As Boolean = False
        ' Letter case is ignored, so "True", "false" and "TRUE" all pass; any other text,
        ' including an empty string, returns False.
        Select Case UCase(Expression)
            Case "TRUE"
                bRet = True
            Case "FALSE"
                bRet = True
        End Select
        Return bRet
    End Function

    ''<summary>チェックして値を巻き込む</summary>
    Public Function IsBooleanEx(ByVal Expression As String, _
                                ByVal bDefault As Boolean) As Boolean
        ' Gives the parsed value for true/false in any letter case and bDefault for everything
        ' else; Get_ini_Boolean and the XML reader interpret stored text this way.
        Select Case UCase(Expression)
            Case "TRUE"
                Return True
            Case "FALSE"
                Return False
        End Select
        Return bDefault
    End Function

    ''<summary>指定された文字列がすべて数値の場合 TRUE</summary>
    Public Function IsNumber(ByVal Expression As String) As Boolean
        Dim iFor As Integer
        Dim bRet As Boolean = False
        ' Blank or whitespace-only input is not a number; the function exits with its default
        ' False.
        If Trim(Expression) = "" Then
            Exit Function
        End If
        ' Walks the characters with 1-based Mid and lets only 0-9 pass, so "123" is True, while
        ' "-5", "1.5" and " 12" are False.
        While iFor <> Len(Expression)
            iFor += 1
            Select Case Mid(Expression, iFor, 1)
                Case "0" To "9"
                Case Else
                    Exit Function
            End Select
        End While
        bRet = True
        Return bRet
    End Function

    ''<summary>チェックして値を巻き込む</summary>
    Public Function IsNumberEx(ByVal Expression As String, _
                               ByVal iDefault As Integer) As Integer
        ' Only strings that IsNumber accepts reach CInt, but a digit string beyond the Integer
        ' range, such as "99999999999", still makes CInt throw OverflowException.
        If IsNumber(Expression) Then
            Return CInt(Expression)
        Else
            Return iDefault
        End If
    End Function

    ''<summary>指定された文字列がすべて半角英字の場合 True (大文字小文字 A-Z a-z)</summary>
    Public Function IsAlphabet(ByVal Expression As String) As Boolean
        Dim iFor As Integer
        Dim bRet As Boolean = False
        If Trim(Expression) = "" Then
            Exit Function
        End If
        ' Same scan as IsNumber, accepting only ASCII letters, e.g. "abcXYZ" passes and "ab1"
        ' fails.
        While iFor <> Len(Expression)
            iFor += 1
            Select Case Mid(Expression, iFor, 1)
                Case "A" To "Z"
                Case "a" To "z"
                Case Else
                    Exit Function
            End Select
        End While
        bRet = True
        Return bRet
    End Function

    ''<summary>チェックして値を巻き込む(大文字小文字 A-Z a-z)</summary>
    Public Function IsAlphabetEx(ByVal Expression As String, _
                                 ByVal sDefault As String) As String
        ' This also catches Nothing, since Nothing compares equal to an empty string in Visual
        ' Basic.
        If Expression = "" Then
            Return sDefault 'Nothingを抜く
        End If
        If IsAlphabet(Expression) Then
            Return Expression
        Else
            Return sDefault
        End If
    End Function

    ''<summary>指定された文字列がすべて半角英数の場合 True (大文字小文字 A-Z a-z 0-9)</summary>
    Public Function IsAlpha_Num(ByVal Expression As String) As Boolean
        Dim iFor As Integer
        Dim bRet As Boolean = False
        If Trim(Expression) = "" Then
            Exit Function
        End If
        While iFor <> Len(Expression)
            iFor += 1
            ' Letters, digits and underscore pass, e.g. "Item_01" is True and "Item-01" is False.
            Select Case Mid(Expression, iFor, 1)
                Case "A" To "Z"
                Case "a" To "z"
                Case "0" To "9"
                Case "_"   '2.02/3/14
                Case Else
                    Exit Function
            End Select
        End While
        bRet = True
        Return bRet
    End Function

    ''<summary>チェックして値を巻き込む(大文字小文字 A-Z a-z 0-9)</summary>
    Public Function IsAlpha_NumEx(ByVal Expression As String, _
                                  ByVal sDefault As String) As String
        ' Nothing and empty input go straight to sDefault, as in IsAlphabetEx.
        If Expression = "" Then
            Return sDefault 'Nothingを抜く
        End If
        If IsAlpha_Num(Expression) Then
            Return Expression
        Else
            Return sDefault
        End If
    End Function

    ''' <summary>
    ''' Accepts either "&amp;H" followed by exactly six hex digits (total length 8), e.g.
    ''' "&amp;HFF8000", or a plain decimal digit string as IsNumber defines it, e.g. "16744448";
    ''' "&amp;HFF80" fails the length check.
    ''' </summary>
    Public Function IsColor(ByVal Expression As String) As Boolean
        Dim iFor As Integer
        Dim bRet As Boolean = False

        If Left(Expression, 2) = "&H" Then
            If Len(Expression) <> 8 Then
                Exit Function
            End If
            ' Starting at 2 makes the first Mid read position 3, just after "&H"; the string is
            ' upper-cased before each check, so lower-case hex digits pass too.
            iFor = 2
            While iFor <> Len(Expression)
                iFor += 1
                Select Case Mid(UCase(Expression), iFor, 1)
                    Case "0" To "9"
                    Case "A" To "F"
                    Case "a" To "f"
                    Case Else
                        Exit Function
                End Select
            End While
            bRet = True
        Else
            If IsNumber(Expression) Then
                bRet = True
            End If
        End If
        Return bRet
    End Function

    ''<summary>チェックして値を巻き込む(大文字小文字 A-Z a-z 0-9 &H)</summary>
    Public Function IsColorEx(ByVal Expression As String, _
                              ByVal sDefault As String) As String
        ' Blank input, including Nothing, goes straight to sDefault before IsColor runs.
        If Trim(Expression) = "" Then
            Return sDefault 'Nothingを抜く
        ElseIf IsColor(Expression) = False Then
            Return sDefault
        Else
            Return Expression
        End If
    End Function

    ''<summary>チェックして値を巻き込む CSVのSplit</summary>
    Public Function IsSampleEx(ByVal Expression As String, _
                               ByVal sCheck As String, _
                               ByVal sDefault As String) As String
        ' Returns Expression only when it equals one of the comma-separated entries in sCheck,
        ' e.g. "B" against "A,B,C" gives "B" and "D" gives sDefault; entries are compared whole,
        ' with no trimming around the commas.
        IsSampleEx = sDefault
        Dim stemp() As String = Split(sCheck, ",")
        Dim Count As Integer
        For Count = 0 To UBound(stemp)
            If Expression = stemp(Count) Then
                IsSampleEx = Expression
                Exit For
            End If
        Next
    End Function

    ''<summary>チェックして値を巻き込む(nothing)</summary>
    Public Function IsNothingEx(ByVal Expression As Object, _
                                Optional ByVal sDefault As String = "") As String
        ' Treats Nothing, DBNull and anything whose ToString is empty as missing, so database
        ' nulls and empty values all collapse to sDefault; every other value is returned as its
        ' ToString text.
        If Expression Is Nothing Then
            Return sDefault
        End If
        If TypeOf (Expression) Is DBNull Then
            Return sDefault
        End If
        If Expression.ToString = "" Then
            Return sDefault
        Else
            Return Expression.ToString
        End If
    End Function

#Region " [ 日付変換 ] "

    ''<summary>日付チェック</summary>
    Public Function IsDate2(ByVal Expression As String) As Boolean
        Dim sDate As String = Expression
        ' An eight-character "yyyyMMdd" string gets slashes inserted to become "yyyy/MM/dd" before
        ' IsDate; input of any other length goes to IsDate unchanged, and Nothing makes .Length
        ' throw.
        Select Case Expression.Length
            Case 8
                sDate = Expression.Substring(0, 4) & "/" & Expression.Substring(4, 2) & "/" & Expression.Substring(6, 2)
            Case 10
                sDate = Expression
        End Select
        Return IsDate(sDate)
    End Function

#End Region

    ''<summary>検索合致</summary>
    Public Function IsMach_Regex(ByVal String1 As String, _
                                 ByVal String2 As String, _
                                 ByVal bWide As Boolean, _
                                 ByVal bUpLow As Boolean) As Boolean

        Dim Pattern As String = String2

        ' String2 is the search text and String1 the text searched; the result is True if the
        ' built pattern matches anywhere in String1, not only the whole string.
        IsMach_Regex = False
        ' With bWide True the search text is only escaped, so its characters match literally and
        ' half-width and full-width forms stay distinct, e.g. "a.b" becomes "a\.b", matching
        ' "xa.by" but not "axb".
        If bWide Then

            ' Backslash must be escaped first; done later, it would double the backslashes added
            ' by the other replacements, e.g. "." would become "\\." and match any character after
            ' a backslash.
            Pattern = Replace(Pattern, "\", "\\")
            Pattern = Replace(Pattern, "?", "\?")
            Pattern = Replace(Pattern, "*", "\*")
            Pattern = Replace(Pattern, "+", "\+")
            Pattern = Replace(Pattern, ".", "\.")
            Pattern = Replace(Pattern, "{", "\{")
            Pattern = Replace(Pattern, "}", "\}")
            Pattern = Replace(Pattern, "[", "\[")
            Pattern = Replace(Pattern, "]", "\]")
            Pattern = Replace(Pattern, "(", "\(")
            Pattern = Replace(Pattern, ")", "\)")
            Pattern = Replace(Pattern, "^", "\^")
            Pattern = Replace(Pattern, "$", "\$")

        Else

            ' With bWide False each character becomes a class holding its half-width and
            ' full-width forms, e.g. "A" becomes "[AＡ]", so either width matches.
            Dim aChars() As Char = Pattern.ToCharArray()
            Dim sNarrow As String = ""
            Dim sWide As String = ""
            Dim oneC As Char
            Dim sbPattern As New System.Text.StringBuilder
            For Each oneC In aChars
                sNarrow = StrConv(oneC.ToString(), VbStrConv.Narrow)
                sWide = StrConv(oneC.ToString(), VbStrConv.Wide)
                ' Only the half-width form is escaped; full-width symbols are not regex
                ' metacharacters, so the wide form needs no escaping.
                sNarrow = Replace(sNarrow, "\", "\\")
                sNarrow = Replace(sNarrow, "?", "\?")
                sNarrow = Replace(sNarrow, "*", "\*")
                sNarrow = Replace(sNarrow, "+", "\+")
                sNarrow = Replace(sNarrow, ".", "\.")
                sNarrow = Replace(sNarrow, "{", "\{")
                sNarrow = Replace(sNarrow, "}", "\}")
                sNarrow = Replace(sNarrow, "[", "\[")
                sNarrow = Replace(sNarrow, "]", "\]")
                sNarrow = Replace(sNarrow, "(", "\(")
                sNarrow = Replace(sNarrow, ")", "\)")
                sNarrow = Replace(sNarrow, "^", "\^")
                ' A "|" is appended bare, outside any class, so it acts as alternation between
                ' search words.
                If oneC.ToString() = "|" Then
                    sbPattern.Append(sNarrow)
                Else
                    ' When both conversions give the same string, as for characters with no width
                    ' variant, the escaped character is appended alone without brackets.
                    If StrConv(oneC.ToString(), VbStrConv.Narrow) = StrConv(oneC.ToString(), VbStrConv.Wide) Then
                        sbPattern.Append(sNarrow)
                    Else
                        sbPattern.Append("[" & sNarrow & sWide & "]")
                    End If
                End If
            Next
            Pattern = sbPattern.ToString()

        End If

        Dim r As System.Text.RegularExpressions.Regex = Nothing
        ' bUpLow False means matching ignores case; True matches case exactly.
        If bUpLow = False Then
            r = New System.Text.RegularExpressions.Regex(Pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            r = New System.Text.RegularExpressions.Regex(Pattern)
        End If

        Dim m As System.Text.RegularExpressions.Match = r.Match(String1)

        IsMach_Regex = m.Success
    End Function

#End Region

#Region " [ Others ] "

    ''<summary>変換する</summary>
    Public Function CDate2(ByVal Expression As String) As DateTime
        Dim sDate As String
        ' Reshapes "yyyyMMdd" into "yyyy/MM/dd" as IsDate2 does, but any length other than 8 or 10
        ' returns Nothing, which for a DateTime is DateTime.MinValue; an invalid date of the right
        ' length makes CDate throw.
        Select Case Expression.Length
            Case 8
                sDate = Expression.Substring(0, 4) & "/" & Expression.Substring(4, 2) & "/" & Expression.Substring(6, 2)
            Case 10
                sDate = Expression
            Case Else
                Return Nothing
        End Select
        Return CDate(sDate)
    End Function

#End Region

#Region " [ Serialize settings ] "

    ''<summary>Iniファイルから取得する</summary>
    Public Sub Get_OptionSetting(ByRef oClass As Object, ByVal sPath As String)
        If oClass Is Nothing Then
            Exit Sub
        End If

        Dim eachProperty As Reflection.PropertyInfo
        Dim iVal As Integer
        Dim bool As Boolean
        Dim sVal As String
        Dim cVal As Color

        ' Visits every property of the object's type, public or not, static or instance. Each is
        ' read from the "Setting" section under its own name with its current value as the
        ' default, so keys missing from the file leave the property unchanged.
        For Each eachProperty In oClass.GetType().GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            'インデクサは除く
            If Not eachProperty.IsSpecialName Then
                ' Properties are dispatched by the short type name, and those of any other type
                ' are skipped. Int64 values pass through CInt and Get_ini_Integer, so they must
                ' fit in an Integer, and each handled property needs a setter, or SetValue throws.
                Select Case eachProperty.PropertyType.Name
                    Case "Int32", "Int64"
                        '数値
                        iVal = Get_ini_Integer("Setting", _
                                                 eachProperty.Name, _
                                                 CInt(eachProperty.GetValue(oClass, Nothing)), _
                                                 sPath)
                        eachProperty.SetValue(oClass, iVal, Nothing)
                    Case "Boolean"
                        '論理
                        bool = Get_ini_Boolean("Setting", _
                                                 eachProperty.Name, _
                                                 CBool(eachProperty.GetValue(oClass, Nothing)), _
                                                 sPath)
                        eachProperty.SetValue(oClass, bool, Nothing)
                    Case "String"
                        '文字列
                        sVal = Get_ini_String("Setting", _
                                                 eachProperty.Name, _
                                                 CStr(eachProperty.GetValue(oClass, Nothing)), _
                                                 sPath)
                        eachProperty.SetValue(oClass, sVal, Nothing)
                    ' Colors are stored as "R,G,B" and fall back to the current value when the
                    ' stored text cannot be parsed.
                    Case "Color"
                        '色
                        cVal = Get_ini_Color("Setting", _
                                                 eachProperty.Name, _
                                                 CType(eachProperty.GetValue(oClass, Nothing), Color), _
                                                 sPath)
                        eachProperty.SetValue(oClass, cVal, Nothing)
                End Select
            End If
        Next
    End Sub

    ''<summary>プロパティ名を項目名としIniファイルに保存</summary>
    Public Sub Set_OptionSetting(ByVal oClass As Object, ByVal sPath As String)
        If oClass Is Nothing Then
            Exit Sub
        End If

        Dim eachProperty As Reflection.PropertyInfo

        ' Walks the same property set as Get_OptionSetting and writes each handled property under
        ' its name in the "Setting" section, so the two methods stay symmetric.
        For Each eachProperty In oClass.GetType.GetProperties( _
            Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or _
            Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            'インデクサは除く
            If Not eachProperty.IsSpecialName Then
                Select Case eachProperty.PropertyType.Name
                    Case "Int32", "Int64"
                        '数値
                        Set_ini_Integer("Setting", _
                                            eachProperty.Name, _
                                            CInt(eachProperty.GetValue(oClass, Nothing)), _
                                            sPath)
                    Case "Boolean"
                        '論理
                        Set_ini_Boolean("Setting", _
                                            eachProperty.Name, _
                                            CBool(eachProperty.GetValue(oClass, Nothing)), _
                                            sPath)
                    ' A Nothing string reaches WritePrivateProfileString as a null value, which
                    ' deletes the key; reading it back then keeps whatever value the property
                    ' already holds.
                    Case "String"
                        '文字列
                        Set_ini_String("Setting", _
                                            eachProperty.Name, _
                                            CStr(eachProperty.GetValue(oClass, Nothing)), _
                                            sPath)
                    Case "Color"
                        '色
                        Set_ini_Color("Setting", _
                                           eachProperty.Name, _
                                           CType(eachProperty.GetValue(oClass, Nothing), System.Drawing.Color), _
                                           sPath)

                End Select
            End If
        Next
    End Sub

#End Region

#Region " [ Env ] "

    Public Function APP_ExeName() As String
        ' Returns only the file name of the running executable, extension included, without its
        ' folder.
        Return My.Computer.FileSystem.GetFileInfo(System.Windows.Forms.Application.ExecutablePath).Name
    End Function

    Public Function Get_ENV_PATH(ByVal sExeName As String) As String
        Dim stemp() As String
        Dim iFor As Integer
        Dim spath As String

        'ファイル名を取得する
        stemp = Split(Environment.GetEnvironmentVariable("PATH"), ";")
        spath = ""
        Get_ENV_PATH = ""
        ' Each PATH directory is tried in order, and the first one holding sExeName wins; spath is
        ' reset after each miss, so the result is "" when no directory has the file.
        For iFor = 0 To UBound(stemp)
            spath = stemp(iFor) & "\" & sExeName
            If My.Computer.FileSystem.FileExists(spath) Then
                Exit For
            End If
            spath = ""
        Next

        Get_ENV_PATH = spath
    End Function

#End Region

#Region " [ LenB ] "

    Public Function LenB(ByVal Expression As String) As Integer

        ' Counts bytes under Shift_JIS, where ASCII characters take one byte and full-width
        ' Japanese characters take two, e.g. "aあ" gives 3.
        LenB = Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Expression)
    End Function

#End Region

#Region " [ Array ] "

    Public Function Array_ReMake(ByVal sArray() As String) As String()
        Dim iFor As Integer
        Dim iIndex As Integer

        Dim sList() As String = Nothing

        ' A single-element array comes back as the same array unless its only element is empty, in
        ' which case the result is Nothing.
        If sArray.Length = 1 Then
            If sArray(0) = "" Then
                Return Nothing
            Else
                Return sArray
            End If
        End If

        ' Copies non-empty elements in order into a new array grown one slot at a time, e.g. {"a",
        ' "", "b"} gives {"a", "b"}; if no element survives, including for a zero-length array,
        ' sList stays Nothing and Nothing is returned.
        iIndex = LBound(sArray)
        For iFor = LBound(sArray) To UBound(sArray)
            If Not sArray(iFor) = "" Then
                ReDim Preserve sList(iIndex)
                sList(iIndex) = sArray(iFor)
                iIndex += 1
            End If
        Next iFor
        Return sList
    End Function

#End Region

#Region " [ Pair ] "

    Public Function Get_PairChar(ByVal Start As Integer, ByVal String1 As String, ByVal sSt As String, ByVal sEn As String, ByRef iSt As Integer, ByRef iEn As Integer) As Boolean
        ' Finds the first sSt at or after Start and the sEn that balances it, counting nested
        ' pairs, and reports their start indexes in iSt and iEn; on a False result iSt may already
        ' have been set.
        Get_PairChar = False
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim iPos As Integer = Start
        Dim iDepth As Integer = 0
        pos1 = -1
        pos2 = -1
        pos1 = String1.IndexOf(sSt, iPos)
        If pos1 < 0 Then
            Exit Function
        End If
        iSt = pos1
        iDepth += 1
        iPos = pos1 + 1
        ' Each pass finds the next opening and closing tokens from iPos, steps to whichever comes
        ' first and adjusts the depth. For "a(b(c)d)e" from 0: iSt=1, then "(" at 3 gives depth 2,
        ' ")" at 5 gives 1, and ")" at 7 gives 0, so iEn=7.
        While True
            pos1 = String1.IndexOf(sSt, iPos)
            pos2 = String1.IndexOf(sEn, iPos)
            ' With no closing token left the pair cannot balance, so the function returns False
            ' with iEn untouched.
            If pos2 < 0 Then
                Exit Function
            End If
            If pos1 < 0 And pos2 > 0 Then
                iDepth -= 1
                iPos = pos2
            ElseIf pos1 < pos2 Then
                iDepth += 1
                iPos = pos1
            Else
                iDepth -= 1
                iPos = pos2
            End If
            If iDepth = 0 Then
                iEn = iPos
                Exit While
            End If
            ' Stepping one past the token just handled keeps IndexOf from finding it again.
            iPos += 1
        End While
        Get_PairChar = True
    End Function

#End Region

#Region " [ ShellExec ] "

    Public Sub ShellExec(ByVal hWnd As Integer, ByVal FilePath As String, ByVal Parameters As String, ByVal WorkDir As String, ByVal WindowSize As System.Windows.Forms.FormWindowState)
        ' Each FormWindowState member is swapped for the one whose numeric value is the Win32 show
        ' code wanted: Normal becomes 1 (SW_SHOWNORMAL), Minimized 2 (SW_SHOWMINIMIZED) and
        ' Maximized 3 (SW_SHOWMAXIMIZED). Select Case tests the value once, so no value is
        ' remapped twice.
        Select Case WindowSize
            Case System.Windows.Forms.FormWindowState.Normal
                WindowSize = System.Windows.Forms.FormWindowState.Minimized
            Case System.Windows.Forms.FormWindowState.Minimized
                WindowSize = System.Windows.Forms.FormWindowState.Maximized
            Case System.Windows.Forms.FormWindowState.Maximized
                WindowSize = 3
        End Select

        Dim iRet As Integer
        Dim sError As String

        ' The "Open" verb runs an executable or opens a file with its associated program; errors
        ' are reported to the user here and are not returned to the caller.
        iRet = ShellExecute(hWnd, "Open", FilePath, Parameters, WorkDir, WindowSize)


        sError = ""
        ' Return values up to 32 are shown to the user as an error; 0 means the system ran out of
        ' memory or resources.
        If iRet <= 32 Then
            Select Case iRet
                Case 0
                    sError = "メモリ不足です。"
                Case ERROR_FILE_NOT_FOUND
                    sError = "ファイルが見つかりません。"
                Case ERROR_PATH_NOT_FOUND
                    sError = "ファイルのパスが見つかりません。"
                Case ERROR_BAD_FORMAT
                    sError = "Win32用EXEではないか EXE内にエラーがあります。"
                Case Else
                    ' Unknown codes are shown with the number at the front of the message.
                    sError = iRet & "その他のエラー"
            End Select
            MessageBox.Show(sError, "実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

#End Region

#Region " [ Ramdom Array ] "

    Public Function Get_RandomArray(ByVal Length As Integer) As Integer()

        ' Builds a random permutation of 0 to Length-1 by repeatedly drawing and removing a random
        ' element from a pool of the remaining numbers, e.g. Length 3 may give {2, 0, 1}; each
        ' number appears exactly once.
        Dim rand As New Random
        Dim iPool As New List(Of Integer)
        Dim iArray() As Integer
        Dim iDeal As Integer
        Dim iSet As Integer = 0
        Dim iRand As Integer

        For iDeal = 0 To Length - 1
            iPool.Add(iDeal)
        Next iDeal
        ' Length 0 gives an empty array, since ReDim with upper bound -1 creates zero elements.
        ReDim iArray(Length - 1)

        While iPool.Count > 0
            ' The upper bound of Next is exclusive, so every remaining pool index can be drawn.
            iRand = rand.Next(0, iPool.Count)
            iArray(iSet) = iPool(iRand)

            iPool.RemoveAt(iRand)
            iSet += 1
        End While

        Return iArray
    End Function

#End Region

#Region " [ Write_Xml_HashTableClass ] "

    ''<summary>DictionaryEntryをクラスとしてXmlに記録</summary>
    Public Sub Write_Xml_HashTableClass(ByVal sPath As String, _
                                        ByVal hList As Hashtable)

        If hList Is Nothing Then
            Exit Sub
        End If

        Dim de As DictionaryEntry
        Dim hClass As Object
        Dim proper() As PropertyInfo
        Dim xProP As PropertyInfo

        ' The file at sPath is created or overwritten, and the writer is closed in Finally even
        ' when writing throws.
        Dim xWriter As New Xml.XmlTextWriter(sPath, System.Text.Encoding.UTF8)
        With xWriter
            Try
                .WriteStartDocument()
                .WriteWhitespace(vbCrLf) '改行

                ' The output is a <Setting> root with one <HashTable Key="..."> element per entry.
                ' Each of those holds one child element per property of the value, named after the
                ' property and holding its text, and the indentation whitespace is written by
                ' hand.
                .WriteStartElement("Setting")    '開始タグ """<Setting>"""
                .WriteWhitespace(vbCrLf) '改行
                For Each de In hList
                    ' Entries with a Nothing key or a Nothing value are skipped entirely.
                    If Not de.Key Is Nothing And Not de.Value Is Nothing Then
                        hClass = de.Value
                        .WriteWhitespace(vbTab)  'TAB
                        .WriteStartElement("HashTable")
                        .WriteAttributeString("Key", de.Key.ToString)
                        .WriteWhitespace(vbCrLf) '改行

                        ' Properties come from each value's own runtime type, so entries of
                        ' different classes write different child elements.
                        proper = hClass.GetType.GetProperties( _
                       Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or _
                       Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
                        For Each xProP In proper
                            If Not xProP.IsSpecialName Then
                                .WriteWhitespace(vbTab) 'TAB
                                .WriteWhitespace(vbTab) 'TAB
                                ' IsNothingEx turns Nothing and DBNull into empty text; everything
                                ' else is written with ToString.
                                .WriteElementString(xProP.Name, IsNothingEx(xProP.GetValue(hClass, Nothing)))
                                .WriteWhitespace(vbCrLf) '改行
                            End If
                        Next
                        .WriteWhitespace(vbTab) 'TAB
                        .WriteEndElement() '終了タグ

                        .WriteWhitespace(vbCrLf) '改行
                    End If
                Next
                .WriteEndElement() '終了タグ
                .WriteWhitespace(vbCrLf) '改行
                .WriteEndDocument()
            Finally
                .Close()
            End Try
        End With

    End Sub

    ''<summary>Xmlの値でハッシュをつくる</summary>
    Public Sub Read_Xml_HashTableClass(ByVal sPath As String, _
                                       ByVal hList As Hashtable, _
                                       ByVal oClass As Object)

        Dim xReader As New Xml.XmlTextReader(sPath)
        Dim sKey As String
        Dim oval As Object
        Dim proper() As PropertyInfo
        Dim xProP As PropertyInfo
        Dim sTemp As String

        With xReader
            Try
                ' Setting XmlResolver to Nothing stops the reader from resolving external
                ' resources such as referenced DTDs.
                .XmlResolver = Nothing
                .Read()

                ' Nodes are scanned one at a time; only a <HashTable> start element with a
                ' non-empty Key attribute starts a new entry, and everything else is stepped over.
                While Not .EOF
                    sKey = ""
                    If .IsStartElement("HashTable") Then
                        sKey = .GetAttribute("Key")
                        .Read()
                    Else
                        .Read()
                    End If
                    If sKey <> "" Then

                        ' Property metadata comes from oClass's type, not from the file, so the
                        ' file must have been written from values of this same type for the
                        ' element names and order to match.
                        proper = oClass.GetType.GetProperties( _
                            Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or _
                            Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)

                        ' CreateInstance calls the type's parameterless constructor to make a
                        ' fresh object for each entry; oClass serves only as a template and is
                        ' never filled.
                        oval = oClass.GetType.InvokeMember(Nothing, _
                        Reflection.BindingFlags.CreateInstance, Nothing, _
                        Nothing, Nothing)

                        ' Properties are matched in reflection order: when the current element has
                        ' the expected name it is consumed, otherwise the reader advances one node
                        ' and the property keeps its constructor value. IsStartElement skips
                        ' whitespace first, so the hand-written indentation does not break the
                        ' matching.
                        For Each xProP In proper
                            If Not xProP.IsSpecialName Then
                                If .IsStartElement(xProP.Name) Then
                                    sTemp = .ReadElementString(xProP.Name)

                                    ' Only Int32, Int64, Boolean and String are restored; text for
                                    ' other types, such as Color, is read and discarded.
                                    ' Non-numeric text becomes 0, and anything other than
                                    ' true/false becomes False.
                                    Select Case xProP.PropertyType.Name
                                        Case "Int32", "Int64"
                                            xProP.SetValue(oval, IsNumberEx(sTemp, 0), Nothing)
                                        Case "Boolean"
                                            xProP.SetValue(oval, IsBooleanEx(sTemp, False), Nothing)
                                        Case "String"
                                            xProP.SetValue(oval, sTemp, Nothing)
                                    End Select
                                Else
                                    .Read()
                                End If
                            End If
                        Next
                        ' Hashtable.Add throws ArgumentException if the file repeats a Key already
                        ' in hList, including keys the caller put there beforehand.
                        hList.Add(sKey, oval)
                    End If
                End While
            Finally
                .Close()
            End Try
        End With
    End Sub

#End Region

#Region " [ Write_Xml_Serialize ] "

    ''<summary>Xmlに記録</summary>
    Public Sub Write_Xml_Serialize(ByVal sPath As String, _
                                   ByVal oClass As Object)

        ' The serializer is built for the object's runtime type, so Read_Xml_Serialize must be
        ' called with an object of the same type; FileMode.Create replaces any existing file.
        Dim serializer As New Xml.Serialization.XmlSerializer(oClass.GetType())
        Dim fs As New IO.FileStream(sPath, IO.FileMode.Create)

        Try
            serializer.Serialize(fs, oClass)
        Finally
            fs.Close()
        End Try

    End Sub

    ''<summary>Xmlから読み込み</summary>
    Public Sub Read_Xml_Serialize(ByVal sPath As String, _
                                  ByRef oClass As Object)

        ' oClass must already hold an instance, used only to supply the type, and the caller's
        ' reference is then replaced with the newly deserialized object; FileMode.Open throws if
        ' the file does not exist.
        Dim serializer As New Xml.Serialization.XmlSerializer(oClass.GetType())
        Dim fs As New IO.FileStream(sPath, IO.FileMode.Open)

        Try
            oClass = serializer.Deserialize(fs)
        Finally
            fs.Close()
        End Try
    End Sub

#End Region



End Module
