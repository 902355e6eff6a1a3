Namespace Control

    Public Class MyDataGridView
        Inherits DataGridView

        ''' <summary> 列名改为其标题 </summary>
        Public Sub ChangeColumnNameAsHeader()
            For Each column As DataGridViewColumn In Columns
                column.Name = column.HeaderText
            Next
        End Sub

        ''' <summary> 设置表格: lists the columns by header, checked for visible; OK applies. </summary>
        Public Sub SettingColumns()
            Dim cols As List(Of DataGridViewColumn) = Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(c) c.DisplayIndex).ToList()
            Using f As New Form With {.Text = "设置表格", .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False},
                  list As New CheckedListBox With {.Name = "list", .Dock = DockStyle.Fill, .CheckOnClick = True},
                  ok As New Button With {.Name = "ok", .Text = "确定", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
                For Each c As DataGridViewColumn In cols
                    list.Items.Add(c.HeaderText, c.Visible)
                Next
                f.Controls.Add(list)
                f.Controls.Add(ok)
                f.AcceptButton = ok
                If f.ShowDialog(Me) <> DialogResult.OK Then Return
                For i As Integer = 0 To cols.Count - 1
                    cols(i).Visible = list.GetItemChecked(i)
                Next
            End Using
        End Sub

        ''' <summary> 显示绑定列表中增加, 插入或删除的行 (the list's position is brought within it first) </summary>
        Public Sub RebindDataSource()
            Dim source As Object = DataSource
            CType(BindingContext(source), CurrencyManager).Refresh()
            DataSource = Nothing
            DataSource = source
        End Sub

        ''' <summary> 重画一行, 显示绑定对象在代码中改过的值 </summary>
        Public Sub RefreshRow(ByVal rowIndex As Integer)
            InvalidateRow(rowIndex)
        End Sub

        ''' <summary> Mono drops auto-generated columns whenever DataSource changes, even after
        ''' AutoGenerateColumns turns False; .NET keeps them. When it turns False, each auto-generated
        ''' column (bound to the DataSource it came from) is swapped for a new column of the same kind,
        ''' which survives a new DataSource. </summary>
        Protected Overrides Sub OnAutoGenerateColumnsChanged(ByVal e As EventArgs)
            MyBase.OnAutoGenerateColumnsChanged(e)
            If AutoGenerateColumns Then Return
            For Each c As DataGridViewColumn In Columns.Cast(Of DataGridViewColumn)().Where(Function(x) x.IsDataBound).ToList()
                Dim n As DataGridViewColumn = Activator.CreateInstance(c.GetType())
                n.Name = c.Name
                n.DataPropertyName = c.DataPropertyName
                n.HeaderText = c.HeaderText
                n.ValueType = c.ValueType
                Dim i As Integer = c.Index
                Columns.RemoveAt(i)
                Columns.Insert(i, n)
            Next
        End Sub

        Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellEndEdit(e)
            Dim zoom As DataGridViewZoomColumn = TryCast(Columns(e.ColumnIndex), DataGridViewZoomColumn)
            If zoom IsNot Nothing Then zoom.OnEndEdit(Me(e.ColumnIndex, e.RowIndex))
        End Sub

    End Class

    ''' <summary> 存货编码列: raises EndEdit after a cell of it ends its edit, with Text holding the cell's text </summary>
    Public Class DataGridViewZoomColumn
        Inherits DataGridViewTextBoxColumn

        Public Property Text As String
        Public Property Value As Object
        Public Event EndEdit As EventHandler

        Friend Sub OnEndEdit(ByVal cell As DataGridViewCell)
            Value = cell.Value
            Text = Common.ConvertData.tostr(cell.Value, False)
            RaiseEvent EndEdit(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
