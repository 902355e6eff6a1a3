' Maintains item prices per vendor. The upper grid lists the vendors that DataPower returns for
' the logged-in user, and moving its current row loads that vendor's stored prices, sorted by item
' code, into the lower grid. Edits in the lower grid are saved as soon as they are made: a changed
' price updates or inserts the stored record, and a chosen item code fills the row's item details
' from the inventory list and saves it unless a price for that vendor and item already exists.
' Toolbar items add, insert and delete detail rows, save grid layouts, open a copy dialog and
' reload the vendors. The load handler wires handlers and sets up columns before it binds any
' data.
Imports Model.Base.CustomerVendor
Imports BLL.Base
Imports Control

Friend Class frmVenPrice
#Region " 窗体加载 "
	''' <summary>
	''' Besides refresh and exit, seven custom items are shown, and TS_ItemClicked tells them apart
	''' by their Name.
	''' </summary>
	Private Sub IniToolStrip()
		TS.T20_Refresh.Visible = True
		TS.T21_Exit.Visible = True


		TS.TDefine1.Visible = True
		TS.TDefine1.Text = "设置表格一"
		TS.TDefine2.Visible = True
		TS.TDefine2.Text = "设置表格二"
		TS.TDefine3.Visible = True
		TS.TDefine3.Text = "保存格式"
		TS.TDefine4.Visible = True
		TS.TDefine4.Text = "复制"

		TS.TDefine5.Visible = True
		TS.TDefine5.Text = "增行"
		TS.TDefine6.Visible = True
		TS.TDefine6.Text = "插行"
		TS.TDefine7.Visible = True
		TS.TDefine7.Text = "删行"
	End Sub

	Private Sub IniDataGridViewColumn_dg1()
		dg1.Columns.Clear()
		dg1.ReadOnly = True
		dg1.AllowUserToAddRows = False
		'DataGrid
		dg1.DataSource = Common.ConvertData.toTable(GetType(Info))
		dg1.AutoGenerateColumns = False

		Dim rdefault As Info.PropertyName = Info.PN()
		' Columns are removed by their PN names, before the rename below turns them into PM names.
		dg1.Columns.Remove(rdefault.A01_Id)
		dg1.Columns.Remove(rdefault.A02_bType) '供应商客户标示
		dg1.Columns.Remove(rdefault.A17_iCreLine) '信用额度
		dg1.Columns.Remove(rdefault.A18_iBalance)

		Dim rModel As Info.PropertyName = Info.PM()
		' After this step, columns are found by their rModel names, as the next three lines do.
		PropertyName.PropertyName.ChangeDataGridViewColumnName(dg1.Columns, rdefault, rModel)
		PropertyName.PropertyName.ChangeDataGridViewColumnHeader(dg1.Columns, rModel, rModel)

		dg1.Columns(rModel.A19_cDef1_DW).Name = "供应商自定义项1"
		dg1.Columns(rModel.A20_cDef2_DW).Name = "供应商自定义项2"
		dg1.Columns(rModel.A21_cDef3_DW).Name = "供应商自定义项3"

		Define.Define.ChangeDataGridViewColumnByDefine(dg1)

		Dim str As String = Me.GetType.ToString	'窗体名字
		'DataGrid的设置
		DataGridSetting.DataGridSetting.Create.SettingDataGridView(str, "dg1", Me.dg1)
	End Sub

	Private Sub IniDataGridViewColumn_dg2()
		'只读
		For Each col As DataGridViewColumn In dg2.Columns
			col.ReadOnly = True
		Next
		colInvCode.ReadOnly = False
		colPrice.ReadOnly = False

		' Rows come only from the add and insert toolbar items, so each new row gets the current
		' vendor's code.
		dg2.AllowUserToAddRows = False '添加删除行改为自定义实行
		dg2.AutoGenerateColumns = False

		Dim referP As PriceInfo.PropertyName = PriceInfo.PN()

		' Columns are bound by hand because generation is off. A10_cVenCode has no column but
		' still travels on each row object.
		colInvCode.DataPropertyName = referP.A16_cInvCode
		colInvAddCode.DataPropertyName = referP.A17_cInvAddCode
		colInvName.DataPropertyName = referP.A18_cInvName
		colInvStd.DataPropertyName = referP.A19_cInvStd
		colInvCCode.DataPropertyName = referP.A20_cInvCCode
		colInvCName.DataPropertyName = referP.A21_cInvCName
		colDef1.DataPropertyName = referP.A22_cDef1_Inv
		colDef2.DataPropertyName = referP.A23_cDef2_Inv
		colDef3.DataPropertyName = referP.A24_cDef3_Inv
		colUnitCode.DataPropertyName = referP.A25_cComUnitCode
		colUnitName.DataPropertyName = referP.A26_cComUnitName
		colPrice.DataPropertyName = referP.A27_iPrice

		Me.dg2.ChangeColumnNameAsHeader()
		Define.Define.ChangeDataGridViewColumnByDefine(Me.dg2)

		Dim s As String = Me.GetType.ToString	'窗体名字
		DataGridSetting.DataGridSetting.Create.SettingDataGridView(s, "dg2", Me.dg2)
	End Sub

	Private Sub IniDataGridViewColumn()
		IniDataGridViewColumn_dg1()
		IniDataGridViewColumn_dg2()
	End Sub

	Private Sub AddHandlers()
		' The item chooser raises the column's EndEdit, which colInvCode_EndEdit handles.
		ChooseForm.Base.Inventory.addHandlers(colInvCode, ChooseForm.ShowWay.Zoom, True)
		AddHandler colInvCode.EndEdit, AddressOf colInvCode_EndEdit
	End Sub

	Private Sub RefreshData()
		Try
			' If the call fails, the message is shown and the grid keeps its previous data.
			Dim d As InfoCollection = DataPower.Power.Create.getVendor(User.LoginInfo.UserName)

			dg1.DataSource = d
		Catch ex As Exception
			Common.Debug.myMsg(ex.Message, "提示")
		End Try
	End Sub

	Private Sub frmVenPrice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		Me.AddHandlers()
		Me.IniToolStrip()
		Me.IniDataGridViewColumn()
		Me.RefreshData()
	End Sub
#End Region

#Region " 工具 "
	Private Sub TS_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TS.ItemClicked
		' Commits any cell still being edited, so its CellEndEdit save runs before the toolbar
		' action reads or changes rows.
		dg2.EndEdit()

		Select Case e.ClickedItem.Name
			Case Me.TS.TDefine1.Name
				dg1.SettingColumns()
			Case Me.TS.TDefine2.Name
				dg2.SettingColumns()

			Case Me.TS.TDefine3.Name	'保存格式
				Dim str As String = Me.GetType.ToString	'窗体名字
				DataGridSetting.DataGridSetting.Create.SaveDataGridViewSetting(str, "dg1", Me.dg1)
				DataGridSetting.DataGridSetting.Create.SaveDataGridViewSetting(str, "dg2", Me.dg2)

			Case Me.TS.TDefine4.Name	'拉单~复制
                Dim frm As New frmCopy(2)
				frm.ShowDialog()
				frm.Dispose()
				' Vendors are reloaded after the dialog closes, whatever it did.
				RefreshData()

			Case Me.TS.TDefine5.Name


                If dg1.CurrentRow Is Nothing Then Return

                ' The new row takes the current vendor's code, so it is saved under that vendor
                ' once an item code is chosen. Until then it exists only in the grid.
                Dim crv As Info = dg1.CurrentRow.DataBoundItem
                Dim rc As PriceInfoCollection = dg2.DataSource
                Dim ri As New PriceInfo
                ri.A10_cVenCode = crv.A03_cDWCode
                rc.Add(ri)
                dg2.RebindDataSource()

			Case Me.TS.TDefine6.Name

                If dg1.CurrentRow Is Nothing Then Return
                If dg2.CurrentRow Is Nothing Then Return

                Dim crv As Info = dg1.CurrentRow.DataBoundItem
                Dim rc As PriceInfoCollection = dg2.DataSource
                Dim ri As New PriceInfo
                ri.A10_cVenCode = crv.A03_cDWCode
                ' Inserting at the current index puts the new row above the current one. For
                ' example, if the current index is 2, the new row becomes index 2 and the old row
                ' moves to 3.
                rc.Insert(dg2.CurrentRow.Index, ri)
                dg2.RebindDataSource()

			Case Me.TS.TDefine7.Name

                If dg2.CurrentRow Is Nothing Then Return
                If Common.Functions.Confirm("确认要删除该行存货价格吗?", "提示") = MsgBoxResult.No Then Return

                Try
                    Dim rc As PriceInfoCollection = dg2.DataSource

                    Dim ri As PriceInfo
                    ri = dg2.CurrentRow.DataBoundItem

                    Dim crv As New BLL.Base.CustomerVendor
                    ' The row leaves the grid only when the stored record, keyed by vendor and
                    ' item code, was deleted successfully.
                    If crv.DeleteVenPrice(ri.A10_cVenCode, ri.A16_cInvCode) = Common.ExecResult.Success Then
                        rc.Remove(ri)
                        dg2.RebindDataSource()
                    End If
                Catch ex As Exception
                    Common.Debug.myMsg(ex.Message, "提示")

                End Try

			Case Me.TS.T20_Refresh.Name
				RefreshData()
			Case Me.TS.T21_Exit.Name
				Me.Close()
		End Select
	End Sub
#End Region

#Region " 主表选择后 "
	''' <summary>
	''' The vendor whose prices are shown. Keeping it means that moving between cells of the same
	''' vendor row does not reload the detail grid.
	''' </summary>
	Private cCusVen As Info
    Private Sub dg1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dg1.CurrentCellChanged
        Try
            If dg1.CurrentRow Is Nothing Then Return

            If cCusVen Is dg1.CurrentRow.DataBoundItem Then Exit Sub
            cCusVen = dg1.CurrentRow.DataBoundItem

            Dim crv As New BLL.Base.CustomerVendor
            ' All vendor prices are loaded, then filtered to this vendor in memory.
            Dim rc As PriceInfoCollection = crv.getVenPrices()

            rc = rc.byVen(cCusVen.A03_cDWCode)
            Common.ListHelper.Sort(rc, PriceInfo.PN().A16_cInvCode)

            ' A vendor with no prices gets one blank row carrying its code, so entry can start
            ' without pressing add.
            If rc.Count = 0 Then
                Dim ri As New PriceInfo
                ri.A10_cVenCode = cCusVen.A03_cDWCode
                rc.Add(ri)
            End If

            dg2.DataSource = rc

        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub
#End Region


#Region " 行头明细 编辑 "
    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        MyBase.OnClosed(e)
        dg2.EndEdit()
    End Sub

    Private Sub dg2_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dg2.CellBeginEdit
        Dim col As DataGridViewColumn = dg2.Columns(e.ColumnIndex)

        If col Is colInvCode Then
            Dim vv As PriceInfo = dg2.CurrentRow.DataBoundItem
            Dim rc As New BLL.Base.CustomerVendor
            ' Editing the item code is refused once a stored price exists for this vendor and
            ' item, so a saved row keeps its item.
            If rc.getVenPrices.byVen(vv.A10_cVenCode).byInv(vv.A16_cInvCode) IsNot Nothing Then e.Cancel = True

        End If
    End Sub

    Private Sub dg2_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg2.CellEndEdit
        Dim col As DataGridViewColumn = dg2.Columns(e.ColumnIndex)

        ' Item-code changes are saved by colInvCode_EndEdit instead.
        If col Is colInvCode Then Exit Sub	'存货改变暂不处理

        UpdateCurrentRow()
    End Sub

    '保存当前行
    Private Sub UpdateCurrentRow()
        Dim cp As PriceInfo = dg2.CurrentRow.DataBoundItem
        ' Rows with no item code are not saved. For example, a price typed on a blank new row
        ' stays in the grid until an item is chosen, and then colInvCode_EndEdit saves it together
        ' with that price.
        If Trim(cp.A16_cInvCode) = "" Then Exit Sub

        Dim crv As New BLL.Base.CustomerVendor
        ' If a record exists, the price is copied onto the stored object and updated. Otherwise
        ' the row object itself is inserted.
        Dim vv As PriceInfo = crv.getVenPrices(cp.A10_cVenCode).byInv(cp.A16_cInvCode)

        If vv IsNot Nothing Then
            vv.A16_cInvCode = cp.A16_cInvCode
            vv.A27_iPrice = cp.A27_iPrice
            crv.UpdatePriceInfo(vv)

        Else
            crv.InsertPriceInfo(cp)
        End If
    End Sub

    Private Sub colInvCode_EndEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim dg As DataGridViewRow = dg2.CurrentRow
            Dim cp As PriceInfo = dg.DataBoundItem

            Dim col As DataGridViewZoomColumn = sender
            Dim invcode As String = Common.ConvertData.tostr(col.Text, True)

            Dim bllInv As New BLL.Base.Inventory
            Dim cv As Model.Base.Inventory.InventoryInfoCollection = bllInv.getInventoryInfoCollection()
            Dim rv As Model.Base.Inventory.InventoryInfo = cv.byInvCode(invcode)

            Dim crv As New BLL.Base.CustomerVendor
            ' This checks whether a stored price already exists for the row's vendor and its
            ' current item code.
            Dim vv As PriceInfo = crv.getVenPrices.byVen(cp.A10_cVenCode).byInv(cp.A16_cInvCode)

            If vv IsNot Nothing Then
                MsgBox("该存货价格信息已经存在")
                ' Clearing rv sends the code below into the branch that blanks the row.
                rv = Nothing

            End If

            If rv IsNot Nothing Then

                cp.A17_cInvAddCode = rv.A02_cInvAddCode
                cp.A18_cInvName = rv.A03_cInvName
                cp.A19_cInvStd = rv.A04_cInvStd
                cp.A20_cInvCCode = rv.A05_cInvCCode
                cp.A21_cInvCName = rv.A06_cInvCName

                cp.A22_cDef1_Inv = rv.A33_cDef1_Inv
                cp.A23_cDef2_Inv = rv.A34_cDef2_Inv
                cp.A24_cDef3_Inv = rv.A35_cDef3_Inv
                cp.A25_cComUnitCode = rv.A10_cComUnitCode
                cp.A26_cComUnitName = rv.A11_cComUnitName

            Else
                ' A blanked row has an empty item code, so the UpdateCurrentRow call below saves
                ' nothing for it.
                cp.A16_cInvCode = ""
                cp.A17_cInvAddCode = ""
                cp.A18_cInvName = ""
                cp.A19_cInvStd = ""
                cp.A20_cInvCCode = ""
                cp.A21_cInvCName = ""

                cp.A22_cDef1_Inv = ""
                cp.A23_cDef2_Inv = ""
                cp.A24_cDef3_Inv = ""
                cp.A25_cComUnitCode = ""
                cp.A26_cComUnitName = ""

            End If

            If vv Is Nothing Then UpdateCurrentRow()
            ' The bound object was changed directly, so the row is redrawn to show the new values.
            dg2.RefreshRow(dg2.CurrentRow.Index)


        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")

        End Try

    End Sub
#End Region

End Class
