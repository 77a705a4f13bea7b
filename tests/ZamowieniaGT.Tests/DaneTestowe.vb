Imports InsERT
Imports ZamowieniaGT

''' <summary>Dane testu: własne dokumenty źródłowe (przez sesję Sfery programu) i zaznaczanie ich na liście.</summary>
Public Module DaneTestowe

    ''' <summary>
    ''' Zapisuje nowy dokument (np. f.OSF.DokManager().DodajZK()) z pozycjami {towar, ilość[, cena netto[, rabat]]}
    ''' i zwraca jego id.
    ''' </summary>
    Public Function NowyDokument(f As Form1, dok As SuDokument, kontrahentId As Integer, ParamArray pozycje As Integer()()) As Integer
        If kontrahentId > 0 Then dok.KontrahentId = kontrahentId
        For Each p In pozycje
            Dim poz As SuPozycja = dok.Pozycje.Dodaj(p(0))
            poz.IloscJm = p(1)
            If p.Length > 2 Then poz.CenaNettoPrzedRabatem = p(2)
            If p.Length > 3 Then poz.RabatProcent = p(3)
        Next
        dok.Przelicz()
        dok.Zapisz()
        Dim id As Integer = CInt(dok.Identyfikator)
        dok.Zamknij()
        Return id
    End Function

    ''' <summary>Przeładowuje listę i zaznacza (kolumna wybrany) tylko dokumenty o podanych id.</summary>
    Public Sub Zaznacz(f As Form1, ParamArray ids As Integer())
        f.ReloadZamowienia(False, False)
        For Each r As DataGridViewRow In f.DGVdane.Rows
            r.Cells("wybrany").Value = ids.Contains(CInt(r.Cells("dok_id").Value))
        Next
        Assert.Equal(ids.Length, f.DGVdane.Rows.Cast(Of DataGridViewRow).Count(Function(r) CBool(r.Cells("wybrany").Value)))
    End Sub

End Module
