' Shows a version and registration dialog whose layout depends on whether the software is free,
' donation-based (Kanpa) or shareware, and on whether it is registered. The caller sets the
' properties before showing the form, and the Load handler copies them into labels and text boxes
' and hides or locks controls. The SoftType setter resizes the form as soon as it is assigned,
' reading _Regist at that moment, so Regist should be set first. Closing through OK or Enter
' writes the edited user, password and software name back into the properties, but only while the
' user field is editable. The Regist button opens a FormMail dialog pre-filled with a remittance
' request.
Option Explicit On
Option Strict On

Imports System.Text

Public Class FormVersion

    ''' <summary>
    ''' These values are compared against the Integer _SoftType, so any value outside 0 to 2 matches
    ''' no Case in the setter, Load or btnRegist_Click and leaves those steps with no type-specific
    ''' change.
    ''' </summary>
    Private Enum SoftwareType
        Free = 0
        Kanpa = 1
        Share = 2
    End Enum

    ''' <summary>
    ''' These constants become button captions, and the click handlers launch the caption text
    ''' itself, so changing the caption changes what is opened.
    ''' </summary>
    Private Const C_EMAIL As String = "author@freeware-studio.example"
    Private Const C_WEB As String = "http://www.freeware-studio.example/"
    Private Const C_Copyright As String = "Copyright (C) 2001-2007 Syreza"

    Private _Regist As Boolean                  'レジスト状態
    Private _Pass As String                     'パスワード
    Private _User As String                     'User
    Private _RegistSoft As String               'レジストソフト名
    Private _Limit As String                    '使用期限
    Private _Title As String                    'タイトル
    Private _Version As String                  'バージョン
    ''' <summary>
    ''' The default is Share, but assigning a field does not run the setter, so no height is applied
    ''' until SoftType is set or Load finds _Regist True.
    ''' </summary>
    Private _SoftType As Integer = SoftwareType.Share 'ソフトタイプ

    ''' <summary>
    ''' レジスト状態をセットします。
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("レジスト状態をセットします。")> _
    Public Property Regist() As Boolean
        Get
            Return _Regist
        End Get
        Set(ByVal Value As Boolean)
            _Regist = Value
        End Set
    End Property
    ''' <summary>
    ''' ユーザ名をセットします。
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("ユーザ名をセットします。")> _
    Public Property User() As String
        Get
            Return _User
        End Get
        Set(ByVal Value As String)
            _User = Value
        End Set
    End Property
    ''' <summary>
    ''' パスワードをセットします。
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("パスワードをセットします。")> _
    Public Property Pass() As String
        Get
            Return _Pass
        End Get
        Set(ByVal Value As String)
            _Pass = Value
        End Set
    End Property
    ''' <summary>
    ''' レジスト済みソフト名をセットします。
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("レジスト済みソフト名をセットします。")> _
    Public Property RegistSoft() As String
        Get
            Return _RegistSoft
        End Get
        Set(ByVal Value As String)
            _RegistSoft = Value
        End Set
    End Property
    ''' <summary>
    ''' 使用期限をセットします。
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("使用期限をセットします。")> _
    Public Property Limit() As String
        Get
            Return _Limit
        End Get
        Set(ByVal Value As String)
            _Limit = Value
        End Set
    End Property
    ''' <summary>
    ''' EXEタイトルをセットします。
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("EXEタイトルをセットします。")> _
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property
    ''' <summary>
    ''' バージョンをセットします。
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("バージョンをセットします。")> _
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal Value As String)
            _Version = Value
        End Set
    End Property
    ''' <summary>
    ''' フリーかシェアウェアかを判断します。
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("フリーかシェアウェアかを判断します。")> _
    Public Property SoftType() As Integer
        Get
            Return _SoftType
        End Get
        Set(ByVal Value As Integer)
            _SoftType = Value
            ' Heights: Free is 189, any registered Kanpa or Share is 320, unregistered Kanpa is
            ' 360 and unregistered Share is 380. For example, setting SoftType = 2 while Regist is
            ' False gives 380, and a later Regist = True alone does not resize the form.
            Select Case _SoftType
                Case SoftwareType.Free
                    'フリー
                    Me.Height = 189
                Case SoftwareType.Kanpa
                    '登録済み
                    If _Regist = True Then
                        Me.Height = 320
                    Else
                        Me.Height = 360
                    End If
                Case SoftwareType.Share
                    '登録済み
                    If _Regist = True Then
                        Me.Height = 320
                    Else
                        Me.Height = 380
                    End If
            End Select
        End Set
    End Property

    Private Sub FormVersion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' If any step throws, the rest of the setup is skipped with no message, so later controls
        ' keep their designer state.
        Try
            ' Inside this block, dotted names such as .Title and .Version resolve to this form's
            ' own properties, and .Text is the window caption.
            With Me
                .Text = "バージョン情報"
                Me.lblLimitName.Text = "試用期限"
                ' Because VB string concatenation treats Nothing as empty, unset Title and Version
                ' give the text " Version " instead of throwing.
                Me.lblExeName.Text = .Title & " Version " & .Version
                Me.lblLimit.Text = .Limit
                Me.lblLimit.ForeColor = Color.Red
                Me.txtRegistUser.Text = .User
                Me.txtPassword.Text = .Pass
                Me.picIcon.Image = .Icon.ToBitmap
                btnURL.Text = C_WEB
                btnMail.Text = C_EMAIL
                lblCopyright.Text = C_Copyright
                'メッセージラベル初期化
                lblMessage.TextAlign = ContentAlignment.TopCenter

                'ソフト名
                txtSoftName.Text = .RegistSoft

                ' Each branch must reach the same final state whether or not the SoftType setter
                ' ran, so the registered branches set the height of 320 again here.
                Select Case _SoftType
                    ' Free software has no registration, so the group, the limit labels and the
                    ' remittance button are hidden, and focus moves to OK.
                    Case SoftwareType.Free
                        'ソフト名
                        txtSoftName.Enabled = False
                        grpRegist.Enabled = False
                        grpRegist.Visible = False
                        lblMessage.Visible = False
                        '利用期限
                        lblLimitName.Visible = False
                        lblLimit.Visible = False
                        '送金ボタン
                        btnRegist.Visible = False
                        '確認ボタンフォーカス設定
                        btnOk.Select()

                    Case SoftwareType.Kanpa
                        'ソフト名
                        txtSoftName.Enabled = True
                        '利用期限
                        lblLimitName.Visible = False
                        lblLimit.Visible = False
                        '警告
                        lblMessage.ForeColor = Color.Blue
                        lblMessage.Text = "このソフトはカンパウェアです。" & vbCrLf & "随時、送金を受け付けています。"
                        ' In the registered case, txtRegistUser.ReadOnly becomes True, and that is
                        ' the flag Form_Close_OK checks before copying values back.
                        If _Regist = True Then
                            Me.Height = 320
                            '警告
                            lblMessage.Visible = False
                            '利用期限
                            lblLimitName.Visible = False
                            '送金ボタン
                            btnRegist.Visible = False
                            '参照のみ変更
                            txtSoftName.ReadOnly = True
                            txtSoftName.TextAlign = HorizontalAlignment.Center
                            '利用者
                            txtRegistUser.ReadOnly = True
                            txtRegistUser.TextAlign = HorizontalAlignment.Center
                            txtPassword.ReadOnly = True
                            ' The password box shows a status text padded with two line breaks
                            ' instead of the key. Since the box is read-only, the Pass property
                            ' keeps its value on close.
                            txtPassword.Text = vbCrLf & vbCrLf & "登録済み"
                            txtPassword.TextAlign = HorizontalAlignment.Center

                            '確認ボタンフォーカス設定
                            btnOk.Select()
                        Else
                            '送金ボタンフォーカス設定
                            btnRegist.Select()
                        End If
                    ' Unlike Kanpa, the shareware software name is always read-only, registered or
                    ' not.
                    Case SoftwareType.Share
                        'ソフト名
                        txtSoftName.ReadOnly = True
                        txtSoftName.TextAlign = HorizontalAlignment.Center
                        '警告
                        lblMessage.ForeColor = Color.Blue
                        lblMessage.Text = "このソフトはシェアウェアです。" & vbCrLf & "試用期限以降も継続してご利用の場合は送金してください。"
                        'レジスト済み
                        If _Regist = True Then
                            Me.Height = 320
                            '警告
                            lblMessage.Visible = False
                            '利用期限
                            lblLimit.Visible = False
                            lblLimitName.Visible = False
                            '送金ボタン
                            btnRegist.Visible = False
                            '利用者
                            txtRegistUser.ReadOnly = True
                            txtRegistUser.TextAlign = HorizontalAlignment.Center
                            txtPassword.ReadOnly = True
                            txtPassword.Text = vbCrLf & vbCrLf & "登録済み"
                            txtPassword.TextAlign = HorizontalAlignment.Center

                            '確認ボタンフォーカス設定
                            btnOk.Select()
                        Else
                            '送金ボタンフォーカス設定
                            btnRegist.Select()
                        End If
                End Select
            End With
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Enter takes the same close path as OK, so values are written back the same way.
    ''' </summary>
    Private Sub FormVersion_KeyDown_Enter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown_Enter

        Try
            Form_Close_OK()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clicking OK saves any edited registration fields and then closes the form.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Try

            Form_Close_OK()

        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnURL.Click

        Try
            ' Process.Start hands the URL to the shell's default handler. A failure, such as no
            ' handler being registered, is shown in a message box.
            Call System.Diagnostics.Process.Start(btnURL.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMail.Click

        Dim Mailto As String = ""

        Try
            ' Adding the mailto: scheme makes the shell open the default mail client with this
            ' address as recipient.
            Mailto = "mailto:" & btnMail.Text
            Call System.Diagnostics.Process.Start(Mailto)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnRegist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegist.Click

        Dim flm As FormMail
        ' This local Title hides the form's Title property in this method, so the mail body below
        ' reads the _Title field to get the software name.
        Dim Title As String
        Dim Body As System.Text.StringBuilder

        Try
            'Titleセット
            Title = ""
            ' The label text is chosen from the type, and an out-of-range type leaves it empty in
            ' both the message and the subject.
            Select Case _SoftType
                Case SoftwareType.Free
                    Title = "フリーウェア"
                Case SoftwareType.Kanpa
                    Title = "カンパウェア"
                Case SoftwareType.Share
                    Title = "シェアウェア"
            End Select

            flm = New FormMail()
            With flm
                .Text = "送金について"
                .lblMessage.Text = "送金方法についてはメールにてお知らせしますので、" & vbCrLf & _
                                   "以下のアドレスにメールをお送りください。" & vbCrLf & vbCrLf & _
                                   "送金確認後、レジストキーをお送りさせていただきます。" & vbCrLf & _
                                   "今後の開発・サポートを継続していく為にも、" & vbCrLf & _
                                   Title & "に対するご理解をお願いします。"
                .txtTo.Text = C_EMAIL
                .txtSubject.Text = Title & "送金"
                ' The body is a three-line template with the name and comment lines left blank for
                ' the sender to fill in.
                Body = New System.Text.StringBuilder
                Body.AppendLine("お名前・ハンドル名 ： ")
                Body.AppendLine("ソフト名　　　　　 ： " & _Title)
                Body.AppendLine("感想・要望　　　　 ： ")
                .txtBody.Text = Body.ToString
                '起動
                .ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here once the modal call returns.
                .Dispose()
            End With

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Form_Close_OK()
        ' The copy-back happens only for editable fields. For registered software, Load set them
        ' read-only and replaced the password text, which must not overwrite the stored values.
        If txtRegistUser.ReadOnly = False Then
            ' Line breaks are removed before the value goes through IsNothingEx.
            User = IsNothingEx(Replace(txtRegistUser.Text, vbCrLf, ""), "")
            Pass = IsNothingEx(Replace(txtPassword.Text, vbCrLf, ""), "")
            ' Every ".exe" is removed ignoring case, so "Tool.EXE" becomes "Tool".
            RegistSoft = IsNothingEx(Replace(txtSoftName.Text, ".exe", "", , , vbTextCompare), "")
        End If
        Close()
    End Sub

End Class
