' Turns the documents ticked in DGVdane into one new Subiekt document of the kind chosen in
' cmbM_rodzaj. It can also issue an MM transfer first, and afterwards a difference order for
' whatever is still undelivered. The handler first scans the ticked rows. It collects their ids,
' numbers and remarks, and keeps one baseline per attribute (payer, receiver, currency, price
' type, VAT operation, payment form); a change in any baseline raises a warning flag. After
' confirmation it reads the merged positions with SQL and passes them to ZrealizujDokumentLaczac,
' switching the Subiekt warehouse with OSF.UstawMagazyn and restoring actMag at the end. Finally
' it may mark, link and flag the source orders and reload the grid through ReloadZamowienia.
Imports System.Runtime.InteropServices
Imports ZamowieniaGT.JR.Utils.GUI.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step runs on the UI thread. The only wait is the DoEvents loop that pumps messages
    ''' while a document window is shown. Each early Exit Sub after the first prompt leaves the
    ''' target document unsaved.
    ''' </summary>
    Private Sub bt_ZrealizujGrupujac_Click(sender As Object, e As EventArgs) Handles bt_ZrealizujGrupujac.Click
        Dim NumerID As Integer
        Dim dZamZrodloData As Date
        Dim i, actMag, ZamMag, MagId, MMWstepnyId, iIdtmp As Integer
        Dim sDok2Zam As String = ""
        Dim sZapZam As String = "Wybrano dokumenty: " & NewLine(1)
        Dim sZapytanie As String
        Dim sUwagi1 As String = ""
        Dim sOpisDok As String = ""
        Dim sWaluta As String = ""
        Dim CzesciOpisu() As String
        Dim KolumnaPozDocelowa As String = ""
        Dim KolumnaPozZrodla As String = ""
        Dim sNrDok2Zam As String = ""
        Dim UwagiDok As String = ""
        Dim sTemp As String
        Dim bAutoZaznaczono As Boolean = False
        Dim bSaZrealizowane As Boolean = False
        Dim bRozniKontrahenci As Boolean = False
        Dim bRozniOdbiorcy As Boolean = False
        Dim bRozneWaluty As Boolean = False
        Dim bRozneFormyPlatnosci As Boolean = False
        Dim bRozneCenyTyp As Boolean = False
        Dim bRoznePodTypy As Boolean = False
        Dim bRodzajOperacjiVat As Boolean = False
        Dim bZaznaczono As Boolean = False
        Dim bOdczytOk As Boolean
        Dim bJestRoznica As Boolean = False
        Dim bSymul As Boolean = False
        ' These integer baselines start at -1, meaning "no row seen yet". The checks below raise a
        ' difference flag only when a baseline already holds a value and a later row differs from
        ' it. The baselines end up holding the value from the last ticked row that supplied one.
        Dim iPlatnikId, iOdbiorcaId, RodzajOperacjiVat, CenyTypOLD, CenyTyp, iTypTmp, iFormaZaplOLD, iFormaZapl, iPlatTerminDni, iKredytId, iKartaId As Integer
        Dim dtPozTow As New DataTable
        Dim dtPozRoznicowe As New DataTable
        Dim dtFlaga As New DataTable
        Dim dtRozszerzenia As New DataTable
        Dim dtZamowienia As New DataTable
        Dim oRow As DataRow
        Dim sNumer, NrPelnyTmp As String
        Dim oDokZam As InsERT.SuDokument
        ' SubiektTypDok is set by the target-kind Select below. SubiektFlgIdGrupy is the flag
        ' group passed to the fl__Flagi lookups. Both keep -1 when no mapping applies.
        Dim SubiektTypDok As Short = -1
        Dim iPodTyp As Short = -1
        Dim SubiektFlgIdGrupy As Short = -1
        Dim bFlagaExist As Boolean
        ' ListaId keeps the ticked dok_id values in grid order. It drives the status changes and
        ' flagging of the source documents after the target is saved.
        Dim ListaId As New List(Of Integer)
        Dim bZrodloZamowienia As Boolean = False
        ' sNrFlag gathers the text written as the flag comment on the source documents: the MM,
        ' then the target, then any difference order. It is only appended to.
        Dim sNrFlag As String = ""
        ' iZamZrodloId and iZamZrodloNr stay -1 unless the VBool8 branch reads the newest source
        ' order. A value above 0 is what allows the difference order to reuse that number.
        Dim iZamZrodloId As Integer = -1
        Dim iZamZrodloNr As Integer = -1
        Dim dDataWyst, DataPowRel As Date
        Dim sNrRozszerzenie As String = ""
        Dim iTypDocelowy As Integer
        Dim bJestPodTyp2 As Boolean
        Dim bZrodloZK As Boolean = False
        Dim oWiersz As DataGridViewRow

        ' Source kinds 1 and 2 count as orders and enable the realized-status and difference-order
        ' logic. Kind 1 alone also enables the payment-form comparison.
        If cmbM_rodzaj_src.WybraneId = 1 Or cmbM_rodzaj_src.WybraneId = 2 Then
            bZrodloZamowienia = True
        End If
        If cmbM_rodzaj_src.WybraneId = 1 Then
            bZrodloZK = True
        End If

        ' WatekTrwa is set True while wyswietl_dok runs on its own thread further down. Pressing
        ' the button during that time shows only a tooltip.
        If WatekTrwa Then
            TipShowUni(bt_ZrealizujGrupujac, ToolTip1, "Zamknij otwarty dokument", True, 1.5D)
            Exit Sub
        End If

        ' The check runs only for order sources when VBool8 is set. The np_Typ codes 15 and 16
        ' match the SubiektTypDok values this handler gives to ZD and ZK. Any row with np_NrRoz=0
        ' for those types stops the process before anything is created, because the difference
        ' order later depends on number extensions.
        If konf.VBool8 And (cmbM_rodzaj_src.WybraneId = 1 Or cmbM_rodzaj_src.WybraneId = 2) Then
            If Not (sql_Select(Myconn.SqlConn, True, dtPozTow, "SELECT np_Typ FROM dbo.nr_Parametr WHERE np_NrRoz=0 AND np_Typ IN (15,16)", "Błąd sprawdzania rozszerzeń numerów dla ZK/ZD", Nothing, 1500, Nothing)) Then Exit Sub
            If dtPozTow.Rows.Count > 0 Then
                blad("Włączono w konfiguracji programu tworzenie zamówień różnicowych z tym samym numerem, nie włączono natomiast w konfiguracji Subiekta rozszerzeń numerów dla ZK/ZD. Anulowano przekształcanie zamówienia.", Nothing, Nothing, Nothing)
                Exit Sub
            End If
        End If

        ' All baselines are reset before the scan, so each click starts from "nothing seen".
        iPlatnikId = -1
        iOdbiorcaId = -1
        CenyTypOLD = -1
        MMWstepnyId = -1
        RodzajOperacjiVat = -1
        iKredytId = -1
        iKartaId = -1
        iPlatTerminDni = -1
        iFormaZaplOLD = -1
        iPodTyp = -1
        bRoznePodTypy = False
        bJestPodTyp2 = False

        'Sprawdzenie. czy zaznaczono zam-ia
        For i = 0 To DGVdane.Rows.Count - 1
            ' This pass only finds out whether any row is ticked; the real collection happens in
            ' the next loop.
            If Not IsDBNull(DGVdane.Rows(i).Cells("wybrany").Value) AndAlso CBool(DGVdane.Rows(i).Cells("wybrany").Value) Then
                bZaznaczono = True
                Exit For
            End If
        Next i

        ' With nothing ticked but exactly one row selected, that row is ticked. bAutoZaznaczono then
        ' forces the grid reload at the end even if no document is saved.
        If Not bZaznaczono AndAlso DGVdane.SelectedRows.Count = 1 Then
            DGVdane.SelectedRows(0).Cells("wybrany").Value = True
            bAutoZaznaczono = True
        End If
        bZaznaczono = False

        ' This loop is the single pass over ticked rows. It builds sDok2Zam, which is the
        ' comma-separated id list used in every IN clause later (for example "101, 102"), and it
        ' fills all difference flags.
        For i = 0 To DGVdane.Rows.Count - 1
            If Not IsDBNull(DGVdane.Rows(i).Cells("wybrany").Value) AndAlso CBool(DGVdane.Rows(i).Cells("wybrany").Value) Then
                oWiersz = DGVdane.Rows(i)
                If Not String.IsNullOrEmpty(sDok2Zam) Then sDok2Zam &= ", "
                If bZrodloZamowienia Then
                    ' A statusreal other than 0 or 5 only adds a warning to the second prompt. It
                    ' does not stop realization.
                    If oWiersz.Cells("statusreal").Value <> 0 And oWiersz.Cells("statusreal").Value <> 5 Then
                        bSaZrealizowane = True
                    End If

                    ' bRoznePodTypy becomes True when ticked rows differ in dok_PodTyp. A ZKzal
                    ' difference order is only made when all rows share PodTyp 1.
                    If iPodTyp <> oWiersz.Cells("dok_PodTyp").Value Then
                        If iPodTyp <> -1 Then bRoznePodTypy = True
                        iPodTyp = oWiersz.Cells("dok_PodTyp").Value
                    End If
                End If

                If bZrodloZK Then
                    ' Two baselines are kept here. iPlatTerminDni holds the payment term in days.
                    ' iFormaZaplOLD holds the payment form code. Any difference
                    ' sets bRozneFormyPlatnosci, which withholds the payment data from the target
                    ' document.
                    If Not IsDBNull(oWiersz.Cells("dok_PlatTerminDni").Value) AndAlso oWiersz.Cells("dok_PlatTerminDni").Value <> iPlatTerminDni Then
                        If iPlatTerminDni <> -1 Then bRozneFormyPlatnosci = True
                        iPlatTerminDni = oWiersz.Cells("dok_PlatTerminDni").Value
                    End If
                    iFormaZapl = 0
                    ' The payment form comes from the first positive amount in this order: cash,
                    ' to-pay, card, credit, transfer. Example: a row with dok_KwGotowka 0 and
                    ' dok_KwKarta 50 gets form 2 and stores its dok_KartaId. A row with no
                    ' positive amount gets form 0. iKartaId and iKredytId keep the last value
                    ' seen.
                    If Not IsDBNull(oWiersz.Cells("dok_KwGotowka").Value) AndAlso oWiersz.Cells("dok_KwGotowka").Value > 0 Then
                        iFormaZapl = 0
                    ElseIf Not IsDBNull(oWiersz.Cells("dok_KwDoZaplaty").Value) AndAlso oWiersz.Cells("dok_KwDoZaplaty").Value > 0 Then
                        iFormaZapl = 1
                    ElseIf Not IsDBNull(oWiersz.Cells("dok_KwKarta").Value) AndAlso oWiersz.Cells("dok_KwKarta").Value > 0 Then
                        iFormaZapl = 2
                        If Not IsDBNull(oWiersz.Cells("dok_KartaId").Value) Then iKartaId = oWiersz.Cells("dok_KartaId").Value
                    ElseIf Not IsDBNull(oWiersz.Cells("dok_KwKredyt").Value) AndAlso oWiersz.Cells("dok_KwKredyt").Value > 0 Then
                        iFormaZapl = 3
                        If Not IsDBNull(oWiersz.Cells("dok_KredytId").Value) Then iKredytId = oWiersz.Cells("dok_KredytId").Value
                    ElseIf Not IsDBNull(oWiersz.Cells("dok_KwPrzelew").Value) AndAlso oWiersz.Cells("dok_KwPrzelew").Value > 0 Then
                        iFormaZapl = 4
                    End If
                    If iFormaZapl <> iFormaZaplOLD Then
                        If iFormaZaplOLD <> -1 Then bRozneFormyPlatnosci = True
                        iFormaZaplOLD = iFormaZapl
                    End If
                End If

                ' One ticked row with PodTyp 2 is enough to switch the position query below to the
                ' branch that merges linked lines.
                If oWiersz.Cells("dok_PodTyp").Value = 2 Then bJestPodTyp2 = True

                If Not IsDBNull(oWiersz.Cells("dok_PlatnikId").Value) AndAlso iPlatnikId <> oWiersz.Cells("dok_PlatnikId").Value Then
                    If iPlatnikId <> -1 Then bRozniKontrahenci = True
                    iPlatnikId = oWiersz.Cells("dok_PlatnikId").Value
                End If

                ' Rows of dok_Typ 9, 12 or 13 are skipped for the receiver and VAT-operation
                ' baselines. They cannot set bRozniOdbiorcy or bRodzajOperacjiVat.
                If oWiersz.Cells("dok_Typ").Value <> 9 AndAlso oWiersz.Cells("dok_Typ").Value <> 12 AndAlso oWiersz.Cells("dok_Typ").Value <> 13 Then
                    If Not IsDBNull(oWiersz.Cells("dok_OdbiorcaId").Value) AndAlso iOdbiorcaId <> oWiersz.Cells("dok_OdbiorcaId").Value Then
                        If iOdbiorcaId <> -1 Then bRozniOdbiorcy = True
                        iOdbiorcaId = oWiersz.Cells("dok_OdbiorcaId").Value
                    End If
                End If

                If oWiersz.Cells("dok_Typ").Value <> 9 AndAlso oWiersz.Cells("dok_Typ").Value <> 12 AndAlso oWiersz.Cells("dok_Typ").Value <> 13 Then
                    If Not IsDBNull(oWiersz.Cells("dok_RodzajOperacjiVat").Value) AndAlso RodzajOperacjiVat <> oWiersz.Cells("dok_RodzajOperacjiVat").Value Then
                        If RodzajOperacjiVat <> -1 Then bRodzajOperacjiVat = True
                        RodzajOperacjiVat = oWiersz.Cells("dok_RodzajOperacjiVat").Value
                    End If
                End If

                ' sWaluta starts empty, so the first row sets it without raising bRozneWaluty.
                If sWaluta <> oWiersz.Cells("dok_waluta").Value Then
                    If Not String.IsNullOrEmpty(sWaluta) Then bRozneWaluty = True
                    sWaluta = oWiersz.Cells("dok_waluta").Value
                End If

                ' Any dok_CenyTyp of 1 or more is folded to 1, so only 0 versus non-zero counts.
                ' Example: rows with 0 and 2 give 0 and 1, which sets bRozneCenyTyp.
                CenyTyp = oWiersz.Cells("dok_CenyTyp").Value
                If CenyTyp >= 1 Then CenyTyp = 1

                If CenyTypOLD <> CenyTyp Then
                    If CenyTypOLD <> -1 Then
                        bRozneCenyTyp = True
                    End If
                    CenyTypOLD = CenyTyp
                End If

                ListaId.Add(CInt(oWiersz.Cells("dok_id").Value))
                sDok2Zam &= oWiersz.Cells("dok_id").Value.ToString

                If Not String.IsNullOrEmpty(sNrDok2Zam) Then sNrDok2Zam &= ", "
                If Not String.IsNullOrEmpty(UwagiDok) Then UwagiDok &= ", "

                sTemp = ""

                ' A non-empty dok_NrPelnyOryg takes precedence over dok_NrPelny. The chosen number
                ' goes both into sNrDok2Zam and, depending on VInt6, into UwagiDok.
                If IsDBNull(oWiersz.Cells("dok_NrPelny").Value) Then
                    sTemp = oWiersz.Cells("dok_NrPelny").Value.ToString.Trim
                ElseIf String.IsNullOrEmpty(oWiersz.Cells("dok_NrPelnyOryg").Value.ToString.Trim) Then
                    sTemp = oWiersz.Cells("dok_NrPelny").Value.ToString.Trim
                Else
                    sTemp = oWiersz.Cells("dok_NrPelnyOryg").Value.ToString.Trim
                End If

                sNrDok2Zam &= sTemp

                ' VInt6 decides what each document contributes to UwagiDok. Value 1 adds the
                ' number, 2 or 3 add the number plus " z " and the issue date, and 4 or 5 add the
                ' date only. Any other value leaves UwagiDok empty, because the separator is added
                ' only to a non-empty string.
                Select Case konf.VInt6
                    Case 1
                        UwagiDok &= sTemp
                    Case 2, 3
                        UwagiDok &= sTemp & " z " & dt2str(oWiersz.Cells("dok_DataWyst").Value, Daty2StrEnum.Dt2StrPolska)
                    Case 4, 5
                        UwagiDok &= dt2str(oWiersz.Cells("dok_DataWyst").Value, Daty2StrEnum.Dt2StrPolska)
                End Select

                ' sZapZam lists every ticked document with its number, date and adrh_nazwa for the
                ' first confirmation dialog.
                sZapZam &= oWiersz.Cells("dok_NrPelny").Value.ToString & " " &
                           dt2str(oWiersz.Cells("dok_DataWyst").Value, Daty2StrEnum.Dt2StrPolska) & " " & oWiersz.Cells("adrh_nazwa").Value.ToString & vbCrLf

                ' Remarks that are empty or made only of spaces are left out. The rest are joined
                ' with ", " into sUwagi1.
                If Not IsDBNull(oWiersz.Cells("dok_uwagi").Value) AndAlso Not String.IsNullOrEmpty(oWiersz.Cells("dok_uwagi").Value.ToString.Trim) Then
                    If Not String.IsNullOrEmpty(sUwagi1) Then sUwagi1 &= ", "
                    sUwagi1 &= oWiersz.Cells("dok_uwagi").Value.ToString.Trim
                End If

            End If
        Next i

        ' An empty id list means nothing was ticked, even after the auto-tick attempt, so the
        ' handler stops before any prompt.
        If String.IsNullOrEmpty(sDok2Zam) Then
            TipShowUni(bt_ZrealizujGrupujac, ToolTip1, "Nie zaznaczono dokumentów", True, 1.5D)
            Exit Sub
        End If
        If bRozneWaluty Then sWaluta = "PLN"

        ' Target kinds 5, 7, 8, 10 and 12 map, after the minus-one below, to WZ, RW, MM, PZ and
        ' PW. These are the kinds created with SubiektTypDok -1, and they always run in PLN.
        Select Case cmbM_rodzaj.WybraneId
            Case 5, 7, 8, 10, 12
                sWaluta = "PLN"
        End Select

        sZapZam &= NewLine(1) & "Realizacja dokumentów nastąpi w walucie: " & sWaluta & "<cr><c><b>Czy zrealizować/przekształcić powyższe dokumenty ?</b>"

        ' The first question defaults to No. Answering No ends the handler with nothing created.
        If FlexibleMessageBox.Show(sZapZam, "Pytanie ?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub
        ' sZapZam is reused to collect warnings. If it stays empty, the second question is
        ' skipped.
        sZapZam = ""
        If bSaZrealizowane And bZrodloZamowienia Then sZapZam &= "Wśród zaznaczonych zamówień są zamówienia zrealizowane.<cr><cr>"

        If bRozniKontrahenci Then sZapZam &= "Wśród zaznaczonych dokumentów są wybrani różni kontrahenci.<cr><cr>"

        If bRozniOdbiorcy Then sZapZam &= "Wśród zaznaczonych dokumentów są wybrani różni odbiorcy.<cr><cr>"

        If bRozneWaluty Then sZapZam &= "Wśród zaznaczonych dokumentów są dokumenty w różnych walutach.<cr><c><b>Realizacja odbędzie się w przeliczeniu przez PLN.</b><cr><cr>"

        If bRodzajOperacjiVat Then sZapZam &= "Wśród zaznaczonych dokumentów są dokumenty z różnymi transakcjami VAT.<cr><c><b>Realizacja odbędzie się w.g. transakcji domyślnej dla danego typu dokumentu.</b><cr><cr>"

        ' The price basis shown is the one from the last ticked row. Example: rows net then gross
        ' leave CenyTypOLD 0, so the message says "brutto" and the target is later set to gross
        ' prices.
        If bRozneCenyTyp Then sZapZam &= "Wśród zaznaczonych dokumentów są dokumenty liczone w.g. cen netto i w.g. cen brutto.<cr><c>Realizacja odbędzie się w przeliczeniu w.g. cen: " & IIf(CenyTypOLD = 0, "brutto", "netto") & NewLine(1) & NewLine(1)
        If bZrodloZK Then
            If bRozneFormyPlatnosci Then
                sZapZam &= "Wśród zaznaczonych dokumentów są dokumenty ZK z różnymi formami płatnośc.<cr><c><b>Realizacja odbędzie się w.g. domyślnej formy płatności dla danego kontrahenta.</b><cr><cr>"
            End If
        End If
        ' The block runs either when there were no warnings or when the warning dialog is answered
        ' with anything other than No.
        If String.IsNullOrEmpty(sZapZam) OrElse FlexibleMessageBox.Show(sZapZam & "<cr><c><b>Czy chcesz zrealizować dokumenty ?</b>", "Pytanie ?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.No Then


            ' The source kind decides which position column links lines to the ticked documents.
            ' Trade sources use ob_DokHanId and warehouse sources use ob_DokMagId.
            Select Case cmbM_rodzaj_src.WybraneId
                Case 1, 2, 3, 4, 5, 6, 11, 15, 16
                    KolumnaPozZrodla = "ob_DokHanId"
                Case 7, 8, 9, 10, 12, 13, 14
                    KolumnaPozZrodla = "ob_DokMagId"
            End Select


            'POBIERAMY DANE
            sZapytanie = "SELECT ob_TowId, Sum (ob_IloscJM) as ob_ilosc, ob_Jm, CASE WHEN dok_CenyTyp=1 THEN ob_CenaWaluta ELSE ROUND (ob_CenaWaluta/((100+ob_VatProc)/100),2) END as ob_Cena, " & vbCrLf &
            "CASE WHEN dok_CenyTyp=1 THEN ROUND (ob_CenaWaluta*((100+ob_VatProc)/100),2) ELSE ob_CenaWaluta END as ob_CenaB, ob_Rabat, ob_VatId, ob_VatProc, ob_Opis, ob_TowRodzaj, dok_CenyTyp, "


            ' VInt5 fills dok_podstData (the issue date for values 3 to 6) and dok_podst, the
            ' source-number text. Values 0, 5 and 6 give an empty number. Values 1 and 3 give
            ' "original (number)", falling back to the plain number when there is no original.
            Select Case konf.VInt5
                Case 0
                    sZapytanie &= "NULL as dok_podstData, ''"
                Case 1
                    sZapytanie &= "NULL as dok_podstData, CASE WHEN LEN (dok_NrPelnyOryg)>0 THEN dok_NrPelnyOryg+' ('+dok_NrPelny+')' ELSE dok_NrPelny END"
                Case 2
                    sZapytanie &= "NULL as dok_podstData, dok_NrPelnyOryg"
                Case 3
                    sZapytanie &= "dok_DataWyst as dok_podstData, CASE WHEN LEN (dok_NrPelnyOryg)>0 THEN dok_NrPelnyOryg+' ('+dok_NrPelny+')' ELSE dok_NrPelny END"
                Case 4
                    sZapytanie &= "dok_DataWyst as dok_podstData, dok_NrPelnyOryg"
                Case 5
                    sZapytanie &= "dok_DataWyst as dok_podstData, ''"
                Case 6
                    sZapytanie &= "dok_DataWyst as dok_podstData, ''"
            End Select
            sZapytanie &= " as dok_podst " & vbCrLf &
                            "FROM ("

            ' Lines are grouped by ob_DoId, so a line and the lines pointing at it collapse into
            ' one row. ob_Znak*ob_Ilosc is summed to the net quantity, and documents of dok_typ 5,
            ' 6 and 14 are excluded. For non-PLN documents the price is converted using
            ' dok_WalutaKurs. Example: gross 410.00 at rate 4.10 gives 100.00.
            If bJestPodTyp2 Then
                sZapytanie &= "SELECT *, CASE WHEN D.dok_Waluta='PLN' THEN w.cenaWaluta ELSE CASE WHEN D.dok_CenyTyp=0 THEN ROUND (W.cenaBrutto/D.dok_WalutaKurs,2) ELSE ROUND (W.cenaNetto/D.dok_WalutaKurs,2) END END As ob_CenaWaluta " & Environment.NewLine &
                              "FROM (SELECT K.ob_Id as ob_Id, P.ob_TowId, P.ob_TowRodzaj, P.ob_Rabat, K.ob_Ilosc AS ob_IloscJM, P.ob_Jm, P.ob_VatProc, P.ob_VatId, " & Environment.NewLine &
                              "      K.cenaMag As ob_CenaMag, K.cenaWaluta As CenaWaluta, IsNull(Z.ob_DokHanId,P.ob_DokHanId) As ob_DokHanId, IsNull(Z.ob_DokMagId,P.ob_DokMagId) As ob_DokMagId, P.ob_Znak, P.ob_Opis, K.CenaNetto, K.CenaBrutto " & Environment.NewLine &
                              "      FROM (SELECT max(ob_Id) as ob_Id, sum(ob_CenaNetto) as cenaNetto,sum(ob_Znak * ob_Ilosc) as ob_Ilosc, " & Environment.NewLine &
                              "             sum(ob_CenaBrutto) as cenaBrutto, sum(ob_CenaMag) as CenaMag, sum(ob_CenaWaluta) as CenaWaluta, sum(ob_WartMag) as ob_WartMag " & Environment.NewLine &
                              "            FROM dok_Pozycja INNER JOIN dbo.dok__dokument ON dok_id=ISNULL (ob_DokHanId,ob_DokMagId) WHERE dok_typ NOT IN (5,6,14) " & Environment.NewLine &
                              "            GROUP BY case when ob_DoId is NULL then ob_Id else ob_DoId END) as K JOIN dok_Pozycja as P on P.ob_Id = K.ob_Id LEFT JOIN dok_Pozycja as Z on Z.ob_Id = P.ob_DoId) as W " & Environment.NewLine &
                              "LEFT JOIN dbo.dok__dokument D ON W." & KolumnaPozZrodla & "=D.dok_Id WHERE " & KolumnaPozZrodla & " IN (" & sDok2Zam & ")) as poz " & Environment.NewLine
            Else
                sZapytanie &= "SELECT ob_Id, ob_TowId, ob_TowRodzaj, ob_Rabat, ob_Ilosc AS ob_IloscJM, ob_Jm, ob_VatProc, ob_VatId, ob_CenaWaluta, ob_DokHanId, ob_DokMagId, ob_Opis FROM dbo.dok_Pozycja) as poz" & Environment.NewLine &
                              "LEFT JOIN dbo.dok__dokument D ON " & KolumnaPozZrodla & "=D.dok_Id WHERE " & KolumnaPozZrodla & " IN (" & sDok2Zam & ") "
            End If
            ' VInt4 sets how lines merge. Value 0 merges equal items at equal price and discount.
            ' Value 1 keeps each line, because the quantity Sum is removed and no GROUP BY is
            ' added. Value 2 merges by item alone; ob_Cena then becomes the summed discounted
            ' value and the discount becomes an average. The extra VInt5 columns keep lines from
            ' different documents apart whenever source numbers or dates are shown.
            Select Case konf.VInt4
                Case 0
                    sZapytanie &= "GROUP BY ob_TowId, ob_Jm, ob_Opis, ob_CenaWaluta, ob_Rabat, ob_VatId, ob_TowRodzaj, dok_CenyTyp, ob_VatProc" & IIf(konf.VInt5 > 0, ", dok_NrPelnyOryg, dok_NrPelny", "") & If(konf.VInt5 > 2, ",dok_DataWyst", "")
                Case 1
                    sZapytanie = sZapytanie.Replace("Sum (ob_IloscJM) as ", "ob_IloscJM as ")
                Case 2
                    sZapytanie &= "GROUP BY ob_TowId, ob_Jm, ob_Opis, ob_VatId, ob_TowRodzaj, dok_CenyTyp, ob_VatProc" & IIf(konf.VInt5 > 0, ", dok_NrPelnyOryg, dok_NrPelny", "") & If(konf.VInt5 > 2, ",dok_DataWyst", "")
                    ' Under VInt4 = 2 a zero quantity counts as 1 in the sums. Example: 2 pcs at
                    ' 10.00 with 10% discount plus 1 pc at 10.00 with no discount gives 18.00 +
                    ' 10.00 = 28.00, with ob_Rabat averaged to 5.
                    sZapytanie = sZapytanie.Replace("CASE WHEN dok_CenyTyp=1 THEN ob_CenaWaluta ELSE ROUND (ob_CenaWaluta/((100+ob_VatProc)/100),2) END as ob_Cena", "CASE WHEN dok_CenyTyp=1 THEN SUM (CASE WHEN ob_iloscJM=0 THEN 1 ELSE ob_iloscJM END*Round(ob_cenaWaluta * (100 - ob_Rabat) / 100,2)) ELSE SUM (ROUND (CASE WHEN ob_iloscJM=0 THEN 1 ELSE ob_iloscJM END*Round(ob_cenaWaluta * (100 - ob_Rabat) / 100,2)/((100+ob_VatProc)/100),2)) END as ob_Cena")
                    sZapytanie = sZapytanie.Replace("CASE WHEN dok_CenyTyp=1 THEN ROUND (ob_CenaWaluta*((100+ob_VatProc)/100),2) ELSE ob_CenaWaluta END as ob_CenaB", "CASE WHEN dok_CenyTyp=1 THEN SUM (ROUND (CASE WHEN ob_iloscJM=0 THEN 1 ELSE ob_iloscJM END*Round(ob_cenaWaluta * (100 - ob_Rabat) / 100,2)*((100+ob_VatProc)/100),2)) ELSE SUM (CASE WHEN ob_iloscJM=0 THEN 1 ELSE ob_iloscJM END*Round(ob_cenaWaluta * (100 - ob_Rabat) / 100,2)) END as ob_CenaB")
                    sZapytanie = sZapytanie.Replace("ob_Rabat, ob_VatId,", "AVG (ob_Rabat) as ob_Rabat, ob_VatId,")
            End Select

            If Not (sql_Select(Myconn.SqlConn, True, dtPozTow, sZapytanie, "Błąd wczytania danych towarów i ilości na dokumentach", Nothing, 1500, Nothing)) Then Exit Sub

            'GENERUJEMY MM WSTĘPNY

            actMag = OSF.MagazynId()

            ' The MM source is the single source warehouse when exactly one is selected. Otherwise
            ' it is the warehouse that was active when the click started.
            ZamMag = If(Not MagSrcDowolny() AndAlso MagSrcWybraneId().Length = 1, MagSrcWybraneId()(0), actMag)

            MagId = cmbM_MagDst.WybraneId

            ' An MM is made only when the source and destination warehouses differ and ch_genMM is
            ' both enabled and checked.
            If Not (ZamMag = MagId) And (ch_genMM.Enabled And ch_genMM.Checked) Then

                If actMag <> ZamMag Then
                    If Not OSF.UstawMagazyn(ZamMag) Then
                        blad("Błąd zmiany magazynu dla MM", Nothing, Nothing, Nothing)
                        Exit Sub
                    End If
                End If

                Try
                    ' The MM is always net-based in PLN at rate 1, whatever sWaluta the main
                    ' document will use.
                    oDok = OSF.DokManager().DodajMM()
                    oDok.LiczonyOdCenNetto = True

                    oDok.WalutaSymbol = "PLN"
                    oDok.WalutaKurs = 1.0
                    oDok.WalutaLiczbaJednostek = 1

                    oDok.MagazynOdbiorczyId = MagId

                    ' A failed or cancelled MM is closed and the warehouse restored before leaving.
                    If Not ZrealizujDokumentLaczac(oDok, dtPozTow, sNrDok2Zam, UwagiDok, True, -1, sWaluta, sUwagi1, sOpisDok, -1, -1, -1, -1, False) Then oDok.Zamknij() : OSF.UstawMagazyn(actMag) : Exit Sub

                    ' The MM counts as issued only with an identifier, a positive number and a
                    ' non-empty full number. Otherwise it is closed, the warehouse is restored and
                    ' the handler stops.
                    If Not IsDBNull(oDok.Identyfikator) AndAlso Not IsDBNull(oDok.Numer) AndAlso Not IsDBNull(oDok.NumerPelny) AndAlso oDok.Numer > 0 AndAlso Not String.IsNullOrEmpty(oDok.NumerPelny.ToString) Then
                        MMWstepnyId = oDok.Identyfikator
                        sNrFlag = "Dokument MM wstępny, powiązany: " + oDok.NumerPelny + " z " + dt2str(oDok.DataWystawienia, Daty2StrEnum.Dt2StrPolska)
                        oDok.Zamknij()
                    Else
                        oDok.Zamknij()
                        OSF.UstawMagazyn(actMag)
                        Exit Sub
                    End If
                Catch ex As Exception
                    blad("Błąd realizacjiu wstępnego dokumentu MM", ex, Nothing, Nothing)
                    OSF.UstawMagazyn(actMag)
                    Exit Sub
                End Try
            End If

            ' The target document is created in MagId, also after the MM switched to the source
            ' warehouse. The warehouse is restored to actMag at the end.
            If OSF.MagazynId() <> MagId Then
                If Not OSF.UstawMagazyn(MagId) Then
                    blad("Błąd zmiany magazynu dla dokumentu docelowego", Nothing, Nothing, Nothing)
                    Exit Sub
                End If
            End If

            Try

                ' SubiektTypDok -1 marks warehouse-only documents, which skip the currency setup.
                ' KolumnaPozDocelowa is the position column used later to read back this document's lines.
                Select Case cmbM_rodzaj.WybraneId - 1
                    Case 0
                        oDok = OSF.DokManager().DodajFS()
                        SubiektTypDok = 2
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 1
                        oDok = OSF.DokManager().DodajRS()
                        SubiektTypDok = 4
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 2
                        oDok = OSF.DokManager().DodajPA()
                        SubiektTypDok = 21
                        KolumnaPozDocelowa = "ob_DokHanId"
                        ' For a receipt, payment forms 1 and 3 (taken from dok_KwDoZaplaty and
                        ' dok_KwKredyt) are replaced by form 0.
                        If iFormaZaplOLD = 1 Or iFormaZaplOLD = 3 Then iFormaZaplOLD = 0
                    Case 3
                        oDok = OSF.DokManager().DodajPAi()
                        SubiektTypDok = 21
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 4
                        oDok = OSF.DokManager().DodajWZ()
                        SubiektTypDok = -1
                        KolumnaPozDocelowa = "ob_DokMagId"
                    Case 5
                        oDok = OSF.DokManager().DodajWZv()
                        SubiektTypDok = 11
                        KolumnaPozDocelowa = "ob_DokMagId"
                    Case 6
                        oDok = OSF.DokManager().DodajRW()
                        SubiektTypDok = -1
                        KolumnaPozDocelowa = "ob_DokMagId"
                    Case 7
                        oDok = OSF.DokManager().DodajMM()
                        SubiektTypDok = -1
                        KolumnaPozDocelowa = "ob_DokMagId"
                    Case 8
                        oDok = OSF.DokManager().DodajFZ()
                        SubiektTypDok = 1
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 9
                        oDok = OSF.DokManager().DodajPZ()
                        SubiektTypDok = -1
                        KolumnaPozDocelowa = "ob_DokMagId"
                    Case 10
                        oDok = OSF.DokManager().DodajPZv()
                        SubiektTypDok = 10
                        KolumnaPozDocelowa = "ob_DokMagId"
                    Case 11
                        oDok = OSF.DokManager().DodajPW()
                        SubiektTypDok = -1
                        KolumnaPozDocelowa = "ob_DokMagId"
                    Case 12
                        oDok = OSF.DokManager().DodajZD()
                        SubiektTypDok = 15
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 13
                        oDok = OSF.DokManager().DodajZK()
                        SubiektTypDok = 16
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 14
                        oDok = OSF.DokManager().DodajZKzal()
                        SubiektTypDok = 16
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 15
                        oDok = OSF.DokManager().DodajFM()
                        SubiektTypDok = 62
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 16
                        oDok = OSF.DokManager().DodajFSd()
                        SubiektTypDok = 2
                        KolumnaPozDocelowa = "ob_DokHanId"
                        ' For an FSd made from receipts, the related number is "PA " plus the
                        ' numbers with "PA" and spaces removed. Example: "PA 12, PA 13" becomes
                        ' "PA 12,13". Texts longer than 30 characters are replaced by "wiele
                        ' paragonów". sZapytanie only serves as a temporary here.
                        If cmbM_rodzaj_src.WybraneId = 5 Then
                            sZapytanie = "PA " & sNrDok2Zam.Replace("PA", "").Replace(" ", "")
                            oDok.DoDokumentuNumerPelny = IIf(sZapytanie.Length > 30, "wiele paragonów", sZapytanie)
                        End If
                    Case 17
                        oDok = OSF.DokManager().DodajRR()
                        SubiektTypDok = 1
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case 18
                        oDok = OSF.DokManager().DodajRZ()
                        SubiektTypDok = 3
                        KolumnaPozDocelowa = "ob_DokHanId"
                    Case Else
                        blad("Brak takiego typu dokumentu....", Nothing, Nothing, Nothing)
                        Exit Sub
                End Select

                ' Trade kinds set the payer as contractor, and set the receiver only when it
                ' differs from the payer. WZ, WZv, PZ and PZv set both when they differ, and
                ' otherwise use the payer as receiver. PA, RW, MM and PW get no party.
                Select Case cmbM_rodzaj.WybraneId - 1
                    Case 0, 1, 3, 8, 12, 13, 14, 15, 16, 17, 18
                        If iPlatnikId > 0 Then oDok.KontrahentId = iPlatnikId
                        If iOdbiorcaId > 0 Then
                            If iPlatnikId <> iOdbiorcaId Then oDok.OdbiorcaId = iOdbiorcaId
                        End If

                    Case 4, 5, 9, 10
                        If iPlatnikId <> iOdbiorcaId AndAlso iOdbiorcaId > 0 AndAlso iPlatnikId > 0 Then
                            oDok.OdbiorcaId = iOdbiorcaId
                            oDok.KontrahentId = iPlatnikId
                        ElseIf iPlatnikId > 0 Then
                            oDok.OdbiorcaId = iPlatnikId
                        End If
                End Select

                ' Any CenyTypOLD other than 0, including -1, gives a net-based document.
                If CenyTypOLD = 0 Then
                    oDok.LiczonyOdCenBrutto = True
                Else
                    oDok.LiczonyOdCenNetto = True
                End If

                ' Currency setup runs only for trade documents in a currency other than PLN. A
                ' failure there is only reported, and the document continues with whatever
                ' currency it has.
                If sWaluta <> "PLN" And Not SubiektTypDok = -1 Then
                    Try
                        oDok.PobierzParametryKontrahenta()
                        oDok.WalutaSymbol = sWaluta
                        oDok.PobierzKursWalutyWgParametrow()
                        oDok.KursCenyDataKursu = oDok.WalutaDataKursu

                    Catch ex As Exception
                        blad("Wystąpił błąd podczas automatycznego pobierania kursów waluty.", ex, Nothing, Nothing)
                    End Try
                End If


                ' The VAT operation is copied only when all rows agreed and at least one row
                ' supplied it. Otherwise the document keeps its own default.
                If Not bRodzajOperacjiVat AndAlso RodzajOperacjiVat >= 0 Then
                    oDok.TransakcjaRodzajOperacjiVat = RodzajOperacjiVat
                End If

                ' Payment form, term, credit and card are applied only for ZK sources whose ticked
                ' rows agreed on payment. The return value is not checked; whether the document
                ' was saved is judged from Identyfikator.
                ZrealizujDokumentLaczac(oDok, dtPozTow, sNrDok2Zam, UwagiDok, False, MMWstepnyId, sWaluta, sUwagi1, sOpisDok, iFormaZaplOLD, iPlatTerminDni, iKredytId, iKartaId, bZrodloZK AndAlso Not bRozneFormyPlatnosci)

                ' A DBNull identifier means the document was not saved, and NumerID -1 then blocks
                ' every follow-up step.
                If Not IsDBNull(oDok.Identyfikator) Then

                    NumerID = oDok.Identyfikator
                    sNrFlag &= "Dokument powiązany: " & oDok.NumerPelny & " z " & dt2str(oDok.DataWystawienia, Daty2StrEnum.Dt2StrPolska)

                    ' The flag is set only if a flag named VStr1 exists in the group for this
                    ' document type. Types above 21 use group -1. The saved document is reloaded
                    ' by id before the flag is set and it is saved again, with the comment capped
                    ' at 1000 characters.
                    If konf.VBool5 And Not String.IsNullOrEmpty(konf.VStr1) Then
                        bFlagaExist = False
                        If oDok.Typ > 21 Then
                            SubiektFlgIdGrupy = -1
                        Else
                            SubiektFlgIdGrupy = relacja_dok_typ_fl_grupy(oDok.Typ)
                        End If
                        If (sql_Select(Myconn.SqlConn, True, dtFlaga, "SELECT * FROM dbo.fl__Flagi WHERE flg_IdGrupy=" & SubiektFlgIdGrupy.ToString & " AND flg_Text='" & str2sql(konf.VStr1) & "'", "Błąd sprawdzania flag dla dokumentu", Nothing, 1500, Nothing)) Then If dtFlaga.Rows.Count >= 1 Then bFlagaExist = True
                        If bFlagaExist Then
                            oDok.Zamknij()
                            oDok = OSF.DokManager().WczytajDokument(NumerID)
                            oDok.FlagaNazwa = konf.VStr1
                            oDok.FlagaKomentarz = Strings.Left("Zrealizowano na podstawie: " & sNrDok2Zam.Trim, 1000)
                            oDok.Zapisz()
                        End If
                    End If
                Else
                    NumerID = -1
                End If


                oDok.Zamknij()

                ' Outside COM mode the Subiekt windows are deactivated again after the document
                ' work.
                If Not ComRun Then OSF.SetActiveWindowsSfera(False, Me)

            Catch ex As Exception
                blad("Błąd przetwarzania dokumentów", ex, Nothing, Nothing)
                ' Errors on close are swallowed, so the original error report is the only message
                ' shown.
                If oDok IsNot Nothing Then
                    Try
                        oDok.Zamknij()
                    Catch ex1 As Exception
                    End Try
                End If
            End Try
            oDokZam = Nothing

            ' An MM issued earlier is not removed when the main document is not saved (NumerID -1,
            ' or still 0 after an error).
            If NumerID <= 0 And MMWstepnyId > 0 Then blad("Anulowano zapis dokumentu głównego." & Environment.NewLine & Environment.NewLine & "UWAGA ! Wystawiono wcześniej dokument MM. Pomimo anulowania zapisu dokumentu głównego dokument MM pozostanie !!!", Nothing, Nothing, Nothing)

            ' Source documents are changed only after the target is saved, and only when the
            ' source kind is an order.
            If NumerID > 0 And bZrodloZamowienia Then
                Try
                    If ch_OznaczZrealizowane.Checked Then
                        ' Each order is saved twice: first without reservation, then as realized.
                        ' For a single order the link is also written by SQL. For target types 2,
                        ' 21 and 1 the new document points to the order; otherwise the order
                        ' points to the new document. The condition on dok_DoDokId being NULL
                        ' keeps an existing link.
                        If ListaId.Count = 1 Then
                            oDokZam = Nothing
                            oDokZam = OSF.DokManager().WczytajDokument(ListaId(0))
                            oDokZam.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusBezRezerwacji
                            oDokZam.Zapisz()
                            oDokZam.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusZrealizowany
                            oDokZam.Zapisz()
                            dDataWyst = oDokZam.DataWystawienia
                            sNumer = oDokZam.NumerPelny
                            oDokZam.Zamknij()
                            If Marshal.IsComObject(oDokZam) Then Marshal.ReleaseComObject(oDokZam)
                            oDokZam = OSF.DokManager().WczytajDokument(NumerID)
                            DataPowRel = oDokZam.DataWystawienia
                            NrPelnyTmp = oDokZam.NumerPelny
                            iTypDocelowy = oDokZam.Typ
                            oDokZam.Zamknij()
                            If Marshal.IsComObject(oDokZam) Then Marshal.ReleaseComObject(oDokZam)
                            Select Case iTypDocelowy
                                Case 2, 21, 1
                                    sql_Exec(Myconn.SqlConn, True, "UPDATE dbo.dok__dokument SET dok_DoDokId=" & ListaId(0).ToString & ", dok_DoDokNrPelny=" & str2sqlQuot(sNumer, False) & ", dok_DoDokDataWyst=" & dt2str(dDataWyst, Daty2StrEnum.Dt2StrSQL) & " WHERE dok_id=" & NumerID.ToString & " AND dok_DoDokId is NULL", "Błąd aktualizacji dokumentu powiązanego dla zamówień", Nothing, Nothing, 1500)
                                Case Else
                                    sql_Exec(Myconn.SqlConn, True, "UPDATE dbo.dok__dokument SET dok_DoDokId=" & NumerID.ToString & ", dok_DoDokNrPelny=" & str2sqlQuot(NrPelnyTmp, False) & ", dok_DoDokDataWyst=" & dt2str(DataPowRel, Daty2StrEnum.Dt2StrSQL) & " WHERE dok_id=" & ListaId(0).ToString & " AND dok_DoDokId is NULL", "Błąd aktualizacji dokumentu powiązanego dla zamówień", Nothing, Nothing, 1500)
                            End Select
                        Else
                            ' With several orders only the two status saves are done, and no link
                            ' is written. Each COM object is released after use.
                            For Each iIdtmp In ListaId
                                oDokZam = Nothing
                                oDokZam = OSF.DokManager().WczytajDokument(iIdtmp)
                                oDokZam.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusBezRezerwacji
                                oDokZam.Zapisz()
                                oDokZam.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusZrealizowany
                                oDokZam.Zapisz()
                                oDokZam.Zamknij()
                                If Marshal.IsComObject(oDokZam) Then Marshal.ReleaseComObject(oDokZam)
                            Next
                        End If

                        ' The grid is reloaded here so the new statuses appear before the
                        ' difference-order question.
                        ReloadZamowienia(False, True)
                    End If
                Catch ex As Exception
                    blad("Błąd przetwarzania oznaczania zamówień jako zrealizowane", ex, Nothing, Nothing)
                    If oDokZam IsNot Nothing Then
                        Try
                            oDokZam.Zamknij()
                        Catch ex1 As Exception
                        End Try
                    End If
                End Try


                ' Remaining quantity is the source lines plus the new document's lines with
                ' negated quantity, grouped per item. HAVING keeps only what is still undelivered.
                ' Example: ordered 10, delivered 7 gives 3; a line delivered in full or
                ' over-delivered drops out. Source lines are joined on ob_DokHanId only, while the
                ' new document uses KolumnaPozDocelowa.
                Select Case sWaluta
                    Case "PLN"
                        sZapytanie = "SELECT ob_TowId, SUM (ob_Ilosc) as ob_Ilosc, ob_Jm, avg (ob_Cena) as ob_Cena, avg (ob_Rabat) as ob_Rabat, max (ob_VatId) as ob_VatId, ob_Opis, ob_TowRodzaj FROM "
                        sZapytanie &= "(SELECT ob_TowId, Sum (ob_Ilosc) as ob_ilosc, ob_Jm, avg (ob_CenaNetto) as ob_Cena, avg (ob_Rabat) as ob_Rabat, ob_VatId, CASE WHEN ob_TowId is NULL THEN ob_Opis ELSE '' END as ob_Opis, ob_TowRodzaj FROM dbo.dok_Pozycja INNER JOIN dok__dokument ON ob_DokHanId=dok_Id WHERE ob_DokHanId IN (" & sDok2Zam & ") "
                        sZapytanie &= "GROUP BY ob_TowId, ob_Jm, ob_Opis, ob_CenaNetto, ob_Rabat, ob_VatId, ob_TowRodzaj "
                        sZapytanie &= "UNION ALL SELECT ob_TowId, -1*Sum (ob_Ilosc) as ob_ilosc, ob_Jm, avg (ob_CenaNetto) as ob_Cena, avg (ob_Rabat) as ob_Rabat, ob_VatId, CASE WHEN ob_TowId is NULL THEN ob_Opis ELSE '' END as ob_Opis, ob_TowRodzaj FROM dbo.dok_Pozycja INNER JOIN dok__dokument ON " & KolumnaPozDocelowa & "=dok_Id WHERE " & KolumnaPozDocelowa & " IN (" & NumerID.ToString & ") "
                        sZapytanie &= "GROUP BY ob_TowId, ob_Jm, ob_Opis, ob_CenaNetto, ob_Rabat, ob_VatId, ob_TowRodzaj) as zam GROUP BY ob_TowId, ob_Jm, ob_Opis, ob_VatId, ob_TowRodzaj HAVING SUM (ob_ilosc)>0"

                    Case Else
                        sZapytanie = "SELECT ob_TowId, SUM (ob_Ilosc) as ob_Ilosc, ob_Jm, avg (ob_Cena) as ob_Cena, avg (ob_Rabat) as ob_Rabat, max (ob_VatId) as ob_VatId, ob_Opis, ob_TowRodzaj FROM "
                        sZapytanie &= "(SELECT ob_TowId, Sum (ob_Ilosc) as ob_ilosc, ob_Jm, avg (ob_CenaWaluta) as ob_Cena, avg (ob_Rabat) as ob_Rabat, ob_VatId, CASE WHEN ob_TowId is NULL THEN ob_Opis ELSE '' END as ob_Opis, ob_TowRodzaj FROM dbo.dok_Pozycja INNER JOIN dok__dokument ON ob_DokHanId=dok_Id WHERE ob_DokHanId IN (" & sDok2Zam & ") "
                        sZapytanie &= "GROUP BY ob_TowId, ob_Jm, ob_Opis, ob_CenaNetto, ob_Rabat, ob_VatId, ob_TowRodzaj "
                        sZapytanie &= "UNION ALL SELECT ob_TowId, -1*Sum (ob_Ilosc) as ob_ilosc, ob_Jm, avg (ob_CenaWaluta) as ob_Cena, avg (ob_Rabat) as ob_Rabat, ob_VatId, CASE WHEN ob_TowId is NULL THEN ob_Opis ELSE '' END as ob_Opis, ob_TowRodzaj FROM dbo.dok_Pozycja INNER JOIN dok__dokument ON " & KolumnaPozDocelowa & "=dok_Id WHERE " & KolumnaPozDocelowa & " IN (" & NumerID.ToString & ") "
                        sZapytanie &= "GROUP BY ob_TowId, ob_Jm, ob_Opis, ob_CenaNetto, ob_Rabat, ob_VatId, ob_TowRodzaj) as zam GROUP BY ob_TowId, ob_Jm, ob_Opis, ob_VatId, ob_TowRodzaj HAVING SUM (ob_ilosc)>0"
                End Select


                ' bJestRoznica is True only when the query succeeded and returned rows.
                bOdczytOk = sql_Select(Myconn.SqlConn, True, dtPozRoznicowe, sZapytanie, "Błąd odczytu danych do zamówienia różnicowego", Nothing, 1500, Nothing)
                bJestRoznica = False

                If bOdczytOk Then If dtPozRoznicowe.Rows.Count > 0 Then bJestRoznica = True

                ' The form is brought forward because Subiekt windows may have covered it during
                ' saving.
                BringToFront()
                Activate()


                If bJestRoznica Then
                    MeTopMost(Me)
                    If MsgBox("Zamówienia nie zostały zrealizowane całkowicie!" & Environment.NewLine &
                              "Czy utworzyć zamówienie różnicowe ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Pytanie") = MsgBoxResult.Yes Then
                        Try
                            ' The difference order is created in the single selected source
                            ' warehouse, or otherwise in actMag. The switch is not checked for
                            ' failure.
                            If Not MagSrcDowolny() AndAlso MagSrcWybraneId().Length = 1 AndAlso MagSrcWybraneId()(0) <> OSF.MagazynId() Then
                                OSF.UstawMagazyn(MagSrcWybraneId()(0))
                            Else
                                OSF.UstawMagazyn(actMag)
                            End If

                            ' With VBool8 one difference order is made for the whole remainder, with
                            ' the number and date of the newest source order (by date, number and id).
                            If konf.VBool8 AndAlso sql_Select(Myconn.SqlConn, True, dtZamowienia, "SELECT * from dbo.dok__dokument WHERE dok_id IN (" & sDok2Zam & ") ORDER BY dok_DataWyst DESC, dok_Nr DESC, dok_Id DESC", "Błąd odczytu zamówień do różnicowych", Nothing, 1500, Nothing) Then

                                ' dtZamowienia is sorted newest first, and the loop ends at Exit
                                ' For after building one order from row 0.
                                For i = 0 To dtZamowienia.Rows.Count - 1
                                    ' The difference order takes the number and date of the current row's order.
                                    iZamZrodloId = dtZamowienia.Rows(i)("dok_Id") : iZamZrodloNr = dtZamowienia.Rows(i)("dok_Nr") : dZamZrodloData = dtZamowienia.Rows(i)("dok_DataWyst")
                                    ' A ZKzal is made only for source kind 1 when all ticked rows
                                    ' share PodTyp 1. Other kind-1 selections get a plain ZK, and
                                    ' source kind 2 gets a ZD.
                                    If cmbM_rodzaj_src.WybraneId = 1 Then
                                        If Not bRoznePodTypy And iPodTyp = 1 Then
                                            oDok = OSF.DokManager().DodajZKzal()
                                        Else
                                            oDok = OSF.DokManager().DodajZK()
                                        End If
                                    Else
                                        oDok = OSF.DokManager().DodajZD()
                                    End If

                                    If CenyTypOLD = 0 Then oDok.LiczonyOdCenBrutto = True Else oDok.LiczonyOdCenNetto = True

                                    If iPlatnikId > 0 Then oDok.KontrahentId = iPlatnikId

                                    If sWaluta <> "PLN" Then
                                        Try
                                            oDok.PobierzParametryKontrahenta()
                                            oDok.WalutaSymbol = sWaluta
                                            oDok.PobierzKursWalutyWgParametrow()
                                        Catch ex As Exception
                                            blad("<c>Wystąpił błąd podczas automatycznego pobierania kursów waluty.", ex, Nothing, Nothing)
                                        End Try
                                    End If
                                    ' Automatic recalculation is off while lines are added, and
                                    ' Przelicz runs once after the last line.
                                    oDok.AutoPrzeliczanie = False

                                    For Each oRow In dtPozRoznicowe.Rows
                                        ' Rows without an item become one-off services. The
                                        ' description is split on line feed: the first part is the
                                        ' name, and the second part becomes the description only
                                        ' when there are exactly two parts.
                                        If IsDBNull(oRow("ob_towid")) Then
                                            oPoz = oDok.Pozycje.DodajUslugeJednorazowa()
                                            If Not IsDBNull(oRow("ob_Opis")) Then
                                                CzesciOpisu = oRow("ob_Opis").ToString.Split(vbLf)
                                                If CzesciOpisu.Length >= 1 Then oPoz.UslJednNazwa = CzesciOpisu(0)
                                                If CzesciOpisu.Length = 2 Then oPoz.Opis = CzesciOpisu(1)
                                            Else
                                                oPoz.UslJednNazwa = ""
                                            End If
                                        Else
                                            oPoz = DodajTowarDokBEZPowiazany(oDok, CInt(oRow("ob_towid")), Myconn.SqlConn)
                                            ' For item rows the query returns an empty ob_Opis, so
                                            ' the description is set to an empty string.
                                            If Not IsDBNull(oRow("ob_Opis")) Then oPoz.Opis = oRow("ob_Opis")

                                        End If
                                        oPoz.RabatProcent = oRow("ob_Rabat")
                                        oPoz.Jm = oRow("ob_Jm")
                                        oPoz.IloscJm = oRow("ob_ilosc")
                                        oPoz.VatId = oRow("ob_VatId")
                                        ' The price is set as net before discount, using the
                                        ' averaged remainder price, with the averaged discount and
                                        ' the summed remaining quantity.
                                        oPoz.CenaNettoPrzedRabatem = oRow("ob_cena")
                                    Next
                                    oDok.AutoPrzeliczanie = True
                                    oDok.Przelicz()
                                    ' The Uwagi text replaces "Zrealizowano na podstawie" with the
                                    ' difference-order wording and is cut to 500 characters.
                                    If Not String.IsNullOrEmpty(sOpisDok) Then oDok.Uwagi = Strings.Left(sOpisDok.Trim.Replace("Zrealizowano na podstawie", "Zamówienie różnicowe na podst."), 500)

                                    ' With VBool6 off, a simulated save is tried first, and an
                                    ' exception sends the document to the interactive window. With
                                    ' VBool6 on, the window is always shown.
                                    If Not konf.VBool6 Then
                                        Try
                                            bSymul = False
                                            oDok.ZapiszSymulacja()
                                        Catch ex As Exception
                                            bSymul = True
                                        End Try

                                        sNrRozszerzenie = ""
                                        If konf.VBool8 And iZamZrodloId > 0 Then
                                            ' This looks up ZK documents (dok_Typ 16) sharing the
                                            ' source's number, warehouse and year and having a
                                            ' one-letter extension. The highest extension comes
                                            ' first.
                                            sZapytanie = "SELECT TOP 1 A.dok_id, A.dok_Typ, A.dok_PodTyp, A.dok_MagId, A.dok_Nr, UPPER (A.Dok_NrRoz) as Dok_NrRoz, A.dok_NrPelny, A.dok_DataWyst " & vbCrLf &
                                           "FROM dbo.dok__Dokument A INNER JOIN dbo.dok__dokument B ON (A.dok_Nr=B.dok_Nr AND A.dok_MagId=B.dok_MagId AND Year (A.dok_DataWyst)=Year (B.dok_DataWyst)) " & vbCrLf &
                                           "WHERE A.dok_Typ=16 AND LEN(ISNULL (A.dok_NrRoz,''))=1 AND B.dok_Id=" & iZamZrodloId.ToString & " ORDER BY dok_NrRoz DESC"
                                            If sql_Select(Myconn.SqlConn, True, dtRozszerzenia, sZapytanie, "Błąd sprawdzania numerów rozszerzeń zamówień", Nothing, 1500, Nothing) Then
                                                If dtRozszerzenia.Rows.Count > 0 Then
                                                    sNrRozszerzenie = dtRozszerzenia.Rows(0)("dok_NrRoz")
                                                    ' The next letter follows the highest one found: "B"
                                                    ' becomes "C". "Z" leaves no letter, so the source
                                                    ' number is not reused. Without any match the
                                                    ' extension starts at "A". A failed query also
                                                    ' leaves it empty.
                                                    If Asc(sNrRozszerzenie) < 90 Then
                                                        sNrRozszerzenie = Chr(Asc(sNrRozszerzenie) + 1)
                                                    Else
                                                        sNrRozszerzenie = ""
                                                    End If
                                                Else
                                                    sNrRozszerzenie = "A"
                                                End If
                                            End If

                                            If sNrRozszerzenie.Trim.Length > 0 Then
                                                oDok.NumerRozszerzenie = sNrRozszerzenie
                                                oDok.Numer = iZamZrodloNr
                                                oDok.DataWystawienia = dZamZrodloData
                                            Else
                                                oDok.Numer = Nothing
                                            End If
                                        Else
                                            oDok.Numer = Nothing
                                        End If
                                    Else
                                        bSymul = True
                                    End If


                                    ' The window runs wyswietl_dok on a foreground thread.
                                    ' WatekTrwa is set before Start, and the UI thread sleeps 100
                                    ' ms and pumps messages until the thread clears WatekTrwa.
                                    If bSymul Then
                                        OSF.SetActiveWindowsSfera(True, Me)
                                        Dim WatekWyswietl As New System.Threading.Thread(AddressOf wyswietl_dok)
                                        oDokReadOnly = False
                                        WatekWyswietl.IsBackground = False
                                        WatekTrwa = True
                                        WatekWyswietl.Start()
                                        Do While WatekTrwa : System.Threading.Thread.Sleep(100) : System.Windows.Forms.Application.DoEvents() : Loop
                                        If Not ComRun Then OSF.SetActiveWindowsSfera(False, Me)
                                    Else
                                        oDok.Zapisz()
                                    End If

                                    ' A saved difference order replaces NumerID. Unsaved, NumerID keeps
                                    ' the main document, which still gates source flagging and the
                                    ' grid reload below.
                                    If Not IsDBNull(oDok.Identyfikator) Then
                                        NumerID = oDok.Identyfikator
                                        sNrFlag &= " Zamówienie róznicowe: " + oDok.NumerPelny
                                    End If

                                    oDok.Zamknij()
                                    Exit For
                                Next
                            Else
                                ' Without VBool8, or when the order read fails, one difference
                                ' order is built the same way. It never reuses the source number
                                ' or date.
                                If cmbM_rodzaj_src.WybraneId = 1 Then
                                    If Not bRoznePodTypy And iPodTyp = 1 Then
                                        oDok = OSF.DokManager().DodajZKzal()
                                    Else
                                        oDok = OSF.DokManager().DodajZK()
                                    End If
                                Else
                                    oDok = OSF.DokManager().DodajZD()
                                End If

                                If CenyTypOLD = 0 Then oDok.LiczonyOdCenBrutto = True Else oDok.LiczonyOdCenNetto = True

                                If iPlatnikId > 0 Then oDok.KontrahentId = iPlatnikId

                                If sWaluta <> "PLN" Then
                                    Try
                                        oDok.PobierzParametryKontrahenta()
                                        oDok.WalutaSymbol = sWaluta
                                        oDok.PobierzKursWalutyWgParametrow()
                                    Catch ex As Exception
                                        blad("<c>Wystąpił błąd podczas automatycznego pobierania kursów waluty.", ex, Nothing, Nothing)
                                    End Try
                                End If
                                oDok.AutoPrzeliczanie = False
                                For Each oRow In dtPozRoznicowe.Rows
                                    If IsDBNull(oRow("ob_towid")) Then
                                        oPoz = oDok.Pozycje.DodajUslugeJednorazowa()
                                        If Not IsDBNull(oRow("ob_Opis")) Then
                                            CzesciOpisu = oRow("ob_Opis").ToString.Split(vbLf)
                                            If CzesciOpisu.Length >= 1 Then oPoz.UslJednNazwa = CzesciOpisu(0)
                                            If CzesciOpisu.Length = 2 Then oPoz.Opis = CzesciOpisu(1)
                                        Else
                                            oPoz.UslJednNazwa = ""
                                        End If
                                    Else
                                        oPoz = DodajTowarDokBEZPowiazany(oDok, CInt(oRow("ob_towid")), Myconn.SqlConn)
                                        If Not IsDBNull(oRow("ob_Opis")) Then oPoz.Opis = oRow("ob_Opis")

                                    End If
                                    oPoz.RabatProcent = oRow("ob_Rabat")
                                    oPoz.Jm = oRow("ob_Jm")
                                    oPoz.IloscJm = oRow("ob_ilosc")
                                    oPoz.VatId = oRow("ob_VatId")
                                    oPoz.CenaNettoPrzedRabatem = oRow("ob_cena")
                                Next
                                oDok.AutoPrzeliczanie = True
                                oDok.Przelicz()
                                If Not String.IsNullOrEmpty(sOpisDok) Then oDok.Uwagi = Strings.Left(sOpisDok.Trim.Replace("Zrealizowano na podstawie", "Zamówienie różnicowe na podst."), 500)
                                If Not konf.VBool6 Then
                                    Try
                                        bSymul = False
                                        oDok.ZapiszSymulacja()
                                    Catch ex As Exception
                                        bSymul = True
                                    End Try
                                    ' The number is always assigned Nothing here after the
                                    ' simulated save, since number extensions apply only in the
                                    ' VBool8 branch.
                                    oDok.Numer = Nothing
                                Else
                                    bSymul = True
                                End If

                                If bSymul Then
                                    OSF.SetActiveWindowsSfera(True, Me)
                                    Dim WatekWyswietl As New System.Threading.Thread(AddressOf wyswietl_dok)
                                    oDokReadOnly = False
                                    WatekWyswietl.IsBackground = False
                                    WatekTrwa = True
                                    WatekWyswietl.Start()
                                    Do While WatekTrwa : System.Threading.Thread.Sleep(100) : System.Windows.Forms.Application.DoEvents() : Loop
                                    If Not ComRun Then OSF.SetActiveWindowsSfera(False, Me)
                                Else
                                    oDok.Zapisz()
                                End If

                                If Not IsDBNull(oDok.Identyfikator) Then
                                    NumerID = oDok.Identyfikator
                                    sNrFlag &= " Zamówienie róznicowe: " + oDok.NumerPelny
                                End If

                                oDok.Zamknij()
                            End If

                            If Not ComRun Then OSF.SetActiveWindowsSfera(False, Me)

                            ' This reload runs whenever the difference-order block finishes
                            ' without an exception, whether or not the order was saved.
                            ReloadZamowienia(False, True)
                        Catch ex As Exception
                            blad("Błąd tworzenia zamówienia różnicowego", ex, Nothing, Nothing)
                        End Try
                    End If
                End If

            End If

            bFlagaExist = False

            ' The flag group comes from the source document kind through src_dok_typ. Types above
            ' 21 use group -1. The lookup runs even when flagging is switched off.
            iTypTmp = src_dok_typ(cmbM_rodzaj_src.WybraneId - 1)

            If iTypTmp > 21 Then
                SubiektFlgIdGrupy = -1
            Else
                SubiektFlgIdGrupy = relacja_dok_typ_fl_grupy(iTypTmp)
            End If
            If (sql_Select(Myconn.SqlConn, True, dtFlaga, "SELECT * FROM dbo.fl__Flagi WHERE flg_IdGrupy=" & SubiektFlgIdGrupy.ToString & " AND flg_Text='" & str2sql(konf.VStr1) & "'", "Błąd sprawdzania flag dla dokumentu", Nothing, 1500, Nothing)) Then If dtFlaga.Rows.Count >= 1 Then bFlagaExist = True

            ' Each source document is saved again even when sNrFlag is empty. An error stops the
            ' remaining documents and is only reported.
            If NumerID > 0 AndAlso konf.VBool5 AndAlso Not String.IsNullOrEmpty(konf.VStr1) Then
                If bFlagaExist Then
                    Try
                        For Each iIdtmp In ListaId
                            oDokZam = OSF.DokManager().WczytajDokument(iIdtmp)
                            If Not String.IsNullOrEmpty(sNrFlag) Then
                                oDokZam.FlagaNazwa = konf.VStr1
                                oDokZam.FlagaKomentarz = Strings.Left(sNrFlag, 1000)
                            End If
                            oDokZam.Zapisz()
                            oDokZam.Zamknij()
                        Next
                    Catch ex As Exception
                        blad("Błąd oznaczania dokumentów flagą", ex, Nothing, Nothing)
                    End Try
                End If
            End If

            ' The warehouse that was active at the click is restored whatever path was taken since
            ' the first prompt.
            If actMag <> OSF.MagazynId() Then
                If Not OSF.UstawMagazyn(actMag) Then
                    blad("Błąd przywracania domyślnego magazynu", Nothing, Nothing, Nothing)
                End If
            End If

            If Not ComRun Then OSF.SetActiveWindowsSfera(False, Me)


            ' The grid is reloaded after a saved document, or to show the tick set by the
            ' auto-selection, even when nothing was saved.
            If NumerID > 0 Or bAutoZaznaczono Then


                ReloadZamowienia(False, True)

            End If

            ' MeTopMost runs last so the form ends in front of the Subiekt windows.
            MeTopMost(Me)

        End If

    End Sub

End Class
