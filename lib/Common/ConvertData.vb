Namespace Common

    ''' <summary> 数据转换 </summary>
    Public Class ConvertData

        ''' <summary> 一个空表, 每个公共属性一列 (列名和类型同属性) </summary>
        Public Shared Function toTable(ByVal type As Type) As DataTable
            ' The table takes the type's name; Store renames it to its own table name afterwards.
            Dim table As New DataTable(type.Name)
            For Each p As Reflection.PropertyInfo In type.GetProperties()
                ' DataTable columns cannot hold Nullable types, so a Nullable(Of Integer) property
                ' gets an Integer column. An enum property gets a column of the enum's underlying
                ' type.
                Dim t As Type = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                table.Columns.Add(p.Name, If(t.IsEnum, [Enum].GetUnderlyingType(t), t))
            Next
            Return table
        End Function

        ''' <summary> 加一行, 各列取 item 的同名属性 </summary>
        Friend Shared Function AddRow(ByVal table As DataTable, ByVal item As Object) As DataRow
            Dim row As DataRow = table.NewRow()
            For Each p As Reflection.PropertyInfo In item.GetType().GetProperties()
                ' Nothing is stored as DBNull. Store.Read skips DBNull, so such a property comes
                ' back with its default value.
                row(p.Name) = If(p.GetValue(item, Nothing), DBNull.Value)
            Next
            table.Rows.Add(row)
            Return row
        End Function

        ''' <summary> Nothing 或 DBNull 为 "", 否则其文本; bTrim 时去掉首尾空格 </summary>
        Public Shared Function tostr(ByVal value As Object, ByVal bTrim As Boolean) As String
            ' For example, tostr("  A1 ", True) gives "A1", and tostr(DBNull.Value, True) gives
            ' "".
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return If(bTrim, value.ToString().Trim(), value.ToString())
        End Function

    End Class

End Namespace
