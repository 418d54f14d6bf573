''' <summary>
''' Syreza の使用例: 環境設定画面で設定を変更して表示し、シェアウェアのバージョン情報を開く。
''' </summary>
Module Program

    '環境設定クラス（プロパティ名はコントロール名と同じ）
    Public Class clsSample
        ''' <summary>
        ''' Each property name must match a control name on frmOption; the initial values are the
        ''' settings before the dialog runs.
        ''' </summary>
        Public Property txtName As String = "Syreza"
        Public Property chkAutoSave As Boolean = True
        Public Property rdbLarge As Boolean = False
    End Class

    ''' <summary>
    ''' The settings are printed only when UpdateValues is set after ShowDialog returns.
    ''' </summary>
    Sub Main()
        Dim setting As New clsSample
        Using frm As New frmOption
            frm.clsSetting = setting
            frm.ShowDialog()
            If frm.UpdateValues Then
                Console.WriteLine("txtName=" & setting.txtName)
                Console.WriteLine("chkAutoSave=" & setting.chkAutoSave)
                Console.WriteLine("rdbLarge=" & setting.rdbLarge)
            End If
        End Using

        'シェアウェア（未登録）のバージョン情報：送金についてでメール画面を開く
        Using frm As New Syreza.FormVersion
            ' Regist False with SoftType 2 gives the unregistered shareware layout. Limit is the
            ' date one month from now, in short date form.
            With frm
                .Regist = False
                .SoftType = 2
                .Title = "Example"
                .Version = "1.0.0"
                .Limit = Now.AddMonths(1).ToShortDateString
                .ShowDialog()
            End With
        End Using
    End Sub

End Module
