' A base form that restores its position and size from an ini file beside the executable on Load
' and writes them back on FormClosing when SaveLocation is True. It also drives the TaskIcon tray
' icon from the NotifyIcon mode, hiding the form from the taskbar while minimized.
' ChangeWindowState is raised from Resize only after Load has finished and only outside a user
' drag between ResizeBegin and ResizeEnd. BeginUpdate and EndUpdate wrap LockWindowUpdate to
' suspend redrawing of the form and must be called as a pair.
Imports System.ComponentModel

Public Class FormEx
    Inherits System.Windows.Forms.Form

#Region "API"
    '外部リソースの呼び出し
    '同一ウィンドウ描画更新
    Public Declare Function LockWindowUpdate Lib "user32.dll" (ByVal hWndLock As Integer) As Integer
    Public Declare Function UpdateWindow Lib "user32.dll" (ByVal hWnd As Integer) As Integer
#End Region

    '----------------------------------------------------------------------
    '   公開プロパティ（フォーム起動時にレジストリから読込）
    '----------------------------------------------------------------------
    Private _SaveLocation As Boolean = True
    <Description("前回終了時のウィンドウ情報で起動する。"), Category("CustomPropaty")> _
    Public Property SaveLocation() As Boolean
        Get
            SaveLocation = _SaveLocation
        End Get
        Set(ByVal vNewValue As Boolean)
            _SaveLocation = vNewValue
        End Set
    End Property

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

    Private _NotifyIcon As TaskIconType = TaskIconType.None
    <Description("タスクトレイアイコン"), Category("CustomPropaty")> _
    Public Property NotifyIcon() As TaskIconType
        Get
            NotifyIcon = _NotifyIcon
        End Get
        Set(ByVal vNewValue As TaskIconType)
            _NotifyIcon = vNewValue
            ' The icon and tooltip are copied from the form at the moment the mode is set.
            ' Minimized prepares the icon hidden, and Resize shows it while the form is minimized;
            ' Stationed shows it at once and keeps it shown. None leaves TaskIcon as it is.
            Select Case _NotifyIcon
                Case TaskIconType.None
                Case TaskIconType.Minimized
                    TaskIcon.Icon = Me.Icon
                    TaskIcon.Text = Me.Text
                    TaskIcon.Visible = False
                Case TaskIconType.Stationed
                    TaskIcon.Icon = Me.Icon
                    TaskIcon.Text = Me.Text
                    TaskIcon.Visible = True
            End Select
        End Set
    End Property

    Private _NotifyIconMenu As System.Windows.Forms.ContextMenuStrip
    <Description("タスクトレイアイコンのメニュー"), Category("CustomPropaty")> _
    Public Property NotifyIconMenu() As System.Windows.Forms.ContextMenuStrip
        Get
            NotifyIconMenu = _NotifyIconMenu
        End Get
        Set(ByVal vNewValue As System.Windows.Forms.ContextMenuStrip)
            _NotifyIconMenu = vNewValue
            ' Assigning Nothing keeps the previous menu on TaskIcon, although the getter then
            ' returns Nothing.
            If _NotifyIconMenu IsNot Nothing Then
                TaskIcon.ContextMenuStrip = _NotifyIconMenu
            End If
        End Set
    End Property


    '----------------------------------------------------------------------
    '   公開列挙・一覧
    '----------------------------------------------------------------------
    Public Enum TaskIconType
        None = 0
        '最小化時
        Minimized = 1
        '格納時
        Stationed = 2
    End Enum


    '----------------------------------------------------------------------
    '   イベント
    '----------------------------------------------------------------------
    '変数宣言Shadowsでイベント再定義してリーダーを外します
    Public Shadows Event ChangeWindowState(ByVal sender As Object, ByVal e As System.EventArgs)

    '----------------------------------------------------------------------
    '   非公開メンバー
    '----------------------------------------------------------------------
    Private bWindowResizeing As Boolean = False
    ''' <summary>
    ''' Stays False until the end of Load, so the resizes caused by restoring a saved size there
    ''' don't raise ChangeWindowState or touch the taskbar state.
    ''' </summary>
    Private bFormShown As Boolean = False

    '----------------------------------------------------------------------
    '   処理
    '----------------------------------------------------------------------
    Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The saved bounds are applied before bFormShown is set, so their Resize events are ignored by
    ''' FormEx_Resize.
    ''' </summary>
    Private Sub FormEx_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '保存したフォームサイズ読込
        If _SaveLocation Then
            FRM_Load_Location(Me)
        End If
        'フォームがアクティブになったことを記録
        bFormShown = True
    End Sub

    Private Sub FormEx_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'サイズ・位置を保存してよいか？
        If _SaveLocation Then
            FRM_Save_Location(Me)
        End If
    End Sub

    Private Sub FormEx_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeBegin
        ' A user drag of the border or title bar sets this flag until ResizeEnd, so the Resize
        ' events it produces raise nothing. Minimize, maximize and restore don't go through
        ' ResizeBegin, so they reach the handler below.
        bWindowResizeing = True
    End Sub

    Private Sub FormEx_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        bWindowResizeing = False
    End Sub
    Private Sub FormEx_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '前回の処理からResizingは終了しているか？起動時はTrue
        If Not bWindowResizeing AndAlso bFormShown Then
            RaiseEvent ChangeWindowState(Me, New System.EventArgs)
            '最小化状態であるか？
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                Select Case _NotifyIcon
                    Case TaskIconType.Minimized     '最小化時
                        Me.ShowInTaskbar = False
                        TaskIcon.Visible = True
                    Case TaskIconType.Stationed     '格納時
                        Me.ShowInTaskbar = False
                End Select
            Else
                Select Case _NotifyIcon
                    Case TaskIconType.Minimized     '最小化時
                        Me.ShowInTaskbar = True
                        TaskIcon.Visible = False
                    Case TaskIconType.Stationed     '格納時
                        Me.ShowInTaskbar = True
                End Select
            End If
        End If
    End Sub

    Private Sub FormEx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Without a close box, Alt+F4 is marked handled. The check sees keys from child controls
        ' only when KeyPreview is on.
        If Not _CloseBox AndAlso (e.KeyCode = Keys.F4 And e.Alt) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TaskIcon_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TaskIcon.MouseClick
        ' Restoring to Normal fires Resize, whose non-minimized branch puts the form back in the
        ' taskbar and hides a Minimized-mode icon.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub

    Public Sub BeginUpdate()
        ' The lock holds until EndUpdate passes 0, which releases it and lets the window repaint.
        LockWindowUpdate(Me.Handle.ToInt32())

    End Sub

    Public Sub EndUpdate()
        LockWindowUpdate(0)
    End Sub

    ''' <summary>
    ''' With no path given, the file is the executable path with every ".exe" replaced
    ''' case-insensitively by ".ini", e.g. C:\Tools\App.EXE becomes C:\Tools\App.ini. The form's
    ''' Name is the section, and the current value goes with each key.
    ''' </summary>
    Private Sub FRM_Load_Location(ByVal oForm As System.Windows.Forms.Form, Optional ByVal psPath As String = "")
        Dim sPath As String
        If psPath = "" Then
            sPath = System.Windows.Forms.Application.ExecutablePath
            sPath = Replace(sPath, ".exe", ".ini", , , CompareMethod.Text)
        Else
            sPath = psPath
        End If

        With oForm
            .Top = Get_ini_Integer(.Name, "Top", .Top, sPath)
            .Left = Get_ini_Integer(.Name, "Left", .Left, sPath)
            ' Height and Width are restored only for sizable borders, so a fixed-size form keeps
            ' its designed size even though FRM_Save_Location writes all four values.
            If oForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable Or oForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow Then
                .Height = Get_ini_Integer(.Name, "Height", .Height, sPath)
                .Width = Get_ini_Integer(.Name, "Width", .Width, sPath)
            End If

        End With

    End Sub

    Private Sub FRM_Save_Location(ByVal oForm As System.Windows.Forms.Form, Optional ByVal psPath As String = "")
        Dim sPath As String
        If psPath = "" Then
            sPath = System.Windows.Forms.Application.ExecutablePath
            sPath = Replace(sPath, ".exe", ".ini", , , CompareMethod.Text)
        Else
            sPath = psPath
        End If

        ' Bounds are written only in the Normal state, so closing while maximized or minimized
        ' leaves the previously stored values in place.
        If Not oForm.WindowState = FormWindowState.Normal Then Exit Sub

        With oForm


            Set_ini_Integer(.Name, "Top", .Top, sPath)
            Set_ini_Integer(.Name, "Left", .Left, sPath)
            Set_ini_Integer(.Name, "Height", .Height, sPath)
            Set_ini_Integer(.Name, "Width", .Width, sPath)

        End With

    End Sub
End Class
