''' <summary>
''' A mail composition dialog built on FormDialog, so it inherits closing on Escape and the fixed
''' dialog setup. Each of the three text boxes handles Ctrl+A, with Alt and Shift released, by
''' selecting all of its own text. The mail button builds a link as "mailto:" plus the recipient
''' text as typed, then "?subject=" and "&amp;body=" with those two fields percent-encoded; for
''' example, the subject "a b" becomes "a%20b". The link is passed to Process.Start so the system's
''' mailto handler opens it, and the close button simply closes the dialog.
''' </summary>
Public Class FormMail
    Inherits FormDialog

    Public Sub New()
        MyBase.New()

        'この呼び出しは必要です。
        InitializeComponent()
    End Sub

    '****************************************************************************************************
    '* Private メソッド
    '****************************************************************************************************
    '本文用TextBox
    Private Sub txtBody_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBody.KeyDown
        If e.Control And Not e.Alt And Not e.Shift And e.KeyCode = Keys.A Then
            txtBody.SelectAll()
        End If
    End Sub

    '件名用TextBox
    Private Sub txtSubject_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSubject.KeyDown
        If e.Control And Not e.Alt And Not e.Shift And e.KeyCode = Keys.A Then
            txtSubject.SelectAll()
        End If
    End Sub
    '宛先用TextBox
    Private Sub txtTo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTo.KeyDown
        If e.Control And Not e.Alt And Not e.Shift And e.KeyCode = Keys.A Then
            txtTo.SelectAll()
        End If
    End Sub

    '閉じる
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    'メール起動ボタン
    Private Sub btnMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMail.Click
        ' The subject and body are percent-encoded, so line breaks become %0D%0A. An exception from
        ' building the link or starting the client is shown to the user.
        Try
            Dim mailStr As String = ""

            mailStr = ("mailto:" + txtTo.Text _
                    + "?subject=" + Uri.EscapeDataString(txtSubject.Text) _
                    + "&body=" + Uri.EscapeDataString(txtBody.Text))
            System.Diagnostics.Process.Start(mailStr)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
