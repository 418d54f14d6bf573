Imports System.Text

''' <summary>
''' Module-level state for the license and trial check. INFO and PATH are filled by Get_Syreza_Init
''' and then read by the other routines here. frmVersion is created in Get_Syreza_Init, so
''' Set_VersionInfo and Show_FormVersion need that call to run first.
''' </summary>
Module mdlSyreza

    ''' <summary>
    ''' Length of the trial period in months, added to the first-run date in Check_Limit.
    ''' </summary>
    Public Const C_AddMonth As Integer = 1

    '上位互換なし
    Public Const C_PassNo As String = "0"
    ''' <summary>
    ''' Prefix for the second accepted password form. A password matching it is also stored under
    ''' C_RegistryRoot, not C_RegistryKey (see Set_GrobalInfo).
    ''' </summary>
    Public Const C_KanpaUser As String = "Syreza1"

    'レジストリ
    Private Const C_RegistryRoot As String = "HKEY_CURRENT_USER\Software\Microsoft\MSworks"
    ''' <summary>
    ''' Holds the String_CtoA-encoded trial values and any key that does not use the C_KanpaUser
    ''' form.
    ''' </summary>
    Private Const C_RegistryKey As String = "HKEY_CURRENT_USER\Software\Microsoft\MSworks\ERO"

    '登録時に使用する項目名
    Private Const C_V_Version As String = "V"
    Private Const C_V_Date As String = "D"
    Private Const C_V_Name As String = "N"
    Private Const C_V_Date_LAST As String = "DL"

    Private Const C_R_USER As String = "U"
    Private Const C_R_PASS As String = "P"
    Private Const C_R_SOFT As String = "S"

    ''' <summary>
    ''' Created once per Get_Syreza_Init call and reused for every dialog shown, so values pushed by
    ''' Set_VersionInfo persist between showings.
    ''' </summary>
    Private frmVersion As Syreza.FormVersion
    Public INFO As typeInfo
    Public PATH As TypePath

    'register manager
    Public Structure typeInfo
        ''' <summary>
        ''' Limit holds the trial end date as text, or the placeholder "----/--/--" when the trial
        ''' data is rejected.
        ''' </summary>
        Public User, Pass, Limit As String
        Public Soft As String
        Public Regist As Boolean
    End Structure

    'path group
    Public Structure TypePath
        Public Exe As String
        Public ini As String
        Public xml As String
        Public Temp As String
        Public Err As String
        Public Log As String
        Public Debug As String
    End Structure

    '　ソフトウェアの種類
    Public Enum SoftwareType
        Free = 0
        Kanpa = 1
        Share = 2
    End Enum




    '******************************************
    '* 　初期設定処理
    '******************************************
    Function Get_Syreza_Init(ByVal frmMain As Form) As Boolean
        ' The result stays False when the GoTo EXIT_SUB jump is taken, which skips the registry
        ' writes below.
        Get_Syreza_Init = False
        frmMain.Text = "Excel読取起動"
        'バージョン管理フォーム
        frmVersion = New Syreza.FormVersion
        frmVersion.ShowInTaskbar = True
        frmVersion.ShowIcon = True

        'グローバル情報を取得
        Get_GrobalFilePath()
        Get_GrobalInfo()
        'ユーザーとシリアルコードのチェック
        Check_UserPass()
        'バージョン情報画面を設定（リリース版）
        Set_VersionInfo(frmMain)

        Select Case SoftwareType.Free
            Case SoftwareType.Free
            Case SoftwareType.Kanpa
                If INFO.Regist = False Then
                    'バージョン情報画面を表示
                    Show_FormVersion(True)
                End If
            Case SoftwareType.Share
                '試用期限
                If INFO.Regist = False Then
                    Dim iRet As Integer
                    Dim sDate As String
                    ' The stored version is encoded, so it is decoded before it is compared with
                    ' "2.0.0". A missing value decodes to "", which counts as a different version.
                    sDate = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Version, ""))
                    iRet = Check_Limit()
                    'この段階では、すべて情報が存在し、期限切れと未来の日付ではない
                    If iRet = 0 Then
                        'バージョン情報を設定
                        Set_VersionInfo()
                        Dim bShow As Boolean = False
                        If Not My.Computer.FileSystem.FileExists(PATH.ini) Then
                            bShow = True
                        End If
                        If sDate <> "2.0.0" Then    'software版数が違う場合
                            bShow = True
                        End If
                        If bShow Then
                            'バージョン情報画面を表示します
                            Show_FormVersion(True)
                        End If

                    Else
                        Select Case iRet
                            Case 1
                                '期限切れ
                                My.Computer.Registry.SetValue(C_RegistryKey, C_V_Date_LAST, String_CtoA(Now.ToShortDateString))
                                MessageBox.Show("シェアウェアの試用期限が過ぎました。", "Excel読取起動", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Case 2
                                '未来日付を取得した場合
                                MessageBox.Show("最終起動日が未来日付に設定されています。", "Excel読取起動", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                INFO.Limit = "----/--/--"
                            Case 3
                                'ソフトウェアの情報不足の場合
                                MessageBox.Show("ソフトウェア情報に相違が発見されました。", "Excel読取起動", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                INFO.Limit = "----/--/--"
                            Case Else
                                MessageBox.Show("シェアウェアの試用期限が過ぎました。[Code=" & iRet.ToString & "]", "Excel読取起動", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End Select
                        'バージョン情報を設定
                        Set_VersionInfo()
                        '試用期間を表示
                        Show_FormVersion(True)
                        ' Registration can succeed inside the dialog. If it still has not, the
                        ' function exits with False, and neither the version nor the last start
                        ' date is written.
                        If INFO.Regist = False Then GoTo EXIT_SUB
                    End If
                End If
        End Select

        ' These two writes feed the next run. The version feeds the comparison above, and the last
        ' start date feeds the future-date check in Check_Limit.
        My.Computer.Registry.SetValue(C_RegistryKey, C_V_Version, String_CtoA("2.0.0"))
        My.Computer.Registry.SetValue(C_RegistryKey, C_V_Date_LAST, String_CtoA(Now.ToShortDateString))
        frmVersion.ShowInTaskbar = False
        frmVersion.ShowIcon = False
        Get_Syreza_Init = True
EXIT_SUB:
    End Function

    '***************************************************
    '* バージョン管理フォーム表示処理
    '***************************************************
    Sub Show_FormVersion(Optional ByVal bCenterScreen As Boolean = False)
        ' Captured before the dialog so that only a session that started unregistered processes
        ' what the user entered.
        Dim bRegist As Boolean = INFO.Regist
        Dim st As FormStartPosition
        With frmVersion
            st = .StartPosition
            If bCenterScreen Then
                .StartPosition = FormStartPosition.CenterScreen
            End If
            .ShowDialog()
            If bRegist = False Then
                ' Runs only when the dialog reports a nonzero SoftType after closing.
                ' Set_VersionInfo sets it to Free (0) before each showing.
                If .SoftType <> 0 Then
                    INFO.User = .User
                    INFO.Pass = .Pass
                    If .RegistSoft = "" Then
                        INFO.Soft = "ExcelReadOnly"
                    Else
                        INFO.Soft = .RegistSoft
                    End If
                    ' If both fields are blank, nothing is validated, and Set_GrobalInfo then
                    ' exits without writing.
                    If INFO.User = "" And INFO.Pass = "" Then
                    Else
                        Check_UserPass()
                        If INFO.Regist Then
                            Set_VersionInfo()
                        Else
                            INFO.User = ""
                            INFO.Pass = ""
                            MessageBox.Show("レジストキーが不正です。", "Excel読取起動", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                    ' The original start position is restored only in this branch, so otherwise
                    ' CenterScreen stays set for later showings.
                    .StartPosition = st
                    'レジストリを更新する
                    Set_GrobalInfo()
                End If
            End If
        End With
    End Sub

    '*******************************************************
    '* 　例外処理出力
    '*******************************************************
    Sub Err_Exception(ByVal ex As Exception)
        Dim sb As StringBuilder
        Dim write_file As String

        sb = New StringBuilder()
        write_file = PATH.Err
        ' PATH.Err is blank until Get_GrobalFilePath has run, so errors raised earlier still go to
        ' a file in the startup folder.
        If write_file = "" Then
            write_file = My.Computer.FileSystem.CombinePath(Application.StartupPath, "ExcelReadOnly_Error.txt")
        End If
        sb.AppendLine(Now.ToShortDateString)
        sb.AppendLine("   " & ex.Message)
        sb.AppendLine(ex.StackTrace)
        ' Appends with the system default encoding, so repeated errors build up in one file.
        My.Computer.FileSystem.WriteAllText(write_file, sb.ToString, True, System.Text.Encoding.Default)
        MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    'デバッグ用の処理
    Sub Output_Debug_Log(ByVal sMessage As String)
    End Sub

    ''' <summary>
    ''' Copies INFO onto the dialog. The icon is taken only when a form is passed, which happens on
    ''' the first call from Get_Syreza_Init.
    ''' </summary>
    Private Sub Set_VersionInfo(Optional ByVal frmMain As Form = Nothing)
        With frmVersion
            If frmMain IsNot Nothing Then
                .Icon = frmMain.Icon
            End If
            .Regist = INFO.Regist
            .User = INFO.User
            .Pass = INFO.Pass
            .RegistSoft = INFO.Soft
            .Limit = INFO.Limit
            .Title = "Excel読取起動"
            .Version = "2.0.0"
            .SoftType = SoftwareType.Free
        End With
    End Sub

    ''' <summary>
    ''' Every path is in the startup folder. The log name embeds today's date as yyyyMMdd, giving
    ''' one log file per day.
    ''' </summary>
    Private Sub Get_GrobalFilePath()
        Dim file_path As String
        file_path = Application.StartupPath
        Try
            With PATH
                .Err = My.Computer.FileSystem.CombinePath(file_path, "ExcelReadOnly_Error.txt")
                .Log = My.Computer.FileSystem.CombinePath(file_path, "ExcelReadOnly_" & Format(Now, "yyyyMMdd") & ".log")
                .ini = My.Computer.FileSystem.CombinePath(file_path, "ExcelReadOnly.ini")
                .xml = My.Computer.FileSystem.CombinePath(file_path, "ExcelReadOnlyXml.xml")
                .Temp = My.Computer.FileSystem.CombinePath(file_path, "ExcelReadOnly.tmp")
                .Debug = My.Computer.FileSystem.CombinePath(file_path, "ExcelReadOnly_Debug.txt")
                .Exe = Application.ExecutablePath
            End With
        Catch ex As Exception
        End Try


    End Sub

    '*******************************************************************************
    '* 　　処理内容  グローバル情報を取得する
    '*******************************************************************************
    Private Sub Get_GrobalInfo()
        'まずはレジストリから取得
        INFO.User = IsNothingEx2(My.Computer.Registry.GetValue(C_RegistryRoot, C_R_USER, ""), "")
        INFO.Pass = IsNothingEx2(My.Computer.Registry.GetValue(C_RegistryRoot, C_R_PASS, ""), "")
        INFO.Soft = IsNothingEx2(My.Computer.Registry.GetValue(C_RegistryRoot, C_R_SOFT, ""), "")
        ' Falls back to C_RegistryKey only when the root has neither a user nor a password,
        ' matching the two locations Set_GrobalInfo writes to.
        If INFO.User = "" And INFO.Pass = "" Then  'ユーザーもパスも存在しない場合、情報がないので取得する
            INFO.User = IsNothingEx2(My.Computer.Registry.GetValue(C_RegistryKey, C_R_USER, ""), "")
            INFO.Pass = IsNothingEx2(My.Computer.Registry.GetValue(C_RegistryKey, C_R_PASS, ""), "")
            INFO.Soft = IsNothingEx2(My.Computer.Registry.GetValue(C_RegistryKey, C_R_SOFT, ""), "")
        End If
        ' Whatever Soft value was read is replaced by the fixed name, and Limit is cleared until
        ' Check_Limit sets it.
        INFO.Soft = "ExcelReadOnly"
        INFO.Limit = ""
    End Sub

    Private Sub Set_GrobalInfo()
        If INFO.User = "" And INFO.Pass = "" Then Exit Sub
        Dim sReg As String

        sReg = ""
        ' The key's form decides the storage location, so Get_GrobalInfo finds C_KanpaUser keys at
        ' the root and other keys in the subkey.
        If String_CtoA(C_KanpaUser & INFO.User) = INFO.Pass Then
            sReg = C_RegistryRoot
        Else
            sReg = C_RegistryKey
        End If
        My.Computer.Registry.SetValue(sReg, C_R_USER, INFO.User)
        My.Computer.Registry.SetValue(sReg, C_R_PASS, INFO.Pass)
        My.Computer.Registry.SetValue(sReg, C_R_SOFT, INFO.Soft)
    End Sub

    '*******************************************************************************
    '* 　　処理内容  試用期限をチェック
    '*******************************************************************************
    Private Function Check_Limit() As Integer
        Dim bRet As Boolean = True
        Dim d_Last As Date
        Check_Limit = -1
        Dim dateA As Date
        Dim sDateA, sDateC As String
        Dim sName, sVer, sType As String
        sName = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Name, ""))
        sVer = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Version, ""))
        sType = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Date, ""))
        sDateA = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Date_LAST, ""))
        ' A first run is detected when both the name and the start date are absent. Only those two
        ' are written here; the version and last start date are written by Get_Syreza_Init on
        ' success.
        If sName = "" And sType = "" Then   '情報がない場合は初回起動
            sName = "ExcelReadOnly"
            sVer = "2.0.0"
            sType = Now.ToShortDateString
            sDateA = Now.ToShortDateString
            'レジストリに登録する
            My.Computer.Registry.SetValue(C_RegistryKey, C_V_Name, String_CtoA("ExcelReadOnly"))
            My.Computer.Registry.SetValue(C_RegistryKey, C_V_Date, String_CtoA(sType))
            INFO.User = ""
            INFO.Pass = ""
        End If
        '情報の内容チェック
        If sName <> "ExcelReadOnly" Then bRet = False
        ' The version must be numeric once the dots are removed, for example "2.0.0" becomes
        ' "200".
        If IsNumeric(Replace(sVer, ".", "")) = False Then bRet = False
        If IsDate(sType) Then
            ' The end date is the first-run date plus C_AddMonth months.
            d_Last = CDate(sType).AddMonths(C_AddMonth)
            INFO.Limit = d_Last.ToShortDateString
        Else
            bRet = False
        End If
        If IsDate(sDateA) Then
            dateA = CDate(sDateA)
        Else
            bRet = False
        End If
        If bRet = False Then
            Check_Limit = 3
        Else
            ' The future-date test comes first, so a clock set back returns 2 even for an expired
            ' trial. The test uses d_Last < today, so the limit day itself still returns 0.
            If dateA > Now.Date Then
                Check_Limit = 2 '未来日付の検出
            ElseIf d_Last < Now.Date Then
                Check_Limit = 1
            Else
                Check_Limit = 0
            End If
        End If
    End Function

    'Siriarコードの有効チェック
    Private Sub Check_UserPass()
        ' Works on copies, so the normalising below leaves INFO unchanged. Only INFO.Regist is
        ' set.
        Dim sUser As String = INFO.User
        Dim sPass As String = INFO.Pass
        Dim sSoft As String = INFO.Soft
        Dim sPass0 As String = C_PassNo

        INFO.Regist = False
        If sUser Is Nothing Then Exit Sub
        If sPass Is Nothing Then Exit Sub
        ' A user name without a dot is rejected before any comparison.
        If sUser.IndexOf(".") < 0 Then Exit Sub

        ' ".exe" is removed regardless of case, and CRLFs are removed from the user and password,
        ' before the password is compared with two encodings. Either match registers.
        sSoft = IsNothingEx2(Replace(sSoft, ".exe", "", , , CompareMethod.Text), "")
        sUser = IsNothingEx2(Replace(sUser, vbCrLf, ""), "")
        sPass = IsNothingEx2(Replace(sPass, vbCrLf, ""), "")
        If String_CtoA(sSoft & sPass0 & sUser) = sPass Then
            INFO.Regist = True
        End If
        If String_CtoA(C_KanpaUser & sUser) = sPass Then
            INFO.Regist = True
        End If
    End Sub

    ''' <summary>
    ''' Reverses String_CtoA. Each group is one digit giving a length, followed by that many digits
    ''' of a character code. For example, "265" reads length 2 and code 65, giving "A". Nothing
    ''' gives "". Any parse failure is caught, and the function returns "" instead of a partial
    ''' result.
    ''' </summary>
    Private Function String_AtoC(ByVal Expression) As String
        Dim i As Integer
        Dim l_flg As Integer
        Dim len_n As String = ""
        Dim v_n As String = ""
        Dim d_n As String = ""
        Dim i_n As Integer
        String_AtoC = ""
        If Expression Is Nothing Then Exit Function
        Dim serial As String
        Try
            serial = Expression.ToString
            i = 1
            'No  1   2   3   4   5   6   7   8   9
            'Cnt 1   2   3   4   5   6   7   8   9
            While Strings.Len(serial)
                ' A non-digit here makes CInt throw, which ends decoding through the Catch.
                l_flg = CInt(Strings.Mid(serial, 1, 1))
                serial = Strings.Mid(serial, 2)
                For i_n = i To l_flg
                    v_n = Strings.Mid(serial, i_n, 1)
                    len_n = len_n & v_n
                Next
                If IsNumeric(v_n) Then
                    d_n = d_n & Strings.Chr(CInt(len_n))
                    len_n = ""
                End If
                ' Skips past the digits just consumed, so the loop moves on to the next length
                ' prefix.
                serial = Strings.Mid(serial, l_flg + 1)
            End While
            String_AtoC = d_n
        Catch ex As Exception
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Encodes each character as the digit count of its Asc code followed by the code itself. For
    ''' example, "AB" gives "265" and "266", joined as "265266". Empty input gives "".
    ''' </summary>
    Private Function String_CtoA(ByVal Expression As String) As String
        Dim i As Integer
        Dim l As Integer
        Dim d_n As String = ""
        Dim chr1 As String
        Dim wk_n As String = ""
        Dim length As Integer
        Dim Expression_WK As String
        String_CtoA = "" ' ﾌｧﾝｸｼｮﾝ名で返り値を初期化
        Try
            Expression_WK = Expression

            length = Strings.Len(Expression_WK)
            If length = 0 Then Exit Function

            wk_n = ""
            For i = 1 To length
                ' Asc returns the ANSI code, so a double-byte character's code can need more
                ' digits, but the count stays a single digit.
                chr1 = Strings.Asc(Strings.Mid(Expression_WK, i, 1)).ToString
                l = Strings.Len(chr1)
                d_n = d_n & l & chr1
            Next i

            wk_n = d_n


        Catch

            Err.Clear()
        End Try

        String_CtoA = wk_n
    End Function

    '*******************************************************************************
    '* 　　処理内容  null対策（空白を渡す）
    '*******************************************************************************
    Private Function IsNothingEx2(ByVal Expression As Object, ByVal sDefault As String) As String
        IsNothingEx2 = sDefault
        If Expression Is Nothing Then Exit Function
        If Expression.ToString() = "" Then Exit Function
        IsNothingEx2 = Expression.ToString()
    End Function

End Module
