' Copies a source trade document into a new destination document and saves it, driven by two
' ParametryDokumentu sets: DokParSrc describes the source type, and DokParDst holds the target
' settings. The target is the class-level oDokDst, which the caller must have created beforehand.
' The steps run in a fixed order: header, currency, VAT transaction data, price mode, positions,
' remarks, category, status, recalculation, payment split, then a simulated save and a real save
' or interactive edit, and finally flags on both documents. The caller gets a message string and
' the ByRef WynikDokOK success flag.
Imports System.Windows.Forms

Imports System.Data
Imports System.Data.SqlClient
Imports System.Management
Imports InsERT

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' MMWstepny marks a preliminary MM transfer: it skips the customer, VAT-transaction, payment
    ''' and flag steps, and forces PLN and net prices. ZKZrealizowane lets a source of Typ 16 be
    ''' marked as realised after success. An empty return with WynikDokOK True means full success; a
    ''' non-empty return with WynikDokOK True carries non-fatal warnings.
    ''' </summary>
    Private Function PrzepiszDokument(ByRef oDokSrc As InsERT.SuDokument, ByVal KhId As Integer, ByVal OdbId As Integer, ByVal AdresDostawyId As Integer, _
                                      ByVal DokParDst As ParametryDokumentu, ByVal DokParSrc As ParametryDokumentu, ByVal MMWstepny As Boolean, _
                                      ByRef WynikDokOK As Boolean, ByVal ZKZrealizowane As Boolean) As String
        ' Collects warnings during the run. The outer Catch overwrites it with the formatted error
        ' text.
        Dim bladPrzep As String = ""
        Dim oPozDst As SuPozycja
        ' Conversion factors applied to every copied price. They stay 1 unless the source currency
        ' must be converted into PLN.
        Dim KursDokument, JednostkiDokument As Decimal
        Dim KursTemp As sKursWaluty

        ' Price mode used by the position loop: 0 copies net prices, 1 copies gross prices.
        Dim WalCenaBrutto As Byte = 0
        Dim Uwagi As String = ""
        Dim tmpLp As Integer
        Dim tmpPlatProc, tmpPlatProcKarta As Decimal
        Dim tmpPlatProcTermin, tmpPlatProcPrzelew, tmpPlatProcKredyt As Decimal
        Dim Tdni As Integer
        ' A single table that sql_Select reuses for both flag lookups near the end.
        Dim dtTemp As System.Data.DataTable = New System.Data.DataTable

        Try
            ' Both factors are reset to 1 so that the position loop copies prices unchanged unless
            ' the PLN conversion branch below replaces them.
            KursDokument = 1.0
            JednostkiDokument = 1.0
            oDokDst.DataWystawienia = DokParDst.WDataDok
            '==2019_04_03===Ustawianie kontrahenta====================
            If Not MMWstepny Then
                If DokParDst.JestKontrahent Then
                    ' Zero or negative ids leave whatever values oDokDst already holds.
                    If KhId > 0 Then oDokDst.KontrahentId = KhId
                    If OdbId > 0 Then oDokDst.OdbiorcaId = OdbId
                    If AdresDostawyId > 0 Then oDokDst.AdresDostawyId = AdresDostawyId
                    '==2019_05_30=Płatność za odbiorcę ============
                    If DokParDst.WOdbCesja AndAlso _
                        oDokDst.Typ = 2 AndAlso _
                        oDokDst.KontrahentId <> oDokDst.OdbiorcaId Then oDokDst.CesjaPlatnosciNaOdbiorce = True
                End If
            End If

            '==2019_04_03===Ustawianie kursu i waluty=================
            If DokParDst.RealizacjaPLN OrElse MMWstepny Then
                ' The destination is forced to PLN at rate 1 per 1 unit. The source's foreign
                ' prices are then converted through KursDokument and JednostkiDokument in the
                ' position loop.
                oDokDst.WalutaSymbol = "PLN"
                oDokDst.WalutaKurs = 1
                oDokDst.WalutaLiczbaJednostek = 1
                'Zapisuję realizację wg przeliczenia z zamówienia
                If oDokSrc.WalutaSymbol <> "PLN" Then
                    ' The rate is looked up with the source's type and subtype at the
                    ' destination's issue date. For example, a rate of 4.30 per 1 unit turns a
                    ' price of 10.00 into 43.00. A rate quoted per 100 units divides the result by
                    ' 100.
                    KursTemp = PodajKursWaluty(DokParSrc.DokTyp, DokParSrc.DokPTyp, oDokSrc.WalutaSymbol, oDokDst.DataWystawienia)
                    KursDokument = KursTemp.Kurs
                    JednostkiDokument = KursTemp.LiczbaJednostek
                    ' A zero unit count would make the price division in the loop fail, so it
                    ' falls back to 1.
                    If JednostkiDokument = 0 Then JednostkiDokument = 1
                End If
            Else
                ' The destination keeps the source currency, and KursDokument stays 1, so prices
                ' are copied unchanged in that currency.
                oDokDst.WalutaSymbol = oDokSrc.WalutaSymbol   ' rozliczenie będzie wg kursu jaka jest nowym dokumencie (powinno być takie samo jak na ZK)
                If oDokSrc.WalutaSymbol <> "PLN" Then
                    Try
                        ' If fetching the rate from the document parameters throws, the rate is
                        ' taken from PodajKursWaluty instead. Each field is overwritten only by a
                        ' non-zero value.
                        oDokDst.PobierzKursWalutyWgParametrow()
                    Catch ex As Exception
                        KursTemp = PodajKursWaluty(DokParSrc.DokTyp, DokParSrc.DokPTyp, oDokSrc.WalutaSymbol, oDokDst.DataWystawienia)
                        If KursTemp.Kurs <> 0 Then oDokDst.WalutaKurs = KursTemp.Kurs
                        If KursTemp.LiczbaJednostek <> 0 Then oDokDst.WalutaLiczbaJednostek = KursTemp.LiczbaJednostek
                    End Try
                End If
            End If

            '==2020_01_27=rodzaj transakcji VAT==============
            If RodzajDokTransakcjaVATSPrzed.Contains(DokParSrc.DokTyp * 65536 + DokParSrc.DokPTyp) AndAlso
               RodzajDokTransakcjaVATSPrzed.Contains(DokParDst.DokTyp * 65536 + DokParDst.DokPTyp) AndAlso
               Not MMWstepny Then
                ' Runs only when both the source and destination type keys are in
                ' RodzajDokTransakcjaVATSPrzed. The key is DokTyp * 65536 + DokPTyp, so type 2
                ' subtype 1 gives 131073.
                Try
                    'od wersji GT 13.00 wprowadzono (formatka zwykle dokumenty) tutaj mozna dać sprawdzenie wersji dla nowych pól
                    '13.00 -        TransakcjaRodzajOperacjiVat  
                    '13.50 od buildu 10047:  dodanie obsługi pól WSTO (czyli TransakcjaKod ) 
                    '13.80 - number transportu
                    If Not IsDBNull(oDokSrc.TransakcjaRodzajOperacjiVat) Then
                        oDokDst.TransakcjaRodzajOperacjiVat = oDokSrc.TransakcjaRodzajOperacjiVat
                    End If
                    If Not IsDBNull(oDokSrc.TransakcjaKod) Then
                        oDokDst.TransakcjaKod = oDokSrc.TransakcjaKod
                    End If
                    ' The WSTO fields are only touched when Myconn.GTWersja is at least 6700. Ids
                    ' are copied only when positive, and the text only when non-empty.
                    If Myconn.GTWersja >= 6700 Then
                        If Not IsDBNull(oDokSrc.WSTOPanstwoKonsumentaId) AndAlso oDokSrc.WSTOPanstwoKonsumentaId > 0 Then
                            oDokDst.WSTOPanstwoKonsumentaId = oDokSrc.WSTOPanstwoKonsumentaId
                        End If
                        If Not IsDBNull(oDokSrc.WSTOPanstwoRozpoczeciaWysylkiId) AndAlso oDokSrc.WSTOPanstwoRozpoczeciaWysylkiId > 0 Then
                            oDokDst.WSTOPanstwoRozpoczeciaWysylkiId = oDokSrc.WSTOPanstwoRozpoczeciaWysylkiId
                        End If
                        If Not IsDBNull(oDokSrc.WSTOInformacjeDodatkowe) AndAlso Not String.IsNullOrEmpty(oDokSrc.WSTOInformacjeDodatkowe) Then

                            oDokDst.WSTOInformacjeDodatkowe = oDokSrc.WSTOInformacjeDodatkowe
                        End If

                        If Not IsDBNull(oDokSrc.TransakcjaKod) Then
                            oDokDst.TransakcjaKod = oDokSrc.TransakcjaKod
                        End If
                    End If
                Catch ex As Exception
                    ' A failure here does not stop the copy. It replaces any earlier warning text
                    ' rather than appending to it.
                    bladPrzep = "Błąd skopiowania rodzaju transakcji VAT" & ex.Message
                End Try
            End If

            '==2019_05_30=ustawianie rodzaj ceny===================
            If DokParDst.RodzajCeny = -1 OrElse MMWstepny Then
                ' RodzajCeny -1 follows the source document. A preliminary MM is always priced
                ' net. If the source is flagged neither net nor gross, WalCenaBrutto keeps its
                ' initial 0.
                If oDokSrc.LiczonyOdCenNetto OrElse MMWstepny Then
                    oDokDst.LiczonyOdCenNetto = True
                    WalCenaBrutto = 0
                ElseIf oDokSrc.LiczonyOdCenBrutto Then
                    oDokDst.LiczonyOdCenBrutto = True
                    WalCenaBrutto = 1
                End If
            ElseIf DokParDst.RodzajCeny = 0 Then
                oDokDst.LiczonyOdCenNetto = True
                WalCenaBrutto = 0
            ElseIf DokParDst.RodzajCeny = 1 Then
                oDokDst.LiczonyOdCenBrutto = True
                WalCenaBrutto = 1
            End If

            '==2019_05_30=Przepisywanie pozycji (problem:przy wielu stawkach vat, pierwsza stawka nie ma walcenaBrutto=true, więc program przelicza.
            '==2019_04_3==Na wszelki wypadek to samo z dokumentu źródłowego... pozycje bez ceny===
            oDokDst.AutoPrzeliczanie = False
            ' Automatic recalculation stays off while positions are filled in, so prices and VAT
            ' set here are not recomputed mid-loop. It is turned back on, and Przelicz is run,
            ' after the loop.
            For Each row As SuPozycja In oDokSrc.Pozycje

                tmpLp = CInt(row.Lp)
                If row.UslugaJednorazowa Then
                    ' Single-use services are added with their own name and classification code.
                    ' Stock items go through DodajTowarDokBEZPowiazany by TowarId on the class SQL
                    ' connection.
                    oPozDst = oDokDst.Pozycje.DodajUslugeJednorazowa()
                    If Not IsDBNull(row.UslJednNazwa) Then oPozDst.UslJednNazwa = row.UslJednNazwa
                    If Not IsDBNull(row.UslJednPKWiU) Then oPozDst.UslJednPKWiU = row.UslJednPKWiU
                Else
                    oPozDst = DodajTowarDokBEZPowiazany(oDokDst, CInt(row.TowarId), Myconn.SqlConn)
                End If
                ' The "~" prefix marks messages raised by this method. The outer Catch relies on
                ' it when formatting the error.
                If oPozDst Is Nothing Then Throw New Exception("~Błąd dodania pozycji " & tmpLp.ToString & " na nowym dokumencie")
                If Not IsDBNull(row.Opis) AndAlso Not String.IsNullOrEmpty(CStr(row.Opis)) Then oPozDst.Opis = row.Opis
                If Not IsDBNull(row.Jm) Then oPozDst.Jm = row.Jm
                If Not IsDBNull(row.IloscJm) Then oPozDst.IloscJm = row.IloscJm

                If WalCenaBrutto = 0 Then ' jak mają być ceny netto 
                    If Not IsDBNull(row.CenaNettoPrzedRabatem) AndAlso Not IsDBNull(row.CenaNettoPoRabacie) Then
                        ' For documents where DokumMagWewnPLN is true, and for a preliminary MM,
                        ' the source's net price after discount becomes the destination's price
                        ' before discount. No RabatProcent is copied, so the discount is folded
                        ' into the price.
                        If DokumMagWewnPLN(DokParDst.DokTyp, DokParDst.DokPTyp) OrElse MMWstepny Then
                            ' WCenaDokDst -1 copies prices. Values below 2, that is -1, 0 and 1,
                            ' copy the discount percentage. Values of 2 or more copy neither,
                            ' leaving whatever DodajTowarDokBEZPowiazany set.
                            If DokParDst.WCenaDokDst = -1 Then
                                ' The price is rounded to 2 decimals only when conversion is
                                ' active. For example, 12.345 at a rate of 4.1 per 1 unit gives
                                ' 50.6145, which rounds to 50.61.
                                oPozDst.CenaNettoPrzedRabatem = If(KursDokument <> 1 OrElse JednostkiDokument <> 1,
                                                                        Math.Round(row.CenaNettoPoRabacie * KursDokument / JednostkiDokument, 2),
                                                                        row.CenaNettoPoRabacie)
                            End If
                        Else
                            If DokParDst.WCenaDokDst = -1 Then
                                oPozDst.CenaNettoPrzedRabatem = If(KursDokument <> 1 OrElse JednostkiDokument <> 1,
                                                                        Math.Round(row.CenaNettoPrzedRabatem * KursDokument / JednostkiDokument, 2),
                                                                        row.CenaNettoPrzedRabatem)
                            End If
                            If Not IsDBNull(row.RabatProcent) AndAlso DokParDst.WCenaDokDst < 2 Then oPozDst.RabatProcent = row.RabatProcent
                        End If
                    End If
                Else
                    ' In gross mode only the gross price before discount is checked and copied.
                    ' The discount percentage is handled with the same WCenaDokDst rule as in net
                    ' mode.
                    If Not IsDBNull(row.CenaBruttoPrzedRabatem) Then
                        If DokParDst.WCenaDokDst = -1 Then
                            oPozDst.CenaBruttoPrzedRabatem = If(KursDokument <> 1 OrElse JednostkiDokument <> 1,
                                                                    Math.Round(row.CenaBruttoPrzedRabatem * KursDokument / JednostkiDokument, 2),
                                                                    row.CenaBruttoPrzedRabatem)
                        End If
                        If Not IsDBNull(row.RabatProcent) AndAlso DokParDst.WCenaDokDst < 2 Then oPozDst.RabatProcent = row.RabatProcent
                    End If
                End If

                'Ustawianie stawki VAT
                If Not DokumMagWewnPLN(DokParDst.DokTyp, DokParDst.DokPTyp) AndAlso Not MMWstepny Then
                    ' The source VAT rate replaces the destination's rate when they differ, except
                    ' on positions of kind gtaTowarRodzajOpakowanie. Internal PLN documents and a
                    ' preliminary MM keep the rate that the added item brought.
                    If Not IsDBNull(row.VatId) AndAlso
                       Not IsDBNull(oPozDst.VatId) Then
                        If oPozDst.TowarRodzaj <> TowarRodzajEnum.gtaTowarRodzajOpakowanie AndAlso oPozDst.VatId <> row.VatId Then
                            oPozDst.VatId = row.VatId
                        End If
                    End If
                End If


                ' This runs after the copy above, so a configured ZmienPozVATId wins on every
                ' position whose VatId is not null, including internal documents.
                If DokParDst.ZmienPozVATId > 0 Then
                    If Not IsDBNull(oPozDst.VatId) Then oPozDst.VatId = DokParDst.ZmienPozVATId
                End If

            Next

            '==2019_05_30=Uwagi===================================================
            If MMWstepny Then Uwagi = "Przesunięcie MM do: " & oDokSrc.NumerPelny
            If DokParDst.WUwagiNumeryPrzenos And Not MMWstepny Then Uwagi = "Zrealizowano na podstawie: " & oDokSrc.NumerPelny
            If DokParDst.WUwagiPrzenos Then
                If Not IsDBNull(oDokSrc.Uwagi) Then Uwagi = Uwagi & If(String.IsNullOrEmpty(Uwagi), "", " Uwagi: ") & oDokSrc.Uwagi
            End If
            ' The combined remarks are cut to 500 characters.
            oDokDst.Uwagi = Microsoft.VisualBasic.Left(Uwagi, 500)

            '==2019_05_30=Kategoria===============================================
            If DokParDst.WKategoriaId < 0 Then  ' pobieranie kategorii z źródła
                ' A negative WKategoriaId copies the source category or clears it. A positive
                ' value sets that category. Zero leaves the destination untouched.
                If Not IsDBNull(oDokSrc.KategoriaId) AndAlso oDokSrc.KategoriaId > 0 Then
                    oDokDst.KategoriaId = oDokSrc.KategoriaId
                Else
                    oDokDst.KategoriaId = DBNull.Value
                End If
            ElseIf DokParDst.WKategoriaId > 0 Then  ' pobieranie z konfiguracji
                oDokDst.KategoriaId = DokParDst.WKategoriaId
            End If

            '==2019_05_30=Status dokumentu========================================
            If DokParDst.WStatus = 1 Then
                oDokDst.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany
            ElseIf DokParDst.WStatus = 2 Then
                oDokDst.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWycofany
            ElseIf DokParDst.WStatus = 3 Then
                oDokDst.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusOdlozony
            ElseIf DokParDst.WStatus = 4 Then
                oDokDst.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusBezRezerwacji
            ElseIf DokParDst.WStatus = 5 Then
                oDokDst.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusZarezerwowany
            End If

            oDokDst.PozycjeBrakujace.PomijanieRezerwacji = True
            ' Recalculation must happen before the payment section, because every payment amount
            ' below is derived from oDokDst.KwotaDoZaplaty after the recalculation.
            oDokDst.AutoPrzeliczanie = True
            oDokDst.Przelicz()

            '==2019_0630==Forma płatności===========================================================
            If DokParDst.WFormaPlatnosci >= 0 AndAlso Not MMWstepny Then
                ' Mode 0 spreads the destination total in the same proportions as the source.
                ' Modes 1 to 5 put the whole amount into cash, card, instalments, transfer or
                ' deferred payment respectively. A negative value leaves payments as they are.
                Select Case DokParDst.WFormaPlatnosci
                    Case 0  ' z zamówienia
                        ' The proportional split needs both document types to carry payment forms.
                        ' The cash share is always measured, while each other share counts only if
                        ' the destination supports that form and the source has its id or term.
                        If DokParSrc.JestFormaPlatnosci > 0 AndAlso DokParDst.JestFormaPlatnosci > 0 Then
                            tmpPlatProc = 0 : tmpPlatProcKarta = 0
                            tmpPlatProcPrzelew = 0 : tmpPlatProcKredyt = 0 : tmpPlatProcTermin = 0

                            ' % z zamówienia
                            If Not IsDBNull(oDokSrc.PlatnoscGotowkaKwota) AndAlso oDokSrc.PlatnoscGotowkaKwota > 0 Then tmpPlatProc = oDokSrc.PlatnoscGotowkaKwota / oDokSrc.KwotaDoZaplaty * 100
                            If Not IsDBNull(oDokSrc.PlatnoscPrzelewKwota) AndAlso oDokSrc.PlatnoscPrzelewKwota > 0 AndAlso DokParDst.JestPrzelew Then tmpPlatProcPrzelew = oDokSrc.PlatnoscPrzelewKwota / oDokSrc.KwotaDoZaplaty * 100
                            ' The deferred (termin) share comes from PlatnoscKredytKwota and the
                            ' instalment (raty) share from PlatnoscRatyKwota.
                            If Not IsDBNull(oDokSrc.PlatnoscKredytKwota) AndAlso oDokSrc.PlatnoscKredytKwota > 0 AndAlso DokParDst.JestTermin AndAlso Not IsDBNull(oDokSrc.PlatnoscKredytTermin) Then tmpPlatProcTermin = oDokSrc.PlatnoscKredytKwota / oDokSrc.KwotaDoZaplaty * 100
                            If Not IsDBNull(oDokSrc.PlatnoscKartaKwota) AndAlso oDokSrc.PlatnoscKartaKwota > 0 AndAlso DokParDst.JestKarta AndAlso Not IsDBNull(oDokSrc.PlatnoscKartaId) Then tmpPlatProcKarta = oDokSrc.PlatnoscKartaKwota / oDokSrc.KwotaDoZaplaty * 100
                            If Not IsDBNull(oDokSrc.PlatnoscRatyKwota) AndAlso oDokSrc.PlatnoscRatyKwota > 0 AndAlso DokParDst.JestKredyt AndAlso Not IsDBNull(oDokSrc.PlatnoscRatyId) Then tmpPlatProcKredyt = oDokSrc.PlatnoscRatyKwota / oDokSrc.KwotaDoZaplaty * 100

                            ' Whatever the counted shares leave uncovered goes to cash. For
                            ' example, with a source total of 1000, cash of 300 and transfer of
                            ' 500, the shares are 30 and 50, and cash is raised to 50 percent.
                            If (tmpPlatProc + tmpPlatProcKarta + tmpPlatProcPrzelew + tmpPlatProcKredyt + tmpPlatProcTermin) < 100 Then
                                tmpPlatProc = tmpPlatProc + (100 - (tmpPlatProc + tmpPlatProcKarta + tmpPlatProcPrzelew + tmpPlatProcKredyt + tmpPlatProcTermin))
                            End If

                            'Płatność ratalna
                            If tmpPlatProcKredyt > 0 Then
                                oDokDst.PlatnoscRatyKwota = Math.Round(oDokDst.KwotaDoZaplaty * tmpPlatProcKredyt / 100, 2)
                                ' The instalment scheme id is copied only when both parameter sets
                                ' have JestFormaPlatnosci equal to 1.
                                If DokParSrc.JestFormaPlatnosci = 1 AndAlso DokParDst.JestFormaPlatnosci = 1 Then
                                    If Not IsDBNull(oDokSrc.PlatnoscRatyId) AndAlso oDokSrc.PlatnoscRatyId > 0 Then
                                        oDokDst.PlatnoscRatyId = oDokSrc.PlatnoscRatyId
                                    End If
                                End If
                            End If

                            'Karta
                            If tmpPlatProcKarta > 0 Then
                                ' The condition groups as (the destination already has a positive
                                ' card id) OrElse (the two JestFormaPlatnosci values are equal).
                                ' The source card id is copied only in the second case.
                                If Not IsDBNull(oDokDst.PlatnoscKartaId) AndAlso oDokDst.PlatnoscKartaId > 0 OrElse DokParDst.JestFormaPlatnosci = DokParSrc.JestFormaPlatnosci Then
                                    oDokDst.PlatnoscKartaKwota = Math.Round(oDokDst.KwotaDoZaplaty * tmpPlatProcKarta / 100, 2)
                                    If DokParDst.JestFormaPlatnosci = DokParSrc.JestFormaPlatnosci Then
                                        If Not IsDBNull(oDokSrc.PlatnoscKartaId) AndAlso oDokSrc.PlatnoscKartaId > 0 Then
                                            oDokDst.PlatnoscKartaId = oDokSrc.PlatnoscKartaId
                                        End If
                                    End If
                                End If
                            End If

                            'Przelew
                            If tmpPlatProcPrzelew > 0 Then
                                oDokDst.PlatnoscPrzelewKwota = Math.Round(oDokDst.KwotaDoZaplaty * tmpPlatProcPrzelew / 100, 2)
                            End If

                            'Termin
                            If tmpPlatProcTermin > 0 Then
                                If Not IsDBNull(oDokSrc.PlatnoscKredytId) AndAlso oDokSrc.PlatnoscKredytId > 0 Then
                                    oDokDst.PlatnoscKredytId = oDokSrc.PlatnoscKredytId
                                End If

                                ' The source's payment term in days is reapplied from the
                                ' destination's issue date. A source due 14 days after issue gives
                                ' a destination due 14 days after its own issue date. A due date
                                ' before issue is treated as 0 days.
                                Tdni = DirectCast(oDokSrc.PlatnoscKredytTermin, Date).Subtract(DirectCast(oDokSrc.DataWystawienia, Date)).Days
                                If Tdni < 0 Then Tdni = 0
                                oDokDst.PlatnoscKredytTermin = DirectCast(oDokDst.DataWystawienia, Date).AddDays(Tdni)
                                oDokDst.PlatnoscKredytKwota = Math.Round(oDokDst.KwotaDoZaplaty * tmpPlatProcTermin / 100, 2)
                            End If


                            ' From here tmpPlatProc holds a cash amount instead of a percentage.
                            ' The next four variables are reused to hold the amounts actually
                            ' stored on the destination, counting only the forms the destination
                            ' supports.
                            If tmpPlatProc > 0 Then tmpPlatProc = Math.Round(oDokDst.KwotaDoZaplaty * tmpPlatProc / 100, 2)

                            tmpPlatProcKarta = If(DokParDst.JestKarta AndAlso Not IsDBNull(oDokDst.PlatnoscKartaKwota), oDokDst.PlatnoscKartaKwota, 0)
                            tmpPlatProcPrzelew = If(DokParDst.JestPrzelew AndAlso Not IsDBNull(oDokDst.PlatnoscPrzelewKwota), oDokDst.PlatnoscPrzelewKwota, 0)
                            tmpPlatProcKredyt = If(DokParDst.JestKredyt AndAlso Not IsDBNull(oDokDst.PlatnoscRatyKwota), oDokDst.PlatnoscRatyKwota, 0)
                            tmpPlatProcTermin = If(DokParDst.JestTermin AndAlso Not IsDBNull(oDokDst.PlatnoscKredytKwota), oDokDst.PlatnoscKredytKwota, 0)

                            ' Cash absorbs any shortfall that comes from rounding the other
                            ' amounts, so the parts add up at least to KwotaDoZaplaty. If the
                            ' rounded parts already exceed it, cash keeps its rounded share.
                            If oDokDst.KwotaDoZaplaty > (tmpPlatProc + tmpPlatProcKarta + tmpPlatProcPrzelew + tmpPlatProcKredyt + tmpPlatProcTermin) Then
                                tmpPlatProc = tmpPlatProc + (oDokDst.KwotaDoZaplaty - (tmpPlatProc + tmpPlatProcKarta + tmpPlatProcPrzelew + tmpPlatProcKredyt + tmpPlatProcTermin))
                            End If
                            oDokDst.PlatnoscGotowkaKwota = tmpPlatProc
                        End If

                    Case 1
                        oDokDst.PlatnoscKartaKwota = 0
                        oDokDst.PlatnoscKredytKwota = 0
                        oDokDst.PlatnoscPrzelewKwota = 0
                        oDokDst.PlatnoscRatyKwota = 0
                        oDokDst.PlatnoscGotowkaKwota = oDokDst.KwotaDoZaplaty

                    Case 2
                        oDokDst.PlatnoscKartaKwota = oDokDst.KwotaDoZaplaty
                        oDokDst.PlatnoscKredytKwota = 0
                        oDokDst.PlatnoscPrzelewKwota = 0
                        oDokDst.PlatnoscRatyKwota = 0
                        oDokDst.PlatnoscGotowkaKwota = 0
                        If DokParDst.WFormaPlatnosciId > 0 Then oDokDst.PlatnoscKartaId = DokParDst.WFormaPlatnosciId

                    Case 3
                        oDokDst.PlatnoscKartaKwota = 0
                        oDokDst.PlatnoscKredytKwota = 0
                        oDokDst.PlatnoscPrzelewKwota = 0
                        oDokDst.PlatnoscRatyKwota = oDokDst.KwotaDoZaplaty
                        oDokDst.PlatnoscGotowkaKwota = 0
                        If DokParDst.WFormaPlatnosciId > 0 Then oDokDst.PlatnoscRatyId = DokParDst.WFormaPlatnosciId

                    Case 4
                        oDokDst.PlatnoscKartaKwota = 0
                        oDokDst.PlatnoscKredytKwota = 0
                        oDokDst.PlatnoscPrzelewKwota = oDokDst.KwotaDoZaplaty
                        oDokDst.PlatnoscRatyKwota = 0
                        oDokDst.PlatnoscGotowkaKwota = 0

                    Case 5
                        oDokDst.PlatnoscKartaKwota = 0
                        oDokDst.PlatnoscKredytKwota = oDokDst.KwotaDoZaplaty
                        oDokDst.PlatnoscPrzelewKwota = 0
                        oDokDst.PlatnoscRatyKwota = 0
                        oDokDst.PlatnoscGotowkaKwota = 0
                        If DokParDst.WFormaPlatnosciId > 0 Then oDokDst.PlatnoscKredytId = DokParDst.WFormaPlatnosciId
                        ' The term is WFormaPlatnosciTerminDni days after the issue date. Zero
                        ' gives a due date equal to the issue date, and a negative value leaves
                        ' the term unchanged.
                        If DokParDst.WFormaPlatnosciTerminDni >= 0 Then
                            oDokDst.PlatnoscKredytTermin = DirectCast(oDokDst.DataWystawienia, Date).AddDays(DokParDst.WFormaPlatnosciTerminDni)
                        End If
                End Select
            End If

            '==2019_05_30=Zapisywanie dodatkowych parametrów i w odpowiedniej kolejności============

            'Numer oryginalny
            If oDokDst.Typ = 1 Or oDokDst.Typ = 3 Or (oDokDst.Typ = 2 And oDokDst.Podtyp = 1) Then
                oDokDst.NumerOryginalny = oDokSrc.NumerPelny
            End If

            ' When the document will not be edited interactively, the listed types first get a
            ' simulated save, so that the exception with code 0x80040F60 can be handled through
            ' WStatusBrak before the real save.
            If Not DokParDst.EdytujPoZapisie Then
                If oDokDst.Typ = 2 OrElse oDokDst.Typ = 4 OrElse oDokDst.Typ = 21 OrElse
                   oDokDst.Typ = 9 OrElse oDokDst.Typ = 12 OrElse oDokDst.Typ = 11 OrElse
                   oDokDst.Typ = 13 OrElse oDokDst.Typ = 62 Then

                    Try
                        oDokDst.ZapiszSymulacja()
                    Catch ex As Exception

                        bladPrzep = "Brak towaru na stanie, zmiana statusu"
                        If ex.Message.Contains("0x80040F60") Then
                            ' WStatusBrak 1 aborts the whole copy. 2 sets a withdrawn status, or a
                            ' deferred status for DokTyp 9, 12 or 13 and for a preliminary MM. 3
                            ' sets a deferred status. Any other value only leaves the warning
                            ' text.
                            Select Case DokParDst.WStatusBrak
                                Case 1
                                    Throw New Exception("~Brak towaru na stanie")
                                Case 2 ' gtaSubiektDokumentStatusWycofany
                                    If DokParDst.DokTyp = 9 OrElse DokParDst.DokTyp = 13 OrElse DokParDst.DokTyp = 12 OrElse MMWstepny Then 'Przesunięcie MM, Korekta do WZ, RW
                                        oDokDst.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusOdlozony
                                    Else
                                        oDokDst.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWycofany
                                    End If
                                Case 3
                                    oDokDst.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusOdlozony
                            End Select
                        Else
                            ' Any other simulation error aborts the copy, and its message carries
                            ' the "~" marker.
                            Throw New Exception("~Błąd zapisu symulacji dokumentu." & ex.Message)
                        End If
                    End Try
                    ' The number is cleared between the simulated save and the real save that
                    ' follows.
                    oDokDst.Numer = Nothing
                End If
            End If

            If DokParDst.EdytujPoZapisie Then
                oDokReadOnly = False
                OSF.SetActiveWindowsSfera(True, Me)
                ' The edit form runs on a foreground thread that works on oDok. This thread polls
                ' WatekTrwa every 100 ms and calls DoEvents so the UI keeps processing messages.
                ' The loop ends only when WatekTrwa becomes False.
                Dim watekForm As Threading.Thread = New Threading.Thread(AddressOf wyswietl_oDokDst)
                watekForm.IsBackground = False
                WatekTrwa = True
                oDok = oDokDst
                watekForm.Start()
                While WatekTrwa
                    Threading.Thread.Sleep(100)
                    Application.DoEvents()
                End While
                If Not ComRun Then OSF.SetActiveWindowsSfera(False, Me)
                ' A document with no identifier after editing counts as not saved, and the copy
                ' fails with the cancellation message.
                If oDokDst Is Nothing OrElse oDokDst.Identyfikator Is Nothing OrElse IsDBNull(oDokDst.Identyfikator) Then
                    Throw New Exception("~Anulowano zapis dopumentu")
                End If
            Else
                oDokDst.Zapisz()
            End If

            '==2020_02_12==Ustawienie flag=========================================================

            If Not MMWstepny Then
                ' The flag and status steps run only for a destination that was actually saved.
                ' Their failures are appended as warnings and do not undo the saved document.
                If Not oDokDst Is Nothing AndAlso Not oDokDst.Identyfikator Is Nothing AndAlso Not IsDBNull(oDokDst.Identyfikator) Then
                    ' A flag is applied only if dbo.fl__Flagi has a row with that text in the
                    ' document's flag group. str2sql is applied to the text before it is inserted
                    ' into the query. The flag comment is limited to 1000 characters.
                    If Not String.IsNullOrEmpty(DokParDst.WFlagaDst) AndAlso
                       Not IsDBNull(oDokDst.Identyfikator) AndAlso oDokDst.Identyfikator > 0 AndAlso
                       sql_Select(Myconn.SqlConn, True, dtTemp, "SELECT * FROM dbo.fl__Flagi WHERE flg_IdGrupy=" & DokParDst.FlagaTyp.ToString & " AND flg_Text='" & str2sql(DokParDst.WFlagaDst) & "'", "Błąd sprawdzania flag dla dokumentu", Nothing, 1500, Nothing) Then
                        If dtTemp.Rows.Count >= 1 Then
                            Try
                                oDokDst.FlagaNazwa = DokParDst.WFlagaDst
                                oDokDst.FlagaKomentarz = Microsoft.VisualBasic.Left("Zrealizowano na podstawie: " & oDokSrc.NumerPelny.Trim, 1000)
                                oDokDst.Zapisz()
                            Catch ex As Exception
                                bladPrzep = bladPrzep & " Nie ustawiono flagi na dok.docelowym"
                            End Try
                        End If
                    End If
                    ' The source flag name comes from DokParDst.WFlagaSrc, but it is looked up in
                    ' the source document's group, DokParSrc.FlagaTyp.
                    If Not String.IsNullOrEmpty(DokParDst.WFlagaSrc) AndAlso
                       Not IsDBNull(oDokSrc.Identyfikator) AndAlso oDokSrc.Identyfikator > 0 AndAlso
                       sql_Select(Myconn.SqlConn, True, dtTemp, "SELECT * FROM dbo.fl__Flagi WHERE flg_IdGrupy=" & DokParSrc.FlagaTyp.ToString & " AND flg_Text='" & str2sql(DokParDst.WFlagaSrc) & "'", "Błąd sprawdzania flag dla dokumentu", Nothing, 1500, Nothing) Then
                        If dtTemp.Rows.Count >= 1 Then
                            Try
                                oDokSrc.FlagaNazwa = DokParDst.WFlagaSrc
                                oDokSrc.Zapisz()
                            Catch ex As Exception
                                bladPrzep = bladPrzep & " Nie ustawiono flagi na dok.źródłowym"
                            End Try
                        End If
                    End If

                    ' For a Typ 16 source, when the caller asks for it, the status is set to
                    ' without-reservation and saved, then set to realised and saved again. The two
                    ' saves happen in that order.
                    If oDokSrc.Typ = 16 Then
                        If ZKZrealizowane AndAlso oDokSrc.StatusDokumentu <> SubiektDokumentStatusEnum.gtaSubiektDokumentStatusZrealizowany Then
                            'Zmiana statusu za ZK na zrealizowane przy szczegółowym
                            Try
                                oDokSrc.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusBezRezerwacji
                                oDokSrc.Zapisz()
                                oDokSrc.StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusZrealizowany
                                oDokSrc.Zapisz()
                            Catch ex As Exception
                                bladPrzep = bladPrzep & "Nie udało się oznaczyć ZK źródłowe jako zrealizowane"
                            End Try
                        End If
                    End If
                End If
            End If

            ' This is reached only if nothing threw. Warnings collected on the way are still
            ' returned to the caller.
            WynikDokOK = True
        Catch ex As Exception
            ' Only errors without the "~" marker are passed to blad_opis with its fifth argument
            ' True. The marker is then stripped from the text before it is returned.
            bladPrzep = blad_opis("Błąd przetwarzania dokumentu: ", ex, Nothing, Nothing, (Not ex.Message.Contains("~")), True)
            bladPrzep = bladPrzep.Replace("~", "")
            WynikDokOK = False
        End Try

        PrzepiszDokument = bladPrzep

    End Function

End Class
