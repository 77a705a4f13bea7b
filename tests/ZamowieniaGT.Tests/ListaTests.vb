Imports ZamowieniaGT

''' <summary>
''' All tests share the running Form1 from ProgramTestowy.Uruchomiony; each one changes filters and
''' calls Przywroc in Finally, so the next test starts from the same start-up filters.
''' </summary>
Public Class ListaTests

    ' Kolejność widocznych kolumn siatki (DisplayIndex z ReloadZamowienia).
    Private Shared ReadOnly Kolejnosc As String() = {"wybrany", "status", "rezerwacja", "dok_DataWyst", "dok_NrPelny", "dok_NrPelnyOryg", "adrh_Nazwa", "adrh_Symbol",
        "dok_TerminRealizacji", "dok_WartNetto", "dok_WartBrutto", "zre_KwWartosc", "dok_Waluta", "dok_Uwagi", "kat_Nazwa", "flw"}

    ''' <summary>Id dokumentów demo (1-27) na liście (albo tylko zaznaczonych), rosnąco.</summary>
    Private Shared Function Demo(f As Form1, Optional zaznaczone As Boolean = False) As String
        ' Only ids up to 27 are kept, so documents created by tests do not change the expected
        ' strings; for example rows 7, 2 and 31 give "2,7", and an empty list gives "".
        Return String.Join(",", f.DGVdane.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not zaznaczone OrElse CBool(r.Cells("wybrany").Value)) _
            .Select(Function(r) CInt(r.Cells("dok_id").Value)).Where(Function(i) i <= 27).OrderBy(Function(i) i))
    End Function

    Private Shared Function Ids(f As Form1) As List(Of Integer)
        ' Unlike Demo, this keeps every row in grid order, documents created by the tests
        ' included.
        Return f.DGVdane.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("dok_id").Value)).ToList
    End Function

    Private Shared Function Wiersz(f As Form1, id As Integer) As DataGridViewRow
        ' First throws when the id is not on the list, so a call also asserts that the row is
        ' shown.
        Return f.DGVdane.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("dok_id").Value) = id)
    End Function

    ''' <summary>Niepubliczna metoda, jak przy zdarzeniu kontrolki (klawisz, link, wybór z menu).</summary>
    Private Shared Sub Wywolaj(o As Object, metoda As String, ParamArray a As Object())
        ' The non-public binding flags reach protected handlers such as OnKeyDown and private
        ' methods such as Wybierz, so the control's own event code runs as for real input; a wrong
        ' name makes GetMethod return Nothing and the call fails.
        o.GetType.GetMethod(metoda, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o, a)
    End Sub

    Private Shared Function Biezacy(f As Form1) As Integer
        ' The id is read from the row of the grid's current cell, the row that F7 search and
        ' refreshing move or keep.
        Return CInt(f.DGVdane.Rows(f.DGVdane.CurrentCell.RowIndex).Cells("dok_id").Value)
    End Function

    Private Shared Sub Klawisz(c As Control, k As Keys)
        Wywolaj(c, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    Private Shared Sub Link(l As LinkLabel)
        ' The click is raised for the label's first link, as a mouse click on it would be.
        Wywolaj(l, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(l.Links(0)))
    End Sub

    ''' <summary>Okres "Zakres dat..." wybrany w oknie dat jak przez użytkownika.</summary>
    Private Shared Sub Okres(f As Form1, od As Date, [do] As Date)
        ' The window is matched by its title; the first and second DateTimePicker in control order
        ' take the start and end dates.
        Okna.Gdy(Function(x) x.Text = "Zakres dat",
                 Sub(x)
                     Dim p = Okna.Kontrolki(x).OfType(Of DateTimePicker).ToArray
                     p(0).Value = od : p(1).Value = [do]
                     Okna.Kliknij(x, "OK")
                 End Sub)
        ' Choosing the date-range period opens the Zakres dat window handled above.
        Wywolaj(f.GTOkres, "Wybierz", GT_WyborDaty.RodzajOkresuEnum.ZakresDat)
    End Sub

    ''' <summary>Filtry jak po starcie: ZK, niezrealizowane, bieżący rok, MAG, bez F8, flag i sortowania.</summary>
    Private Shared Sub Przywroc(f As Form1)
        ' Order of steps: drop the F8 filter, go back to the current year, reset category and
        ' flag, switch the options off, check only warehouse 1, and reload last, so that one
        ' reload applies everything.
        f.bt_left_filtr_cancel.PerformClick()
        Wywolaj(f.GTOkres, "Wybierz", GT_WyborDaty.RodzajOkresuEnum.BiezacyRok)
        f.cmbM_kategoria.WybierzDowolny() : f.cmbM_flaga.WybierzDowolny()
        ' Configuration is switched off first when either option is on, so the multi-choice
        ' opc_MagSrc is the active control before its warehouses are set.
        If Form1.konf.VBool9 OrElse Form1.konf.VBool5 Then Konfiguracja(f, False)
        For Each r As DataRow In Form1.DtMagazyn.Rows
            ' Each warehouse is set checked or unchecked, so afterwards only id 1 is checked.
            f.opc_MagSrc.ZaznaczID(CInt(r("mag_id")), CInt(r("mag_id")) = 1)
        Next
        f.cmbM_MagDst.WybierzOpcjeID(1)
        f.cmbM_rodzaj_src.WybierzOpcjeID(1)
        f.cmbM_status.WybierzOpcjeID(1)
        f.ReloadZamowienia(True, False)
    End Sub

    ''' <summary>Okno Konfiguracja: flagi (VBool5) i jeden magazyn źródłowy (VBool9) włączone albo wyłączone.</summary>
    Private Shared Sub Konfiguracja(f As Form1, wlacz As Boolean)
        Okna.Gdy(Of fm_konfiguracja)(
            Sub(k)
                ' With wlacz True the flags come on and index 0 selects the single
                ' source-warehouse combo (VBool9); False turns both off, and bt_zapisz saves them.
                k.ch_flagi.Checked = wlacz
                k.cmb_MagazynSrc.SelectedIndex = If(wlacz, 0, 1)
                k.bt_zapisz.PerformClick()
            End Sub)
        f.KonfiguracjaToolStripMenuItem.PerformClick()
    End Sub

    Private Shared Sub Wybierz(f As Form1, ParamArray ids As Integer())
        ' The selection is cleared first, so only the given rows end up selected.
        f.DGVdane.ClearSelection()
        For Each i In ids
            Wiersz(f, i).Selected = True
        Next
    End Sub

    ''' <summary>Kliknięcie myszą w pole wyboru kolumny Zaznacz wiersza, zdarzeniami okna: wciśnięcie, klik, puszczenie.</summary>
    Private Shared Sub KliknijZaznacz(f As Form1, id As Integer)
        ' Column 0 is the Zaznacz check column; the mouse point is the middle of that cell, so the
        ' grid's hit test finds the check box.
        Dim r = f.DGVdane.GetCellDisplayRectangle(0, Wiersz(f, id).Index, False)
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        ' The three events come in the order a real click gives them, so each handler sees the
        ' state it would see for a mouse click.
        For Each zdarzenie In {"OnMouseDown", "OnMouseClick", "OnMouseUp"}
            Wywolaj(f.DGVdane, zdarzenie, m)
        Next
    End Sub

    Private Shared Function Kolumny(f As Form1) As String
        ' The visible columns are joined by name in DisplayIndex order, the order a user sees.
        Return String.Join(",", f.DGVdane.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.Name))
    End Function

    ''' <summary>
    ''' Każdy z 16 rodzajów źródłowych pokazuje tylko swoje dokumenty (src_dok_typ) z okresu i magazynu,
    ''' w kolejności kolumn z ReloadZamowienia także po odświeżeniu; status, rezerwacja, terminowość i okres
    ''' zawężają listę zamówień, a statusy innych dokumentów mają swoje opcje.
    ''' </summary>
    <Fact>
    Public Sub ListaWgRodzajuOkresuIStatusu()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        ' Only unexpected windows that appear after this count are checked at the end, so those
        ' left by earlier tests are ignored.
        Dim bylo As Integer = Okna.Nieoczekiwane.Count
        ' własne ZK po terminie: termin 2 XII, dokument powiązany 5 XII
        Dim zk As Integer = DaneTestowe.NowyDokument(f, f.OSF.DokManager().DodajZK(), 1, {1, 1})
        ' The new ZK is moved to warehouse 1 and given a 2 December deadline with a linked
        ' document on 5 December, so it counts as completed late and shows only under option 2 of
        ' cmbM_terminowe.
        Srodowisko.Wykonaj("UPDATE dok__Dokument SET dok_MagId=1, dok_DataWyst='2026-12-01 00:00:00', dok_TerminRealizacji='2026-12-02 00:00:00', dok_DoDokDataWyst='2026-12-05 00:00:00' WHERE dok_Id=" & zk)
        Try
            Okres(f, #11/1/2026#, #12/31/2026#)
            ' Index k - 1 holds the expected demo ids for kind k; for example kind 2 expects
            ' "8,9", and an empty string means no demo document of that kind matches the period
            ' and warehouse.
            Dim oczekiwane As String() = {"1,2,3,4,6,7", "8,9", "10,11,12,13", "", "", "", "17,18", "17", "26", "24,25", "21", "19,20", "19", "", "23", "22"}
            For k As Integer = 1 To 16
                Assert.True(f.cmbM_rodzaj_src.WybierzOpcjeID(k))
                ' Any status is chosen so that the status filter of each kind hides nothing.
                f.cmbM_status.WybierzDowolny()
                Assert.Equal(oczekiwane(k - 1), Demo(f))
                ' Every row, test-created ones included, must have the document type that
                ' src_dok_typ gives for this kind.
                Assert.All(f.DGVdane.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Equal(CInt(f.src_dok_typ(k - 1)), CInt(r.Cells("dok_Typ").Value)))
                Dim kol As String = Kolumny(f)
                ' The expected column order is Kolejnosc with the hidden columns skipped.
                Assert.Equal(String.Join(",", Kolejnosc.Where(Function(n) f.DGVdane.Columns(n).Visible)), kol)
                f.ReloadZamowienia(False, True)
                ' The column order after the reload must be the same as before it.
                Assert.Equal(kol, Kolumny(f))
            Next

            ' Zamówienia: status (statusreal), rezerwacja tylko dla ZK, terminowość wg dokumentu powiązanego
            f.cmbM_rodzaj_src.WybierzOpcjeID(1)
            ' Orders have no status option 4; other documents do, as checked further on.
            Assert.False(f.cmbM_status.WybierzOpcjeID(4))
            For i As Integer = 1 To 3
                f.cmbM_status.WybierzOpcjeID(i)
                ' Status 1 expects "2,3,6", status 2 "4,7" and status 3 "1".
                Assert.Equal({"2,3,6", "4,7", "1"}(i - 1), Demo(f))
            Next
            f.cmbM_status.WybierzDowolny()
            f.cmbM_Rezerwacja.WybierzOpcjeID(1)
            Assert.Equal("2,4", Demo(f))
            f.cmbM_Rezerwacja.WybierzOpcjeID(2)
            Assert.Equal("1,3,6,7", Demo(f))
            f.cmbM_Rezerwacja.WybierzDowolny()
            f.cmbM_terminowe.WybierzOpcjeID(1)
            ' On-time option 1 keeps documents 1 and 4 and leaves out the late ZK created above;
            ' option 2 below is the reverse.
            Assert.Contains(1, Ids(f)) : Assert.Contains(4, Ids(f)) : Assert.DoesNotContain(zk, Ids(f))
            f.cmbM_terminowe.WybierzOpcjeID(2)
            Assert.DoesNotContain(1, Ids(f)) : Assert.DoesNotContain(4, Ids(f)) : Assert.Contains(zk, Ids(f))
            f.cmbM_terminowe.WybierzDowolny()
            ' kwoty w walucie, dokument powiązany, dni płatności
            Assert.Equal(930D, CDec(Wiersz(f, 3).Cells("dok_WartBrutto").Value))
            Assert.Equal(3690D, CDec(Wiersz(f, 4).Cells("zre_KwWartosc").Value))
            Assert.Equal("FS 1/MAG/2026", Wiersz(f, 1).Cells("dok_DoDokNrPelny").Value)
            Assert.Equal(14, CInt(Wiersz(f, 1).Cells("dok_PlatTerminDni").Value))
            ' Moving the start to 1 December drops the November documents 1 and 2, leaving
            ' "3,4,6,7".
            Okres(f, #12/1/2026#, #12/31/2026#)
            Assert.Equal("3,4,6,7", Demo(f))
            f.cmbM_rodzaj_src.WybierzOpcjeID(2)
            f.cmbM_status.WybierzOpcjeID(1)
            Assert.Equal("9", Demo(f))

            ' Inne dokumenty: rezerwacja i terminowość wyłączone, statusy wywołany/odłożony/wycofany/unieważniony
            f.cmbM_rodzaj_src.WybierzOpcjeID(1)
            ' A reservation filter set on orders must be reset to -1 (any) once the kind changes
            ' to one without reservations.
            f.cmbM_Rezerwacja.WybierzOpcjeID(1)
            Okres(f, #11/1/2026#, #12/31/2026#)
            f.cmbM_rodzaj_src.WybierzOpcjeID(3)
            Assert.Equal(-1, f.cmbM_Rezerwacja.WybraneId)
            ' Or rather than OrElse evaluates all three controls; none may be visible for this
            ' kind.
            Assert.False(f.lk_Terminowe.Visible Or f.lk_Rezerwacja.Visible Or f.ch_OznaczZrealizowane.Visible)
            ' Option 4 exists for other documents and selects only document 12.
            Assert.True(f.cmbM_status.WybierzOpcjeID(4))
            Assert.Equal("12", Demo(f))
            f.cmbM_status.WybierzOpcjeID(1)
            Assert.Equal("10,11,13", Demo(f))
            Assert.Equal("ZK 1/MAG/2026", Wiersz(f, 10).Cells("dok_DoDokNrPelny").Value)
            f.cmbM_status.WybierzOpcjeID(2)
            Assert.Equal("", Demo(f))
            f.cmbM_rodzaj_src.WybierzOpcjeID(10)
            Assert.Equal("SKLEP - Sklep", Wiersz(f, 24).Cells("adrh_Nazwa").Value)
            ' No window other than the expected ones may have appeared during this test.
            Assert.Empty(Okna.Nieoczekiwane.Skip(bylo))
        Finally
            Przywroc(f)
        End Try
    End Sub

    ''' <summary>
    ''' Id "dowolny" (-1) i "brak" (0) filtrów kategorii i flagi (flaga: "jakakolwiek" z grupy rodzaju, konkretna
    ''' tylko z tej grupy) oraz magazyny źródłowe w obu trybach konf.VBool9: lista wielokrotnego wyboru
    ''' z "dowolny" (bez warunku magazynu) i pojedynczy wybór; magazyn docelowy idzie za jednym źródłowym.
    ''' </summary>
    <Fact>
    Public Sub FiltryDowolnyBrakIMagazynyZrodlowe()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Dim bylo As Integer = Okna.Nieoczekiwane.Count
        Try
            Okres(f, #11/1/2026#, #12/31/2026#)
            f.cmbM_status.WybierzDowolny()
            ' lista magazynów: 0 "dowolny", 1 MAG, 2 SKLEP (MAG2 ukryty dla operatora)
            Link(f.lk_MagSrc)
            ' The CheckedListBox is read from Wybor_Opcji's private field lista, so items can be
            ' checked exactly as a user would check them.
            Dim lista = CType(GetType(Wybor_Opcji).GetField("lista", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f.opc_MagSrc), CheckedListBox)
            lista.SetItemChecked(2, True)
            Assert.Equal("1,2,3,4,5,6,7", Demo(f))
            ' With only SKLEP left checked the list shows document 5, and the target warehouse
            ' follows the single source warehouse, id 3.
            lista.SetItemChecked(1, False)
            Assert.Equal("5", Demo(f))
            Assert.Equal(3, f.cmbM_MagDst.WybraneId)
            f.cmbM_rodzaj_src.WybierzOpcjeID(14)
            Assert.Equal("", Demo(f))
            ' Checking "dowolny" drops the warehouse condition, so document 27 of kind 14 appears
            ' even though it was not listed for SKLEP alone.
            lista.SetItemChecked(0, True)
            Assert.Equal("27", Demo(f))
            lista.SetItemChecked(1, True)
            ' After MAG is checked, only MAG is left checked, and the target warehouse goes back
            ' to 1.
            Assert.Equal({1}, f.opc_MagSrc.ZaznaczoneID)
            Assert.Equal(1, f.cmbM_MagDst.WybraneId)

            f.cmbM_rodzaj_src.WybierzOpcjeID(3)
            ' Category "brak" (0) shows documents without a category, here 12, while category 1
            ' shows 10, 11 and 13.
            f.cmbM_kategoria.WybierzBrak()
            Assert.Equal("12", Demo(f))
            f.cmbM_kategoria.WybierzOpcjeID(1)
            Assert.Equal("10,11,13", Demo(f))
            f.cmbM_kategoria.WybierzDowolny()

            Konfiguracja(f, True)
            Assert.True(f.lk_flaga.Visible AndAlso f.DGVdane.Columns("flw").Visible)
            f.cmbM_flaga.WybierzBrak()
            Assert.Equal("10,12,13", Demo(f))
            ' 1999999999 is the "any flag" option of this kind's group, so it shows only the
            ' flagged document 11.
            f.cmbM_flaga.WybierzOpcjeID(1999999999)
            Assert.Equal("11", Demo(f))
            Assert.True(f.cmbM_flaga.WybierzOpcjeID(3))
            Assert.Equal("11", Demo(f))
            ' Flag 11 is not in this kind's group, so it cannot be chosen; for orders below it
            ' can.
            Assert.False(f.cmbM_flaga.WybierzOpcjeID(11))
            f.cmbM_rodzaj_src.WybierzOpcjeID(1)
            ' Changing the kind resets the flag filter to -1.
            Assert.Equal(-1, f.cmbM_flaga.WybraneId)
            f.cmbM_flaga.WybierzOpcjeID(1999999999)
            Assert.Equal("1,6", Demo(f))
            f.cmbM_flaga.WybierzOpcjeID(11)
            Assert.Equal("6", Demo(f))
            f.cmbM_flaga.WybierzDowolny()
            ' pojedynczy magazyn źródłowy przejął wybór z listy
            Assert.Equal(1, f.cmbM_MagSrc.WybraneId)
            f.cmbM_MagSrc.WybierzOpcjeID(3)
            Assert.Equal("5", Demo(f))
            Assert.Equal(3, f.cmbM_MagDst.WybraneId)
            f.cmbM_MagSrc.WybierzOpcjeID(1)
            Konfiguracja(f, False)
            ' With the options off, the combo is no longer initialised, the flw column is hidden,
            ' and the list keeps MAG checked.
            Assert.False(f.cmbM_MagSrc.Zainicjowany Or f.DGVdane.Columns("flw").Visible)
            Assert.Equal({1}, f.opc_MagSrc.ZaznaczoneID)
            Assert.Empty(Okna.Nieoczekiwane.Skip(bylo))
        Finally
            Przywroc(f)
        End Try
    End Sub

    ''' <summary>
    ''' Ikony i podpowiedzi (CellFormatting): status realizacji zamówienia i status innego dokumentu, rezerwacja,
    ''' flaga z tekstem albo komentarzem.
    ''' </summary>
    <Fact>
    Public Sub IkonyIPodpowiedziStatusuRezerwacjiIFlagi()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        ' Assert.Same checks that CellFormatting returns the very Image object stored in Form1's
        ' arrays, not a copy, and that the tooltip text matches exactly.
        Dim sprawdz = Sub(id As Integer, kolumna As String, obraz As Image, tekst As String)
                          Dim c As DataGridViewCell = Wiersz(f, id).Cells(kolumna)
                          Assert.Same(obraz, c.FormattedValue)
                          Assert.Equal(tekst, c.ToolTipText)
                      End Sub
        Try
            Okres(f, #11/1/2026#, #12/31/2026#)
            f.cmbM_status.WybierzDowolny()
            sprawdz(1, "status", Form1.StatusImage(7), "Zrealizowane")
            sprawdz(4, "status", Form1.StatusImage(6), "Zrealizowane cześciowo")
            sprawdz(7, "status", Form1.StatusImage(8), "Zrealizowane z fakt. zal. cząstk.")
            sprawdz(2, "rezerwacja", Form1.RezerwacjaImage(1), "R - z rezerwacją")
            ' A flag with a linked document shows that document's number and date as its tooltip;
            ' a flag with a comment shows the comment.
            sprawdz(1, "flw", Form1.FlagaImage(1), "Dokument powiązany: FS 1/MAG/2026 z 04.11.2026")
            sprawdz(6, "flw", Form1.FlagaImage(2), "Klient czeka na toner")
            f.cmbM_rodzaj_src.WybierzOpcjeID(3)
            ' Other documents use their own status images, here index 2 for a cancelled document.
            sprawdz(12, "status", Form1.StatusImage(2), "Anulowany")
            f.cmbM_rodzaj_src.WybierzOpcjeID(7)
            sprawdz(17, "flw", Form1.FlagaImage(3), "Do sprawdzenia")
        Finally
            Przywroc(f)
        End Try
    End Sub

    ''' <summary>
    ''' Odświeżanie: link Odśwież i F5 wczytują nowe dokumenty, zostawiają sortowanie i wybrany wiersz;
    ''' po zmianie rodzaju sortowania nie ma.
    ''' </summary>
    <Fact>
    Public Sub OdswiezenieZachowujeSortowanieIWiersz()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Try
            f.cmbM_status.WybierzDowolny()
            f.DGVdane.Sort(f.DGVdane.Columns("dok_NrPelny"), ComponentModel.ListSortDirection.Descending)
            ' Document 3 is made the current row, so the test can check that refreshing keeps it.
            f.DGVdane.CurrentCell = Wiersz(f, 3).Cells("dok_NrPelny")
            Dim zk As Integer = DaneTestowe.NowyDokument(f, f.OSF.DokManager().DodajZK(), 1, {1, 1})
            ' A new document shows up only after a refresh.
            Assert.DoesNotContain(zk, Ids(f))
            Link(f.lnk_odswiez)
            Assert.Contains(zk, Ids(f))
            Klawisz(f.DGVdane, Keys.F5)
            Assert.Equal("dok_NrPelny", f.DGVdane.SortedColumn.Name)
            Dim nr = f.DGVdane.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("dok_NrPelny").Value)).ToList
            ' The rows must still be in descending ordinal order of their numbers after both
            ' refreshes.
            Assert.Equal(nr.OrderByDescending(Function(n) n, StringComparer.Ordinal), nr)
            Assert.Equal(3, Biezacy(f))
            ' zmiana rodzaju przebudowuje kolumny i porzuca sortowanie, także przy następnym odświeżeniu
            f.cmbM_rodzaj_src.WybierzOpcjeID(2)
            f.cmbM_status.WybierzOpcjeID(1)
            ' Choosing a status reloads the list, and after the change of kind no sort column
            ' comes back.
            Assert.Null(f.DGVdane.SortedColumn)
        Finally
            Przywroc(f)
        End Try
    End Sub

    ''' <summary>
    ''' F8 filtruje listę wg nabywcy albo odbiorcy (nazwa, symbol, adres) i numerów, także po odświeżeniu,
    ''' Esc go zdejmuje; F7 szuka w nabywcach od bieżącego wiersza w dół.
    ''' </summary>
    <Fact>
    Public Sub FiltrF8ISzukanieF7WgNabywcyIOdbiorcy()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        ' Typing the text and pressing Enter in the filter box runs the search, for F8 and for F7
        ' alike.
        Dim szukaj = Sub(tekst As String)
                         f.tx_left_filtr.Text = tekst
                         Klawisz(f.tx_left_filtr, Keys.Enter)
                     End Sub
        Try
            Okres(f, #11/1/2026#, #12/31/2026#)
            f.cmbM_status.WybierzDowolny()
            Klawisz(f, Keys.F8)
            ' ImageIndex 2 marks F8 filter mode; F7 search mode below uses 8.
            Assert.Equal(2, f.bt_left_filtr_ok.ImageIndex)
            szukaj("kowal")
            Assert.Equal("", Demo(f))
            ' The quote and the percent sign do not break the search, and it still finds documents
            ' 2 and 6.
            szukaj("nowa'k%")
            Assert.Equal("2,6", Demo(f))
            szukaj("Warszawa")
            Assert.Equal("1,4,7", Demo(f))
            szukaj("PO-2026")
            Assert.Equal("3", Demo(f))
            ' Option 2 searches receivers, so "kowal", which matched no buyer, now finds document
            ' 2.
            f.cmbM_F8_Szukaj.WybierzOpcjeID(2)
            szukaj("kowal")
            Assert.Equal("2", Demo(f))
            Klawisz(f.DGVdane, Keys.F5)
            Assert.Equal("2", Demo(f))
            ' Esc hides the panel and the list shows all documents again.
            Klawisz(f.tx_left_filtr, Keys.Escape)
            Assert.False(f.Panel_F8.Visible)
            Assert.Equal("1,2,3,4,6,7", Demo(f))

            f.SzukajF7ToolStripMenuItem.PerformClick()
            Assert.Equal(8, f.bt_left_filtr_ok.ImageIndex)
            f.DGVdane.CurrentCell = Wiersz(f, 1).Cells("dok_NrPelny")
            szukaj("NOWAK")
            ' The search starts below document 1 and stops at the first match, document 2; Enter
            ' again goes on to the next match, 6, without filtering the list.
            Assert.Equal(2, Biezacy(f))
            Klawisz(f.tx_left_filtr, Keys.Enter)
            Assert.Equal(6, Biezacy(f))
            Assert.Equal("1,2,3,4,6,7", Demo(f))
        Finally
            ' The search mode is set back to buyers here because Przywroc does not reset it.
            f.cmbM_F8_Szukaj.WybierzOpcjeID(1)
            Przywroc(f)
        End Try
    End Sub

    ''' <summary>
    ''' Zaznaczanie, odznaczanie i odwracanie wybranych wierszy (menu linku Zaznacz, menu podręczne,
    ''' Spacja, podwójne kliknięcie, kliknięcie w kolumnie Zaznacz – każde odwraca raz, także po przejściu do
    ''' innego wiersza) i wszystkich – tylko tych, które przepuszcza filtr F8.
    ''' </summary>
    <Fact>
    Public Sub ZaznaczanieWybranychIWszystkich()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Try
            Okres(f, #11/1/2026#, #12/31/2026#)
            f.cmbM_status.WybierzDowolny()
            Wybierz(f, 2, 3)
            f.ZaznaczWybraneToolStripMenuItem1.PerformClick()
            Assert.Equal("2,3", Demo(f, True))
            Wybierz(f, 3)
            f.OdznaczZaznaczoneToolStrip.PerformClick()
            Assert.Equal("2", Demo(f, True))
            f.DGVdane.CurrentCell = Wiersz(f, 4).Cells("dok_NrPelny")
            Wybierz(f, 2, 4)
            ' Space toggles every selected row, not only the current one: 2 goes off and 4 comes
            ' on.
            Klawisz(f.DGVdane, Keys.Space)
            Assert.Equal("4", Demo(f, True))
            Wybierz(f, 1)
            ' A double click on row 1 toggles it, giving "1,4".
            Wywolaj(f.DGVdane, "OnCellMouseDoubleClick", New DataGridViewCellMouseEventArgs(4, Wiersz(f, 1).Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)))
            Assert.Equal("1,4", Demo(f, True))
            Wybierz(f, 4, 6)
            f.OdwróćWybraneToolStripMenuItem1.PerformClick()
            Assert.Equal("1,6", Demo(f, True))
            ' Each click on the check cell toggles only the clicked row, once, even when the
            ' previous click was on another row.
            KliknijZaznacz(f, 2)
            Assert.Equal("1,2,6", Demo(f, True))
            KliknijZaznacz(f, 2)
            Assert.Equal("1,6", Demo(f, True))
            KliknijZaznacz(f, 3)
            KliknijZaznacz(f, 2)
            Assert.Equal("1,2,3,6", Demo(f, True))
            KliknijZaznacz(f, 3)
            KliknijZaznacz(f, 2)
            Assert.Equal("1,6", Demo(f, True))
            f.ZaznaczWszystkieToolStripMenuItem.PerformClick()
            Assert.Equal("1,2,3,4,6,7", Demo(f, True))
            f.FiltrujF8ToolStripMenuItem.PerformClick()
            f.tx_left_filtr.Text = "nowak"
            f.bt_left_filtr_ok.PerformClick()
            ' With the F8 filter for "nowak" on, clearing all marks only the rows it lets through,
            ' 2 and 6, so after cancelling the filter 1, 3, 4 and 7 stay marked.
            f.OdznaczWszystkieToolStripMenuItem1.PerformClick()
            f.bt_left_filtr_cancel.PerformClick()
            Assert.Equal("1,3,4,7", Demo(f, True))
            f.OdwróćWszystkieToolStripMenuItem.PerformClick()
            Assert.Equal("2,6", Demo(f, True))
            f.OdznaczWszystkieToolStripMenuItem.PerformClick()
            Assert.Equal("", Demo(f, True))
        Finally
            Przywroc(f)
        End Try
    End Sub

    ''' <summary>Lista w schowku – nagłówki widocznych kolumn w ich kolejności i wiersze, rozdzielone tabulatorem.</summary>
    <Fact>
    Public Sub KopiowanieListyDoSchowka()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Try
            Okres(f, #11/1/2026#, #12/31/2026#)
            f.cmbM_status.WybierzDowolny()
            ' The clipboard is cleared first, so old text cannot make the test pass.
            Clipboard.Clear()
            f.KopiujDoSchowkaToolStripMenuItem.PerformClick()
            Dim linie = Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            ' Tabs become "|" so the header can be compared as one line; the hidden flw column is
            ' not part of it.
            Assert.Equal("Zaznacz|S|R|Data wystawienia|Numer dokumentu|Numer oryg.|Kontrahent/Magazyn|Symbol|Termin realizacji|Wart.zamówienia (waluta)|Zrealizowano (waluta)|Waluta|Uwagi|Kategoria",
                         linie(0).Replace(vbTab, "|"))
            ' One header line plus one line per grid row.
            Assert.Equal(f.DGVdane.Rows.Count + 1, linie.Length)
            ' The expected dates and amount are built with the same format strings as the copied
            ' text, so the row matches under any culture; the image columns S and R copy as empty
            ' text.
            Assert.Contains("False|||" & #12/1/2026#.ToString("yyyy/MM/dd") & "|ZK 3/MAG/2026|PO-2026-118|Export GmbH|EXPORT|" & #12/22/2026#.ToString("yyyy/MM/dd") & "|" & 930D.ToString("###,###,###,##0.00") & "|0.00|EUR||Eksport",
                            linie.Select(Function(l) l.Replace(vbTab, "|")))
        Finally
            Przywroc(f)
        End Try
    End Sub

    ''' <summary>
    ''' Podgląd wydruku listy (DataGridPrinter) – tytuł z okresem, tylko widoczne kolumny w ich kolejności
    ''' i wiersze przepuszczone przez filtr F8; wydruk przez okno wyboru drukarki, a bez drukarki (CUPS) komunikat błędu.
    ''' </summary>
    <Fact>
    Public Sub PodgladIWydrukListy()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Dim bylo As Integer = Okna.Nieoczekiwane.Count
        Dim prt As DataGridPrinter = Nothing, strony As Integer, drukarka As Boolean
        Dim jestDrukarka As Boolean = Printing.PrinterSettings.InstalledPrinters.Count > 0
        ' This reads a private instance field from the given declaring type, which lets the test
        ' look at PrintDocument and DataGridPrinter internals.
        Dim pole = Function(o As Object, t As Type, n As String) t.GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o)
        Try
            Okres(f, #12/1/2026#, #12/31/2026#)
            f.cmbM_status.WybierzDowolny()
            f.FiltrujF8ToolStripMenuItem.PerformClick()
            f.tx_left_filtr.Text = "ABC"
            f.bt_left_filtr_ok.PerformClick()
            ' Bez drukarki podgląd Mono sam zgłasza "No printers are installed." (gdy zdąży przed testem; to nie
            ' komunikat programu); okno podglądu jest zamykane dopiero po zamknięciu tego komunikatu.
            Okna.Gdy(Function(x) TypeOf x Is PrintPreviewDialog AndAlso Not Application.OpenForms.Cast(Of Form).Any(AddressOf Okna.JestKomunikatem),
                Sub(x)
                    Dim d = CType(x, PrintPreviewDialog)
                    ' The backing delegate of PrintDocument's PrintPage event has the
                    ' DataGridPrinter as its Target, so the test reaches the printer object the
                    ' program built.
                    prt = CType(CType(pole(d.Document, GetType(Printing.PrintDocument), "PrintPage"), [Delegate]).Target, DataGridPrinter)
                    Dim pc As New Printing.PreviewPrintController
                    ' PreviewPrintController renders the pages into memory, so Print produces
                    ' pages that can be counted and nothing is sent to a printer.
                    d.Document.PrintController = pc
                    Try
                        d.Document.Print()
                        strony = pc.GetPreviewPageInfo().Length
                    Catch ex As Printing.InvalidPrinterException
                        strony = -1 ' bez drukarki Mono nie robi stron podglądu
                    Finally
                        ' The dialog is closed in Finally, so PerformClick returns even when
                        ' printing fails.
                        d.Close()
                    End Try
                End Sub)
            f.PodglądwydrukuListyToolStripMenuItem.PerformClick()
            ' Without a printer the Mono message is expected and is taken off the unexpected list.
            If Not jestDrukarka Then Okna.Nieoczekiwane.Remove("No printers are installed.")
            Assert.Equal("Lista dokumentów z okresu: 01.12.2026 - 31.12.2026", prt.Title)
            Assert.Equal(If(jestDrukarka, 1, -1), strony)
            Assert.Equal(Kolumny(f), String.Join(",", CType(pole(prt, GetType(DataGridPrinter), "Kolumny"), List(Of DataGridViewColumn)).Select(Function(c) c.Name)))
            ' The printer's rows must be exactly the grid rows left by the F8 "ABC" filter, in the
            ' same order.
            Assert.Equal(Ids(f), CType(pole(prt, GetType(DataGridPrinter), "Wiersze"), List(Of DataGridViewRow)).Select(Function(r) CInt(r.Cells("dok_id").Value)))
            Assert.Equal("4,7", Demo(f))

            ' okno drukarki jest i bez drukarek; wtedy wydruk kończy się komunikatem błędu
            Okna.Gdy(Function(x) x.Text = "Print", Sub(x)
                                                      drukarka = True
                                                      Okna.Kliknij(x, "OK")
                                                  End Sub)
            ' Without a printer the program's own error message is expected and answered with OK.
            If Not jestDrukarka Then Okna.Komunikat("Błąd wydruku listy", "OK")
            f.DrukujListęToolStripMenuItem.PerformClick()
            Assert.True(drukarka)
            Assert.Equal(Not jestDrukarka, Okna.Komunikaty.Any(Function(k) k.Contains("Błąd wydruku listy")))
            Assert.Empty(Okna.Nieoczekiwane.Skip(bylo))
        Finally
            Przywroc(f)
        End Try
    End Sub

    ''' <summary>
    ''' Zamknięcie okna zapisuje filtry w rejestrze i zamyka Sferę z połączeniem; następny start je odtwarza –
    ''' okres i kategorię zawsze, status, terminowość, rezerwację i znacznik realizacji tylko przy tym samym rodzaju
    ''' źródłowym. Zostawia uruchomione okno dla dalszych testów.
    ''' </summary>
    <Fact>
    Public Sub ZamkniecieZapisujeFiltryANastepnyStartJeOdtwarza()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Dim bylo As Integer = Okna.Nieoczekiwane.Count
        ' Period, status, on-time, reservation and category are set to values other than the
        ' start-up ones, so restoring them proves they came from the registry.
        Wywolaj(f.GTOkres, "Wybierz", GT_WyborDaty.RodzajOkresuEnum.BiezacyMiesiac)
        f.cmbM_status.WybierzOpcjeID(2) : f.cmbM_terminowe.WybierzOpcjeID(1) : f.cmbM_Rezerwacja.WybierzOpcjeID(1) : f.cmbM_kategoria.WybierzOpcjeID(4)
        f.ch_OznaczZrealizowane.Checked = False
        f.Close()
        Assert.True(f.IsDisposed)
        ' Closing the window must also have closed the SQL connection.
        Assert.Equal(ConnectionState.Closed, f.Myconn.SqlConn.State)
        Dim g As Form1 = ProgramTestowy.Uruchomiony()
        Assert.Equal(GT_WyborDaty.RodzajOkresuEnum.BiezacyMiesiac, g.GTOkres.WybranyRodzajOkresu)
        Assert.Equal({2, 1, 1, 4}, {g.cmbM_status.WybraneId, g.cmbM_terminowe.WybraneId, g.cmbM_Rezerwacja.WybraneId, g.cmbM_kategoria.WybraneId})
        Assert.False(g.ch_OznaczZrealizowane.Checked)
        g.cmbM_rodzaj_src.WybierzOpcjeID(3)
        g.cmbM_status.WybierzOpcjeID(2)
        g.Close()
        Dim h As Form1 = ProgramTestowy.Uruchomiony()
        ' Kind 3 chosen before the last close is not restored: the start comes back with kind 1
        ' and status 1, the on-time and reservation filters are -1, and category 4 is still kept.
        Assert.Equal(1, h.cmbM_rodzaj_src.WybraneId)
        Assert.Equal({1, -1, -1, 4}, {h.cmbM_status.WybraneId, h.cmbM_terminowe.WybraneId, h.cmbM_Rezerwacja.WybraneId, h.cmbM_kategoria.WybraneId})
        Assert.Empty(Okna.Nieoczekiwane.Skip(bylo))
        ' Przywroc puts the filters back, and the registry keys below undo the saved period and
        ' category for later starts.
        Przywroc(h)
        Form1.RegPath.WriteRegConfigKey("Kategoria", -1) ' rejestr też bez zmian dla dalszych startów
        Form1.RegPath.WriteRegConfigKey("OkresDokumentow", CInt(GT_WyborDaty.RodzajOkresuEnum.BiezacyRok))
    End Sub

End Class
