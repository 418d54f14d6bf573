<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption
    Inherits Syreza.FormOption

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtName = New System.Windows.Forms.TextBox
        Me.chkAutoSave = New System.Windows.Forms.CheckBox
        Me.rdbLarge = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(12, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(200, 19)
        '
        'chkAutoSave
        '
        Me.chkAutoSave.Location = New System.Drawing.Point(12, 44)
        Me.chkAutoSave.Name = "chkAutoSave"
        Me.chkAutoSave.Size = New System.Drawing.Size(200, 20)
        Me.chkAutoSave.Text = "自動保存"
        '
        'rdbLarge
        '
        Me.rdbLarge.Location = New System.Drawing.Point(12, 72)
        Me.rdbLarge.Name = "rdbLarge"
        Me.rdbLarge.Size = New System.Drawing.Size(200, 20)
        Me.rdbLarge.Text = "大きい文字"
        '
        'frmOption
        '
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.chkAutoSave)
        Me.Controls.Add(Me.rdbLarge)
        Me.Name = "frmOption"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents chkAutoSave As System.Windows.Forms.CheckBox
    Friend WithEvents rdbLarge As System.Windows.Forms.RadioButton

End Class
