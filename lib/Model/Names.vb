Namespace Model

    ''' <summary> 属性名称: fills a PropertyName with the names of its own members </summary>
    Friend Module Names
        Function Fill(Of T)(ByVal pn As T) As T
            For Each f As Reflection.FieldInfo In GetType(T).GetFields()
                f.SetValue(pn, f.Name)
            Next
            Return pn
        End Function
    End Module

End Namespace

Namespace Model.Constant

    ''' <summary> 分级档案类别 </summary>
    Public Enum GradeBaseType As Integer
        A02_客户分类 = 2
    End Enum

End Namespace
