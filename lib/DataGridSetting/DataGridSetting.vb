Namespace DataGridSetting

    ''' <summary> 表格格式: 各列的显示顺序, 宽度和是否显示, 按窗体和表格存取 </summary>
    Public Class DataGridSetting

        Public Shared Function Create() As DataGridSetting
            Return New DataGridSetting
        End Function

        Public Sub SaveDataGridViewSetting(ByVal formName As String, ByVal gridName As String, ByVal grid As DataGridView)
            Dim rows As List(Of ColumnSetting) = Common.Store.Read(Of ColumnSetting)()
            ' Old rows for this form and grid are removed first, so saving twice does not double
            ' them. Rows for other grids are kept.
            rows.RemoveAll(Function(r) r.cForm = formName AndAlso r.cGrid = gridName)
            For Each c As DataGridViewColumn In grid.Columns
                ' Each column is keyed by its Name. After ChangeColumnNameAsHeader the names are
                ' the headers, so settings saved before that will not match.
                rows.Add(New ColumnSetting With {.cForm = formName, .cGrid = gridName, .cColumn = c.Name, .iIndex = c.DisplayIndex, .iWidth = c.Width, .bVisible = c.Visible})
            Next
            Common.Store.Write(rows)
        End Sub

        Public Sub SettingDataGridView(ByVal formName As String, ByVal gridName As String, ByVal grid As DataGridView)
            ' Settings are applied from the lowest display index up. Setting DisplayIndex shifts
            ' the other columns, and going in this order leaves each one where it was saved.
            For Each r As ColumnSetting In Common.Store.Read(Of ColumnSetting)().Where(Function(s) s.cForm = formName AndAlso s.cGrid = gridName).OrderBy(Function(s) s.iIndex)
                ' Saved columns the grid no longer has are skipped.
                If Not grid.Columns.Contains(r.cColumn) Then Continue For
                With grid.Columns(r.cColumn)
                    .DisplayIndex = r.iIndex
                    .Width = r.iWidth
                    .Visible = r.bVisible
                End With
            Next
        End Sub

    End Class

    ''' <summary> DataGridSetting 表的一行 </summary>
    Friend Class ColumnSetting
        Public Property cForm As String
        Public Property cGrid As String
        Public Property cColumn As String
        Public Property iIndex As Integer
        Public Property iWidth As Integer
        Public Property bVisible As Boolean
    End Class

End Namespace
