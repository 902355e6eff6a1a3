Namespace Common

    ''' <summary> 系统数据: one XML file (appSettings DataFile, by default Data.xml), read and written
    ''' with a DataSet, one table per stored type. Every read returns fresh objects. </summary>
    Friend Class Store

        Private Shared ReadOnly Tables As New Dictionary(Of Type, String) From {
            {GetType(Model.Base.CustomerVendor.Info), "CustomerVendor"},
            {GetType(Model.Base.CustomerVendor.PriceInfo), "Price"},
            {GetType(Model.Base.Inventory.InventoryInfo), "Inventory"},
            {GetType(Model.Base.GradeBase.Info), "GradeBase"},
            {GetType(DataPower.PowerInfo), "DataPower"},
            {GetType(Define.DefineInfo), "Define"},
            {GetType(DataGridSetting.ColumnSetting), "DataGridSetting"}}

        Private Shared Function DataFile() As String
            Return If(Configuration.ConfigurationManager.AppSettings("DataFile"), "Data.xml")
        End Function

        ''' <summary> The schema comes from the types, then the file (if any) is read into it. </summary>
        Private Shared Function Load() As DataSet
            Dim ds As New DataSet("Data")
            For Each t As KeyValuePair(Of Type, String) In Tables
                Dim table As DataTable = ConvertData.toTable(t.Key)
                table.TableName = t.Value
                ds.Tables.Add(table)
            Next
            If IO.File.Exists(DataFile()) Then ds.ReadXml(DataFile(), XmlReadMode.IgnoreSchema)
            Return ds
        End Function

        Friend Shared Function Read(Of T As New)() As List(Of T)
            Dim list As New List(Of T)
            For Each row As DataRow In Load().Tables(Tables(GetType(T))).Rows
                Dim item As New T
                For Each p As Reflection.PropertyInfo In GetType(T).GetProperties()
                    If IsDBNull(row(p.Name)) Then Continue For
                    p.SetValue(item, If(p.PropertyType.IsEnum, [Enum].ToObject(p.PropertyType, row(p.Name)), row(p.Name)), Nothing)
                Next
                list.Add(item)
            Next
            Return list
        End Function

        ''' <summary> Replaces the type's table with items and saves the whole file. </summary>
        Friend Shared Sub Write(Of T)(ByVal items As IEnumerable(Of T))
            Dim ds As DataSet = Load()
            Dim table As DataTable = ds.Tables(Tables(GetType(T)))
            table.Rows.Clear()
            For Each item As T In items
                ConvertData.AddRow(table, item)
            Next
            ds.WriteXml(DataFile())
        End Sub

    End Class

End Namespace
