Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' ExcelReadOnly as it starts: My.Application creates frmMain, whose Load runs Get_Syreza_Init; its
''' menu opens the version dialog; Err_Exception reports an exception.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' Key under the current user that start-up writes. The first test deletes it and expects
    ''' values V and DL afterwards.
    ''' </summary>
    Private Const C_RegistryKey As String = "Software\Microsoft\MSworks\ERO"

    '起動時と同じく My.Application にメイン画面を作らせて表示する
    Private Shared Function StartMainForm() As ExcelReadOnly.frmMain
        ' OnCreateMainForm and MainForm are non-public on WindowsFormsApplicationBase. Reflection
        ' makes My.Application build frmMain as at start-up, without Run.
        Dim app As New ExcelReadOnly.My.MyApplication
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(WindowsFormsApplicationBase).GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Dim frm As ExcelReadOnly.frmMain = CType(GetType(WindowsFormsApplicationBase).GetProperty("MainForm", flags).GetValue(app, Nothing), ExcelReadOnly.frmMain)
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindow()
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree(C_RegistryKey, False)
        Using frm As ExcelReadOnly.frmMain = StartMainForm()
            Assert.Equal("Excel読取起動", frm.Text)
            Assert.True(frm.Visible)        'Get_Syreza_Init が False なら閉じている
            ' After starting with the key deleted, start-up is expected to have written non-empty
            ' V and DL.
            Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(C_RegistryKey)
                Assert.NotEmpty(CStr(key.GetValue("V")))
                Assert.NotEmpty(CStr(key.GetValue("DL")))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MenuOpensTheVersionDialog()
        Using frm As ExcelReadOnly.frmMain = StartMainForm()
            Dim closed As Boolean = False
            ' The version dialog is modal, so its checks run in the WhileModal callback. It shows
            ' the app title, no registration group and the main window's icon, and OK closes it.
            WhileModal(Sub() frm.mnuVersion.PerformClick(),
                       Function(f) TypeOf f Is Syreza.FormVersion,
                       Sub(f)
                           Dim dlg As Syreza.FormVersion = CType(f, Syreza.FormVersion)
                           Assert.Equal("Excel読取起動 Version 2.0.0", dlg.lblExeName.Text)
                           Assert.False(dlg.grpRegist.Visible)
                           Assert.StartsWith("Copyright", dlg.lblCopyright.Text)
                           Assert.NotNull(dlg.picIcon.Image)   'メイン画面のアイコン
                           dlg.btnOk.PerformClick()
                           closed = Not dlg.Visible
                       End Sub)
            Assert.True(closed)
        End Using
    End Sub

    <Fact>
    Public Sub ExceptionIsLoggedAndShown()
        ' Err_Exception is expected to write ExcelReadOnly_Error.txt in the startup folder and
        ' show a 例外エラー dialog. The text starts with today's short date and holds the message
        ' indented by three spaces and the stack trace.
        Dim sFile As String = IO.Path.Combine(Application.StartupPath, "ExcelReadOnly_Error.txt")
        IO.File.Delete(sFile)
        Dim shown As String = Nothing
        Try
            Throw New InvalidOperationException("テストの例外")
        Catch ex As Exception
            WhileModal(Sub() ExcelReadOnly.mdlSyreza.Err_Exception(ex),
                       Function(f) f.Text = "例外エラー",
                       Sub(f) shown = f.Text)
        End Try
        Assert.Equal("例外エラー", shown)
        Dim text As String = IO.File.ReadAllText(sFile)
        Assert.StartsWith(Now.ToShortDateString, text)
        Assert.Contains("   テストの例外", text)
        Assert.Contains("ExceptionIsLoggedAndShown", text)     'スタックトレース
    End Sub

End Class
