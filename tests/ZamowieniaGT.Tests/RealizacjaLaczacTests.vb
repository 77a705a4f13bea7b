Imports System.Globalization
Imports InsERT
Imports Wspolne_RALSAZA
Imports ZamowieniaGT

''' <summary>
''' Zrealizuj Łącząc (bt_ZrealizujGrupujac): zaznaczone dokumenty → jeden dokument docelowy. Każdy test
''' ustawia swoje rodzaje, magazyn i konfigurację (Ustawienia) i przywraca je na końcu.
''' </summary>
Public Class RealizacjaLaczacTests

    ''' <summary>
    ''' ZK z rabatem i usługą → FS zapisana bez okna: pozycje, ceny, sumy, numer, powiązanie FS → ZK,
    ''' gotówka, uwagi z numerem i uwagami ZK, flaga na FS i na ZK, ZK zrealizowane (8) i znika z listy,
    ''' bez pytania o różnicowe, magazyn Sfery bez zmian.
    ''' </summary>
    <Fact>
    Public Sub ZkDoFsZapisanaPowiazanaIOznaczona()
        Using u As New Ustawienia(1, 1, AddressOf ZFlaga)
            Dim t = Towar(10)
            Dim zk = NoweZk(1, Sub(d) d.Uwagi = "pilne", {t, 2, 100, 10}, {7, 1, 100})
            Dim nrZk = W("SELECT dok_NrPelny FROM dok__Dokument WHERE dok_Id=" & zk), n = Okna.Komunikaty.Count
            Dim fs = Realizuj(u.F, 2, zk)
            Assert.Equal("FS " & W("SELECT MAX(dok_Nr) FROM dok__Dokument WHERE dok_Typ=2 AND dok_MagId=1") & "/MAG/2026|1|1|" & zk & "|" & nrZk & "|280|344.4|344.4|Zrealizowano na podstawie: " & nrZk & " Uwagi: pilne",
                         Wiersze("SELECT dok_NrPelny, dok_MagId, dok_PlatnikId, dok_DoDokId, dok_DoDokNrPelny, dok_WartNetto, dok_WartBrutto, dok_KwGotowka, dok_Uwagi FROM dok__Dokument WHERE dok_Id=" & fs))
            Assert.Equal("7|1|100|0|100|100;" & t & "|2|100|10|90|180",
                         Wiersze("SELECT ob_TowId, ob_Ilosc, ob_CenaNetto, ob_Rabat, ob_CenaNettoPoRab, ob_WartNetto FROM dok_Pozycja WHERE ob_DokHanId=" & fs & " ORDER BY ob_TowId"))
            Assert.Equal("8", W("SELECT dok_Status FROM dok__Dokument WHERE dok_Id=" & zk))
            Assert.Equal("Zrealizowany|Zrealizowano na podstawie: " & nrZk, Wiersze("SELECT flg_Text, flw_Komentarz FROM fl_Wartosc INNER JOIN fl__Flagi ON flg_Id=flw_IdFlagi WHERE flw_IdObiektu=" & fs))
            Assert.StartsWith("Zrealizowany|Dokument powiązany: " & W("SELECT dok_NrPelny FROM dok__Dokument WHERE dok_Id=" & fs) & " z ",
                              Wiersze("SELECT flg_Text, flw_Komentarz FROM fl_Wartosc INNER JOIN fl__Flagi ON flg_Id=flw_IdFlagi WHERE flw_IdObiektu=" & zk))
            Assert.DoesNotContain(u.F.DGVdane.Rows.Cast(Of DataGridViewRow), Function(r) CInt(r.Cells("dok_id").Value) = zk)
            Assert.Equal(1, u.F.OSF.MagazynId())
            Assert.DoesNotContain(Okna.Komunikaty.Skip(n), Function(k) k.Contains("różnicowe"))
        End Using
    End Sub

    ''' <summary>
    ''' Łączenie pozycji (VInt4 × VInt5) w oknie dokumentu (VBool6: zawsze do ręcznej edycji): 0 łączy równe
    ''' pozycje, 1 zostawia każdą, 2 łączy bez względu na cenę (cena średnia z wartości), VInt5 1 rozdziela wg
    ''' dokumentów i dopisuje "Na podst:" z numerem. Okno zamknięte bez zapisu nie zostawia dokumentu.
    ''' </summary>
    <Fact>
    Public Sub PozycjeLaczoneWgKonfiguracji()
        Using u As New Ustawienia(1, 1, Sub(k) k.VBool6 = True)
            Dim t = Towar(0)
            Dim a = NoweZk(1, Nothing, {t, 2, 100}, {7, 1, 50}), b = NoweZk(1, Nothing, {t, 3, 100}, {7, 1, 60})
            Dim nrA = W("SELECT dok_NrPelny FROM dok__Dokument WHERE dok_Id=" & a)
            Dim s = "TB" & t
            For Each p In {({0, 0}, s & "|5|100;TRANSPORT|1|50;TRANSPORT|1|60"),
                           ({1, 0}, s & "|2|100;" & s & "|3|100;TRANSPORT|1|50;TRANSPORT|1|60"),
                           ({2, 0}, s & "|5|100;TRANSPORT|2|55"),
                           ({0, 1}, s & "|2|100;" & s & "|3|100;TRANSPORT|1|50;TRANSPORT|1|60")}
                Form1.konf.VInt4 = p.Item1(0) : Form1.konf.VInt5 = p.Item1(1)
                Dim pozycje As String() = Nothing, nazwy As String = ""
                WOknie(Sub(g)
                           pozycje = g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Towar").Value) & "|" & Liczba(r.Cells("Ilosc").Value) & "|" & Liczba(r.Cells("Cena").Value)).OrderBy(Function(x) x, StringComparer.Ordinal).ToArray
                           nazwy = String.Join(";", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Nazwa").Value))
                       End Sub, "Zamknij")
                Assert.Equal(0, Realizuj(u.F, 2, a, b))
                Assert.Equal(p.Item2, String.Join(";", pozycje))
                If p.Item1(1) = 1 Then Assert.Contains("Na podst:      " & nrA, nazwy)
            Next
            Assert.Equal("5|5", Wiersze("SELECT MIN(dok_Status), MAX(dok_Status) FROM dok__Dokument WHERE dok_Id IN (" & a & "," & b & ")"))
        End Using
    End Sub

    ''' <summary>
    ''' Ostrzeżenia przy różnych płatnikach, odbiorcach, walutach, rodzajach VAT, podstawach cen i płatnościach;
    ''' waluta mieszana → PLN w pierwszym pytaniu; "Nie" w drugim pytaniu nie tworzy niczego.
    ''' </summary>
    <Fact>
    Public Sub OstrzezeniaORozniacychSieZrodlach()
        Using u As New Ustawienia(1, 1)
            Dim t = Towar(10)
            Dim a = NoweZk(1, Nothing, {t, 1, 100})
            Dim b = NoweZk(3, Sub(d)
                              d.OdbiorcaId = 2 : d.WalutaSymbol = "EUR" : d.WalutaKurs = 4.2 : d.LiczonyOdCenBrutto = True : d.TransakcjaRodzajOperacjiVat = 1
                          End Sub, {t, 1, 100})
            Platnosc(b, "dok_KwPrzelew")
            Dim przed = W("SELECT MAX(dok_Id) FROM dok__Dokument"), n = Okna.Komunikaty.Count
            Okna.Komunikat("Czy chcesz zrealizować", "Nie")
            Realizuj(u.F, 2, a, b)
            Assert.Contains(Okna.Komunikaty.Skip(n), Function(k) k.Contains("Realizacja dokumentów nastąpi w walucie: PLN"))
            Dim ostrz = Okna.Komunikaty.Last(Function(k) k.Contains("Czy chcesz zrealizować"))
            For Each s In {"różni kontrahenci", "różni odbiorcy", "różnych walutach", "różnymi transakcjami VAT", "w.g. cen: brutto", "różnymi formami płatnośc"}
                Assert.Contains(s, ostrz)
            Next
            Assert.Equal(przed, W("SELECT MAX(dok_Id) FROM dok__Dokument"))
        End Using
    End Sub

    ''' <summary>
    ''' Ceny i płatność z ZK (Form1.RealizacjaLaczac): ZK od cen brutto z rabatem i kartą → FS od brutto, karta; ZK w EUR
    ''' z przelewem → FS w EUR po kursie wg dok_Parametr (średni NBP z dnia poprzedniego), przelew;
    ''' kredyt kupiecki 14 dni → termin płatności; raty → kwota i forma rat.
    ''' </summary>
    <Fact>
    Public Sub CenyWalutaIPlatnoscZeZk()
        Using u As New Ustawienia(1, 1)
            Dim t = Towar(20)
            Dim zk = NoweZk(2, Sub(d) d.LiczonyOdCenBrutto = True, {t, 2, 100, 10})
            Platnosc(zk, "dok_KwKarta", ", dok_KartaId=4")
            Dim fs = Realizuj(u.F, 2, zk)
            Assert.Equal("0|123|10|221.4|221.4|4|0", Wiersze("SELECT dok_CenyTyp, ob_CenaBrutto, ob_Rabat, ob_WartBrutto, dok_KwKarta, dok_KartaId, dok_KwGotowka FROM dok__Dokument INNER JOIN dok_Pozycja ON ob_DokHanId=dok_Id WHERE dok_Id=" & fs))

            zk = NoweZk(5, Sub(d)
                               d.WalutaSymbol = "EUR" : d.WalutaKurs = 4.21
                           End Sub, {t, 1, 100})
            Platnosc(zk, "dok_KwPrzelew")
            fs = Realizuj(u.F, 2, zk)
            Dim kurs = CDec(Srodowisko.Wartosc("SELECT TOP 1 wk_Sredni FROM sl_WalutaKurs WHERE wk_Symbol='EUR' AND wk_Data<'" & Today.ToString("yyyy-MM-dd") & "' ORDER BY wk_Data DESC"))
            Assert.NotEqual(4.21D, kurs)
            Assert.Equal("EUR|" & Liczba(kurs) & "|100|" & Liczba(Math.Round(100 * kurs, 2)) & "|" & Liczba(Math.Round(Math.Round(100 * kurs, 2) * 1.23D, 2)),
                         Wiersze("SELECT dok_Waluta, dok_WalutaKurs, ob_CenaWaluta, ob_CenaNetto, dok_KwPrzelew FROM dok__Dokument INNER JOIN dok_Pozycja ON ob_DokHanId=dok_Id WHERE dok_Id=" & fs))

            zk = NoweZk(1, Nothing, {t, 1, 100})
            Platnosc(zk, "dok_KwDoZaplaty", ", dok_PlatTermin='" & Today.AddDays(14).ToString("yyyy-MM-dd") & " 00:00:00'")
            fs = Realizuj(u.F, 2, zk)
            Assert.Equal("123|0|14", Wiersze("SELECT dok_KwDoZaplaty, dok_KwGotowka, DATEDIFF(dd, dok_DataWyst, dok_PlatTermin) FROM dok__Dokument WHERE dok_Id=" & fs))

            zk = NoweZk(1, Nothing, {t, 1, 100})
            Platnosc(zk, "dok_KwKredyt", ", dok_KredytId=6")
            fs = Realizuj(u.F, 2, zk)
            Assert.Equal("123|6|0", Wiersze("SELECT dok_KwKredyt, dok_KredytId, dok_KwGotowka FROM dok__Dokument WHERE dok_Id=" & fs))
        End Using
    End Sub

    ''' <summary>
    ''' Brak towaru przy zapisie (ZapiszSymulacja) → komunikat i okno dokumentu, w którym użytkownik zmniejsza
    ''' ilość i zapisuje; zamówienie różnicowe (VBool8) z tym samym numerem i literą A, a różnicowe do niego
    ''' z kolejną literą B.
    ''' </summary>
    <Fact>
    Public Sub BrakTowaruOknoIRoznicoweZKolejnaLitera()
        Using u As New Ustawienia(1, 1, Sub(k) k.VBool8 = True)
            Dim t = Towar(3)
            Dim zk = NoweZk(1, Nothing, {t, 5, 100})
            Dim nr = W("SELECT dok_Nr FROM dok__Dokument WHERE dok_Id=" & zk), n = Okna.Komunikaty.Count
            For Each p In {(2, "A", 3), (1, "B", 2)}
                Dim ilosc = p.Item1, uwagi = W("SELECT dok_Uwagi FROM dok__Dokument WHERE dok_Id=" & zk)
                Okna.Komunikat("Brak towaru na stanie do automatycznego wystawienia dokumentu", "OK")
                WOknie(Sub(g)
                           g.CurrentCell = g.Rows(0).Cells("Ilosc")
                           g.BeginEdit(True) : g.EditingControl.Text = ilosc.ToString : g.EndEdit()
                       End Sub, "Zapisz")
                Okna.Komunikat("Czy utworzyć zamówienie różnicowe ?", "Yes")
                Dim fs = Realizuj(u.F, 2, zk)
                Assert.Equal(t & "|" & ilosc, Wiersze("SELECT ob_TowId, ob_Ilosc FROM dok_Pozycja WHERE ob_DokHanId=" & fs))
                Assert.Equal("8", W("SELECT dok_Status FROM dok__Dokument WHERE dok_Id=" & zk))
                Dim nowy = W("SELECT MAX(dok_Id) FROM dok__Dokument WHERE dok_Typ=16")
                Assert.Equal("ZK " & nr & p.Item2 & "/MAG/2026|5|" & t & "|" & p.Item3 & "|Zamówienie różnicowe na podst.: " & W("SELECT dok_NrPelny FROM dok__Dokument WHERE dok_Id=" & zk) & If(uwagi = "", "", " Uwagi: " & uwagi),
                             Wiersze("SELECT dok_NrPelny, dok_Status, ob_TowId, ob_Ilosc, dok_Uwagi FROM dok__Dokument INNER JOIN dok_Pozycja ON ob_DokHanId=dok_Id WHERE dok_Id=" & nowy))
                zk = CInt(nowy)
            Next
            Assert.Equal(2, Okna.Komunikaty.Skip(n).Count(Function(k) k.StartsWith("Brak towaru na stanie do automatycznego wystawienia dokumentu.")))

            ' Dwa zamówienia: jedno różnicowe na całą resztę, z numerem nowszego i literą A.
            t = Towar(3)
            Dim a = NoweZk(1, Nothing, {t, 2, 100}), b = NoweZk(1, Nothing, {t, 3, 100})
            Dim przed = W("SELECT MAX(dok_Id) FROM dok__Dokument")
            Okna.Komunikat("Brak towaru na stanie do automatycznego wystawienia dokumentu", "OK")
            WOknie(Sub(g)
                       g.CurrentCell = g.Rows(0).Cells("Ilosc")
                       g.BeginEdit(True) : g.EditingControl.Text = "3" : g.EndEdit()
                   End Sub, "Zapisz")
            Okna.Komunikat("Czy utworzyć zamówienie różnicowe ?", "Yes")
            Realizuj(u.F, 2, a, b)
            Assert.Equal("ZK " & W("SELECT dok_Nr FROM dok__Dokument WHERE dok_Id=" & b) & "A/MAG/2026|" & t & "|2",
                         Wiersze("SELECT dok_NrPelny, ob_TowId, ob_Ilosc FROM dok__Dokument INNER JOIN dok_Pozycja ON ob_DokHanId=dok_Id WHERE dok_Typ=16 AND dok_Id>" & przed))
        End Using
    End Sub

    ''' <summary>
    ''' Wstępne MM (ch_genMM) przy magazynie docelowym innym niż źródłowy: MM z MAG do SKLEP z uwagą
    ''' "Przesunięcie MM do:", potem FS w SKLEP; flaga ZK wymienia MM; magazyn Sfery wraca do MAG. Źródłowy
    ''' SKLEP i docelowy MAG, w którym jest Sfera: MM z SKLEP do MAG, FS w MAG. Magazynu, którego nie ma,
    ''' UstawMagazyn nie ustawia.
    ''' </summary>
    <Fact>
    Public Sub WstepneMmIDokumentWMagazynieDocelowym()
        Using u As New Ustawienia(1, 1, AddressOf ZFlaga)
            Dim t = Towar(5)
            Dim zk = NoweZk(1, Nothing, {t, 2, 100})
            u.F.cmbM_MagDst.WybierzOpcjeID(3)
            Assert.True(u.F.ch_genMM.Enabled)
            u.F.ch_genMM.Checked = True
            Dim mm = Realizuj(u.F, 9, zk)
            Dim fs = W("SELECT dok_Id FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & zk)
            Assert.Equal("1|3|Przesunięcie MM do: " & W("SELECT dok_NrPelny FROM dok__Dokument WHERE dok_Id=" & zk) & "|" & t & "|2",
                         Wiersze("SELECT dok_MagId, dok_OdbiorcaId, dok_Uwagi, ob_TowId, ob_Ilosc FROM dok__Dokument INNER JOIN dok_Pozycja ON ob_DokMagId=dok_Id WHERE dok_Id=" & mm))
            Assert.Equal("3|2", Wiersze("SELECT dok_MagId, ob_Ilosc FROM dok__Dokument INNER JOIN dok_Pozycja ON ob_DokHanId=dok_Id WHERE dok_Id=" & fs))
            Assert.Equal("1|3;3|0", Wiersze("SELECT st_MagId, st_Stan FROM tw_Stan WHERE st_TowId=" & t & " ORDER BY st_MagId"))
            Assert.StartsWith("Dokument MM wstępny, powiązany: " & W("SELECT dok_NrPelny FROM dok__Dokument WHERE dok_Id=" & mm),
                              W("SELECT flw_Komentarz FROM fl_Wartosc WHERE flw_IdObiektu=" & zk))
            Assert.Equal(1, u.F.OSF.MagazynId())

            t = Towar(0)
            Srodowisko.Wykonaj("INSERT INTO tw_Stan (st_TowId, st_MagId, st_Stan) VALUES (" & t & ", 3, 4)")
            u.F.OSF.UstawMagazyn(3)
            zk = NoweZk(1, Nothing, {t, 2, 100})
            u.F.OSF.UstawMagazyn(1)
            u.F.opc_MagSrc.ZaznaczID(1, False) : u.F.opc_MagSrc.ZaznaczID(3, True)
            Try
                u.F.cmbM_MagDst.WybierzOpcjeID(3) : u.F.cmbM_MagDst.WybierzOpcjeID(1)
                u.F.ch_genMM.Checked = True
                mm = Realizuj(u.F, 9, zk)
            Finally
                u.F.opc_MagSrc.ZaznaczID(3, False) : u.F.opc_MagSrc.ZaznaczID(1, True)
            End Try
            Assert.Equal("3|1", Wiersze("SELECT dok_MagId, dok_OdbiorcaId FROM dok__Dokument WHERE dok_Id=" & mm))
            Assert.Equal("1", W("SELECT dok_MagId FROM dok__Dokument WHERE dok_Typ=2 AND dok_DoDokId=" & zk))
            Assert.Equal(1, u.F.OSF.MagazynId())
            Okna.Komunikat("Błąd ustawienia magazynu", "OK")
            Assert.False(u.F.OSF.UstawMagazyn(99))
            Assert.Equal(1, u.F.OSF.MagazynId())
        End Using
    End Sub

    ''' <summary>
    ''' Rodzaj źródłowy 16 (RZ, pozycje po ob_DokHanId): RZ → PZ, które zawsze idzie do okna; zapisane
    ''' w oknie ma pozycje RZ.
    ''' </summary>
    <Fact>
    Public Sub RzNaPzZRodzajuZrodlowego16()
        Using u As New Ustawienia(16, 10)
            Dim t = Towar(0)
            Dim rz = DaneTestowe.NowyDokument(u.F, u.F.OSF.DokManager().DodajRZ(), 4, {t, 3})
            WOknie(Nothing, "Zapisz")
            Dim pz = Realizuj(u.F, 10, rz)
            Assert.Equal("4|" & t & "|3|60", Wiersze("SELECT dok_OdbiorcaId, ob_TowId, ob_Ilosc, ob_CenaNetto FROM dok__Dokument INNER JOIN dok_Pozycja ON ob_DokMagId=dok_Id WHERE dok_Id=" & pz))
        End Using
    End Sub

    ''' <summary>
    ''' Po okresie próbnym (start próby 45 dni temu, sprawdzenie jak przy starcie) Demo dodaje tylko cztery
    ''' pozycje z pięciu, a brakująca daje pytanie o różnicowe. Okres próbny przywracany na końcu.
    ''' </summary>
    <Fact>
    Public Sub PoOkresieProbnymTylkoCzteryPozycje()
        Using u As New Ustawienia(1, 1)
            Dim start = CDate(Srodowisko.Wartosc("SELECT prb_DataStartu FROM zgt_Proba"))
            Try
                Srodowisko.Wykonaj("UPDATE zgt_Proba SET prb_DataStartu='" & Today.AddDays(-45).ToString("yyyy-MM-dd") & " 00:00:00'")
                SprawdzProbe(u.F)
                Assert.True(Form1.Demo And u.F.WerDem.Visible)
                Dim zk = NoweZk(1, Nothing, {7, 1, 101}, {7, 1, 102}, {7, 1, 103}, {7, 1, 104}, {7, 1, 105})
                Okna.Komunikat("Czy utworzyć zamówienie różnicowe ?", "No")
                Dim n = Okna.Komunikaty.Count
                Dim fs = Realizuj(u.F, 2, zk)
                Assert.Equal("4", W("SELECT COUNT(*) FROM dok_Pozycja WHERE ob_DokHanId=" & fs))
                Assert.Contains(Okna.Komunikaty.Skip(n), Function(k) k.Contains("Czy utworzyć zamówienie różnicowe ?"))
            Finally
                Srodowisko.Wykonaj("UPDATE zgt_Proba SET prb_DataStartu='" & start.ToString("yyyy-MM-dd") & " 00:00:00'")
                SprawdzProbe(u.F)
            End Try
            Assert.False(Form1.Demo)
        End Using
    End Sub

    ' Flaga "Zrealizowany" na dokumentach (VBool5, VStr1).
    Private Shared Sub ZFlaga(k As Konfiguracja_RALSAZA)
        k.VBool5 = True : k.VStr1 = "Zrealizowany"
    End Sub

    ' Sprawdzenie NIP-u i wersji próbnej jak przy starcie programu (bez komunikatu).
    Private Shared Sub SprawdzProbe(f As Form1)
        Form1.Demo = Not SprawdzNip(f.Myconn.SqlConn, Form1.okNip, False, Nothing)
        Assert.True(Konfiguracja_RALSAZA.SprawdzWersjaDemoCzasowa(Form1.ProgramNumer, Form1.Demo, Form1.WersjaDoPisania, Form1.WersjaUprawenien, f.Myconn.SqlConn, Form1.Reg_Proj, Form1.DemoData, Form1.Licencja_Numer, f.WerDem, Form1.okNip, True, "", "", ""))
    End Sub

    ''' <summary>Rodzaj źródłowy, docelowy, magazyn MAG, oznaczanie zrealizowanych i konfiguracja na czas testu.</summary>
    Private Class Ustawienia
        Implements IDisposable
        Public ReadOnly F As Form1 = ProgramTestowy.Uruchomiony()
        Private ReadOnly Konf As Konfiguracja_RALSAZA = Form1.konf
        Private ReadOnly BylZrodlo, BylCel, BylMag As Integer
        Private ReadOnly BylOznacz As Boolean

        Sub New(zrodlo As Integer, cel As Integer, Optional zmien As Action(Of Konfiguracja_RALSAZA) = Nothing)
            BylZrodlo = F.cmbM_rodzaj_src.WybraneId : BylCel = F.cmbM_rodzaj.WybraneId : BylMag = F.cmbM_MagDst.WybraneId : BylOznacz = F.ch_OznaczZrealizowane.Checked
            Form1.konf = New Konfiguracja_RALSAZA(F.Myconn.SqlConn, 1, Form1.ProgramNumer) With {.VBool2 = True, .VBool5 = False, .VBool6 = False, .VBool8 = False, .VInt4 = 0, .VInt5 = 0, .VInt6 = 1}
            If zmien IsNot Nothing Then zmien(Form1.konf)
            F.cmbM_rodzaj_src.WybierzOpcjeID(zrodlo) : F.cmbM_status.WybierzOpcjeID(1) : F.cmbM_rodzaj.WybierzOpcjeID(cel) : F.cmbM_MagDst.WybierzOpcjeID(1)
            F.ch_OznaczZrealizowane.Checked = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Form1.konf = Konf
            F.cmbM_rodzaj_src.WybierzOpcjeID(BylZrodlo) : F.cmbM_rodzaj.WybierzOpcjeID(BylCel) : F.cmbM_MagDst.WybierzOpcjeID(BylMag)
            F.ch_OznaczZrealizowane.Checked = BylOznacz
        End Sub
    End Class

    ''' <summary>Zaznacza dokumenty, klika Zrealizuj Łącząc i potwierdza; zwraca id pierwszego nowego dokumentu typu typ (0 gdy brak).</summary>
    Private Shared Function Realizuj(f As Form1, typ As Integer, ParamArray ids As Integer()) As Integer
        Dim przed = W("SELECT MAX(dok_Id) FROM dok__Dokument")
        DaneTestowe.Zaznacz(f, ids)
        Okna.Komunikat("Czy zrealizować", "Tak")
        f.bt_ZrealizujGrupujac.PerformClick()
        Return CInt(W("SELECT ISNULL(MIN(dok_Id),0) FROM dok__Dokument WHERE dok_Typ=" & typ & " AND dok_Id>" & przed))
    End Function

    ''' <summary>Własny towar (23 %, netto 100, zakup 60) ze stanem w MAG.</summary>
    Private Shared Function Towar(stan As Integer) As Integer
        Dim id = CInt(Srodowisko.Wartosc("INSERT INTO tw__Towar (tw_Symbol, tw_Nazwa, tw_Rodzaj, tw_JednMiary, tw_IdVatSp, tw_IdVatZak, tw_CenaNetto, tw_CenaBrutto, tw_CenaZakupu) VALUES ('TB', 'Towar testu B', 1, 'szt.', 1, 1, 100, 123, 60); SELECT SCOPE_IDENTITY()"))
        Srodowisko.Wykonaj("UPDATE tw__Towar SET tw_Symbol='TB" & id & "' WHERE tw_Id=" & id & "; INSERT INTO tw_Stan (st_TowId, st_MagId, st_Stan) VALUES (" & id & ", 1, " & stan & ")")
        Return id
    End Function

    ''' <summary>Zapisuje ZK kontrahenta w MAG z pozycjami {towar, ilość, cena netto[, rabat]}; ustaw: nagłówek przed pozycjami.</summary>
    Private Shared Function NoweZk(kh As Integer, ustaw As Action(Of SuDokument), ParamArray poz As Integer()()) As Integer
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Dim d As SuDokument = f.OSF.DokManager().DodajZK()
        d.KontrahentId = kh
        If ustaw IsNot Nothing Then ustaw(d)
        Return DaneTestowe.NowyDokument(f, d, 0, poz)
    End Function

    ''' <summary>Cała kwota ZK w jednej formie płatności (kolumna kwoty i dodatkowe kolumny).</summary>
    Private Shared Sub Platnosc(id As Integer, kolumna As String, Optional dalej As String = "")
        Srodowisko.Wykonaj("UPDATE dok__Dokument SET dok_KwGotowka=0, " & kolumna & "=dok_WartBrutto" & dalej & " WHERE dok_Id=" & id)
    End Sub

    ''' <summary>Odpowiada na okno dokumentu Sfery (Wyswietl): akcja na siatce pozycji, potem przycisk.</summary>
    Private Shared Sub WOknie(akcja As Action(Of DataGridView), przycisk As String)
        Okna.Gdy(Function(o) o.GetType.Name = "OknoDokumentu",
                 Sub(o)
                     Try
                         If akcja IsNot Nothing Then akcja(Okna.Kontrolki(o).OfType(Of DataGridView).First())
                     Finally
                         Okna.Kliknij(o, przycisk)
                     End Try
                 End Sub)
    End Sub

    Private Shared Function W(sql As String) As String
        Return Liczba(Srodowisko.Wartosc(sql))
    End Function

    Private Shared Function Liczba(v As Object) As String
        Return If(TypeOf v Is Decimal, CDec(v).ToString("0.####", CultureInfo.InvariantCulture), Convert.ToString(v, CultureInfo.InvariantCulture))
    End Function

    ''' <summary>Wiersze zapytania jako "a|b;c|d".</summary>
    Private Shared Function Wiersze(sql As String) As String
        Dim t As New DataTable
        Using c = Srodowisko.Polaczenie(), a As New SqlClient.SqlDataAdapter(sql, c)
            a.Fill(t)
        End Using
        Return String.Join(";", t.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(AddressOf Liczba))))
    End Function

End Class
