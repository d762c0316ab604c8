Imports ESRI.ArcGIS.Geodatabase
Imports LorvoNia

Public Class SortTests

    Private Shared Function Sorted(ParamArray names() As String) As List(Of String)
        Dim fields As IFieldsEdit = New Fields
        Dim field As IFieldEdit = New Field
        field.Name = "NAME"
        field.Type = esriFieldType.esriFieldTypeString
        fields.AddField(field)
        Dim table As ITable = New Table("Streets", fields)
        For Each name In names
            Dim row As IRow = table.CreateRow()
            ' A Nothing name leaves the field unset, so the tests can check where such rows sort.
            If name IsNot Nothing Then row.Value(table.FindField("NAME")) = name
            row.Store()
        Next
        Dim sort As ITableSort = New TableSort
        sort.Table = table
        sort.Fields = "NAME"
        sort.Ascending("NAME") = True
        sort.Compare = New clsTableSortNumberAware
        ' Sort must run before Rows is read. The cursor then yields sorted rows until NextRow
        ' returns Nothing.
        sort.Sort(Nothing)
        Dim result As New List(Of String)
        Dim cursor As ICursor = sort.Rows
        Dim r As IRow = cursor.NextRow
        Do Until r Is Nothing
            result.Add(r.Value(table.FindField("NAME")).ToString)
            r = cursor.NextRow
        Loop
        Return result
    End Function

    <Fact>
    Public Sub NumbersInsideWordsCompareAsNumbersWordsIgnoreCaseAndNullsComeFirst()
        Assert.Equal({"A2b", "A10b", "b 1", "B 2"}, Sorted("A10b", "B 2", "A2b", "b 1"))
        ' The test expects the unset row first, read back as an empty string.
        Assert.Equal({"", "A2b", "B 2"}, Sorted("B 2", Nothing, "A2b"))
    End Sub

End Class
