Imports Control

''' <summary> The three price forms' toolbar and grids. </summary>
Public Class GridTests
    Inherits FormTest

    ''' <summary>
    ''' Lists the visible columns' header texts in display order, so both hidden columns and
    ''' reordering show in the string.
    ''' </summary>
    Private Shared Function Headers(ByVal dg As DataGridView) As String
        Return String.Join(",", dg.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.HeaderText))
    End Function

    <Theory>
    <InlineData(0, "单位编码,单位分类编码,单位自定义项1,单位自定义项2,单位自定义项3")>
    <InlineData(1, "单位编码,单位分类编码,客户一,单位自定义项2,单位自定义项3")>
    <InlineData(2, "客户分类编码,客户分类名称,末级")>
    Public Sub FormOpensWithToolbarAndCaptions(ByVal id As Integer, ByVal dg1Headers As String)
        ' The two Define rows carry captions for 存货自定义项1 and 客户自定义项1; the expected headers show
        ' each caption replacing that name, the customer one only in form 1's dg1.
        UseData(Base & "<Define><cName>存货自定义项1</cName><cCaption>颜色</cCaption></Define><Define><cName>客户自定义项1</cName><cCaption>客户一</cCaption></Define>")
        Dim f As Form = Open(id)
        Dim ts As MyToolStrip = f.Controls("TS")
        ' Only Available items are joined, so items hidden on these forms do not appear.
        Assert.Equal("设置表格一,设置表格二,保存格式,复制,增行,插行,删行,刷新,退出", String.Join(",", ts.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Available).Select(Function(i) i.Text)))
        Assert.Equal(dg1Headers, Headers(Grid(f, "dg1")))
        Assert.Equal("存货编码,存货代码,存货名称,规格型号,存货分类编码,存货分类名称,颜色,存货自定义项2,存货自定义项3,单位编码,单位名称,单价", Headers(Grid(f, "dg2")))
    End Sub

    <Fact>
    Public Sub SavedLayoutComesBackInThatFormOnly()
        UseData(Base)
        Dim f As Form = Open(1)
        ' Unchecks the twelfth entry in the layout list, which by dg2's header order is 单价;
        ' TDefine3 then saves the layout.
        Answer("确定", Sub(m) CType(m.Controls("list"), CheckedListBox).SetItemChecked(11, False))
        Click(f, "TDefine2")
        Grid(f, "dg1").Columns("单位分类编码").Width = 150
        Click(f, "TDefine3")
        Click(f, "T21_Exit")
        Assert.False(f.Visible)
        f = Open(1)
        Assert.False(Grid(f, "dg2").Columns("单价").Visible)
        Assert.Equal(150, Grid(f, "dg1").Columns("单位分类编码").Width)
        ' Form 0 keeps 单价 visible, so the saved layout belongs to form 1 only.
        Assert.True(Grid(Open(0), "dg2").Columns("单价").Visible)
        ' Only the layout dialog opens; saving and exiting ask nothing.
        Assert.Equal({"设置表格"}, Answered)
    End Sub

    <Fact>
    Public Sub AddAndInsertPutBlankRowsCarryingTheOwner()
        UseData(Base & PriceRow("A08_cCusCCode", "0102", "I01", 1) & PriceRow("A08_cCusCCode", "0102", "I02", 2))
        Dim f As Form = Open(2)
        Dim dg1 As MyDataGridView = Grid(f, "dg1"), dg2 As MyDataGridView = Grid(f, "dg2")
        ' With row 1 of dg1 current, Add appends a blank row (I01, I02, blank), then Insert above
        ' row 1 gives I01, blank, I02, blank; every row must carry 0102.
        dg1.CurrentCell = dg1(0, 1)
        Click(f, "TDefine5")
        dg2.CurrentCell = dg2(0, 1)
        Click(f, "TDefine6")
        Dim rows = dg2.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.DataBoundItem, Model.Base.CustomerVendor.PriceInfo))
        Assert.Equal({"I01", Nothing, "I02", Nothing}, rows.Select(Function(p) p.A16_cInvCode))
        Assert.All(rows, Sub(p) Assert.Equal("0102", p.A08_cCusCCode))
    End Sub

    <Fact>
    Public Sub RefreshReloadsTheOwners()
        UseData(Base)
        Dim f As Form = Open(1)
        ' The store is rewritten after the form opened, so only a reread on refresh can change the
        ' row count.
        UseData(Base & "<DataPower><cUserName>demo</cUserName><cDWCode>C03</cDWCode></DataPower>")
        Click(f, "T20_Refresh")
        Assert.Equal(3, Grid(f, "dg1").Rows.Count)
    End Sub

    <Fact>
    Public Sub RenamingPassesOverAbsentColumns()
        Dim dg As New DataGridView
        ' Only A03_cCode has a column; the other names in Info.PN are passed over without error.
        dg.Columns.Add("A03_cCode", "")
        PropertyName.PropertyName.ChangeDataGridViewColumnName(dg.Columns, Model.Base.GradeBase.Info.PN, New Model.Base.GradeBase.Info.PropertyName With {.A03_cCode = "编码"})
        Assert.Equal("编码", dg.Columns(0).Name)
    End Sub

End Class
