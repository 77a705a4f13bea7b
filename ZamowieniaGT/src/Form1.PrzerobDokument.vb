' Converts one source document, loaded by id through the OSF document manager, into a destination
' document described by ParametryDokumentu, optionally creating an MM transfer between warehouses
' first. The contractor, recipient and delivery address for the target are resolved first. Then
' the MM (only when the warehouses differ and GenMM is set) and the target are each created,
' filled by PrzepiszDokument and closed. The form-level oDokDst carries whichever document is
' being built between these steps. Afterwards a type 16 source is linked to the target in
' dok__dokument, and the target is optionally reopened and printed, with all messages collected
' into the returned string.
Imports System.Data.SqlClient
Imports Wspolne_RALSAZA


Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Returns an empty string on clean success, otherwise message text. Link-update and print
    ''' problems are only appended to it, while failures that raise an exception also set CzyBlad to
    ''' True. CzyBlad is never set back to False, so the caller must initialise it.
    ''' </summary>
    Private Function PrzerobDokument(ByVal DokParSrc As ParametryDokumentu, ByVal DokParDst As ParametryDokumentu,
                                    ByVal GenMM As Boolean, ByVal MagIdDst As Integer, ByVal MagIdSrc As Integer, ByVal DokIdSrc As Integer,
                                    ByRef CzyBlad As Boolean, ByVal ZKZrealizowane As Boolean) As String
        'Basic: zakłada, że w OSF.UstawMagazyn(MagIdSrc) jest już ustawiony magazyn źródłowy
        '       po exit z przerabiania zakłada, że w OSF.UstawMagazyn(MagIdSrc) jest ustawiony magazyn źródłowy
        'UWAGA: z uwagi na możliwe realizowanie jednego dokumentu zamówienia na kilka dokumentów zamówienia
        'wywołujący funkcję powinien sam zamknąć OSF po serii wywołań
        PrzerobDokument = ""

        Dim oDokSrc As InsERT.SuDokument = Nothing
        oDokDst = Nothing 'Nie zwalniamy poprzedniego oDok, bo albo przepisaliśmy do kolejnego dok. obcego
        'albo dostaliśmy exceptiona i już nie musimy - poprzedniego już nie będzie

        Try
            'jeżeli mamy dok. źródłowy ZK to GenMM ma mieć wartość FALSE w wywołaniu
            oDokSrc = OSF.DokManager.WczytajDokument(DokIdSrc)
            ' The number and issue date of the source are kept now because oDokSrc is closed
            ' before they are used in the link update for a type 16 source.
            Dim DoDokNrPelSrc As String = oDokSrc.NumerPelny
            Dim DoDokDataWystSrc As DateTime = oDokSrc.DataWystawienia

            ' A value still below zero after resolution aborts the conversion with an exception.
            Dim WKhId As Integer = -1 '-1: nie zdefiniowano
            Dim WOdbId As Integer = -1
            Dim WAdresDostaId As Integer = -1
            ' DokParDst.WKhId selects where the contractor comes from. A positive value is used as
            ' is, -1 copies it from the source document, and -2 reads it from the custom-field
            ' column named in WKhPoleWlasne. Any other value, such as 0, leaves -1 and aborts.
            ' Example: WKhId=-1 with source KontrahentId=57 gives 57.
            If DokParDst.JestKontrahent Then
                If DokParDst.WKhId > 0 Then WKhId = DokParDst.WKhId
                If DokParDst.WKhId = -1 Then
                    If DokParSrc.JestKontrahent AndAlso Not IsDBNull(oDokSrc.KontrahentId) AndAlso oDokSrc.KontrahentId > 0 Then _
                       WKhId = oDokSrc.KontrahentId
                ElseIf DokParDst.WKhId = -2 AndAlso Not String.IsNullOrEmpty(DokParDst.WKhPoleWlasne) Then
                    ' The column name from the parameters is inserted into the query text as is,
                    ' and rows are matched by the source document id and the custom-field object
                    ' types of the source kind.
                    sql_Select_Value(Myconn.SqlConn, True, WKhId, "SELECT " & DokParDst.WKhPoleWlasne & " as kh_id FROM dbo.pw_Dane" &
                                     " WHERE pwd_TypObiektu IN (" & fm_RealizacjaSeryjna.ListToStr(DokParSrc.TypyPolaWlasnego) & ")" &
                                     " AND pwd_IdObiektu=" & DokIdSrc.ToString, "kh_id", "Błąd sprawdzania pola własnego dokumentu", Nothing, 1500)
                End If
                If WKhId < 0 Then
                    Throw New Exception("~Nie udało się ustalić kontrahenta dla dokumentu docelowego")
                End If

                ' Same scheme for the recipient, plus -3, which reuses the contractor just
                ' resolved: WOdbId=-3 with WKhId=57 gives 57.
                If DokParDst.WOdbId > 0 Then
                    WOdbId = DokParDst.WOdbId
                ElseIf DokParDst.WOdbId = -1 Then
                    If DokParSrc.JestKontrahent AndAlso Not IsDBNull(oDokSrc.OdbiorcaId) AndAlso oDokSrc.OdbiorcaId > 0 Then _
                       WOdbId = oDokSrc.OdbiorcaId
                ElseIf DokParDst.WOdbId = -2 AndAlso Not String.IsNullOrEmpty(DokParDst.WOdbPoleWlasne) Then
                    sql_Select_Value(Myconn.SqlConn, True, WOdbId, "SELECT " & DokParDst.WOdbPoleWlasne & " as kh_id FROM dbo.pw_Dane" &
                                     " WHERE pwd_TypObiektu IN (" & fm_RealizacjaSeryjna.ListToStr(DokParSrc.TypyPolaWlasnego) & ")" &
                                     " AND pwd_IdObiektu=" & DokIdSrc.ToString, "kh_id", "Błąd sprawdzania pola własnego dokumentu", Nothing, 1500)
                Else
                    If DokParDst.WOdbId = -3 Then WOdbId = WKhId
                End If
                If WOdbId < 0 Then
                    Throw New Exception("~Nie udało się ustalić odbiorcy dla dokumentu docelowego")
                End If

                ' The source's delivery address is carried over only when both parties were copied
                ' from the source; otherwise it stays -1.
                If DokParDst.WKhId = -1 AndAlso DokParDst.WOdbId = -1 Then 'Adres ZD: Adres doc ŹRÓDŁOWEGO jeżeli kontrahenci z dok.ZŹ. PASUJĄ do kontrahentów dok. docel. - OBA PRZYPADKI
                    If Not IsDBNull(oDokSrc.AdresDostawyId) AndAlso oDokSrc.AdresDostawyId > 0 Then WAdresDostaId = oDokSrc.AdresDostawyId
                End If
            End If

            ' Equal warehouses never produce an MM, whatever GenMM says.
            If MagIdSrc = MagIdDst Then
                'nic nie robimy do dalszej części
            Else
                If GenMM AndAlso DokParDst.DokTyp <> 9 Then 'Nie robimy MM, jeżeli następuje od razu konwersja do dokumentu MM (wtedy i tak jest zmiana magazynu w przepisywaniu)
                    If OSF.UstawMagazyn(MagIdSrc) Then
                        Dim NumerMM As String = ""
                        fmLogRes.f("MM...")


                        ' The MM is held in the form-level oDokDst before PrzepiszDokument is
                        ' called, and that call is given no destination argument.
                        oDokDst = OSF.DokManager.DodajMM()
                        oDokDst.MagazynOdbiorczyId = MagIdDst
                        oDokDst.MagazynNadawczyId = MagIdSrc

                        Dim WynikMMOK As Boolean = True
                        ' The MM copy passes True and ZKZrealizowane=False, unlike the later
                        ' target copy; WynikMMOK reports success by reference.
                        PrzerobDokument = PrzepiszDokument(oDokSrc,
                                                           WKhId, WOdbId, WAdresDostaId, DokParDst, DokParSrc,
                                                           True, WynikMMOK, False)

                        ' The number is read only when the copy succeeded and the document has an
                        ' identifier, so otherwise the log shows an empty number.
                        If WynikMMOK AndAlso Not IsDBNull(oDokDst.Identyfikator) AndAlso Not IsDBNull(oDokDst.NumerPelny) Then
                            NumerMM = oDokDst.NumerPelny.ToString
                        End If

                        ' Closing errors are swallowed, and oDokDst is cleared so the final
                        ' cleanup does not close it again.
                        Try
                            oDokDst.Zamknij()
                            Runtime.InteropServices.Marshal.ReleaseComObject(oDokDst)
                            oDokDst = Nothing
                        Catch ex As Exception

                        End Try

                        ' A failed MM stops the conversion before any target is created. The text
                        ' from PrzepiszDokument becomes the exception message, with ~ in front
                        ' when it contains Anulowano.
                        If Not WynikMMOK Then Throw New Exception((If(PrzerobDokument.Contains("Anulowano"), "~", "")) & PrzerobDokument) 'Dalej nie ma już co robić
                        If Not String.IsNullOrEmpty(PrzerobDokument) Then PrzerobDokument = " " & PrzerobDokument 'Na końcu zostawiamy końcówkę tekstową
                        fmLogRes.f("OK (" & NumerMM & ")" & PrzerobDokument & "....")
                    Else
                        Throw New Exception("~Błąd zmiany magazynu na źródłowy dokumentu." & OSF.OstatniKomunikatBledu)
                    End If
                End If
            End If

            ' Only one UstawMagazyn call runs here. The target's warehouse is MagIdDst, except for
            ' a type 9 target, which is issued from MagIdSrc.
            If ((DokParDst.DokTyp <> 9 AndAlso OSF.UstawMagazyn(MagIdDst)) OrElse (DokParDst.DokTyp = 9 AndAlso OSF.UstawMagazyn(MagIdSrc))) Then 'magazyn dla dok. docel.
                Dim DokIdDst As Integer
                Dim DoDokDataWystDst As DateTime
                fmLogRes.f(DokParDst.Mnemonik & "...")
                ' The target is built from its kind. For a type 9 target both warehouses are then
                ' set on it explicitly.
                oDokDst = TworzDokument(DokParDst.DokRodzajZamGT)

                If DokParDst.DokTyp = 9 Then 'MM: Docelowy magazyn i Magazyn źródlowy są ustawiane (analogicznie do tego, co się dzieje przy tworzeniu ZK po złożeniu klienta).
                    oDokDst.MagazynOdbiorczyId = MagIdDst
                    oDokDst.MagazynNadawczyId = MagIdSrc
                End If

                Dim WynikDokOK As Boolean = True
                Dim NumerDokumentuDst As String = ""
                ' This assignment replaces the text collected so far with the result of the target
                ' copy.
                PrzerobDokument = PrzepiszDokument(oDokSrc,
                                                   WKhId, WOdbId, WAdresDostaId, DokParDst, DokParSrc,
                                    False, WynikDokOK, ZKZrealizowane)
                ' If the copy failed, DokIdDst stays 0, which skips the link update below.
                If WynikDokOK AndAlso Not IsDBNull(oDokDst.Identyfikator) AndAlso Not IsDBNull(oDokDst.NumerPelny) Then
                    NumerDokumentuDst = oDokDst.NumerPelny.ToString
                    DokIdDst = oDokDst.Identyfikator
                    DoDokDataWystDst = oDokDst.DataWystawienia
                End If

                ' Both documents are closed before the SQL update and printing; the target is
                ' reloaded by id when printing is needed.
                Try
                    oDokDst.Zamknij()
                    Runtime.InteropServices.Marshal.ReleaseComObject(oDokDst)
                    oDokDst = Nothing
                Catch ex As Exception
                End Try
                Try
                    oDokSrc.Zamknij()
                    Runtime.InteropServices.Marshal.ReleaseComObject(oDokSrc)
                    oDokSrc = Nothing
                Catch ex As Exception
                End Try

                ' Example: source ZK id 100, target id 200. For a WZ or PA target (types 2, 21),
                ' row 200 gets dok_DoDokId=100 with the ZK's number and date. For any other
                ' target, row 100 gets dok_DoDokId=200 with the target's number and date. The
                ' dok_DoDokId is NULL condition keeps an existing link, so when one ZK is
                ' converted several times only the first such target is recorded on it.
                If DokParSrc.DokTyp = 16 AndAlso DokIdDst > 0 AndAlso DokIdSrc > 0 Then 'Dok. źródłowy - ZK
                    If WynikDokOK Then
                        'Pod spodem zapamiętanie dokumentu ZK z dokumentu powstałego "na zamówienie" 
                        Dim SQLDoDok As String
                        If DokParDst.DokTyp = 2 OrElse DokParDst.DokTyp = 21 Then 'WZ oraz PA bezpośrednio powiazane
                            SQLDoDok = "UPDATE dbo.dok__dokument SET dok_DoDokId=" & DokIdSrc.ToString &
                                            ", dok_DoDokNrPelny=" & str2sqlQuot(DoDokNrPelSrc, False) &
                                            ", dok_DoDokDataWyst=" & dt2str(DoDokDataWystSrc, Daty2StrEnum.Dt2StrSQL) &
                                        " WHERE dok_id=" & DokIdDst.ToString & " AND dok_DoDokId is NULL"
                        Else
                            SQLDoDok = "UPDATE dbo.dok__dokument SET dok_DoDokId=" & DokIdDst.ToString &
                                            ", dok_DoDokNrPelny=" & str2sqlQuot(NumerDokumentuDst, False) &
                                            ", dok_DoDokDataWyst=" & dt2str(DoDokDataWystDst, Daty2StrEnum.Dt2StrSQL) &
                                        " WHERE dok_id=" & DokIdSrc.ToString & " AND dok_DoDokId is NULL"
                        End If
                        ' A failed update only adds a message; CzyBlad is left untouched.
                        If Not sql_Exec(Myconn.SqlConn, True, SQLDoDok, Nothing, Nothing, Nothing, 1500) Then
                            PrzerobDokument = PrzerobDokument & " Błąd aktualizacji dokumentu powiązanego do ZK"
                        End If
                    End If
                End If

                If WynikDokOK Then fmLogRes.f("OK (" & NumerDokumentuDst & ")") 'Wyświetlamy wyst. Windowsa, jeżeli np. kalkulacja marży albo wydruk zły

                ' Printing runs in three cases: a printer, template and non-negative copy count
                ' are all set; a fiscal printer is given; or the print dialog is requested without
                ' editing after save.
                If (Not String.IsNullOrEmpty(DokParDst.WDrukarka) AndAlso DokParDst.WWzorzecWydrukuId > 0 AndAlso DokParDst.WIloscKopii >= 0) OrElse 'wystawienie dok. docel. i jego wydruk
                   DokParDst.WFiskalnaId > 0 OrElse
                   (Not DokParDst.EdytujPoZapisie AndAlso DokParDst.PytajOknoDrukujPoZapisie) Then

                    Try
                        oDokDst = OSF.DokManager.WczytajDokument(DokIdDst)

                        ' The dialog path ignores the template, printer and fiscal settings below.
                        If DokParDst.PytajOknoDrukujPoZapisie Then
                            oDokDst.Drukuj(True)
                        Else
                            Dim UstawWyd As InsERT.UstawieniaWydruku = oDokDst.PodajUstawieniaDrukowania(DokParDst.WWzorzecWydrukuId)
                            ' With no printer or a negative copy count, the system default printer
                            ' and 0 copies are used. Example: setting only WFiskalnaId=3 gives the
                            ' default printer with 0 copies, then fiscal printer 3 with the main
                            ' document switched off.
                            If String.IsNullOrEmpty(DokParDst.WDrukarka) OrElse DokParDst.WIloscKopii < 0 Then
                                UstawWyd.DrukarkaDomyslSysOp = True
                                UstawWyd.IloscKopii = 0
                            Else
                                UstawWyd.DrukarkaDomyslSysOp = False
                                UstawWyd.Drukarka = DokParDst.WDrukarka
                                UstawWyd.IloscKopii = DokParDst.WIloscKopii
                            End If

                            ' One linked-print settings object is shared by all five linked kinds,
                            ' and its printer is set only when WDrukarka is given.
                            Dim UstPow As InsERT.UstawieniaWydrukuPowiazanego
                            UstPow = New InsERT.UstawieniaWydrukuPowiazanego
                            If Not String.IsNullOrEmpty(DokParDst.WDrukarka) Then UstPow.Drukarka = DokParDst.WDrukarka
                            UstPow.Drukuj = Not DokParDst.WNieDrukujPowiazanych
                            UstawWyd(InsERT.WydrkuPowiazanyTypEnum.gtaWydrukPowiazanyTypWZ) = UstPow
                            UstawWyd(InsERT.WydrkuPowiazanyTypEnum.gtaWydrukPowiazanyTypPZ) = UstPow
                            UstawWyd(InsERT.WydrkuPowiazanyTypEnum.gtaWydrukPowiazanyTypKP) = UstPow
                            UstawWyd(InsERT.WydrkuPowiazanyTypEnum.gtaWydrukPowiazanyTypKW) = UstPow
                            UstawWyd(InsERT.WydrkuPowiazanyTypEnum.gtaWydrukPowiazanyTypPrzelew) = UstPow
                            If DokParDst.WFiskalnaId > 0 Then
                                oDokDst.DrukarkaFiskalnaId = DokParDst.WFiskalnaId
                                oDokDst.RejestrujNaUF = True
                            End If
                            ' Zero copies means only copies are printed and the main document is
                            ' skipped.
                            If UstawWyd.IloscKopii = 0 Then
                                UstawWyd.DrukujTylkoKopie = True
                                UstawWyd.DrukujDokumentGlowny = False
                            End If
                            oDokDst.DrukujWgUstawienEx(UstawWyd)
                        End If
                        fmLogRes.f(" Wydruk OK")
                    Catch ex As Exception
                        ' Print errors, including a failed reload, are appended with the full
                        ' exception text and do not set CzyBlad.
                        PrzerobDokument = PrzerobDokument & If(PrzerobDokument.Length > 0, " ", "") & "Błąd wydruku " & ex.ToString
                    End Try

                    Try
                        oDokDst.Zamknij()
                        Runtime.InteropServices.Marshal.ReleaseComObject(oDokDst)
                        oDokDst = Nothing
                    Catch ex As Exception
                    End Try
                End If

                If Not String.IsNullOrEmpty(PrzerobDokument) Then PrzerobDokument = " " & PrzerobDokument 'Na końcu zostawiamy teksty i wypełniamy pierwszy wynik (A po aktualizacjach)
            Else
                ' Failing to set the target's warehouse aborts before the target is created.
                Throw New Exception("~Błąd zmiany magazynu na źródłowy dokumentu" & OSF.OstatniKomunikatBledu)
            End If

        Catch ex As Exception
            ' The prefix is omitted when the message already contains it, so the label is not
            ' doubled. The last argument flags messages containing Anulowano.
            PrzerobDokument = blad_opis(If(ex.Message.Contains("Błąd przetwarzania dokumentu"), "", "Błąd przetwarzania dokumentu: "),
                                        ex, Nothing, Nothing, True, ex.Message.Contains("Anulowano"))
            CzyBlad = True
        End Try

        ' Reached on both paths; after an exception this releases whichever documents were still
        ' open, ignoring closing errors.
        If oDokSrc IsNot Nothing Then
            Try
                oDokSrc.Zamknij()
                Runtime.InteropServices.Marshal.ReleaseComObject(oDokSrc)
                oDokSrc = Nothing
            Catch ex As Exception
            End Try
        End If

        If oDokDst IsNot Nothing Then
            Try
                oDokDst.Zamknij()
                Runtime.InteropServices.Marshal.ReleaseComObject(oDokDst)
                oDokDst = Nothing
            Catch ex As Exception
            End Try
        End If


    End Function

End Class
