Imports System.Net
Imports System.Reflection
Imports Wspolne_RALSAZA
Imports ZamowieniaGT
Imports ZestManLib

Public Class WtyczkaIWersjaTests

    ''' <summary>
    ''' F3 pokazuje dokument tylko do odczytu (okno Sfery bez Zapisz); "Popraw dokument" otwiera go
    ''' do edycji – zmieniona ilość zapisana w bazie, lista przeładowana z nową wartością; płatności (karta
    ''' 1/4, raty 3/4) po obniżeniu wartości o połowę sumują się do brutto: karta zostaje, raty obcięte.
    ''' </summary>
    <Fact>
    Public Sub PokazIPoprawDokument()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Dim id As Integer = DaneTestowe.NowyDokument(f, f.OSF.DokManager().DodajZK(), 1, {1, 2})
        Dim brutto As Decimal = CDec(Srodowisko.Wartosc("SELECT dok_WartBrutto FROM dok__Dokument WHERE dok_Id=@p0", id))
        Srodowisko.Wykonaj("UPDATE dok__Dokument SET dok_KwGotowka=0, dok_KwKarta=@p0, dok_KwKredyt=@p1 WHERE dok_Id=@p2", brutto / 4, brutto * 3 / 4, id)
        f.ReloadZamowienia(False, False)
        Dim wiersz = Function() f.DGVdane.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("dok_id").Value) = id)
        f.DGVdane.ClearSelection()
        f.DGVdane.CurrentCell = wiersz().Cells("dok_NrPelny")
        wiersz().Selected = True

        Dim tytul As String = "", zapis As Boolean = True
        Okna.Gdy(Function(o) o.GetType.Name = "OknoDokumentu",
            Sub(o)
                tytul = o.Text : zapis = Okna.Kontrolki(o).Any(Function(c) c.Name = "Zapisz")
                Okna.Kliknij(o, "Zamknij")
            End Sub)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.DGVdane, {New KeyEventArgs(Keys.F3)})
        Assert.Contains("(podgląd)", tytul)
        Assert.False(zapis)

        Okna.Gdy(Function(o) o.GetType.Name = "OknoDokumentu",
            Sub(o)
                Dim s = Okna.Kontrolki(o).OfType(Of DataGridView).First()
                s.CurrentCell = s.Rows(0).Cells("Ilosc")
                s.BeginEdit(True)
                s.EditingControl.Text = "1"
                Okna.Kliknij(o, "Zapisz")
            End Sub)
        f.MnuPoprawDok.PerformClick()
        Assert.Equal(1D, CDec(Srodowisko.Wartosc("SELECT ob_Ilosc FROM dok_Pozycja WHERE ob_DokHanId=@p0", id)))
        Dim nowe As Decimal = CDec(Srodowisko.Wartosc("SELECT dok_WartBrutto FROM dok__Dokument WHERE dok_Id=@p0", id))
        Assert.Equal(brutto / 2, nowe)
        Dim kwota = Function(k As String) CDec(Srodowisko.Wartosc("SELECT " & k & " FROM dok__Dokument WHERE dok_Id=@p0", id))
        Assert.Equal({brutto / 4, brutto / 4, 0D}, {kwota("dok_KwKarta"), kwota("dok_KwKredyt"), kwota("dok_KwGotowka")})
        Assert.Equal(nowe, CDec(wiersz().Cells("dok_WartBrutto").Value))
    End Sub

    ''' <summary>
    ''' O programie (wersja, licencja); w menu Pomoc jedna pozycja licencji demonstracyjnej;
    ''' sprawdzenie nowej wersji z pliku na pętli zwrotnej – obraz tylko dla nowszej, kliknięcie proponuje
    ''' aktualizację; adres nieosiągalny – brak informacji o wersji, obraz ukryty, bez komunikatu.
    ''' </summary>
    <Fact>
    Public Sub OProgramieLicencjaINowaWersja()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Dim tekst As String = ""
        Okna.Gdy(Of fm_about)(
            Sub(o)
                tekst = Okna.TekstOkna(o)
                o.bt_OK.PerformClick()
            End Sub)
        f.OProgramieToolStripMenuItem.PerformClick()
        Assert.Contains(Form1.Reg_Proj_Wersja, tekst)
        Assert.Contains("Licencja: Wersja Demonstracyjna", tekst)
        Dim lic = f.PomocToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).Where(Function(i) i.Text.StartsWith("Licencja")).ToList()
        Assert.Single(lic)
        Okna.Komunikat("Brak ważnej licencji", "OK")
        lic(0).PerformClick()
        Assert.Contains(Okna.Komunikaty, Function(k) k.Contains("NIP licencji: 111-11-11-111"))

        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start() : Dim url As String = "http://127.0.0.1:" & CType(l.LocalEndpoint, IPEndPoint).Port & "/" : l.Stop()
        Dim wersja As Integer
        Dim serwer As New HttpListener
        serwer.Prefixes.Add(url)
        serwer.Start()
        Dim watek As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim c = serwer.GetContext()
                        Dim b = Text.Encoding.UTF8.GetBytes("<Wersje><Program Nazwa=""" & Form1.Reg_Proj_XML & """ Wersja=""" & wersja & """ Plik=""ZamowieniaGT.exe""/></Wersje>")
                        c.Response.OutputStream.Write(b, 0, b.Length) : c.Response.Close()
                    Loop
                Catch ex As Exception
                End Try
            End Sub) With {.IsBackground = True}
        watek.Start()
        For Each wersja In {Form1.Reg_Proj_Wersja_Int, Form1.Reg_Proj_Wersja_Int + 1}
            SprawdzWersje(f, url & "ZamowieniaGT.xml")
            Assert.Equal(wersja, f.NowaWersja.NewProgramVersion)
            Assert.Equal(wersja > Form1.Reg_Proj_Wersja_Int, f.pic_nowaWersja.Visible)
        Next
        Okna.Komunikat("Dostępna jest nowa wersja programu", "No")
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.pic_nowaWersja, {EventArgs.Empty})
        Assert.Contains(Okna.Komunikaty, Function(k) k.Contains("Dostępna jest nowa wersja programu"))
        serwer.Close()

        Dim nieoczekiwane As Integer = Okna.Nieoczekiwane.Count
        SprawdzWersje(f, url & "ZamowieniaGT.xml")
        Assert.False(f.NowaWersja.UpdateInfoVersion)
        Assert.False(f.pic_nowaWersja.Visible)
        Assert.Equal(nieoczekiwane, Okna.Nieoczekiwane.Count)
    End Sub

    ''' <summary>Sprawdzenie wersji tak jak w Form1_Shown, z innym adresem pliku wersji.</summary>
    Private Sub SprawdzWersje(f As Form1, url As String)
        f.NowaWersja.Init(url, Form1.Reg_Proj_XML, 1, True, f.PomocToolStripMenuItem, Nothing, f.pic_nowaWersja, Nothing, Form1.MinWersjaUprawenien, Form1.Reg_Proj_Wersja_Int, "Subiekt", Nothing)
    End Sub

    ''' <summary>
    ''' Subiekt GT tworzy wtyczkę po ProgId i woła Wykonaj – ZamowieniaGT.exe startuje bez okien bazy
    ''' i logowania (sesja operatora hosta w pd_Sesja), przez Sferę GT także przy Navireo zaznaczonym w
    ''' rejestrze. Ten sam start w podprocesie testu: ComRun, operator hosta, magazyn podany przez Sferę (1)
    ''' zamiast magazynu hosta (3), także jako docelowy, żadne okno bazy ani logowania; operator
    ''' hosta spoza bazy – komunikat i koniec programu.
    ''' </summary>
    <Fact>
    Public Sub StartZSubiektaJakoWtyczka()
        ProgramTestowy.Uruchomiony()
        Dim ostatnia As Object = Srodowisko.Wartosc("SELECT MAX(ses_Id) FROM pd_Sesja")
        Dim reg As New RegistryConfiguration(Form1.Reg_Proj_XML)
        reg.WriteRegConfigKey("SQLNavireo", 1)
        Dim wtyczka = CType(CreateObject("ZestManLib.ZamowieniaGT"), IZestawienieWlasne)
        Assert.Equal(ZestawienieZamowieniaGT.ProgramSubiektGT, wtyczka.Programy)
        ' Dane hosta jak w przykładzie przyklad/HostZestawienia.
        Dim dane As New HostZestawienia.HostZestawienia.DaneZestawienia With {.OperatorId = "1", .Magazyn = 3}
        dane.Polaczenie.ConnectionString = "Provider=SQLOLEDB.1;Data Source=" & Srodowisko.Serwer & ";Initial Catalog=" & Srodowisko.Baza & ";User ID=" & Srodowisko.Login & ";Password=" & Srodowisko.Haslo
        wtyczka.Wykonaj(dane)
        Dim p As Process = CType(wtyczka, ZestawienieZamowieniaGT).Proces
        Try
            Assert.True(Okna.Czekaj(Function() CInt(Srodowisko.Wartosc("SELECT COUNT(*) FROM pd_Sesja WHERE ses_Id > @p0 AND ses_UzytkId=1", ostatnia)) > 0, 60), "Brak sesji operatora hosta")
        Finally
            If Not p.HasExited Then p.Kill()
            reg.WriteRegConfigKey("SQLNavireo", 0)
        End Try

        Dim w As String = Srodowisko.Podproces("WtyczkaIWersjaTests.StartZSubiekta").Value
        Assert.Contains("ComRun=True operator=2 magazyn=1 docelowy=1", w)
        Assert.DoesNotContain("OKNO", w)

        w = Srodowisko.Podproces("WtyczkaIWersjaTests.StartZNieznanymOperatorem").Value
        Assert.Contains("Nie znaleziono aktywnego operatora Subiekta GT o identyfikatorze 9", w)
        Assert.DoesNotContain("ComRun=", w)
    End Sub

    ''' <summary>Podprocesy: start z danymi hosta w zmiennych środowiska, jak ustawia je wtyczka.</summary>
    Public Sub StartZSubiekta()
        StartZDanymiHosta(ProgramTestowy.Operator2)
    End Sub

    Public Sub StartZNieznanymOperatorem()
        StartZDanymiHosta(9)
    End Sub

    Private Sub StartZDanymiHosta(operatorId As Integer)
        Environment.SetEnvironmentVariable(ZestawienieZamowieniaGT.ZmiennaSerwer, Srodowisko.Serwer)
        Environment.SetEnvironmentVariable(ZestawienieZamowieniaGT.ZmiennaBaza, Srodowisko.Baza)
        Environment.SetEnvironmentVariable(ZestawienieZamowieniaGT.ZmiennaWinAuth, "0")
        Environment.SetEnvironmentVariable(ZestawienieZamowieniaGT.ZmiennaLogin, Srodowisko.Login)
        Environment.SetEnvironmentVariable(ZestawienieZamowieniaGT.ZmiennaHaslo, Srodowisko.Haslo)
        Environment.SetEnvironmentVariable(ZestawienieZamowieniaGT.ZmiennaOperator, operatorId.ToString)
        Environment.SetEnvironmentVariable(ZestawienieZamowieniaGT.ZmiennaMagazyn, "3")
        Okna.Gdy(Function(o) TypeOf o Is fm_konfiguracja_bazy OrElse TypeOf o Is GT_Login,
            Sub(o)
                Console.WriteLine("OKNO " & o.Text)
                o.Close()
            End Sub)
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Console.WriteLine("ComRun=" & Form1.ComRun & " operator=" & f.Myconn.GTUserId & " magazyn=" & f.Myconn.GTMagazynId & " docelowy=" & f.cmbM_MagDst.WybraneId)
    End Sub

    ''' <summary>
    ''' Zapisana wersja (kfg_VMoney4) niższa – pytanie; Nie kończy program bez zmiany, Tak podnosi
    ''' wersję do 406 i program działa; zapisana wyższa – propozycja aktualizacji (bez pliku wersji: strona
    ''' WWW) i koniec programu.
    ''' </summary>
    <Fact>
    Public Sub StraznikWersjiPytaIKonczy()
        ProgramTestowy.Uruchomiony()
        Dim wersjaWBazie = Function() CInt(Srodowisko.Wartosc("SELECT kfg_VMoney4 FROM zgt_Konfiguracja WHERE kfg_Program=9 AND kfg_Zestaw=1"))
        Try
            Srodowisko.Wykonaj("UPDATE zgt_Konfiguracja SET kfg_VMoney4=405 WHERE kfg_Program=9")
            Dim w As String = Srodowisko.Podproces("WtyczkaIWersjaTests.StartNie").Value
            Assert.Contains("Uruchomiono nowszą wersję programu", w)
            Assert.DoesNotContain("DZIALA", w)
            Assert.Equal(405, wersjaWBazie())
            w = Srodowisko.Podproces("WtyczkaIWersjaTests.StartTak").Value
            Assert.Contains("Uruchomiono nowszą wersję programu", w)
            Assert.Contains("DZIALA", w)
            Assert.Equal(Form1.Reg_Proj_Wersja_Int, wersjaWBazie())

            Srodowisko.Wykonaj("UPDATE zgt_Konfiguracja SET kfg_VMoney4=407 WHERE kfg_Program=9")
            w = Srodowisko.Podproces("WtyczkaIWersjaTests.StartNie").Value
            Assert.Contains("Uruchomiono starszą wersję programu", w)
            Assert.Contains("(wersja: 407)", w)
            Assert.Contains("Czy otworzyć stronę WWW", w)
            Assert.DoesNotContain("DZIALA", w)
            Assert.Equal(407, wersjaWBazie())
        Finally
            Form1.konf.WriteConfig()
        End Try
    End Sub

    ''' <summary>Podprocesy: start z odpowiedzią na pytanie o wersję programu.</summary>
    Public Sub StartTak()
        Okna.Komunikat("wersję programu", "Yes")
        Call New KonfiguracjaTests().Start()
    End Sub

    Public Sub StartNie()
        Okna.Komunikat("wersję programu", "No")
        Call New KonfiguracjaTests().Start()
    End Sub

End Class
