' Shows a customer list in dg1 and the selected customer's item prices in dg2, and lets the user
' maintain those prices. RefreshData binds dg1, and dg1_CurrentCellChanged loads dg2 from the
' price store whenever the selected customer changes. The field info remembers which customer dg2
' shows. Edits in dg2 are saved immediately: colInvCode_EndEdit fills in item details and rejects
' duplicates, and other cell edits go through UpdateCurrentRow, which updates or inserts. Toolbar
' buttons add, insert and delete rows, save grid layouts, copy prices, refresh and exit.
Imports ChooseForm

Friend Class frmCusPrice

#Region "N_初始化"
    ''' <summary>
    ''' Toolbar labels are, in order: set grid one, set grid two, save layout, copy, add row, insert
    ''' row, delete row.
    ''' </summary>
    Private Sub IniToolStrip()
        Me.TS.T20_Refresh.Visible = True
        Me.TS.T21_Exit.Visible = True

        Me.TS.TDefine1.Visible = True
        Me.TS.TDefine1.Text = "设置表格一"

        Me.TS.TDefine2.Visible = True
        Me.TS.TDefine2.Text = "设置表格二"

        Me.TS.TDefine3.Visible = True
        Me.TS.TDefine3.Text = "保存格式"

        Me.TS.TDefine4.Visible = True
        Me.TS.TDefine4.Text = "复制"

        Me.TS.TDefine5.Visible = True
        Me.TS.TDefine5.Text = "增行"

        Me.TS.TDefine6.Visible = True
        Me.TS.TDefine6.Text = "插行"

        Me.TS.TDefine7.Visible = True
        Me.TS.TDefine7.Text = "删行"

    End Sub

    Private Sub IniDataGridViewColumn_dg1()
        ' dg1 gets its columns from a DataTable built from the Info type while auto-generation is
        ' on. Auto-generation is then switched off, so binding the InfoCollection in RefreshData
        ' reuses these prepared columns instead of rebuilding them.
        Me.dg1.Columns.Clear()

        Me.dg1.ReadOnly = True
        Me.dg1.AllowUserToAddRows = False
        Me.dg1.DataSource = Common.ConvertData.toTable(GetType(Model.Base.CustomerVendor.Info))

        Me.dg1.AutoGenerateColumns = False
        Dim infoPN As Model.Base.CustomerVendor.Info.PropertyName = Model.Base.CustomerVendor.Info.PN
        With infoPN
            ' These four Info columns are taken out of the customer grid; every other Info
            ' property stays visible.
            Me.dg1.Columns.Remove(.A01_Id)
            Me.dg1.Columns.Remove(.A02_bType)
            Me.dg1.Columns.Remove(.A17_iCreLine)
            Me.dg1.Columns.Remove(.A18_iBalance)
        End With

        Dim infoPM As Model.Base.CustomerVendor.Info.PropertyName = Model.Base.CustomerVendor.Info.PM
        With infoPM
            ' Column names are mapped from infoPN to infoPM, and headers are then set from infoPM.
            ' The three Name assignments below therefore address columns by their infoPM names.
            PropertyName.PropertyName.ChangeDataGridViewColumnName(Me.dg1.Columns, infoPN, infoPM)
            PropertyName.PropertyName.ChangeDataGridViewColumnHeader(Me.dg1.Columns, infoPM, infoPM)

            Me.dg1.Columns(.A19_cDef1_DW).Name = "客户自定义项1"
            Me.dg1.Columns(.A20_cDef2_DW).Name = "客户自定义项2"
            Me.dg1.Columns(.A21_cDef3_DW).Name = "客户自定义项3"
        End With

        Define.Define.ChangeDataGridViewColumnByDefine(Me.dg1)

        ' The form's full type name plus the grid name forms the key for the stored layout.
        ' TS_ItemClicked saves layouts under the same key.
        Dim ComponentName As String = Me.GetType.ToString
        DataGridSetting.DataGridSetting.Create.SettingDataGridView(ComponentName, "dg1", Me.dg1)
    End Sub
    Private Sub IniDataGridViewColumn_dg2()
        ' Every price column starts read-only; only the item code and the price are reopened for
        ' editing.
        For Each column As DataGridViewColumn In Me.dg2.Columns
            column.ReadOnly = True
        Next
        Me.colInvCode.ReadOnly = False
        Me.colPrice.ReadOnly = False

        Me.dg2.AllowUserToAddRows = False
        Me.dg2.AutoGenerateColumns = False


        ' dg2 columns are bound by hand to PriceInfo properties, because auto-generation is off
        ' for this grid.
        With Model.Base.CustomerVendor.PriceInfo.PN
            Me.colInvCode.DataPropertyName = .A16_cInvCode
            Me.colInvAddCode.DataPropertyName = .A17_cInvAddCode
            Me.colInvName.DataPropertyName = .A18_cInvName
            Me.colInvStd.DataPropertyName = .A19_cInvStd
            Me.colInvCCode.DataPropertyName = .A20_cInvCCode
            Me.colInvCName.DataPropertyName = .A21_cInvCName
            Me.colDef1.DataPropertyName = .A22_cDef1_Inv
            Me.colDef2.DataPropertyName = .A23_cDef2_Inv
            Me.colDef3.DataPropertyName = .A24_cDef3_Inv
            Me.colUnitCode.DataPropertyName = .A25_cComUnitCode
            Me.colUnitName.DataPropertyName = .A26_cComUnitName
            Me.colPrice.DataPropertyName = .A27_iPrice
        End With

        Me.dg2.ChangeColumnNameAsHeader()
        Define.Define.ChangeDataGridViewColumnByDefine(Me.dg2)
        Dim ComponentName As String = Me.GetType.ToString
        DataGridSetting.DataGridSetting.Create.SettingDataGridView(ComponentName, "dg2", Me.dg2)
    End Sub
    Private Sub IniDataGridViewColumn()
        Me.IniDataGridViewColumn_dg1()
        Me.IniDataGridViewColumn_dg2()
    End Sub
    Private Sub AddHandlers()
        ' Connects colInvCode to the inventory chooser. Its EndEdit event runs colInvCode_EndEdit,
        ' which fills the rest of the row.
        ChooseForm.Base.Inventory.addHandlers(Me.colInvCode, ChooseForm.ShowWay.FormWin, True)
        AddHandler colInvCode.EndEdit, AddressOf colInvCode_EndEdit
    End Sub

    Private Sub RefreshData()
        Try
            ' Only the customers returned for the logged-in user are listed. Any failure is shown
            ' as a message, and the grid keeps its previous data.
            Dim clt As Model.Base.CustomerVendor.InfoCollection = DataPower.Power.Create.getCustomer(User.LoginInfo.UserName)
            Me.dg1.DataSource = clt
        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub

    Private Sub frmCusPrice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Handlers and columns must be in place before RefreshData binds dg1. Selecting a dg1 row
        ' then drives dg2 through dg1_CurrentCellChanged.
        Me.AddHandlers()
        Me.IniToolStrip()
        Me.IniDataGridViewColumn()

        Me.RefreshData()

    End Sub


#End Region

    Private Sub TS_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TS.ItemClicked
        ' Commits any pending dg2 edit before a toolbar action runs. The edit then passes through
        ' the CellEndEdit save path before rows are added, removed or reloaded.
        Me.dg2.EndEdit()
        Select Case e.ClickedItem.Name
            Case Me.TS.TDefine1.Name
                Me.dg1.SettingColumns()
            Case Me.TS.TDefine2.Name
                Me.dg2.SettingColumns()
            Case Me.TS.TDefine3.Name

                Dim ComponentName As String = Me.GetType.ToString
                DataGridSetting.DataGridSetting.Create.SaveDataGridViewSetting(ComponentName, "dg1", Me.dg1)
                DataGridSetting.DataGridSetting.Create.SaveDataGridViewSetting(ComponentName, "dg2", Me.dg2)
                Return
            Case Me.TS.TDefine4.Name   '复制单价

                Dim f As New frmCopy( _
                ChooseForm.CopyType.价格表)
                f.ShowDialog()
                f.Dispose()

                ' Reloads the customer list once the copy dialog closes, so copied prices can be
                ' picked up.
                Me.RefreshData()

            Case Me.TS.TDefine5.Name  '增行
                ' A new row gets the selected customer's code and is appended to dg2's collection.
                ' It is not written to the store until it receives an item code.
                If Me.dg1.CurrentRow Is Nothing Then Exit Sub
                Dim info As Model.Base.CustomerVendor.Info = Me.dg1.CurrentRow.DataBoundItem

                Dim clt As Model.Base.CustomerVendor.PriceInfoCollection = Me.dg2.DataSource
                Dim pinfo As New Model.Base.CustomerVendor.PriceInfo
                pinfo.A02_cCusCode = info.A03_cDWCode
                clt.Add(pinfo)
                Me.dg2.RebindDataSource()


            Case Me.TS.TDefine6.Name  '插行
                If Me.dg1.CurrentRow Is Nothing Then Exit Sub
                If Me.dg2.CurrentRow Is Nothing Then Exit Sub

                Dim info As Model.Base.CustomerVendor.Info = Me.dg1.CurrentRow.DataBoundItem

                Dim clt As Model.Base.CustomerVendor.PriceInfoCollection = Me.dg2.DataSource
                Dim pinfo As New Model.Base.CustomerVendor.PriceInfo
                pinfo.A02_cCusCode = info.A03_cDWCode
                ' The new row goes at the current row's index, so the current row and the rows
                ' below it move down by one.
                clt.Insert(Me.dg2.CurrentRow.Index, pinfo)

                Me.dg2.RebindDataSource()
            Case Me.TS.TDefine7.Name   '删行
                If Me.dg2.CurrentRow Is Nothing Then Exit Sub
                ' The stored price is deleted first, keyed by customer code and item code. The row
                ' leaves the grid only when the delete returns Success, so a failed delete leaves
                ' the grid unchanged.
                If Common.Functions.Confirm( _
                "确认要删除该行存货价格吗?", "提示") = MsgBoxResult.No Then Return

                Try
                    Dim clt As Model.Base.CustomerVendor.PriceInfoCollection = Me.dg2.DataSource
                    Dim pinfo As Model.Base.CustomerVendor.PriceInfo = Me.dg2.CurrentRow.DataBoundItem
                    Dim blltemp As New BLL.Base.CustomerVendor

                    Dim r As Common.ExecResult = blltemp.DeleteCusPrice(pinfo.A02_cCusCode, pinfo.A16_cInvCode)
                    If r = Common.ExecResult.Success Then
                        clt.Remove(pinfo)
                        Me.dg2.RebindDataSource()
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

    Private Sub dg1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dg1.CurrentCellChanged
        Try
            If Me.dg1.CurrentRow Is Nothing Then Return


            ' Compares by reference, so moving between cells of the same customer row does not
            ' reload dg2.
            If Me.info Is Me.dg1.CurrentRow.DataBoundItem Then Return

            Me.info = Me.dg1.CurrentRow.DataBoundItem


            Dim blltemp As New BLL.Base.CustomerVendor

            ' All prices are fetched, narrowed to this customer and sorted by item code.
            Dim clt As Model.Base.CustomerVendor.PriceInfoCollection = blltemp.getCusPrices
            clt = clt.byCus(Me.info.A03_cDWCode)
            Common.ListHelper.Sort(clt, Model.Base.CustomerVendor.PriceInfo.PN.A16_cInvCode)

            ' A customer with no prices gets one blank row carrying its code. Users cannot add
            ' rows in dg2 directly, so this gives them a row to type into.
            If clt.Count = 0 Then
                Dim pinfo As New Model.Base.CustomerVendor.PriceInfo
                pinfo.A02_cCusCode = Me.info.A03_cDWCode
                clt.Add(pinfo)
            End If

            Me.dg2.DataSource = clt
        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' The customer whose prices dg2 currently shows; dg1_CurrentCellChanged uses it to detect a
    ''' change of selection.
    ''' </summary>
    Private info As Model.Base.CustomerVendor.Info

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
        ' Flushes an unfinished dg2 edit after the form closes.
        Me.dg2.EndEdit()

    End Sub


#Region "dg2"

    Private Sub dg2_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dg2.CellBeginEdit
        Dim column As DataGridViewColumn = Me.dg2.Columns(e.ColumnIndex)
        ' Once a row's item code exists in the store for its customer, the code cell is locked and
        ' only the price can change.
        If column Is colInvCode Then
            Dim pinfo As Model.Base.CustomerVendor.PriceInfo = Me.dg2.CurrentRow.DataBoundItem
            Dim blltemp As New BLL.Base.CustomerVendor
            Dim storedInfo As Model.Base.CustomerVendor.PriceInfo = blltemp.getCusPrices.byCus(pinfo.A02_cCusCode).byInv( _
            pinfo.A16_cInvCode)
            If Not storedInfo Is Nothing Then
                e.Cancel = True
                Return
            End If
        End If
    End Sub
    Private Sub dg2_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg2.CellEndEdit
        Dim column As DataGridViewColumn = Me.dg2.Columns(e.ColumnIndex)
        ' Item-code edits are saved by colInvCode_EndEdit instead, after the code has been checked
        ' and the details filled.
        If column IsNot colInvCode Then
            UpdateCurrentRow()
        End If
    End Sub

    Private Sub UpdateCurrentRow()
        Dim pinfo As Model.Base.CustomerVendor.PriceInfo = Me.dg2.CurrentRow.DataBoundItem
        ' Rows without an item code are never saved. For example, a price typed on a blank row is
        ' only stored once an item code is chosen; colInvCode_EndEdit then calls this method and
        ' inserts the row with that price.
        If Trim(pinfo.A16_cInvCode) = "" Then Return
        Dim blltemp As New BLL.Base.CustomerVendor
        Dim storedInfo As Model.Base.CustomerVendor.PriceInfo = blltemp.getCusPrices(pinfo.A02_cCusCode).byInv(pinfo.A16_cInvCode)

        If Not storedInfo Is Nothing Then
            '更新
            storedInfo.A16_cInvCode = pinfo.A16_cInvCode
            ' Only the code and price are copied onto the stored record; its other fields keep
            ' their stored values.
            storedInfo.A27_iPrice = pinfo.A27_iPrice
            blltemp.UpdatePriceInfo(storedInfo)

        Else
            '插入
            blltemp.InsertPriceInfo(pinfo)

        End If
    End Sub

    Private Sub colInvCode_EndEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim currow As DataGridViewRow = Me.dg2.CurrentRow
            Dim pinfo As Model.Base.CustomerVendor.PriceInfo = currow.DataBoundItem

            Dim col As Control.DataGridViewZoomColumn = sender
            ' The chosen item code is read from the column's text and looked up in the full
            ' inventory list.
            Dim invcode As String = Common.ConvertData.tostr(col.Text, True)

            Dim blltemp As New BLL.Base.Inventory
            Dim clt As Model.Base.Inventory.InventoryInfoCollection = blltemp.getInventoryInfoCollection
            Dim invInfo As Model.Base.Inventory.InventoryInfo = clt.byInvCode(invcode)
            Dim bllC As New BLL.Base.CustomerVendor
            Dim storedInfo As Model.Base.CustomerVendor.PriceInfo = bllC.getCusPrices.byCus(pinfo.A02_cCusCode).byInv( _
            pinfo.A16_cInvCode)
            ' A price that already exists for this customer and item is refused: invInfo is
            ' cleared, so the branch below blanks the code and all item details.
            If storedInfo IsNot Nothing Then
                MsgBox("该存货价格信息已经存在")
                invInfo = Nothing
            End If

            If invInfo IsNot Nothing Then
                pinfo.A17_cInvAddCode = invInfo.A02_cInvAddCode
                pinfo.A18_cInvName = invInfo.A03_cInvName
                pinfo.A19_cInvStd = invInfo.A04_cInvStd
                pinfo.A20_cInvCCode = invInfo.A05_cInvCCode
                pinfo.A21_cInvCName = invInfo.A06_cInvCName
                pinfo.A22_cDef1_Inv = invInfo.A33_cDef1_Inv
                pinfo.A23_cDef2_Inv = invInfo.A34_cDef2_Inv
                pinfo.A24_cDef3_Inv = invInfo.A35_cDef3_Inv
                pinfo.A25_cComUnitCode = invInfo.A10_cComUnitCode
                pinfo.A26_cComUnitName = invInfo.A11_cComUnitName
            Else
                pinfo.A16_cInvCode = ""
                pinfo.A17_cInvAddCode = ""
                pinfo.A18_cInvName = ""
                pinfo.A19_cInvStd = ""
                pinfo.A20_cInvCCode = ""
                pinfo.A21_cInvCName = ""
                pinfo.A22_cDef1_Inv = ""
                pinfo.A23_cDef2_Inv = ""
                pinfo.A24_cDef3_Inv = ""
                pinfo.A25_cComUnitCode = ""
                pinfo.A26_cComUnitName = ""
            End If


            ' A row that was blanked has an empty code, so UpdateCurrentRow returns without
            ' saving. A valid new code is inserted, or updated if the store already has that
            ' price.
            If storedInfo Is Nothing Then Me.UpdateCurrentRow()

            ' The row's properties were changed on the bound object directly, so the row is
            ' redrawn to show them.
            Me.dg2.RefreshRow(Me.dg2.CurrentRow.Index)
        Catch ex As Exception
            Common.Debug.myMsg(ex.Message, "提示")
        End Try
    End Sub

#End Region

End Class
