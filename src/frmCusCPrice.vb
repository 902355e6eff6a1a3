' Maintains sales prices per customer category: the left grid lists the categories, and the right
' grid lists inventory prices for whichever category is current. Moving the left grid's current
' row reloads every category price, filters it to that category and binds the result to the right
' grid. Edits in the right grid are saved straight away: price edits go through UpdateCurrentRow,
' and inventory code edits go through colInvCode_EndEdit, which fills the inventory fields before
' saving. Toolbar commands add, insert or delete price rows, restore or save grid layouts, and
' open a copy dialog. Each data operation creates its own BLL object.
Imports PropertyName
Imports System.ComponentModel
Imports Model.Base
Friend Class frmCusCPrice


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

    ''' <summary>
    ''' The grid is read-only, and columns are bound by property name only. The saved layout is
    ''' applied last, under the key of form type name plus "dg1", the same key that TDefine3 saves
    ''' under.
    ''' </summary>
    Private Sub IniDataGridViewColumn_dg1()
        dg1.ReadOnly = True
        dg1.AllowUserToAddRows = False
        dg1.AutoGenerateColumns = False
        With GradeBase.Info.PN
            clCode.DataPropertyName = .A03_cCode
            clName.DataPropertyName = .A04_cName
            clEnd.DataPropertyName = .A06_bEnd

        End With
        dg1.ChangeColumnNameAsHeader()

        Dim strFormName As String = Me.GetType.ToString
        DataGridSetting.DataGridSetting.Create.SettingDataGridView(strFormName, "dg1", dg1)

    End Sub
    ''' <summary>
    ''' All columns are locked first, and then only the inventory code and price columns are
    ''' reopened for editing.
    ''' </summary>
    Private Sub IniDataGridViewColumn_dg2()
        For Each col As DataGridViewColumn In dg2.Columns
            col.ReadOnly = True
        Next
        colInvCode.ReadOnly = False
        colPrice.ReadOnly = False
        dg2.AllowUserToAddRows = False
        dg2.AutoGenerateColumns = False
        With CustomerVendor.PriceInfo.PN
            colInvCode.DataPropertyName = .A16_cInvCode
            colInvAddCode.DataPropertyName = .A17_cInvAddCode
            colInvName.DataPropertyName = .A18_cInvName
            colInvStd.DataPropertyName = .A19_cInvStd
            colInvCCode.DataPropertyName = .A20_cInvCCode
            colInvCName.DataPropertyName = .A21_cInvCName
            colDef1.DataPropertyName = .A22_cDef1_Inv
            colDef2.DataPropertyName = .A23_cDef2_Inv
            colDef3.DataPropertyName = .A24_cDef3_Inv
            colUnitCode.DataPropertyName = .A25_cComUnitCode
            colUnitName.DataPropertyName = .A26_cComUnitName
            colPrice.DataPropertyName = .A27_iPrice

        End With
        dg2.ChangeColumnNameAsHeader()
        Define.Define.ChangeDataGridViewColumnByDefine(dg2)

        Dim strFormName As String = Me.GetType.ToString
        DataGridSetting.DataGridSetting.Create.SettingDataGridView(strFormName, "dg2", dg2)

    End Sub
    Private Sub IniDataGridViewColumn()
        IniDataGridViewColumn_dg1()
        IniDataGridViewColumn_dg2()
    End Sub

    ''' <summary>
    ''' The inventory chooser is attached to the code column, and the column's own EndEdit event is
    ''' handled separately from the grid's CellEndEdit.
    ''' </summary>
    Private Sub AddHandlers()
        ChooseForm.Base.Inventory.addHandlers(colInvCode, ChooseForm.ShowWay.单击查询, True)
        AddHandler colInvCode.EndEdit, AddressOf colInvCode_EndEdit

    End Sub
    Private Sub RefreshData()
        Try
            Dim oGradeBLL As New BLL.Base.GradeBase

            ' Only grade records of the customer-category type are loaded. Binding a new
            ' collection replaces all the row objects, so the cached oGradeBase no longer matches
            ' and the prices get reloaded.
            Dim infos As GradeBase.InfoCollection = oGradeBLL.getInfoCollection(Model.Constant.GradeBaseType.A02_客户分类)
            dg1.DataSource = infos
        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub
    ''' <summary>
    ''' Handlers and columns are set up before RefreshData, so the first binding already uses the
    ''' mapped columns and the chooser.
    ''' </summary>
    Private Sub frmCusCPrice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandlers()
        Me.IniToolStrip()
        Me.IniDataGridViewColumn()
        Me.RefreshData()

    End Sub

    Private Sub TS_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TS.ItemClicked
        ' Any pending cell edit is committed first, so its save in CellEndEdit runs before a
        ' refresh, delete or layout save acts on the grid.
        dg2.EndEdit()
        Select Case e.ClickedItem.Name
            Case Me.TS.TDefine1.Name
                dg1.SettingColumns()

            Case Me.TS.TDefine2.Name
                dg2.SettingColumns()

            Case Me.TS.TDefine3.Name


                Dim strFormName As String = Me.GetType.ToString
                DataGridSetting.DataGridSetting.Create.SaveDataGridViewSetting(strFormName, "dg1", dg1)

                DataGridSetting.DataGridSetting.Create.SaveDataGridViewSetting(strFormName, "dg2", dg2)

            Case Me.TS.TDefine4.Name
                ' The copy dialog is modal. Its changes are only seen after RefreshData reloads
                ' the categories.
                Dim Frm As New frmCopy(1)
                Frm.ShowDialog()
                Frm.Dispose()

                Me.RefreshData()

            Case Me.TS.TDefine5.Name
                ' A new row needs a current category. It takes that category code and has no
                ' inventory code, so UpdateCurrentRow won't store it until a code is chosen.
                If dg1.CurrentRow Is Nothing Then Exit Sub
                Dim oInfo As GradeBase.Info = dg1.CurrentRow.DataBoundItem
                ' The cast relies on dg2 having been bound by dg1_CurrentCellChanged.
                Dim oInfos As CustomerVendor.PriceInfoCollection = dg2.DataSource

                Dim newInfo As New CustomerVendor.PriceInfo
                With newInfo
                    .A08_cCusCCode = oInfo.A03_cCode
                End With
                oInfos.Add(newInfo)
                dg2.RebindDataSource()

            Case Me.TS.TDefine6.Name
                If dg1.CurrentRow Is Nothing Then Exit Sub
                If dg2.CurrentRow Is Nothing Then Exit Sub
                Dim oInfo As GradeBase.Info = dg1.CurrentRow.DataBoundItem
                Dim oInfos As CustomerVendor.PriceInfoCollection = dg2.DataSource

                Dim newInfo As New CustomerVendor.PriceInfo
                With newInfo
                    .A08_cCusCCode = oInfo.A03_cCode
                End With
                ' Inserting at the current index puts the new row above the selected one, for
                ' example at position 2 when row 2 is selected.
                oInfos.Insert(dg2.CurrentRow.Index, newInfo)
                dg2.RebindDataSource()

            Case Me.TS.TDefine7.Name
                If dg2.CurrentRow Is Nothing Then Exit Sub
                If Common.Functions.Confirm("确认要删除该行存货价格吗?", "提示") = MsgBoxResult.No Then Exit Sub

                Try
                    Dim oInfos As CustomerVendor.PriceInfoCollection = dg2.DataSource
                    Dim oInfo As CustomerVendor.PriceInfo = dg2.CurrentRow.DataBoundItem

                    Dim oCustomerBLL As New BLL.Base.CustomerVendor
                    ' The row is removed from the grid only if the store reports Success, so a
                    ' failed delete leaves it visible.
                    If oCustomerBLL.DeleteCusCPrice(oInfo.A08_cCusCCode, oInfo.A16_cInvCode) = Common.ExecResult.Success Then
                        oInfos.Remove(oInfo)
                        dg2.RebindDataSource()
                    End If
                Catch ex As Exception
                    Common.Debug.myMsg(ex.Message, "提示")
                End Try

            Case Me.TS.T20_Refresh.Name
                Me.RefreshData()
            Case Me.TS.T21_Exit.Name
                Me.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Holds the category whose prices are shown, so re-entering the same row doesn't reload them.
    ''' </summary>
    Dim oGradeBase As GradeBase.Info
    Private Sub dg1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dg1.CurrentCellChanged
        Try

            If dg1.CurrentRow Is Nothing Then Exit Sub
            ' Compares by object identity, so a rebind with new objects forces a reload even for
            ' the same category code.
            If oGradeBase Is dg1.CurrentRow.DataBoundItem Then Exit Sub

            oGradeBase = dg1.CurrentRow.DataBoundItem
            Dim oCustomerBLL As New BLL.Base.CustomerVendor
            Dim infos As CustomerVendor.PriceInfoCollection = oCustomerBLL.getCusCPrices
            ' Prices are loaded for all categories, then filtered to the category code and sorted
            ' by inventory code.
            infos = infos.byCusC(oGradeBase.A03_cCode)
            Common.ListHelper.Sort(infos, CustomerVendor.PriceInfo.PN.A16_cInvCode)
            ' An empty category still gets one blank row bound to its code, so the user has a row
            ' to type into.
            If infos.Count = 0 Then '没有价格数据
                Dim newinfo As New CustomerVendor.PriceInfo
                With newinfo
                    .A08_cCusCCode = oGradeBase.A03_cCode
                End With
                infos.Add(newinfo)
            End If
            dg2.DataSource = infos
        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
        dg2.EndEdit()
    End Sub

    Private Sub dg2_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dg2.CellBeginEdit
        Dim col As DataGridViewColumn = dg2.Columns(e.ColumnIndex)
        ' Once a row's category and inventory code already exist in storage, its code cell can't
        ' be edited, although the price can still change.
        If col Is colInvCode Then
            Dim priceInfo As CustomerVendor.PriceInfo = CType(dg2.CurrentRow.DataBoundItem, CustomerVendor.PriceInfo)
            Dim oCustomerBLL As New BLL.Base.CustomerVendor
            Dim o As CustomerVendor.PriceInfo = oCustomerBLL.getCusCPrices.byCusC(priceInfo.A08_cCusCCode).byInv(priceInfo.A16_cInvCode)
            If o IsNot Nothing Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub dg2_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg2.CellEndEdit
        Dim col As DataGridViewColumn = dg2.Columns(e.ColumnIndex)
        ' Code edits are skipped here because colInvCode_EndEdit handles them and calls
        ' UpdateCurrentRow itself when needed.
        If col IsNot colInvCode Then
            UpdateCurrentRow()
        End If
    End Sub
    ''' <summary>
    ''' Saves the current price row. If a stored record with the same category and inventory code
    ''' exists, its code and price are overwritten and updated. Otherwise the bound object itself is
    ''' inserted.
    ''' </summary>
    Private Sub UpdateCurrentRow()
        Dim priceInfo As CustomerVendor.PriceInfo = dg2.CurrentRow.DataBoundItem
        ' A blank or whitespace-only code means nothing is saved yet.
        If Microsoft.VisualBasic.Trim(priceInfo.A16_cInvCode) = "" Then Exit Sub
        '如果没有该数据行
        Dim oCustomerBLL As New BLL.Base.CustomerVendor
        Dim storedInfo As CustomerVendor.PriceInfo = oCustomerBLL.getCusCPrices(priceInfo.A08_cCusCCode).byInv(priceInfo.A16_cInvCode)
        If Not storedInfo Is Nothing Then
            storedInfo.A16_cInvCode = priceInfo.A16_cInvCode
            storedInfo.A27_iPrice = priceInfo.A27_iPrice
            oCustomerBLL.UpdatePriceInfo(storedInfo)
        Else
            oCustomerBLL.InsertPriceInfo(priceInfo)
        End If
    End Sub
    Private Sub colInvCode_EndEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim row As DataGridViewRow = dg2.CurrentRow
            Dim priceInfo As CustomerVendor.PriceInfo = CType(row.DataBoundItem, CustomerVendor.PriceInfo)
            ' This local shadows the form's colInvCode field with the sender column, whose Text
            ' holds the chosen code.
            Dim colInvCode As Control.DataGridViewZoomColumn = CType(sender, Control.DataGridViewZoomColumn)
            Dim sInvCode As String = Common.ConvertData.tostr(colInvCode.Text, True)

            Dim oInventoryBLL As New BLL.Base.Inventory
            Dim infos As Inventory.InventoryInfoCollection = oInventoryBLL.getInventoryInfoCollection
            Dim inventoryInfo As Inventory.InventoryInfo = infos.byInvCode(sInvCode)


            Dim oCustomerBLL As New BLL.Base.CustomerVendor
            ' The duplicate check uses the category and the code currently held on the bound row.
            Dim storedInfo As CustomerVendor.PriceInfo = _
            oCustomerBLL.getCusCPrices.byCusC(priceInfo.A08_cCusCCode).byInv(priceInfo.A16_cInvCode)
            If Not storedInfo Is Nothing Then
                MsgBox("该存货价格信息已经存在")
                ' Forcing the inventory to Nothing sends a duplicate down the clearing branch,
                ' which blanks the row's code and inventory fields.
                inventoryInfo = Nothing
            End If

            If Not inventoryInfo Is Nothing Then
                priceInfo.A17_cInvAddCode = inventoryInfo.A02_cInvAddCode
                priceInfo.A18_cInvName = inventoryInfo.A03_cInvName
                priceInfo.A19_cInvStd = inventoryInfo.A04_cInvStd
                priceInfo.A20_cInvCCode = inventoryInfo.A05_cInvCCode
                priceInfo.A21_cInvCName = inventoryInfo.A06_cInvCName
                priceInfo.A22_cDef1_Inv = inventoryInfo.A33_cDef1_Inv
                priceInfo.A23_cDef2_Inv = inventoryInfo.A34_cDef2_Inv
                priceInfo.A24_cDef3_Inv = inventoryInfo.A35_cDef3_Inv
                priceInfo.A25_cComUnitCode = inventoryInfo.A10_cComUnitCode
                priceInfo.A26_cComUnitName = inventoryInfo.A11_cComUnitName
            Else
                priceInfo.A16_cInvCode = ""
                priceInfo.A17_cInvAddCode = ""
                priceInfo.A18_cInvName = ""
                priceInfo.A19_cInvStd = ""
                priceInfo.A20_cInvCCode = ""
                priceInfo.A21_cInvCName = ""
                priceInfo.A22_cDef1_Inv = ""
                priceInfo.A23_cDef2_Inv = ""
                priceInfo.A24_cDef3_Inv = ""
                priceInfo.A25_cComUnitCode = ""
                priceInfo.A26_cComUnitName = ""
            End If
            ' Saving only happens when no stored record was found. Even then, a cleared code makes
            ' UpdateCurrentRow exit without saving, so only a recognised new code leads to an
            ' insert.
            If storedInfo Is Nothing Then
                Me.UpdateCurrentRow()
            End If

            ' The grid is redrawn because the bound object's fields were changed in code.
            dg2.RefreshRow(dg2.CurrentRow.Index)
        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub

End Class
