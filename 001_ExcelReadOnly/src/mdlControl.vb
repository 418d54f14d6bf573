' Helpers for Windows Forms that walk a container's whole control tree and build on that walk:
' lists of controls filtered by type, centering one form over another, greying the Close command
' through user32, reading the checked RadioButton, deleting selected grid rows, and collecting or
' rebuilding TreeView leaf paths. The settings region pairs writers with readers.
' Set_Application_Setting and Get_Application_Setting use the container's Name as the section and
' each control's Name as the key, and the Set_ini_X/Get_ini_X pairs must agree on section, key and
' the "Count holds the last index" convention. TV_GetLastNodePath and GetLastNodes share the
' module-level aNode list.
Imports System.Text

Module mdlControl
#Region "外掛 Function"
    ''' <summary>
    ''' With bRevert nonzero, Win32 GetSystemMenu restores the default window menu. With zero, it
    ''' returns a handle to a menu copy that EnableMenuItem can change.
    ''' </summary>
    Public Declare Function GetSystemMenu Lib "user32" ( _
          ByVal hWnd As Integer, ByVal bRevert As Integer) As Integer 'true will reset the system menu
    Public Declare Function EnableMenuItem Lib "user32" ( _
         ByVal hMenu As Integer, ByVal wIDEnableItem As Integer, ByVal wEnable As Integer) As Integer
    Public Declare Function DrawMenuBar Lib "user32" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' MF_BYCOMMAND is zero, so passing only MF_GRAYED already means wIDEnableItem is a command ID
    ''' (SC_CLOSE) rather than a menu position.
    ''' </summary>
    Private Const MF_BYCOMMAND = &H0
    Private Const MF_GRAYED = &H1
    Private Const SC_CLOSE = &HF060
#End Region
#Region "Public Function"
    ''' <summary>
    ''' 遞迴取得傳入容器List的所有控制項清單陣列，(包括內含群組的內容)
    ''' </summary>
    Public Function Get_All_Controls(ByVal oControls As Control) As Control()
        ' Depth-first pre-order: each child is added before its own descendants, and the container
        ' passed in is never included. Example: a form holding Panel1(TextBox1) and Button1 gives
        ' Panel1, TextBox1, Button1. A control with no children returns an empty array, which ends
        ' the recursion.
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In oControls.Controls
            aControls.Add(oControl)                                     '正常加入(不論是群組或控制項)
            aControls.AddRange(Get_All_Controls(oControl))              '遞迴取得該群組內含的Control，並加入Array
        Next
        ' Passing GetType(Control) makes ToArray return a typed Control() instead of Object(), so
        ' callers can iterate it as controls.
        Return aControls.ToArray(GetType(Control))
    End Function
    ''' <summary>
    ''' Insert(0) reverses traversal order, so the result runs from the last TextBox found to the
    ''' first. Callers must check for Nothing, because no match returns Nothing, not an empty array.
    ''' The same pattern repeats in the filters below.
    ''' </summary>
    Public Function Get_Controls_TextBox(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is TextBox Then
                aControls.Insert(0, oControl)
            End If
        Next
        If aControls.Count = 0 Then Return Nothing
        Return aControls.ToArray(GetType(Control))
    End Function
    Public Function Get_Controls_MaskedTextBox(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is MaskedTextBox Then
                aControls.Insert(0, oControl)
            End If
        Next
        If aControls.Count = 0 Then Return Nothing
        Return aControls.ToArray(GetType(Control))
    End Function
    Public Function Get_Controls_Label(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is Label Then
                aControls.Insert(0, oControl)
            End If
        Next
        If aControls.Count = 0 Then Return Nothing
        Return aControls.ToArray(GetType(Control))
    End Function
    Public Function Get_Controls_Button(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is Button Then
                aControls.Insert(0, oControl)
            End If
        Next
        If aControls.Count = 0 Then Return Nothing
        Return aControls.ToArray(GetType(Control))
    End Function
    Public Function Get_Controls_PictureBox(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is PictureBox Then
                aControls.Insert(0, oControl)
            End If
        Next
        If aControls.Count = 0 Then Return Nothing
        Return aControls.ToArray(GetType(Control))
    End Function
    ''' <summary>
    ''' TypeOf Panel also matches types derived from Panel, such as TabPage, SplitterPanel,
    ''' FlowLayoutPanel and TableLayoutPanel.
    ''' </summary>
    Public Function Get_Controls_Panel(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is Panel Then
                aControls.Insert(0, oControl)
            End If
        Next
        If aControls.Count = 0 Then Return Nothing
        Return aControls.ToArray(GetType(Control))
    End Function
    Public Function Get_Controls_CheckBox(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is CheckBox Then
                aControls.Insert(0, oControl)
            End If
        Next
        If aControls.Count = 0 Then Return Nothing
        Return aControls.ToArray(GetType(Control))
    End Function

    Public Function Get_Controls_RadioButton(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is RadioButton Then
                aControls.Insert(0, oControl)
            End If
        Next
        If aControls.Count = 0 Then Return Nothing
        Return aControls.ToArray(GetType(Control))
    End Function
    ''' <summary>
    ''' 子視窗居中於父視窗 的座標改變！Form2對齊在Form1的中央
    ''' </summary>
    Public Sub FRM_Parent_Form_Center(ByVal Form1 As Form, ByVal Form2 As Form)
        Dim _Form1_Center As New Point
        ' Integer divided by "/" yields a Double, which is rounded on assignment to the Integer X
        ' and Y. Example: Form1 at (100,50) sized 400x300 has centre (300,200). A 200x100 Form2
        ' then moves to (200,150). Both Locations are used as-is, so the two forms must share a
        ' coordinate space.
        _Form1_Center.X = Form1.Location.X + ((Form1.Size.Width) / 2)
        _Form1_Center.Y = Form1.Location.Y + ((Form1.Size.Height) / 2)

        Dim _New_Form2_Location As New Point
        _New_Form2_Location.X = _Form1_Center.X - ((Form2.Size.Width) / 2)
        _New_Form2_Location.Y = _Form1_Center.Y - ((Form2.Size.Height) / 2)
        Form2.Location = _New_Form2_Location
    End Sub
    Public Sub FRM_CloseButton(ByVal objForm As Form, ByVal bCloseBox As Boolean)
        ' win32 api to enable the close box to x close the window only
        'call this function in form load
        Dim hMenu As Integer
        ' Both branches reset the system menu first, so each call starts from the default menu
        ' rather than an earlier greyed one. True only resets and redraws. False then takes a
        ' modifiable copy and greys SC_CLOSE on it.
        If bCloseBox = True Then
            GetSystemMenu(objForm.Handle.ToInt32(), True)
            DrawMenuBar(objForm.Handle.ToInt32())
        Else
            GetSystemMenu(objForm.Handle.ToInt32(), True)
            hMenu = GetSystemMenu(objForm.Handle.ToInt32(), False)
            EnableMenuItem(hMenu, SC_CLOSE, MF_GRAYED)
        End If
    End Sub

    ''' <summary>
    ''' 傳回是第幾顆RadioButton按下 ※ 注意：名稱必須用底線區隔取名，又Tag只能放一個數字，否則會誤判
    ''' </summary>
    Public Function RDB_Get_Index(ByVal oControls As Object) As Integer
        Dim iIndex As Integer = -1
        Dim objRDB As RadioButton = RDB_Get_RadioButton(oControls)
        '名稱必須用底線區隔取名，又Tag只能放一個數字，否則會誤判
        If Not objRDB Is Nothing Then
            ' InStrRev returns a 1-based position, and Substring takes a 0-based start, so the
            ' suffix starts just past the underscore. Example: "rdbMode_3" puts "_" at 8,
            ' Substring(8) gives "3", and the result is 3. With no checked button, no underscore
            ' or a non-numeric suffix, -1 is returned.
            Dim iTemp As Integer = InStrRev(objRDB.Name.ToString, "_", , CompareMethod.Binary)
            If iTemp > 0 Then
                If IsNumeric(objRDB.Name.Substring(iTemp)) Then
                    iIndex = CInt(objRDB.Name.Substring(iTemp))
                End If
            End If
        End If
        Return iIndex
    End Function
    ''' <summary>
    ''' oControls is an Object handed to Get_Controls_RadioButton, which expects a Control, so it
    ''' must be a Control at run time. The tree is walked twice, once for the Nothing test and once
    ''' for the loop.
    ''' </summary>
    Public Function RDB_Get_RadioButton(ByVal oControls As Object) As RadioButton
        Dim objRDB As RadioButton = Nothing
        If Get_Controls_RadioButton(oControls) Is Nothing Then Return Nothing '無RDB
        Dim objRDBTemp As RadioButton
        ' The filtered list is in reverse traversal order. When several groups each have a checked
        ' button, the one returned is the checked button found last by the traversal.
        For Each objRDBTemp In Get_Controls_RadioButton(oControls)
            If objRDBTemp.Checked = True Then
                objRDB = objRDBTemp
                Exit For
            End If
        Next
        Return objRDB
    End Function
    ''' <summary>
    ''' 刪除已選取的資料行(B:BindingSource、D:DataGridView)
    ''' </summary>
    ''' <param name="oDGV">DataGridView</param>
    ''' <remarks>其原始資料為BindingSource，將連動刪除(仍需呼叫Update才會真正寫入資料庫)</remarks>
    Public Sub DGV_Remove_Selected_Row(ByVal oDGV As DataGridView)
        Dim iLoop As Integer

        With oDGV
            ' Counts down from the last selected entry and reads each row's current Index at the
            ' moment of removal. Entries not yet visited therefore keep their positions as rows
            ' leave the grid.
            For iLoop = .SelectedRows.Count - 1 To 0 Step -1
                .Rows.RemoveAt(.SelectedRows(iLoop).Index)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Shared result buffer: TV_GetLastNodePath clears it and returns this same object. Any list
    ''' returned earlier is emptied and refilled by the next call.
    ''' </summary>
    Private aNode As New ArrayList
    Public Function TV_GetLastNodePath(ByVal Nodes As TreeNodeCollection) As ArrayList
        aNode.Clear()
        GetLastNodes(Nodes)
        Return aNode
    End Function

    ''' <summary>
    ''' Adds the FullPath of every leaf (a node with no children) to aNode in depth-first order.
    ''' Example: Root with children A and B, where B holds C, yields "Root\A" and "Root\B\C" with
    ''' the default backslash separator. The list of all nodes this returns is discarded by
    ''' TV_GetLastNodePath.
    ''' </summary>
    Private Function GetLastNodes(ByVal Nodes As TreeNodeCollection) As ArrayList
        Dim aNodes As New ArrayList
        Dim Node As TreeNode
        For Each Node In Nodes
            aNodes.Add(Node)
            If Node.GetNodeCount(False) > 0 Then
                aNodes.AddRange(GetLastNodes(Node.Nodes))
            Else
                aNode.Add(Node.FullPath)
            End If
        Next
        Return aNodes
    End Function

#End Region
#Region "AP參數設定檔"
    '※ 先checked=false再checked
    '※ 補Control的Enter事件If SystemConfig Then Exit Sub：載入參數中，離開所有動作!!!
    Public Sub Init_Application_Setting(ByVal oControls As Control)
        ' Only TextBox, RadioButton, CheckBox and ComboBox are reset, to empty text, unchecked and
        ' no selection. Every other control type is left as it is.
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is TextBox Then                  '文字方塊
                CType(oControl, TextBox).Text = ""
            ElseIf TypeOf oControl Is RadioButton Then          '選項按鈕
                With CType(oControl, RadioButton)
                    .Checked = False
                End With
            ElseIf TypeOf oControl Is CheckBox Then             '核取方塊
                With CType(oControl, CheckBox)
                    .Checked = False
                End With
            ElseIf TypeOf oControl Is ComboBox Then             '組合方塊
                With CType(oControl, ComboBox)
                    .SelectedIndex = -1
                End With
            End If
        Next
    End Sub
    Public Sub Set_Controls_Enabled(ByVal oControls As Control, ByVal bEnabled As Boolean, Optional ByVal sNoList() As String = Nothing)
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            ' The container itself is never changed, only its descendants matched by Name. A child
            ' named in sNoList still behaves as disabled when a parent panel of it is disabled,
            ' because WinForms disables children through their parent.
            If sNoList Is Nothing OrElse Array.IndexOf(sNoList, oControl.Name) < 0 Then
                oControl.Enabled = bEnabled
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes text, checked state, SelectedIndex and SplitterDistance. Each control's key is its
    ''' Name, so two descendants sharing a Name would write to the same key.
    ''' </summary>
    Public Sub Set_Application_Setting(ByVal oControls As Control, ByVal sPath As String)
        Dim sAPName As String = oControls.Name
        Dim oControl As Control
        For Each oControl In Get_All_Controls(oControls)
            If TypeOf oControl Is TextBox Then                  '文字方塊
                Set_ini_String(sAPName, oControl.Name, CType(oControl, TextBox).Text, sPath)
            ElseIf TypeOf oControl Is RadioButton Then          '選項按鈕
                With CType(oControl, RadioButton)
                    Set_ini_Boolean(sAPName, .Name, .Checked, sPath)
                End With
            ElseIf TypeOf oControl Is CheckBox Then             '核取方塊
                With CType(oControl, CheckBox)
                    Set_ini_Boolean(sAPName, .Name, .Checked, sPath)
                End With
            ElseIf TypeOf oControl Is ComboBox Then             '組合方塊
                With CType(oControl, ComboBox)
                    Set_ini_Integer(sAPName, .Name, .SelectedIndex, sPath)
                End With
            ElseIf TypeOf oControl Is SplitContainer Then       '分割區塊
                With CType(oControl, SplitContainer)
                    Set_ini_Integer(sAPName, .Name, .SplitterDistance, sPath)
                End With
            End If
        Next
    End Sub
    Public Sub Set_ini_ComboBox(ByVal oComboBox As ComboBox, ByVal sPath As String)
        Dim iLoop As Integer
        With oComboBox
            ' Set_ini_String is called with Nothing for key and value on this section before any
            ' items are written. "Count" stores the last index, not the item count. Example: 3
            ' items give Count=2 and keys 0, 1, 2. An empty ComboBox stores -1, which
            ' Get_ini_ComboBox treats as no items.
            Set_ini_String(.Name, Nothing, Nothing, sPath)
            Set_ini_Integer(.Name, "Count", .Items.Count - 1, sPath)
            For iLoop = 0 To .Items.Count - 1
                Set_ini_String(.Name, iLoop.ToString, .Items(iLoop).ToString, sPath)
            Next
        End With
    End Sub
    Public Sub Set_ini_CheckBox(ByVal oCheckBox As CheckBox, ByVal sPath As String)  '原：Set_AP_CheckBox
        ' The section is the CheckBox's Parent Name, not a form name, so Get_ini_CheckBox must use
        ' the same parent. A CheckBox with no Parent fails here.
        Set_ini_Boolean(oCheckBox.Parent.Name, oCheckBox.Name, oCheckBox.Checked, sPath)
    End Sub

    Public Sub Set_ini_ListView_Width(ByVal oListView As ListView, ByVal sPath As String) '原：Set_AP_ColWidth
        Dim iLoop As Integer
        Dim sb As New Text.StringBuilder
        With oListView
            For iLoop = 0 To .Columns.Count - 1
                ' Widths are joined with "|" and the trailing bar removed. Example: 80, 120
                ' becomes "80|120". At least one column is needed, since with none Remove gets a
                ' start of -1 and throws.
                sb.Append(.Columns(iLoop).Width & "|")
            Next
            sb.Remove(sb.Length - 1, 1)
            Set_ini_String(.Name, "ColWidth", sb.ToString, sPath)
        End With
    End Sub
    Public Sub Set_ini_SplitContainer(ByVal oSplitContainer As SplitContainer, ByVal sPath As String)    '原：Set_AP_Splitter
        With oSplitContainer
            Set_ini_Integer(.Name, "SplitterDistance", .SplitterDistance, sPath)
        End With
    End Sub
    Public Sub Set_ini_TreeViewNodes(ByVal oTreeView As TreeView, ByVal sPath As String) '原：Set_AP_TreeNodes()
        Dim Nodes As TreeNodeCollection = oTreeView.Nodes
        Dim aNodeList As ArrayList = TV_GetLastNodePath(Nodes)
        Dim iLoop As Integer
        With oTreeView
            Set_ini_String(.Name, Nothing, Nothing, sPath)
            ' Uses the same last-index Count convention as Set_ini_ComboBox and stores one leaf
            ' path per key. Get_ini_TreeViewNodes reads these keys back to rebuild the tree.
            Set_ini_Integer(.Name, "Count", aNodeList.Count - 1, sPath)
            For iLoop = 0 To aNodeList.Count - 1
                Set_ini_String(.Name, iLoop.ToString, aNodeList.Item(iLoop).ToString, sPath)
            Next
        End With
    End Sub

    Public Sub Get_Application_Setting(ByVal oControls As Control, ByVal sPath As String, Optional ByVal aNoList() As String = Nothing)
        Dim sAPName As String = oControls.Name
        Dim oControl As Control
        Dim bSkip As Boolean
        ' The control's current state is passed as the default for each read, so a missing key
        ' leaves it unchanged. Names in aNoList are skipped entirely.
        For Each oControl In Get_All_Controls(oControls)
            bSkip = False
            If Not aNoList Is Nothing Then
                If Array.IndexOf(aNoList, oControl.Name) > -1 Then
                    bSkip = True
                End If
            End If
            If Not bSkip Then
                If TypeOf oControl Is TextBox Then                  '文字方塊
                    oControl.Text = Get_ini_String(sAPName, oControl.Name, oControl.Text, sPath)
                ElseIf TypeOf oControl Is RadioButton Then          '選項按鈕
                    With CType(oControl, RadioButton)
                        .Checked = Get_ini_Boolean(sAPName, .Name, .Checked, sPath)
                    End With
                ElseIf TypeOf oControl Is CheckBox Then             '核取方塊
                    With CType(oControl, CheckBox)
                        .Checked = Get_ini_Boolean(sAPName, .Name, .Checked, sPath)
                    End With
                ElseIf TypeOf oControl Is ComboBox Then             '組合方塊
                    With CType(oControl, ComboBox)
                        ' A ComboBox without items is forced to -1, because any other
                        ' SelectedIndex would be out of range. With items, the default index is 0.
                        If .Items.Count > 0 Then
                            .SelectedIndex = Get_ini_Integer(sAPName, .Name, 0, sPath)
                        Else
                            .SelectedIndex = -1
                        End If
                    End With
                ElseIf TypeOf oControl Is SplitContainer Then       '分割區塊
                    ' This branch reads nothing, so splitter positions are not restored by this
                    ' method.
                    With CType(oControl, SplitContainer)
                        '目前無法在IDE當中設定(由寬度控制)
                    End With
                End If
            End If
        Next
    End Sub
    Public Sub Get_ini_ComboBox(ByVal oComboBox As ComboBox, ByVal sPath As String)
        Dim iTemp As Integer
        Dim iLoop As Integer
        With oComboBox
            ' Reads keys 0 to Count inclusive, matching the writer's last-index Count. Items are
            ' appended, so existing items are kept and a second call adds duplicates.
            iTemp = Get_ini_Integer(.Name, "Count", -1, sPath)
            If iTemp > -1 Then
                For iLoop = 0 To iTemp
                    oComboBox.Items.Add(Get_ini_String(.Name, iLoop, "", sPath))
                Next
            End If
        End With
    End Sub
    Public Sub Get_ini_CheckBox(ByVal oCheckBox As CheckBox, ByVal bDefault As Boolean, ByVal sPath As String)  '原：Get_AP_CheckBox
        oCheckBox.Checked = Get_ini_Boolean(oCheckBox.Parent.Name, oCheckBox.Name, bDefault, sPath)
    End Sub
    Public Sub Get_ini_ListView_Width(ByVal oListView As ListView, ByVal sDefault As String, ByVal sPath As String) '原：Get_AP_ColWidth
        Dim iLoop As Integer
        Dim sTemp() As String
        With oListView
            ' ReDim Preserve fits the stored widths to the current column count. Example: "80|120"
            ' with 3 columns gives {"80","120",Nothing}, and the third column gets IsNumberEx's
            ' result for Nothing with 100 as its second argument. Surplus stored widths are
            ' dropped.
            sTemp = Split(Get_ini_String(.Name, "ColWidth", sDefault, sPath), "|")
            ReDim Preserve sTemp(.Columns.Count - 1)
            For iLoop = 0 To .Columns.Count - 1
                .Columns.Item(iLoop).Width = IsNumberEx(sTemp(iLoop), 100)
            Next
        End With
    End Sub
    Public Sub Get_ini_SplitContainer(ByVal oSplitContainer As SplitContainer, ByVal iDefault As Integer, ByVal sPath As String)   '原：Get_AP_Splitter
        With oSplitContainer
            .SplitterDistance = Get_ini_Integer(.Name, "SplitterDistance", iDefault, sPath)
        End With
    End Sub
    Public Sub Get_ini_TreeViewNodes(ByVal oTreeView As TreeView, ByVal sPath As String) '原：Get_AP_TreeNodes()
        Dim aPath() As String
        Dim nCnt As Integer
        Dim nIdx As Integer
        Dim iLoop As Integer
        Dim iTemp As Integer
        Dim Nodes As TreeNodeCollection
        Dim Node As TreeNode

        ' Each stored path is split on "\" and walked from the root. At every level an existing
        ' node with the same Text is reused, otherwise a node is added and the walk descends into
        ' it. Example: "Root\A" and "Root\B\C" rebuild one Root with A and B, and C under B. A
        ' missing Count (-1) adds nothing.
        iTemp = Get_ini_Integer(oTreeView.Name, "Count", -1, sPath)
        For iLoop = 0 To iTemp
            aPath = Split(Get_ini_String(oTreeView.Name, iLoop.ToString, "", sPath), "\")

            Nodes = oTreeView.Nodes
            For nCnt = 0 To aPath.Length - 1

                nIdx = -1
                For Each Node In Nodes
                    ' The loop does not exit on a match, so when siblings share a Text the last
                    ' one wins.
                    If Node.Text = aPath(nCnt) Then nIdx = Node.Index
                Next
                If nIdx = -1 Then
                    ' Nodes.Add returns the new TreeNode, and the walk continues in its empty
                    ' child collection.
                    Nodes = Nodes.Add(aPath(nCnt)).Nodes
                Else
                    Nodes = Nodes(nIdx).Nodes
                End If
            Next
        Next
    End Sub

#End Region
End Module
