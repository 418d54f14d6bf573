' A fixed-size dialog base form: the constructor sets a non-resizable border, hides the minimize
' and maximize buttons, icon and taskbar entry, and centers the form on its parent. With
' KeyPreview on, its KeyDown handler closes the form on a plain Escape and raises KeyDown_Enter on
' a plain Enter, which lets subclasses react to Enter without a default button.
Imports System.ComponentModel

Public Class FormDialog
    Inherits System.Windows.Forms.Form 'Form名

    Private _CloseBox As Boolean = True
    <Description("閉じるボタンを表示する。"), Category("CustomPropaty")> _
    Public Property CloseBox() As Boolean
        Get
            CloseBox = _CloseBox
        End Get
        Set(ByVal vNewValue As Boolean)
            _CloseBox = vNewValue
            mdlControl.FRM_CloseButton(Me, vNewValue)
        End Set
    End Property

    Public Event KeyDown_Enter(ByVal sender As Object, ByVal e As KeyEventArgs)

    Sub New()
        MyBase.New()

        'この呼び出しは必要です。
        InitializeComponent()

        '定形設定
        Me.MinimizeBox = False          '最小化ボタンを表示しない
        Me.MaximizeBox = False          '最大化ボタンを表示しない
        ' KeyPreview lets the form's KeyDown handler see keys pressed while a child control has
        ' focus, which the Escape and Enter checks below need.
        Me.KeyPreview = True
        Me.ShowIcon = False
        Me.ShowInTaskbar = False    'タスクバーに表示しない
        Me.StartPosition = FormStartPosition.CenterParent   '子ウィンドウの中心に表示
        Me.FormBorderStyle = FormBorderStyle.FixedDialog    'サイズ変更不可のボーダー
    End Sub

    Private Sub FormDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes only when CloseBox and ControlBox are both True and no modifier is held,
        ' so Shift+Escape or a dialog without a control box stays open.
        If _CloseBox And Me.ControlBox AndAlso _
                (Not e.Shift And Not e.Control And Not e.Alt And _
                e.KeyCode = Keys.Escape) Then
            Me.Close()
        End If

        If Not e.Shift And Not e.Control And Not e.Alt And _
                e.KeyCode = Keys.Enter Then
            ' The sender passed on is the form itself, and e is forwarded unchanged so handlers
            ' can mark the key handled.
            RaiseEvent KeyDown_Enter(sender, e)
        End If
    End Sub
End Class
