Imports Model.Base.CustomerVendor

Namespace DataPower

    ''' <summary> 数据权限: 用户可见的客户和供应商 (存储的 DataPower 表) </summary>
    Public Class Power

        Public Shared Function Create() As Power
            Return New Power
        End Function

        Public Function getCustomer(ByVal userName As String) As InfoCollection
            ' Only customers can pass this check, since getCustomers keeps rows whose A02_bType is
            ' False.
            Return Granted(New BLL.Base.CustomerVendor().getCustomers(), userName)
        End Function

        Public Function getVendor(ByVal userName As String) As InfoCollection
            Return Granted(New BLL.Base.CustomerVendor().getVendors(), userName)
        End Function

        ''' <summary>
        ''' A user with no DataPower rows sees no units. Duplicate grants do no harm, because a unit
        ''' is kept once if its code is anywhere in the list.
        ''' </summary>
        Private Function Granted(ByVal all As InfoCollection, ByVal userName As String) As InfoCollection
            Dim codes As List(Of String) = Common.Store.Read(Of PowerInfo)().Where(Function(p) p.cUserName = userName).Select(Function(p) p.cDWCode).ToList()
            Dim r As New InfoCollection
            r.AddRange(all.FindAll(Function(i) codes.Contains(i.A03_cDWCode)))
            Return r
        End Function

    End Class

    ''' <summary> DataPower 表的一行: 该用户可见该客户或供应商 </summary>
    Friend Class PowerInfo
        Public Property cUserName As String
        Public Property cDWCode As String
    End Class

End Namespace
