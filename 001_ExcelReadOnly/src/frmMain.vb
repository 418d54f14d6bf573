''' <summary>
''' Main window of Excel読取起動. Load runs the start-up checks in mdlSyreza and the menu opens the
''' version dialog; an exception in either handler goes to Err_Exception.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '初期設定（失敗した場合は終了）
            If Get_Syreza_Init(Me) = False Then
                Me.Close()
            End If
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    'バージョン情報
    Private Sub mnuVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersion.Click
        Try
            Show_FormVersion()
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

End Class
