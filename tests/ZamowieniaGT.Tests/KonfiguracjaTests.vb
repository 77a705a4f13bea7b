Imports Wspolne_RALSAZA
Imports ZamowieniaGT

''' <summary>
''' Each test drives the real windows: a handler is registered with Okna.Gdy or Okna.Komunikat
''' before the click that opens the window, and that handler fills the controls and presses the
''' button that closes it.
''' </summary>
Public Class KonfiguracjaTests

    ''' <summary>
    ''' Program → Konfiguracja. Anuluj niczego nie zapisuje; Zapisz zapisuje w zgt_Konfiguracja,
    ''' a zmiana flag (VBool5) i wyboru magazynu źródłowego (VBool9) działa od razu w oknie głównym.
    ''' </summary>
    <Fact>
    Public Sub KonfiguracjaZapisanaWBazieDzialaOdRazu()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        ' The current values are kept so the test can try the opposite ones, and its last save
        ' with these values leaves the database row as it found it.
        Dim flagi As Boolean = Form1.konf.VBool5, combo As Boolean = Form1.konf.VBool9
        ' Anuluj with both values negated must change nothing, so the check right after still
        ' expects the original values.
        UstawKonfiguracje(f, Not flagi, Not combo, "Anuluj")
        SprawdzKonfiguracje(f, flagi, combo)
        UstawKonfiguracje(f, Not flagi, Not combo, "Zapisz")
        SprawdzKonfiguracje(f, Not flagi, Not combo)
        UstawKonfiguracje(f, flagi, combo, "Zapisz")
        SprawdzKonfiguracje(f, flagi, combo)
    End Sub

    Private Sub UstawKonfiguracje(f As Form1, flagi As Boolean, combo As Boolean, przycisk As String)
        ' The handler is registered before the menu click at the end because that click opens
        ' fm_konfiguracja, and the handler's button press is what closes it.
        Okna.Gdy(Of fm_konfiguracja)(
            Sub(k)
                k.ch_flagi.Checked = flagi
                ' Index 0 stands for combo = True: SprawdzKonfiguracje then expects the
                ' single-choice cmbM_MagSrc to be initialised, while index 1 expects the
                ' multi-choice opc_MagSrc.
                k.cmb_MagazynSrc.SelectedIndex = If(combo, 0, 1)
                Okna.Kliknij(k, przycisk)
            End Sub)
        f.KonfiguracjaToolStripMenuItem.PerformClick()
    End Sub

    Private Sub SprawdzKonfiguracje(f As Form1, flagi As Boolean, combo As Boolean)
        ' Both values are read straight from the row for program 9, set 1, so the test checks what
        ' was saved and not the in-memory konf.
        Assert.Equal(flagi, CBool(Srodowisko.Wartosc("SELECT kfg_VBool5 FROM zgt_Konfiguracja WHERE kfg_Program=9 AND kfg_Zestaw=1")))
        Assert.Equal(combo, CBool(Srodowisko.Wartosc("SELECT kfg_VBool9 FROM zgt_Konfiguracja WHERE kfg_Program=9 AND kfg_Zestaw=1")))
        ' The main window must already show the change without a restart: the flag link and the
        ' flw column are visible only when VBool5 is on.
        Assert.Equal(flagi, f.lk_flaga.Visible)
        Assert.Equal(flagi, f.DGVdane.Columns("flw").Visible)
        ' Exactly one of the two source-warehouse controls is initialised, chosen by VBool9.
        Assert.Equal(combo, f.cmbM_MagSrc.Zainicjowany)
        Assert.Equal(Not combo, f.opc_MagSrc.Zainicjowany)
    End Sub

    ''' <summary>
    ''' Pierwszy start na bazie bez konfiguracji: start_subiekt zapisuje wartości domyślne i wersję programu
    ''' (bez pytania o nowszą wersję), Form1_Shown VInt4 z VBool3; następny odczyt je zwraca.
    ''' </summary>
    <Fact>
    Public Sub PierwszyStartZapisujeKonfiguracjeDomyslna()
        ProgramTestowy.Uruchomiony()
        Try
            ' All configuration rows for program 9 are removed, so the next start sees a database
            ' with no configuration at all.
            Srodowisko.Wykonaj("DELETE FROM zgt_Konfiguracja WHERE kfg_Program=9")
            ' A separate process starts the program from scratch; Value is its console output,
            ' which Start ends with the DZIALA line.
            Dim w As String = Srodowisko.Podproces("KonfiguracjaTests.Start").Value
            Assert.Contains("DZIALA", w)
            ' A first start must not show a prompt about the program version.
            Assert.DoesNotContain("wersję programu", w)
            Using c = Srodowisko.Polaczenie()
                ' A fresh object on its own connection reads what the subprocess wrote, so nothing
                ' cached in this process affects the check.
                Dim k As New Konfiguracja_RALSAZA(c, 1, Form1.ProgramNumer)
                Assert.False(k.DefaultData)
                ' VBool1–VBool9 and VInt1–VInt6 are compared element by element with the expected
                ' defaults, so a change to any one default fails the test.
                Assert.Equal({True, True, True, False, False, True, False, False, False}, {k.VBool1, k.VBool2, k.VBool3, k.VBool4, k.VBool5, k.VBool6, k.VBool7, k.VBool8, k.VBool9})
                Assert.Equal({0, 0, 0, 0, 0, 1}, {k.VInt1, k.VInt2, k.VInt3, k.VInt4, k.VInt5, k.VInt6})
                ' VMoney4 holds the program version as a number, the same value as
                ' Reg_Proj_Wersja_Int.
                Assert.Equal(CDec(Form1.Reg_Proj_Wersja_Int), k.VMoney4)
                Assert.Equal("", k.VStr1)
            End Using
        Finally
            ' The in-memory configuration of this test process is written back, so the rows
            ' deleted above exist again for later tests.
            Form1.konf.WriteConfig()
        End Try
    End Sub

    ''' <summary>
    ''' Wersja próbna (zgt_Proba.prb_DataStartu): brak startu → aktywacja; ostatni (30.) dzień → "testowa",
    ''' bez ograniczeń; dzień później → Demo, widoczny napis WerDem. Podmiot z NIP licencji demo (SprawdzNip
    ''' porównuje cyfry) – bez okresu próbnego i komunikatu.
    ''' </summary>
    <Fact>
    Public Sub WersjaProbnaTrzyStanyINipLicencji()
        ProgramTestowy.Uruchomiony()
        ' The company's NIP and the trial start date are kept so the Finally block can put both
        ' back.
        Dim dzis As Date = Date.Today, nip As Object = Srodowisko.Wartosc("SELECT pd_NIP FROM pd__Podmiot")
        Dim start As Object = Srodowisko.Wartosc("SELECT prb_DataStartu FROM zgt_Proba WHERE prb_Program=9")
        Try
            ' With no start row, the first start activates the trial and stores today as its start
            ' date.
            Srodowisko.Wykonaj("DELETE FROM zgt_Proba WHERE prb_Program=9")
            Dim w As String = Srodowisko.Podproces("KonfiguracjaTests.Start").Value
            Assert.Contains("Aktywowano czasową wersję próbną", w)
            ' The end date is today + 29 because the starting day counts as day 1, so the trial
            ' lasts 30 days including today.
            Assert.Contains("do dnia: " & dzis.AddDays(29).ToString("dd.MM.yyyy"), w)
            Assert.Contains("DZIALA Demo=False WerDem=False", w)
            Assert.Equal(dzis, CDate(Srodowisko.Wartosc("SELECT prb_DataStartu FROM zgt_Proba WHERE prb_Program=9")))

            ' A start 29 days ago makes today day 30, the last one: still the test version, ending
            ' today, with no demo limits.
            Srodowisko.Wykonaj("UPDATE zgt_Proba SET prb_DataStartu=@p0 WHERE prb_Program=9", dzis.AddDays(-29))
            w = Srodowisko.Podproces("KonfiguracjaTests.Start").Value
            Assert.Contains("Uruchomiono wersję testową programu", w)
            Assert.Contains("do dnia: " & dzis.ToString("dd.MM.yyyy"), w)
            Assert.Contains("DZIALA Demo=False WerDem=False", w)

            ' A start 30 days ago makes today day 31: the program runs as Demo and shows the
            ' WerDem label.
            Srodowisko.Wykonaj("UPDATE zgt_Proba SET prb_DataStartu=@p0 WHERE prb_Program=9", dzis.AddDays(-30))
            w = Srodowisko.Podproces("KonfiguracjaTests.Start").Value
            Assert.Contains("Minął czas testowy", w)
            Assert.Contains("DZIALA Demo=True WerDem=True", w)

            ' With the start still 30 days in the past, a NIP that matches the demo licence
            ' switches the trial off, so Demo stays False and no message box is logged.
            Srodowisko.Wykonaj("UPDATE pd__Podmiot SET pd_NIP=@p0", "111-111-11-11")
            w = Srodowisko.Podproces("KonfiguracjaTests.Start").Value
            Assert.Contains("DZIALA Demo=False WerDem=False", w)
            Assert.DoesNotContain("[komunikat]", w)
        Finally
            Srodowisko.Wykonaj("UPDATE pd__Podmiot SET pd_NIP=@p0", nip)
            Srodowisko.Wykonaj("UPDATE zgt_Proba SET prb_DataStartu=@p0 WHERE prb_Program=9", start)
        End Try
    End Sub

    ''' <summary>Podproces: start programu jak przez użytkownika; wypisuje stan wersji demo.</summary>
    Public Sub Start()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        ' The tests parse this line, which gives the static Demo flag and whether the WerDem label
        ' is visible.
        Console.WriteLine("DZIALA Demo=" & Form1.Demo & " WerDem=" & f.WerDem.Visible)
    End Sub

    ''' <summary>
    ''' Logowanie operatora (GT_Login jak w start_subiekt): złe hasło – okno zostaje z komunikatem;
    ''' operatora nieaktywnego nie ma na liście; dobre hasło – operator i hasło w Myconn.
    ''' </summary>
    <Fact>
    Public Sub LogowanieOdrzucaZleHaslo()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        ' These variables are filled inside the handler, because the asserts can only run after
        ' ShowDialog returns.
        Dim fm As New GT_Login, komunikat As String = "", otwarte As Boolean, operatorzy As Integer() = Nothing
        ' Init must succeed before the dialog is shown; it gets the main window's SQL connection
        ' and the registry path.
        Assert.True(fm.Init(f.Myconn.SqlConn, Form1.Reg_Proj_XML, False, -1, ""))
        Okna.Gdy(Of GT_Login)(
            Sub(l)
                ' The operator ids are taken from the list's DataRowView items before anything is
                ' chosen; the assert below expects exactly {1, 2}, so the inactive operator must
                ' not be listed.
                operatorzy = l.cb_Operator.Items.Cast(Of DataRowView).Select(Function(r) CInt(r("uz_Id"))).ToArray()
                l.cb_Operator.SelectedValue = ProgramTestowy.Operator2
                l.tx_Haslo.Text = "zle"
                l.bt_OK.PerformClick()
                ' Both are read right after the wrong password: the window must still be visible,
                ' and DialogResult None means it did not close.
                komunikat = l.lb_Komunikat.Text : otwarte = l.Visible AndAlso l.DialogResult = DialogResult.None
                ' The correct password on the second OK closes the dialog, so ShowDialog returns.
                l.tx_Haslo.Text = ProgramTestowy.HasloOperatora2
                l.bt_OK.PerformClick()
            End Sub)
        fm.ShowDialog(f)
        Assert.Equal("Nieprawidłowe hasło.", komunikat)
        Assert.True(otwarte)
        Assert.Equal({1, 2}, operatorzy.OrderBy(Function(x) x).ToArray())
        ' fmResult 0 is what a successful login leaves.
        Assert.Equal(0, fm.fmResult)
        Dim m As New StructBazaSQL_NonCOM
        ' UstawUzytkownikGT copies the chosen operator id and the password into the given
        ' structure.
        fm.UstawUzytkownikGT(m)
        Assert.Equal(ProgramTestowy.Operator2, m.GTUserId)
        Assert.Equal(ProgramTestowy.HasloOperatora2, m.GTUserHaslo)
    End Sub

    ''' <summary>
    ''' Okno bazy (fm_konfiguracja_bazy jak w start_subiekt): złe hasło SQL – tekst błędu serwera raz; OK bez bazy – komunikat, okno zostaje; potem
    ''' wybrana baza trafia do Myconn, a rejestr dostaje serwer i login – bez hasła i bazy, więc przy
    ''' następnym starcie okno jest wypełnione, a SQLWybranaBaza pusta (okno pokaże się znowu).
    ''' </summary>
    <Fact>
    Public Sub OknoBazyZapisujeLoginBezBazy()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Dim reg As New RegistryConfiguration(Form1.Reg_Proj_XML)
        ' The stored server and login are cleared, so the values the new window later shows must
        ' have been written by this run.
        reg.WriteRegConfigKey("SQLSerwer", "") : reg.WriteRegConfigKey("SQLLogin", "")
        Dim fm As fm_konfiguracja_bazy = NoweOknoBazy(f)
        ' The answers to the expected message boxes are registered before the window opens,
        ' because these boxes appear while the handler below is still running.
        Okna.Komunikat("wybierz bazę danych", "OK")
        Okna.Komunikat("Login failed", "OK")
        ' Order of steps: the wrong password plus Bazy gives the server's Login failed error; the
        ' right password plus OK with no database gives the prompt to pick one; then Bazy loads
        ' the list, a database is chosen, and OK closes.
        Okna.Gdy(Of fm_konfiguracja_bazy)(
            Sub(o)
                o.tx_Serwer.Text = Srodowisko.Serwer
                o.tx_Login.Text = Srodowisko.Login
                o.tx_Haslo.Text = "zle"
                o.bt_Bazy.PerformClick()
                o.tx_Haslo.Text = Srodowisko.Haslo
                o.bt_OK.PerformClick()
                o.bt_Bazy.PerformClick()
                o.cb_Baza.SelectedItem = Srodowisko.Baza
                o.bt_OK.PerformClick()
            End Sub)
        fm.ShowDialog(f)
        Assert.Contains(Okna.Komunikaty, Function(k) k.Contains("Podaj serwer i wybierz bazę danych"))
        Dim zleHaslo As String = Okna.Komunikaty.Last(Function(k) k.Contains("Login failed"))
        ' Splitting on the phrase gives one more piece than there are occurrences, so a text
        ' holding it once gives 2 pieces, and 2 - 1 = 1 means the server error is not repeated.
        Assert.Equal(1, zleHaslo.Split({"Login failed"}, StringSplitOptions.None).Length - 1)
        Assert.True(fm.fmResult)
        Dim m As New StructBazaSQL_NonCOM
        fm.UstawSQLDaneBaza(m)
        ' The structure gets all four values of this session, the password and the database
        ' included.
        Assert.Equal({Srodowisko.Serwer, Srodowisko.Baza, Srodowisko.Login, Srodowisko.Haslo}, {m.SqlSrv, m.SqlBaza, m.SqlLogin, m.SqlHaslo})
        ' A second window reads only the registry: server and login are filled in, while the
        ' password and database stay empty because of NieZapisujWybranejBazy.
        fm = NoweOknoBazy(f)
        Assert.Equal({Srodowisko.Serwer, Srodowisko.Login, "", ""}, {fm.tx_Serwer.Text, fm.tx_Login.Text, fm.tx_Haslo.Text, fm.SQLWybranaBaza})
        Assert.Null(fm.cb_Baza.SelectedItem)
        ' This window is never shown, so it is disposed here.
        fm.Dispose()
    End Sub

    Private Function NoweOknoBazy(f As Form1) As fm_konfiguracja_bazy
        Dim fm As New fm_konfiguracja_bazy
        ' The arguments match the way start_subiekt opens the window; Init must return True or the
        ' test stops here.
        Assert.True(fm.Init(f, fm_konfiguracja_bazy.RodzajUzyciaEnum.OknoWyboruBazyIZapisaniaDanych, Form1.Reg_Proj, Form1.Reg_Proj_XML, fm_konfiguracja_bazy.RodzajBazLoginEnum.LoginSubiektDbManager, "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.NieZapisujWybranejBazy))
        Return fm
    End Function

End Class
