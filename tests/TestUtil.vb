Imports System.Reflection

''' <summary>
''' Helpers of the tests: a fresh ini file, a key sent to a control, a modal dialog answered from a
''' timer, and the addresses that the xdg-open stand-in recorded.
''' </summary>
Module TestUtil

    Function NewIni() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
    End Function

    '押されたキーをコントロールの KeyDown として渡す
    Function Press(ByVal oControl As Control, ByVal keyData As Keys) As KeyEventArgs
        Dim e As New KeyEventArgs(keyData)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oControl, New Object() {e})
        Return e
    End Function

    ''' <summary>
    ''' Runs show, which opens a modal form, while a timer waits for the open form that match
    ''' accepts, hands it to inspect and then closes it if it is still open.
    ''' </summary>
    Sub WhileModal(ByVal show As Action, ByVal match As Func(Of Form, Boolean), ByVal inspect As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        Dim ticks As Integer = 0
        Dim caught As Exception = Nothing
        AddHandler timer.Tick,
            Sub()
                ticks += 1
                Dim dlg As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso (match(f) OrElse ticks > 50))
                If dlg Is Nothing Then Return
                timer.Stop()
                Try
                    If ticks > 50 Then Throw New Exception("no matching dialog: " & dlg.Text)
                    inspect(dlg)
                Catch ex As Exception
                    caught = ex
                End Try
                If dlg.Visible Then dlg.Close()
            End Sub
        timer.Start()
        show()
        timer.Dispose()
        If caught IsNot Nothing Then Throw New Exception(caught.Message, caught)
    End Sub

    'ウィンドウマネージャーなどの処理が終わるまでメッセージを処理して待つ
    Sub WaitFor(ByVal done As Func(Of Boolean))
        For i As Integer = 1 To 100
            Application.DoEvents()
            If done() Then Exit Sub
            Threading.Thread.Sleep(20)
        Next
    End Sub

    'xdg-open の代役が記録したアドレス（新しい記録ファイルを使う）
    Function NewOpenRecord() As String
        Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        Environment.SetEnvironmentVariable("XDG_OPEN_RECORD", sPath)
        Return sPath
    End Function

    Function ReadOpenRecord(ByVal sPath As String, ByVal count As Integer) As String()
        For i As Integer = 1 To 100
            If IO.File.Exists(sPath) AndAlso IO.File.ReadAllLines(sPath).Length >= count Then Exit For
            Threading.Thread.Sleep(50)
        Next
        If Not IO.File.Exists(sPath) Then Return New String() {}
        Return IO.File.ReadAllLines(sPath)
    End Function

End Module
