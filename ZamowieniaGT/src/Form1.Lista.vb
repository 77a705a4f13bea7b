' Builds and runs a SQL query for the source-document grid from the filter combos on the form,
' then loads the result into DTDok and lays out the columns of DGVdane. ReloadZamowienia has two
' query branches. Source kinds 1 and 2 use one column set with realisation, reservation and
' deadline filters; every other kind uses a document-status column set. Before reloading, the
' method saves the sorted column and the selected document's dok_id. After binding the new data it
' restores them, reapplies the active filter buffer and moves the current cell.
Imports System.ComponentModel

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' gridresize True rebuilds the grid columns from scratch, and the saved sort is then lost.
    ''' PrzywrocUstawienieNaDokument False skips bringing back the selected document, so the last
    ''' row is selected instead.
    ''' </summary>
    Friend Sub ReloadZamowienia(ByVal gridresize As Boolean, Optional ByVal PrzywrocUstawienieNaDokument As Boolean = True)
        ' Until PrgInit is set the call does nothing at all, not even focusing the grid.
        If Me.PrgInit Then

            ' Combo ids start at 1 while src_dok_typ is read from index 0, so WybraneId 1 reads
            ' src_dok_typ(0).
            Dim typDokSrc As Integer = src_dok_typ(Me.cmbM_rodzaj_src.WybraneId - 1) 'Rodzaj dok zrodlowego

            ' Flag group id that is placed into the flag join and into the "no flag" and "any
            ' flag" filters. Types above 21 get -1 and never index relacja_dok_typ_fl_grupy.
            Dim idGrupyFlag As Integer
            If typDokSrc > 21 Then
                idGrupyFlag = -1
            Else
                idGrupyFlag = relacja_dok_typ_fl_grupy(typDokSrc)
            End If

            ' Sort state is read here only when the columns are kept (gridresize False); otherwise
            ' SortColumnName stays empty and no sort is restored later.
            Dim SortColumnName As String = ""
            Dim SortDirection As ListSortDirection = ComponentModel.ListSortDirection.Ascending
            ' -1 means no document to reselect; the restore step further down only runs for ids
            ' above 0.
            Dim currDokID As Integer = -1

            ' The selected row's id is read only when a previous result is already bound and DTDok
            ' has more than five columns, so the dok_id cell can be read.
            If PrzywrocUstawienieNaDokument AndAlso Me.DGVdane.DataSource IsNot Nothing AndAlso Me.DGVdane.SelectedRows.Count > 0 AndAlso Me.DTDok.Columns.Count > 5 Then currDokID = Me.DGVdane.SelectedRows(0).Cells("dok_id").Value


            ' Clearing DataSource first, then rows and columns, lets the next binding create the
            ' columns again from the new DataTable.
            If gridresize Then
                Me.DGVdane.DataSource = Nothing
                Me.DGVdane.Rows.Clear()
                Me.DGVdane.Columns.Clear()
            Else
                ' The sort is kept by column name, not by object, because the rebinding below can
                ' replace the column objects.
                If Me.DGVdane.SortedColumn IsNot Nothing Then
                    SortColumnName = Me.DGVdane.SortedColumn.Name
                    SortDirection = IIf(Me.DGVdane.SortOrder = SortOrder.Ascending, ComponentModel.ListSortDirection.Ascending, ComponentModel.ListSortDirection.Descending)
                End If
            End If

            'Zapytanie definiuj¹ce zawartość siatki
            Dim s As String
            ' showrez is True only for source kinds 1 and 2. Later it decides which date and value
            ' columns are shown and which headers they get.
            Dim showrez As Boolean

            ' Kinds 1 and 2 read realisation and reservation state (statusreal, statusrez); the
            ' Else branch works from dok_status only.
            If Me.cmbM_rodzaj_src.WybraneId = 1 Or Me.cmbM_rodzaj_src.WybraneId = 2 Then  'Zamówienia wewnêtrzne lub odbiorcy
                showrez = True
                ' stat turns the two status fields into one code: statusreal 0 gives 5 or 10,
                ' depending on statusrez 0 or 1. statusreal 1 to 4 give 6 to 9, and anything else
                ' gives 0. status, rezerwacja and flw are empty image columns; their cells draw
                ' nothing because NullValue is set to Nothing below.
                s = "SELECT cast (0 as bit) as wybrany, CASE WHEN (V.statusreal=0 AND V.statusrez=0) THEN 5 WHEN (V.statusreal=0 AND V.statusrez=1) THEN 10 WHEN V.statusreal=1 THEN 6 WHEN V.statusreal=2 THEN 7 WHEN V.statusreal=3 THEN 8 WHEN V.statusreal=4 THEN 9 ELSE 0 END as stat, cast (null as image) as status, " & NewLine(1)
                s = s & "  V.dok_Nr, V.dok_NrRoz, V.dok_DataWyst, V.dok_NrPelny, V.dok_NrPelnyOryg, A.adrh_Nazwa, A.adrh_symbol, V.dok_TerminRealizacji, " & NewLine(1)
                ' Amounts are shown in the document currency by dividing by dok_WalutaKurs and
                ' rounding to 2 places. For example, 430.00 at rate 4.30 gives 100.00. A rate of 0
                ' returns the raw value and avoids a division by zero.
                s = s & " CASE WHEN V.dok_WalutaKurs=0 THEN V.dok_WartNetto ELSE ROUND (V.dok_WartNetto/V.dok_WalutaKurs,2) END as dok_WartNetto, " & NewLine(1)
                s = s & " CASE WHEN V.dok_WalutaKurs=0 THEN V.dok_WartBrutto ELSE ROUND (V.dok_WartBrutto/V.dok_WalutaKurs,2) END as dok_WartBrutto, " & NewLine(1)
                s = s & " CASE WHEN V.dok_WalutaKurs=0 THEN V.zre_KwWartosc ELSE ROUND (V.zre_KwWartosc/V.dok_WalutaKurs,2) END as zre_KwWartosc, V.dok_Uwagi, K.kat_Nazwa, V.dok_Id, V.dok_RodzajOperacjiVat, " & NewLine(1)
                ' dok_PlatTerminDni is the number of days from issue to payment due: issued on day
                ' 1 and due on day 15 gives 14. A missing due date falls back to the issue date
                ' and yields 0.
                s = s & "  V.dok_Typ, V.dok_PodTyp, V.pow_NrPelny as dok_DoDokNrPelny,  RTRIM (A.adrh_adres+' '+A.adrh_Miejscowosc) as adrh_Adres, V.dok_PlatnikId, V.dok_OdbiorcaId, V.dok_Waluta, V.dok_CenyTyp, V.dok_Status, V.dok_StatusEx, V.statusrez as rez, cast (null as image) as rezerwacja, V.statusreal, cast (null as image) as flw, ISNULL (FG.flg_Numer,-1) as flg_Numer , ISNULL (FG.flg_Text,'') as flg_Text, ISNULL (FW.flw_Komentarz,'') as flg_Komentarz, DATEDIFF(dd, ISNULL(V.dok_DataWyst, GETDATE()), ISNULL(V.dok_PlatTermin, V.dok_DataWyst)) as dok_PlatTerminDni, V.dok_KwGotowka, V.dok_KwKarta, V.dok_KwDoZaplaty, V.dok_KwKredyt, V.dok_KwPrzelew, V.dok_KartaId, V.dok_KredytId, " & NewLine(1)
                'adres odbiorcy
                s = s & "  AO.adrh_symbol as adrhO_Symbol, AO.adrh_Nazwa as adrhO_Nazwa, RTRIM (AO.adrh_adres+' '+AO.adrh_Miejscowosc) as adrhO_Adres, V.dok_MagId " & NewLine(1)
                ' The flag join keeps only flags of group idGrupyFlag, and ISNULL gives flg_Numer
                ' -1 and empty text for unflagged documents. Because these are LEFT JOINs,
                ' documents without a payer address, category or flag still appear.
                s = s & "FROM dbo.vwDok4ZamGrid V LEFT JOIN dbo.adr_Historia A ON V.dok_PlatnikAdreshId=A.adrh_Id LEFT JOIN dbo.sl_kategoria K ON K.kat_id=V.dok_KatId LEFT JOIN fl_Wartosc FW ON (V.dok_Id=FW.flw_IdObiektu AND FW.flw_IdGrupyFlag = " & idGrupyFlag.ToString & ") LEFT JOIN fl__Flagi FG ON FW.flw_IdFlagi=FG.flg_Id " & NewLine(1)



                ' A second join on adr_Historia, under alias AO, gives the recipient address next
                ' to the payer address from alias A.
                s = s & "  LEFT JOIN dbo.adr_Historia AO ON V.dok_OdbiorcaAdreshId=AO.adrh_Id " & NewLine(1)
                ' The warehouse filter is skipped when MagSrcDowolny() is true. Otherwise
                ' dok_MagId must be in the id list from MagSrcWybraneIdStr(). Both ends of the
                ' date range are inclusive in BETWEEN.
                s = s & "WHERE " + IIf(MagSrcDowolny(), "", "V.dok_MagId IN (" & MagSrcWybraneIdStr() & ") AND ") & "(V.dok_DataWyst BETWEEN " & dt2str(Me.GTOkres.DataOd, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrSQLCast) & " AND " & dt2str(Me.GTOkres.DataDo, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrSQLCast) & ") " & NewLine(1)
                ' WybraneId values not handled by a Case below add no status filter, so all
                ' statuses are listed.
                Select Case Me.cmbM_status.WybraneId
                    Case 1
                        ' A negative GTWersja accepts both realisation codes 0 and 5; the next
                        ' statement adds nothing in that case, because both its conditions need
                        ' GTWersja of 0 or more.
                        If Myconn.GTWersja < 0 Then s = s & " AND V.statusreal IN (0,5)"
                        ' Option 1 filters on statusreal 5 from GTWersja 2700 upward and on 0
                        ' from 0 to below it.
                        If Myconn.GTWersja >= 2700 Then s = s & " AND V.statusreal=5" Else If Myconn.GTWersja >= 0 Then s = s & " AND V.statusreal=0"
                    ' Options 2 and 3 each accept two statusreal codes: 1 or 3, and 2 or 4.
                    Case 2
                        s = s & " AND V.statusreal IN (1,3)"
                    Case 3
                        s = s & " AND V.statusreal IN (2,4)"
                End Select

                ' Deadline filter that compares the follow-up document's issue date (pow_DataWyst)
                ' with dok_TerminRealizacji, using today's date in place of either one when it is
                ' NULL.
                Select Case Me.cmbM_terminowe.WybraneId
                    Case 1
                        ' Kept when the follow-up is issued on or before the deadline. A deadline
                        ' of day 10 with a follow-up on day 8 gives DATEDIFF 2, which is kept.
                        ' With no follow-up yet, today's date is used, so such orders pass until
                        ' the deadline is past.
                        s = s & " AND DATEDIFF(dd, ISNULL(V.pow_DataWyst, GETDATE()), ISNULL(V.dok_TerminRealizacji, GETDATE())) >= 0"
                    Case 2
                        ' Mirror of option 1 with a strict comparison, so a follow-up issued
                        ' exactly on the deadline day (DATEDIFF 0) is not counted as late.
                        s = s & " AND DATEDIFF(dd, ISNULL(V.dok_TerminRealizacji, GETDATE()), ISNULL(V.pow_DataWyst, GETDATE())) > 0"
                End Select


                ' The reservation filter applies only to kind 1, matching the rezerwacja column,
                ' which is shown only for that kind.
                If Me.cmbM_rodzaj_src.WybraneId = 1 Then
                    Select Case Me.cmbM_Rezerwacja.WybraneId
                        Case 1 'Rezerwacja
                            s = s & " AND V.statusrez = 1"
                        Case 2
                            s = s & " AND V.statusrez = 0"
                    End Select
                End If
            Else
                ' This branch has no realisation data, so its stat codes come from dok_status: 0
                ' gives 1, 2 gives 2, 3 gives 3, and anything else gives 0.
                showrez = False
                ' For dok_typ 9 the counterparty name is replaced by the warehouse symbol and name
                ' taken from the sl_Magazyn join.
                s = "SELECT cast (0 as bit) as wybrany, CASE WHEN V.dok_status=0 THEN 1 WHEN V.dok_status=2 THEN 2 WHEN V.dok_status=3 THEN 3 ELSE 0 END as stat, cast (null as image) as status, V.dok_DataWyst, V.dok_NrPelny, V.dok_NrPelnyOryg, CASE WHEN V.dok_typ=9 THEN M.mag_symbol+' - '+M.mag_nazwa ELSE A.adrh_Nazwa END as adrh_Nazwa, A.adrh_symbol, V.dok_TerminRealizacji, " & NewLine(1)
                s = s & " CASE WHEN V.dok_WalutaKurs=0 THEN V.dok_WartNetto ELSE ROUND (V.dok_WartNetto/V.dok_WalutaKurs,2) END as dok_WartNetto, " & NewLine(1)
                s = s & " CASE WHEN V.dok_WalutaKurs=0 THEN V.dok_WartBrutto ELSE ROUND (V.dok_WartBrutto/V.dok_WalutaKurs,2) END as dok_WartBrutto, " & NewLine(1)
                s = s & " CASE WHEN V.dok_WalutaKurs=0 THEN V.zre_KwWartosc ELSE ROUND (V.zre_KwWartosc/V.dok_WalutaKurs,2) END as zre_KwWartosc, V.dok_Uwagi, K.kat_Nazwa, V.dok_Id, V.dok_RodzajOperacjiVat, " & NewLine(1)
                s = s & "  V.dok_Typ, V.dok_PodTyp, V.dok_DoDokNrPelny,  RTRIM (A.adrh_adres+' '+A.adrh_Miejscowosc) as adrh_Adres, V.dok_PlatnikId, V.dok_OdbiorcaId, V.dok_Waluta, V.dok_CenyTyp, V.dok_Status, V.dok_StatusEx, V.statusrez as rez, cast (null as image) as rezerwacja, " & NewLine(1)
                s = s & "  cast (null as image) as flw, ISNULL (FG.flg_Numer,-1) as flg_Numer , ISNULL (FG.flg_Text,'') as flg_Text, ISNULL (FW.flw_Komentarz,'') as flg_Komentarz, DATEDIFF(dd, ISNULL(V.dok_DataWyst, GETDATE()), ISNULL(V.dok_PlatTermin, V.dok_DataWyst)) as dok_PlatTerminDni, V.dok_KwGotowka, V.dok_KwKarta, V.dok_KwDoZaplaty, V.dok_KwKredyt, V.dok_KwPrzelew, V.dok_KartaId, V.dok_KredytId, " & NewLine(1)
                'adres odbiorcy
                s = s & "  AO.adrh_symbol as adrhO_Symbol, CASE WHEN V.dok_typ=9 THEN M.mag_symbol+' - '+M.mag_nazwa ELSE AO.adrh_Nazwa END as adrhO_Nazwa, RTRIM (AO.adrh_adres+' '+AO.adrh_Miejscowosc) as adrhO_Adres, V.dok_MagId " & NewLine(1)
                ' The warehouse join matches dok_OdbiorcaId against mag_id only for dok_Typ 9, so
                ' other types get NULL warehouse columns and keep the address names.
                s = s & "  FROM dbo.vwDok4ZamGrid V LEFT JOIN dbo.adr_Historia A ON V.dok_PlatnikAdreshId=A.adrh_Id LEFT JOIN dbo.sl_Magazyn M ON (V.dok_OdbiorcaId=M.mag_id AND V.dok_Typ=9) LEFT JOIN dbo.sl_kategoria K ON K.kat_id=V.dok_KatId LEFT JOIN fl_Wartosc FW ON (V.dok_Id=FW.flw_IdObiektu AND FW.flw_IdGrupyFlag = " & idGrupyFlag.ToString & ") LEFT JOIN fl__Flagi FG ON FW.flw_IdFlagi=FG.flg_Id " & NewLine(1)
                'adres odbiorcy
                s = s & "  LEFT JOIN dbo.adr_Historia AO ON V.dok_OdbiorcaAdreshId=AO.adrh_Id " & NewLine(1)
                ' Warehouse and date filters work the same way as in the first branch.
                s = s & "WHERE " + IIf(MagSrcDowolny(), "", "V.dok_MagId IN (" & MagSrcWybraneIdStr() & ") AND ") & " (V.dok_DataWyst BETWEEN " & dt2str(Me.GTOkres.DataOd, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrSQLCast) & " AND " & dt2str(Me.GTOkres.DataDo, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrSQLCast) & ") " & NewLine(1)
                ' The combo ids do not match the status values directly: 1 selects status 1, 2
                ' selects 3, 3 selects 0 and 4 selects 2. Any other id adds no filter.
                Select Case Me.cmbM_status.WybraneId
                    Case 1
                        s = s & " And V.dok_status=1"
                    Case 2
                        s = s & " And V.dok_status=3"
                    Case 3
                        s = s & " And V.dok_status=0"
                    Case 4
                        s = s & " And V.dok_status=2"
                End Select
            End If

            ' This reuses the src_dok_typ lookup behind typDokSrc, so the type filter and the flag
            ' group always refer to the same type.
            s = s & " And V.dok_typ=" & src_dok_typ(Me.cmbM_rodzaj_src.WybraneId - 1).ToString

            ' For kinds 8 and 13 only documents not yet linked to a follow-up document
            ' (dok_DoDokId NULL) are listed.
            If Me.cmbM_rodzaj_src.WybraneId = 8 Or Me.cmbM_rodzaj_src.WybraneId = 13 Then 'Dotyczy to obu wersji ROBOCZYCH
                s = s & " And V.dok_DoDokId Is NULL"
            End If


            ' Category filter: -1 adds nothing, 0 keeps documents without a category, and any
            ' other id is compared with dok_KatId.
            Select Case Me.cmbM_kategoria.WybraneId
                Case -1
                    'Nic ... Wszystkie
                Case 0 'Bez Kategorii
                    s = s & " And V.dok_KatId Is NULL"
                Case Else
                    s = s & " And V.dok_KatId=" & Me.cmbM_kategoria.WybraneId.ToString
            End Select

            ' Flag filter. The "none" and "any" options work inside group idGrupyFlag, while a
            ' specific flag id is matched through flw_IdFlagi alone.
            Select Case Me.cmbM_flaga.WybraneId
                Case -1
                    'Nic ... Wszystkie
                Case 0
                    'Bez Flagi
                    s = s & " And V.dok_id Not In (Select flw_IdObiektu FROM dbo.fl_Wartosc WHERE flw_IdGrupyFlag=" & idGrupyFlag.ToString & ") "
                ' This combo id selects documents carrying any flag of the group.
                Case 1999999999
                    'Dowolna Flaga
                    s = s & " And V.dok_id In (Select flw_IdObiektu FROM dbo.fl_Wartosc WHERE flw_IdGrupyFlag=" & idGrupyFlag.ToString & ") "
                Case Else
                    ' Every other id is treated as a flag id taken straight from the combo.
                    s = s & " And V.dok_id In (Select flw_IdObiektu FROM dbo.fl_Wartosc WHERE flw_IdFlagi=" & Me.cmbM_flaga.WybraneId.ToString & ") "
            End Select

            ' This fixed order decides which row counts as last when no document is reselected,
            ' unless a restored user sort changes the row order.
            s = s & " ORDER BY V.dok_DataWyst, V.dok_MagId, V.dok_Nr"

            'Wykonanie zapytania

            If sql_Select(Myconn.SqlConn, True, Me.DTDok, s, "Błąd odczytu dokumentów źródłowych", Nothing, 1500, Nothing) AndAlso Me.DTDok.Columns.Count > 0 Then
                ' This runs only when the query succeeded and returned columns. On failure the old
                ' grid contents stay and only the focus call below runs.
                Me.DGVdane.DataSource = Me.DTDok

                ' Every column generated from the query starts hidden and read-only; only the
                ' columns set up below become visible. This keeps ids and helper fields out of
                ' view.
                For Each c As DataGridViewColumn In Me.DGVdane.Columns
                    c.Visible = False
                    c.ReadOnly = True
                Next c

                ' With Fill mode, columns that are not set to AutoSizeMode None share the free
                ' width in proportion to their FillWeight.
                Me.DGVdane.AutoSizeColumnsMode = Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill

                ' wybrany is the check column, and the only one the user can edit.
                Me.DGVdane.Columns("wybrany").HeaderText = "Zaznacz"
                Me.DGVdane.Columns("wybrany").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("wybrany").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                ' This must come after the loop above, which made every column read-only.
                Me.DGVdane.Columns("wybrany").ReadOnly = False
                Me.DGVdane.Columns("wybrany").Visible = True
                Me.DGVdane.Columns("wybrany").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                Me.DGVdane.Columns("wybrany").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("wybrany").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                Me.DGVdane.Columns("wybrany").Width = 50
                Me.DGVdane.Columns("wybrany").DisplayIndex = 0

                ' Narrow fixed-width image column that shows the status icon.
                Me.DGVdane.Columns("status").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("status").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("status").HeaderText = "S"
                Me.DGVdane.Columns("status").Visible = True
                ' NullValue Nothing makes empty image cells draw blank instead of the default
                ' missing-image picture.
                Me.DGVdane.Columns("status").DefaultCellStyle.NullValue = Nothing
                Me.DGVdane.Columns("status").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                Me.DGVdane.Columns("status").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("status").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                Me.DGVdane.Columns("status").Width = 30
                Me.DGVdane.Columns("status").DisplayIndex = 1

                Me.DGVdane.Columns("rezerwacja").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("rezerwacja").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("rezerwacja").HeaderText = "R"
                ' showrez is also true for kind 2, so the extra check limits this column to kind
                ' 1, where the reservation filter applies.
                Me.DGVdane.Columns("rezerwacja").Visible = showrez AndAlso Me.cmbM_rodzaj_src.WybraneId = 1
                Me.DGVdane.Columns("rezerwacja").DefaultCellStyle.NullValue = Nothing
                Me.DGVdane.Columns("rezerwacja").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                Me.DGVdane.Columns("rezerwacja").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("rezerwacja").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                Me.DGVdane.Columns("rezerwacja").Width = 30
                Me.DGVdane.Columns("rezerwacja").DisplayIndex = 2

                ' Fixed-width date column; the format string controls how the date is shown,
                ' whatever the regional settings.
                Me.DGVdane.Columns("dok_DataWyst").HeaderText = "Data wystawienia"
                Me.DGVdane.Columns("dok_DataWyst").DefaultCellStyle.Format = "yyyy/MM/dd"
                Me.DGVdane.Columns("dok_DataWyst").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_DataWyst").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_DataWyst").DisplayIndex = 3
                Me.DGVdane.Columns("dok_DataWyst").Visible = True
                Me.DGVdane.Columns("dok_DataWyst").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                Me.DGVdane.Columns("dok_DataWyst").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_DataWyst").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                Me.DGVdane.Columns("dok_DataWyst").Width = 75


                ' This and the next few columns have no fixed width and take their share of the
                ' fill width through FillWeight.
                Me.DGVdane.Columns("dok_NrPelny").HeaderText = "Numer dokumentu"
                Me.DGVdane.Columns("dok_NrPelny").DisplayIndex = 4
                Me.DGVdane.Columns("dok_NrPelny").Visible = True
                Me.DGVdane.Columns("dok_NrPelny").FillWeight = 80
                Me.DGVdane.Columns("dok_NrPelny").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_NrPelny").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

                Me.DGVdane.Columns("dok_NrPelnyOryg").HeaderText = "Numer oryg."
                Me.DGVdane.Columns("dok_NrPelnyOryg").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
                Me.DGVdane.Columns("dok_NrPelnyOryg").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_NrPelnyOryg").DisplayIndex = 5
                Me.DGVdane.Columns("dok_NrPelnyOryg").FillWeight = 80
                Me.DGVdane.Columns("dok_NrPelnyOryg").Visible = True

                ' The header covers both cases from the query: a contractor name, or a warehouse
                ' for dok_typ 9.
                Me.DGVdane.Columns("adrh_Nazwa").HeaderText = "Kontrahent/Magazyn"
                Me.DGVdane.Columns("adrh_Nazwa").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
                Me.DGVdane.Columns("adrh_Nazwa").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("adrh_Nazwa").DisplayIndex = 6
                Me.DGVdane.Columns("adrh_Nazwa").Visible = True
                Me.DGVdane.Columns("adrh_Nazwa").FillWeight = 180

                Me.DGVdane.Columns("adrh_Symbol").HeaderText = "Symbol"
                Me.DGVdane.Columns("adrh_Symbol").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
                Me.DGVdane.Columns("adrh_Symbol").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("adrh_Symbol").DisplayIndex = 7
                Me.DGVdane.Columns("adrh_Symbol").Visible = True
                Me.DGVdane.Columns("adrh_Symbol").FillWeight = 100

                ' The deadline column is shown only for kinds 1 and 2, the only ones whose query
                ' has the deadline filters.
                Me.DGVdane.Columns("dok_TerminRealizacji").HeaderText = "Termin realizacji"
                Me.DGVdane.Columns("dok_TerminRealizacji").DefaultCellStyle.Format = "yyyy/MM/dd"
                Me.DGVdane.Columns("dok_TerminRealizacji").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_TerminRealizacji").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_TerminRealizacji").DisplayIndex = 8
                ' Hidden for other kinds but still in the data.
                Me.DGVdane.Columns("dok_TerminRealizacji").Visible = showrez
                Me.DGVdane.Columns("dok_TerminRealizacji").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                Me.DGVdane.Columns("dok_TerminRealizacji").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_TerminRealizacji").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                Me.DGVdane.Columns("dok_TerminRealizacji").Width = 75

                ' IIf evaluates both texts and returns an Object that becomes the header text.
                ' Kinds 1 and 2 call the gross amount the order value.
                Me.DGVdane.Columns("dok_WartBrutto").HeaderText = IIf(showrez, "Wart.zamówienia (waluta)", "Wart. brutto (waluta)")
                Me.DGVdane.Columns("dok_WartBrutto").DefaultCellStyle.Format = "###,###,###,##0.00"
                Me.DGVdane.Columns("dok_WartBrutto").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
                Me.DGVdane.Columns("dok_WartBrutto").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_WartBrutto").Visible = True
                Me.DGVdane.Columns("dok_WartBrutto").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                Me.DGVdane.Columns("dok_WartBrutto").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_WartBrutto").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                Me.DGVdane.Columns("dok_WartBrutto").Width = 95

                ' The value columns swap places. Orders show gross at 9 and realised at 10, while
                ' other documents show net at 9 and gross at 10.
                If showrez Then

                    Me.DGVdane.Columns("dok_WartBrutto").DisplayIndex = 9
                    Me.DGVdane.Columns("zre_KwWartosc").HeaderText = "Zrealizowano (waluta)"
                    Me.DGVdane.Columns("zre_KwWartosc").DefaultCellStyle.Format = "###,###,###,##0.00"
                    Me.DGVdane.Columns("zre_KwWartosc").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
                    Me.DGVdane.Columns("zre_KwWartosc").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                    Me.DGVdane.Columns("zre_KwWartosc").DisplayIndex = 10
                    Me.DGVdane.Columns("zre_KwWartosc").Visible = True
                    Me.DGVdane.Columns("zre_KwWartosc").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                    Me.DGVdane.Columns("zre_KwWartosc").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
                    Me.DGVdane.Columns("zre_KwWartosc").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                    Me.DGVdane.Columns("zre_KwWartosc").Width = 110

                Else
                    ' For non-order kinds the net value takes the place that the realised amount
                    ' has for orders.
                    Me.DGVdane.Columns("dok_WartNetto").HeaderText = "Wart. Netto (waluta)"
                    Me.DGVdane.Columns("dok_WartNetto").DefaultCellStyle.Format = "###,###,###,##0.00"
                    Me.DGVdane.Columns("dok_WartNetto").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
                    Me.DGVdane.Columns("dok_WartNetto").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                    Me.DGVdane.Columns("dok_WartNetto").DisplayIndex = 9
                    Me.DGVdane.Columns("dok_WartNetto").Visible = True
                    Me.DGVdane.Columns("dok_WartNetto").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                    Me.DGVdane.Columns("dok_WartNetto").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
                    Me.DGVdane.Columns("dok_WartNetto").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                    Me.DGVdane.Columns("dok_WartNetto").Width = 110

                    Me.DGVdane.Columns("dok_WartBrutto").DisplayIndex = 10
                End If

                ' Runs after both branches, so the gross column always ends up right-aligned at
                ' width 110, replacing the width and alignment set earlier.
                Me.DGVdane.Columns("dok_WartBrutto").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                Me.DGVdane.Columns("dok_WartBrutto").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
                Me.DGVdane.Columns("dok_WartBrutto").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                Me.DGVdane.Columns("dok_WartBrutto").Width = 110

                ' Currency column placed after the value columns.
                Me.DGVdane.Columns("dok_Waluta").HeaderText = "Waluta"
                Me.DGVdane.Columns("dok_Waluta").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_Waluta").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_Waluta").DisplayIndex = 12
                Me.DGVdane.Columns("dok_Waluta").Visible = True
                Me.DGVdane.Columns("dok_Waluta").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                Me.DGVdane.Columns("dok_Waluta").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                Me.DGVdane.Columns("dok_Waluta").Width = 50


                Me.DGVdane.Columns("dok_Uwagi").HeaderText = "Uwagi"
                Me.DGVdane.Columns("dok_Uwagi").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_Uwagi").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("dok_Uwagi").DisplayIndex = 13
                Me.DGVdane.Columns("dok_Uwagi").Visible = True
                Me.DGVdane.Columns("dok_Uwagi").FillWeight = 110

                Me.DGVdane.Columns("kat_Nazwa").HeaderText = "Kategoria"
                Me.DGVdane.Columns("kat_Nazwa").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("kat_Nazwa").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                Me.DGVdane.Columns("kat_Nazwa").DisplayIndex = 14
                Me.DGVdane.Columns("kat_Nazwa").Visible = True
                Me.DGVdane.Columns("kat_Nazwa").FillWeight = 55


                ' The konf.VBool5 setting switches the flag icon column and the flag controls
                ' lb_flaga and lk_flaga together.
                If konf.VBool5 Then
                    Me.DGVdane.Columns("flw").HeaderText = "FW"
                    Me.DGVdane.Columns("flw").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                    Me.DGVdane.Columns("flw").HeaderCell.Style.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                    Me.DGVdane.Columns("flw").DisplayIndex = 15
                    Me.DGVdane.Columns("flw").Visible = True
                    Me.DGVdane.Columns("flw").DefaultCellStyle.NullValue = Nothing
                    Me.DGVdane.Columns("flw").AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
                    Me.DGVdane.Columns("flw").DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                    Me.DGVdane.Columns("flw").Resizable = Windows.Forms.DataGridViewTriState.NotSet
                    Me.DGVdane.Columns("flw").Width = 35
                    lb_flaga.Visible = True
                    lk_flaga.Visible = True
                Else
                    lb_flaga.Visible = False
                    lk_flaga.Visible = False
                End If

                ' The click handler is called after binding, so the active filter buffer works on
                ' the freshly loaded rows.
                If Me.Panel_F8.Visible AndAlso (Me.bt_left_filtr_ok.ImageIndex = 2) Then
                    'Bufor filtrów jest aktywny
                    bt_left_filtr_ok_Click(Nothing, Nothing)
                End If

                ' Restoring the sort by name may fail, for example when the column is missing from
                ' the new result. The exception is ignored and the rows stay in query order.
                Try
                    If Not String.IsNullOrEmpty(SortColumnName) Then
                        Dim col As DataGridViewColumn = Me.DGVdane.Columns(SortColumnName)
                        Me.DGVdane.Sort(col, SortDirection)
                    End If
                Catch ex As Exception
                End Try

                ' The saved document is looked up by dok_id after sorting and filtering. If it is
                ' no longer among the rows, the current cell is left as the binding set it.
                If currDokID > 0 Then
                    'Przywrócenie ustawień
                    For Each r As DataGridViewRow In Me.DGVdane.Rows
                        ' Only the first matching row is used; moving the current cell also
                        ' scrolls it into view.
                        If r.Cells("dok_id").Value = currDokID Then
                            Me.DGVdane.CurrentCell = r.Cells("wybrany")
                            Exit For
                        End If
                    Next r

                ElseIf Me.DGVdane.Rows.Count > 0 AndAlso Not IsDBNull(Me.DGVdane.Rows(Me.DGVdane.Rows.Count - 1)) AndAlso Not IsDBNull(Me.DGVdane.Rows(Me.DGVdane.Rows.Count - 1).Cells("wybrany")) Then

                    ' Without a saved document the last row in display order becomes current.
                    Me.DGVdane.CurrentCell = Me.DGVdane.Rows(Me.DGVdane.Rows.Count - 1).Cells("wybrany")
                End If
            End If
            ' The grid takes focus after every reload, even when the query failed.
            Me.DGVdane.Focus()
        End If
    End Sub

End Class
