' Stand-in for Subiekt GT's document window (SuDokument.Wyswietl): header and positions; in edit mode quantities, prices and discounts can be changed and saved.
Friend Class OknoDokumentu
    Inherits Form
    Private ReadOnly Dok As SuDokument
    Private ReadOnly Tabela As New DataTable
    Private ReadOnly Siatka As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .Name = "Pozycje"}

    ''' <summary>
    ''' Unlike the program's own document window, this form shows only a header label and a grid of
    ''' existing positions. In edit mode it can only change quantity, price and discount or delete
    ''' rows, and it cannot add positions.
    ''' </summary>
    Sub New(d As SuDokument, tylkoDoOdczytu As Boolean)
        Dok = d
        Text = If(IsDBNull(d.NumerPelny), "Nowy dokument", d.NumerPelny.ToString) & If(tylkoDoOdczytu, " (podgląd)", "")
        Size = New Drawing.Size(900, 500)
        StartPosition = FormStartPosition.CenterScreen
        Dim naglowek As New Label With {.Dock = DockStyle.Top, .Height = 70, .Name = "Naglowek",
            .Text = "Dokument: " & Text & "   typ " & d.Typ & "/" & d.Podtyp & "   data " & CDate(d.DataWystawienia).ToString("dd.MM.yyyy") & "   magazyn " & d.MagazynNadawczyId.ToString & vbCrLf &
                    "Kontrahent: " & Nazwa("SELECT adr_Nazwa FROM kh__Kontrahent INNER JOIN adr__Ewid ON adr_Id=kh_IdAdresu WHERE kh_Id=@p0", d.KontrahentId) & "   odbiorca: " & d.OdbiorcaId.ToString & "   waluta " & d.WalutaSymbol.ToString & "   ceny " & If(d.LiczonyOdCenNetto, "netto", "brutto") & "   status " & d.StatusDokumentu.ToString.Replace("gtaSubiektDokumentStatus", "") & vbCrLf &
                    "Do zapłaty: " & CDec(d.KwotaDoZaplaty).ToString("N2") & "   uwagi: " & d.Uwagi.ToString}
        For Each k In {"Lp", "Towar", "Nazwa", "Ilosc", "Jm", "Cena", "Rabat", "VAT", "Netto", "Brutto"}
            Tabela.Columns.Add(k, If({"Ilosc", "Cena", "Rabat"}.Contains(k), GetType(Decimal), GetType(String))).ReadOnly = Not {"Ilosc", "Cena", "Rabat"}.Contains(k)
        Next
        Tabela.Columns.Add("Poz", GetType(Object))
        For Each p As SuPozycja In d.Pozycje
            Dim w = p.Wartosci()
            Tabela.Rows.Add(p.Lp, Nazwa("SELECT tw_Symbol FROM tw__Towar WHERE tw_Id=@p0", p.TowarId), If(p.UslugaJednorazowa, p.UslJednNazwa, Nazwa("SELECT tw_Nazwa FROM tw__Towar WHERE tw_Id=@p0", p.TowarId) & " " & p.Opis.ToString), p.Ilosc, p.Jm, If(d.LiczonyOdCenNetto, p.Netto, p.Brutto), p.Rabat, p.VatProc, w(0).ToString("N2"), w(2).ToString("N2"), p)
        Next
        Tabela.AcceptChanges()
        Siatka.DataSource = Tabela
        Siatka.ReadOnly = tylkoDoOdczytu
        Siatka.AllowUserToDeleteRows = Not tylkoDoOdczytu
        AddHandler Siatka.DataBindingComplete, Sub() If Siatka.Columns.Contains("Poz") Then Siatka.Columns("Poz").Visible = False
        Dim dol As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Dim zamknij As New Button With {.Text = "Zamknij", .Name = "Zamknij", .DialogResult = DialogResult.Cancel}
        dol.Controls.Add(zamknij)
        CancelButton = zamknij
        If Not tylkoDoOdczytu Then
            Dim btZapisz As New Button With {.Text = "Zapisz", .Name = "Zapisz"}
            AddHandler btZapisz.Click, AddressOf Zapisz
            dol.Controls.Add(btZapisz)
        End If
        Controls.Add(Siatka)
        Controls.Add(naglowek)
        Controls.Add(dol)
    End Sub

    Private Function Nazwa(sql As String, id As Object) As String
        Return If(IsDBNull(id), "", If(Dok.S.Wartosc(sql, id), "").ToString)
    End Function

    ''' <summary>Przenosi zmiany z siatki (usunięte wiersze, ilość, cena, rabat) na dokument, przelicza i zapisuje.</summary>
    Private Sub Zapisz(sender As Object, e As EventArgs)
        Try
            Siatka.EndEdit()
            BindingContext(Tabela).EndCurrentEdit()
            For Each r As DataRow In Tabela.Rows
                If r.RowState = DataRowState.Deleted Then
                    CType(r("Poz", DataRowVersion.Original), SuPozycja).Usun()
                ElseIf r.RowState = DataRowState.Modified Then
                    Dim p As SuPozycja = r("Poz")
                    p.IloscJm = r("Ilosc")
                    p.RabatProcent = r("Rabat")
                    If r("Cena") <> r("Cena", DataRowVersion.Original) Then
                        If Dok.LiczonyOdCenNetto Then p.CenaNettoPrzedRabatem = r("Cena") Else p.CenaBruttoPrzedRabatem = r("Cena")
                    End If
                End If
            Next
            Tabela.AcceptChanges()
            Dok.Przelicz()
            Dok.Zapisz()
            DialogResult = DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Błąd zapisu dokumentu", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
