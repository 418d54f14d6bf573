Imports ExcelReadOnly.mdlControl

''' <summary>
''' mdlControl: control state kept in the ini and the control helpers.
''' </summary>
Public Class ControlTests

    ''' <summary>
    ''' The form's controls sit inside a group box, so the helpers have to search nested controls.
    ''' The radio buttons carry the number suffixes 1 and 2, and the combo has three items.
    ''' </summary>
    Private Shared Function NewSettingForm() As Form
        Dim frm As New Form With {.Name = "frmSetting"}
        Dim grp As New GroupBox With {.Name = "grp"}
        Dim cmb As New ComboBox With {.Name = "cmbKind"}
        cmb.Items.AddRange(New Object() {"A", "B", "C"})
        grp.Controls.AddRange(New Control() {
            New TextBox With {.Name = "txtName"}, New TextBox With {.Name = "txtSkip"},
            New CheckBox With {.Name = "chkFlag"}, New RadioButton With {.Name = "rdb_1"},
            New RadioButton With {.Name = "rdb_2"}, cmb})
        frm.Controls.Add(grp)
        Return frm
    End Function

    ''' <summary>
    ''' Searches all children by name and takes the first match, so a missing name throws instead of
    ''' returning Nothing.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal frm As Form, ByVal sName As String) As T
        Return CType(frm.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>
    ''' The test saves every setting control, clears them, then reloads everything except txtSkip.
    ''' </summary>
    <Fact>
    Public Sub ApplicationSettingRoundTrip()
        Dim sPath As String = NewIni()
        Using frm As Form = NewSettingForm()
            Find(Of TextBox)(frm, "txtName").Text = "名前"
            Find(Of TextBox)(frm, "txtSkip").Text = "skip"
            Find(Of CheckBox)(frm, "chkFlag").Checked = True
            Find(Of RadioButton)(frm, "rdb_2").Checked = True
            Find(Of ComboBox)(frm, "cmbKind").SelectedIndex = 2
            ' Set writes the current state, and Init then clears the controls, so the later Get
            ' must supply every value from the ini.
            Set_Application_Setting(frm, sPath)
            Init_Application_Setting(frm)
            Assert.Equal("", Find(Of TextBox)(frm, "txtName").Text)
            Assert.Equal(-1, Find(Of ComboBox)(frm, "cmbKind").SelectedIndex)
            ' After the clear, no radio button is checked, so RDB_Get_Index gives -1; once rdb_2
            ' is checked again it gives its suffix, 2.
            Assert.Equal(-1, RDB_Get_Index(frm))

            ' txtSkip is named in the exclusion array, so it keeps the cleared empty text even
            ' though "skip" was written.
            Get_Application_Setting(frm, sPath, New String() {"txtSkip"})
            Assert.Equal("名前", Find(Of TextBox)(frm, "txtName").Text)
            Assert.Equal("", Find(Of TextBox)(frm, "txtSkip").Text)
            Assert.True(Find(Of CheckBox)(frm, "chkFlag").Checked)
            Assert.Equal(2, RDB_Get_Index(frm))
            Assert.Equal(2, Find(Of ComboBox)(frm, "cmbKind").SelectedIndex)
        End Using
    End Sub

    ''' <summary>
    ''' Each control is stored in a section named after itself (cmbHistory, tvFolder, lvFile,
    ''' scMain), except the check box, which goes under its parent's name.
    ''' </summary>
    <Fact>
    Public Sub ComboTreeAndListViewInTheIni()
        Dim sPath As String = NewIni()
        Dim cmb As New ComboBox With {.Name = "cmbHistory"}
        cmb.Items.AddRange(New Object() {"一", "二"})
        Set_ini_ComboBox(cmb, sPath)
        Dim cmb2 As New ComboBox With {.Name = "cmbHistory"}
        Get_ini_ComboBox(cmb2, sPath)
        Assert.Equal(New Object() {"一", "二"}, cmb2.Items.Cast(Of Object).ToArray())

        Dim tv As New TreeView With {.Name = "tvFolder"}
        tv.Nodes.Add("A").Nodes.AddRange(New TreeNode() {New TreeNode("B"), New TreeNode("C")})
        tv.Nodes.Add("D")
        ' For this tree of two root nodes, the test expects 2 under Count, and reading back must
        ' rebuild A's two children B and C as well as D.
        Set_ini_TreeViewNodes(tv, sPath)
        Assert.Equal(2, ExcelReadOnly.mdlSystem.Get_ini_Integer("tvFolder", "Count", 0, sPath))
        Dim tv2 As New TreeView With {.Name = "tvFolder"}
        Get_ini_TreeViewNodes(tv2, sPath)
        Assert.Equal(2, tv2.Nodes.Count)
        Assert.Equal(New String() {"B", "C"}, tv2.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal("D", tv2.Nodes(1).Text)

        Dim lv As New ListView With {.Name = "lvFile"}
        lv.Columns.Add("a", 80)
        lv.Columns.Add("b", 120)
        ' All widths are joined with | in one ColWidth key, so 80 and 120 give "80|120".
        Set_ini_ListView_Width(lv, sPath)
        Assert.Equal("80|120", ExcelReadOnly.mdlSystem.Get_ini_String("lvFile", "ColWidth", "", sPath))
        Dim lv2 As New ListView With {.Name = "lvFile"}
        lv2.Columns.Add("a", 10)
        lv2.Columns.Add("b", 10)
        lv2.Columns.Add("c", 10)
        ' Only two widths are stored, but the target has three columns: the first two get 80 and
        ' 120, and the third ends at 100 rather than its own 10.
        Get_ini_ListView_Width(lv2, "", sPath)
        Assert.Equal(New Integer() {80, 120, 100}, lv2.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Width).ToArray())

        Dim sc As New SplitContainer With {.Name = "scMain", .Size = New Size(300, 200)}
        sc.SplitterDistance = 70
        Set_ini_SplitContainer(sc, sPath)
        Dim sc2 As New SplitContainer With {.Name = "scMain", .Size = New Size(300, 200)}
        ' The stored distance 70 wins over the 40 passed in.
        Get_ini_SplitContainer(sc2, 40, sPath)
        Assert.Equal(70, sc2.SplitterDistance)

        'チェックボックスは親の名前のセクションに保存する
        Dim pnl As New Panel With {.Name = "pnlOption"}
        Dim chk As New CheckBox With {.Name = "chkAuto", .Checked = True}
        pnl.Controls.Add(chk)
        Set_ini_CheckBox(chk, sPath)
        Assert.True(ExcelReadOnly.mdlSystem.Get_ini_Boolean("pnlOption", "chkAuto", False, sPath))
        chk.Checked = False
        ' The stored True overrides both the False argument and the unchecked state.
        Get_ini_CheckBox(chk, False, sPath)
        Assert.True(chk.Checked)
    End Sub

    <Fact>
    Public Sub ControlHelpers()
        Using frm As Form = NewSettingForm()
            Dim btnKeep As New Button With {.Name = "btnKeep"}
            frm.Controls.Add(btnKeep)
            '深さ優先で集め、種類別の一覧は逆順
            Assert.Equal(New String() {"txtSkip", "txtName"}, Get_Controls_TextBox(frm).Select(Function(c) c.Name).ToArray())
            ' With no picture box on the form, the helper returns Nothing, not an empty list.
            Assert.Null(Get_Controls_PictureBox(frm))
            Assert.Equal(-1, RDB_Get_Index(frm))
            Find(Of RadioButton)(frm, "rdb_1").Checked = True
            Assert.Equal(1, RDB_Get_Index(frm))

            ' Disabling the form disables the group box, while btnKeep, named in the exception
            ' array, stays enabled.
            Set_Controls_Enabled(frm, False, New String() {"btnKeep"})
            Assert.False(Find(Of GroupBox)(frm, "grp").Enabled)
            Assert.True(btnKeep.Enabled)

            frm.StartPosition = FormStartPosition.Manual
            ' The parent is 400x300 at (100,100), so its centre is (300,250); the 200x100 child
            ' goes to (300-100, 250-50) = (200,200).
            frm.Bounds = New Rectangle(100, 100, 400, 300)
            Using child As New Form With {.Size = New Size(200, 100)}
                FRM_Parent_Form_Center(frm, child)
                Assert.Equal(New Point(200, 200), child.Location)
            End Using
        End Using

        ' The form is shown and the default selection cleared, so that only rows 1 and 3 are
        ' selected. Removing them leaves rows "0" and "2", in that order.
        Using frm As New Form
            Dim dgv As New DataGridView With {.Name = "dgv", .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AllowUserToAddRows = False}
            dgv.Columns.Add("c", "c")
            For i As Integer = 0 To 3
                dgv.Rows.Add(i.ToString)
            Next
            frm.Controls.Add(dgv)
            frm.Show()
            dgv.ClearSelection()
            dgv.Rows(1).Selected = True
            dgv.Rows(3).Selected = True
            DGV_Remove_Selected_Row(dgv)
            Assert.Equal(New String() {"0", "2"}, dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
        End Using
    End Sub

End Class
