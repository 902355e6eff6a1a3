' Resolves purchase and sales prices for an inventory item, and creates the matching price form
' for a form ID. A zero result at any step counts as "no price", so the next source is tried. For
' a vendor, the order is the vendor price, then the inventory cost. For a customer, the order is
' the customer price, then the customer class price, then the inventory sale price. The public
' lookups catch any exception, show its message and return 0.
Imports Common
Imports ChooseForm

''' <summary> CusVenPrice应用程序中必要的类库，系统中其他项目通过此类库调用客户供应商价格管理功能 </summary>
Public Class Price

    ''' <summary> 根据窗体ID创建价格窗体 </summary>
    ''' <param name="FormId">窗体ID</param>
    Public Shared Function CreatePriceForm(ByVal FormId As Forms) As Form
        ' An ID outside the three cases falls through and returns Nothing.
        Select Case FormId
            Case Forms.A01供应商价格表 : Return New frmVenPrice
            Case Forms.A02客户价格表 : Return New frmCusPrice
            Case Forms.A03客户分类价格表 : Return New frmCusCPrice
        End Select
    End Function

    ''' <summary> 获取某供应商的某存货采购价格 </summary>
    ''' <param name="cVenCode">供应商编号</param>
    ''' <param name="cInvCode">存货编号</param>
    Public Shared Function getVenPrice(ByVal cVenCode As String, ByVal cInvCode As String) As Double
        Try
            Dim bllC As New BLL.Base.CustomerVendor
            Dim Price As Double
            Dim pInfo As Model.Base.CustomerVendor.PriceInfo = bllC.getVenPrices(cVenCode).byInv(cInvCode)
            If pInfo IsNot Nothing Then Price = pInfo.A27_iPrice
            ' A stored price of exactly 0 is treated like a missing one and replaced by the
            ' inventory cost.
            If Price = 0 Then Price = getInvCost(cInvCode)
            Return Price
        Catch ex As Exception
            ' After the message the function ends without Return, so the caller gets 0.
            myMsg(ex.Message, "提示")
        End Try
    End Function

    ''' <summary> 获取某客户的某存货销售价格 </summary>
    ''' <param name="cCusCode">客户编号</param>
    ''' <param name="cInvCode">存货编号</param>
    Public Shared Function getCusPrice(ByVal cCusCode As String, ByVal cInvCode As String) As Double
        Try
            Dim bllC As New BLL.Base.CustomerVendor
            Dim Price As Double
            Dim pInfo As Model.Base.CustomerVendor.PriceInfo = bllC.getCusPrices(cCusCode).byInv(cInvCode)
            If pInfo IsNot Nothing Then Price = pInfo.A27_iPrice
            If Price = 0 Then
                ' Only reached when the customer has no nonzero price of its own; an unknown
                ' customer skips the class step.
                Dim cInfo As Model.Base.CustomerVendor.Info = bllC.getCustomers.byCode(cCusCode)
                If cInfo IsNot Nothing Then Price = getCusCPrice(cInfo.A06_cDWCCode, cInvCode)
            End If
            If Price = 0 Then Price = getInvPrice(cInvCode)
            Return Price
        Catch ex As Exception
            myMsg(ex.Message, "提示")
        End Try
    End Function

    ''' <summary> 获取某客户分类的某存货销售价格 </summary>
    ''' <param name="cCusCCode">客户分类编号</param>
    ''' <param name="cInvCode">存货编号</param>
    Private Shared Function getCusCPrice(ByVal cCusCCode As String, ByVal cInvCode As String) As Double
        Dim bllC As New BLL.Base.CustomerVendor
        Dim pInfoC As Model.Base.CustomerVendor.PriceInfoCollection = bllC.getCusCPrices
        With Model.Base.CustomerVendor.PriceInfo.PN
            ' Keeps rows whose class code is a prefix of the customer's class; for class "0102",
            ' rows "01" and "0102" both match.
            Dim strFilter As String = "'" & cCusCCode & "' like " & .A08_cCusCCode & "+'%'" & " and " & .A16_cInvCode & "='" & cInvCode & "'"
            ' Descending order puts the longest matching prefix first, so "0102" wins over "01".
            Dim strSort As String = .A08_cCusCCode & " Desc"
            ListHelper.Filter(pInfoC, strFilter)
            ListHelper.Sort(pInfoC, strSort)
        End With
        ' With no match the result is 0, which lets the caller fall back to the inventory price.
        If pInfoC.Count <> 0 Then Return pInfoC(0).A27_iPrice
    End Function

    ''' <summary> 获取某存货的采购价格 </summary>
    ''' <param name="cInvCode">存货编号</param>
    Private Shared Function getInvCost(ByVal cInvCode As String) As Double
        Dim bllInv As New BLL.Base.Inventory
        Dim invInfo As Model.Base.Inventory.InventoryInfo = bllInv.getInventoryInfoCollection.byInvCode(cInvCode)
        ' An unknown item code returns 0.
        If invInfo IsNot Nothing Then Return invInfo.A22_iCost
    End Function

    ''' <summary> 获取某存货的销售价格 </summary>
    ''' <param name="cInvCode">存货编号</param>
    Private Shared Function getInvPrice(ByVal cInvCode As String) As Double
        Dim bllInv As New BLL.Base.Inventory
        Dim invInfo As Model.Base.Inventory.InventoryInfo = bllInv.getInventoryInfoCollection.byInvCode(cInvCode)
        If invInfo IsNot Nothing Then Return invInfo.A24_iPrice
    End Function

End Class

''' <summary> 价格窗体ID </summary>
Public Enum Forms As Integer
    A01供应商价格表 = 0
    A02客户价格表 = 1
    A03客户分类价格表 = 2
End Enum
