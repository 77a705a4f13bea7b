' Starts the program against a chosen Subiekt GT database and the Sfera layer, then handles
' ticking rows in the document grid and converting the ticked documents one after another.
' start_subiekt runs a fixed sequence: database choice, SQL setup, licence, GT login, database
' version, configuration defaults, a version guard shared between workstations, Sfera start,
' session, demo check and form init. Many failures end the process with End instead of returning.
' The tick commands all lead into DGVdane_UstawAll or DGVdane_UstawWybrane. ZrealizujSeryjnie
' reads the same "wybrany" column and sends each ticked document through PrzerobDokument, with
' WatekTrwa blocking a second run while one is going.
Imports System.Data.SqlClient
Imports InsERT
Imports Wspolne_RALSAZA

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once every start step passes. It returns False when UstawSQL fails, when the
    ''' licence read fails without a required restart, or when GT login fails or is cancelled. Every
    ''' other failure, including any exception, ends the process. ZmianaBazy forces both the
    ''' database dialog and a new GT login.
    ''' </summary>
    Public Function start_subiekt(ZmianaBazy As Boolean) As Boolean
        Dim fm_bazy As New fm_konfiguracja_bazy()
        Try
            'INIT sql
            If Not fm_bazy.Init(Me, fm_konfiguracja_bazy.RodzajUzyciaEnum.OknoWyboruBazyIZapisaniaDanych, Reg_Proj, Reg_Proj_XML, fm_konfiguracja_bazy.RodzajBazLoginEnum.LoginSubiektDbManager, "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.NieZapisujWybranejBazy) Then End

            ' When the database is not being changed, the dialog appears only for a normal
            ' (non-COM) start with no database already chosen. A COM start takes its user,
            ' password and warehouse from fm_bazy and sets ComRun.
            If ZmianaBazy Then

                fm_bazy.ShowDialog(Me)

            Else

                If Not fm_bazy.com_dll Then

                    ComRun = False

                    If String.IsNullOrEmpty(fm_bazy.SQLWybranaBaza) Then fm_bazy.ShowDialog(Me)
                Else

                    Myconn.GTUserId = fm_bazy.com_GTUserID
                    Myconn.GTUserNazwiskoImie = fm_bazy.com_GTUserNazwiskoImie
                    Myconn.GTUserHaslo = fm_bazy.com_GTUserPasswd
                    Myconn.GTMagazynId = fm_bazy.com_GTMagId

                    ComRun = True

                End If

            End If

            ' fmResult False, for example after the dialog is cancelled, skips all setup and ends
            ' the program in the Else branch.
            If fm_bazy.fmResult Then

                fm_bazy.UstawSQLDaneBaza(Myconn)

                ' fm_bazy is disposed only after UstawSQLDaneBaza has copied its settings into
                ' Myconn; nothing below reads the dialog again.
                fm_bazy.Dispose()

                If Not UstawSQL(Myconn, Reg_Proj, Me) Then
                    ZamknijSQL(Myconn.SqlConn)
                    Application.DoEvents()
                    Return False
                End If

                ' On a licence failure the connection is closed first. If the licence was just
                ' updated and needs a restart, the process ends; otherwise the caller gets False.
                If Not LicInfo.ReadLicenseDB(Myconn.SqlConn, False, "", False) Then

                    ZamknijSQL(Myconn.SqlConn)

                    If LicInfo.LicencjaZaktualizowanaWymaganyRestart Then

                        Application.DoEvents()
                        End

                    Else

                        Return False

                    End If

                End If

                ' The login window appears when no GT user id came from a COM start (id 0 or less)
                ' or when the database is being changed. A negative fmResult means no user was
                ' chosen.
                If Myconn.GTUserId <= 0 Or ZmianaBazy Then

                    Dim fmLogin As New GT_Login

                    If fmLogin.Init(Myconn.SqlConn, Reg_Proj_XML, False, -1, "") Then

                        fmLogin.ShowDialog(Me)
                        If fmLogin.fmResult >= 0 Then
                            fmLogin.UstawUzytkownikGT(Myconn)
                        Else

                            ZamknijSQL(Myconn.SqlConn)
                            Application.DoEvents()
                            Return False

                        End If

                    Else

                        ZamknijSQL(Myconn.SqlConn)
                        Application.DoEvents()
                        Return False

                    End If

                End If

                MeTopMost(Me)

                ' Can end the process when the database's Subiekt GT version is below the minimum.
                check_program_version()

                ' When DefaultData is set, a fixed set of starting values is written. If that
                ' write fails, the program ends, because later checks read these values.
                konf = New Konfiguracja_RALSAZA(Myconn.SqlConn, 1, ProgramNumer, Nothing)

                If konf.DefaultData Then

                    konf.VBool1 = True
                    konf.VBool2 = True
                    konf.VBool3 = True
                    konf.VBool4 = False
                    konf.VBool5 = False
                    konf.VBool6 = True
                    konf.VBool7 = False
                    konf.VBool8 = False
                    konf.VStr1 = ""
                    konf.VStr5 = ""

                    konf.VInt1 = 0
                    konf.VInt2 = 0
                    konf.VInt3 = 0
                    konf.VInt4 = 0
                    konf.VInt5 = 0
                    konf.VInt6 = 1
                    If Not konf.WriteConfig(Nothing, Nothing) Then
                        ZamknijSQL(Myconn.SqlConn)
                        Application.DoEvents()
                        End
                    End If

                End If

                ' A negative VInt5 is raised to 0 here and again before init_form.
                If konf.VInt5 < 0 Then

                    konf.VInt5 = 0

                End If

                ' The connection is reopened if an earlier step left it closed. The version checks
                ' below write the configuration through it.
                If Myconn.SqlConn.State <> ConnectionState.Open Then
                    Try
                        Myconn.SqlConn.Open()
                    Catch ex As Exception
                        blad("Bład otwarcia połączenia SQL", ex, Nothing, Nothing)
                        ZamknijSQL(Myconn.SqlConn)
                        Application.DoEvents()
                        End
                    End Try
                End If

                ' tylko w przypadku pierwszego uruchomienia programu po instalacji bez bazy konfiguracyjnej
                If konf.VMoney4 < 0 Then konf.VMoney4 = Reg_Proj_Wersja_Int : konf.WriteConfig(Nothing, Nothing)

                ' VMoney4 stores the highest program version recorded in the configuration. For
                ' example, stored 402 and running 403 brings up the prompt: Yes stores 403 so
                ' other workstations see the newer version, and No ends the program.
                If konf.VMoney4 < Reg_Proj_Wersja_Int Then
                    If MsgBox("Uwaga !!!" & Environment.NewLine & "Uruchomiono nowszą wersję programu. Wymagana jest aktualizacja programu na wszystkich stanowiskach. Czy kontynuować ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Pytanie aktualizacja programu") = MsgBoxResult.Yes Then
                        konf.VMoney4 = Reg_Proj_Wersja_Int
                        konf.WriteConfig(Nothing, Nothing)
                    Else
                        Myconn.SqlConn.Close()
                        Application.DoEvents()
                        End
                    End If

                End If

                ' Applies only to program versions below 403. An unset (negative) VInt6 is derived
                ' from VBool4: True gives 1, False gives 0.
                If Reg_Proj_Wersja_Int < 403 AndAlso konf.VInt6 < 0 Then
                    konf.VInt6 = If(konf.VBool4, 1, 0)
                    konf.WriteConfig(Nothing, Nothing)
                End If

                ' Running a version older than the stored one always ends the program after the
                ' prompt. Automatic update is offered only when update info is available and its
                ' version is at least the stored one. For example, stored 405, running 403 and an
                ' offered 405 sets ok to True; otherwise Yes opens the download page in the
                ' browser.
                If konf.VMoney4 > Reg_Proj_Wersja_Int Then

                    Dim ok As Boolean = False

                    If NowaWersja.UpdateInfoVersion Then
                        If NowaWersja.NewProgramVersion >= konf.VMoney4 Then
                            ok = True
                        End If
                    End If

                    If MsgBox("Uwaga !!!" & Environment.NewLine & "Uruchomiono starszą wersję programu, niż ostatnio uruchamiana na innych stanowiskach (wersja: " & konf.VMoney4.ToString("##0") & ")." & NewLine(1) & "Proszę dokonać aktualizacji programu. " & NewLine(1) & If(ok, "Czy dokonać automatycznej aktualizacji ?", "Czy otworzyć stronę WWW do pobrania najnowsze wersji programu ?"), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Pytanie aktualizacja programu") = MsgBoxResult.Yes Then
                        If ok Then
                            If NowaWersja.DownloadUpdateFiles("", "", Nothing) Then
                                If Not NowaWersja.UpdateMainProgram("") Then
                                    blad("Błąd aktualizacji programu", Nothing, Nothing, Nothing)
                                End If
                            Else
                                blad("Błąd pobrania nowej wersji programu", Nothing, Nothing, Nothing)
                            End If

                        Else
                            Process.Start("https://www.producent.example/zamowienia-gt/")
                        End If

                    End If

                    Myconn.SqlConn.Close()
                    Application.DoEvents()
                    End
                End If

                ' A failed Sfera start closes Sfera and ends the program. From here on, error
                ' paths close Sfera with ZamknijSfera instead of calling ZamknijSQL.
                OSF = New GT_SferaGT
                If Not OSF.SferaStart(Myconn, InsERT.ProduktEnum.gtaProduktSubiekt, Me, True, konf.VBool1) Then
                    MeTopMost(Me)
                    blad("Błąd Sfery uruchomienia Insert GT", Nothing, Nothing, Nothing)

                    OSF.ZamknijSfera(True)
                    Application.DoEvents()
                    End
                End If
                ' The warehouse from Sfera replaces any warehouse id set by a COM start.
                Myconn.GTMagazynId = OSF.MagazynId()
                ' A failed session setup is not fatal; the user may continue, with the warning
                ' that some calculations may be off.
                If Not SetInsertGT_pd_Sesja(OSF.OperatorId, pdSesjaApplicationId.Subiekt, Myconn.SqlConn) Then
                    If MsgBox("Nie udało się poprawnie sesji połączeniowej z Subiektem GT/Navireo. Niektóre obliczenia mogą nie być poprawne. Kontynuować ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Pytanie") = MsgBoxResult.No Then
                        OSF.ZamknijSfera(True)
                        Application.DoEvents()
                        End
                    End If
                End If
            Else
                Application.DoEvents()
                End
            End If

            MeTopMost(Me)

            ' A failed NIP check switches to demo mode before the timed-demo check, which receives
            ' Demo and okNip. A False result from that check ends the program.
            If Not SprawdzNip(Myconn.SqlConn, okNip, False, Nothing) Then
                Demo = True
            End If
            If Not Konfiguracja_RALSAZA.SprawdzWersjaDemoCzasowa(ProgramNumer, Demo, WersjaDoPisania, WersjaUprawenien, Myconn.SqlConn, Reg_Proj, DemoData, Licencja_Numer, WerDem, okNip, False, "<c><b>Aktywowano czasową wersję próbną programu <RegProj></b><cr>Wersja DEMO aktywna do dnia: <DemoData><cr>Po minięciu okresu testowego funkcjonalność programu zostanie ograniczona do pracy z podmiotem DEMO o NIP 111-11-11-111", "<c><b>Uruchomiono wersję testową programu.</b><cr>Program będzie działał bez ograniczeń do dnia: <DemoData>", "<c><b>Uruchomiono wersję DEMO programu. Minął czas testowy.</b><cr>Program bez ograniczeń działa tylko z podmiotem DEMO o numerze NIP 111-11-11-111") Then
                OSF.ZamknijSfera(True)
                Application.DoEvents()
                End
            End If
            If WersjaDoPisania Then
                ' The BETA notice also clears Demo, so this build runs without demo limits.
                MsgBox("Wersja BETA do pisania nie do sprzedaży") : Demo = False
            End If
            ' Clamps configuration values before init_form reads them. VInt6 must lie in 0..5, so
            ' for example 7 or -1 becomes 1.
            If konf.VInt1 < 0 Then konf.VInt1 = 0
            If konf.VInt2 < 0 Then konf.VInt2 = 0
            If konf.VInt3 < 0 Then konf.VInt3 = 0
            If konf.VInt5 < 0 Then konf.VInt5 = 0
            If konf.VInt6 < 0 OrElse konf.VInt6 > 5 Then konf.VInt6 = 1
            '
            If Not init_form() Then
                ' A failed load of the start data ends the program after closing Sfera.
                MeTopMost(Me)
                blad("Bład wczytania danych startowych", Nothing, Nothing, Nothing)
                OSF.ZamknijSfera(True)
                Application.DoEvents()
                End
            End If
            '
            NowaWersja.SetUpPictureNewVersion(Nothing)
        Catch ex As Exception
            ' If OSF was already created, closing Sfera is used; otherwise only the SQL connection
            ' is closed. The program then ends, so True is returned only when no exception occurs.
            blad("Błąd uruchomienia programu.", ex, Nothing, Nothing)
            If OSF IsNot Nothing Then
                OSF.ZamknijSfera(True)
            Else
                ZamknijSQL(Myconn.SqlConn)
            End If
            Application.DoEvents()
            End
        End Try
        Return True
    End Function

    Private Sub check_program_version()
        ' Databases older than GTWersjaMin (TxWersjaMin in the message) stop the program here.
        If Myconn.GTWersja < GTWersjaMin Then
            blad("Zbyt stara wersja Subiekta GT. Minimalna wymagana wersja to " & TxWersjaMin, Nothing, Nothing, Nothing)
            ' The SQL connection is closed before the process ends.
            ZamknijSQL(Myconn.SqlConn)
            Application.DoEvents()
            End
        End If
    End Sub

    ''' <summary>
    ''' Sets the per-user desktop values ForegroundFlashCount and ForegroundLockTimeout to 0 so the
    ''' window can be brought to the front. Any exception, such as the key failing to open, gives
    ''' False. Because no type is declared, the Boolean comes back as Object.
    ''' </summary>
    Private Function reg_przelaczanie()
        Dim wynik As Boolean = True
        'Przełączanie okna na pierzszy plan
        Try
            Dim przeszukiwanyKlucz As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Control Panel\\Desktop", True)
            przeszukiwanyKlucz.SetValue("ForegroundFlashCount", 0)
            przeszukiwanyKlucz.SetValue("ForegroundLockTimeout", 0)
            przeszukiwanyKlucz.Close()
        Catch ex As Exception
            wynik = False
        End Try
        reg_przelaczanie = wynik
    End Function

    ''' <summary>
    ''' These four items forward to the handlers with the "1" suffix and pass Nothing, so both menus
    ''' act the same.
    ''' </summary>
    Private Sub ZaznaczWybraneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZaznaczWybraneToolStripMenuItem.Click
        ZaznaczWybraneToolStripMenuItem1_Click(Nothing, Nothing)
    End Sub
    Private Sub OdznaczWybraneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdznaczWybraneToolStripMenuItem.Click
        OdznaczZaznaczoneToolStripMenuItem1_Click(Nothing, Nothing)
    End Sub
    Private Sub ZaznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZaznaczWszystkieToolStripMenuItem.Click
        ZaznaczWszystkieToolStripMenuItem1_Click(Nothing, Nothing)
    End Sub
    Private Sub OdznaczWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdznaczWszystkieToolStripMenuItem.Click
        OdznaczWszystkieToolStripMenuItem1_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Works on DTDok rows rather than grid cells, and covers only rows that pass the view's
    ''' current RowFilter. Odwroc flips each row, treating DBNull as False. Otherwise every row gets
    ''' Wartosc.
    ''' </summary>
    Private Sub DGVdane_UstawAll(Odwroc As Boolean, Wartosc As Boolean)
        Dim v As Boolean
        For Each row As DataRow In DTDok.Select(DTDok.DefaultView.RowFilter)
            If Odwroc Then
                v = If(IsDBNull(row("wybrany")), False, CBool(row("wybrany")))
                v = Not v
            Else
                v = Wartosc

            End If
            row("wybrany") = v
        Next
        ' Forces the grid to redraw column 0 on every row, since the values were changed in the
        ' DataTable and not through the grid.
        For i As Integer = 0 To DGVdane.Rows.Count - 1

            DGVdane.UpdateCellValue(0, i)

        Next
    End Sub
    ''' <summary>
    ''' Acts only on selected grid rows that have a dok_id, writing through the cell. With Odwroc
    ''' the stored value is flipped and Wartosc is ignored.
    ''' </summary>
    Private Sub DGVdane_UstawWybrane(Odwroc As Boolean, Wartosc As Boolean)
        Dim v As Boolean
        For Each row As DataGridViewRow In DGVdane.SelectedRows
            If row.Selected AndAlso Not IsDBNull(row.Cells("dok_id").Value) Then
                If Odwroc Then

                    v = If(IsDBNull(row.Cells("wybrany").Value), False, CBool(row.Cells("wybrany").Value))
                    v = Not v

                Else

                    v = Wartosc

                End If
                row.Cells("wybrany").Value = v
            End If
        Next


        For i As Integer = 0 To DGVdane.Rows.Count - 1

            DGVdane.UpdateCellValue(0, i)

        Next

    End Sub
    ''' <summary>
    ''' The "Zaznacz/Odznacz/Odwróć wybrane" items act on the selected rows; the "wszystkie" items
    ''' act on all filtered rows.
    ''' </summary>
    Private Sub ZaznaczWybraneToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ZaznaczWybraneToolStripMenuItem1.Click
        DGVdane_UstawWybrane(False, True)
    End Sub
    Private Sub OdznaczZaznaczoneToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OdznaczZaznaczoneToolStrip.Click
        DGVdane_UstawWybrane(False, False)
    End Sub
    Private Sub OdwróćWybraneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdwróćWybraneToolStripMenuItem.Click
        DGVdane_UstawWybrane(True, False)
    End Sub
    Private Sub ZaznaczWszystkieToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ZaznaczWszystkieToolStripMenuItem1.Click
        DGVdane_UstawAll(False, True)
    End Sub
    Private Sub OdznaczWszystkieToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OdznaczWszystkieToolStripMenuItem1.Click
        DGVdane_UstawAll(False, False)
    End Sub
    Private Sub OdwróćWszystkieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OdwróćWszystkieToolStripMenuItem.Click
        DGVdane_UstawAll(True, False)
    End Sub

    ''' <summary>
    ''' Opens the tick menu directly below the link label.
    ''' </summary>
    Private Sub lk_Zaznacz_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_Zaznacz.LinkClicked
        Dim lk As LinkLabel = CType(sender, LinkLabel)
        CMnu_Zaznacz.Show(lk, 0, lk.Height)
    End Sub

    ''' <summary>
    ''' Ignored before PrgInit and for header cells (a negative index). Otherwise it toggles the
    ''' tick on every selected row, not only the clicked one.
    ''' </summary>
    Private Sub DGVdane_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGVdane.CellMouseDoubleClick
        If Not PrgInit OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return

        DGVdane_UstawWybrane(True, True)
    End Sub

    Private Sub bt_ZrealizujSeryjnie_Click(sender As Object, e As EventArgs) Handles bt_ZrealizujSeryjnie.Click
        ZrealizujSeryjnie()
    End Sub

    ''' <summary>
    ''' Looks up vat_id for a VAT symbol, with the symbol quoted by str2sqlQuot. The result is -1
    ''' when the query fails.
    ''' </summary>
    Private Function VatIdZeSymbolu(StawkaVATSymbol As String) As Integer
        Dim VatId As Integer = -1
        If Not sql_Select_Value(Myconn.SqlConn, True, VatId, "SELECT vat_id FROM dbo.sl_StawkaVAT WHERE vat_Symbol=" & str2sqlQuot(StawkaVATSymbol, False), "vat_id", "Błąd sprawdzania stawki VAT", Nothing, 1500) Then
            VatId = -1
        End If
        VatIdZeSymbolu = VatId
    End Function

    ''' <summary>
    ''' With the defaults, the user picks settings in the fm_RealizacjaSeryjna dialog. A
    ''' DokumentDocelowy of 0 or more runs that form without showing it, with the index shifted down
    ''' by one: for example, 3 gives PodajParametryDokumentu(2, False). A non-empty
    ''' VATDocelowySymbol changes item VAT to that rate.
    ''' </summary>
    Private Sub ZrealizujSeryjnie(Optional ByVal DokumentDocelowy As Integer = -1, Optional ByVal VATDocelowySymbol As String = "")
        Dim wybrano As Boolean = False
        Dim DokParSrc As ParametryDokumentu  ' Dokument Źródłowy
        Dim DokParDst As ParametryDokumentu  ' Dokument Docelowy
        Dim MagIdSrc As Integer
        Dim DokSrcId As Integer

        ' A run already in progress is refused with a hint, and WatekTrwa is left untouched.
        If WatekTrwa Then
            TipShowUni(bt_ZrealizujGrupujac, ToolTip1, "Zamknij otwarty dokument", True, 1.5)
            Return
        End If

        For Each row As DataGridViewRow In DGVdane.Rows
            If Not IsDBNull(row.Cells("wybrany").Value) AndAlso CBool(row.Cells("wybrany").Value) Then wybrano = True : Exit For
        Next

        ' If nothing is ticked but exactly one row is selected, that row gets ticked so it can be
        ' processed.
        If Not wybrano AndAlso (DGVdane.SelectedRows.Count = 1) Then
            DGVdane.SelectedRows(0).Cells("wybrany").Value = True
            wybrano = True
        End If

        If wybrano Then

            ' The Sfera warehouse at the start is saved and restored after the run, whatever the
            ' outcome.
            Dim MagIdPoczatkowy = OSF.MagazynId
            Dim MagIdDst As Integer = cmbM_MagDst.WybraneId
            ' MM generation counts only if its checkbox is checked, enabled and visible.
            Dim genMM = ch_genMM.Checked AndAlso ch_genMM.Enabled AndAlso ch_genMM.Visible

            Dim UwagiDodaj As Boolean

            ' This path calls Load and bt_realizuj directly, so wybrano stays True. Afterwards the
            ' target's price kind and category are reset to -1, and the print prompt after saving
            ' is turned on.
            If DokumentDocelowy >= 0 Then
                With New fm_RealizacjaSeryjna
                    .DokParamDst = PodajParametryDokumentu(DokumentDocelowy - 1, False)
                    .DokParamSrc = PodajParametryDokumentu(cmbM_rodzaj_src.WybraneId - 1, True)
                    .fm_RealizacjaSeryjna_Load(Nothing, Nothing)
                    .bt_realizuj_Click(Nothing, Nothing)
                    DokParSrc = .DokParamSrc
                    DokParDst = .DokParamDst
                    .Close() : .Dispose()
                End With

                DokParDst.RodzajCeny = -1 : DokParDst.WKategoriaId = -1
                DokParDst.PytajOknoDrukujPoZapisie = True

            Else

                ' Cancelling the dialog (Wynik below 0) sets wybrano to False, so no documents are
                ' made, but the warehouse is still restored and the grid reloaded.
                With New fm_RealizacjaSeryjna
                    .DokParamDst = PodajParametryDokumentu(cmbM_rodzaj.WybraneId - 1, False)
                    .DokParamSrc = PodajParametryDokumentu(cmbM_rodzaj_src.WybraneId - 1, True)
                    .DstMag = cmbM_MagDst.WybranaNazwa

                    .ShowDialog()
                    wybrano = .Wynik >= 0

                    DokParSrc = .DokParamSrc
                    DokParDst = .DokParamDst

                    .Close() : .Dispose()
                End With

            End If

            ' An unknown symbol sets ZmienPozVATId to -1.
            If Not String.IsNullOrEmpty(VATDocelowySymbol) Then
                DokParDst.ZmienPozVATId = VatIdZeSymbolu(VATDocelowySymbol)
            End If


            ' Notes are added only when the source document type is 16 and "mark as done" is
            ' ticked.
            UwagiDodaj = DokParSrc.DokTyp = 16 AndAlso ch_OznaczZrealizowane.Checked

            If wybrano Then

                ' The log window opens before the loop and stays until the user closes it.
                WatekTrwa = True
                fmLogRes.PgStart(True, True, Me, False, True)
                fmLogRes.f("Tworzę dokumenty: " & DokParDst.Mnemonik & " Na magazynie: " & cmbM_MagDst.WybranaNazwa & NewLine(1) & NewLine(1))

                ' Errors are caught per row and logged; the loop goes on with the next document
                ' unless "Przerwij realizację po wystąpieniu błędu" (DokParDst.WBladPrzerwij) ends it. If
                ' the failure comes before the number is read, the message shows an empty number.
                For Each dgvr As DataGridViewRow In DGVdane.Rows
                    Dim txt As String
                    Dim DokSrcNrPelny As String = ""
                    DokSrcId = -1

                    Try

                        ' A row is processed only when it is ticked and has a number, a
                        ' positive warehouse and a positive document id. Its own warehouse is
                        ' passed on as MagIdSrc.
                        If Not IsDBNull(dgvr.Cells("wybrany").Value) AndAlso CBool(dgvr.Cells("wybrany").Value) AndAlso Not IsDBNull(dgvr.Cells("dok_NrPelny").Value) AndAlso (dgvr.Cells("dok_NrPelny").Value IsNot Nothing) AndAlso Not IsDBNull(dgvr.Cells("dok_Magid").Value) AndAlso (dgvr.Cells("dok_Magid").Value > 0) AndAlso Not IsDBNull(dgvr.Cells("dok_id").Value) AndAlso (dgvr.Cells("dok_id").Value > 0) Then
                            DokSrcNrPelny = CType(dgvr.Cells("dok_NrPelny").Value, String)
                            DokSrcId = CInt(dgvr.Cells("dok_id").Value)

                            MagIdSrc = CInt(dgvr.Cells("dok_Magid").Value)

                            fmLogRes.f(DokSrcNrPelny & "......=> ")
                            Dim CzyBlad As Boolean = False
                            txt = PrzerobDokument(DokParSrc, DokParDst, genMM, MagIdDst, MagIdSrc, DokSrcId, CzyBlad, UwagiDodaj)

                            fmLogRes.f(txt & NewLine(1))
                            ' A failed document stops the run only when the target settings ask
                            ' for it; otherwise the next row follows.
                            If CzyBlad AndAlso DokParDst.WBladPrzerwij Then fmLogRes.f(NewLine(1) & " !!! PRZERWANO" & NewLine(1)) : wybrano = False : Exit For

                        End If

                        ' The user's abort button is checked after every row, including rows that
                        ' were skipped.
                        If fmLogRes.Przerwij Then
                            fmLogRes.f(NewLine(1) & " !!! PRZERWANO" & NewLine(1)) : wybrano = False : Exit For
                        End If
                    Catch ex As Exception
                        txt = blad_opis("Błąd przetwarzania dokumentu: " & DokSrcNrPelny, ex, Nothing, Nothing, True, False)
                        fmLogRes.f(txt & NewLine(1))
                    End Try
                Next

                ' Waits for the user to close the log, and only then stops progress and returns
                ' control.
                fmLogRes.f(NewLine(1) & NewLine(1) & "Koniec." & NewLine(1))
                fmLogRes.LogPrzyciski()
                fmLogRes.CzekajNaZamkniecieLoguPrzyciski()

                fmLogRes.PgStop()
                Application.DoEvents()
            End If
            OSF.UstawMagazyn(MagIdPoczatkowy)

        Else

            TipShowUni(bt_ZrealizujSeryjnie, ToolTip1, "Wybierz dokument", True, 1.5)

        End If
        ' Cleared on every path past the guard, including a cancelled dialog and an empty
        ' selection.
        WatekTrwa = False

        ' Only for a normal start: Sfera is told to update its window activation relative to this
        ' form.
        If Not ComRun Then

            OSF.SetActiveWindowsSfera(False, Me)

        End If
        ' The orders list is reloaded after every attempt, so converted documents show their new
        ' state.
        ReloadZamowienia(False, True)
        MeTopMost(Me)
    End Sub

End Class
