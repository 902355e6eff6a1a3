Imports Model.Base.CustomerVendor

''' <summary> Editing prices in the three forms, choosers, data rights and copying. </summary>
Public Class EditTests
    Inherits FormTest

    ''' <summary>
    ''' Joins the first cell of every row with commas; a row whose first cell is empty adds an empty
    ''' entry, so one blank row gives "" and a code followed by a blank row gives "I01,".
    ''' </summary>
    Private Shared Function Codes(ByVal dg As DataGridView) As String
        Return String.Join(",", dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value))
    End Function

    ''' <summary> In the chooser, makes the row that shows code current. </summary>
    Private Shared Sub Choose(ByVal chooser As Form, ByVal code As String)
        Dim dg As DataGridView = chooser.Controls("grid")
        ' Single needs exactly one row with a cell equal to code, so the chooser must list that
        ' code once; the cell value is compared as an object, so a non-string value never matches.
        dg.CurrentCell = dg.Rows.Cast(Of DataGridViewRow)().Single(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(c) code.Equals(c.Value))).Cells(0)
    End Sub

    <Fact>
    Public Sub PickingAnOwnerShowsItsPrices()
        UseData(Base & PriceRow("A10_cVenCode", "V01", "I01", 1) & PriceRow("A10_cVenCode", "V01", "I02", 2))
        Dim f As Form = Open(0)
        Dim dg1 As DataGridView = Grid(f, "dg1"), dg2 As DataGridView = Grid(f, "dg2")
        Assert.Equal("I01,I02", Codes(dg2))
        ' Making V02, the second vendor row, current must reload dg2 for that owner.
        dg1.CurrentCell = dg1(0, 1)
        ' V02 has no prices: one blank row carrying its code
        Assert.Equal("", Codes(dg2))
        Assert.Equal("V02", CType(dg2.Rows(0).DataBoundItem, PriceInfo).A10_cVenCode)
    End Sub

    <Fact>
    Public Sub RightsListOnlyGrantedOwners()
        ' After the replacement demo's grants are C01, C02, V01 and C03; the customer list is
        ' still expected to be C01,C02, and a user with no grants sees no owners at all.
        UseData(Base.Replace("<cDWCode>V02</cDWCode>", "<cDWCode>V03</cDWCode>"))
        Assert.Equal("C01,C02", Codes(Grid(Open(1), "dg1")))
        Assert.Equal("V01", Codes(Grid(Open(0), "dg1")))
        User.LoginInfo.UserName = "other"
        Assert.Equal("", Codes(Grid(Open(1), "dg1")))
    End Sub

    <Fact>
    Public Sub TypedItemFillsInAndTypedPriceIsStored()
        UseData(Base)
        Dim dg2 As DataGridView = Grid(Open(1), "dg2")
        ' Typing a code into the blank first row fills name and unit from the Inventory row and
        ' stores a price of 0 at once; the typed price then overwrites that stored row.
        Type(dg2, 0, "存货编码", "I01")
        Assert.Equal("螺丝", dg2("存货名称", 0).Value)
        Assert.Equal("个", dg2("单位名称", 0).Value)
        Assert.Equal("C01/I01=0", Prices())
        Type(dg2, 0, "单价", "4.5")
        Assert.Equal("C01/I01=4.5", Prices())
    End Sub

    <Fact>
    Public Sub ItemTheOwnerHasIsRefusedAndItsCodeCannotBeEdited()
        UseData(Base & PriceRow("A08_cCusCCode", "01", "I01", 2))
        Dim f As Form = Open(2)
        Dim dg2 As DataGridView = Grid(f, "dg2")
        dg2.CurrentCell = dg2(0, 0)
        ' The code cell of a stored row is read-only, so BeginEdit returns False.
        Assert.False(dg2.BeginEdit(True))
        Click(f, "TDefine5")
        Answer("OK")
        ' I01 is already priced for this owner: one message is answered, the new row's code and
        ' name stay empty, and the store keeps only the one price.
        Type(dg2, 1, "存货编码", "I01")
        Assert.Single(Answered)
        Assert.Equal("I01,", Codes(dg2))
        Assert.Equal("", dg2("存货名称", 1).Value)
        Assert.Equal("01/I01=2", Prices())
    End Sub

    <Fact>
    Public Sub ChosenItemLandsAsIfTyped()
        UseData(Base)
        Dim f As Form = Open(2)
        Dim dg2 As DataGridView = Grid(f, "dg2")
        ' a double-click on the code cell, then F2 in the cell's editing box
        Answer("确定", Sub(m) Choose(m, "I02"))
        Dim cell As Drawing.Rectangle = dg2.GetCellDisplayRectangle(0, 0, False)
        ' A click count of 2 makes OnMouseDown act as a double-click; the point is 5 pixels inside
        ' the cell's displayed rectangle, so the hit test lands on cell (0,0).
        Raise(dg2, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 2, cell.X + 5, cell.Y + 5, 0))
        Click(f, "TDefine5")
        dg2.CurrentCell = dg2(0, 1)
        dg2.BeginEdit(True)
        Answer("确定", Sub(m) Choose(m, "I01"))
        Raise(dg2.EditingControl, "OnKeyDown", New KeyEventArgs(Keys.F2))
        Assert.Equal({"选择", "选择"}, Answered)
        Assert.Equal("螺母", dg2("存货名称", 0).Value)
        Assert.Equal("螺丝", dg2("存货名称", 1).Value)
        ' Chosen items are stored with price 0, as typed ones are.
        Assert.Equal("01/I01=0 01/I02=0", Prices())
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheRowAfterYes()
        UseData(Base & PriceRow("A02_cCusCode", "C01", "I01", 1) & PriceRow("A02_cCusCode", "C01", "I02", 2))
        Dim f As Form = Open(1)
        Dim dg2 As DataGridView = Grid(f, "dg2")
        ' The first delete is answered No and must leave both rows; only the second, answered Yes,
        ' removes the current row 0, which is I01.
        Answer("No")
        Click(f, "TDefine7")
        Answer("Yes")
        Click(f, "TDefine7")
        Assert.Equal("I02", Codes(dg2))
        Assert.Equal("C01/I02=2", Prices())
    End Sub

    <Theory>
    <InlineData(0, "A10_cVenCode", "V01", "V02")>
    <InlineData(1, "A02_cCusCode", "C01", "C02")>
    <InlineData(2, "A08_cCusCCode", "01", "0102")>
    Public Sub CopyAddsTheSourceItemsTheTargetLacks(ByVal id As Integer, ByVal owner As String, ByVal source As String, ByVal target As String)
        ' The target already has I01 at 9, so the copy should add only I02 at the source's price 2
        ' and leave the target's I01 alone.
        UseData(Base & PriceRow(owner, source, "I01", 1) & PriceRow(owner, source, "I02", 2) & PriceRow(owner, target, "I01", 9))
        Dim f As Form = Open(id)
        Dim copy As Form = Nothing
        ' The copy window gets the target typed into txtCode2, then a double-click on the text box
        ' inside txtCode1 opens the chooser that sets the source.
        Answer("复制(&C)", Sub(m)
                             copy = m
                             m.Controls("txtCode2").Text = target
                             Raise(m.Controls("txtCode1").Controls.OfType(Of TextBox)().Single(), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                         End Sub)
        Answer("确定", Sub(m) Choose(m, source))
        Answer("OK")
        Answer("关闭(&Q)")
        Click(f, "TDefine4")
        ' The copy window is answered twice: after the message it is still open and modal, so the
        ' idle handler hands it the queued close answer.
        Assert.Equal({"复制", "选择", "提示", "复制"}, Answered)
        Assert.True(copy.IsDisposed)
        Assert.Equal(String.Format("{0}/I01=1 {0}/I02=2 {1}/I01=9 {1}/I02=2", source, target), Prices())
    End Sub

    <Theory>
    <InlineData("", "C02")>
    <InlineData("C01", "")>
    <InlineData("C01", "C01")>
    Public Sub CopyNeedsTwoDifferentOwners(ByVal source As String, ByVal target As String)
        ' An empty source, an empty target or the same owner on both sides each bring one message
        ' and leave the store as it was.
        UseData(Base & PriceRow("A02_cCusCode", "C01", "I01", 1))
        Dim f As Form = Open(1)
        Answer("复制(&C)", Sub(m)
                             m.Controls("txtCode1").Text = source
                             m.Controls("txtCode2").Text = target
                         End Sub)
        Answer("OK")
        Answer("关闭(&Q)")
        Click(f, "TDefine4")
        Assert.Equal({"复制", "提示", "复制"}, Answered)
        Assert.Equal("C01/I01=1", Prices())
    End Sub

End Class
