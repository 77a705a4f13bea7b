' Collects the settings for realizing source documents in series as a target document and writes
' them into DokParamDst. On Load it fills each ComboMenuBox from several sources: installed
' Windows printers, SQL lookups (print templates, fiscal devices, payment forms, custom fields,
' flags) and Form1 configuration. It also hides panels the target type lacks and shrinks the form
' to match. Change handlers keep dependent controls in step while the user edits.
' bt_realizuj_Click validates the choices, copies them into DokParamDst and sets Wynik to 1, while
' cancelling sets Wynik to -1. The caller therefore reads Wynik and DokParamDst after the form
' closes.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Public Class fm_RealizacjaSeryjna
    ''' <summary>
    ''' Outcome read by the caller after closing: 1 once bt_realizuj_Click accepted the settings, -1
    ''' after Anuluj, and 0 if the form is closed any other way.
    ''' </summary>
    Public Wynik As Int32 = 0
    ''' <summary>
    ''' Target document parameters: its DokTyp and Jest* flags decide which panels and options are
    ''' built on Load, and bt_realizuj_Click writes the chosen W* settings back into it.
    ''' </summary>
    Public DokParamDst As Form1.ParametryDokumentu
    ''' <summary>
    ''' Source document parameters: its DokTyp, JestKontrahent, FlagaTyp and TypyPolaWlasnego decide
    ''' which source-based options are offered.
    ''' </summary>
    Public DokParamSrc As Form1.ParametryDokumentu

    Public cmbM_Fiskalne As New ComboMenuBox
    Public cmbM_Drukarki As New ComboMenuBox
    Public cmbM_WzorzecWydruku As New ComboMenuBox                                                          'cmbM_WzorzecWydruku.WybraneId; cmbM_WzorzecWydruku.WybranaNazwa        
    Public cmbM_FormaPlatnosci As New ComboMenuBox                                                          'cmbM_FormaPlatnosci.WybraneId; cmbM_FormaPlatnosci.WybranaNazwa
    Public cmbM_PKredyt As New ComboMenuBox
    Public cmbM_PKarta As New ComboMenuBox
    Public cmbm_PTermin As New ComboMenuBox
    Public cmbM_FlagaDst As New ComboMenuBox
    Public cmbM_FlagaSrc As New ComboMenuBox
    Public cmbM_Kategoria As New ComboMenuBox                                                               'cmbM_Kategoria.WybraneId; cmbM_Kategoria.WybranaNazwa
    Public cmbM_Status As New ComboMenuBox
    Public cmbM_BrakTowaru As New ComboMenuBox
    Public cmbM_KhWybor As New ComboMenuBox
    Public cmbM_OdbWybor As New ComboMenuBox
    Public cmbM_KhPole As New ComboMenuBox
    Public cmbM_OdbPole As New ComboMenuBox
    Public cmbM_Ceny As New ComboMenuBox
    ''' <summary>
    ''' Print templates of the target's WzorzecTyp; PoZmianieWzorcaWydruku reads wzw_IloscKopii from
    ''' these rows.
    ''' </summary>
    Public DTWzorce As New DataTable
    ''' <summary>
    ''' First holds the one-row ss_Profil check, then is overwritten with the device list that
    ''' ch_Fiskalizuj_CheckedChanged reads back later.
    ''' </summary>
    Public DFiskalne As New DataTable
    ''' <summary>
    ''' Term payment forms; PoZmianieTerminuPlatnosci looks up fp_Termin in these rows.
    ''' </summary>
    Public DTPlatnTermin As New DataTable
    ''' <summary>
    ''' One custom-field list shared by the contractor and recipient pickers; bt_realizuj_Click maps
    ''' the picked pwp_Id to its pwp_Pole here for both.
    ''' </summary>
    Public DTKhPoleW As New DataTable
    Public DTFlagiD As New DataTable
    Public DTFlagiS As New DataTable

    ''' <summary>
    ''' Target warehouse name, set before Load and only shown in tx_info2.
    ''' </summary>
    Public DstMag As String = ""

    Public KhId As Int32 = -1
    Public KhIdPoleWlasne As String = ""
    Public OdbId As Int32 = -1
    Public OdbIdPoleWlasne As String = ""

    ''' <summary>
    ''' Contractor id picked through GTInsKh; stays -1 until WstepnyEnterKh receives a positive id,
    ''' and option 3 validation refuses negatives.
    ''' </summary>
    Public ZnalezionyKhId As Int32 = -1
    Public ZnalezionyKhSymbol As String = ""
    Public ZnalezionyKhNazwa As String = ""
    Public WithEvents GTInsKh As New GT_KhInstynkt

    ''' <summary>
    ''' Recipient counterpart of ZnalezionyKhId, filled by WstepnyEnterOdb from GTInsOdb.
    ''' </summary>
    Public ZnalezionyOdbId As Int32 = -1
    Public ZnalezionyOdbSymbol As String = ""
    Public ZnalezionyOdbNazwa As String = ""
    Public WithEvents GTInsOdb As New GT_KhInstynkt
    ''' <summary>
    ''' Printer names in WMI enumeration order; a name's position plus one is its id in
    ''' cmbM_Drukarki.
    ''' </summary>
    Private ReadOnly InstalledPrinters As New List(Of String)


    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        Wynik = -1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks run top to bottom and stop at the first failure with a tooltip on the related
    ''' control; only when all pass are settings copied, Wynik set to 1 and the form closed. Where
    ''' Init is given True as its second argument, -1 is the id of that leading option
    ''' (cmbM_FormaPlatnosci and cmbM_Ceny select it by -1), so cmbM_Kategoria and cmbM_Ceny refuse
    ''' only ids below -1.
    ''' </summary>
    Friend Sub bt_realizuj_Click(sender As Object, e As EventArgs) Handles bt_realizuj.Click
        If ch_DrukujDokument.Checked Then
            ' Printer ids start at 1, so an id of 0 or less means no printer or template was
            ' picked.
            If cmbM_Drukarki.WybraneId <= 0 OrElse cmbM_WzorzecWydruku.WybraneId <= 0 Then
                TipShowUni(ch_DrukujDokument, ToolTip1, "Ustaw parametry wydruku", True, 1.5D)
                Exit Sub
            End If
        End If

        ' The fiscal device is validated whether printing is on or not.
        If ch_Fiskalizuj.Checked AndAlso cmbM_Fiskalne.WybraneId < 1 Then
            TipShowUni(ch_DrukujDokument, ToolTip1, "Ustaw drukarkę fiskalną", True, 1.5D)
            Exit Sub
        End If

        ' Card and credit need a concrete entry only under option 2, where one payment form
        ' applies to every document.
        If cmbM_FormaPlatnosci.WybraneId = 2 Then
            If rb_PKarta.Checked AndAlso cmbM_PKarta.WybraneId < 0 Then
                TipShowUni(lk_PKarta, ToolTip1, "Wybierz kartę kredytową", True, 1.5D)
                Exit Sub
            End If

            If rb_PKredyt.Checked AndAlso cmbM_PKredyt.WybraneId < 0 Then
                TipShowUni(lk_PKredyt, ToolTip1, "Wybierz kredyt", True, 1.5D)
                Exit Sub
            End If
        End If

        If cmbM_FlagaDst.WybraneId < 0 Then
            TipShowUni(lk_FlagaDst, ToolTip1, "Wybierz Flagę", True, 1.5D)
            Exit Sub
        End If

        If cmbM_Kategoria.WybraneId < -1 Then
            TipShowUni(lk_Kategoria, ToolTip1, "Wybierz Kategorię", True, 1.5D)
            Exit Sub
        End If

        ' A ZD target (type 15) has no status list.
        If DokParamDst.DokTyp <> 15 AndAlso cmbM_Status.WybraneId < 1 Then
            TipShowUni(lk_DokStatus, ToolTip1, "Wybierz status dokumentu", True, 1.5D)
            Exit Sub
        End If

        If cmbM_Ceny.WybraneId < -1 Then
            TipShowUni(lk_Ceny, ToolTip1, "Wybierz jakie ceny przenieść", True, 1.5D)
            Exit Sub
        End If

        ' Checked even for target types 15 and 16, where these controls are hidden;
        ' UstawSzczegolyRealizacji still preselects an option there, which keeps this check
        ' passing.
        If cmbM_BrakTowaru.WybraneId < 1 Then
            TipShowUni(lk_BrakTowaru, ToolTip1, "Wybierz co zrobić jak brak towaru", True, 1.5D)
            Exit Sub
        End If

        ' Only option 3 (picked contractor) and option 4 (custom field) need extra input; option 1
        ' takes the contractor from the source document.
        If cmbM_KhWybor.WybraneId > 1 Then
            If cmbM_KhWybor.WybraneId = 3 AndAlso (ZnalezionyKhId < 0 OrElse String.IsNullOrEmpty(tx_KhNazwa.Text.Trim)) Then
                TipShowUni(tx_KhNazwa, ToolTip1, "Wybierz kontrahenta", True, 1.5D)
                Exit Sub
            End If

            If cmbM_KhWybor.WybraneId = 4 AndAlso cmbM_KhPole.WybraneId < 0 Then
                TipShowUni(lk_KhPoleWlasne, ToolTip1, "Wybierz pole własne", True, 1.5D)
                Exit Sub
            End If
        End If

        ' Recipient option 2 (same as contractor) needs nothing more, hence the test is > 2 rather
        ' than > 1.
        If cmbM_OdbWybor.WybraneId > 2 Then
            If cmbM_OdbWybor.WybraneId = 3 AndAlso (ZnalezionyOdbId < 0 OrElse String.IsNullOrEmpty(tx_OdbNazwa.Text.Trim)) Then
                TipShowUni(tx_OdbNazwa, ToolTip1, "Wybierz odbiorcę", True, 1.5D)
                Exit Sub
            End If

            If cmbM_OdbWybor.WybraneId = 4 AndAlso cmbM_OdbPole.WybraneId < 0 Then
                TipShowUni(lk_OdbPoleWlasne, ToolTip1, "Wybierz pole własne", True, 1.5D)
                Exit Sub
            End If
        End If

        ' A switched-off feature is written as -1 or an empty string instead of the combo value,
        ' e.g. printing off gives WIloscKopii -1 and WDrukarka "".
        DokParamDst.WFiskalnaId = If(ch_Fiskalizuj.Checked, cmbM_Fiskalne.WybraneId, -1)
        DokParamDst.WIloscKopii = If(ch_DrukujDokument.Checked, num_IloscKopii.Value, -1)
        DokParamDst.WNieDrukujPowiazanych = ch_DrukPowiazane.Checked

        DokParamDst.WDrukarka = If(ch_DrukujDokument.Checked, cmbM_Drukarki.WybranaNazwa, "")
        ' The template id is also kept when only fiscalization is on, so it goes along with the
        ' fiscal setting even without printing.
        DokParamDst.WWzorzecWydrukuId = If(ch_DrukujDokument.Checked OrElse ch_Fiskalizuj.Checked, cmbM_WzorzecWydruku.WybraneId, -1)

        DokParamDst.WDataDok = dt_DataDok.Value
        DokParamDst.WKategoriaId = cmbM_Kategoria.WybraneId

        DokParamDst.WFlagaDst = cmbM_FlagaDst.WybranaNazwa
        DokParamDst.WFlagaSrc = cmbM_FlagaSrc.WybranaNazwa
        DokParamDst.WUwagiPrzenos = ch_UwagiPrzenos.Checked
        DokParamDst.WStatus = cmbM_Status.WybraneId
        DokParamDst.WCenaDokDst = cmbM_Ceny.WybraneId
        DokParamDst.WStatusBrak = cmbM_BrakTowaru.WybraneId
        DokParamDst.WUwagiNumeryPrzenos = ch_UwagiDokumentRealizowany.Checked
        DokParamDst.WBladPrzerwij = ch_PrzerwijBlad.Checked
        DokParamDst.EdytujPoZapisie = ch_EdytujDokument.Checked

        'forma płatności
        Select Case cmbM_FormaPlatnosci.WybraneId
            Case -1
                DokParamDst.WFormaPlatnosci = -1
            Case 1
                DokParamDst.WFormaPlatnosci = 0
            Case 2
                If rb_PGotowka.Checked Then DokParamDst.WFormaPlatnosci = 1
                If rb_PKarta.Checked Then
                    DokParamDst.WFormaPlatnosci = 2
                    DokParamDst.WFormaPlatnosciId = cmbM_PKarta.WybraneId
                End If
                If rb_PKredyt.Checked Then
                    DokParamDst.WFormaPlatnosci = 3
                    DokParamDst.WFormaPlatnosciId = cmbM_PKredyt.WybraneId
                End If
                If rb_PZaplPrzelewem.Checked Then DokParamDst.WFormaPlatnosci = 4
                If rb_PKredytKupiecki.Checked Then
                    DokParamDst.WFormaPlatnosci = 5
                    DokParamDst.WFormaPlatnosciId = cmbm_PTermin.WybraneId
                    DokParamDst.WFormaPlatnosciTerminDni = num_PKredytKupiecki.Value
                End If
        End Select

        ' WKhId encodes the source: -1 from the source document, the picked id for option 3, or -2
        ' together with the field name in WKhPoleWlasne.
        Select Case cmbM_KhWybor.WybraneId
            Case 1
                DokParamDst.WKhId = -1
            Case 3
                DokParamDst.WKhId = ZnalezionyKhId
            Case 4
                DokParamDst.WKhId = -2
                For Each DtRow As DataRow In DTKhPoleW.Rows
                    ' Looks up pwp_Pole for the chosen pwp_Id; if no row matches, WKhPoleWlasne
                    ' keeps whatever it held before.
                    If DtRow("pwp_id") = cmbM_KhPole.WybraneId Then
                        DokParamDst.WKhPoleWlasne = DtRow("pwp_pole")
                        Exit For
                    End If
                Next
        End Select

        ' Same codes as the contractor, plus -3 for option 2 (recipient same as contractor).
        Select Case cmbM_OdbWybor.WybraneId
            Case 1
                DokParamDst.WOdbId = -1
            Case 2
                DokParamDst.WOdbId = -3
            Case 3
                DokParamDst.WOdbId = ZnalezionyOdbId
            Case 4
                DokParamDst.WOdbId = -2
                For Each DtRow As DataRow In DTKhPoleW.Rows
                    If DtRow("pwp_id") = cmbM_OdbPole.WybraneId Then
                        DokParamDst.WOdbPoleWlasne = DtRow("pwp_pole")
                        Exit For
                    End If
                Next
        End Select

        ' Cession is stored only for target type 2, the only type for which ch_Cesja is ever
        ' shown.
        DokParamDst.WOdbCesja = DokParamDst.DokTyp = 2 AndAlso ch_Cesja.Checked

        Wynik = 1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the fiscal device combo and returns whether the lookups succeeded; ch_Fiskalizuj is
    ''' shown only then and starts unchecked. Nothing is queried when the target has no
    ''' fiscalization.
    ''' </summary>
    Private Function UstawDostepneDrukarkiFiskalne() As Boolean
        Dim SelectString As String
        Dim Result As Boolean = False

        If DokParamDst.FiskalizacjaDostepna Then
            ' One-bit query: does the current user have any profile link to a configuration whose
            ' driver has ust_Typ 2?
            SelectString = "SELECT CAST(CASE WHEN EXISTS(SELECT ukp_KonfiguracjaId FROM uf_KonfiguracjaProfil INNER JOIN uf_Konfiguracja ON ukp_KonfiguracjaId=uko_Id " &
                " INNER JOIN uf_Urzadzenie ON uko_IdUrzadzenie=uur_Id " &
"INNER JOIN uf_Sterownik ON uur_IdSterownik=ust_Id WHERE ust_Typ=2 AND ukp_UzytkId = " & Form1.Myconn.GTUserId.ToString & ") THEN 1 ELSE 0 END AS BIT) AS ss_Profil"
            If sql_Select(Form1.Myconn.SqlConn, True, DFiskalne, SelectString, "Błąd odczytu danych drukarki fiskalnej", Nothing, 1500, Nothing) Then
                ' With such a link the list is narrowed through uf_KonfiguracjaProfil to the
                ' user's own configurations. Otherwise it offers every non-deleted type-2
                ' configuration for this workstation name, or one marked uko_Siec=1.
                SelectString = "SELECT k.uko_Id, k.uko_Nazwa, k.uko_Komputer, k.uko_Niefiskalne, k.uko_Nazwa+' ('+k.uko_Komputer+')' as Nazwa" &
                    " FROM uf_Sterownik s JOIN uf_Urzadzenie u ON s.ust_Id = u.uur_IdSterownik JOIN uf_Konfiguracja k ON u.uur_Id = k.uko_IdUrzadzenie " & NewLine(1) &
                    If(DFiskalne.Rows.Count > 0 AndAlso DFiskalne.Rows(0)("ss_Profil"), "    INNER JOIN (SELECT ukp_KonfiguracjaId FROM uf_KonfiguracjaProfil " &
                        "WHERE ukp_UzytkId = " & Form1.Myconn.GTUserId.ToString & ") AS p ON k.uko_Id = p.ukp_KonfiguracjaId " & NewLine(1), "") &
                    " WHERE k.uko_Usunieta != 1 AND s.ust_Typ = 2 AND (UPPER (ust_Stanowisko)=" &
                    str2sqlQuot(My.Computer.Name.ToUpper, False) &
                        " OR uko_Siec=1)"

                If sql_Select(Form1.Myconn.SqlConn, True, DFiskalne, SelectString, "Błąd odczytu dostępnych drukarek fiskalnych", Nothing, 1500, Nothing) Then
                    ' A lone device with a non-NULL uko_id is preselected; with several the user
                    ' must choose.
                    If cmbM_Fiskalne.Dodaj(DFiskalne, "uko_id", "Nazwa", -2) _
                            AndAlso DFiskalne.Rows.Count = 1 AndAlso Not IsDBNull(DFiskalne.Rows(0)("uko_id")) Then
                        cmbM_Fiskalne.WybierzOpcjeID(DFiskalne.Rows(0)("uko_id"))
                    End If
                    Result = True
                End If
            End If
        End If

        ch_Fiskalizuj.Visible = Result
        ch_Fiskalizuj.Checked = False

        Return Result
    End Function

    ''' <summary>
    ''' Builds the body of an SQL IN list led by a fixed -99999999 so an empty list still gives
    ''' valid SQL; {3, 5} gives "-99999999,3,5" and an empty list gives "-99999999".
    ''' </summary>
    Public Shared Function ListToStr(Param As List(Of Int32)) As String
        Dim Result As String = "-99999999"

        For Each Element As Int32 In Param
            Result &= "," & Element.ToString
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Hidden, with the form 104 px shorter, when the target has no contractor. Option ids are 1
    ''' for from source (only if the source has a contractor) and 2 for recipient same as
    ''' contractor. Id 3 means picked by hand and 4 means from a custom field (only if such fields
    ''' exist). Without a source contractor, defaults are 3 and 2.
    ''' </summary>
    Private Sub UstawKontrahenta()
        If Not DokParamDst.JestKontrahent Then
            pnl_Kh.Visible = False
            Me.Height -= 104
            Exit Sub
        End If

        If cmbM_KhWybor.Init(lk_Kh, False, "(dowolny)", False, "(brak)", False) AndAlso
                cmbM_OdbWybor.Init(lk_Odb, False, "(dowolny)", False, "(brak)", False) Then
            If DokParamSrc.JestKontrahent Then
                cmbM_KhWybor.Dodaj("Kontrahent z dokumetu źródłowego", 1, False, Nothing)
                cmbM_OdbWybor.Dodaj("Odbiorca z dokumetu źródłowego", 1, False, Nothing)
                cmbM_KhWybor.WybierzOpcjeID(1)
                cmbM_OdbWybor.WybierzOpcjeID(1)
            End If
            cmbM_OdbWybor.Dodaj("Odbiorca taki sam jak Kontrahent/Płatnik", 2, False, Nothing)
            cmbM_OdbWybor.Dodaj("Odbiorca wybrany", 3, False, Nothing)
            cmbM_KhWybor.Dodaj("Kontrahent wybrany", 3, False, Nothing)

            If Not DokParamSrc.JestKontrahent Then
                cmbM_KhWybor.WybierzOpcjeID(3)
                cmbM_OdbWybor.WybierzOpcjeID(2)
            End If

            ' Custom fields of pwp_Typ 6 belonging to the source's object types, with the object
            ' name appended for display.
            Dim SelectString = "SELECT pwp_Id, pwp_Pole, pwp_Nazwa+' ('+gto_nazwa+')' as pwp_Nazwa" &
                " FROM dbo.pw_Pole LEFT JOIN dbo.gt__Obiekt ON gto_id=pwp_TypObiektu" &
                " WHERE pwp_Typ=6 AND pwp_TypObiektu IN (" & ListToStr(DokParamSrc.TypyPolaWlasnego) & ")"

            ' Option 4 is added only when this lookup returns rows, so bt_realizuj_Click can find
            ' the picked pwp_Id in DTKhPoleW.
            If sql_Select(Form1.Myconn.SqlConn, True, DTKhPoleW, SelectString, "Błąd odczytu pól własnych dokumentu", Nothing, 1500, Nothing) AndAlso DTKhPoleW.Rows.Count > 0 Then
                If cmbM_KhPole.Init(lk_KhPoleWlasne, False, "(dowolny)", False, "(brak)", False) Then
                    cmbM_KhPole.Dodaj(DTKhPoleW, "pwp_id", "pwp_Nazwa", -2)
                    cmbM_KhWybor.Dodaj("Kontrahent z pola własnego", 4, False, Nothing)
                End If

                If cmbM_OdbPole.Init(lk_OdbPoleWlasne, False, "(dowolny)", False, "(brak)", False) Then
                    cmbM_OdbPole.Dodaj(DTKhPoleW, "pwp_id", "pwp_Nazwa", -2)
                    cmbM_OdbWybor.Dodaj("Odbiorca z pola własnego", 4, False, Nothing)
                End If
            End If

            ' Handlers are hooked after options and defaults exist, then run once to match
            ' visibility to the preselected options.
            cmbM_KhWybor.DodajUruchomienieProceduryPoZmianieWyboru(Sub() ZmianaKh())
            cmbM_OdbWybor.DodajUruchomienieProceduryPoZmianieWyboru(Sub() ZmianaOdb())
            ZmianaKh()
            ZmianaOdb()

            ch_Cesja.Visible = DokParamDst.DokTyp = 2

            ' Both lookups bind to their name text boxes, report picks through
            ' PoWstepnymWybraniuKhEnter, and get the Navireo or Subiekt Sfera object by the same
            ' test.
            GTInsKh.Init(tx_KhNazwa, lb_KhSymbol, Form1.Myconn.SqlConn, GT_KhInstynkt.GTTypDok.FS, tx_KhNazwa.Width, 6)
            GTInsKh.InitSfera(If(Form1.OSF.CzyNavireo = True, Form1.OSF.oNav, Form1.OSF.oSGT))
            GTInsOdb.Init(tx_OdbNazwa, lb_OdbSymbol, Form1.Myconn.SqlConn, GT_KhInstynkt.GTTypDok.FS, tx_KhNazwa.Width, 6)
            GTInsOdb.InitSfera(If(Form1.OSF.CzyNavireo = True, Form1.OSF.oNav, Form1.OSF.oSGT))
        End If
    End Sub

    ''' <summary>
    ''' lb_NazwaKh and lb_SymbolKh are captions shared by both pickers, so they show when either
    ''' side is on option 3; ZmianaOdb applies the mirror rule.
    ''' </summary>
    Private Sub ZmianaKh()
        Select Case cmbM_KhWybor.WybraneId
            Case 1    'z dokumentu źródłowego
                lb_NazwaKh.Visible = cmbM_OdbWybor.WybraneId = 3
                lb_SymbolKh.Visible = cmbM_OdbWybor.WybraneId = 3
                tx_KhNazwa.Visible = False
                lb_KhSymbol.Visible = False
                lk_KhPoleWlasne.Visible = False
            Case 3  'wybrany
                lb_NazwaKh.Visible = True
                lb_SymbolKh.Visible = True
                tx_KhNazwa.Visible = True
                lb_KhSymbol.Visible = True
                lk_KhPoleWlasne.Visible = False
                ' Clears the shown symbol only; ZnalezionyKhId keeps any earlier pick.
                lb_KhSymbol.Text = ""
            Case 4  'pole własne
                lb_NazwaKh.Visible = cmbM_OdbWybor.WybraneId = 3
                lb_SymbolKh.Visible = cmbM_OdbWybor.WybraneId = 3
                tx_KhNazwa.Visible = False
                lb_KhSymbol.Visible = False
                lk_KhPoleWlasne.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Only positive ids are taken; the name is whatever tx_KhNazwa holds when the event fires.
    ''' </summary>
    Public Sub WstepnyEnterKh(KhSymbol As String, KhId_Wybranego As Int32) Handles GTInsKh.PoWstepnymWybraniuKhEnter
        If KhId_Wybranego > 0 Then
            ZnalezionyKhId = KhId_Wybranego
            ZnalezionyKhNazwa = tx_KhNazwa.Text
            ZnalezionyKhSymbol = KhSymbol
        End If

        ' Lets pending window messages be processed before control returns to the event raiser.
        Application.DoEvents()
    End Sub

    Public Sub WstepnyEnterOdb(KhSymbol As String, KhId_Wybranego As Int32) Handles GTInsOdb.PoWstepnymWybraniuKhEnter
        If KhId_Wybranego > 0 Then
            ZnalezionyOdbId = KhId_Wybranego
            ZnalezionyOdbNazwa = tx_OdbNazwa.Text
            ZnalezionyOdbSymbol = KhSymbol
        End If

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Also drives ch_Cesja: offered for target type 2 except under option 2, where it is unchecked
    ''' so no stale cession is saved.
    ''' </summary>
    Private Sub ZmianaOdb()
        Select Case cmbM_OdbWybor.WybraneId
            Case 1   'z dokumentu źródłowego
                lb_NazwaKh.Visible = cmbM_KhWybor.WybraneId = 3
                lb_SymbolKh.Visible = cmbM_KhWybor.WybraneId = 3
                tx_OdbNazwa.Visible = False
                lb_OdbSymbol.Visible = False
                lk_OdbPoleWlasne.Visible = False
                ch_Cesja.Visible = DokParamDst.DokTyp = 2
            Case 2   'taki jak Kontrahent 
                lb_NazwaKh.Visible = cmbM_KhWybor.WybraneId = 3
                lb_SymbolKh.Visible = cmbM_KhWybor.WybraneId = 3
                tx_OdbNazwa.Visible = False
                lb_OdbSymbol.Visible = False
                lk_OdbPoleWlasne.Visible = False
                ch_Cesja.Visible = False
                ch_Cesja.Checked = False
            Case 3  'wybrany
                lb_NazwaKh.Visible = True
                lb_SymbolKh.Visible = True
                tx_OdbNazwa.Visible = True
                lb_OdbSymbol.Visible = True
                lk_OdbPoleWlasne.Visible = False
                lb_OdbSymbol.Text = ""
                ch_Cesja.Visible = DokParamDst.DokTyp = 2
            Case 4  'pole własne
                lb_NazwaKh.Visible = cmbM_KhWybor.WybraneId = 3
                lb_SymbolKh.Visible = cmbM_KhWybor.WybraneId = 3
                tx_OdbNazwa.Visible = False
                lb_OdbSymbol.Visible = False
                lk_OdbPoleWlasne.Visible = True
                ch_Cesja.Visible = DokParamDst.DokTyp = 2
        End Select
    End Sub

    Private Sub ch_DrukujDokument_CheckedChanged(sender As Object, e As EventArgs) Handles ch_DrukujDokument.CheckedChanged
        ' Print settings are editable only while printing is on.
        gr_DrukujDokument.Enabled = ch_DrukujDokument.Checked
    End Sub

    ''' <summary>
    ''' Fills the form in order: printers and templates, fiscal devices, info text, then payment
    ''' forms, contractor panel and realization details. The payment and contractor steps may hide
    ''' their panels and reduce Me.Height.
    ''' </summary>
    Friend Sub fm_RealizacjaSeryjna_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim InstalledPrinterId As Int32 = 0
        Dim DomyslnaDrukarkaId As Int32 = -1
        Dim WzorzecTypDomyslny As Int32 = -1
        Dim WzorzecTypDt As New DataTable

        cmbM_Fiskalne.Init(lk_Fiskalizuj, False, "", False, "", False)
        If cmbM_Drukarki.Init(lk_Drukarka, False, "", False, "", False) Then
            ' WMI Win32_Printer lists installed printers; the running index counts from 0 and the
            ' printer flagged Default is remembered.
            Dim Query As New System.Management.WqlObjectQuery("SELECT * FROM Win32_Printer")
            Dim Searcher As New System.Management.ManagementObjectSearcher(Query)
            For Each Printer As System.Management.ManagementObject In Searcher.Get()
                InstalledPrinters.Add(Printer("Name"))
                If Printer("Default") Then
                    DomyslnaDrukarkaId = InstalledPrinterId
                End If
                InstalledPrinterId += 1
            Next Printer

            ' Printers are added with ids from 1, hence the +1: a default printer third in
            ' enumeration order has index 2 and is selected as id 3.
            If cmbM_Drukarki.Dodaj(InstalledPrinters, 1, -2) AndAlso DomyslnaDrukarkaId >= 0 Then
                cmbM_Drukarki.WybierzOpcjeID(DomyslnaDrukarkaId + 1)
            End If
        End If

        If cmbM_WzorzecWydruku.Init(lk_WzorzecWydruku, False, "", False, "", False) Then
            ' Only visible, unblocked templates of file type 0 or 1 for the target's WzorzecTyp.
            If sql_Select(Form1.Myconn.SqlConn, True, DTWzorce, "SELECT wzw_Id, wzw_Nazwa, wzw_IloscKopii" &
                      " FROM dbo.wy_Wzorzec WHERE wzw_Widoczny=1 AND wzw_Zablokowany=0 AND wzw_TypPliku IN (0,1) AND wzw_Typ=" & DokParamDst.WzorzecTyp.ToString,
                       "Błąd odczytu wzorców wydruku dla dokumentu", Nothing, 1500, Nothing) Then
                ' With ORDER BY wzd_NazwaKomputera DESC, a row for this client's name sorts before
                ' the general row with an empty name, so a client-specific default comes first.
                If sql_Select_Value(Form1.Myconn.SqlConn, True, WzorzecTypDomyslny, "SELECT wzd_WzorzecId FROM wy_WzDomyslny" &
                                        " WHERE wzd_Typ = " & DokParamDst.WzorzecTyp.ToString &
                                        " AND (wzd_NazwaKomputera = " & str2sqlQuot(GetTerminalServicesClientName(), False) & " OR wzd_NazwaKomputera = '')" &
                                        " ORDER BY wzd_NazwaKomputera DESC", "wzd_WzorzecId",
                                        "Błąd odczytu danych nomyślnych wzorców wydruku", Nothing, 1500) Then

                    ' Template list and handler are set only when both queries succeed; the direct
                    ' call copies the default template's copy count.
                    cmbM_WzorzecWydruku.Dodaj(DTWzorce, "wzw_Id", "wzw_Nazwa", WzorzecTypDomyslny)
                    cmbM_WzorzecWydruku.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieWzorcaWydruku())
                    PoZmianieWzorcaWydruku()
                End If
            End If
        End If

        UstawDostepneDrukarkiFiskalne()

        tx_info2.Text = "Realizacja jako " & DokParamDst.Mnemonik & " w magazynie: " & DstMag
        ch_EdytujDokument.Checked = Form1.konf.VBool4

        UstawFormyPlatnosci()
        UstawKontrahenta()
        UstawSzczegolyRealizacji()
    End Sub

    ''' <summary>
    ''' Hidden, with the form 107 px shorter, when JestFormaPlatnosci is 0. With 1 the su_Parametr
    ''' ...Spr columns govern card and credit; otherwise ...Zak columns govern card and credit is
    ''' disabled. Default variables start at -2 (option disabled); -1 means enabled without preset;
    ''' a positive value is the preset sl_FormaPlatnosci id.
    ''' </summary>
    Private Sub UstawFormyPlatnosci()
        Dim DTSuParametr = New DataTable
        Dim DtFormyP = New DataTable
        Dim KartaDomyslna = -2, KartaZakDomyslna = -2, KredytDomyślny = -2
        Dim SelectString As String

        If DokParamDst.JestFormaPlatnosci = 0 Then
            pnl_FormaPl.Visible = False
            Me.Height -= 107
            Exit Sub
        End If

        ' Offers -1 (from document/contractor data) and 2 (same for all). Option 1 (from source
        ' ZK) is added only for source type 16 and is then the default.
        If cmbM_FormaPlatnosci.Init(lk_FormaPlatnosci, True, "ustawiona wg parametrów dokumentu/danych kontrahenta", False, "(brak)", False) Then
            cmbM_FormaPlatnosci.Dodaj("ustawiona tak samo dla wszystkich dokumentów wg danych poniżej", 2, False, Nothing)
            If DokParamSrc.DokTyp = 16 Then
                cmbM_FormaPlatnosci.Dodaj("ustawiona na podstawie dokumentu źródłowego (ZK)", 1, False, Nothing)
                cmbM_FormaPlatnosci.WybierzOpcjeID(1)
            Else
                cmbM_FormaPlatnosci.WybierzOpcjeID(-1)
            End If

            cmbM_FormaPlatnosci.DodajUruchomienieProceduryPoZmianieWyboru(Sub() ZmianaFormyPlatnosci())
            ZmianaFormyPlatnosci()
        End If

        rb_PGotowka.Checked = True

        SelectString = "SELECT su_PlatOdr, su_KartaSpr,  su_KartaSprId, su_KartaZak, su_KartaZakId, su_KredytSpr, su_KredytSprId,  su_PrzelewSpr, su_PrzelewZak" &
              " FROM dbo.su_Parametr" &
              " WHERE su_id=1"

        If sql_Select(Form1.Myconn.SqlConn, True, DTSuParametr, SelectString, "Błąd odczytu form płatności", Nothing, 1500, Nothing) AndAlso DTSuParametr.Rows.Count = 1 Then
            If DokParamDst.JestFormaPlatnosci = 1 Then
                ' An explicit false su_PlatOdr, or no contractor, disables merchant credit and
                ' clears all Jest* payment flags; a NULL su_PlatOdr counts as allowed.
                If (Not IsDBNull(DTSuParametr.Rows(0)("su_PlatOdr")) AndAlso Not DTSuParametr.Rows(0)("su_PlatOdr")) OrElse
                        Not DokParamDst.JestKontrahent Then
                    rb_PKredytKupiecki.Enabled = False
                    lk_PKredytKupiecki.Enabled = False
                    lb_PKredytKupiecki.Enabled = False
                    num_PKredytKupiecki.Enabled = False
                    dt_PKredytKupiecki.Enabled = False
                    DokParamDst.JestGotowka = False
                    DokParamDst.JestPrzelew = False
                    DokParamDst.JestTermin = False
                    DokParamDst.JestKredyt = False
                    DokParamDst.JestKarta = False
                End If

                If Not IsDBNull(DTSuParametr.Rows(0)("su_PrzelewSpr")) AndAlso Not DTSuParametr.Rows(0)("su_PrzelewSpr") Then
                    rb_PZaplPrzelewem.Enabled = False
                    DokParamDst.JestPrzelew = False
                End If

                ' Example: su_KartaSpr true and su_KartaSprId 7 give 7, preselected; true with
                ' NULL or 0 gives -1; false or NULL keeps -2 and disables the card option.
                If Not IsDBNull(DTSuParametr.Rows(0)("su_KartaSpr")) AndAlso DTSuParametr.Rows(0)("su_KartaSpr") Then KartaDomyslna = -1
                If KartaDomyslna > -2 AndAlso Not IsDBNull(DTSuParametr.Rows(0)("su_KartaSprId")) _
                    AndAlso DTSuParametr.Rows(0)("su_KartaSprId") > 0 Then
                    KartaDomyslna = DTSuParametr.Rows(0)("su_KartaSprId")
                End If

                If KartaDomyslna > -2 Then
                    SelectString = "SELECT fp_id, fp_Nazwa, fp_Termin FROM dbo.sl_FormaPlatnosci WHERE fp_Aktywna=1" &
                         " AND fp_Typ=1 ORDER BY fp_nazwa"
                    If sql_Select(Form1.Myconn.SqlConn, True, DtFormyP, SelectString, "Błąd odczytu form płatności Kartą Sprzedaż", Nothing, 1500, Nothing) _
                        AndAlso DtFormyP.Rows.Count > 0 _
                        AndAlso cmbM_PKarta.Init(lk_PKarta, False, "(nieokreślony)", False, "", False) Then
                        cmbM_PKarta.Dodaj(DtFormyP, "fp_id", "fp_nazwa", KartaDomyslna)
                    End If
                Else
                    rb_PKarta.Enabled = False
                    lk_PKarta.Enabled = False
                    DokParamDst.JestKarta = False
                End If

                ' Same -2/-1/id scheme as the card, but credit also needs a contractor on the
                ' target.
                If (Not IsDBNull(DTSuParametr.Rows(0)("su_KredytSpr")) AndAlso DTSuParametr.Rows(0)("su_KredytSpr") AndAlso
                    DokParamDst.JestKontrahent) Then
                    KredytDomyślny = -1
                End If

                ' Credit stays enabled when su_KredytSpr is on; a positive su_KredytSprId is its
                ' default.
                If KredytDomyślny > -2 AndAlso Not IsDBNull(DTSuParametr.Rows(0)("su_KredytSprId")) _
                    AndAlso DTSuParametr.Rows(0)("su_KredytSprId") > 0 Then KredytDomyślny = DTSuParametr.Rows(0)("su_KredytSprId")
                If KredytDomyślny > -2 Then
                    SelectString = "SELECT fp_id, fp_Nazwa, fp_Termin FROM dbo.sl_FormaPlatnosci" &
                         " WHERE fp_Aktywna=1 AND fp_Typ=3 ORDER BY fp_nazwa"
                    If sql_Select(Form1.Myconn.SqlConn, True, DtFormyP, SelectString, "Błąd odczytu form płatności Kredyt Sprzedaż", Nothing, 1500, Nothing) _
                        AndAlso DtFormyP.Rows.Count > 0 _
                        AndAlso cmbM_PKredyt.Init(lk_PKredyt, False, "(nieokreślony)", False, "", False) Then
                        cmbM_PKredyt.Dodaj(DtFormyP, "fp_id", "fp_nazwa", KredytDomyślny)
                    End If
                Else
                    rb_PKredyt.Enabled = False
                    lk_PKredyt.Enabled = False
                    DokParamDst.JestKredyt = False
                End If
            Else
                If Not IsDBNull(DTSuParametr.Rows(0)("su_PrzelewZak")) AndAlso Not DTSuParametr.Rows(0)("su_PrzelewZak") Then
                    rb_PZaplPrzelewem.Enabled = False
                    DokParamDst.JestPrzelew = False
                End If

                If Not IsDBNull(DTSuParametr.Rows(0)("su_KartaZak")) AndAlso DTSuParametr.Rows(0)("su_KartaZak") Then KartaZakDomyslna = -1
                If KartaZakDomyslna > -2 AndAlso Not IsDBNull(DTSuParametr.Rows(0)("su_KartaZakId")) _
                AndAlso DTSuParametr.Rows(0)("su_KartaZakId") > 0 Then
                    KartaZakDomyslna = DTSuParametr.Rows(0)("su_KartaZakId")
                End If

                ' Credit is not offered on this branch at all.
                rb_PKredyt.Enabled = False
                lk_PKredyt.Enabled = False
                DokParamDst.JestKredyt = False

                If KartaZakDomyslna > -2 Then
                    SelectString = "SELECT fp_id, fp_Nazwa, fp_Termin FROM dbo.sl_FormaPlatnosci WHERE fp_Aktywna=1" &
                        " AND fp_Typ=2 ORDER BY fp_nazwa"
                    ' The purchase card list is loaded into DTSuParametr, replacing the su_Parametr row,
                    ' which is not read again after this point.
                    If sql_Select(Form1.Myconn.SqlConn, True, DTSuParametr, SelectString, "Błąd odczytu form płatności Kartą Zakup", Nothing, 1500, Nothing) _
                        AndAlso DTSuParametr.Rows.Count > 0 AndAlso
                        cmbM_PKarta.Init(lk_PKarta, False, "(nieokreślony)", False, "", False) Then
                        cmbM_PKarta.Dodaj(DTSuParametr, "fp_id", "fp_nazwa", KartaZakDomyslna)
                    End If
                Else
                    rb_PKarta.Enabled = False
                    lk_PKarta.Enabled = False
                End If
            End If


        End If

        ' Loaded on every path past the hidden-panel exit; picking a term copies its day count
        ' into num_PKredytKupiecki.
        SelectString = "SELECT fp_id, fp_Nazwa, fp_Termin FROM dbo.sl_FormaPlatnosci WHERE fp_Aktywna=1 AND fp_Typ=0 ORDER BY fp_nazwa"
        If sql_Select(Form1.Myconn.SqlConn, True, DTPlatnTermin, SelectString, "Błąd odczytu form płatności", Nothing, 1500, Nothing) _
            AndAlso cmbm_PTermin.Init(lk_PKredytKupiecki, True, "(nieokreślony)", False, "", False) Then
            cmbm_PTermin.Dodaj(DTPlatnTermin, "fp_id", "fp_nazwa", -1)
            cmbm_PTermin.DodajUruchomienieProceduryPoZmianieWyboru(Sub() PoZmianieTerminuPlatnosci())
        End If
    End Sub

    Private Sub PoZmianieTerminuPlatnosci()
        ' First row with the selected fp_id and a non-negative fp_Termin wins; NULL or negative
        ' leaves the day count as it was.
        For Each Wiersz As DataRow In DTPlatnTermin.Rows
            If Wiersz("fp_id") = cmbm_PTermin.WybraneId _
            AndAlso Not IsDBNull(Wiersz("fp_Termin")) AndAlso Wiersz("fp_Termin") >= 0 Then
                num_PKredytKupiecki.Value = Wiersz("fp_Termin")
                Exit For
            End If
        Next
    End Sub

    Private Sub dt_PKredytKupiecki_ValueChanged(sender As Object, e As EventArgs) Handles dt_PKredytKupiecki.ValueChanged
        ' Due date on or after the document date sets the day count, e.g. 14 days later gives 14;
        ' an earlier date leaves the count alone. The count change then runs
        ' dt_DataDok_ValueChanged, which recomputes the due date from it.
        If dt_PKredytKupiecki.Value >= dt_DataDok.Value Then
            num_PKredytKupiecki.Value = dt_PKredytKupiecki.Value.Subtract(dt_DataDok.Value).Days
        End If
    End Sub

    ''' <summary>
    ''' Handles both the day count and the document date: due date is document date plus days, e.g.
    ''' 30 gives a date 30 days after the document.
    ''' </summary>
    Private Sub dt_DataDok_ValueChanged(sender As Object, e As EventArgs) Handles num_PKredytKupiecki.ValueChanged, dt_DataDok.ValueChanged
        If Not IsDBNull(num_PKredytKupiecki.Value) Then
            dt_PKredytKupiecki.Value = dt_DataDok.Value.AddDays(num_PKredytKupiecki.Value)
        End If
    End Sub

    Private Sub ZmianaFormyPlatnosci()
        ' The payment radios are editable only under option 2.
        gr_FormaPlatnosci.Enabled = cmbM_FormaPlatnosci.WybraneId = 2
    End Sub

    ''' <summary>
    ''' Sets up flags, category, price transfer, status and missing-stock choices for the target
    ''' type, plus two checkbox defaults from Form1.konf.
    ''' </summary>
    Private Sub UstawSzczegolyRealizacji()
        Dim SelectString As String
        If cmbM_FlagaDst.Init(lk_FlagaDst, False, "", True, "Nie oznaczaj dokumentu flagą", False) Then
            ' Flags of the group set by the target's FlagaTyp; NULL ids become -1 and NULL texts
            ' "".
            SelectString = "SELECT ISNULL (flg_id,-1) as flg_id, flg_Numer, ISNULL (flg_Text,'') as flg_Text" &
                    " FROM dbo.fl__Flagi WHERE flg_IdGrupy=" & DokParamDst.FlagaTyp.ToString &
                    " ORDER BY flg_Numer"
            If sql_Select(Form1.Myconn.SqlConn, True, DTFlagiD, SelectString, "Błąd odczytu flag", Nothing, 1500, Nothing) AndAlso
                            DTFlagiD.Rows.Count > 0 Then
                For Each Wiersz As DataRow In DTFlagiD.Rows
                    ' Icon index is flg_Numer Mod 100, e.g. flg_Numer 103 uses image 3.
                    cmbM_FlagaDst.Dodaj(Wiersz("flg_Text"), Wiersz("flg_id"), False, Form1.FlagaImage(Wiersz("flg_Numer") Mod 100))
                Next
            End If
            cmbM_FlagaDst.WybierzBrak()
        Else
            lk_FlagaDst.Enabled = False
        End If

        If cmbM_FlagaSrc.Init(lk_FlagaSrc, False, "", True, "Nie oznaczaj dokumentu flagą", False) Then
            SelectString = "SELECT ISNULL (flg_id,-1) as flg_id, flg_Numer, ISNULL (flg_Text,'') as flg_Text " &
                    "FROM dbo.fl__Flagi WHERE flg_IdGrupy=" & DokParamSrc.FlagaTyp.ToString &
                    " ORDER BY flg_Numer"
            If sql_Select(Form1.Myconn.SqlConn, True, DTFlagiS, SelectString, "Błąd odczytu flag", Nothing, 1500, Nothing) AndAlso
                    DTFlagiS.Rows.Count > 0 Then
                For Each Wiersz As DataRow In DTFlagiS.Rows
                    cmbM_FlagaSrc.Dodaj(Wiersz("flg_Text"), Wiersz("flg_id"), False, Form1.FlagaImage(Wiersz("flg_Numer") Mod 100))
                Next
            End If

            ' Preselects the source flag whose name equals Form1.konf.VStr1; with no rows or no
            ' match, no flag is chosen.
            If DTFlagiS.Rows.Count = 0 OrElse Not cmbM_FlagaSrc.WybierzOpcjeNazwa(Form1.konf.VStr1) Then
                cmbM_FlagaSrc.WybierzBrak()
            End If
        Else
            lk_FlagaSrc.Enabled = False
        End If

        If cmbM_Kategoria.Init(lk_Kategoria, True, "Przepisz z dokumentu źródłowego", True, "Z parametrów dokumentu docelowego, domyślnie dla typu", False) Then
            cmbM_Kategoria.Dodaj(Form1.DtKategoria, "kat_id", "kat_Nazwa", -2)
            cmbM_Kategoria.WybierzBrak()
        End If

        If cmbM_Ceny.Init(lk_Ceny, True, "Przenieś cenę/rabat z dokumentu źródłowego", False, "", False) Then
            ' Array entries get ids from the start value 1, so the price choices are -1
            ' (preselected), 1 and 2.
            cmbM_Ceny.Dodaj({"Przenieś tylko rabat z dokumentu, cena z ustawień kontrahenta", "nie przenoś ceny/rabatu, cena/rabat z ustawień kontrahenta"}, 1, -2)
            cmbM_Ceny.WybierzOpcjeID(-1)
        End If

        If cmbM_Status.Init(lk_DokStatus, False, "(dowolny)", False, "(brak)", False) Then
            ' Type 16: reservation choices with ids 4 and 5, default 4, missing-stock hidden. Type
            ' 15: status and missing-stock hidden, and bt_realizuj_Click skips status for it.
            ' Types 9, 12 and 13 get ids 1 and 3; others get 1 to 3; default 1.
            If DokParamDst.DokTyp = 16 Then
                cmbM_Status.Dodaj({"bez rezerwacji", "z rezerwacją"}, 4, -2)
                cmbM_Status.WybierzOpcjeID(4)
                lb_DokStatus.Text = "Rezerwacja towaru:"
                lk_BrakTowaru.Visible = False
                lb_BrakTowaru.Visible = False
            ElseIf DokParamDst.DokTyp = 15 Then
                lk_DokStatus.Visible = False
                lb_DokStatus.Visible = False
                lk_BrakTowaru.Visible = False
                lb_BrakTowaru.Visible = False
            Else
                If DokParamDst.DokTyp = 9 OrElse DokParamDst.DokTyp = 13 OrElse DokParamDst.DokTyp = 12 Then
                    cmbM_Status.Dodaj("Wywołany", 1, False, Nothing)
                    cmbM_Status.Dodaj("Odłożony", 3, False, Nothing)
                Else
                    cmbM_Status.Dodaj({"Wywołany", "Wycofany", "Odłożony (Niebieski Plus)"}, 1, -2)
                End If
                cmbM_Status.WybierzOpcjeID(1)
            End If
        End If

        If cmbM_BrakTowaru.Init(lk_BrakTowaru, False, "(dowolny)", False, "(brak)", False) Then
            ' Mirrors the status ids: types 9, 12 and 13 get 1 and 3 with 1 preselected; others
            ' get 1 to 3 with 2 preselected, even where the controls are hidden.
            If DokParamDst.DokTyp = 9 OrElse DokParamDst.DokTyp = 13 OrElse DokParamDst.DokTyp = 12 Then
                cmbM_BrakTowaru.Dodaj("Przerwij z błędem", 1, False, Nothing)
                cmbM_BrakTowaru.Dodaj("Ustaw ODŁOŻONY skutek magazynowy (Niebieski Plus)", 3, False, Nothing)
                cmbM_BrakTowaru.WybierzOpcjeID(1)
            Else
                cmbM_BrakTowaru.Dodaj({"Przerwij z błędem", "Ustaw WYCOFANY skutek magazynowy", "Ustaw ODŁOŻONY skutek magazynowy (Niebieski Plus)"}, 1, -2)
                cmbM_BrakTowaru.WybierzOpcjeID(2)
            End If
        End If

        ch_UwagiPrzenos.Checked = Form1.konf.VBool2
        ch_UwagiDokumentRealizowany.Checked = Form1.konf.VBool4
    End Sub

    ''' <summary>
    ''' Windows Terminal Services declarations used by GetTerminalServicesClientName.
    ''' </summary>
    Public Class NativeMethods
        Public Enum WTS_INFO_CLASS
            WTSClientName = 10
        End Enum

        ''' <summary>
        ''' -1 selects the calling session and a zero handle the local server, as the WTS API
        ''' defines.
        ''' </summary>
        Public Const WTS_CURRENT_SESSION As Int32 = -1

        Public Shared WTS_CURRENT_SERVER_HANDLE As IntPtr = IntPtr.Zero

        Public Declare Unicode Function WTSQuerySessionInformation Lib "Wtsapi32.dll" (
            ByVal hServer As IntPtr, ByVal sessionId As Int32,
            ByVal wtsInfoClass As WTS_INFO_CLASS,
            ByRef ppBuffer As IntPtr, ByRef pBytesReturned As Int32
        ) As Boolean

        ''' <summary>
        ''' Frees the buffer WTSQuerySessionInformation allocated.
        ''' </summary>
        <DllImport("wtsapi32.dll", ExactSpelling:=True)>
        Public Shared Sub WTSFreeMemory(memory As IntPtr)
        End Sub

    End Class

    ''' <summary>
    ''' Name of the remote desktop client for this session, or the local computer name, so
    ''' wzd_NazwaKomputera defaults follow the user's client machine.
    ''' </summary>
    Private Function GetTerminalServicesClientName() As String
        Dim buffer As IntPtr = IntPtr.Zero
        Dim returned As Int32 = 0
        Dim tscn As String = ""
        If NativeMethods.WTSQuerySessionInformation(NativeMethods.WTS_CURRENT_SERVER_HANDLE, NativeMethods.WTS_CURRENT_SESSION, NativeMethods.WTS_INFO_CLASS.WTSClientName, buffer, returned) Then
            ' Byte count is halved to get UTF-16 characters; the native buffer is freed after
            ' copying.
            tscn = System.Runtime.InteropServices.Marshal.PtrToStringUni(buffer, CInt(returned / 2))
            NativeMethods.WTSFreeMemory(buffer)

        End If

        ' An empty result or a lone NUL character means no client name, so the local computer name
        ' is used.
        If String.IsNullOrEmpty(tscn) OrElse tscn = ControlChars.NullChar OrElse tscn = Nothing Then
            tscn = My.Computer.Name

        End If

        Return tscn

    End Function

    ''' <summary>
    ''' Copies the selected template's wzw_IloscKopii into the copy count; NULL or negative keeps
    ''' the current value, and with no Exit For a later matching row would overwrite.
    ''' </summary>
    Private Sub PoZmianieWzorcaWydruku()
        Dim WzorzecId As Int32 = cmbM_WzorzecWydruku.WybraneId
        For Each Wiersz As DataRow In DTWzorce.Rows
            If Wiersz("wzw_id") = WzorzecId _
            AndAlso Not IsDBNull(Wiersz("wzw_IloscKopii")) AndAlso Wiersz("wzw_IloscKopii") > -1 Then
                num_IloscKopii.Value = Wiersz("wzw_IloscKopii")
            End If
        Next
    End Sub

    Private Sub ch_Fiskalizuj_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Fiskalizuj.CheckedChanged
        ' On check, the device link shows and a lone device is preselected; otherwise nothing is
        ' selected, so bt_realizuj_Click makes the user pick an id of at least 1. Unchecking
        ' clears the selection.
        lk_Fiskalizuj.Visible = ch_Fiskalizuj.Checked
        If ch_Fiskalizuj.Checked Then
            If DFiskalne.Rows.Count = 1 AndAlso Not IsDBNull(DFiskalne.Rows(0)("uko_Id")) Then
                cmbM_Fiskalne.WybierzOpcjeID(DFiskalne.Rows(0)("uko_Id"))
            Else
                cmbM_Fiskalne.WybierzBrak()
            End If
        Else
            cmbM_Fiskalne.WybierzBrak()
        End If
    End Sub
End Class
