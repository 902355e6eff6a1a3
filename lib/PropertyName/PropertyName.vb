Namespace PropertyName

    ''' <summary> 按属性名称对象改表格列 </summary>
    Public Class PropertyName

        ''' <summary> 名为 names 某成员值的列, 改名为 newNames 同一成员的值; 没有的列跳过 </summary>
        Public Shared Sub ChangeDataGridViewColumnName(ByVal columns As DataGridViewColumnCollection, ByVal names As Object, ByVal newNames As Object)
            Change(columns, names, newNames, Sub(c, v) c.Name = v)
        End Sub

        ''' <summary> 名为 names 某成员值的列, 标题设为 headers 同一成员的值 </summary>
        Public Shared Sub ChangeDataGridViewColumnHeader(ByVal columns As DataGridViewColumnCollection, ByVal names As Object, ByVal headers As Object)
            Change(columns, names, headers, Sub(c, v) c.HeaderText = v)
        End Sub

        ''' <summary>
        ''' Change walks the public fields of the runtime type of names. Each field's value there is
        ''' a column name. The same field, read from values, goes to action for that column. values
        ''' must be of the type of names, or derive from it, because the FieldInfo taken from names
        ''' is read on it.
        ''' </summary>
        Private Shared Sub Change(ByVal columns As DataGridViewColumnCollection, ByVal names As Object, ByVal values As Object, ByVal action As Action(Of DataGridViewColumn, String))
            For Each f As Reflection.FieldInfo In names.GetType().GetFields()
                Dim name As String = f.GetValue(names)
                ' Names with no matching column are skipped, so a names object may list more
                ' columns than the grid holds.
                If columns.Contains(name) Then action(columns(name), f.GetValue(values))
            Next
        End Sub

    End Class

End Namespace
