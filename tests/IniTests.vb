Imports ExcelReadOnly.mdlSystem

''' <summary>
''' The ini rules of mdlSystem through the kernel32 stand-in, and FormEx's bounds in the exe's ini.
''' </summary>
Public Class IniTests

    ''' <summary>
    ''' Covers reading with no file yet, section and key names that ignore case, defaults for a
    ''' missing key or section, Integer and Boolean reading, deleting a key, and checking that a
    ''' stored path exists.
    ''' </summary>
    <Fact>
    Public Sub StringIntegerBooleanAndFilePath()
        Dim sPath As String = NewIni()
        Assert.Equal("なし", Get_ini_String("App", "Name", "なし", sPath))        'ファイルなし
        Set_ini_String("App", "Name", "値 A", sPath)
        Assert.Equal("値 A", Get_ini_String("app", "NAME", "", sPath))          '大文字小文字を区別しない
        Assert.Equal("d", Get_ini_String("App", "Other", "d", sPath))
        Assert.Equal("d", Get_ini_String("Other", "Name", "d", sPath))

        Set_ini_Integer("App", "Count", -1, sPath)
        Set_ini_Integer("App", "Size", 120, sPath)
        Assert.Equal(-1, Get_ini_Integer("App", "Count", 5, sPath))
        Assert.Equal(120, Get_ini_Integer("App", "Size", 5, sPath))
        Assert.Equal(5, Get_ini_Integer("App", "None", 5, sPath))

        Set_ini_Boolean("App", "Flag", True, sPath)
        Set_ini_String("App", "Bad", "yes", sPath)
        Assert.True(Get_ini_Boolean("App", "Flag", False, sPath))
        ' "yes" isn't a Boolean, so the default passed in, True, comes back.
        Assert.True(Get_ini_Boolean("App", "Bad", True, sPath))

        'Nothing の値はキーを削除する
        Set_ini_String("App", "Name", Nothing, sPath)
        Assert.Equal("d", Get_ini_String("App", "Name", "d", sPath))
        ' Deleting Name leaves the other keys of the section in place, so Size still reads 120.
        Assert.Equal(120, Get_ini_Integer("App", "Size", 5, sPath))

        '存在するファイルだけを返す
        Set_ini_String("App", "File", sPath, sPath)
        Set_ini_String("App", "Gone", sPath & ".gone", sPath)
        ' The stored path comes back only when that file exists; the .gone path has no file, so
        ' the default is returned.
        Assert.Equal(sPath, Get_ini_FilePath("App", "File", "def", sPath))
        Assert.Equal("def", Get_ini_FilePath("App", "Gone", "def", sPath))
    End Sub

    <Fact>
    Public Sub ArraysAndListsKeepTheLastIndex()
        Dim sPath As String = NewIni()
        Set_ini_StringArray("S", New String() {"a", "b", "c"}, sPath)
        Assert.Equal(2, Get_ini_Integer("S", "Count", 9, sPath))
        Assert.Equal(New String() {"a", "b", "c"}, Get_ini_StringArray("S", sPath))

        '短い配列で書き直すと古い要素は残らない
        Set_ini_StringArray("S", New String() {"x"}, sPath)
        ' After writing {"x"}, key 1 reads the empty default rather than the old "b".
        Assert.Equal("", Get_ini_String("S", "1", "", sPath))
        'Nothing はセクションを消す
        Set_ini_StringArray("S", Nothing, sPath)
        Assert.Null(Get_ini_StringArray("S", sPath))

        Set_ini_BooleanArray("B", New Boolean() {True, False}, sPath)
        Assert.Equal(New Boolean() {True, False}, Get_ini_BooleanArray("B", sPath))

        Set_ini_ListInteger("L", New List(Of Integer), sPath)
        Assert.Equal(-1, Get_ini_Integer("L", "Count", 9, sPath))
        Assert.Empty(Get_ini_ListInteger("L", sPath))
        Set_ini_ListString("LS", New List(Of String) From {"一", "二"}, sPath)
        Assert.Equal(New List(Of String) From {"一", "二"}, Get_ini_ListString("LS", sPath))

        '二次元配列の未設定の要素は空文字で保存する
        Dim a(1, 1) As String
        a(0, 0) = "左上"
        a(1, 1) = "右下"
        Syreza.mdlSystem.Set_ini_Array2("A", a, sPath)
        ' The 2x2 array comes back flattened in row-major order, (0,0), (0,1), (1,0), (1,1), with
        ' the unset middle cells as "". Syreza.mdlSystem and the imported mdlSystem must give the
        ' same result.
        Assert.Equal(New String() {"左上", "", "", "右下"}, Syreza.mdlSystem.Get_ini_Array2("A", sPath).Cast(Of String)())
        Set_ini_Array2("A", a, sPath)
        Assert.Equal(New String() {"左上", "", "", "右下"}, Get_ini_Array2("A", sPath).Cast(Of String)())
    End Sub

    <Fact>
    Public Sub HashtableAndColour()
        Dim sPath As String = NewIni()
        ' A Nothing value is saved and read back as "", so both keys remain and Count is 2.
        Dim h As New Hashtable From {{"k1", "v1"}, {"k2", Nothing}}
        Set_ini_Hashtable("H", h, sPath)
        Dim r As Hashtable = Get_ini_Hashtable("H", sPath)
        Assert.Equal(2, r.Count)
        Assert.Equal("v1", r("k1"))
        Assert.Equal("", r("k2"))

        ' The colour round-trips, compared through ToArgb. "255,x" can't be parsed, so Color.Blue
        ' comes back.
        Set_ini_Color("C", "Back", Color.FromArgb(255, 128, 0), sPath)
        Assert.Equal(Color.FromArgb(255, 128, 0).ToArgb(), Get_ini_Color("C", "Back", Color.Blue, sPath).ToArgb())
        Set_ini_String("C", "Bad", "255,x", sPath)
        Assert.Equal(Color.Blue, Get_ini_Color("C", "Bad", Color.Blue, sPath))
    End Sub

    ''' <summary>
    ''' Integer, Long, Boolean, String and Color are the property types that Set_OptionSetting and
    ''' Get_OptionSetting must convert.
    ''' </summary>
    Public Class Settings
        Public Property Width As Integer = 10
        Public Property Total As Long = 20
        Public Property Visible As Boolean = False
        Public Property Title As String = "t"
        Public Property Fore As Color = Color.Black
    End Class

    <Fact>
    Public Sub OptionSettingRoundTrip()
        Dim sPath As String = NewIni()
        Dim saved As New Settings With {.Width = 640, .Total = 12345, .Visible = True, .Title = "題名", .Fore = Color.FromArgb(1, 2, 3)}
        Set_OptionSetting(saved, sPath)
        ' loaded is typed Object, as Get_OptionSetting takes it, and the values are read back
        ' through that variable.
        Dim loaded As Object = New Settings
        Get_OptionSetting(loaded, sPath)
        With CType(loaded, Settings)
            Assert.Equal(640, .Width)
            Assert.Equal(12345L, .Total)
            Assert.True(.Visible)
            Assert.Equal("題名", .Title)
            Assert.Equal(Color.FromArgb(1, 2, 3).ToArgb(), .Fore.ToArgb())
        End With
    End Sub

    <Fact>
    Public Sub FormExKeepsItsBoundsInTheExeIni()
        ' FormEx keeps its bounds in the ini beside the executable, under section FormEx. The file
        ' is deleted first so that no saved bounds exist.
        Dim sIni As String = IO.Path.ChangeExtension(Application.ExecutablePath, ".ini")
        IO.File.Delete(sIni)
        Using frm As New Syreza.FormEx
            frm.StartPosition = FormStartPosition.Manual
            frm.Show()
            ' Bounds set after Show are written on Close, so Width reads 400.
            frm.Bounds = New Rectangle(40, 50, 400, 300)
            frm.Close()
        End Using
        Assert.Equal(400, Get_ini_Integer("FormEx", "Width", 0, sIni))

        Using frm As New Syreza.FormEx
            frm.StartPosition = FormStartPosition.Manual
            frm.Show()
            ' A second form takes its location and size back from the file.
            Assert.Equal(New Rectangle(40, 50, 400, 300), frm.Bounds)
            '最小化のまま閉じたときは保存しない
            frm.Width = 500
            frm.WindowState = FormWindowState.Minimized
            WaitFor(Function() frm.WindowState = FormWindowState.Minimized)
            ' Closing while minimized leaves the saved width at 400, not 500.
            frm.Close()
        End Using
        Assert.Equal(400, Get_ini_Integer("FormEx", "Width", 0, sIni))

        '固定の枠はサイズを戻さない
        Using frm As New Syreza.FormEx
            frm.StartPosition = FormStartPosition.Manual
            ' With a fixed border only the location (40,50) is restored; the size stays as
            ' designed.
            frm.FormBorderStyle = FormBorderStyle.FixedSingle
            Dim designed As Size = frm.Size
            frm.Show()
            Assert.Equal(New Point(40, 50), frm.Location)
            Assert.Equal(designed, frm.Size)
        End Using
    End Sub

End Class
