Namespace ChooseForm

    Public Enum ShowWay
        Zoom
        FormWin
        单击查询
        [Select]
    End Enum

    Public Enum CopyType
        价格表 = 0
    End Enum

    ''' <summary> 选择窗体: lists rows in a small dialog; the chosen row's code is handed on </summary>
    Friend Module Chooser

        ''' <summary> A double-click or F2 on target, where applies says so, opens the chooser; a pick goes to land. </summary>
        Sub Attach(ByVal target As System.Windows.Forms.Control, ByVal applies As Func(Of Boolean), ByVal items As Func(Of IList), ByVal codeName As String, ByVal land As Action(Of String))
            ' The applies check and items() both run at the moment the chooser opens, not when it
            ' is attached. The list therefore reflects the store as it is then. A cancelled
            ' dialog, or one with no current row, never calls land.
            Dim open As Action = Sub()
                                     If Not applies() Then Return
                                     Dim code As String = Pick(items(), codeName)
                                     If code IsNot Nothing Then land(code)
                                 End Sub
            AddHandler target.MouseDown, Sub(s, e)
                                             ' Clicks is 2 on the second press of a double-click,
                                             ' so a single click never opens the chooser.
                                             If e.Clicks = 2 Then open()
                                         End Sub
            AddHandler target.KeyDown, Sub(s, e)
                                           If e.KeyCode <> Keys.F2 Then Return
                                           ' Marking F2 as handled keeps it from reaching the
                                           ' control's own key handling, such as DataGridView
                                           ' starting an edit on F2.
                                           e.Handled = True
                                           open()
                                       End Sub
        End Sub

        Function Pick(ByVal items As IList, ByVal codeName As String) As String
            ' The grid binds straight to the items list, in list order. The dialog returns OK from
            ' the button, from Enter through AcceptButton, or from a double-clicked cell.
            Using f As New Form With {.Text = "选择", .Size = New Size(480, 320), .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .ShowInTaskbar = False},
                  grid As New DataGridView With {.Name = "grid", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .DataSource = items},
                  ok As New Button With {.Name = "ok", .Text = "确定", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
                f.Controls.Add(grid)
                f.Controls.Add(ok)
                f.AcceptButton = ok
                ' Setting DialogResult on a modal form closes it, so a double-click works like
                ' pressing OK.
                AddHandler grid.CellDoubleClick, Sub() f.DialogResult = DialogResult.OK
                ' Because the grid shows the list unsorted, the current row's index is also the
                ' item's index. CallByName then reads the property named codeName from that item;
                ' for an InventoryInfo and "A01_cInvCode", this gives its inventory code.
                If f.ShowDialog() = DialogResult.OK AndAlso grid.CurrentRow IsNot Nothing Then Return CallByName(items(grid.CurrentRow.Index), codeName, CallType.Get)
            End Using
            Return Nothing
        End Function

        ''' <summary> The pick goes in the text box as its text. </summary>
        Sub Attach(ByVal textBox As Control.MyTextBox, ByVal items As Func(Of IList), ByVal codeName As String)
            ' A plain text box always lets the chooser open, and the pick replaces the box's whole
            ' text.
            Attach(textBox.Box, Function() True, items, codeName, Sub(code) textBox.Text = code)
        End Sub

    End Module

End Namespace

Namespace ChooseForm.Base

    ''' <summary> 选择存货 </summary>
    Public Class Inventory
        ''' <summary> The chooser opens from the cell and from its editing box; the pick lands in the column's
        ''' current cell as if typed: its edit ends, so EndEdit runs. </summary>
        Public Shared Sub addHandlers(ByVal column As Control.DataGridViewZoomColumn, ByVal way As ShowWay, ByVal flag As Boolean)
            ' The column must already be in a grid. Otherwise DataGridView is Nothing and
            ' attaching the handlers throws.
            Dim grid As DataGridView = column.DataGridView
            ' This check keeps the chooser from opening on the grid's other columns.
            Dim applies As Func(Of Boolean) = Function() grid.CurrentCell IsNot Nothing AndAlso grid.CurrentCell.OwningColumn Is column
            Dim items As Func(Of IList) = Function() New BLL.Base.Inventory().getInventoryInfoCollection()
            Dim land As Action(Of String) = Sub(code)
                                                ' If the cell is not already editing,
                                                ' BeginEdit(True) starts an edit with its text
                                                ' selected. If the grid refuses, for example on a
                                                ' read-only cell, the pick is dropped.
                                                If Not grid.IsCurrentCellInEditMode AndAlso Not grid.BeginEdit(True) Then Return
                                                grid.EditingControl.Text = code
                                                ' Ending the edit commits the code and raises
                                                ' CellEndEdit, which MyDataGridView passes on to the
                                                ' zoom column's EndEdit.
                                                grid.EndEdit()
                                            End Sub
            Attach(grid, applies, items, "A01_cInvCode", land)
            ' The grid reuses its editing control from cell to cell. Tracking the last control
            ' hooked means handlers are added once per control; without this, every edit would add
            ' another pair and open the chooser several times.
            Dim hooked As System.Windows.Forms.Control = Nothing
            AddHandler grid.EditingControlShowing, Sub(s, e)
                                                       If e.Control Is hooked Then Return
                                                       hooked = e.Control
                                                       Attach(hooked, applies, items, "A01_cInvCode", land)
                                                   End Sub
        End Sub
    End Class

    ''' <summary> 选择客户或供应商 </summary>
    Public Class CustomerVendor
        Public Shared Sub addHandlers(ByVal textBox As Control.MyTextBox, ByVal way As ShowWay, ByVal isVendor As Boolean, ByVal flag As Boolean)
            Dim bll As New BLL.Base.CustomerVendor
            ' The chooser takes A03_cDWCode, the unit code, from whichever list isVendor picks.
            ' That list is read again each time it opens.
            Attach(textBox, Function() If(isVendor, bll.getVendors(), bll.getCustomers()), "A03_cDWCode")
        End Sub
    End Class

    ''' <summary> 选择分级档案, 如客户分类 </summary>
    Public Class GradeBase
        Public Shared Sub addHandlers(ByVal textBox As Control.MyTextBox, ByVal way As ShowWay, ByVal type As Model.Constant.GradeBaseType, ByVal flag As Boolean)
            ' The grade type is fixed when the handlers are attached, so the chooser lists only
            ' records of that type.
            Attach(textBox, Function() New BLL.Base.GradeBase().getInfoCollection(type), "A03_cCode")
        End Sub
    End Class

End Namespace
