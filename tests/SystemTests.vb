Imports ExcelReadOnly.mdlSystem

''' <summary>
''' mdlSystem: the checks and conversions, program launching and lookup, and the XML storage.
''' </summary>
Public Class SystemTests

    <Fact>
    Public Sub Checks()
        ' IsTime wants two digits, a colon and two digits, with hours up to 24: "24:59" passes,
        ' while "9:30", "25:00" and "12-30" fail.
        Assert.True(IsTime("09:30"))
        Assert.True(IsTime("24:59"))
        Assert.False(IsTime("9:30"))
        Assert.False(IsTime("25:00"))
        Assert.False(IsTime("12-30"))

        ' IsNumber accepts only ASCII digits, so a sign, a point, a space or full-width digits
        ' fail. IsNumberEx returns the parsed number, or the default 7 for "4x".
        Assert.True(IsNumber("0123"))
        Assert.False(IsNumber("-1"))
        Assert.False(IsNumber("1.5"))
        Assert.False(IsNumber(" "))
        Assert.False(IsNumber("１２"))
        Assert.Equal(42, IsNumberEx("42", 7))
        Assert.Equal(7, IsNumberEx("4x", 7))

        Assert.True(IsAlphabet("abZ"))
        Assert.False(IsAlphabet("ab1"))
        Assert.True(IsAlpha_Num("a_1"))
        Assert.Equal("d", IsAlpha_NumEx("a-1", "d"))

        ' IsColor takes &H with six hex digits in either case, or a decimal. "&HFF80" is too
        ' short, "GG" isn't hex, and the lowercase prefix "&h" fails.
        Assert.True(IsColor("&HFF80aa"))
        Assert.True(IsColor("16711680"))
        Assert.False(IsColor("&HFF80"))
        Assert.False(IsColor("&HGG0000"))
        Assert.False(IsColor("&hff8000"))
        Assert.Equal("d", IsColorEx(" ", "d"))

        ' IsSampleEx matches the comma list with case counting, so "b" gives the default "A".
        Assert.Equal("B", IsSampleEx("B", "A,B,C", "A"))
        Assert.Equal("A", IsSampleEx("b", "A,B,C", "A"))
        Assert.Equal("d", IsNothingEx(DBNull.Value, "d"))

        ' IsDate2 checks for a real calendar day, so a leap day passes only in a leap year. CDate2
        ' reads yyyyMMdd or the slashed form, and gives Date.MinValue for "2024".
        Assert.True(IsDate2("20240229"))
        Assert.False(IsDate2("20230229"))
        Assert.Equal(New Date(2024, 1, 31), CDate2("20240131"))
        Assert.Equal(New Date(2024, 1, 31), CDate2("2024/01/31"))
        Assert.Equal(Date.MinValue, CDate2("2024"))
    End Sub

    <Fact>
    Public Sub RegexMatchAcrossWidthAndCase()
        ' With both flags False, width and case are ignored, so ＡＢＣ１ matches abc1, and the first
        ' True stops ＡＢＣ matching abc. The second True makes ABC differ from abc. With both True,
        ' "(a.c)" matches only its literal text, so "a.c" no longer matches abc. With only the
        ' second True, | acts as alternation.
        Assert.True(IsMach_Regex("データＡＢＣ１", "abc1", False, False))
        Assert.False(IsMach_Regex("データＡＢＣ", "abc", True, False))
        Assert.False(IsMach_Regex("ABC", "abc", False, True))
        Assert.True(IsMach_Regex("x(a.c)", "(a.c)", True, True))
        Assert.False(IsMach_Regex("abc", "a.c", True, True))
        Assert.True(IsMach_Regex("猫", "犬|猫", False, True))
    End Sub

    <Fact>
    Public Sub StringsAndArrays()
        ' ASCII letters count one each and あ counts two, giving 4.
        Assert.Equal(4, LenB("abあ"))
        ' Array_ReMake drops empty and Nothing elements, and returns Nothing when none remain.
        Assert.Equal(New String() {"a", "b"}, Array_ReMake(New String() {"a", "", Nothing, "b"}))
        Assert.Null(Array_ReMake(New String() {""}))
        Assert.Null(Array_ReMake(New String() {"", ""}))

        Dim iSt, iEn As Integer
        ' Get_PairChar searches from the start index and honours nesting. From 0, the outer "(" at
        ' 1 closes at 7; from 8 the pair is at 9 and 11; an unclosed pair returns False.
        Assert.True(Get_PairChar(0, "a(b(c)d)e(f)", "(", ")", iSt, iEn))
        Assert.Equal(1, iSt)
        Assert.Equal(7, iEn)
        Assert.True(Get_PairChar(8, "a(b(c)d)e(f)", "(", ")", iSt, iEn))
        Assert.Equal(New Integer() {9, 11}, New Integer() {iSt, iEn})
        Assert.False(Get_PairChar(0, "a(b(c", "(", ")", iSt, iEn))

        ' The result is a permutation of 0 to 4, so sorting it gives 0 through 4.
        Dim rand As Integer() = Get_RandomArray(5)
        Array.Sort(rand)
        Assert.Equal(New Integer() {0, 1, 2, 3, 4}, rand)
        ' Get_ControlName takes the text before the underscore, and Get_ControlIndex the number
        ' after it, even with a further suffix.
        Assert.Equal("txt", Get_ControlName("txt_3"))
        Assert.Equal(3, Get_ControlIndex("txt_3_a"))
    End Sub

    <Fact>
    Public Sub LaunchAndLookup()
        Dim dirA As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim dirB As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim sScript As String = IO.Path.Combine(dirB, "tool.sh")
        IO.File.WriteAllText(sScript, "#!/bin/sh" & vbLf & "echo ""$1"" > out.txt" & vbLf)
        Process.Start("chmod", "+x " & sScript).WaitForExit()

        Dim sSavedPath As String = Environment.GetEnvironmentVariable("PATH")
        Try
            ' The script exists only in dirB. PATH is split on ";" here, and the match is folder,
            ' backslash and name, with "" when nothing is found; the Finally restores PATH.
            Environment.SetEnvironmentVariable("PATH", dirA & ";" & dirB)
            Assert.Equal(dirB & "\tool.sh", Get_ENV_PATH("tool.sh"))
            Assert.Equal("", Get_ENV_PATH("none.sh"))
        Finally
            Environment.SetEnvironmentVariable("PATH", sSavedPath)
        End Try
        Assert.Equal("xunit.console.exe", APP_ExeName())

        'パラメータと作業フォルダを渡して起動する
        ShellExec(0, "tool.sh", "hello", dirB, FormWindowState.Normal)
        Dim sOut As String = IO.Path.Combine(dirB, "out.txt")
        For i As Integer = 1 To 100
            If IO.File.Exists(sOut) AndAlso IO.File.ReadAllText(sOut) <> "" Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Assert.Equal("hello" & vbLf, IO.File.ReadAllText(sOut))

        Dim shown As Boolean = False
        ' A program that can't be found brings up the 実行エラー dialog.
        WhileModal(Sub() ShellExec(0, "none.sh", "", dirA, FormWindowState.Normal),
                   Function(f) f.Text = "実行エラー",
                   Sub(f) shown = True)
        Assert.True(shown)
    End Sub

    Public Class Item
        Public Property Count As Integer
        Public Property Enabled As Boolean
        Public Property Title As String
    End Class

    <Fact>
    Public Sub XmlRoundTrips()
        Dim sPath As String = IO.Path.ChangeExtension(NewIni(), ".xml")
        ' Item "b" keeps default values, and its Title comes back as "" rather than Nothing. An
        ' Item instance is passed along with the target table.
        Dim h As New Hashtable From {{"a", New Item With {.Count = 3, .Enabled = True, .Title = "題"}}, {"b", New Item}}
        Syreza.mdlSystem.Write_Xml_HashTableClass(sPath, h)
        Dim r As New Hashtable
        Syreza.mdlSystem.Read_Xml_HashTableClass(sPath, r, New Item)
        Assert.Equal(2, r.Count)
        With CType(r("a"), Item)
            Assert.Equal(3, .Count)
            Assert.True(.Enabled)
            Assert.Equal("題", .Title)
        End With
        Assert.Equal("", CType(r("b"), Item).Title)

        ' Write_Xml_Serialize and Read_Xml_Serialize round-trip a single object, and Read fills
        ' the Object variable passed in.
        Syreza.mdlSystem.Write_Xml_Serialize(sPath, New Item With {.Count = 9, .Title = "直列化"})
        Dim o As Object = New Item
        Syreza.mdlSystem.Read_Xml_Serialize(sPath, o)
        Assert.Equal(9, CType(o, Item).Count)
        Assert.Equal("直列化", CType(o, Item).Title)
    End Sub

End Class
