Imports Model.Base.CustomerVendor
Imports Common

Namespace BLL.Base

    ''' <summary> 客户供应商及其价格 </summary>
    Public Class CustomerVendor

        ''' <summary>
        ''' Each call reads the whole Price table again through Store.Read, so every getter below
        ''' returns objects of its own rather than ones shared with an earlier call. Changes to
        ''' these objects reach the file only when they are passed back to InsertPriceInfo or
        ''' UpdatePriceInfo.
        ''' </summary>
        Private Function Prices(ByVal match As Predicate(Of PriceInfo)) As PriceInfoCollection
            Dim all As New PriceInfoCollection
            all.AddRange(Store.Read(Of PriceInfo)())
            ' This Where is PriceInfoCollection's own method, which an instance method takes over
            ' LINQ's extension, so the result stays a PriceInfoCollection.
            Return all.Where(match)
        End Function

        ''' <summary> 全部供应商价格 </summary>
        Public Function getVenPrices() As PriceInfoCollection
            ' VB's string = and <> treat Nothing as "". A row whose vendor code is missing is left
            ' as Nothing by Store.Read, so it counts as not a vendor price, just like a row whose
            ' vendor code is empty.
            Return Prices(Function(p) p.A10_cVenCode <> "")
        End Function

        Public Function getVenPrices(ByVal venCode As String) As PriceInfoCollection
            ' This narrows the vendor prices to one vendor. For venCode "V01", only rows whose
            ' A10_cVenCode is "V01" are kept.
            Return getVenPrices().byVen(venCode)
        End Function

        ''' <summary> 全部客户价格 </summary>
        Public Function getCusPrices() As PriceInfoCollection
            Return Prices(Function(p) p.A02_cCusCode <> "")
        End Function

        Public Function getCusPrices(ByVal cusCode As String) As PriceInfoCollection
            Return getCusPrices().byCus(cusCode)
        End Function

        ''' <summary> 全部客户分类价格 </summary>
        Public Function getCusCPrices() As PriceInfoCollection
            Return Prices(Function(p) p.A08_cCusCCode <> "")
        End Function

        Public Function getCusCPrices(ByVal cusCCode As String) As PriceInfoCollection
            Return getCusCPrices().byCusC(cusCCode)
        End Function

        Private Function Units(ByVal vendor As Boolean) As InfoCollection
            Dim r As New InfoCollection
            ' The A02_bType flag splits the one CustomerVendor table: True rows are vendors and
            ' False rows are customers.
            r.AddRange(Store.Read(Of Info)().FindAll(Function(i) i.A02_bType = vendor))
            Return r
        End Function

        Public Function getCustomers() As InfoCollection
            Return Units(False)
        End Function

        Public Function getVendors() As InfoCollection
            Return Units(True)
        End Function

        ''' <summary>
        ''' The row is appended without looking for an existing row with the same unit and
        ''' inventory. A second row for the same pair can therefore exist, and UpdatePriceInfo
        ''' changes only the first of them.
        ''' </summary>
        Public Function InsertPriceInfo(ByVal p As PriceInfo) As ExecResult
            Dim all As List(Of PriceInfo) = Store.Read(Of PriceInfo)()
            all.Add(p)
            Store.Write(all)
            Return ExecResult.Success
        End Function

        ''' <summary> 以 p 更新同一单位同一存货的价格 </summary>
        Public Function UpdatePriceInfo(ByVal p As PriceInfo) As ExecResult
            Dim all As List(Of PriceInfo) = Store.Read(Of PriceInfo)()
            ' The key is all three unit codes plus the inventory code, with Nothing matching "".
            ' For example, p with customer "C01", inventory "I01" and empty other codes replaces
            ' the C01 price for I01. It does not replace a vendor row for I01.
            Dim i As Integer = all.FindIndex(Function(s) s.A02_cCusCode = p.A02_cCusCode AndAlso s.A08_cCusCCode = p.A08_cCusCCode AndAlso
                                                 s.A10_cVenCode = p.A10_cVenCode AndAlso s.A16_cInvCode = p.A16_cInvCode)
            ' When no row matches, nothing is written, and Failure tells the caller the price must
            ' be inserted instead.
            If i < 0 Then Return ExecResult.Failure
            all(i) = p
            Store.Write(all)
            Return ExecResult.Success
        End Function

        Private Function Delete(ByVal match As Predicate(Of PriceInfo)) As ExecResult
            Dim all As List(Of PriceInfo) = Store.Read(Of PriceInfo)()
            ' RemoveAll removes every matching row, duplicates included, and returns how many it
            ' removed. A count of zero skips the file write.
            If all.RemoveAll(match) = 0 Then Return ExecResult.Failure
            Store.Write(all)
            Return ExecResult.Success
        End Function

        Public Function DeleteVenPrice(ByVal venCode As String, ByVal invCode As String) As ExecResult
            ' Only the vendor code and the inventory code are compared. Customer and class codes
            ' on the row play no part.
            Return Delete(Function(p) p.A10_cVenCode = venCode AndAlso p.A16_cInvCode = invCode)
        End Function

        Public Function DeleteCusPrice(ByVal cusCode As String, ByVal invCode As String) As ExecResult
            Return Delete(Function(p) p.A02_cCusCode = cusCode AndAlso p.A16_cInvCode = invCode)
        End Function

        Public Function DeleteCusCPrice(ByVal cusCCode As String, ByVal invCode As String) As ExecResult
            Return Delete(Function(p) p.A08_cCusCCode = cusCCode AndAlso p.A16_cInvCode = invCode)
        End Function

    End Class

    ''' <summary> 存货 </summary>
    Public Class Inventory
        Public Function getInventoryInfoCollection() As Model.Base.Inventory.InventoryInfoCollection
            Dim r As New Model.Base.Inventory.InventoryInfoCollection
            r.AddRange(Store.Read(Of Model.Base.Inventory.InventoryInfo)())
            Return r
        End Function
    End Class

    ''' <summary> 分级档案 </summary>
    Public Class GradeBase
        Public Function getInfoCollection(ByVal type As Model.Constant.GradeBaseType) As Model.Base.GradeBase.InfoCollection
            Dim r As New Model.Base.GradeBase.InfoCollection
            r.AddRange(Store.Read(Of Model.Base.GradeBase.Info)().FindAll(Function(g) g.A02_iType = type))
            Return r
        End Function
    End Class

End Namespace
