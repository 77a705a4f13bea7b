' Wraps one InsERT application object so the rest of the program can reach its managers without
' caring which kind was started. SferaStart has to run first. It either logs into a Navireo object
' or configures an InsERT.GT object and launches a Subiekt, Rewizor, Gratyfikant or Gestor from
' it, then hides its window and stores the product kind, the SQL connection and the Inited flag.
' Every method after SferaStart picks its handle by checking _CzyNavireo first and then
' RodzajProgramu. The query methods record their outcome in _OstatniKomunikatBledu and, when
' messages are enabled, show errors over the form saved at start. ZamknijSfera ends the launched
' process, releases the COM handle and can also close the stored SQL connection.
Option Explicit On
Imports InsERT

Public Class GT_SferaGT
    ''' <summary>
    ''' Stored only after a successful SferaStart, from the connection structure it was given, and
    ''' closed by ZamknijSfera. A failed start leaves any earlier value in place.
    ''' </summary>
    Private LMySQLConn As SqlClient.SqlConnection
    ''' <summary>
    ''' Process id read from the launched object's IdentyfikatorProcesu during SferaStart.
    ''' </summary>
    Private LIdProcesu As Integer
    ''' <summary>
    ''' Copied from the start structure before any validation, so it reflects the requested mode
    ''' even when the start fails. All later dispatch depends on it.
    ''' </summary>
    Private _CzyNavireo As Boolean
    ''' <summary>
    ''' Saved by SferaStart so the query methods can report their errors the same way without taking
    ''' their own parameters.
    ''' </summary>
    Private LPokazujKomunikaty As Boolean
    ''' <summary>
    ''' Form that MeTopMost raises before an error message is shown from a query method.
    ''' </summary>
    Private LMeForm As Form

    ''' <summary>
    ''' Empty after a successful call. Each failing path stores its own text here, and callers read
    ''' it through OstatniKomunikatBledu.
    ''' </summary>
    Private _OstatniKomunikatBledu As String = ""

    ''' <summary>
    ''' Configuration and launcher object for the non-Navireo path. On the Navireo path it is never
    ''' created.
    ''' </summary>
    Private LoGT As InsERT.GT = Nothing

    ''' <summary>
    ''' SferaStart fills at most one of these five handles, the one matching the mode and product
    ''' kind. The rest stay Nothing, and every method checks or reads only the handle that its
    ''' dispatch selects.
    ''' </summary>
    Private LoSGT As Subiekt = Nothing
    Private LoRGT As Rewizor
    Private LoGGT As Gratyfikant = Nothing
    Private LoGeGT As Gestor = Nothing
    Private LoNav As Navireo = Nothing

    ''' <summary>
    ''' These setters replace handles directly without changing Inited, RodzajProgramu or
    ''' _CzyNavireo. Dispatch still follows the values that SferaStart recorded.
    ''' </summary>
    Public Property oGT As InsERT.GT
        Get
            Return LoGT
        End Get
        Set(value As InsERT.GT)
            LoGT = value
        End Set
    End Property
    Public Property oSGT As Subiekt
        Get
            Return LoSGT
        End Get
        Set(value As Subiekt)
            LoSGT = value
        End Set
    End Property

    Public Property oRGT As Rewizor
        Get
            Return LoRGT
        End Get
        Set(value As Rewizor)
            LoRGT = value
        End Set
    End Property

    Public Property oGGT As Gratyfikant
        Get
            Return LoGGT
        End Get
        Set(value As Gratyfikant)
            LoGGT = value
        End Set
    End Property

    Public Property oGeGT As Gestor
        Get
            Return LoGeGT
        End Get
        Set(value As Gestor)
            LoGeGT = value
        End Set
    End Property

    Public Property oNav As Navireo
        Get
            Return LoNav
        End Get
        Set(value As Navireo)
            LoNav = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the enum value 0 until a start succeeds. The Navireo path also stores it right after
    ''' login, before the overall result is known.
    ''' </summary>
    Private _RodzajProgramu As ProduktEnum = CType(0, ProduktEnum)
    Public ReadOnly Property RodzajProgramu() As ProduktEnum
        Get
            Return _RodzajProgramu
        End Get
    End Property
    Public ReadOnly Property CzyNavireo As Boolean
        Get
            Return _CzyNavireo
        End Get
    End Property

    Public ReadOnly Property OstatniKomunikatBledu As String
        Get
            Return _OstatniKomunikatBledu
        End Get
    End Property
    ''' <summary>
    ''' Guards SferaAppActivate, SetActiveWindowsSfera and ZamknijSfera. It mirrors the last
    ''' SferaStart result and is cleared once a close sequence completes without an exception. The
    ''' query and manager methods do not check it.
    ''' </summary>
    Private Inited As Boolean = False
    ''' <summary>
    ''' Returns True only when the required connection data is present and the login or launch did
    ''' not fail. On False, the reason is in OstatniKomunikatBledu and every handle is reset to
    ''' Nothing. OtworzNowyProces only affects the non-Navireo launch.
    ''' </summary>
    Public Function SferaStart(myConnObj As Wspolne_RALSAZA.StructBazaSQL_NonCOM, SferaRodzajProgramu As ProduktEnum, MeForm As Form, Optional PokazujKomunikaty As Boolean = True, Optional OtworzNowyProces As Boolean = True) As Boolean
        Dim ok As Boolean = True
        Dim IdStartHandel As Integer
        ' Used only to pass the SQL password through Dodatki.Szyfruj for mixed authentication.
        Dim oDodatki As Dodatki = New Dodatki
        ' These are stored before the Try, so the Catch block and later methods have the form and
        ' message setting even when the start fails.
        LPokazujKomunikaty = PokazujKomunikaty
        LMeForm = MeForm
        _CzyNavireo = myConnObj.Navireo
        Try
            ' All four values are required: server name, database name, a positive user id and a
            ' non-empty operator name. For example, GTUserId = 0 skips every login and returns
            ' False with the missing-data message.
            If Not String.IsNullOrEmpty(myConnObj.SqlSrv) AndAlso Not String.IsNullOrEmpty(myConnObj.SqlBaza) AndAlso myConnObj.GTUserId > 0 AndAlso Not String.IsNullOrEmpty(myConnObj.GTUserNazwiskoImie) Then
                If _CzyNavireo Then
                    ' A Navireo login needs the decoded operator password. Without it, no object
                    ' is created and the start fails with its own message.
                    If myConnObj.GTUserHasloOdkodowaneOK Then
                        LoNav = New Navireo
                        ' Windows authentication is passed as 1 or 0, followed by the SQL login,
                        ' SQL password, database, two empty strings, mixed authentication, and the
                        ' operator id with the decoded password.
                        LoNav.Zaloguj(myConnObj.SqlSrv, If(myConnObj.WinAuth, 1, 0), myConnObj.SqlLogin, myConnObj.SqlHaslo, myConnObj.SqlBaza, "", "", AutentykacjaEnum.gtaAutentykacjaMieszana, myConnObj.GTUserId, myConnObj.GTUserHasloOdkodowane)
                        ' The window starts hidden. SetActiveWindowsSfera(True) is what shows it.
                        LoNav.Okno.Widoczne = False
                        LIdProcesu = LoNav.IdentyfikatorProcesu
                        _RodzajProgramu = SferaRodzajProgramu
                        _OstatniKomunikatBledu = ""
                        _CzyNavireo = True
                    Else
                        ok = False
                        _OstatniKomunikatBledu = "Błądu uruchamiania Sfery Naviero. Brak odkodowanego hasła"
                    End If
                Else
                    ' Non-Navireo path: fills the GT configuration first, then launches through
                    ' Uruchom.
                    LoGT = New InsERT.GT
                    LoGT.Produkt = SferaRodzajProgramu
                    LoGT.Serwer = myConnObj.SqlSrv
                    LoGT.Baza = myConnObj.SqlBaza
                    LoGT.Operator = myConnObj.GTUserNazwiskoImie 'GTUserLogin - ten login czy GTUserNazwiskoImie zależy od wersji Sfery. Pracujemy na pełnej nazwie
                    LoGT.OperatorHaslo = myConnObj.GTUserHaslo
                    ' Windows authentication needs no SQL credentials. Mixed authentication sets
                    ' the SQL login and the value returned by Dodatki.Szyfruj, while the operator
                    ' password is assigned unchanged.
                    If myConnObj.WinAuth Then
                        LoGT.Autentykacja = AutentykacjaEnum.gtaAutentykacjaWindows
                    Else
                        LoGT.Autentykacja = AutentykacjaEnum.gtaAutentykacjaMieszana
                        LoGT.Uzytkownik = myConnObj.SqlLogin
                        LoGT.UzytkownikHaslo = oDodatki.Szyfruj(myConnObj.SqlHaslo)
                    End If
                    ' The second Uruchom argument is picked only from the OtworzNowyProces flag.
                    If OtworzNowyProces Then
                        IdStartHandel = 18
                    Else
                        IdStartHandel = 4
                    End If

                    ' Each case launches the product, casts the result to the expected type and
                    ' treats Nothing as failure. On success it hides the window and records the
                    ' process id. A product kind outside these four launches nothing but leaves ok
                    ' True.
                    Select Case SferaRodzajProgramu
                        Case ProduktEnum.gtaProduktSubiekt
                            LoSGT = CType(LoGT.Uruchom(0, IdStartHandel), Subiekt)
                            If LoSGT Is Nothing Then
                                ok = False
                            Else
                                LoSGT.Okno.Widoczne = False
                                LIdProcesu = LoSGT.IdentyfikatorProcesu
                            End If
                        Case ProduktEnum.gtaProduktRewizor
                            LoRGT = CType(LoGT.Uruchom(0, IdStartHandel), Rewizor)
                            If LoRGT Is Nothing Then
                                ok = False
                            Else
                                LoRGT.Okno.Widoczne = False
                                LIdProcesu = LoRGT.IdentyfikatorProcesu
                            End If
                        Case ProduktEnum.gtaProduktGratyfikant
                            LoGGT = CType(LoGT.Uruchom(0, IdStartHandel), Gratyfikant)
                            If LoGGT Is Nothing Then
                                ok = False
                            Else
                                LoGGT.Okno.Widoczne = False
                                LIdProcesu = LoGGT.IdentyfikatorProcesu
                            End If

                        Case ProduktEnum.gtaProduktGestor
                            LoGeGT = CType(LoGT.Uruchom(0, IdStartHandel), Gestor)
                            If LoGeGT Is Nothing Then
                                ok = False
                            Else
                                LoGeGT.Okno.Widoczne = False
                                LIdProcesu = LoGeGT.IdentyfikatorProcesu
                            End If
                    End Select
                    If ok Then
                        _OstatniKomunikatBledu = ""
                        _CzyNavireo = False
                    Else
                        ' One message covers every case where Uruchom returned Nothing.
                        _OstatniKomunikatBledu = "Nie wybrano podmiotu mającego uruchomioną Sferę GT"
                    End If
                End If
            Else
                _OstatniKomunikatBledu = "Brak wymaganych danych do uruchomienia Sfery"
                ok = False
            End If
            ' Product kind and connection are kept only on success. Failures from the checks above
            ' are shown here instead, when enabled.
            If ok Then
                _RodzajProgramu = SferaRodzajProgramu
                LMySQLConn = myConnObj.SqlConn 'zapiszmy sobie otwarte pólączenie, żeby prościej do niego dobrać się przy wyłączaniu
            Else
                If PokazujKomunikaty Then
                    ' The calling form is raised before blad, so the message appears over it.
                    ' DoEvents then lets pending window messages run.
                    MeTopMost(MeForm)
                    blad(OstatniKomunikatBledu)
                    Application.DoEvents()
                End If
            End If
        Catch ex1 As Exception
            ' Any exception from login, configuration, launch or cast lands here. blad_opis also
            ' receives the connection and database name to build the stored text.
            ok = False
            _OstatniKomunikatBledu = blad_opis("Błąd Sfery uruchamiania Insert. Opis błędu: ", ex1, myConnObj.SqlConn, myConnObj.SqlBaza)
            If PokazujKomunikaty Then
                MeTopMost(MeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
        End Try
        ' On failure every handle is dropped, including a partly created LoNav or LoGT. This is
        ' done without Zakoncz or ReleaseComObject.
        If Not ok Then
            LoSGT = Nothing
            LoRGT = Nothing
            LoGGT = Nothing
            LoGeGT = Nothing
            LoNav = Nothing

            LoGT = Nothing
        End If
        ' Because Inited tracks the latest result, a failed second start disables the window and
        ' close methods even if an earlier start succeeded.
        Inited = ok
        Return ok
    End Function

    ''' <summary>
    ''' Brings the launched process to the foreground by its process id, and does nothing before a
    ''' successful start. AppActivate throws when it finds no window for that id; that exception and
    ''' any other are ignored.
    ''' </summary>
    Public Sub SferaAppActivate()
        If Not Inited Then
            Return
        End If
        Try
            If _CzyNavireo Then
                If LoNav IsNot Nothing Then
                    AppActivate(LoNav.IdentyfikatorProcesu)
                End If
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktSubiekt
                        If LoSGT IsNot Nothing Then
                            AppActivate(LoSGT.IdentyfikatorProcesu)
                        End If
                    Case ProduktEnum.gtaProduktRewizor
                        If LoRGT IsNot Nothing Then
                            AppActivate(LoRGT.IdentyfikatorProcesu)
                        End If
                    Case ProduktEnum.gtaProduktGratyfikant
                        If LoGGT IsNot Nothing Then
                            AppActivate(LoGGT.IdentyfikatorProcesu)
                        End If
                    Case ProduktEnum.gtaProduktGestor
                        If LoGeGT IsNot Nothing Then
                            AppActivate(LoGeGT.IdentyfikatorProcesu)
                        End If
                End Select

            End If
        Catch ex As Exception
        End Try
        ' Runs even when activation failed, so pending messages are processed before returning.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' True shows the hidden window, activates it and moves focus to its process. False only hides
    ''' it, then raises MeForm if one was passed. Without MeForm, focus is not reassigned by this
    ''' method.
    ''' </summary>
    Public Sub SetActiveWindowsSfera(ByVal OknoInsertAktywne As Boolean, Optional MeForm As Form = Nothing)
        If Not Inited Then
            Return
        End If

        If OknoInsertAktywne Then
            Try
                If _CzyNavireo Then
                    If LoNav IsNot Nothing Then
                        ' Order per handle: make visible, call Aktywuj, then AppActivate by
                        ' process id. DoEvents after each step processes this program's pending
                        ' messages before the next one.
                        LoNav.Okno.Widoczne = True
                        Application.DoEvents()
                        LoNav.Okno.Aktywuj()
                        Application.DoEvents()
                        AppActivate(LoNav.IdentyfikatorProcesu)
                        Application.DoEvents()
                    End If

                Else
                    Select Case RodzajProgramu
                        Case ProduktEnum.gtaProduktSubiekt
                            If LoSGT IsNot Nothing Then
                                LoSGT.Okno.Widoczne = True
                                Application.DoEvents()
                                LoSGT.Okno.Aktywuj()
                                Application.DoEvents()
                                AppActivate(LoSGT.IdentyfikatorProcesu)
                                Application.DoEvents()
                            End If
                        Case ProduktEnum.gtaProduktRewizor
                            If LoRGT IsNot Nothing Then
                                LoRGT.Okno.Widoczne = True
                                Application.DoEvents()
                                LoRGT.Okno.Aktywuj()
                                Application.DoEvents()
                                AppActivate(LoRGT.IdentyfikatorProcesu)
                                Application.DoEvents()
                            End If
                        Case ProduktEnum.gtaProduktGratyfikant
                            If LoGGT IsNot Nothing Then
                                LoGGT.Okno.Widoczne = True
                                Application.DoEvents()
                                LoGGT.Okno.Aktywuj()
                                Application.DoEvents()
                                AppActivate(LoGGT.IdentyfikatorProcesu)
                                Application.DoEvents()
                            End If
                        Case ProduktEnum.gtaProduktGestor
                            If LoGeGT IsNot Nothing Then
                                LoGeGT.Okno.Widoczne = True
                                Application.DoEvents()
                                LoGeGT.Okno.Aktywuj()
                                Application.DoEvents()
                                AppActivate(LoGeGT.IdentyfikatorProcesu)
                                Application.DoEvents()
                            End If
                    End Select

                End If
            Catch ex As Exception
            End Try
            ' Called once more after the whole show sequence, including when it threw.
            Application.DoEvents()
        Else
            Try

                ' Hiding only clears Widoczne. Errors are ignored, just as in the show branch.
                If _CzyNavireo Then
                    If LoNav IsNot Nothing Then
                        LoNav.Okno.Widoczne = False
                    End If

                Else
                    Select Case RodzajProgramu
                        Case ProduktEnum.gtaProduktSubiekt
                            If LoSGT IsNot Nothing Then
                                LoSGT.Okno.Widoczne = False
                            End If
                        Case ProduktEnum.gtaProduktRewizor
                            If LoRGT IsNot Nothing Then
                                LoRGT.Okno.Widoczne = False
                            End If
                        Case ProduktEnum.gtaProduktGratyfikant
                            If LoGGT IsNot Nothing Then
                                LoGGT.Okno.Widoczne = False
                            End If
                        Case ProduktEnum.gtaProduktGestor
                            If LoGeGT IsNot Nothing Then
                                LoGeGT.Okno.Widoczne = False
                            End If
                    End Select

                End If
            Catch ex As Exception
            End Try
            ' Raising the caller's form after the hide keeps this program in front.
            If MeForm IsNot Nothing Then
                MeTopMost(MeForm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' For the started handle it calls Zakoncz, waits two seconds, then releases the COM reference
    ''' and clears the field. Inited becomes False only if that sequence throws nothing. An
    ''' exception leaves Inited True and may leave the handle set, so the call can be repeated.
    ''' </summary>
    Public Sub ZamknijSfera(Optional ByVal ZamknijPolaczenieSQL As Boolean = True)
        If Inited Then
            If _CzyNavireo Then
                If LoNav IsNot Nothing Then
                    Try
                        If LoNav IsNot Nothing Then LoNav.Zakoncz()
                        ' This fixed 2000 ms pause blocks the calling thread on every close.
                        Threading.Thread.Sleep(2000)
                        If LoNav IsNot Nothing Then
                            ' ReleaseComObject drops this runtime wrapper's reference, so the
                            ' object is not kept alive until garbage collection.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(LoNav)
                            LoNav = Nothing
                        End If
                        Inited = False
                    Catch ex As Exception
                    End Try
                End If
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktSubiekt
                        Try
                            If LoSGT IsNot Nothing Then LoSGT.Zakoncz()
                            Threading.Thread.Sleep(2000)
                            If LoSGT IsNot Nothing Then
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(LoSGT)
                                LoSGT = Nothing
                            End If
                            Inited = False
                        Catch ex As Exception
                        End Try
                    Case ProduktEnum.gtaProduktRewizor
                        Try
                            If LoRGT IsNot Nothing Then LoRGT.Zakoncz()
                            Threading.Thread.Sleep(2000)
                            If LoRGT IsNot Nothing Then
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(LoRGT)
                                LoRGT = Nothing
                            End If
                            Inited = False
                        Catch ex As Exception
                        End Try
                    Case ProduktEnum.gtaProduktGratyfikant
                        Try
                            If LoGGT IsNot Nothing Then LoGGT.Zakoncz()
                            Threading.Thread.Sleep(2000)
                            If LoGGT IsNot Nothing Then
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(LoGGT)
                                LoGGT = Nothing
                            End If
                            Inited = False
                        Catch ex As Exception
                        End Try
                    Case ProduktEnum.gtaProduktGestor
                        Try
                            If LoGeGT IsNot Nothing Then LoGeGT.Zakoncz()
                            Threading.Thread.Sleep(2000)
                            If LoGeGT IsNot Nothing Then
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(LoGeGT)
                                LoGeGT = Nothing
                            End If
                            Inited = False
                        Catch ex As Exception
                        End Try
                End Select

            End If
        End If
        ' Runs whether or not Inited was set, but only if a successful start stored a connection.
        ' Pass False to keep that connection open for the caller. The field is not cleared
        ' afterwards.
        If ZamknijPolaczenieSQL AndAlso LMySQLConn IsNot Nothing Then
            ZamknijSQL(LMySQLConn)
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when the selected handle is Nothing. On the Navireo path, LoNav is
    ''' read without a check, so a missing object raises an exception, the Catch stores a message,
    ''' and "" is still returned.
    ''' </summary>
    Public Function PodmiotNazwa() As String
        Dim x As String = ""
        Try
            If _CzyNavireo Then
                x = LoNav.PodmiotNazwa
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktSubiekt
                        If LoSGT IsNot Nothing Then
                            x = LoSGT.PodmiotNazwa
                        End If
                    Case ProduktEnum.gtaProduktRewizor
                        If LoRGT IsNot Nothing Then
                            x = LoRGT.PodmiotNazwa
                        End If
                    Case ProduktEnum.gtaProduktGratyfikant
                        If LoGGT IsNot Nothing Then
                            x = LoGGT.PodmiotNazwa
                        End If
                    Case ProduktEnum.gtaProduktGestor
                        If LoGeGT IsNot Nothing Then
                            x = LoGeGT.PodmiotNazwa
                        End If
                End Select

            End If
            _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd odczytania danych nazwy podmiotu. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Gives -1 for any kind other than Navireo or Subiekt, and clears the error message in that
    ''' case. For example, under Rewizor it returns -1 with an empty message. Errors, including a
    ''' Nothing handle, also give -1.
    ''' </summary>
    Public Function MagazynId() As Integer
        Dim x As Integer = -1
        Try
            If _CzyNavireo Then
                ' CInt converts the value the object reports. A value outside the Integer range
                ' throws and ends in the Catch with -1.
                x = CInt(LoNav.MagazynId)
            ElseIf RodzajProgramu = ProduktEnum.gtaProduktSubiekt Then 'Gratyfkant nie ma magazynów!
                x = CInt(LoSGT.MagazynId)
            End If
            _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd odczytania danych magazynu. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
            x = -1
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Keeps -1 when the selected handle is Nothing or the kind matches no case, and still clears
    ''' the error message. Only an exception leaves a message behind.
    ''' </summary>
    Public Function OperatorId() As Integer
        Dim x As Integer = -1
        Try
            If _CzyNavireo Then
                x = LoNav.OperatorId
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktSubiekt
                        If LoSGT IsNot Nothing Then
                            x = LoSGT.OperatorId
                        End If
                    Case ProduktEnum.gtaProduktRewizor
                        If LoRGT IsNot Nothing Then
                            x = LoRGT.OperatorId
                        End If
                    Case ProduktEnum.gtaProduktGratyfikant
                        If LoGGT IsNot Nothing Then
                            x = LoGGT.OperatorId
                        End If
                    Case ProduktEnum.gtaProduktGestor
                        If LoGeGT IsNot Nothing Then
                            x = LoGeGT.OperatorId
                        End If
                End Select

            End If
            _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd odczytania danych operatora. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
            x = -1
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Ids of zero or less return False without touching the handle or the error message. For
    ''' example, UstawMagazyn(0) leaves the previous OstatniKomunikatBledu as it was. For kinds
    ''' other than Navireo or Subiekt, it returns False with the message cleared.
    ''' </summary>
    Public Function UstawMagazyn(IdMagazynu As Integer) As Boolean
        Dim ok As Boolean = False
        If IdMagazynu > 0 Then 'jak coś jest ujemne, to nie ustawiamy, eby nie było błędu
            Try
                If _CzyNavireo Then
                    LoNav.MagazynId = IdMagazynu
                    ok = True
                ElseIf RodzajProgramu = ProduktEnum.gtaProduktSubiekt Then 'Gratyfkant nie ma magazynów!
                    LoSGT.MagazynId = IdMagazynu
                    ok = True
                End If
                _OstatniKomunikatBledu = ""
            Catch ex As Exception
                _OstatniKomunikatBledu = blad_opis("Błąd ustawienia magazynu. ", ex)
                If LPokazujKomunikaty Then
                    MeTopMost(LMeForm)
                    blad(OstatniKomunikatBledu)
                    Application.DoEvents()
                End If
                ok = False
            End Try
        End If
        Return ok
    End Function

    '09.04.2021
    Public Function KhManager() As KontrahenciManager
        ' Supports Navireo, Subiekt, Rewizor and Gestor. Gratyfikant and unknown kinds fall to
        ' Case Else. The message is cleared only for a non-Nothing result, so a Nothing from a
        ' handle keeps the previous text. A Nothing handle throws and is reported through the
        ' Catch.
        Dim x As KontrahenciManager = Nothing
        Try
            If _CzyNavireo Then
                x = LoNav.KontrahenciManager
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktSubiekt
                        x = LoSGT.KontrahenciManager
                    Case ProduktEnum.gtaProduktRewizor 'to też posiada managera, ale nie można z niego nic odczytac!
                        x = LoRGT.KontrahenciManager
                    Case ProduktEnum.gtaProduktGestor
                        x = LoGeGT.KontrahenciManager
                    Case Else
                        _OstatniKomunikatBledu = "Obiekt nie wspierany przez program"
                End Select
            End If
            If x IsNot Nothing Then _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd ustawienia managera kontrahentów. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
            x = Nothing
        End Try
        Return x
    End Function
    ''' <summary>
    ''' Supported only under Navireo, Subiekt and Gestor. As in KhManager, the message is cleared
    ''' only when a manager is actually returned.
    ''' </summary>
    Public Function TwManager() As TowaryManager
        Dim x As TowaryManager = Nothing
        Try
            If _CzyNavireo Then
                x = LoNav.TowaryManager
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktSubiekt
                        x = LoSGT.TowaryManager
                    Case ProduktEnum.gtaProduktGestor
                        x = LoGeGT.TowaryManager
                    Case Else
                        _OstatniKomunikatBledu = "Obiekt nie wspierany przez program"
                End Select
            End If
            If x IsNot Nothing Then _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd ustawienia managera towarów. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
            x = Nothing
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Supported only under Navireo and Subiekt. Every other kind returns Nothing with the
    ''' unsupported-object message.
    ''' </summary>
    Public Function DokManager() As SuDokumentyManager
        Dim x As SuDokumentyManager = Nothing
        Try
            If _CzyNavireo Then
                x = LoNav.SuDokumentyManager
            ElseIf RodzajProgramu = ProduktEnum.gtaProduktSubiekt Then
                x = LoSGT.SuDokumentyManager
            Else
                _OstatniKomunikatBledu = "Obiekt nie wspierany przez program"
            End If
            If x IsNot Nothing Then _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd ustawienia managera dokumentów. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
            x = Nothing
        End Try
        Return x
    End Function
    ''' <summary>
    ''' Supported only under Navireo, Subiekt and Rewizor. Gratyfikant and Gestor reach Case Else
    ''' and return Nothing.
    ''' </summary>
    Public Function FinManager() As FinManager
        Dim x As FinManager = Nothing
        Try
            If _CzyNavireo Then
                x = LoNav.FinManager
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktSubiekt
                        x = LoSGT.FinManager
                    Case ProduktEnum.gtaProduktRewizor
                        x = LoRGT.FinManager
                    Case Else
                        _OstatniKomunikatBledu = "Obiekt nie wspierany przez program"
                End Select
            End If
            If x IsNot Nothing Then _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd ustawienia managera dokumentów. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
            x = Nothing
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Supported only under Navireo, Subiekt and Rewizor. The same clearing rule applies: a Nothing
    ''' result leaves any earlier message in place.
    ''' </summary>
    Public Function WycBankManager() As InsERT.WyciagiBankoweManager
        Dim x As InsERT.WyciagiBankoweManager = Nothing
        Try
            If _CzyNavireo Then
                x = LoNav.WyciagiBankoweManager
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktSubiekt
                        x = LoSGT.WyciagiBankoweManager
                    Case ProduktEnum.gtaProduktRewizor
                        x = LoRGT.WyciagiBankoweManager

                    Case Else
                        _OstatniKomunikatBledu = "Obiekt nie wspierany przez program"
                End Select
            End If
            If x IsNot Nothing Then _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd ustawienia managera dokumentów. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
            x = Nothing
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Supported only under Navireo and Rewizor. Subiekt, Gratyfikant and Gestor all return Nothing
    ''' with the unsupported-object message.
    ''' </summary>
    Public Function DkrManager() As InsERT.DkrManager
        Dim x As InsERT.DkrManager = Nothing
        Try
            If _CzyNavireo Then
                x = LoNav.DkrManager
            Else
                Select Case RodzajProgramu
                    Case ProduktEnum.gtaProduktRewizor
                        x = LoRGT.DkrManager

                    Case Else
                        _OstatniKomunikatBledu = "Obiekt nie wspierany przez program"
                End Select
            End If
            If x IsNot Nothing Then _OstatniKomunikatBledu = ""
        Catch ex As Exception
            _OstatniKomunikatBledu = blad_opis("Błąd ustawienia managera dokumentów. ", ex)
            If LPokazujKomunikaty Then
                MeTopMost(LMeForm)
                blad(OstatniKomunikatBledu)
                Application.DoEvents()
            End If
            x = Nothing
        End Try
        Return x
    End Function

End Class
