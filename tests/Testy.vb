Imports Xunit

Public Class Testy

    <Fact>
    Public Sub J1_Start()
        Dim f = Start()
        Dim dgv As DataGridView = f.DGV_DOK
        For Each r As DataGridViewRow In dgv.Rows
            Console.WriteLine(String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value?.ToString)))
        Next
        Dim t As DataTable = dgv.DataSource
        For Each c As DataColumn In t.Columns : Console.WriteLine(c.ColumnName) : Next
        Assert.Equal(3, dgv.Rows.Count)
    End Sub

End Class
