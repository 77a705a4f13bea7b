' Partial Form1 code that adds goods lines to an InsERT Sfera document, works out a currency rate
' from document parameters, opens a selected document on a worker thread and sets up the filter
' controls from configuration and the registry. init_form fills DtMagazyn and DtKategoria first.
' It then calls InitMagSrc, which builds either a combo box or an option list for source
' warehouses depending on konf.VBool9. MagSrcDowolny, MagSrcWybraneId and MagSrcWybraneIdStr read
' whichever of the two is initialised. pokaz_dokument and the wyswietl threads share oDok,
' oDokReadOnly and WatekTrwa. Change handlers are gated by PrgInit and then reload orders or
' recompute whether MM generation is offered.
Imports System.Data.SqlClient
Imports System.Threading
Imports Wspolne_RALSAZA.ConfigDB_NonCOM
Imports ZamowieniaGT.Form1

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "modyfikacja zamówień g"
    ''' <summary>
    ''' Adds one line for the goods id and removes any extra lines that Pozycje.Dodaj appended after
    ''' it (collective packagings). It returns the added line, or Nothing if the goods is missing,
    ''' the query fails or an exception is caught. Example: with 3 lines before and 5 after, item 5
    ''' is removed and the count becomes 4, so item 4 (PozLiczbaP+1) is returned.
    ''' </summary>
    Private Function DodajTowarDokBEZPowiazany(ByRef oDok As InsERT.SuDokument, twid As Integer, myConn As SqlClient.SqlConnection) As InsERT.SuPozycja
        DodajTowarDokBEZPowiazany = Nothing
        Dim tab As New DataTable
        Try
            Dim PozLiczbaP, PozLiczbaPO As Integer
            Dim IdOpakowZb As Integer = -1
            ' A null tw_IdOpakowanie comes back as -1, so IdOpakowZb is above 0 only when the
            ' goods has a packaging assigned. If the query fails, the function returns Nothing.
            If Not Wspolne_RALSAZA.sql_Select(myConn, True, tab, "SELECT tw_id, ISNULL (tw_IdOpakowanie,-1) as tw_IdOpakowanie FROM dbo.tw__Towar WHERE tw_id=" & twid.ToString, "Błąd odczytu danych o towarze powiązanym", Nothing, 1500, Nothing) Then Exit Function
            If tab.Rows.Count > 0 Then 'jest taki towar
                If Not IsDBNull(tab.Rows(0)("tw_IdOpakowanie")) Then IdOpakowZb = tab.Rows(0)("tw_IdOpakowanie")

                PozLiczbaP = oDok.Pozycje.Liczba
                DodajTowarDokBEZPowiazany = oDok.Pozycje.Dodaj(twid)
                PozLiczbaPO = oDok.Pozycje.Liczba
                'usuwanie opakowań zbiorowych
                If IdOpakowZb > 0 OrElse PozLiczbaP + 1 < PozLiczbaPO Then
                    ' Lines are removed from the end, so the index of the newly added line stays
                    ' valid. Liczba is re-read after every Usun so the loop stops once only one
                    ' new line remains.
                    While PozLiczbaP + 1 < PozLiczbaPO 'cała nowododana ilość pozycji jest shiftem - powiązane opakownia zbiorowe
                        DodajTowarDokBEZPowiazany = oDok.Pozycje.Item(PozLiczbaPO)
                        DodajTowarDokBEZPowiazany.Usun()
                        PozLiczbaPO = oDok.Pozycje.Liczba
                        DodajTowarDokBEZPowiazany = oDok.Pozycje.Item(PozLiczbaP + 1)
                    End While
                End If
            Else
                blad("Błąd dodania pozycji dokumentu. Brak towaru o Id=" & twid.ToString, Nothing, Nothing, Nothing)
                DodajTowarDokBEZPowiazany = Nothing
            End If

        Catch ex As Exception
            blad("Błąd dodania pozycji dokumentu Id Towaru=" & twid.ToString, ex, Nothing, Nothing)
            DodajTowarDokBEZPowiazany = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the dok_Parametr row for the document type and subtype. That row decides whether to
    ''' take the newest rate up to the date ("&lt;=") or only that exact date ("="), whether to use
    ''' the day itself or the day before, and which column to use (buy, average or sell). Kurs and
    ''' LiczbaJednostek default to 1. WynikOperacji is False when parameters or rate rows are
    ''' missing.
    ''' </summary>
    Private Function PodajKursWaluty(dokTyp As Byte, dokPTyp As Byte, Waluta As String, Optional DataKursu As Date = Nothing) As sKursWaluty
        Dim wynikzapytania As Boolean
        Dim tabParamKurs As New DataTable
        Dim TabKurs As New DataTable
        Dim SqlWarunek As String
        ' An omitted DataKursu is Date.MinValue, so it and any date before 1990 fall back to
        ' today.
        If DataKursu < #1/1/1990# Then DataKursu = Date.Today
        PodajKursWaluty.Kurs = 1
        PodajKursWaluty.LiczbaJednostek = 1
        PodajKursWaluty.WynikOperacji = True
        wynikzapytania = Wspolne_RALSAZA.sql_Select(Myconn.SqlConn, True, tabParamKurs, "SELECT dkp_WalutaKursTyp, dkp_PobierajOstatniKurs, dkp_TypDatyKursu FROM dbo.dok_Parametr where dkp_Typ=" & dokTyp.ToString & " AND dkp_PodTyp=" & dokPTyp.ToString, "Błąd odczytu parametrów dokumentów", Nothing, 1500, Nothing)
        If wynikzapytania And tabParamKurs.Rows.Count >= 1 Then
            If CBool(tabParamKurs.Rows(0).Item("dkp_PobierajOstatniKurs")) Then
                SqlWarunek = "<="
            Else
                SqlWarunek = "="
            End If
            ' Types 0, 1 and 4 compare against DataKursu, and types 2, 3 and 5 against the
            ' previous day. Example: with dkp_PobierajOstatniKurs true and type 2, the condition
            ' is wk_Data <= day-1, and TOP 1 with ORDER BY wk_Data DESC picks the newest rate up
            ' to the previous day.
            Select Case tabParamKurs.Rows(0).Item("dkp_TypDatyKursu")
                Case 0 '= DataKursu
                    SqlWarunek = SqlWarunek & Wspolne_RALSAZA.dt2str(DataKursu, Daty2StrEnum.Dt2StrSQLCast)
                Case 1 '= DataOperacji
                    SqlWarunek = SqlWarunek & Wspolne_RALSAZA.dt2str(DataKursu, Daty2StrEnum.Dt2StrSQLCast)
                Case 2 '= DataOperacji-1
                    SqlWarunek = SqlWarunek & Wspolne_RALSAZA.dt2str(DataKursu.AddDays(-1), Daty2StrEnum.Dt2StrSQLCast)
                Case 3 '= DataOperacji-1
                    SqlWarunek = SqlWarunek & Wspolne_RALSAZA.dt2str(DataKursu.AddDays(-1), Daty2StrEnum.Dt2StrSQLCast)
                Case 4 '= DataOperacji
                    SqlWarunek = SqlWarunek & Wspolne_RALSAZA.dt2str(DataKursu, Daty2StrEnum.Dt2StrSQLCast)
                Case 5 '= DataOperacji-1
                    SqlWarunek = SqlWarunek & Wspolne_RALSAZA.dt2str(DataKursu.AddDays(-1), Daty2StrEnum.Dt2StrSQLCast)
                Case Else 'nieobsługiwane inne pola typu daty

            End Select
            ' Only rates from the bank flagged wbn_Podstawowy=1 are considered. wl_LiczbaJednostek
            ' is the number of currency units the rate applies to.
            wynikzapytania = sql_Select(Myconn.SqlConn, True, TabKurs, "SELECT TOP 1 wk_Data, wk_Zakup, wk_Sprzedaz, wk_Sredni, wl_LiczbaJednostek FROM dbo.sl_WalutaKurs INNER JOIN dbo.sl_WalutaTabelaKursow ON wtk_ID=wk_IdTabeli INNER JOIN dbo.sl_WalutaBank ON wbn_Id=wtk_IdBanku INNER JOIN sl_Waluta ON wl_Symbol=wk_Symbol WHERE wbn_Podstawowy=1 AND wk_Symbol=" & str2sqlQuot(Waluta, False) & " AND wk_Data " & SqlWarunek & " ORDER BY wk_Data DESC", "Błąd odczytu kursów walut", Nothing, 1500, Nothing)
            If TabKurs.Rows.Count = 0 Then wynikzapytania = False
        Else
            wynikzapytania = False
        End If

        If wynikzapytania Then

            ' For a dkp_WalutaKursTyp outside 0–2, Kurs stays 1 and WynikOperacji still reports
            ' True.
            Select Case tabParamKurs.Rows(0).Item("dkp_WalutaKursTyp")
                Case 0 'zakup
                    PodajKursWaluty.Kurs = TabKurs.Rows(0).Item("wk_Zakup")
                    PodajKursWaluty.LiczbaJednostek = TabKurs.Rows(0).Item("wl_LiczbaJednostek")
                Case 1 'sredni
                    PodajKursWaluty.Kurs = TabKurs.Rows(0).Item("wk_Sredni")
                    PodajKursWaluty.LiczbaJednostek = TabKurs.Rows(0).Item("wl_LiczbaJednostek")
                Case 2 'sprzedaz
                    PodajKursWaluty.Kurs = TabKurs.Rows(0).Item("wk_Sprzedaz")
                    PodajKursWaluty.LiczbaJednostek = TabKurs.Rows(0).Item("wl_LiczbaJednostek")
            End Select
        End If
        PodajKursWaluty.WynikOperacji = wynikzapytania
    End Function
#End Region

#Region "Pokaz_dok_Click"
    Private Sub bt_pokaz_Click(sender As System.Object, e As System.EventArgs) Handles bt_pokaz.Click
        ' The button always opens the document read-only.
        pokaz_dokument(True)
    End Sub

    ' An error of the document window is shown on the UI thread; WatekTrwa is cleared either way.
    Private Sub wyswietl_dok()
        Try
            oDok.Wyswietl(oDokReadOnly)
        Catch ex As Exception
            BeginInvoke(Sub() blad("Błąd wyświetlenia dokumentu", ex, Nothing, Nothing))
        End Try
        WatekTrwa = False
    End Sub
    ''' <summary>
    ''' Counterpart of wyswietl_dok for oDokDst, with the same error reporting and the same clearing
    ''' of WatekTrwa.
    ''' </summary>
    Private Sub wyswietl_oDokDst()
        Try
            oDokDst.Wyswietl(oDokReadOnly)
        Catch ex As Exception
            BeginInvoke(Sub() blad("Błąd wyświetlenia dokumentu", ex, Nothing, Nothing))
        End Try
        WatekTrwa = False
    End Sub

    ''' <summary>
    ''' Loads the document of the single selected row through Sfera and shows it on a separate
    ''' thread. Meanwhile the UI thread loops on Sleep and DoEvents until WatekTrwa clears. The form
    ''' keeps repainting, but the method returns only after the document window is closed.
    ''' </summary>
    Private Sub pokaz_dokument(Optional TylkoDoOdczytu As Boolean = True)
        Dim DokId As Integer = -1
        ' DoEvents lets a second click arrive while a document is open, and this check stops a
        ' second window from starting.
        If WatekTrwa Then 'a jesli jeszcze trwa
            TipShowUni(bt_pokaz, ToolTip1, "Zamknij otwarty dokument", True, 1.5D)
            Exit Sub
        End If
        If DGVdane.SelectedRows.Count > 1 Then
            TipShowUni(ch_OznaczZrealizowane, ToolTip1, "Zanzacz tylko 1 dokument", True, 1.5D)
            Exit Sub
        End If
        ' Only the first selected row is used. DokId stays -1 when nothing is selected.
        For Each wiersz As DataGridViewRow In DGVdane.SelectedRows
            DokId = wiersz.Cells("dok_id").Value
            Exit For
        Next
        If DokId < 0 Then
            TipShowUni(bt_pokaz, ToolTip1, "Nie zaznaczono żadnej faktury", True, 1.5D)
            Exit Sub
        End If
        Try
            OSF.SetActiveWindowsSfera(True, Me)
            OSF.SferaAppActivate()
            oDok = OSF.DokManager().WczytajDokument(DokId)
            Dim t As New Thread(AddressOf wyswietl_dok)
            ' oDokReadOnly must be set before Start, because the thread reads it when calling
            ' Wyswietl.
            oDokReadOnly = TylkoDoOdczytu

            t.IsBackground = False
            WatekTrwa = True
            t.Start()
            While WatekTrwa
                Thread.Sleep(100)
                Application.DoEvents()
            End While
            ' The document is closed only after the display thread has cleared WatekTrwa. Sfera
            ' window activation is switched back only when ComRun is False.
            oDok.Zamknij()
            If Not ComRun Then
                OSF.SetActiveWindowsSfera(False, Me)
            End If
            MeTopMost(Me)
        Catch ex As Exception
            blad("Błąd wczytania dokumentu", ex, Nothing, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the source-warehouse selector and carries the current choice over. A choice of
    ''' several warehouses or "dowolny" becomes -1. If the combo is initialised, its WybraneId
    ''' overrides the option list value. When the carried id is negative or can't be selected, the
    ''' user's warehouse Myconn.GTMagazynId is selected.
    ''' </summary>
    Private Sub InitMagSrc()
        Dim opcjaZaznaczona As Integer = -1
        If Not opc_MagSrc Is Nothing AndAlso opc_MagSrc.Zainicjowany Then
            opcjaZaznaczona = If(opc_MagSrc.ZaznaczoneID.Length > 1 OrElse opc_MagSrc.IsDowolneChecked, -1, opc_MagSrc.ZaznaczoneID(0))
            opc_MagSrc.Zakoncz()
        End If
        If Not cmbM_MagSrc Is Nothing AndAlso cmbM_MagSrc.Zainicjowany Then
            opcjaZaznaczona = cmbM_MagSrc.WybraneId
            cmbM_MagSrc.Zakoncz()
        End If
        If konf.VBool9 Then 'true=przełączanie na combobox, a nie opcje
            If cmbM_MagSrc.Init(lk_MagSrc, False, "", False, "", False) Then
                cmbM_MagSrc.Dodaj(DtMagazyn, "mag_id", "mag_nazwa", -2)
                If opcjaZaznaczona < 0 OrElse Not cmbM_MagSrc.WybierzOpcjeID(opcjaZaznaczona) Then cmbM_MagSrc.WybierzOpcjeID(Myconn.GTMagazynId)
                ' The change handler is attached after the initial selection is made.
                cmbM_MagSrc.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieParametrow_MagSrc())
            End If
        Else
            If opc_MagSrc.Init(lk_MagSrc, "Magazyny źródłowe", DtMagazyn, "mag_id", "mag_nazwa", True, "dowolny", False, ToolTip1, False) Then
                If opcjaZaznaczona < 0 OrElse Not opc_MagSrc.ZaznaczID(opcjaZaznaczona, True) Then opc_MagSrc.ZaznaczID(Myconn.GTMagazynId, True)
                opc_MagSrc.DodajUruchomienieProceduryPoKliknieciu(Sub() PoZmianieParametrow_MagSrc())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the id stored under the registry key. Values below -1, or ids the control doesn't
    ''' contain, fall back to DomyslnaWartoscBlad. Exceptions are swallowed and leave the control
    ''' unchanged.
    ''' </summary>
    Private Sub UstawWpisZRejestru(ByRef Ctrl As ComboMenuBox, sKluczRejestru As String, Optional DomyslnaWartoscBlad As Integer = -1)
        Try
            Dim RejWart As Integer = RegPath.ReadRegConfigKey(sKluczRejestru, DomyslnaWartoscBlad)
            If RejWart < -1 Then RejWart = DomyslnaWartoscBlad
            If Not Ctrl.WybierzOpcjeID(RejWart) Then Ctrl.WybierzOpcjeID(DomyslnaWartoscBlad)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns False if either query failed. The category combo is still filled in that case, but
    ''' the warehouse, source and status setup is skipped.
    ''' </summary>
    Private Function init_form() As Boolean
        Dim wynik As Boolean
        Dim statusrej As Integer

        ' konf.VInt1 is zero-based while option ids start at 1. A negative value selects option 1.
        If konf.VInt1 >= 0 Then
            cmbM_rodzaj.WybierzOpcjeID(konf.VInt1 + 1)
        Else
            cmbM_rodzaj.WybierzOpcjeID(1)
        End If

        Dim bTenSamPodmiot As Boolean
        ' Saved filter values are reused only when the registry "Pdm" entry equals the current
        ' entity name, compared case-sensitively.
        bTenSamPodmiot = (String.Compare(RegPath.ReadRegConfigKey("Pdm", ""), Myconn.GTNazwaPodmiotu) = 0)

        ' Lists active warehouses, excluding those that have a sl_magazynprofil entry for the
        ' current user.
        wynik = Wspolne_RALSAZA.sql_Select(Myconn.SqlConn, True, DtMagazyn, "SELECT mag_Id, mag_Symbol +' - '+mag_Nazwa as mag_nazwa FROM dbo.sl_magazyn WHERE mag_Status=1 AND (NOT EXISTS (SELECT * FROM sl_magazynprofil WHERE pf_idObiektu = mag_id AND pf_idUzytkownika=" & Myconn.GTUserId.ToString & ")) ORDER BY mag_Symbol", "Błąd odczytu danych magazynów", Nothing, 1500, Nothing)
        If wynik Then
            wynik = Wspolne_RALSAZA.sql_Select(Myconn.SqlConn, True, DtKategoria, "SELECT kat_Id, kat_nazwa FROM dbo.sl_kategoria ORDER BY kat_nazwa", "Błąd odczytu danych kategorii", Nothing, 1500, Nothing)
        End If
        cmbM_kategoria.Czysc()
        cmbM_kategoria.Dodaj(DtKategoria, "kat_id", "kat_Nazwa", -2)
        If bTenSamPodmiot Then
            UstawWpisZRejestru(cmbM_kategoria, "Kategoria", -1)
        Else
            cmbM_kategoria.WybierzDowolny()
        End If

        cmbM_MagDst.Czysc()
        If wynik Then
            cmbM_MagDst.Dodaj(DtMagazyn, "mag_id", "mag_nazwa", -2)
            ' A konf.VInt3 of 0 means the user's own warehouse. Otherwise the configured id is
            ' tried first, with the user's warehouse as fallback.
            If konf.VInt3 = 0 Then
                cmbM_MagDst.WybierzOpcjeID(Myconn.GTMagazynId)
            Else
                If Not cmbM_MagDst.WybierzOpcjeID(konf.VInt3) Then cmbM_MagDst.WybierzOpcjeID(Myconn.GTMagazynId)
            End If

            InitMagSrc()
            ' konf.VInt2 is zero-based like VInt1. The source kind must be set before
            ' cmbM_rodzaj_src_Changed_ReloadAsk runs.
            If konf.VInt2 < 0 Then
                cmbM_rodzaj_src.WybierzOpcjeID(1)
            Else
                cmbM_rodzaj_src.WybierzOpcjeID(konf.VInt2 + 1)
            End If
            cmbM_rodzaj_src_Changed_ReloadAsk(False)

            ' Status, timeliness and reservation are restored only when the saved RodzajSrc
            ' matches the current source kind. Otherwise they get defaults.
            statusrej = RegPath.ReadRegConfigKey("RodzajSrc", 1)
            If statusrej = cmbM_rodzaj_src.WybraneId Then
                UstawWpisZRejestru(cmbM_status, "Status", 1)
                UstawWpisZRejestru(cmbM_terminowe, "Terminowosc", -1)
                UstawWpisZRejestru(cmbM_Rezerwacja, "Rezerwacja", -1)
                ' The flag filter is restored only for the same entity and only when konf.VBool5
                ' is set.
                If bTenSamPodmiot AndAlso konf.VBool5 Then
                    UstawWpisZRejestru(cmbM_flaga, "Flaga", -1)
                End If

                statusrej = RegPath.ReadRegConfigKey("ZKZrealizowane", 1)
                ' Only 0 or 1 is accepted. Any other stored value is treated as 1, which means
                ' checked.
                If statusrej < 0 OrElse statusrej > 1 Then statusrej = 1
                ch_OznaczZrealizowane.Checked = (statusrej = 1)

            Else
                cmbM_status.WybierzOpcjeID(1)
                cmbM_terminowe.WybierzDowolny()
                cmbM_Rezerwacja.WybierzDowolny()
            End If

            DGVdane.Focus()
        End If


        Return wynik
    End Function

    Private Sub OProgramieToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OProgramieToolStripMenuItem.Click
        Dim fm As New fm_about
        fm.init(False, True)
        fm.Dispose()
    End Sub

    Private Sub KoniecToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles KoniecToolStripMenuItem.Click
        Me.Close()
    End Sub

#Region "opcje - zdarzenia po zmianie parametrów"
    ''' <summary>
    ''' The handlers below do nothing until PrgInit is set, so selections made programmatically
    ''' during setup trigger no reloads.
    ''' </summary>
    Private Sub PoZmianieParametrow()
        If Not PrgInit Then Exit Sub
        ReloadZamowienia(False, True)
    End Sub
    Private Sub PoZmianieParametrow_MagDst()
        If Not PrgInit Then Exit Sub
        ustaw_znacznik_gen_mm()
    End Sub
    Private Sub PoZmianieParametrow_MagSrc()
        If Not PrgInit Then Exit Sub
        ReloadZamowienia(False, False)
        ' With konf.VInt3 = 0 and exactly one specific source warehouse, the destination follows
        ' the source.
        If konf.VInt3 = 0 AndAlso Not MagSrcDowolny() AndAlso MagSrcWybraneId().Length = 1 Then cmbM_MagDst.WybierzOpcjeID(MagSrcWybraneId(0))
        ustaw_znacznik_gen_mm()
    End Sub
    Private Sub ustaw_znacznik_gen_mm()
        If Not PrgInit Then Exit Sub
        ' And binds tighter than OrElse, so this matches kinds 1–8, 16 and 17.
        If cmbM_rodzaj.WybraneId > 0 And cmbM_rodzaj.WybraneId < 9 OrElse cmbM_rodzaj.WybraneId = 16 OrElse cmbM_rodzaj.WybraneId = 17 Then
            ' MM generation is offered only for one definite source warehouse that differs from
            ' the destination. The default from konf.VBool7 is applied only when the checkbox is
            ' first enabled, so later calls keep the user's choice.
            If Not MagSrcDowolny() AndAlso MagSrcWybraneId.Length = 1 AndAlso MagSrcWybraneId()(0) <> cmbM_MagDst.WybraneId Then
                If Not ch_genMM.Enabled Then
                    ch_genMM.Enabled = True
                    ch_genMM.Visible = True
                    ch_genMM.Checked = konf.VBool7
                End If
                Exit Sub
            End If
        End If
        ch_genMM.Enabled = False
        ch_genMM.Checked = False
        ch_genMM.Visible = False
    End Sub
#End Region

    ''' <summary>
    ''' In combo mode this always yields False. In option mode it reflects the "dowolny" choice. It
    ''' is False when no selector is initialised.
    ''' </summary>
    Private Function MagSrcDowolny() As Boolean
        Dim wynik As Boolean = False
        If konf.VBool9 Then
            If Not cmbM_MagSrc Is Nothing AndAlso cmbM_MagSrc.Zainicjowany Then
                wynik = False
            End If
        Else
            If Not opc_MagSrc Is Nothing AndAlso opc_MagSrc.Zainicjowany Then
                wynik = opc_MagSrc.IsDowolneChecked
            End If
        End If
        Return wynik
    End Function

    ''' <summary>
    ''' Returns {-1} when neither selector is initialised.
    ''' </summary>
    Private Function MagSrcWybraneId() As Integer()
        Dim wynik As Integer() = New Integer() {-1}
        If konf.VBool9 Then
            If Not cmbM_MagSrc Is Nothing AndAlso cmbM_MagSrc.Zainicjowany Then
                wynik = New Integer() {cmbM_MagSrc.WybraneId}
            End If
        Else
            If Not opc_MagSrc Is Nothing AndAlso opc_MagSrc.Zainicjowany Then
                wynik = opc_MagSrc.ZaznaczoneID
            End If
        End If
        Return wynik
    End Function

    Private Function MagSrcWybraneIdStr() As String
        Dim wynik As String = ""
        If konf.VBool9 Then
            If Not cmbM_MagSrc Is Nothing AndAlso cmbM_MagSrc.Zainicjowany Then
                wynik = cmbM_MagSrc.WybraneId.ToString
            End If
        Else
            If Not opc_MagSrc Is Nothing AndAlso opc_MagSrc.Zainicjowany Then
                wynik = opc_MagSrc.ZaznaczoneIdSQLStr
            End If
        End If
        ' An empty result becomes "-1", so the value can still be placed into SQL text.
        If String.IsNullOrEmpty(wynik) Then wynik = "-1"
        Return wynik
    End Function
End Class
