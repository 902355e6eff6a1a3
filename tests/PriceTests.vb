Imports CusVenPrice
Imports Model.Base.CustomerVendor

''' <summary> Price's look-ups and forms, and the store and list rules they rest on. </summary>
Public Class PriceTests
    Inherits StoreTest

    ''' <summary> Runs the example host with args in the store's folder and gives what it prints. </summary>
    Private Shared Function Host(ByVal args As String) As String
        ' Example.exe must sit beside the test assembly; with no WorkingDirectory set, it inherits
        ' the test's current directory and so reads this test's Data.xml.
        Dim exe As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(PriceTests).Assembly.Location), "Example.exe")
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output As String = p.StandardOutput.ReadToEnd().Trim()
        ' Output is read to the end before WaitForExit, so a full redirected pipe cannot block the
        ' child while the test waits.
        p.WaitForExit()
        Return output
    End Function

    <Fact>
    Public Sub HostPrintsCustomerAndVendorPrices()
        UseData(Base & PriceRow("A02_cCusCode", "C01", "I01", 2.8) & PriceRow("A10_cVenCode", "V01", "I01", 1.2))
        ' The output is trimmed, so only the printed price is compared.
        Assert.Equal("2.8", Host("cus C01 I01"))
        Assert.Equal("1.2", Host("ven V01 I01"))
    End Sub

    <Fact>
    Public Sub VendorPriceMissingOrZeroFallsBackToStandardCost()
        ' V02's stored 0 counts as missing, like V01's absent I02 row; both fall back to the
        ' item's A22_iCost, 1.5 for I01 and 0.5 for I02.
        UseData(Base & PriceRow("A10_cVenCode", "V01", "I01", 1.2) & PriceRow("A10_cVenCode", "V02", "I01", 0))
        Assert.Equal(1.2, Price.getVenPrice("V01", "I01"))
        Assert.Equal(0.5, Price.getVenPrice("V01", "I02"))
        Assert.Equal(1.5, Price.getVenPrice("V02", "I01"))
    End Sub

    <Fact>
    Public Sub CustomerPriceFallsBackToMostSpecificCategoryThenListPrice()
        UseData(Base & PriceRow("A02_cCusCode", "C01", "I01", 2.8) & PriceRow("A02_cCusCode", "C02", "I01", 0) &
                PriceRow("A08_cCusCCode", "01", "I02", 0.9) & PriceRow("A08_cCusCCode", "0102", "I02", 0.8) & PriceRow("A08_cCusCCode", "0103", "I01", 7))
        Assert.Equal(2.8, Price.getCusPrice("C01", "I01"))
        ' C01 is in 0102: 0102's price beats 01's
        Assert.Equal(0.8, Price.getCusPrice("C01", "I02"))
        Assert.Equal(0.9, Price.getCusPrice("C02", "I02"))
        ' C02's 0 counts as missing, and 0103 is no prefix of 01: the list price
        Assert.Equal(3, Price.getCusPrice("C02", "I01"))
        ' An unknown item has no price row and no list price, so 0 comes back.
        Assert.Equal(0, Price.getCusPrice("C01", "X"))
    End Sub

    <Fact>
    Public Sub CreatePriceFormGivesEachListedForm()
        Assert.Equal("供应商价格表", Price.CreatePriceForm(Forms.A01供应商价格表).Text)
        Assert.Equal("客户价格表", Price.CreatePriceForm(Forms.A02客户价格表).Text)
        Assert.Equal("客户分类价格表", Price.CreatePriceForm(Forms.A03客户分类价格表).Text)
        ' An id outside the three listed forms gives Nothing rather than an exception.
        Assert.Null(Price.CreatePriceForm(3))
    End Sub

    <Fact>
    Public Sub PriceWritesHoldInANewRead()
        UseData(Base & PriceRow("A02_cCusCode", "C01", "I01", 2.8) & PriceRow("A10_cVenCode", "V01", "I01", 1.2) & PriceRow("A08_cCusCCode", "01", "I01", 2))
        ' Each write goes through the business object into Data.xml, so Prices() reads the stored
        ' state.
        Dim bll As New BLL.Base.CustomerVendor
        Assert.Equal(Common.ExecResult.Success, bll.InsertPriceInfo(New PriceInfo With {.A02_cCusCode = "C01", .A16_cInvCode = "I02", .A27_iPrice = 1}))
        Dim p As PriceInfo = bll.getCusPrices("C01").byInv("I01")
        p.A27_iPrice = 2.5
        Assert.Equal(Common.ExecResult.Success, bll.UpdatePriceInfo(p))
        Assert.Equal(Common.ExecResult.Success, bll.DeleteVenPrice("V01", "I01"))
        ' Deleting a category price that was never stored reports Failure.
        Assert.Equal(Common.ExecResult.Failure, bll.DeleteCusCPrice("01", "I02"))
        Assert.Equal("01/I01=2 C01/I01=2.5 C01/I02=1", Prices())
        ' Without a code, getCusPrices returns only rows keyed by customer, so C01's two rows and
        ' not the vendor or category rows.
        Assert.Equal(2, bll.getCusPrices().Count)
        Assert.Equal(2.5, bll.getCusPrices("C01").byInv("I01").A27_iPrice)
    End Sub

    <Fact>
    Public Sub ListHelperFiltersAndSortsByDataViewExpressions()
        Dim list As New PriceInfoCollection
        For Each c As String In {"01", "0102", "02", "0103"}
            list.Add(New PriceInfo With {.A08_cCusCCode = c, .A16_cInvCode = "I1"})
        Next
        list.Add(New PriceInfo With {.A08_cCusCCode = "0102", .A16_cInvCode = "I2"})
        ' Keeps rows whose category code, followed by %, matches 010203 and whose item is I1: 01
        ' and 0102 pass, 02 and 0103 fail, and the I2 row is dropped; the descending sort then
        ' puts 0102 first.
        Common.ListHelper.Filter(list, "'010203' like A08_cCusCCode+'%' and A16_cInvCode='I1'")
        Common.ListHelper.Sort(list, "A08_cCusCCode Desc")
        Assert.Equal({"0102", "01"}, list.Select(Function(p) p.A08_cCusCCode))
    End Sub

End Class
