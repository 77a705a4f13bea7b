Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Wspolne_RALSAZA
Imports ZamowieniaGT

Public Class RealizacjaSeryjnaTests

    ' Rodzaje docelowe na liście cmbM_rodzaj (id = indeks + 1).
    Private Const NaFS As Integer = 1, NaWZ As Integer = 5, NaZD As Integer = 13

    Private Function NoweZK(f As Form1, kh As Integer, ParamArray poz As Integer()()) As Integer
        Return DaneTestowe.NowyDokument(f, f.OSF.DokManager().DodajZK(), kh, poz)
    End Function

    Private Function Wiersz(zapytanie As String) As DataRow
        Dim t As New DataTable
        Using c = Srodowisko.Polaczenie(), a As New SqlDataAdapter(zapytanie, c)
            a.Fill(t)
        End Using
        Assert.Equal(1, t.Rows.Count)
        Return t.Rows(0)
    End Function

    Private Function Liczba(zapytanie As String) As Integer
        Return CInt(Srodowisko.Wartosc(zapytanie))
    End Function

    ''' <summary>
    ''' Zaznacza dokumenty i realizuje je przyciskiem Zrealizuj Seryjnie jako rodzaj docelowy: okno ustawień
    ''' wypełnia ustaw i naciska Wykonaj (odrzucone – Anuluj); zwraca tekst okna wyniku zamkniętego przyciskiem Zamknij.
    ''' </summary>
    Private Function Realizuj(f As Form1, rodzaj As Integer, ustaw As Action(Of fm_RealizacjaSeryjna), ParamArray ids As Integer()) As String
        Dim log As String = ""
        f.cmbM_rodzaj.WybierzOpcjeID(rodzaj)
        DaneTestowe.Zaznacz(f, ids)
        Okna.Gdy(Of fm_RealizacjaSeryjna)(
            Sub(d)
                ustaw(d)
                d.bt_realizuj.PerformClick()
                If d.Wynik <> 1 Then d.bt_Anuluj.PerformClick()
            End Sub)
        Okna.Gdy(Function(o) TypeOf o Is LogResult AndAlso Okna.Kontrolki(o).Any(Function(c) c.Text = "Zamknij"),
                 Sub(o)
                     log = Okna.TekstOkna(o)
                     Okna.Kliknij(o, "Zamknij")
                 End Sub)
        f.bt_ZrealizujSeryjnie.PerformClick()
        f.cmbM_rodzaj.WybierzOpcjeID(NaFS)
        Return log
    End Function

    Private Function StubLog() As String
        Return File.ReadAllText(Environment.GetEnvironmentVariable("INSERT_STUB_LOG"))
    End Function

    ''' <summary>
    ''' Okno ustawień otwarte przyciskiem (lista drukarek przez System.Management, wzorzec domyślny tego
    ''' komputera – nazwa z Wtsapi32 albo komputera), wybory trafiają do FS: odbiorca taki jak kontrahent, przelew,
    ''' flagi, kategoria, uwagi, fiskalizacja bez drukarki systemowej; FS wskazuje ZK, ZK zrealizowane.
    ''' </summary>
    <Fact>
    Public Sub UstawieniaOknaTrafiajaDoDokumentow()
        Dim f = ProgramTestowy.Uruchomiony()
        Dim dok = f.OSF.DokManager().DodajZK()
        dok.OdbiorcaId = 2 : dok.Uwagi = "Dzwonić przed"
        Dim zk = DaneTestowe.NowyDokument(f, dok, 1, {1, 2})
        Dim nr As String = Srodowisko.Wartosc("SELECT dok_NrPelny FROM dok__Dokument WHERE dok_Id=" & zk)
        Dim wzorzec As Integer
        Srodowisko.Wykonaj("INSERT INTO wy_WzDomyslny (wzd_Typ, wzd_WzorzecId, wzd_NazwaKomputera) VALUES (101, 20, @p0)", Environment.MachineName)
        Dim oznacz = f.ch_OznaczZrealizowane.Checked
        f.ch_OznaczZrealizowane.Checked = True
        Dim log As String
        Try
            log = Realizuj(f, NaFS,
                Sub(d)
                    wzorzec = d.cmbM_WzorzecWydruku.WybraneId
                    d.cmbM_OdbWybor.WybierzOpcjeID(2)
                    d.cmbM_FormaPlatnosci.WybierzOpcjeID(2) : d.rb_PZaplPrzelewem.Checked = True
                    d.cmbM_FlagaDst.WybierzOpcjeNazwa("Pilny") : d.cmbM_FlagaSrc.WybierzOpcjeNazwa("Zrealizowany")
                    d.cmbM_Kategoria.WybierzOpcjeID(5)
                    d.ch_UwagiDokumentRealizowany.Checked = True : d.ch_UwagiPrzenos.Checked = True
                    ' Fiskalizacja zostaje zaznaczona po odznaczeniu wydruku (bez drukarki systemowej).
                    d.ch_DrukujDokument.Checked = True : d.ch_Fiskalizuj.Checked = True : d.ch_DrukujDokument.Checked = False
                End Sub, zk)
        Finally
            Srodowisko.Wykonaj("DELETE FROM wy_WzDomyslny WHERE wzd_WzorzecId=20")
            f.ch_OznaczZrealizowane.Checked = oznacz
        End Try
        Assert.Equal(20, wzorzec)
        Dim fs = Wiersz("SELECT * FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & zk)
        Assert.Contains(nr & "......=> ", log)
        Assert.Contains("OK (" & fs("dok_NrPelny").ToString & ") Wydruk OK", log)
        Assert.Equal({1, 1, 5}, {CInt(fs("dok_PlatnikId")), CInt(fs("dok_OdbiorcaId")), CInt(fs("dok_KatId"))})
        Assert.Equal(CDec(fs("dok_WartBrutto")), CDec(fs("dok_KwPrzelew")))
        Assert.Equal(0D, CDec(fs("dok_KwGotowka")))
        Assert.Equal("Zrealizowano na podstawie: " & nr & " Uwagi: Dzwonić przed", fs("dok_Uwagi"))
        Assert.Equal("Pilny", Srodowisko.Wartosc("SELECT flg_Text FROM fl_Wartosc INNER JOIN fl__Flagi ON flg_Id=flw_IdFlagi WHERE flw_IdObiektu=" & fs("dok_Id")))
        Assert.Equal("Zrealizowany", Srodowisko.Wartosc("SELECT flg_Text FROM fl_Wartosc INNER JOIN fl__Flagi ON flg_Id=flw_IdFlagi WHERE flw_IdObiektu=" & zk))
        Assert.Equal(8, Liczba("SELECT dok_Status FROM dok__Dokument WHERE dok_Id=" & zk))
        Dim druk = StubLog()
        Assert.Contains("RejestrujNaUF dokument=" & fs("dok_NrPelny").ToString & " id=" & fs("dok_Id").ToString & " drukarkaFiskalna=1", druk)
        Assert.Contains("id=" & fs("dok_Id").ToString & " wzorzec=20 drukarka=(domyślna) kopie=0 tylkoKopie=True", druk)
    End Sub

    ''' <summary>
    ''' Przerwij w oknie wyniku kończy serię po bieżącym dokumencie; zamówienie wskazuje swoje WZ,
    ''' następne zaznaczone zostaje bez realizacji.
    ''' </summary>
    <Fact>
    Public Sub PrzerwijWOknieWynikuKonczySerie()
        Dim f = ProgramTestowy.Uruchomiony()
        Dim a = NoweZK(f, 1, {4, 1}), b = NoweZK(f, 1, {4, 1})
        Dim okno = CType(GetType(Form1).GetField("fmLogRes", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), LogResult)
        Dim tx = Okna.Kontrolki(okno).OfType(Of TextBox).First()
        Dim klik As Boolean = False
        ' Użytkownik naciska Przerwij, gdy pierwszy dokument jest w toku.
        Dim h As EventHandler = Sub()
                                    If Not klik AndAlso tx.Text.Contains("=> ") Then klik = True : Okna.Kliknij(okno, "Przerwij")
                                End Sub
        AddHandler tx.TextChanged, h
        Dim log As String
        Try
            log = Realizuj(f, NaWZ, Sub(d)
                                  End Sub, a, b)
        Finally
            RemoveHandler tx.TextChanged, h
        End Try
        Assert.Contains("PRZERWANO", log)
        Assert.Equal(11, Liczba("SELECT W.dok_Typ FROM dok__Dokument Z INNER JOIN dok__Dokument W ON W.dok_Id=Z.dok_DoDokId WHERE Z.dok_Id=" & a))
        Assert.Equal(0, Liczba("SELECT COUNT(*) FROM dok__Dokument WHERE dok_Id=" & b & " AND dok_DoDokId IS NOT NULL"))
    End Sub

    ''' <summary>
    ''' Brak towaru (TON-01: 1 szt. w MAG) wg wyboru: przerwij z błędem – bez FS; odłożony – FS odłożona; wycofany
    ''' z MM wstępnym do SKLEP – MM odłożone (przesunięcie nie bywa wycofane), FS w SKLEP wycofana, magazyn Sfery wraca.
    ''' </summary>
    <Fact>
    Public Sub BrakTowaruWgWyboru()
        Dim f = ProgramTestowy.Uruchomiony()
        Dim a = NoweZK(f, 3, {11, 50}), b = NoweZK(f, 3, {11, 50}), c = NoweZK(f, 3, {11, 50})
        Dim log = Realizuj(f, NaFS, Sub(d) d.cmbM_BrakTowaru.WybierzOpcjeID(1), a)
        Assert.Contains("Brak towaru na stanie", log)
        Assert.Equal(0, Liczba("SELECT COUNT(*) FROM dok__Dokument WHERE dok_DoDokId=" & a))
        Realizuj(f, NaFS, Sub(d) d.cmbM_BrakTowaru.WybierzOpcjeID(3), b)
        Assert.Equal(3, Liczba("SELECT dok_Status FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & b))

        Dim przed = Liczba("SELECT MAX(dok_Id) FROM dok__Dokument")
        f.cmbM_MagDst.WybierzOpcjeID(3)
        f.ch_genMM.Checked = True
        Try
            Realizuj(f, NaFS, Sub(d) d.cmbM_BrakTowaru.WybierzOpcjeID(2), c)
        Finally
            f.cmbM_MagDst.WybierzOpcjeID(1)
        End Try
        Dim mm = Wiersz("SELECT dok_Status, dok_MagId, dok_OdbiorcaId FROM dok__Dokument WHERE dok_Typ=9 AND dok_Id>" & przed)
        Assert.Equal({3, 1, 3}, {CInt(mm(0)), CInt(mm(1)), CInt(mm(2))})
        Dim fs = Wiersz("SELECT dok_Status, dok_MagId FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & c)
        Assert.Equal({0, 3}, {CInt(fs(0)), CInt(fs(1))})
        Assert.Equal(1, f.OSF.MagazynId())
    End Sub

    ''' <summary>
    ''' Źródło PW (cmbM_rodzaj_src id 14, PodajParametryDokumentu: 13 → PW): bez kontrahenta, więc okno
    ''' proponuje kontrahenta wybranego – wyszukany w polu GT_KhInstynkt trafia na WZ; PW bez powiązania jak ZK.
    ''' </summary>
    <Fact>
    Public Sub ZrodloPWZKontrahentemWyszukanym()
        Dim f = ProgramTestowy.Uruchomiony()
        Dim pw = DaneTestowe.NowyDokument(f, f.OSF.DokManager().DodajPW(), 0, {4, 1})
        Dim przed = Liczba("SELECT MAX(dok_Id) FROM dok__Dokument")
        Dim wybor As Integer, zrodlo = f.cmbM_rodzaj_src.WybraneId
        f.cmbM_rodzaj_src.WybierzOpcjeID(14)
        Try
            Realizuj(f, NaWZ, Sub(d)
                                wybor = d.cmbM_KhWybor.WybraneId
                                ' Pisze część nazwy i wybiera pierwszą pozycję listy klawiszem Enter.
                                d.tx_KhNazwa.Text = "hurt"
                                GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d.tx_KhNazwa, {New KeyEventArgs(Keys.Enter)})
                            End Sub, pw)
        Finally
            f.cmbM_rodzaj_src.WybierzOpcjeID(zrodlo)
        End Try
        Assert.Equal(3, wybor)
        Dim wz = Wiersz("SELECT dok_PlatnikId, dok_OdbiorcaId FROM dok__Dokument WHERE dok_Typ=11 AND dok_Id>" & przed)
        Assert.Equal({4, 4}, {CInt(wz(0)), CInt(wz(1))})
        Assert.Equal(0, Liczba("SELECT COUNT(*) FROM dok__Dokument WHERE dok_Id=" & pw & " AND dok_DoDokId IS NOT NULL"))
    End Sub

    ''' <summary>
    ''' Form1.PrzerobDokument: kontrahent z pola własnego ZK (pwd_Kontrahent01), odbiorca z dokumentu źródłowego, cesja płatności
    ''' na odbiorcę; ZK bez pola własnego (pierwsze na liście) – błąd w oknie wyniku i brak FS: z "Przerwij realizację
    ''' po wystąpieniu błędu" seria kończy się na nim, bez tej opcji idzie dalej.
    ''' </summary>
    <Fact>
    Public Sub KontrahentZPolaWlasnegoICesja()
        Dim f = ProgramTestowy.Uruchomiony()
        Dim dok = f.OSF.DokManager().DodajZK()
        dok.OdbiorcaId = 2
        Dim b = NoweZK(f, 1, {1, 1}), a = DaneTestowe.NowyDokument(f, dok, 1, {1, 1})
        Srodowisko.Wykonaj("INSERT INTO pw_Dane (pwd_TypObiektu, pwd_IdObiektu, pwd_Kontrahent01) VALUES (-8, @p0, 3)", a)
        Dim log As String = ""
        For Each przerwij In {True, False}
            log = Realizuj(f, NaFS, Sub(d)
                                        d.cmbM_KhWybor.WybierzOpcjeID(4) : d.cmbM_KhPole.WybierzOpcjeID(1)
                                        d.ch_Cesja.Checked = True
                                        d.ch_PrzerwijBlad.Checked = przerwij
                                    End Sub, b, a)
            Assert.Equal(przerwij, log.Contains("PRZERWANO"))
            Assert.Equal(If(przerwij, 0, 1), Liczba("SELECT COUNT(*) FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & a))
        Next
        Dim fs = Wiersz("SELECT dok_PlatnikId, dok_OdbiorcaId, dok_CesjaPlatnosci FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & a)
        Assert.Equal({3, 2}, {CInt(fs(0)), CInt(fs(1))})
        Assert.True(CBool(fs(2)))
        Assert.Contains("Nie udało się ustalić kontrahenta", log)
        Assert.Equal(0, Liczba("SELECT COUNT(*) FROM dok__Dokument WHERE dok_DoDokId=" & b))
    End Sub

    ''' <summary>
    ''' Form1.PrzepiszDokument: płatność z ZK w proporcjach (po 1/4 gotówka, przelew, termin 14 dni, raty) na FS o innej kwocie
    ''' (ceny z kartoteki): każda forma w tej samej części, raty z kredytem ZK, termin zachowuje liczbę dni.
    ''' </summary>
    <Fact>
    Public Sub PlatnoscZZamowieniaWProporcjach()
        Dim f = ProgramTestowy.Uruchomiony()
        Dim dok = f.OSF.DokManager().DodajZK()
        dok.KontrahentId = 1
        Dim poz = dok.Pozycje.Dodaj(12)
        poz.IloscJm = 2 : poz.CenaNettoPrzedRabatem = 300
        dok.Przelicz()
        dok.PlatnoscPrzelewKwota = 150 : dok.PlatnoscKredytKwota = 150 : dok.PlatnoscKredytTermin = Today.AddDays(14)
        dok.PlatnoscRatyKwota = 150 : dok.PlatnoscRatyId = 6
        dok.Przelicz()
        dok.Zapisz()
        Dim zk = CInt(dok.Identyfikator)
        Realizuj(f, NaFS, Sub(d) d.cmbM_Ceny.WybierzOpcjeID(2), zk)
        Dim fs = Wiersz("SELECT * FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & zk)
        Assert.Equal(1000D, CDec(fs("dok_WartBrutto")))
        Assert.Equal({250D, 250D, 250D, 250D}, {CDec(fs("dok_KwPrzelew")), CDec(fs("dok_KwDoZaplaty")), CDec(fs("dok_KwKredyt")), CDec(fs("dok_KwGotowka"))})
        Assert.Equal(6, CInt(fs("dok_KredytId")))
        Assert.Equal(14, CDate(fs("dok_PlatTermin")).Subtract(CDate(fs("dok_DataWyst"))).Days)
    End Sub

    ''' <summary>
    ''' Okno ustawień: fiskalizacja bez wydruku przy dwóch drukarkach fiskalnych nie przechodzi bez wybrania
    ''' drukarki, wybrana trafia do FS; rodzaj docelowy ZD (bez listy statusów) daje się potwierdzić.
    ''' </summary>
    <Fact>
    Public Sub OknoWymagaDrukarkiFiskalnejIPrzyjmujeZD()
        Dim f = ProgramTestowy.Uruchomiony()
        Dim a = NoweZK(f, 1, {4, 1}), b = NoweZK(f, 1, {4, 1})
        Srodowisko.Wykonaj("INSERT INTO uf_Urzadzenie (uur_Id, uur_IdSterownik, uur_Nazwa) VALUES (4, 1, 'Druga'); " &
                           "INSERT INTO uf_Konfiguracja (uko_Id, uko_IdUrzadzenie, uko_Nazwa, uko_Komputer, uko_Siec) VALUES (4, 4, 'Druga', 'DEMO-PC', 1); " &
                           "INSERT INTO uf_KonfiguracjaProfil (ukp_Id, ukp_KonfiguracjaId, ukp_UzytkId) VALUES (2, 4, 2)")
        Dim wynik As Integer
        Try
            Realizuj(f, NaFS, Sub(d)
                                  d.ch_DrukujDokument.Checked = True : d.ch_Fiskalizuj.Checked = True : d.ch_DrukujDokument.Checked = False
                                  d.bt_realizuj.PerformClick()
                                  wynik = d.Wynik
                                  d.cmbM_Fiskalne.WybierzOpcjeID(4)
                              End Sub, a)
        Finally
            Srodowisko.Wykonaj("DELETE FROM uf_KonfiguracjaProfil WHERE ukp_Id=2; DELETE FROM uf_Konfiguracja WHERE uko_Id=4; DELETE FROM uf_Urzadzenie WHERE uur_Id=4")
        End Try
        Assert.Equal(0, wynik)
        Dim fs = Wiersz("SELECT dok_Id, dok_NrPelny FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & a)
        Assert.Contains("RejestrujNaUF dokument=" & fs(1).ToString & " id=" & fs(0).ToString & " drukarkaFiskalna=4", StubLog())
        Realizuj(f, NaZD, Sub(d)
                          End Sub, b)
        Assert.Equal(15, Liczba("SELECT W.dok_Typ FROM dok__Dokument Z INNER JOIN dok__Dokument W ON W.dok_Id=Z.dok_DoDokId WHERE Z.dok_Id=" & b))
    End Sub

    ''' <summary>
    ''' Przyciski LPC tylko przy NIP-ie Form1.NIPLPC (sprawdzanym przy starcie – stąd podproces); Paragon
    ''' realizuje zaznaczone ZK bez okna ustawień jako PAi ze stawką VAT "0" i otwiera okno wydruku.
    ''' </summary>
    <Fact>
    Public Sub PrzyciskiLPCTylkoDlaNipuLPC()
        Dim f = ProgramTestowy.Uruchomiony()
        Assert.False(f.bt_LPCPa.Visible)
        Dim zk = NoweZK(f, 1, {1, 1}, {9, 2})
        Dim nip = Srodowisko.Wartosc("SELECT pd_NIP FROM pd__Podmiot")
        Srodowisko.Wykonaj("UPDATE pd__Podmiot SET pd_NIP=@p0", "671-020-07-05")
        Dim w As KeyValuePair(Of Integer, String)
        Try
            w = Srodowisko.Podproces("RealizacjaSeryjnaTests.ParagonLPC")
        Finally
            Srodowisko.Wykonaj("UPDATE pd__Podmiot SET pd_NIP=@p0", nip)
        End Try
        Assert.True(w.Key = 0, w.Value)
        Assert.Contains("LPC widoczne: True", w.Value)
        Dim pa = Wiersz("SELECT dok_Id, dok_NrPelny FROM dok__Dokument WHERE dok_Typ=21 AND dok_PodTyp=2 AND dok_DoDokId=" & zk)
        Assert.Equal(0, Liczba("SELECT COUNT(*) FROM dok_Pozycja WHERE ob_VatProc<>0 AND ob_DokHanId=" & pa(0)))
        Assert.Contains("Drukuj dokument=" & pa(1).ToString & " id=" & pa(0).ToString & " oknoWydruku=True", StubLog())
    End Sub

    ''' <summary>Podproces: start przy NIP-ie LPC, zaznaczenie najnowszego ZK, przycisk Paragon.</summary>
    Public Sub ParagonLPC()
        Dim f = ProgramTestowy.Uruchomiony()
        Console.WriteLine("LPC widoczne: " & (f.bt_LPCPa.Visible AndAlso f.bt_LPCFs.Visible AndAlso f.bt_LPCWz.Visible))
        DaneTestowe.Zaznacz(f, Liczba("SELECT MAX(dok_Id) FROM dok__Dokument WHERE dok_Typ=16"))
        Okna.Gdy(Function(o) TypeOf o Is LogResult AndAlso Okna.Kontrolki(o).Any(Function(c) c.Text = "Zamknij"), Sub(o) Okna.Kliknij(o, "Zamknij"))
        f.bt_LPCPa.PerformClick()
        ' Zamyka okno jak użytkownik: Form1 z oknem wyniku zwalniane w finalizatorze kończy pod Mono proces błędem GDI+.
        f.Close()
    End Sub

End Class
