Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Mono's DataGridView makes no column for a Byte() column of the DataTable (cast (null as image)
    ' AS status/rezerwacja/flw) and cannot paint DBNull in an image column, so those columns are
    ' added here as image columns and an empty cell shows an empty picture.
    Private Shared ReadOnly PustyObraz As New Bitmap(1, 1)

    Private Sub DGVdane_KolumnyObrazow(sender As Object, e As EventArgs) Handles DGVdane.DataSourceChanged
        ' Mono keeps SortedColumn on a column it has removed, so a later reload would sort again by a column
        ' dropped with gridresize; it is cleared as .NET clears it.
        If DGVdane.SortedColumn IsNot Nothing AndAlso Not DGVdane.Columns.Contains(DGVdane.SortedColumn) Then
            GetType(DataGridView).GetField("sortedColumn", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(DGVdane, Nothing)
        End If
        For Each c As DataColumn In DTDok.Columns
            If c.DataType Is GetType(Byte()) Then
                ' On a rebind Mono leaves them at the front, where its DisplayIndex (a sort with ties) mixes up
                ' the column order; they are added anew at the end, as on the first bind.
                If DGVdane.Columns.Contains(c.ColumnName) Then DGVdane.Columns.Remove(c.ColumnName)
                DGVdane.Columns.Add(New DataGridViewImageColumn With {.Name = c.ColumnName, .DataPropertyName = c.ColumnName})
            End If
        Next
    End Sub

    Private Sub DGVdane_PustyObraz(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DGVdane.CellFormatting
        If IsDBNull(e.Value) AndAlso TypeOf DGVdane.Columns(e.ColumnIndex) Is DataGridViewImageColumn Then e.Value = PustyObraz
    End Sub

    ' Kliknięcie (i Spacja) w polu wyboru kolumny Zaznacz: Mono po CellMouseClick, który już odwrócił wartość
    ' (DGVdane_CellMouseClick), przełącza jeszcze edytowaną wartość komórki i zatwierdza ją przy następnym kliknięciu
    ' albo zmianie wiersza, cofając zaznaczenie. Ta edycja jest porzucana, jak na .NET wartość zmienia raz.
    Private Sub DGVdane_BezEdycjiZaznacz(sender As Object, e As DataGridViewCellEventArgs) Handles DGVdane.CellContentClick
        If e.RowIndex < 0 OrElse Not TypeOf DGVdane.Rows(e.RowIndex).Cells(e.ColumnIndex) Is DataGridViewCheckBoxCell Then Exit Sub
        Dim c = CType(DGVdane.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)
        DGVdane.CancelEdit()
        c.EditingCellValueChanged = False
        DGVdane.InvalidateCell(c)
    End Sub

End Class
