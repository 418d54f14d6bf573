''' <summary>
''' Syreza's forms as a caller uses them: FormDialog, FormEx's tray and keys, FormOption, FormVersion
''' and FormMail.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Enter raises KeyDown_Enter and leaves the dialog open; Escape closes it only while CloseBox
    ''' is True.
    ''' </summary>
    <Fact>
    Public Sub DialogEscapeClosesAndEnterIsPassedOn()
        Using dlg As New Syreza.FormDialog
            Dim entered As Integer = 0
            AddHandler dlg.KeyDown_Enter, Sub(s, e) entered += 1
            dlg.Show()
            Press(dlg, Keys.Enter)
            Assert.Equal(1, entered)
            Assert.True(dlg.Visible)
            dlg.CloseBox = False
            Press(dlg, Keys.Escape)
            Assert.True(dlg.Visible)
            dlg.CloseBox = True
            Press(dlg, Keys.Escape)
            Assert.False(dlg.Visible)
        End Using
    End Sub

    '呼び出し側と同じくトレイアイコンの種類を決めてから表示する
    Private Shared Function ShowTrayForm(ByVal mode As Syreza.FormEx.TaskIconType, ByVal bTaskbar As Boolean) As Syreza.FormEx
        ' The icon type is assigned after Show, in the same order callers use.
        Dim frm As New Syreza.FormEx With {.SaveLocation = False, .ShowInTaskbar = bTaskbar}
        frm.Show()
        frm.NotifyIcon = mode
        Return frm
    End Function

    'Mono は最小化から戻したときに Resize を起こさないので、Windows と同じく起こす
    Private Shared Sub Restored(ByVal frm As Form)
        ' Waits for the normal state, then calls the protected OnResize through reflection so that
        ' the form's resize handling runs as after a real restore.
        WaitFor(Function() frm.WindowState = FormWindowState.Normal)
        GetType(Control).GetMethod("OnResize", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub FormExTrayIconAndKeys()
        ' In Minimized mode the tray icon stays hidden until the form is minimized. Minimizing
        ' then shows it, drops the taskbar button and raises ChangeWindowState at least once.
        Using frm As Syreza.FormEx = ShowTrayForm(Syreza.FormEx.TaskIconType.Minimized, True)
            Dim changes As Integer = 0
            AddHandler frm.ChangeWindowState, Sub(s, e) changes += 1
            Assert.False(frm.TaskIcon.Visible)
            frm.WindowState = FormWindowState.Minimized
            WaitFor(Function() frm.TaskIcon.Visible)
            Assert.False(frm.ShowInTaskbar)
            Assert.True(frm.TaskIcon.Visible)
            Assert.True(changes > 0)

            ' Alt+F4 passes through while CloseBox is True, and is marked handled once CloseBox is
            ' False.
            Assert.False(Press(frm, Keys.F4 Or Keys.Alt).Handled)
            frm.CloseBox = False
            Assert.True(Press(frm, Keys.F4 Or Keys.Alt).Handled)
            ' BeginUpdate and EndUpdate are called as a pair; only that they run without error is
            ' checked.
            frm.BeginUpdate()
            frm.EndUpdate()
        End Using

        'Mono は ShowInTaskbar を変えるとウィンドウを作り直して最小化を解くので、元から False にしておく
        Using frm As Syreza.FormEx = ShowTrayForm(Syreza.FormEx.TaskIconType.Minimized, False)
            frm.WindowState = FormWindowState.Minimized
            WaitFor(Function() frm.TaskIcon.Visible AndAlso frm.WindowState = FormWindowState.Minimized)
            'アイコンの左クリックで元に戻す
            Dim click As Reflection.MethodInfo = GetType(NotifyIcon).GetMethod("OnMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            ' OnMouseClick is protected on NotifyIcon, so reflection raises the left click a user
            ' would make on the icon.
            click.Invoke(frm.TaskIcon, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
            Restored(frm)
            Assert.Equal(FormWindowState.Normal, frm.WindowState)
            ' After a restore in Minimized mode, the taskbar button comes back and the icon hides
            ' again.
            Assert.True(frm.ShowInTaskbar)
            Assert.False(frm.TaskIcon.Visible)
        End Using

        '格納時はアイコンを出したまま、タスクバーだけを切り替える
        Using frm As Syreza.FormEx = ShowTrayForm(Syreza.FormEx.TaskIconType.Stationed, True)
            ' The icon is visible right after NotifyIcon is assigned, before any state change.
            Assert.True(frm.TaskIcon.Visible)
            frm.WindowState = FormWindowState.Minimized
            WaitFor(Function() Not frm.ShowInTaskbar)
            Assert.False(frm.ShowInTaskbar)
            frm.WindowState = FormWindowState.Normal
            Restored(frm)
            Assert.True(frm.ShowInTaskbar)
            Assert.True(frm.TaskIcon.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' The property names match SampleOption's control names. Other has no control, so it must come
    ''' through the dialog unchanged.
    ''' </summary>
    Public Class SampleSetting
        Public Property txtCount As Integer = 3
        Public Property txtTotal As Long = 4
        Public Property txtName As String = "名前"
        Public Property chkFlag As Boolean = True
        Public Property rdbLarge As Boolean = False
        Public Property Other As String = "x"
    End Class

    '呼び出し側の環境設定画面
    Public Class SampleOption
        Inherits Syreza.FormOption
        ''' <summary>
        ''' Every control sits inside a group box, so name matching must reach nested controls.
        ''' clsSetting is assigned in the constructor, before Show.
        ''' </summary>
        Public ReadOnly txtCount As New TextBox With {.Name = "txtCount"}
        Public ReadOnly txtTotal As New TextBox With {.Name = "txtTotal"}
        Public ReadOnly txtName As New TextBox With {.Name = "txtName"}
        Public ReadOnly chkFlag As New CheckBox With {.Name = "chkFlag"}
        Public ReadOnly rdbLarge As New RadioButton With {.Name = "rdbLarge"}
        Sub New(ByVal setting As SampleSetting)
            Dim grp As New GroupBox With {.Name = "grp"}
            grp.Controls.AddRange(New Control() {txtCount, txtTotal, txtName, chkFlag, rdbLarge})
            Controls.Add(grp)
            clsSetting = setting
        End Sub
        ''' <summary>
        ''' btnOK and btnCancel are inherited from FormOption; these wrappers let the tests press
        ''' them.
        ''' </summary>
        Sub ClickOK()
            btnOK.PerformClick()
        End Sub
        Sub ClickCancel()
            btnCancel.PerformClick()
        End Sub
    End Class

    <Fact>
    Public Sub OptionShowsAndWritesBackTheSetting()
        Dim setting As New SampleSetting
        Using frm As New SampleOption(setting)
            frm.Show()
            ' Show fills each control from its property: the Integer 3 becomes the text "3", and
            ' the Boolean properties set Checked.
            Assert.Equal("3", frm.txtCount.Text)
            Assert.Equal("名前", frm.txtName.Text)
            Assert.True(frm.chkFlag.Checked)
            Assert.False(frm.rdbLarge.Checked)

            frm.txtCount.Text = "12"
            frm.txtTotal.Text = "40"
            frm.txtName.Text = "新"
            frm.chkFlag.Checked = False
            frm.rdbLarge.Checked = True
            ' OK hides the form, sets UpdateValues and writes each control back converted to the
            ' property's type: "12" becomes Integer 12 and "40" becomes Long 40.
            frm.ClickOK()
            Assert.False(frm.Visible)
            Assert.True(frm.UpdateValues)
        End Using
        Assert.Equal(12, setting.txtCount)
        Assert.Equal(40L, setting.txtTotal)
        Assert.Equal("新", setting.txtName)
        Assert.False(setting.chkFlag)
        Assert.True(setting.rdbLarge)
        Assert.Equal("x", setting.Other)

        'Enter も OK と同じ
        Using frm As New SampleOption(setting)
            frm.Show()
            frm.txtName.Text = "Enter"
            '数値でない文字は書き戻さず、ほかの値は保存する
            frm.txtCount.Text = ""
            ' Enter behaves like OK.
            Press(frm, Keys.Enter)
            Assert.False(frm.Visible)
        End Using
        Assert.Equal("Enter", setting.txtName)
        ' 12 is the value written by the first dialog; the empty text left it unchanged.
        Assert.Equal(12, setting.txtCount)
    End Sub

    <Fact>
    Public Sub OptionCancelWritesNothing()
        Dim setting As New SampleSetting
        Using frm As New SampleOption(setting)
            ' A FormClose_Save handler that sets Cancel stops OK: the form stays open,
            ' UpdateValues stays False and no property changes.
            AddHandler frm.FormClose_Save, Sub(s As Object, e As EventArgs, ByRef Cancel As Boolean) Cancel = True
            frm.Show()
            frm.txtName.Text = "変更"
            frm.ClickOK()
            Assert.True(frm.Visible)
            Assert.False(frm.UpdateValues)
            Assert.Equal("名前", setting.txtName)

            Dim cancelled As Boolean = False
            AddHandler frm.FormClose_Cancel, Sub(s, e) cancelled = True
            ' Cancel raises FormClose_Cancel and hides the form without writing, so setting still
            ' holds its original name afterwards.
            frm.ClickCancel()
            Assert.True(cancelled)
            Assert.False(frm.Visible)
            Assert.False(frm.UpdateValues)
        End Using
        Assert.Equal("名前", setting.txtName)
    End Sub

    ''' <summary>
    ''' Shows a version dialog with fixed values, and iType selects the layout. The next test
    ''' expects 1 to show the カンパウェア text, 2 the シェアウェア text, and 0 to show no registration group.
    ''' </summary>
    Private Shared Function ShowVersion(ByVal iType As Integer, ByVal bRegist As Boolean) As Syreza.FormVersion
        Dim frm As New Syreza.FormVersion
        With frm
            .Regist = bRegist
            .SoftType = iType
            .Title = "Tool"
            .Version = "1.2"
            .User = "user"
            .Pass = "pass"
            .RegistSoft = "Tool"
            .Limit = "2030/01/31"
            .Show()
        End With
        Return frm
    End Function

    <Fact>
    Public Sub VersionFreeKanpaAndShareLayouts()
        ' Type 1, unregistered: donation message, register button, no limit label and an editable
        ' user field.
        Using frm As Syreza.FormVersion = ShowVersion(1, False)
            Assert.Contains("カンパウェア", frm.lblMessage.Text)
            Assert.True(frm.btnRegist.Visible)
            Assert.False(frm.lblLimit.Visible)
            Assert.False(frm.txtRegistUser.ReadOnly)
        End Using
        ' Type 2, unregistered: adds the limit label with Limit's text, and makes the soft-name
        ' field read-only.
        Using frm As Syreza.FormVersion = ShowVersion(2, False)
            Assert.Contains("シェアウェア", frm.lblMessage.Text)
            Assert.Equal("2030/01/31", frm.lblLimit.Text)
            Assert.True(frm.lblLimit.Visible)
            Assert.True(frm.txtSoftName.ReadOnly)
            Assert.False(frm.txtRegistUser.ReadOnly)
        End Using
        For Each iType As Integer In New Integer() {1, 2}
            ' Once registered, both types hide the message and the button, lock user and password,
            ' show the registered text in the password box and set the form height to 320.
            Using frm As Syreza.FormVersion = ShowVersion(iType, True)
                Assert.False(frm.lblMessage.Visible)
                Assert.False(frm.btnRegist.Visible)
                Assert.True(frm.txtRegistUser.ReadOnly)
                Assert.True(frm.txtPassword.ReadOnly)
                Assert.Equal(vbCrLf & vbCrLf & "登録済み", frm.txtPassword.Text)
                Assert.Equal(320, frm.Height)
                '登録済みは OK で値を戻さない
                frm.btnOk.PerformClick()
                Assert.Equal("pass", frm.Pass)
            End Using
        Next
        ' Type 0 shows only the title and the version joined by " Version ", with no registration
        ' group or button.
        Using frm As Syreza.FormVersion = ShowVersion(0, False)
            Assert.Equal("Tool Version 1.2", frm.lblExeName.Text)
            Assert.False(frm.grpRegist.Visible)
            Assert.False(frm.btnRegist.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub VersionOkCopiesTheRegistrationBack()
        ' OK copies the fields back. Line breaks are removed from the password, so "12" CRLF "34"
        ' becomes "1234", and ".EXE" is dropped from the soft name.
        Using frm As Syreza.FormVersion = ShowVersion(1, False)
            frm.txtRegistUser.Text = "a.b"
            frm.txtPassword.Text = "12" & vbCrLf & "34"
            frm.txtSoftName.Text = "Tool.EXE"
            frm.btnOk.PerformClick()
            Assert.False(frm.Visible)
            Assert.Equal("a.b", frm.User)
            Assert.Equal("1234", frm.Pass)
            Assert.Equal("Tool", frm.RegistSoft)
        End Using
        Using frm As Syreza.FormVersion = ShowVersion(2, False)
            frm.txtRegistUser.Text = "enter"
            ' Enter acts as OK here too: the dialog closes and copies the user back.
            Press(frm, Keys.Enter)
            Assert.False(frm.Visible)
            Assert.Equal("enter", frm.User)
        End Using
    End Sub

    <Fact>
    Public Sub VersionLinksAndRemittanceMail()
        Dim sRecord As String = NewOpenRecord()
        Using frm As Syreza.FormVersion = ShowVersion(2, False)
            ' Each link button opens its own text. The mail button's target is that text prefixed
            ' with "mailto:", recorded after the URL entry.
            frm.btnURL.PerformClick()
            Assert.Equal(New String() {frm.btnURL.Text}, ReadOpenRecord(sRecord, 1))
            frm.btnMail.PerformClick()
            Assert.Equal(New String() {frm.btnURL.Text, "mailto:" & frm.btnMail.Text}, ReadOpenRecord(sRecord, 2))
            Assert.StartsWith("http://", frm.btnURL.Text)

            Dim sAddress As String = frm.btnMail.Text
            ' The register button of an unregistered shareware dialog opens FormMail modally. The
            ' callback checks its title, the recipient taken from btnMail, the subject and a body
            ' line with the soft name.
            WhileModal(Sub() frm.btnRegist.PerformClick(),
                       Function(f) TypeOf f Is Syreza.FormMail,
                       Sub(f)
                           Dim mail As Syreza.FormMail = CType(f, Syreza.FormMail)
                           Assert.Equal("送金について", mail.Text)
                           Assert.Equal(sAddress, mail.txtTo.Text)
                           Assert.Equal("シェアウェア送金", mail.txtSubject.Text)
                           Assert.Contains("ソフト名　　　　　 ： Tool" & Environment.NewLine, mail.txtBody.Text)
                       End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub MailHandsTheMailToTheMailClient()
        Dim sRecord As String = NewOpenRecord()
        ' The mail fields are filled before Show, and after Show all three are read-only.
        Using frm As New Syreza.FormMail
            frm.txtTo.Text = "to@example.com"
            frm.txtSubject.Text = "Q&A #2"
            frm.txtBody.Text = "a?b" & vbCrLf & "100%"
            frm.Show()
            Assert.True(frm.txtTo.ReadOnly AndAlso frm.txtSubject.ReadOnly AndAlso frm.txtBody.ReadOnly)
            frm.btnMail.PerformClick()
            ' The mailto URL percent-encodes the subject and body: & as %26, space %20, # %23, ?
            ' %3F, CRLF %0D%0A and % as %25. This keeps the reserved characters from splitting the
            ' query.
            Assert.Equal(New String() {"mailto:to@example.com?subject=Q%26A%20%232&body=a%3Fb%0D%0A100%25"}, ReadOpenRecord(sRecord, 1))

            frm.txtBody.Select(0, 0)
            ' Ctrl+A in the body selects all its text.
            Press(frm.txtBody, Keys.Control Or Keys.A)
            Assert.Equal(frm.txtBody.Text, frm.txtBody.SelectedText)

            ' Close hides the form.
            frm.btnClose.PerformClick()
            Assert.False(frm.Visible)
        End Using
    End Sub

End Class
