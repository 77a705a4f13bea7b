Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Mono's DataGridView makes no column for a Byte() column of the DataTable (cast (null as image)
    ' AS status/rezerwacja/flw) and cannot paint DBNull in an image column, so those columns are
    ' added here as image columns and an empty cell shows an empty picture.
    Private Shared ReadOnly PustyObraz As New Bitmap(1, 1)

    Private Sub DGVdane_KolumnyObrazow(sender As Object, e As EventArgs) Handles DGVdane.DataSourceChanged
        For Each c As DataColumn In DTDok.Columns
            If c.DataType Is GetType(Byte()) Then
                ' Przy ponownym wiązaniu Mono zostawia je na początku siatki, a jego DisplayIndex (sortowanie
                ' z remisami) przestawia wtedy kolejność kolumn; dodawane od nowa na końcu, jak za pierwszym razem.
                If DGVdane.Columns.Contains(c.ColumnName) Then DGVdane.Columns.Remove(c.ColumnName)
                DGVdane.Columns.Add(New DataGridViewImageColumn With {.Name = c.ColumnName, .DataPropertyName = c.ColumnName})
            End If
        Next
    End Sub

    Private Sub DGVdane_PustyObraz(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DGVdane.CellFormatting
        If IsDBNull(e.Value) AndAlso TypeOf DGVdane.Columns(e.ColumnIndex) Is DataGridViewImageColumn Then e.Value = PustyObraz
    End Sub

End Class
