Namespace Model.Base.Inventory

    ''' <summary> 存货档案 </summary>
    Public Class InventoryInfo
        ''' <summary>
        ''' Both the inventory chooser and Chooser's CallByName read this property by the name
        ''' "A01_cInvCode". Renaming it makes that call throw.
        ''' </summary>
        Public Property A01_cInvCode As String
        Public Property A02_cInvAddCode As String
        Public Property A03_cInvName As String
        Public Property A04_cInvStd As String
        Public Property A05_cInvCCode As String
        Public Property A06_cInvCName As String
        Public Property A10_cComUnitCode As String
        Public Property A11_cComUnitName As String
        ''' <summary> 标准成本 </summary>
        Public Property A22_iCost As Double
        ''' <summary> 零售价 </summary>
        Public Property A24_iPrice As Double
        Public Property A33_cDef1_Inv As String
        Public Property A34_cDef2_Inv As String
        Public Property A35_cDef3_Inv As String
    End Class

    Public Class InventoryInfoCollection
        Inherits List(Of InventoryInfo)

        Public Function byInvCode(ByVal invCode As String) As InventoryInfo
            ' Codes are not kept unique, so Find returns the first match, or Nothing when the code
            ' is missing.
            Return Find(Function(i) i.A01_cInvCode = invCode)
        End Function
    End Class

End Namespace

Namespace Model.Base.GradeBase

    ''' <summary> 分级档案, 如客户分类 </summary>
    Public Class Info
        ''' <summary>
        ''' The column holds the enum's underlying integer, and Store.Read turns it back with
        ''' Enum.ToObject. GradeBase.getInfoCollection then filters on it.
        ''' </summary>
        Public Property A02_iType As Constant.GradeBaseType
        ''' <summary>
        ''' The grade chooser reads this property by the name "A03_cCode".
        ''' </summary>
        Public Property A03_cCode As String
        Public Property A04_cName As String
        ''' <summary> 末级 </summary>
        Public Property A06_bEnd As Boolean

        Public Class PropertyName
            ''' <summary>
            ''' There is one string field per property of Info, under the same name.
            ''' </summary>
            Public A02_iType, A03_cCode, A04_cName, A06_bEnd As String
        End Class

        Public Shared Function PN() As PropertyName
            Return Names.Fill(New PropertyName)
        End Function
    End Class

    Public Class InfoCollection
        Inherits List(Of Info)
    End Class

End Namespace
