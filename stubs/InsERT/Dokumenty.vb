' Stand-in for InsERT Sfera's Subiekt documents (SuDokumentyManager, SuDokument, SuPozycja, print settings) over the Subiekt database.
Public Enum SubiektDokumentStatusEnum
    gtaSubiektDokumentStatusWycofany = 0
    gtaSubiektDokumentStatusWywolany = 1
    gtaSubiektDokumentStatusOdlozony = 3
    gtaSubiektDokumentStatusBezRezerwacji = 5
    gtaSubiektDokumentStatusZarezerwowany = 6
    gtaSubiektDokumentStatusZrealizowany = 8
End Enum

Public Enum TowarRodzajEnum
    gtaTowarRodzajTowar = 1
    gtaTowarRodzajUsluga = 2
    gtaTowarRodzajOpakowanie = 4
End Enum

Public Enum WydrkuPowiazanyTypEnum
    gtaWydrukPowiazanyTypWZ
    gtaWydrukPowiazanyTypPZ
    gtaWydrukPowiazanyTypKP
    gtaWydrukPowiazanyTypKW
    gtaWydrukPowiazanyTypPrzelew
End Enum

Public Class UstawieniaWydrukuPowiazanego
    Public Property Drukarka As String = ""
    Public Property Drukuj As Boolean = True
End Class

Public Class UstawieniaWydruku
    Friend WzorzecId As Integer
    Friend Powiazane As New Dictionary(Of WydrkuPowiazanyTypEnum, UstawieniaWydrukuPowiazanego)
    Public Property DrukarkaDomyslSysOp As Boolean = True
    Public Property IloscKopii As Integer
    Public Property Drukarka As String = ""
    Public Property DrukujTylkoKopie As Boolean
    Public Property DrukujDokumentGlowny As Boolean = True
    Default Public Property Item(typ As WydrkuPowiazanyTypEnum) As UstawieniaWydrukuPowiazanego
        Get
            If Not Powiazane.ContainsKey(typ) Then Powiazane(typ) = New UstawieniaWydrukuPowiazanego
            Return Powiazane(typ)
        End Get
        Set(value As UstawieniaWydrukuPowiazanego)
            Powiazane(typ) = value
        End Set
    End Property
End Class

Public Class PozycjeBrakujace
    Public Property PomijanieRezerwacji As Boolean
End Class

Public Class SuDokumentyManager
    Public Function DodajFS() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajRS() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajPA() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajPAi() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajWZ() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajWZv() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajRW() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajMM() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajFZ() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajPZ() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajPZv() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajPW() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajZD() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajZK() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajZKzal() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajFM() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajFSd() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajRR() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function DodajRZ() As SuDokument
        Throw New NotImplementedException()
    End Function
    Public Function WczytajDokument(id As Object) As SuDokument
        Throw New NotImplementedException()
    End Function
End Class

Public Class SuPozycje
    Implements IEnumerable
    Friend Lista As New List(Of SuPozycja)
    Public Function Dodaj(towarId As Object) As SuPozycja
        Throw New NotImplementedException()
    End Function
    Public Function DodajUslugeJednorazowa() As SuPozycja
        Throw New NotImplementedException()
    End Function
    Public ReadOnly Property Liczba As Integer
        Get
            Return Lista.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(n As Integer) As SuPozycja
        Get
            Return Lista(n - 1)
        End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Lista.GetEnumerator()
    End Function
End Class

Public Class SuPozycja
    Public Property CenaBruttoPrzedRabatem As Object
    Public Property CenaNettoPoRabacie As Object
    Public Property CenaNettoPrzedRabatem As Object
    Public Property IloscJm As Object
    Public Property Jm As Object
    Public Property Lp As Object
    Public Property Opis As Object
    Public Property RabatProcent As Object
    Public Property TowarId As Object
    Public Property TowarRodzaj As TowarRodzajEnum
    Public Property UslJednNazwa As Object
    Public Property UslJednPKWiU As Object
    Public Property UslugaJednorazowa As Boolean
    Public Property VatId As Object
    Public Sub Usun()
        Throw New NotImplementedException()
    End Sub
End Class

Public Class SuDokument
    Public Property AdresDostawyId As Object
    Public Property AutoPrzeliczanie As Boolean = True
    Public Property CesjaPlatnosciNaOdbiorce As Boolean
    Public Property DataWystawienia As Object
    Public Property DoDokumentuNumerPelny As Object
    Public Property DrukarkaFiskalnaId As Object
    Public Property FlagaKomentarz As Object
    Public Property FlagaNazwa As Object
    Public Property Identyfikator As Object
    Public Property KategoriaId As Object
    Public Property KontrahentId As Object
    Public Property KursCenyDataKursu As Object
    Public ReadOnly Property KwotaDoZaplaty As Object
    Public Property LiczonyOdCenBrutto As Boolean
    Public Property LiczonyOdCenNetto As Boolean
    Public Property MagazynNadawczyId As Object
    Public Property MagazynOdbiorczyId As Object
    Public Property Numer As Object
    Public Property NumerOryginalny As Object
    Public ReadOnly Property NumerPelny As Object
    Public Property NumerRozszerzenie As Object
    Public Property OdbiorcaId As Object
    Public Property PlatnoscGotowkaKwota As Object
    Public Property PlatnoscKartaId As Object
    Public Property PlatnoscKartaKwota As Object
    Public Property PlatnoscKredytId As Object
    Public Property PlatnoscKredytKwota As Object
    Public Property PlatnoscKredytTermin As Object
    Public Property PlatnoscPrzelewKwota As Object
    Public Property PlatnoscRatyId As Object
    Public Property PlatnoscRatyKwota As Object
    Public ReadOnly Property Podtyp As Integer
    Public ReadOnly Property Pozycje As New SuPozycje
    Public ReadOnly Property PozycjeBrakujace As New PozycjeBrakujace
    Public Property RejestrujNaUF As Boolean
    Public Property StatusDokumentu As SubiektDokumentStatusEnum
    Public Property TransakcjaKod As Object
    Public Property TransakcjaRodzajOperacjiVat As Object
    Public ReadOnly Property Typ As Integer
    Public Property Uwagi As Object
    Public Property WSTOInformacjeDodatkowe As Object
    Public Property WSTOPanstwoKonsumentaId As Object
    Public Property WSTOPanstwoRozpoczeciaWysylkiId As Object
    Public Property WalutaDataKursu As Object
    Public Property WalutaKurs As Object
    Public Property WalutaLiczbaJednostek As Object
    Public Property WalutaSymbol As Object

    Public Sub Drukuj(Optional zOknem As Boolean = False)
        Throw New NotImplementedException()
    End Sub
    Public Sub DrukujWgUstawienEx(ustawienia As UstawieniaWydruku)
        Throw New NotImplementedException()
    End Sub
    Public Function PodajUstawieniaDrukowania(wzorzecId As Integer) As UstawieniaWydruku
        Throw New NotImplementedException()
    End Function
    Public Sub PobierzKursWalutyWgParametrow()
        Throw New NotImplementedException()
    End Sub
    Public Sub PobierzParametryKontrahenta()
        Throw New NotImplementedException()
    End Sub
    Public Sub Przelicz()
        Throw New NotImplementedException()
    End Sub
    Public Sub Wyswietl(Optional tylkoDoOdczytu As Boolean = False)
        Throw New NotImplementedException()
    End Sub
    Public Sub Zamknij()
        Throw New NotImplementedException()
    End Sub
    Public Sub Zapisz()
        Throw New NotImplementedException()
    End Sub
    Public Sub ZapiszSymulacja()
        Throw New NotImplementedException()
    End Sub
End Class
