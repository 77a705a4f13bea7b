Imports System.IO
Imports Wspolne_RALSAZA

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub MnuPoprawDok_Click(sender As Object, e As EventArgs) Handles MnuPoprawDok.Click
        pokaz_dokument(False)
        ' The list is reloaded after editing so the grid reflects changes made in the document
        ' window.
        ReloadZamowienia(False, True)
    End Sub


    Private Sub bt_LPCPa_Click(sender As Object, e As EventArgs) Handles bt_LPCPa.Click
        'Paragon wymaga podania Numeru kasowego
        ZrealizujSeryjnie(4, "0")
    End Sub

    Private Sub bt_LPCFs_Click(sender As Object, e As EventArgs) Handles bt_LPCFs.Click
        ZrealizujSeryjnie(1, "")
    End Sub

    Private Sub bt_LPCWz_Click(sender As Object, e As EventArgs) Handles bt_LPCWz.Click
        ZrealizujSeryjnie(5, "")
    End Sub

    Private Sub DGVdane_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGVdane.CellMouseClick
        If PrgInit AndAlso e.RowIndex >= 0 Then
            ' Only clicks in column 0 change the selection. Header clicks (RowIndex -1) and clicks
            ' before PrgInit is set are ignored.
            If e.ColumnIndex = 0 Then
                DGVdane_UstawWybrane(True, True)
            End If
        End If
    End Sub

    Private Sub OdwróćWybraneToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OdwróćWybraneToolStripMenuItem1.Click
        OdwróćWybraneToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Sub OdwróćWszystkieToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OdwróćWszystkieToolStripMenuItem1.Click
        OdwróćWszystkieToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Function zliczsubiekty() As Integer
        Dim ilosc As Integer
        ilosc = 0
        For Each proc As Process In Process.GetProcesses()
            ' The name match ignores case and surrounding spaces, but the process name must be
            ' exactly "subiekt".
            If (proc.ProcessName.Trim.ToUpper = "subiekt".ToUpper) Then
                ilosc = ilosc + 1
            End If
        Next
        Return (ilosc)
    End Function


    Friend Sub load_flagi_combo()

        If konf.VBool5 Then
            Dim typDokSrc As Integer
            Dim idGrupyFlag As Integer
            Dim dodawanieOK As Boolean = True

            cmbM_flaga.Czysc()
            ' 1999999999 is the id of the catch-all "any flag" entry. It sits first, ahead of the
            ' database flags.
            cmbM_flaga.Dodaj("(jakakolwiek falga)", 1999999999, False, Nothing)

            If cmbM_rodzaj_src.WybraneId > 0 Then
                ' WybraneId is 1-based, so id 1 reads src_dok_typ(0).
                typDokSrc = src_dok_typ(cmbM_rodzaj_src.WybraneId - 1)
                If typDokSrc > 21 Then
                    idGrupyFlag = -1
                Else
                    idGrupyFlag = relacja_dok_typ_fl_grupy(typDokSrc)
                End If

                ' The flag list depends on the chosen source kind. Kinds whose type code is above
                ' 21 query group -1, and kinds at or below 21 take their group from
                ' relacja_dok_typ_fl_grupy. If nothing is chosen (WybraneId 0), only the catch-all
                ' entry is added.
                If sql_Select(Myconn.SqlConn, True, DtFlagi, "SELECT flg_id, flg_Numer, flg_IdGrupy, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=" & idGrupyFlag.ToString & " ORDER BY flg_Text", "Bład odczytu danych falg", Nothing, 1500, Nothing) Then
                    For Each row As DataRow In DtFlagi.Rows
                        ' Once Dodaj returns False, dodawanieOK stays False and the remaining rows are
                        ' skipped. The icon index is flg_Numer Mod 100, so flag number 205 uses
                        ' FlagaImage(5). FlagaImage(100) is never picked here.
                        If dodawanieOK Then dodawanieOK = cmbM_flaga.Dodaj(row.Item("flg_Text"), row.Item("flg_id"), False, FlagaImage(row.Item("flg_Numer") Mod 100))
                    Next
                End If
            End If
            cmbM_flaga.WybierzDowolny()
        End If

    End Sub

    Private Sub cmbM_rodzaj_src_Changed()
        If Me.PrgInit = True Then
            cmbM_rodzaj_src_Changed_ReloadAsk(True)
        End If
    End Sub
    Private Sub cmbM_rodzaj_src_Changed_ReloadAsk(ReloadGrid As Boolean)
        ' PrgInit is cleared while the combos are refilled, so their change handlers do not reload
        ' the grid halfway. It is restored before the optional reload.
        Dim sPrgInit As Boolean = Me.PrgInit
        Me.PrgInit = False

        load_flagi_combo()
        ' Kinds 1 and 2 use completion statuses and the on-time filter. Every other kind gets the
        ' other status set, and its on-time filter is reset because the control is hidden.
        If cmbM_rodzaj_src.WybraneId = 1 Or cmbM_rodzaj_src.WybraneId = 2 Then
            cmbM_status.Czysc()
            cmbM_status.Dodaj(New String() {"niezrealizowane", "zrealizowane częściowo", "zrealizowane"}, 1, -2)
            cmbM_status.WybierzDowolny()

            ch_OznaczZrealizowane.Visible = True
            lk_Terminowe.Visible = True
            lb_terminowe.Visible = True
            ch_OznaczZrealizowane.Enabled = True
        Else
            cmbM_status.Czysc()
            cmbM_status.Dodaj(New String() {"wywołany", "odłożony", "wycofany", "unieważniony"}, 1, -2)
            cmbM_terminowe.WybierzDowolny()

            ch_OznaczZrealizowane.Visible = False
            lk_Terminowe.Visible = False
            lb_terminowe.Visible = False
            ch_OznaczZrealizowane.Enabled = False

            cmbM_status.WybierzDowolny()
        End If

        ' Reservation is offered only for kind 1. For other kinds it is reset to "any" so a hidden
        ' filter cannot narrow the list.
        If cmbM_rodzaj_src.WybraneId = 1 Then
            lk_Rezerwacja.Visible = True
            lb_Rezerwacja.Visible = True
        Else
            lk_Rezerwacja.Visible = False
            lb_Rezerwacja.Visible = False

            cmbM_Rezerwacja.WybierzDowolny()
        End If

        Me.PrgInit = sPrgInit

        If ReloadGrid Then ReloadZamowienia(True, False)
    End Sub

    ''' <summary>
    ''' FlagaImage, RezerwacjaImage and StatusImage are not allocated here. They must already hold
    ''' at least 101, 2 and 11 slots. If a resource is missing, its array is left as it was.
    ''' </summary>
    Sub LoadFlaga()
        Dim i As Integer
        Dim ramka As Rectangle

        Dim PasekFlag As Bitmap = BitmapFromResource("ZamowieniaGT.flagi.bmp")
        Dim PasekStatusow As Bitmap = BitmapFromResource("ZamowieniaGT.statusy.bmp")
        Dim PasekRezerwacji As Bitmap = BitmapFromResource("ZamowieniaGT.sgt_dokZKRez.bmp")


        If PasekFlag IsNot Nothing Then
            ' Slot 0 is a plain white 20x15 image, used for flag number 0 or any multiple of 100.
            FlagaImage(0) = New Bitmap(20, 15)
            Dim t As Graphics = Graphics.FromImage(FlagaImage(0))
            t.FillRectangle(New SolidBrush(System.Drawing.Color.White), 0, 0, 20, 15)
            t.Dispose()
            For i = 1 To 100
                FlagaImage(i) = New Bitmap(20, 15)
                t = Graphics.FromImage(FlagaImage(i))
                ' Flag i is cut from x = i*20 of the strip, so flag 3 comes from x 60..79. The
                ' first 20 pixels of the strip are never used.
                ramka = New Rectangle(i * 20, 0, 20, 15)
                t.DrawImage(PasekFlag, 0, 0, ramka, GraphicsUnit.Pixel)
                t.Dispose()
            Next
        End If

        If PasekRezerwacji IsNot Nothing Then
            ' Magenta becomes transparent before slicing, so both 15x15 reservation icons inherit
            ' it.
            PasekRezerwacji.MakeTransparent(Color.Magenta)
            For i = 0 To 1
                RezerwacjaImage(i) = New Bitmap(15, 15)
                Dim r As Graphics = Graphics.FromImage(RezerwacjaImage(i))
                ramka = New Rectangle(i * 15, 0, 15, 15)
                r.DrawImage(PasekRezerwacji, 0, 0, ramka, GraphicsUnit.Pixel)
                r.Dispose()
            Next
        End If

        If PasekStatusow IsNot Nothing Then
            For i = 0 To 10
                StatusImage(i) = New Bitmap(15, 15)
                Dim s As Graphics = Graphics.FromImage(StatusImage(i))
                ' Status i is cut from x = i*15, so status 10 comes from x 150..164.
                ramka = New Rectangle(i * 15, 0, 15, 15)
                s.DrawImage(PasekStatusow, 0, 0, ramka, GraphicsUnit.Pixel)
                s.Dispose()
            Next
        End If


    End Sub

    Private Function BitmapFromResource(nazwa As String) As Bitmap
        Dim ret As Bitmap = Nothing
        Dim strm As IO.Stream
        Try
            ' The stream is not closed, because Bitmap.FromStream needs it open while the bitmap
            ' is in use. Returns Nothing when the resource is absent or cannot be decoded.
            strm = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(nazwa)
            If strm IsNot Nothing Then ret = Bitmap.FromStream(strm)
        Catch ex As Exception
            ret = Nothing
        End Try
        Return (ret)
    End Function

    Private Sub DrukujListęToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DrukujListęToolStripMenuItem.Click
        drukuj(False)
    End Sub
    Private Sub PodglądwydrukuListyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PodglądwydrukuListyToolStripMenuItem.Click
        drukuj(True)
    End Sub
    Sub drukuj(preview As Boolean)
        Dim prt As DataGridPrinter = New DataGridPrinter(Me.DGVdane)
        prt.TitleForeColor = Color.Black
        prt.TitleFont = New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point)
        ' Page settings are applied only for preview. Direct printing uses the printer defaults.
        If preview Then Call prt.SetPageSettings(False)
        prt.CenterOnPage = False

        ' The title shows the period currently chosen in GTOkres.
        prt.Title = "Lista dokumentów z okresu: " & dt2str(GTOkres.DataOd, Daty2StrEnum.Dt2StrPolska) & " - " & dt2str(GTOkres.DataDo, Daty2StrEnum.Dt2StrPolska)
        prt.ProgressBar = Nothing
        prt.Print(IIf(preview, System.Drawing.Printing.PrintAction.PrintToPreview, System.Drawing.Printing.PrintAction.PrintToPrinter))
        prt = Nothing
    End Sub

    Private Sub cmbM_rodzaj_Changed()
        If Me.PrgInit = True Then
            ustaw_znacznik_gen_mm()
        End If
    End Sub

    Public Class ParametryDokumentu
        Public DokTyp As Integer = -1 'typ dokumętu docelowego (1=FS, 4=PA...)
        Public DokPTyp As Integer = -1 'podtyp dokumętu docelowego (0=normalny,1=Faktura VAT, 2=Faktura proforma)
        Public DokRodzajZamGT As Integer = -1 'rodzaj zamówienia GT :-) (0 lub 10=z preliminarza)
        Public WymagaNrZakup As Boolean = False 'czy dokument ma pyytać o nr. zakupu
        Public JestFormaPlatnosci As Byte = 1 ' 0-brk, 1-z_src, 2-zawsze
        Public JestKontrahent As Boolean = True 'true=wybór kontrahenta dostawcy
        Public WzorzecTyp As Integer = -1  'typ wzorca dla zamównia
        Public TypyPolaWlasnego As New List(Of Integer)
        Public FlagaTyp As Integer = -1 'struktura flag
        Public Mnemonik As String = ""
        Public RealizacjaPLN As Boolean = False 'czi mozna zrealizowaś  ewaluta na PLN
        Public FiskalizacjaDostepna As Boolean = False 'czy dokument można fiskalizować (lista drukarek fiskalnych)
        Public RodzajCeny As Integer = -1 'domyślny rodzaj ceny
        Public WCenaDokDst As Integer = -1 'wymagania dla ceny dok. docel.
        Public WKhId As Integer = -1  'wymagania dla odbiorcy (ktora strona pytac)
        Public WOdbId As Integer = -1   'wymagania dla odbiorcy (ktora strona pytac)
        Public WOdbCesja As Boolean = False   'wymagania dla odbiorcy (ktora strona pytac)
        Public WKhPoleWlasne As String = "" 'wymagania dla coby zaznaczyć
        Public WOdbPoleWlasne As String = "" 'wymagania dla coby zaznaczyć
        ''' <summary>
        ''' Declared without a type, so it is Object, as is WFormaPlatnosciId.
        ''' </summary>
        Public WFormaPlatnosci = -1 'co wstawić z dok. źródłowego zamiast brakującej formy płatności
        Public WFormaPlatnosciId
        Public WFormaPlatnosciTerminDni As Integer = 0
        Public WKategoriaId As Integer = -1 'wymagania dla kategorii
        Public WDrukarka As String = "" 'nazwa drukarki fiskalnej
        Public WWzorzecWydrukuId As Integer = -1
        Public WIloscKopii As Integer = 0
        Public WNieDrukujPowiazanych As Boolean = True 'czy powiązane doukmenty (np. drugi i kolejny wydr,)
        Public WFiskalnaId As Integer = -1
        Public WFlagaDst As String = "" 'co wstawić jako falgę dokumentu
        Public WFlagaSrc As String = "" 'co wstawić jako falgę dokumentu
        Public WStatus As Integer = -1 'co status dokumentu
        Public WUwagiPrzenos As Boolean = True 'czy przenosić całe uwagi z dokumentu źródłowego dostepne tylko jako jeden zapis
        Public WUwagiNumeryPrzenos As Boolean = False 'czy przenosić numery pozycji uwag a ńiekoniecznie treść
        Public WBladPrzerwij As Boolean = False
        Public WStatusBrak As Integer = 1 'a sprawdza brakujacy jeden sklp, 0=gdy brak nie realizuj ale kontynuuj inne, 1-gdy którego brak to nie realizuj wielu pil można realizowac zamn. czy brakiem czy jest tylko jedno mozliwe
        ''' <summary>
        ''' 1/1/1900 is the default date when no document date has been set.
        ''' </summary>
        Public WDataDok As Date = #1/1/1900#
        Public JestGotowka As Boolean = True
        Public JestPrzelew As Boolean = True
        Public JestKredyt As Boolean = True
        Public JestTermin As Boolean = True
        Public JestKarta As Boolean = True
        Public EdytujPoZapisie As Boolean = False 'czy po zapisie wywolac okno dokumentu by je edycji!
        Public ZmienPozVATId As Integer = -1 'czy zmieniac ID klasyfikacji VAT dodawanych pozycji
        Public PytajOknoDrukujPoZapisie As Boolean = False
    End Class
    Public Structure sKursWaluty
        Dim Kurs As Decimal
        Dim LiczbaJednostek As Decimal
        Dim WynikOperacji As Boolean
    End Structure
End Class
