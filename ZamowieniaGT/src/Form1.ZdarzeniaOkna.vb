' Handles the events of the main order-list window: refreshing, copying the grid to the clipboard,
' opening the selected document, keyboard shortcuts, a shared F7/F8 panel, and drawing images and
' tooltips for the flag, status and reservation columns. The F7/F8 panel works in one of two
' modes. In filter mode it sets DTDok.DefaultView.RowFilter. In search mode it moves DGVdane's
' current cell forward to the next buyer-name match. bt_left_filtr_ok.ImageIndex records which
' mode is active. Form1_Shown sets up every filter control and the backend session, then sets
' PrgInit and loads the orders. Form1_FormClosed saves the chosen filters back to the registry.
Imports Wspolne_RALSAZA
Imports Wspolne_RALSAZA.PomocTransform
Imports Wspolne_RALSAZA.PomocProces
Imports Wspolne_RALSAZA.StrukturyKonfiguracji
Imports Wspolne_RALSAZA.SferaGT


Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    Private Sub lnk_odswiez_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_odswiez.LinkClicked
        ' Makes the same reload call as the F5 key in both key handlers.
        ReloadZamowienia(False, True)
    End Sub

    Private Sub KopiujDoSchowkaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KopiujDoSchowkaToolStripMenuItem.Click
        ' kopiuj_grid_do_schowka returns False on failure, and the result is shown to the user
        ' only as a tooltip on the grid.
        If Not Wspolne_RALSAZA.kopiuj_grid_do_schowka(Me.DGVdane, False) Then
            TipShowUni(Me.DGVdane, ToolTip1, "Błąd kopiowania Do schowka", True, 1.5D)
        Else
            TipShowUni(Me.DGVdane, ToolTip1, "OK", True, 1.5D)
        End If
    End Sub
    Private Sub MnuPokazDok_Click(sender As Object, e As EventArgs) Handles MnuPokazDok.Click
        pokaz_dokument(True)
    End Sub


    Private Sub DGVdane_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DGVdane.CellFormatting
        ' The flw cell shows FlagaImage of flg_Numer Mod 100, so flg_Numer 105 gives
        ' FlagaImage(5). Its tooltip is flg_Text, unless flg_Komentarz is non-empty, in which case
        ' the comment replaces it.
        If e.ColumnIndex = DGVdane.Columns.Item("flw").Index Then
            Dim TekstPodpowiedzi As String = Nothing
            ' AndAlso short-circuits, so the numeric comparison never runs on a DBNull value.
            If DGVdane.Rows(e.RowIndex).Cells("flg_Numer").Value IsNot DBNull.Value AndAlso DGVdane.Rows(e.RowIndex).Cells("flg_Numer").Value > 0 Then
                e.Value = FlagaImage(DGVdane.Rows(e.RowIndex).Cells("flg_Numer").Value Mod 100)
                TekstPodpowiedzi = DGVdane.Rows(e.RowIndex).Cells("flg_Text").Value.ToString.Trim
                If DGVdane.Rows(e.RowIndex).Cells("flg_Komentarz").Value IsNot DBNull.Value AndAlso Not String.IsNullOrEmpty(DGVdane.Rows(e.RowIndex).Cells("flg_Komentarz").Value) Then
                    TekstPodpowiedzi = DGVdane.Rows(e.RowIndex).Cells("flg_Komentarz").Value.ToString.Trim
                End If
            End If
            ' The tooltip is set even when there is no flag, so TekstPodpowiedzi being Nothing clears any
            ' tooltip left from an earlier value in that cell.
            DGVdane.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = TekstPodpowiedzi
        End If

        ' Status images are drawn only for stat values from 1 to 10. For any other value the bound
        ' value is left unchanged and no tooltip is assigned.
        If e.ColumnIndex = Me.DGVdane.Columns.Item("status").Index Then
            If DGVdane.Rows(e.RowIndex).Cells("stat").Value IsNot DBNull.Value _
            AndAlso DGVdane.Rows(e.RowIndex).Cells("stat").Value > 0 _
            AndAlso DGVdane.Rows(e.RowIndex).Cells("stat").Value <= 10 Then
                e.Value = StatusImage(DGVdane.Rows(e.RowIndex).Cells("stat").Value)
                DGVdane.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = StatusTxt(DGVdane.Rows(e.RowIndex).Cells("stat").Value)
            End If
        End If

        If e.ColumnIndex = Me.DGVdane.Columns.Item("rezerwacja").Index Then
            ' Together the two bounds accept only values above 0 and below 2. For whole numbers
            ' that is just 1, so rez 1 gets an image while 0 or 2 keep the bound value.
            If DGVdane.Rows(e.RowIndex).Cells("rez").Value IsNot DBNull.Value _
            AndAlso DGVdane.Rows(e.RowIndex).Cells("rez").Value > 0 _
            AndAlso DGVdane.Rows(e.RowIndex).Cells("rez").Value < 2 Then
                e.Value = RezerwacjaImage(DGVdane.Rows(e.RowIndex).Cells("rez").Value)
                DGVdane.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = StatusRezTxt(DGVdane.Rows(e.RowIndex).Cells("rez").Value)
            End If
        End If

    End Sub
    ''' <summary>
    ''' KeyData includes modifier keys, so Shift+F3 matches none of the F-key tests. Space is tested
    ''' with KeyCode, so it also fires when modifiers are held. F3 and F4 call pokaz_dokument with
    ''' True and False respectively.
    ''' </summary>
    Private Sub DGVdane_KeyDown(sender As Object, e As KeyEventArgs) Handles DGVdane.KeyDown
        If e.KeyData = Keys.F3 Then
            pokaz_dokument(True)
        End If
        If e.KeyData = Keys.F4 Then
            pokaz_dokument(False)
        End If
        If e.KeyData = Keys.F5 Then
            ReloadZamowienia(False, True)
        End If
        If e.KeyCode = Keys.Space Then
            DGVdane_UstawWybrane(True, True)
        End If

    End Sub
    ''' <summary>
    ''' These form-level shortcuts open the filter panel (F8) or the search panel (F7), or reload
    ''' the orders (F5).
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.F8 Then
            left_filtr_on()
        End If
        If e.KeyData = Keys.F7 Then
            left_szukaj_on()
        End If
        If e.KeyData = Keys.F5 Then
            ReloadZamowienia(False, True)
        End If

    End Sub
    Private Sub bt_left_filtr_ok_Click(sender As Object, e As EventArgs) Handles bt_left_filtr_ok.Click
        left_szukaj_filtr()
    End Sub
    ''' <summary>
    ''' The mode comes from the OK button's image index: left_filtr_on sets 2 for filter mode and
    ''' left_szukaj_on sets 8 for search mode.
    ''' </summary>
    Private Sub left_szukaj_filtr()
        Dim szukaj As String = Me.tx_left_filtr.Text.Trim.ToUpper

        If Me.bt_left_filtr_ok.ImageIndex = 2 Then
            ' The text is stored without upper-casing, and ustaw_filtr builds the row filter from
            ' this stored value.
            Me.left_filtr_f8 = Me.tx_left_filtr.Text.Trim
            ustaw_filtr()
        Else
            Dim fnd As Boolean = False
            Dim ix As Integer

            If Me.DGVdane.CurrentCell IsNot Nothing Then
                ' The search starts at the row after the current one and does not wrap around, so
                ' a search started on the last row always reports no match. With empty text,
                ' Contains("") is True, so the search simply moves to the next row.
                For ix = Me.DGVdane.CurrentCell.RowIndex + 1 To Me.DGVdane.Rows.Count - 1
                    ' Both sides are upper-cased, which makes the match case-insensitive.
                    If Me.DGVdane.Rows(ix).Cells("adrh_Nazwa").Value.ToString.ToUpper.Contains(szukaj) Then
                        Me.DGVdane.CurrentCell = Me.DGVdane.Rows(ix).Cells("adrh_Nazwa")
                        fnd = True
                        Exit For
                    End If
                Next
            End If
            ' The not-found tooltip also appears when the grid has no current cell.
            If Not fnd Then TipShowUni(tx_left_filtr, ToolTip1, "Nie znaleziono", True, 1.5D)
        End If
    End Sub
    ''' <summary>
    ''' Does the same as pressing Escape in the text box: it clears the text and the stored filter,
    ''' hides the panel, reapplies the now-empty filter and returns focus to the grid.
    ''' </summary>
    Private Sub bt_left_filtr_cancel_Click(sender As Object, e As EventArgs) Handles bt_left_filtr_cancel.Click
        Me.tx_left_filtr.Text = ""
        Me.left_filtr_f8 = ""
        Me.Panel_F8.Visible = False
        ustaw_filtr()
        Me.DGVdane.Focus()
    End Sub
    Private Sub left_filtr_on()
        ' F8 toggles the panel. If the panel is already open in filter mode, the filter is removed
        ' and the panel closes. In every other case, including an open search panel, the panel
        ' switches to filter mode with empty text.
        If Me.Panel_F8.Visible And bt_left_filtr_ok.ImageIndex = 2 Then
            Me.left_filtr_f8 = ""
            Me.Panel_F8.Visible = False
            ustaw_filtr()
        Else
            Me.Panel_F8.Visible = True
            Me.lb_left_filtr.Text = "Filtr:"
            Me.bt_left_filtr_cancel.ImageIndex = 6
            Me.bt_left_filtr_ok.ImageIndex = 2
            Me.tx_left_filtr.Text = ""
            Me.left_filtr_f8 = ""
            Me.tx_left_filtr.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Search mode always clears the stored filter and reapplies it first, so the search runs over
    ''' all loaded rows.
    ''' </summary>
    Private Sub left_szukaj_on()
        Me.lb_left_filtr.Text = "Szukaj:"
        Me.bt_left_filtr_cancel.ImageIndex = 6
        Me.bt_left_filtr_ok.ImageIndex = 8
        Me.Panel_F8.Visible = True
        Me.tx_left_filtr.Text = ""
        Me.left_filtr_f8 = ""
        ustaw_filtr()
        Me.tx_left_filtr.Focus()
    End Sub
    ''' <summary>
    ''' Builds a DataView RowFilter that ORs Like '%text%' over name, symbol and address, plus both
    ''' document-number columns. The buyer columns (adrh_) are used when cmbM_F8_Szukaj has
    ''' WybraneId 1, and the receiver columns (adrhO_) otherwise. Apostrophes and percent signs are
    ''' removed from the text first, so AB'C becomes adrh_Nazwa Like '%ABC%' OR ... Empty text
    ''' leaves f as "", which removes the filter.
    ''' </summary>
    Private Sub ustaw_filtr()
        Dim f As String = ""
        ' While PrgInit is False, during Form1_Shown, the default view is left untouched.
        If Me.PrgInit Then
            If Not String.IsNullOrEmpty(Me.left_filtr_f8.Trim) Then
                f = (If(Me.cmbM_F8_Szukaj.WybraneId = 1, "adrh_Nazwa", "adrhO_Nazwa") _
                     & " Like '%" & Me.left_filtr_f8.Trim.Replace("'", "").Replace("%", "") & "%' OR " _
                     & If(Me.cmbM_F8_Szukaj.WybraneId = 1, "adrh_Symbol", "adrhO_Symbol") _
                     & " Like '%" & Me.left_filtr_f8.Trim.Replace("'", "").Replace("%", "") & "%' OR " _
                     & If(Me.cmbM_F8_Szukaj.WybraneId = 1, "adrh_Adres", "adrhO_Adres") _
                     & " Like '%" & Me.left_filtr_f8.Trim.Replace("'", "").Replace("%", "") & "%' OR " _
                     & "dok_NrPelny Like '%" & Me.left_filtr_f8.Trim.Replace("'", "").Replace("%", "") & "%' OR " _
                     & "dok_NrPelnyOryg Like '%" & Me.left_filtr_f8.Trim.Replace("'", "").Replace("%", "") & "%' ")
            End If
            Me.DTDok.DefaultView.RowFilter = f
        End If

    End Sub
    Private Sub tx_left_filtr_keydown(sender As Object, e As KeyEventArgs) Handles tx_left_filtr.KeyDown
        ' Enter runs the OK action, and Escape does the same as the cancel button.
        If e.KeyCode = Keys.Enter Then
            left_szukaj_filtr()
        End If
        If e.KeyCode = Keys.Escape Then
            Me.tx_left_filtr.Text = ""
            Me.left_filtr_f8 = ""
            Me.Panel_F8.Visible = False
            ustaw_filtr()
            Me.DGVdane.Focus()
        End If
    End Sub
    Private Sub KonfiguracjaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KonfiguracjaToolStripMenuItem.Click
        Dim f As New fm_konfiguracja
        Dim bZmianaMagSrc As Boolean
        Dim bZmianaFlagi As Boolean

        f.ShowDialog()
        ' The dialog's results are read before Dispose.
        bZmianaFlagi = f.ZmianaFlagi
        bZmianaMagSrc = f.ZmianaMagSrc
        f.Dispose()

        ' A changed warehouse source only re-initialises it. A change to the flags reloads the
        ' flag combo and then reloads the orders, with True as the first argument.
        If bZmianaMagSrc Then
            InitMagSrc()
        End If

        If bZmianaFlagi Then
            load_flagi_combo()
            ReloadZamowienia(True, True)
        End If

    End Sub
    Private Sub SzukajF7ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SzukajF7ToolStripMenuItem.Click
        left_szukaj_on()
    End Sub
    Private Sub FiltrujF8ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FiltrujF8ToolStripMenuItem.Click
        left_filtr_on()
    End Sub
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' PrgInit stays False until this handler finishes, which keeps ustaw_filtr from setting a
        ' row filter during setup.
        PrgInit = False
        LicInfo.SetUpMenu(PomocToolStripMenuItem)

        RegPath = New RegistryConfiguration(Reg_Proj_XML, False)

        NowaWersja.Init(Reg_Proj_Update_Url, Reg_Proj_XML, 1, True, PomocToolStripMenuItem, Nothing, pic_nowaWersja, Nothing, MinWersjaUprawenien, Reg_Proj_Wersja_Int, "Subiekt", Nothing)

        Dim RodzajOkresu As Integer
        ' The period kind saved by Form1_FormClosed is read back here, defaulting to BiezacyRok.
        RodzajOkresu = RegPath.ReadRegConfigKey("OkresDokumentow", GT_WyborDaty.RodzajOkresuEnum.BiezacyRok)
        ' A value is kept if it lies between Dzisiaj and BiezacyRok, or between PoprzedniRok and
        ' ZakresDat. Any other value falls back to BiezacyRok.
        If RodzajOkresu > GT_WyborDaty.RodzajOkresuEnum.BiezacyRok OrElse RodzajOkresu < GT_WyborDaty.RodzajOkresuEnum.Dzisiaj Then
            If RodzajOkresu < GT_WyborDaty.RodzajOkresuEnum.PoprzedniRok OrElse RodzajOkresu > GT_WyborDaty.RodzajOkresuEnum.ZakresDat Then
                RodzajOkresu = GT_WyborDaty.RodzajOkresuEnum.BiezacyRok
            End If
        End If

        GTOkres.Init(Me.lk_Okres, RodzajOkresu)
        GTOkres.DodajUruchomienieProceduryPoZmianieDaty(Sub() PoZmianieParametrow())

        ' Each combo is first bound to its link label, then filled, then given a callback. Status,
        ' deadline, reservation, category and flag changes all run PoZmianieParametrow, while the
        ' warehouse and both document-kind combos have their own handlers.
        Me.cmbM_status.Init(Me.lk_Status, True, "(dowolny)", False, "(brak)", False)
        Me.cmbM_status.Dodaj({"niezrealizowane", "zrealizowane częściowo", "zrealizowane"}, 1, -2)
        Me.cmbM_status.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieParametrow())

        Me.cmbM_terminowe.Init(Me.lk_Terminowe, True, "(wszystkie)", False, "(brak)", False)
        Me.cmbM_terminowe.Dodaj({"terminowe", "przeterminowane"}, 1, -2)
        Me.cmbM_terminowe.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieParametrow())

        Me.cmbM_Rezerwacja.Init(Me.lk_Rezerwacja, True, "(wszystkie)", False, "(brak)", False)
        Me.cmbM_Rezerwacja.Dodaj({"z rezerwacją", "bez rezerwacji"}, 1, -2)
        Me.cmbM_Rezerwacja.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieParametrow())

        Me.cmbM_kategoria.Init(Me.lk_Kategoria, True, "(dowolna)", True, "(brak)", False)
        Me.cmbM_kategoria.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieParametrow())

        Me.cmbM_MagDst.Init(Me.lk_MagDst, False, "(dowolny)", False, "(brak)", False)
        Me.cmbM_MagDst.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieParametrow_MagDst())

        Me.cmbM_flaga.Init(Me.lk_flaga, True, "(dowolna)", True, "(brak)", False)
        Me.cmbM_flaga.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieParametrow())
        Me.cmbM_flaga.WybierzDowolny()

        Me.cmbM_rodzaj.Init(Me.lk_rodzaj, False, "(dowolny)", False, "(brak)", False)

        Me.cmbM_rodzaj.Dodaj({
        "FS - Faktura sprzedaży",
        "RS - Rachunek sprzedaży",
        "PA - Paragon",
        "PAi - Paragon imienny",
        "WZ - Wydanie zewnętrzne",
        "WZv - Wydanie zewnętrzne z VAT",
        "RW - Rozchód wewnętrzny",
        "MM - Przesunięcie międzymagazynowe",
        "FZ - Faktura zakupu",
        "PZ - Przyjęcie zewnętrzne",
        "PZv - Przyjęcie zewnętrzne z VAT",
        "PW - Przychód wewnętrzny",
        "ZD - Zamówienie do dostawcy",
        "ZK - Zamówienie od klienta",
        "ZKzal - Zamówienie od klienta zaliczkowe",
        "FM - Faktura VAT Marża",
        "FSd - Faktura sprzedaży detaliczna",
        "FZr - Faktura zakupu RR",
        "RZ - Rachunek zakupu"
        }, 1, -2)

        Me.cmbM_rodzaj.DodajUruchomienieProceduryPoZmianieWyboru(Sub() cmbM_rodzaj_Changed())

        Me.cmbM_rodzaj_src.Init(Me.lk_rodzaj_src, False, "(dowolny)", False, "(brak)", False)
        Me.cmbM_rodzaj_src.Dodaj({
        "ZK - Zamówienie od klienta",
        "ZD - Zamówienie do dostawcy",
        "FS - Faktura sprzedaży",
        "RS - Rachunek sprzedaży",
        "PA - Paragon",
        "ZW - Zwrot Paragonu",
        "WZ - Wydanie zewnętrzne",
        "WZ - Wydanie zewn. (bez dok. handl.)",
        "RW - Rozchód wewnętrzny",
        "MM - Przesunięcie międzymagazynowe",
        "FZ - Faktura zakupu",
        "PZ - Przyjęcie zewnętrzne",
        "PZ - Przyjęcie zewn. (bez dok. handl.)",
        "PW - Przychód wewnętrzny",
        "FM - Faktura VAT Marża",
        "RZ - Rachunek zakupu"
        }, 1, -2)

        Me.cmbM_rodzaj_src.DodajUruchomienieProceduryPoZmianieWyboru(Sub() cmbM_rodzaj_src_Changed())

        Me.cmbM_F8_Szukaj.Init(Me.lk_F8_szukaj, False, "(dowolny)", False, "(brak)", False)
        ' This combo has no change callback. Its selection is read only when ustaw_filtr next
        ' builds a filter.
        Me.cmbM_F8_Szukaj.Dodaj({"Wybierz wg nabywcy", "Wybierz wg odbiorcy"}, 1, 1)

        LoadFlaga()


        ' On a 1920×1040 working area, sx is 1728 and sy is 832. A larger window is maximised.
        ' Otherwise both sides are at most sx and sy, so the window becomes exactly 1728×832 and
        ' is centred at offset (96, 104) from the working area's corner.
        Dim wa As Rectangle = Screen.GetWorkingArea(Me.Location)
        Dim sx As Integer = Int(wa.Width * 0.9)
        Dim sy As Integer = Int(wa.Height * 0.8)
        If Me.Size.Width > sx Or Me.Size.Height > sy Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.Size = New Size(If(Me.Size.Width < sx, sx, Me.Size.Width), If(Me.Size.Height < sy, sy, Me.Size.Height))
            Me.Location = New Point(wa.X + Int((wa.Width - Me.Size.Width) / 2), wa.Y + Int((wa.Height - Me.Size.Height) / 2))
        End If

        Application.DoEvents()

        ' If starting the backend fails, the session is closed when one exists and End stops the
        ' program at once.
        If Not start_subiekt(False) Then
            If OSF IsNot Nothing Then OSF.ZamknijSfera(True)
            Application.DoEvents()
            End
        End If

        'SPRAWDZENIE NUMERU NIP
        If Wspolne_RALSAZA.SprawdzNip(Myconn.SqlConn, Form1.NIPLPC, False, Nothing) Then
            ' These three buttons are shown only when SprawdzNip returns True for the current
            ' connection.
            bt_LPCPa.Visible = True
            bt_LPCFs.Visible = True
            bt_LPCWz.Visible = True
        End If

        ' A negative VInt4 is derived from VBool3, with True giving 0 and False giving 1, and the
        ' result is written back. If the write fails, an error is reported and the program ends.
        If konf.VInt4 < 0 Then
            If konf.VBool3 Then
                konf.VInt4 = 0
            Else
                konf.VInt4 = 1
            End If

            If Not konf.WriteConfig(Nothing, Nothing) Then
                blad("Bład aktualizacji konfiguracji do wersji 2.2 programu Zamówienia GT", Nothing, Nothing, Nothing)
                OSF.ZamknijSfera(True)
                Application.DoEvents()
                End
            End If
        End If

        Me.Activate()
        Me.Refresh()
        ' PrgInit is set only after the session and configuration steps succeed, so the first
        ' load, passing True as the first argument, runs with filtering enabled.
        Me.PrgInit = True
        Application.DoEvents()

        ReloadZamowienia(True, True)

    End Sub
    Private Sub Form1_FormClosed(sender As Object, e As EventArgs) Handles Me.FormClosed
        ' The selected period kind, the filter ids, the checkbox state and the connection's
        ' GTNazwaPodmiotu are written to the registry before the session closes. An exception in
        ' any step skips the remaining writes and the session close, and the empty Catch lets the
        ' form finish closing.
        Try
            RegPath.WriteRegConfigKey("OkresDokumentow", CInt(GTOkres.WybranyRodzajOkresu))
            RegPath.WriteRegConfigKey("Kategoria", Me.cmbM_kategoria.WybraneId)
            RegPath.WriteRegConfigKey("Flaga", Me.cmbM_flaga.WybraneId)
            RegPath.WriteRegConfigKey("Status", Me.cmbM_status.WybraneId)
            RegPath.WriteRegConfigKey("Terminowosc", Me.cmbM_terminowe.WybraneId)
            RegPath.WriteRegConfigKey("Rezerwacja", Me.cmbM_Rezerwacja.WybraneId)
            RegPath.WriteRegConfigKey("RodzajSrc", Me.cmbM_rodzaj_src.WybraneId)
            RegPath.WriteRegConfigKey("ZKZrealizowane", If(Me.ch_OznaczZrealizowane.Checked, 1, 0))
            RegPath.WriteRegConfigKey("Pdm", Me.Myconn.GTNazwaPodmiotu)
            OSF.ZamknijSfera(True)
            Application.DoEvents()
        Catch ex As Exception
        End Try


    End Sub
End Class
