' Fills an already opened InsERT document with positions taken from a table of order lines, then
' prices it, sets its payment and remarks, and either saves it at once or shows it to the user to
' finish. ZrealizujDokumentLaczac walks the rows once with automatic recalculation off, and
' recalculates once at the end so the total due is known before the payment split. It then picks
' between a simulated save followed by a silent save, and an interactive display. A preliminary MM
' shift in a foreign currency converts prices with the rate fetched onto the document. The current
' position is held in the form's oPoz member, and the display path runs wyswietl_dok on a separate
' thread while the UI thread waits on the WatekTrwa flag.
Imports System.Threading
Imports InsERT
Imports System.Math
Imports Wspolne_RALSAZA
Imports ZamowieniaGT.JR.Utils.GUI.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the user stops after a failed rate fetch, when a preliminary MM ends up
    ''' without an identifier or a positive number, or on any exception; otherwise True. For a
    ''' non-MM document the result does not check whether the displayed document was really saved.
    ''' uwagi_pelne is ByRef, so the caller gets back the remark text built here.
    ''' </summary>
    Private Function ZrealizujDokumentLaczac(ByRef oDok As SuDokument, ByRef PozTow As DataTable, ByRef numeryZam As String, ByVal NumeryZamKonfig As String, ByVal MM_wstepny As Boolean, MMdokID As Integer, ByVal waluta As String, ByRef uwagi As String, ByRef uwagi_pelne As String, RodzajPlatnosci As Integer, IloscDniPlatnosci As Integer, KredytId As Integer, KartaId As Integer, BZamZK As Boolean) As Boolean
        ' Counts only the rows actually added, so in Demo mode the loop adds the first four rows
        ' and skips the rest.
        Dim licznik As Integer = 1
        ' Once True, the document is not saved silently but shown to the user in the display
        ' window.
        Dim CzyPrzerwac As Boolean = False
        Dim KomentarzOpis() As String

        Dim Wynik As Boolean = True
        Dim kurs As Decimal = 1


        Try

            ' Stops the document from recalculating on every position and price change; it is
            ' switched back on and recalculated once after the loop.
            oDok.AutoPrzeliczanie = False

            If MM_wstepny And waluta <> "PLN" Then
                Try
                    oDok.WalutaSymbol = waluta
                    oDok.PobierzKursWalutyWgParametrow()
                Catch ex As Exception
                    ' Answering Yes closes the document and leaves; answering No carries on with
                    ' whatever rate the document already holds.
                    If FlexibleMessageBox.Show("<c>Wystąpił błąd podczas automatycznego pobierania kursów waluty <cr>Opis błędu: " & ex.Message & "<cr><cr><b>Czy przerwać wystawianie dokumentów ?", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        oDok.Zamknij()
                        Return False
                    End If
                End Try
                kurs = oDok.WalutaKurs
            Else
                kurs = 1
            End If

            ' Each row becomes one position; the later price columns are read from the same row,
            ' so ob_cena, ob_cenaB, ob_Rabat and ob_ilosc must belong together.
            For Each row As DataRow In PozTow.Rows
                If Demo = True And licznik > 4 Then

                Else
                    If IsDBNull(row.Item("ob_towid")) Then
                        oPoz = oDok.Pozycje.DodajUslugeJednorazowa
                        If Not IsDBNull(row.Item("ob_Opis")) Then
                            ' The description is split on line feeds: "Montaż" LF "na miejscu"
                            ' gives the name "Montaż" and the description "na miejscu". A single
                            ' part sets only the name, and three or more parts set no description.
                            KomentarzOpis = row.Item("ob_Opis").ToString.Split(Chr(10))
                            If KomentarzOpis.Length >= 1 Then
                                oPoz.UslJednNazwa = KomentarzOpis(0)
                            End If
                            If KomentarzOpis.Length = 2 Then
                                oPoz.Opis = KomentarzOpis(1)
                            End If

                        Else
                            oPoz.UslJednNazwa = ""
                        End If

                    Else
                        ' If no position comes back, the loop stops, the remaining rows are not
                        ' added and the document goes to the display window instead of being
                        ' saved.
                        oPoz = DodajTowarDokBEZPowiazany(oDok, CInt(row.Item("ob_towid")), Myconn.SqlConn)
                        If oPoz Is Nothing Then
                            CzyPrzerwac = True
                            Exit For
                        End If
                        ' VInt5 picks how the source document number and date are added to the
                        ' description; every result is cut to 255 characters. With ob_Opis "abc"
                        ' and dok_podst "ZK 5", case 2 gives "abc ZK 5". Values outside 0 to 6
                        ' leave the description untouched.
                        Select Case konf.VInt5
                            Case 0
                                If Not IsDBNull(row.Item("ob_Opis")) Then
                                    oPoz.Opis = Strings.Left(row.Item("ob_Opis"), 255)
                                End If
                            Case 1
                                oPoz.Opis = Strings.Left(If(IsDBNull(row.Item("ob_Opis")) OrElse String.IsNullOrEmpty(row.Item("ob_Opis")), "", row.Item("ob_Opis") + " ") + "Na podst:      " + row.Item("dok_podst"), 255)
                            Case 2
                                oPoz.Opis = Strings.Left(If(IsDBNull(row.Item("ob_Opis")) OrElse String.IsNullOrEmpty(row.Item("ob_Opis")), "", row.Item("ob_Opis") + " ") + row.Item("dok_podst"), 255)
                            Case 3
                                oPoz.Opis = Strings.Left(If(IsDBNull(row.Item("ob_Opis")) OrElse String.IsNullOrEmpty(row.Item("ob_Opis")), "", row.Item("ob_Opis") + " ") + "Na podst:       " + row.Item("dok_podst") + If(Not IsDBNull(row.Item("dok_podstData")), " z " + dt2str(row.Item("dok_podstData"), Daty2StrEnum.Dt2StrPolska), ""), 255)
                            Case 4

                                oPoz.Opis = Strings.Left(If(IsDBNull(row.Item("ob_Opis")) OrElse String.IsNullOrEmpty(row.Item("ob_Opis")), "", row.Item("ob_Opis") + " ") + row.Item("dok_podst") + If(Not IsDBNull(row.Item("dok_podstData")), " " + dt2str(row.Item("dok_podstData"), Daty2StrEnum.Dt2StrPolska), ""), 255)
                            Case 5
                                oPoz.Opis = Strings.Left(If(IsDBNull(row.Item("ob_Opis")) OrElse String.IsNullOrEmpty(row.Item("ob_Opis")), "", row.Item("ob_Opis") + " ") + "z dnia:      " + If(Not IsDBNull(row.Item("dok_podstData")), dt2str(row.Item("dok_podstData"), Daty2StrEnum.Dt2StrPolska), ""), 255)
                            Case 6
                                oPoz.Opis = Strings.Left(If(IsDBNull(row.Item("ob_Opis")) OrElse String.IsNullOrEmpty(row.Item("ob_Opis")), "", row.Item("ob_Opis") + " ") + If(Not IsDBNull(row.Item("dok_podstData")), dt2str(row.Item("dok_podstData"), Daty2StrEnum.Dt2StrPolska), ""), 255)
                        End Select

                    End If
                    ' The row's VAT rate replaces the position's rate only on documents for which
                    ' DokumMagWewnPLN is False, and only for goods that are not packaging.
                    If DokumMagWewnPLN(oDok.Typ, oDok.Podtyp) = False Then
                        If oPoz.TowarRodzaj <> InsERT.TowarRodzajEnum.gtaTowarRodzajOpakowanie Then
                            If Not IsDBNull(oPoz.VatId) Then
                                If Not IsDBNull(row.Item("ob_VatId")) Then
                                    If oPoz.VatId <> row.Item("ob_VatId") Then
                                        oPoz.VatId = row.Item("ob_VatId")
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If Not IsDBNull(row.Item("ob_Jm")) Then
                        oPoz.Jm = row.Item("ob_Jm")
                    End If
                    If Not IsDBNull(row.Item("ob_ilosc")) Then
                        oPoz.IloscJm = row.Item("ob_ilosc")
                    End If
                    ' Foreign-currency preliminary MM: prices are converted with the rate fetched
                    ' above and rounded to two places.
                    If MM_wstepny And waluta <> "PLN" Then

                        If konf.VInt4 = 2 Then      'jesli stosujemy wewnetrzne rabaty i marzę 

                            oPoz.RabatProcent = 0
                            If Not IsDBNull(row.Item("ob_ilosc")) AndAlso row.Item("ob_ilosc") <> 0 Then
                                If Not IsDBNull(row.Item("ob_cena")) Then
                                    ' Here ob_cena is divided by the quantity: ob_cena 100,
                                    ' ob_ilosc 4 and kurs 4.5 give 25 × 4.5 = 112.50. A null or
                                    ' zero quantity uses ob_cena × kurs as the unit price.
                                    oPoz.CenaNettoPrzedRabatem = Round(((row.Item("ob_cena") / row.Item("ob_ilosc")) * kurs), 2)
                                End If
                            Else
                                If Not IsDBNull(row.Item("ob_cena")) Then
                                    oPoz.CenaNettoPrzedRabatem = Round(((row.Item("ob_cena")) * kurs), 2)
                                End If
                            End If
                            ' The discount is cleared again after the price is set, so the
                            ' position ends with a zero discount in this mode.
                            oPoz.RabatProcent = 0
                        Else
                            If Not IsDBNull(row.Item("ob_Rabat")) Then
                                oPoz.RabatProcent = row.Item("ob_Rabat")
                            End If
                            If Not IsDBNull(row.Item("ob_cena")) Then
                                oPoz.CenaNettoPrzedRabatem = Round(((row.Item("ob_cena")) * kurs), 2)
                            End If
                        End If
                    Else
                        If konf.VInt4 = 2 Then      'jesli stosujemy wewnetrzne rabaty i marzę 

                            ' A document counted from net prices takes ob_cena; otherwise the
                            ' gross price ob_cenaB is used. When the quantity is null or zero, the
                            ' price is copied without dividing or rounding.
                            If CBool(oDok.LiczonyOdCenNetto) = True Then
                                oPoz.RabatProcent = 0

                                If Not IsDBNull(row.Item("ob_ilosc")) AndAlso row.Item("ob_ilosc") <> 0 Then
                                    If Not IsDBNull(row.Item("ob_cena")) Then
                                        oPoz.CenaNettoPrzedRabatem = Round((row.Item("ob_cena") / row.Item("ob_ilosc")), 2)
                                    End If
                                Else
                                    If Not IsDBNull(row.Item("ob_cena")) Then
                                        oPoz.CenaNettoPrzedRabatem = (row.Item("ob_cena"))
                                    End If
                                End If
                                oPoz.RabatProcent = 0
                            Else
                                oPoz.RabatProcent = 0

                                If Not IsDBNull(row.Item("ob_ilosc")) AndAlso row.Item("ob_ilosc") <> 0 Then
                                    If Not IsDBNull(row.Item("ob_cenaB")) Then
                                        oPoz.CenaBruttoPrzedRabatem = Round((row.Item("ob_cenaB") / row.Item("ob_ilosc")), 2)
                                    End If
                                Else
                                    If Not IsDBNull(row.Item("ob_cenaB")) Then
                                        oPoz.CenaBruttoPrzedRabatem = (row.Item("ob_cenaB"))
                                    End If
                                End If
                                oPoz.RabatProcent = 0

                            End If
                        Else
                            If CBool(oDok.LiczonyOdCenNetto) = True Then
                                ' On a PLN preliminary MM the discount is built into the net price
                                ' and RabatProcent is not set: ob_cena 200 with ob_Rabat 15 gives
                                ' 170.00. Both columns must be non-null, or the price is left as
                                ' it is.
                                If MM_wstepny Then
                                    If Not IsDBNull(row.Item("ob_cena")) AndAlso Not IsDBNull(row.Item("ob_Rabat")) Then
                                        oPoz.CenaNettoPrzedRabatem = Round(row.Item("ob_cena") * ((100 - row.Item("ob_Rabat")) / 100), 2)
                                    End If
                                Else
                                    If Not IsDBNull(row.Item("ob_Rabat")) Then
                                        oPoz.RabatProcent = row.Item("ob_Rabat")
                                    End If
                                    If Not IsDBNull(row.Item("ob_cena")) Then
                                        oPoz.CenaNettoPrzedRabatem = (row.Item("ob_cena"))
                                    End If
                                End If
                            Else
                                If Not IsDBNull(row.Item("ob_Rabat")) Then
                                    oPoz.RabatProcent = row.Item("ob_Rabat")
                                End If
                                If Not IsDBNull(row.Item("ob_cenaB")) Then
                                    oPoz.CenaBruttoPrzedRabatem = (row.Item("ob_cenaB"))
                                End If
                            End If
                        End If
                    End If
                    licznik += 1
                End If
            Next
            ' Recalculation comes back on only after all positions are in, so KwotaDoZaplaty is
            ' current before the payment split below.
            oDok.PozycjeBrakujace.PomijanieRezerwacji = True
            oDok.AutoPrzeliczanie = True
            oDok.Przelicz()

            ' Each payment kind puts the whole amount due on one method and zeroes the other four.
            ' A negative or unknown RodzajPlatnosci leaves the payment untouched.
            If BZamZK = True Then
                If RodzajPlatnosci >= 0 Then
                    Select Case RodzajPlatnosci
                        Case 0
                            oDok.PlatnoscKartaKwota = 0
                            oDok.PlatnoscKredytKwota = 0
                            oDok.PlatnoscPrzelewKwota = 0
                            oDok.PlatnoscRatyKwota = 0
                            oDok.PlatnoscGotowkaKwota = oDok.KwotaDoZaplaty
                        Case 1
                            oDok.PlatnoscKartaKwota = 0
                            oDok.PlatnoscKredytKwota = oDok.KwotaDoZaplaty
                            oDok.PlatnoscPrzelewKwota = 0
                            oDok.PlatnoscRatyKwota = 0
                            oDok.PlatnoscGotowkaKwota = 0
                            If IloscDniPlatnosci >= 0 Then
                                ' The credit due date is the issue date plus IloscDniPlatnosci;
                                ' with a negative day count the document's own due date stays.
                                oDok.PlatnoscKredytTermin = DirectCast(oDok.DataWystawienia, Date).AddDays(IloscDniPlatnosci)
                            End If
                        Case 2
                            oDok.PlatnoscKartaKwota = oDok.KwotaDoZaplaty
                            oDok.PlatnoscKredytKwota = 0
                            oDok.PlatnoscPrzelewKwota = 0
                            oDok.PlatnoscRatyKwota = 0
                            oDok.PlatnoscGotowkaKwota = 0
                            If KartaId > 0 Then oDok.PlatnoscKartaId = KartaId
                        Case 3
                            oDok.PlatnoscKartaKwota = 0
                            oDok.PlatnoscKredytKwota = 0
                            oDok.PlatnoscPrzelewKwota = 0
                            oDok.PlatnoscRatyKwota = oDok.KwotaDoZaplaty
                            oDok.PlatnoscGotowkaKwota = 0
                            If KredytId > 0 Then oDok.PlatnoscRatyId = KredytId
                        Case 4
                            oDok.PlatnoscKartaKwota = 0
                            oDok.PlatnoscKredytKwota = 0
                            oDok.PlatnoscPrzelewKwota = oDok.KwotaDoZaplaty
                            oDok.PlatnoscRatyKwota = 0
                            oDok.PlatnoscGotowkaKwota = 0
                    End Select
                End If
            End If
            ' The second block below overrides this for MM and for VInt6 values 1 to 5. For VInt6
            ' = 6 only this line applies, giving the "Zrealizowano na podstawie: " prefix. For
            ' VInt6 = 0 outside MM, neither block runs and the value passed in by the caller is
            ' kept.
            If konf.VInt6 > 0 Or MM_wstepny = True Then
                uwagi_pelne = IIf(MM_wstepny, "Przesunięcie MM do: ", "Zrealizowano na podstawie: ") & If(MM_wstepny, numeryZam.Trim, NumeryZamKonfig.Trim)
            End If

            If MM_wstepny Then
                uwagi_pelne = "Przesunięcie MM do: " & numeryZam.Trim()
            Else

                Select Case konf.VInt6
                    Case 1, 2, 4
                        uwagi_pelne = "Zrealizowano na podstawie: " & NumeryZamKonfig.Trim
                    Case 3, 5
                        uwagi_pelne = NumeryZamKonfig.Trim
                End Select
            End If
            ' User remarks are appended only to non-MM documents, and only when VBool2 is set.
            If konf.VBool2 = True And MM_wstepny = False Then
                If Not String.IsNullOrEmpty(uwagi) Then
                    uwagi_pelne += " Uwagi: " + uwagi.Trim
                End If
            End If
            ' An empty remark leaves the document's Uwagi as it is; longer text is cut to 500
            ' characters.
            If Not String.IsNullOrEmpty(uwagi_pelne) Then
                oDok.Uwagi = Strings.Left(uwagi_pelne.Trim, 500)
            End If
            ' A simulated save is tried only when display is not forced, nothing failed while
            ' adding positions, the document is not type 1 subtype 1, and either a contractor is
            ' set or the type is 9, 12, 13, or 21 subtype 0. Any other case goes straight to
            ' display.
            If konf.VBool6 = False AndAlso CzyPrzerwac = False Then
                If (oDok.Typ = 1 And oDok.Podtyp = 1) = False Then
                    If Not IsDBNull(oDok.KontrahentId) Or oDok.Typ = 9 Or oDok.Typ = 12 Or oDok.Typ = 13 Or (oDok.Typ = 21 And oDok.Podtyp = 0) Then

                        Try
                            CzyPrzerwac = False
                            ' ZapiszSymulacja checks the document without storing it; any
                            ' exception sends it to the display window instead.
                            oDok.ZapiszSymulacja()
                        Catch ex As Exception
                            CzyPrzerwac = True
                            ' Error code 0x80040F60 gets the stock shortage message; every other
                            ' error is reported with its exception.
                            If ex.Message.Contains("0x80040F60") Then
                                If konf.VBool6 = False Then
                                    blad("Brak towaru na stanie do automatycznego wystawienia" + IIf(MM_wstepny, vbNewLine & "dokumentu MM.", " dokumentu.") + vbNewLine +
                                     "Wyświetlony zostanie dokument aby zmodyfikować zawartość" + IIf(MM_wstepny, vbNewLine + vbNewLine + "Z uwagi że jest to wstępny dokument MM, po jego zatwierdzeniu, będzie podjęta próba wystawienia dokumentu właściewgo na magazynie docelowym.", ""))
                                End If
                            Else
                                blad("Błąd automatycznego zapisu dokumentu", ex)
                            End If
                        End Try

                        ' The number is cleared after the simulation whether it succeeded or
                        ' failed.
                        oDok.Numer = Nothing
                    Else
                        CzyPrzerwac = True
                    End If
                Else
                    CzyPrzerwac = True
                End If
            Else
                CzyPrzerwac = True
            End If

            ' Types 1, 3 and 10, type 2 subtype 1, and documents without a contractor outside the
            ' listed exceptions are always displayed, even after a successful simulation.
            If oDok.Typ = 1 Or oDok.Typ = 3 Or oDok.Typ = 10 Or (oDok.Typ = 2 And oDok.Podtyp = 1) Or (IsDBNull(oDok.KontrahentId) = True And (Not (oDok.Typ = 9 Or oDok.Typ = 12 Or oDok.Typ = 13 Or (oDok.Typ = 21 And oDok.Podtyp = 0)))) Then     'rezerwacje WA i PA
                CzyPrzerwac = True
            End If
            ' The display runs on a foreground thread while this thread pumps messages every 100
            ' ms. WatekTrwa is set before Start so the wait loop cannot exit before the thread
            ' begins, and it ends only when WatekTrwa becomes False.
            If CzyPrzerwac = True Or konf.VBool6 = True Then
                OSF.SetActiveWindowsSfera(True, Me)
                oDokReadOnly = False
                Dim oth As Thread
                oth = New Thread(AddressOf wyswietl_dok)
                oth.IsBackground = False
                WatekTrwa = True
                oth.Start()
                Do While WatekTrwa = True
                    Thread.Sleep(100)
                    Application.DoEvents()
                Loop
                ' The window state is restored only when ComRun is False.
                If ComRun = False Then
                    OSF.SetActiveWindowsSfera(False, Me)
                End If

            Else
                ' Direct save happens only when the simulation passed and the type does not force
                ' display.
                oDok.Zapisz()
            End If
            If MM_wstepny Then
                ' After display, a preliminary MM counts as saved only when it has an identifier,
                ' a non-empty full number and a number above zero; otherwise the result is False.
                If IsDBNull(oDok.Identyfikator) OrElse IsNothing(oDok.Identyfikator) OrElse IsDBNull(oDok.Numer) OrElse IsDBNull(oDok.NumerPelny) OrElse String.IsNullOrEmpty(oDok.NumerPelny.ToString) OrElse oDok.Numer <= 0 Then
                    blad("Anulowano zapis wstępnego dokumnetu MM." & Environment.NewLine & "Nie nastąpi realizacji dokumentu końcowego.")
                    Wynik = False
                End If
            End If

        Catch ex As Exception
            ' The warning that the linked MM document stays in place is added only to non-MM
            ' errors, and only when MMdokID is zero.
            blad(IIf(MM_wstepny, "Błąd realizacji wstpęnego dokumentu MM", "Błąd zapisu dokumentu" + IIf(MMdokID > 0 Or MMdokID < 0, "", "." & Environment.NewLine & "UWAGA ! Wystawiony wcześniej powiązany dokument MM pozostanie (NIE BĘDZIE SKASOWANY)" & Environment.NewLine)), ex)
            Wynik = False
        End Try

        Return Wynik
    End Function


End Class
