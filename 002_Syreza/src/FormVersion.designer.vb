<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVersion
    Inherits Syreza.FormDialog

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLimit = New System.Windows.Forms.Label
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.lblExeName = New System.Windows.Forms.Label
        Me.lblLimitName = New System.Windows.Forms.Label
        Me.grpRegist = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSoftName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtRegistUser = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnURL = New System.Windows.Forms.Button
        Me.btnMail = New System.Windows.Forms.Button
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblMessage = New System.Windows.Forms.Label
        Me.btnRegist = New System.Windows.Forms.Button
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRegist.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLimit
        '
        Me.lblLimit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimit.Location = New System.Drawing.Point(149, 256)
        Me.lblLimit.Name = "lblLimit"
        Me.lblLimit.Size = New System.Drawing.Size(90, 16)
        Me.lblLimit.TabIndex = 6
        Me.lblLimit.Text = "9999/99/99"
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(12, 12)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(46, 46)
        Me.picIcon.TabIndex = 3
        Me.picIcon.TabStop = False
        '
        'lblExeName
        '
        Me.lblExeName.Location = New System.Drawing.Point(72, 16)
        Me.lblExeName.Name = "lblExeName"
        Me.lblExeName.Size = New System.Drawing.Size(224, 12)
        Me.lblExeName.TabIndex = 0
        Me.lblExeName.Text = "Label2"
        '
        'lblLimitName
        '
        Me.lblLimitName.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimitName.Location = New System.Drawing.Point(67, 256)
        Me.lblLimitName.Name = "lblLimitName"
        Me.lblLimitName.Size = New System.Drawing.Size(78, 16)
        Me.lblLimitName.TabIndex = 5
        Me.lblLimitName.Text = "利用期限："
        '
        'grpRegist
        '
        Me.grpRegist.Controls.Add(Me.Label2)
        Me.grpRegist.Controls.Add(Me.txtSoftName)
        Me.grpRegist.Controls.Add(Me.Label1)
        Me.grpRegist.Controls.Add(Me.txtPassword)
        Me.grpRegist.Controls.Add(Me.txtRegistUser)
        Me.grpRegist.Controls.Add(Me.Label4)
        Me.grpRegist.Location = New System.Drawing.Point(8, 124)
        Me.grpRegist.Name = "grpRegist"
        Me.grpRegist.Size = New System.Drawing.Size(292, 124)
        Me.grpRegist.TabIndex = 4
        Me.grpRegist.TabStop = False
        Me.grpRegist.Text = "ライセンス情報"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "ソフト名"
        '
        'txtSoftName
        '
        Me.txtSoftName.Location = New System.Drawing.Point(64, 16)
        Me.txtSoftName.Name = "txtSoftName"
        Me.txtSoftName.Size = New System.Drawing.Size(220, 19)
        Me.txtSoftName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "パスワード"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(64, 56)
        Me.txtPassword.Multiline = True
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(220, 64)
        Me.txtPassword.TabIndex = 5
        '
        'txtRegistUser
        '
        Me.txtRegistUser.Location = New System.Drawing.Point(64, 36)
        Me.txtRegistUser.Name = "txtRegistUser"
        Me.txtRegistUser.Size = New System.Drawing.Size(220, 19)
        Me.txtRegistUser.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 12)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "ユーザ名"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(224, 316)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 9
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnURL
        '
        Me.btnURL.Location = New System.Drawing.Point(40, 64)
        Me.btnURL.Name = "btnURL"
        Me.btnURL.Size = New System.Drawing.Size(228, 24)
        Me.btnURL.TabIndex = 2
        Me.btnURL.UseVisualStyleBackColor = True
        '
        'btnMail
        '
        Me.btnMail.Location = New System.Drawing.Point(40, 92)
        Me.btnMail.Name = "btnMail"
        Me.btnMail.Size = New System.Drawing.Size(228, 24)
        Me.btnMail.TabIndex = 3
        Me.btnMail.UseVisualStyleBackColor = True
        '
        'lblCopyright
        '
        Me.lblCopyright.Location = New System.Drawing.Point(72, 40)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(224, 12)
        Me.lblCopyright.TabIndex = 1
        Me.lblCopyright.Text = "Label2"
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.Location = New System.Drawing.Point(12, 280)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(288, 32)
        Me.lblMessage.TabIndex = 7
        Me.lblMessage.Text = "Label1"
        '
        'btnRegist
        '
        Me.btnRegist.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegist.Location = New System.Drawing.Point(8, 316)
        Me.btnRegist.Name = "btnRegist"
        Me.btnRegist.Size = New System.Drawing.Size(204, 23)
        Me.btnRegist.TabIndex = 8
        Me.btnRegist.Text = "送金について"
        Me.btnRegist.UseVisualStyleBackColor = True
        '
        'FormVersion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(307, 348)
        Me.Controls.Add(Me.lblLimitName)
        Me.Controls.Add(Me.lblLimit)
        Me.Controls.Add(Me.btnRegist)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.btnMail)
        Me.Controls.Add(Me.btnURL)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpRegist)
        Me.Controls.Add(Me.lblExeName)
        Me.Controls.Add(Me.picIcon)
        Me.Name = "FormVersion"
        Me.Text = "Form1"
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRegist.ResumeLayout(False)
        Me.grpRegist.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLimit As System.Windows.Forms.Label
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblExeName As System.Windows.Forms.Label
    Friend WithEvents lblLimitName As System.Windows.Forms.Label
    Friend WithEvents grpRegist As System.Windows.Forms.GroupBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtRegistUser As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnURL As System.Windows.Forms.Button
    Friend WithEvents btnMail As System.Windows.Forms.Button
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnRegist As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSoftName As System.Windows.Forms.TextBox
End Class
