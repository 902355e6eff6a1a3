Namespace Model.Base.CustomerVendor

    ''' <summary> 客户供应商档案 </summary>
    Public Class Info
        ''' <summary>
        ''' Store maps each property to a column of the same name. Renaming a property changes the
        ''' stored column, and data saved under the old name is no longer loaded.
        ''' </summary>
        Public Property A01_Id As Integer
        ''' <summary> True 供应商, False 客户 </summary>
        Public Property A02_bType As Boolean
        Public Property A03_cDWCode As String
        Public Property A06_cDWCCode As String
        Public Property A17_iCreLine As Double
        Public Property A18_iBalance As Double
        Public Property A19_cDef1_DW As String
        Public Property A20_cDef2_DW As String
        Public Property A21_cDef3_DW As String

        ''' <summary>
        ''' PropertyName has one string field per Info property, under the same name. PN and PM each
        ''' return one filled in.
        ''' </summary>
        Public Class PropertyName
            Public A01_Id, A02_bType, A03_cDWCode, A06_cDWCCode, A17_iCreLine, A18_iBalance, A19_cDef1_DW, A20_cDef2_DW, A21_cDef3_DW As String
        End Class

        ''' <summary> 属性名 </summary>
        Public Shared Function PN() As PropertyName
            Return Names.Fill(New PropertyName)
        End Function

        ''' <summary> 属性中文名 </summary>
        Public Shared Function PM() As PropertyName
            ' Every field gets a display caption here, one per property of Info.
            Return New PropertyName With {.A01_Id = "ID", .A02_bType = "供应商", .A03_cDWCode = "单位编码", .A06_cDWCCode = "单位分类编码",
                .A17_iCreLine = "信用额度", .A18_iBalance = "余额", .A19_cDef1_DW = "单位自定义项1", .A20_cDef2_DW = "单位自定义项2", .A21_cDef3_DW = "单位自定义项3"}
        End Function
    End Class

    Public Class InfoCollection
        Inherits List(Of Info)

        Public Function byCode(ByVal code As String) As Info
            ' Find returns the first unit with that code, or Nothing when there is none.
            Return Find(Function(i) i.A03_cDWCode = code)
        End Function
    End Class

    ''' <summary> 价格: 客户价格 (A02_cCusCode), 客户分类价格 (A08_cCusCCode) 或供应商价格 (A10_cVenCode) </summary>
    Public Class PriceInfo
        ''' <summary>
        ''' The BLL getters choose a price's kind by which code is non-empty. A row carrying both a
        ''' customer and a vendor code would appear in both lists.
        ''' </summary>
        Public Property A02_cCusCode As String
        Public Property A08_cCusCCode As String
        Public Property A10_cVenCode As String
        Public Property A16_cInvCode As String
        Public Property A17_cInvAddCode As String
        Public Property A18_cInvName As String
        Public Property A19_cInvStd As String
        Public Property A20_cInvCCode As String
        Public Property A21_cInvCName As String
        Public Property A22_cDef1_Inv As String
        Public Property A23_cDef2_Inv As String
        Public Property A24_cDef3_Inv As String
        Public Property A25_cComUnitCode As String
        Public Property A26_cComUnitName As String
        Public Property A27_iPrice As Double

        Public Class PropertyName
            Public A02_cCusCode, A08_cCusCCode, A10_cVenCode, A16_cInvCode, A17_cInvAddCode, A18_cInvName, A19_cInvStd, A20_cInvCCode, A21_cInvCName,
                A22_cDef1_Inv, A23_cDef2_Inv, A24_cDef3_Inv, A25_cComUnitCode, A26_cComUnitName, A27_iPrice As String
        End Class

        Public Shared Function PN() As PropertyName
            Return Names.Fill(New PropertyName)
        End Function
    End Class

    Public Class PriceInfoCollection
        Inherits List(Of PriceInfo)

        ''' <summary>
        ''' This returns the first row for the inventory code, or Nothing. On a collection already
        ''' narrowed to one unit, that row is the unit's price for the item.
        ''' </summary>
        Public Function byInv(ByVal invCode As String) As PriceInfo
            Return Find(Function(p) p.A16_cInvCode = invCode)
        End Function

        Public Function byCus(ByVal cusCode As String) As PriceInfoCollection
            Return Where(Function(p) p.A02_cCusCode = cusCode)
        End Function

        Public Function byCusC(ByVal cusCCode As String) As PriceInfoCollection
            Return Where(Function(p) p.A08_cCusCCode = cusCCode)
        End Function

        Public Function byVen(ByVal venCode As String) As PriceInfoCollection
            Return Where(Function(p) p.A10_cVenCode = venCode)
        End Function

        ''' <summary>
        ''' The new collection holds the same PriceInfo objects as the source, not copies, so
        ''' changing an item through one changes it in the other.
        ''' </summary>
        Friend Function Where(ByVal match As Predicate(Of PriceInfo)) As PriceInfoCollection
            Dim r As New PriceInfoCollection
            r.AddRange(FindAll(match))
            Return r
        End Function
    End Class

End Namespace
