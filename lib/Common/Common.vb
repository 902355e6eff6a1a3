Namespace Common

    ''' <summary>
    ''' Success is 0 and Failure is 1, so callers can also test the result as an integer.
    ''' </summary>
    Public Enum ExecResult As Integer
        Success = 0
        ''' <summary> 没有找到要处理的数据 </summary>
        Failure = 1
    End Enum

    Public Module Debug
        ''' <summary> 显示消息 </summary>
        Public Sub myMsg(ByVal msg As String, ByVal title As String)
            MsgBox(msg, MsgBoxStyle.Information, title)
        End Sub
    End Module

    Public Class Functions
        ''' <summary> 询问是否 </summary>
        Public Shared Function Confirm(ByVal msg As String, ByVal title As String) As MsgBoxResult
            Return MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, title)
        End Function
    End Class

    Public Class ListHelper

        ''' <summary> 就地保留符合条件的项, 条件同 DataView.RowFilter, 对各项的属性 </summary>
        Public Shared Sub Filter(ByVal list As IList, ByVal expression As String)
            ' An empty sort string keeps the items in their original order.
            Arrange(list, expression, "")
        End Sub

        ''' <summary> 就地排序, 排序式同 DataView.Sort </summary>
        Public Shared Sub Sort(ByVal list As IList, ByVal expression As String)
            ' An empty filter keeps every item.
            Arrange(list, "", expression)
        End Sub

        Private Shared Sub Arrange(ByVal list As IList, ByVal filter As String, ByVal sort As String)
            ' An empty list returns at once, because the table's columns come from the first
            ' item's type.
            If list.Count = 0 Then Return
            Dim items As List(Of Object) = list.Cast(Of Object)().ToList()
            ' Every item needs at least the properties of the first item's type. AddRow writes
            ' each item's properties by column name and throws on a name the table lacks.
            Dim table As DataTable = ConvertData.toTable(items(0).GetType())
            ' ListIndex records each item's original position, so the rows the view keeps map back
            ' to the original objects. A property already named ListIndex would make Columns.Add
            ' throw.
            Dim index As DataColumn = table.Columns.Add("ListIndex", GetType(Integer))
            For i As Integer = 0 To items.Count - 1
                ConvertData.AddRow(table, items(i))(index) = i
            Next
            list.Clear()
            For Each row As DataRowView In New DataView(table, filter, sort, DataViewRowState.CurrentRows)
                ' For three items whose codes are "a", "b" and "c" and the sort "A03_cCode DESC",
                ' the view yields ListIndex 2, 1, 0, and the list is refilled as c, b, a.
                list.Add(items(row(index.Ordinal)))
            Next
        End Sub

    End Class

End Namespace
