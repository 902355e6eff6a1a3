Namespace Define

    ''' <summary> 自定义项: 列标题取存储的 Define 表中按列名定义的名称 </summary>
    Public Class Define
        Public Shared Sub ChangeDataGridViewColumnByDefine(ByVal grid As DataGridView)
            For Each d As DefineInfo In Common.Store.Read(Of DefineInfo)()
                ' Matching is by column Name, not header, and names the grid lacks are skipped. If
                ' two rows share a name, the later row's caption wins.
                If grid.Columns.Contains(d.cName) Then grid.Columns(d.cName).HeaderText = d.cCaption
            Next
        End Sub
    End Class

    ''' <summary> Define 表的一行 </summary>
    Friend Class DefineInfo
        Public Property cName As String
        Public Property cCaption As String
    End Class

End Namespace
