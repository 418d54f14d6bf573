' Edits a settings object through reflection: on load, each property of the object in clsSetting
' whose name matches a control on the form is copied into that control, and on confirm the control
' values are written back. The first three letters of the property name decide how the value
' moves: "txt" for text, "chk" for a check box, "rdb" for a radio button. OK and the Enter-key
' event both go through Form_PreSave, where FormClose_Save handlers can veto the save before any
' value is written and the form closes. Cancel raises FormClose_Cancel and closes without writing
' anything back.
Option Explicit On
Option Strict On

Imports System.Reflection
Imports System.Windows.Forms
Public Class FormOption

    ''' <summary>
    ''' Cancel is passed ByRef so a handler can set it to True; Form_PreSave then keeps the form
    ''' open and skips saving.
    ''' </summary>
    Public Delegate Sub FormClose_SaveEventHandler(ByVal sender As Object, ByVal e As EventArgs, ByRef Cancel As Boolean) '保存実行(キャンセル有)
    Public Event FormClose_Save As FormClose_SaveEventHandler
    Public Delegate Sub FormClose_CancelEventHandler(ByVal sender As Object, ByVal e As EventArgs) '保存キャンセル(キャンセル無し)
    Public Event FormClose_Cancel As FormClose_CancelEventHandler

#Region "クラス変数"
    ''' <summary>
    ''' The form subscribes to its own FormClose_Save with an empty body, so it never sets Cancel
    ''' itself.
    ''' </summary>
    Private Sub FormOption_FormClose_Save(sender As Object, ByVal e As System.EventArgs, ByRef Cancel As Boolean) Handles Me.FormClose_Save
    End Sub
    ''' <summary>
    ''' Becomes True only after a save that no handler cancelled; the cancel button leaves it
    ''' unchanged.
    ''' </summary>
    Private _UpdateValues As Boolean = False '値変更
    <System.ComponentModel.Category("CustomPropaty"), _
    System.ComponentModel.Description("値変更")> _
    Public ReadOnly Property UpdateValues As Boolean
        Get
            Return _UpdateValues
        End Get
    End Property
    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads it once to fill the controls; if
    ''' it is Nothing, controls keep their designer values and OK writes nothing.
    ''' </summary>
    Private _clsSetting As Object = Nothing '環境設定クラス
    <System.ComponentModel.Category("CustomPropaty"), _
     System.ComponentModel.Description("環境設定クラス")> _
    Public Property clsSetting As Object
        Get
            Return _clsSetting
        End Get
        Set(ByVal Value As Object)
            _clsSetting = Value
        End Set
    End Property
    Public CancelFlg As Boolean = False

#End Region
#Region "登録データ一覧-FORM"
    Private Sub FormOption_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Call Load_OptionDisp(_clsSetting)

    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Form_PreSave(sender, e)
    End Sub

    Private Sub FormOption_KeyDown_Enter(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown_Enter
        Form_PreSave(sender, e)
    End Sub
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' No veto is possible on this path; the settings object is not written and UpdateValues
        ' keeps its value.
        RaiseEvent FormClose_Cancel(sender, e)
        Me.Close()
    End Sub
#End Region
#Region "Sub"

    Private Sub Load_OptionDisp(ByVal oClass As Object)
        If oClass Is Nothing Then Exit Sub
        Dim oType As Type = oClass.GetType
        ' Static and non-public properties are included, so any such property whose name matches a
        ' control is shown as well.
        Dim props As PropertyInfo() = _
            oType.GetProperties( _
                BindingFlags.Public Or _
                BindingFlags.NonPublic Or _
                BindingFlags.Static Or _
                BindingFlags.Instance)
        For Each p As PropertyInfo In props
            If p.IsSpecialName = False Then
                Dim OBJCONTROL As Control()
                ' Searches nested containers too, and only the first match is used.
                OBJCONTROL = Me.Controls.Find(p.Name, True)
                If OBJCONTROL.Length > 0 Then
                    ' The prefix picks the conversion; properties with any other prefix are
                    ' skipped even when a control has the same name.
                    Dim ControlType As String = p.Name.Substring(0, 3)

                    Select Case ControlType
                        Case "txt"
                            OBJCONTROL(0).Text = CStr(p.GetValue(oClass, Nothing))
                        Case "chk"
                            ' The found control must be a CheckBox or the cast throws; the same
                            ' holds for RadioButton below.
                            CType(OBJCONTROL(0), CheckBox).Checked = CBool(p.GetValue(oClass, Nothing))
                        Case "rdb"
                            CType(OBJCONTROL(0), RadioButton).Checked = CBool(p.GetValue(oClass, Nothing))
                    End Select
                End If
            End If

        Next
    End Sub

    '環境設定を更新
    Private Sub Save_OptionDisp(ByVal oClass As Object)
        If oClass Is Nothing Then Exit Sub
        Dim oType As Type = oClass.GetType
        Dim props As PropertyInfo() = _
           oType.GetProperties( _
               BindingFlags.Public Or _
               BindingFlags.NonPublic Or _
               BindingFlags.Static Or _
               BindingFlags.Instance)
        ' Same property set and name matching as Load_OptionDisp, but copying from the controls
        ' into the object.
        For Each p As PropertyInfo In props
            If p.IsSpecialName = False Then
                Dim OBJCONTROL As Control()
                OBJCONTROL = Me.Controls.Find(p.Name, True)
                If OBJCONTROL.Length > 0 Then
                    Dim ControlType As String = p.Name.Substring(0, 3)
                    Select Case ControlType
                        Case "txt" '文字・数値
                            ' Under a "txt" control, only Int32, Int64 and String properties are
                            ' written back; other types, and numbers whose text is not numeric, are
                            ' left unchanged.
                            Dim vType As String = p.PropertyType.Name
                            Select Case vType
                                Case "Int32", "Int64"
                                    ' Fractional text is rounded, so "2.5" becomes 2.
                                    If IsNumeric(OBJCONTROL(0).Text) Then
                                        ' The text is read as Long and then converted to the
                                        ' property type, so "42" becomes 42L and then Int32 42; a
                                        ' value outside the Int32 range throws during conversion.
                                        p.SetValue(oClass, Convert.ChangeType(CLng(OBJCONTROL(0).Text), p.PropertyType), Nothing)
                                    End If
                                Case "String"
                                    p.SetValue(oClass, OBJCONTROL(0).Text, Nothing)
                            End Select
                        Case "chk" 'checkbox
                            ' The check state is stored as a Boolean, so the property must accept
                            ' a Boolean value.
                            p.SetValue(oClass, CType(OBJCONTROL(0), CheckBox).Checked, Nothing)
                        Case "rdb" 'radio
                            p.SetValue(oClass, CType(OBJCONTROL(0), RadioButton).Checked, Nothing)
                    End Select
                End If
            End If
        Next
    End Sub
    Private Function Form_PreSave(ByVal sender As Object, ByVal e As EventArgs) As Boolean
        Dim cancel As Boolean = False
        ' Handlers run before any value is written, so one that sets cancel to True leaves the
        ' settings object and UpdateValues untouched and the form open.
        RaiseEvent FormClose_Save(sender, e, cancel)
        If cancel = False Then
            '環境設定を更新
            Call Save_OptionDisp(_clsSetting)
            _UpdateValues = True
            Me.Close()
        End If
    End Function

#End Region
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Text = "環境設定"
    End Sub

End Class
