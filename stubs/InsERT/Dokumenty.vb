' Stand-in for InsERT Sfera's Subiekt documents (SuDokumentyManager, SuDokument, SuPozycja, print settings) over the Subiekt database.
Imports System.Runtime.InteropServices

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

''' <summary>Dodaj*: nowy, niezapisany dokument w bieżącym magazynie (typ i podtyp jak w PodajParametryDokumentu).</summary>
Public Class SuDokumentyManager
    Private ReadOnly M As Subiekt
    Friend Sub New(m As Subiekt)
        Me.M = m
    End Sub
    Private Function Nowy(typ As Integer, podtyp As Integer) As SuDokument
        Return New SuDokument(M.S, typ, podtyp)
    End Function
    Public Function DodajFS() As SuDokument
        Return Nowy(2, 0)
    End Function
    Public Function DodajRS() As SuDokument
        Return Nowy(4, 0)
    End Function
    Public Function DodajPA() As SuDokument
        Return Nowy(21, 0)
    End Function
    Public Function DodajPAi() As SuDokument
        Return Nowy(21, 2)
    End Function
    Public Function DodajWZ() As SuDokument
        Return Nowy(11, 0)
    End Function
    Public Function DodajWZv() As SuDokument
        Return Nowy(11, 2)
    End Function
    Public Function DodajRW() As SuDokument
        Return Nowy(13, 0)
    End Function
    Public Function DodajMM() As SuDokument
        Return Nowy(9, 0)
    End Function
    Public Function DodajFZ() As SuDokument
        Return Nowy(1, 0)
    End Function
    Public Function DodajPZ() As SuDokument
        Return Nowy(10, 0)
    End Function
    Public Function DodajPZv() As SuDokument
        Return Nowy(10, 2)
    End Function
    Public Function DodajPW() As SuDokument
        Return Nowy(12, 0)
    End Function
    Public Function DodajZD() As SuDokument
        Return Nowy(15, 0)
    End Function
    Public Function DodajZK() As SuDokument
        Return Nowy(16, 0)
    End Function
    Public Function DodajZKzal() As SuDokument
        Return Nowy(16, 1)
    End Function
    Public Function DodajFM() As SuDokument
        Return Nowy(62, 0)
    End Function
    Public Function DodajFSd() As SuDokument
        Return Nowy(2, 1)
    End Function
    Public Function DodajRR() As SuDokument
        Return Nowy(1, 1)
    End Function
    Public Function DodajRZ() As SuDokument
        Return Nowy(3, 0)
    End Function
    Public Function WczytajDokument(id As Object) As SuDokument
        Return New SuDokument(M.S, CInt(id))
    End Function
End Class

''' <summary>Pozycje dokumentu: Item(n) od 1, For Each.</summary>
Public Class SuPozycje
    Implements IEnumerable
    Private ReadOnly Dok As SuDokument
    Friend Lista As New List(Of SuPozycja)
    Friend Usuniete As New List(Of Object)
    Friend Sub New(d As SuDokument)
        Dok = d
    End Sub
    ''' <summary>Towar z kartoteki (jm, VAT, cena: zakupu na FZ/RZ/ZD/PZ/MM/RW/PW, inaczej sprzedaży), za nim jego opakowanie (tw_IdOpakowanie) w tej samej ilości.</summary>
    Public Function Dodaj(towarId As Object) As SuPozycja
        Dim t = Dok.S.Tabela("SELECT * FROM tw__Towar WHERE tw_Id=@p0", CInt(towarId))
        If t.Rows.Count = 0 Then Throw New COMException("Towar o identyfikatorze " & towarId.ToString & " nie istnieje.")
        Dim r = t.Rows(0)
        Dim p As New SuPozycja(Dok, r("tw_Id"), r("tw_Rodzaj")) With {.Jm = r("tw_JednMiary"), .Ilosc = 1D, .CenaMag = If(IsDBNull(r("tw_CenaZakupu")), 0D, r("tw_CenaZakupu"))}
        Lista.Add(p)
        p.VatId = r("tw_IdVatSp")
        If {1, 3, 9, 10, 12, 13, 15}.Contains(Dok.Typ) Then
            p.CenaNettoPrzedRabatem = Math.Round(p.CenaMag / Dok.Kurs, 2)
        ElseIf Dok.LiczonyOdCenBrutto AndAlso Not IsDBNull(r("tw_CenaBrutto")) Then
            p.CenaBruttoPrzedRabatem = Math.Round(CDec(r("tw_CenaBrutto")) / Dok.Kurs, 2)
        ElseIf Not IsDBNull(r("tw_CenaNetto")) Then
            p.CenaNettoPrzedRabatem = Math.Round(CDec(r("tw_CenaNetto")) / Dok.Kurs, 2)
        End If
        If Not IsDBNull(r("tw_IdOpakowanie")) Then p.Opakowanie = Dodaj(r("tw_IdOpakowanie"))
        Return p
    End Function
    ''' <summary>Usługa jednorazowa: bez towaru, najwyższa stawka VAT, cena 0.</summary>
    Public Function DodajUslugeJednorazowa() As SuPozycja
        Dim p As New SuPozycja(Dok, DBNull.Value, TowarRodzajEnum.gtaTowarRodzajUsluga)
        Lista.Add(p)
        p.Jm = "szt."
        p.VatId = Dok.S.Wartosc("SELECT TOP 1 vat_Id FROM sl_StawkaVAT ORDER BY vat_Stawka DESC")
        p.IloscJm = 1D
        Return p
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
        Return Lista.ToArray().GetEnumerator()
    End Function
End Class

''' <summary>Pozycja: ceny przed rabatem w walucie dokumentu; netto i brutto trzymane razem przez stawkę VAT.</summary>
Public Class SuPozycja
    Private ReadOnly Dok As SuDokument
    Friend ObId As Object = DBNull.Value
    Friend Netto, Brutto, Rabat, Ilosc, VatProc, CenaMag As Decimal, Znak As Integer = 1
    Friend Opakowanie As SuPozycja
    Private mVatId As Object = DBNull.Value
    Public ReadOnly Property TowarId As Object
    Public ReadOnly Property TowarRodzaj As TowarRodzajEnum
    Public Property Jm As Object = DBNull.Value
    Public Property Opis As Object = DBNull.Value
    Public Property UslJednNazwa As Object = DBNull.Value
    Public Property UslJednPKWiU As Object = DBNull.Value

    Friend Sub New(d As SuDokument, towarId As Object, rodzaj As Integer)
        Dok = d
        Me.TowarId = towarId
        TowarRodzaj = rodzaj
    End Sub
    ''' <summary>Pozycja zapisana (wiersz dok_Pozycja); usługa jednorazowa: ob_Opis = nazwa + LF + opis.</summary>
    Friend Sub New(d As SuDokument, r As DataRow)
        Me.New(d, r("ob_TowId"), r("ob_TowRodzaj"))
        ObId = r("ob_Id") : Jm = r("ob_Jm") : Ilosc = r("ob_Ilosc") : Rabat = r("ob_Rabat") : Znak = r("ob_Znak") : CenaMag = r("ob_CenaMag")
        mVatId = r("ob_VatId") : VatProc = r("ob_VatProc") : UslJednPKWiU = r("ob_PKWiU")
        Netto = r("ob_CenaNetto") / d.Kurs : Brutto = r("ob_CenaBrutto") / d.Kurs
        If d.LiczonyOdCenNetto Then Netto = r("ob_CenaWaluta") Else Brutto = r("ob_CenaWaluta")
        If UslugaJednorazowa AndAlso Not IsDBNull(r("ob_Opis")) Then
            Dim t() As String = r("ob_Opis").ToString.Split(ChrW(10))
            UslJednNazwa = t(0)
            If t.Length > 1 Then Opis = t(1)
        Else
            Opis = r("ob_Opis")
        End If
    End Sub

    Public ReadOnly Property UslugaJednorazowa As Boolean
        Get
            Return IsDBNull(TowarId)
        End Get
    End Property
    Public ReadOnly Property Lp As Object
        Get
            Return Dok.Pozycje.Lista.IndexOf(Me) + 1
        End Get
    End Property
    Public Property IloscJm As Object
        Get
            Return Ilosc
        End Get
        Set(v As Object)
            Ilosc = CDec(v)
            If Opakowanie IsNot Nothing AndAlso Dok.Pozycje.Lista.Contains(Opakowanie) Then Opakowanie.Ilosc = Ilosc
        End Set
    End Property
    Public Property RabatProcent As Object
        Get
            Return Rabat
        End Get
        Set(v As Object)
            Rabat = CDec(v)
        End Set
    End Property
    Public Property CenaNettoPrzedRabatem As Object
        Get
            Return Netto
        End Get
        Set(v As Object)
            Netto = CDec(v)
            Brutto = Math.Round(Netto * (100 + VatProc) / 100, 2)
        End Set
    End Property
    Public Property CenaBruttoPrzedRabatem As Object
        Get
            Return Brutto
        End Get
        Set(v As Object)
            Brutto = CDec(v)
            Netto = Math.Round(Brutto * 100 / (100 + VatProc), 2)
        End Set
    End Property
    Public ReadOnly Property CenaNettoPoRabacie As Object
        Get
            Return PoRabacie(Netto)
        End Get
    End Property
    ''' <summary>Stawka z sl_StawkaVAT; cena liczona z drugiej (wg LiczonyOdCen*) idzie za nią.</summary>
    Public Property VatId As Object
        Get
            Return mVatId
        End Get
        Set(v As Object)
            Dim st As Object = Dok.S.Wartosc("SELECT vat_Stawka FROM sl_StawkaVAT WHERE vat_Id=@p0", v)
            If st Is Nothing Then Throw New COMException("Stawka VAT o identyfikatorze " & v.ToString & " nie istnieje.")
            mVatId = v : VatProc = CDec(st)
            If Dok.LiczonyOdCenNetto Then CenaNettoPrzedRabatem = Netto Else CenaBruttoPrzedRabatem = Brutto
        End Set
    End Property
    Public Sub Usun()
        Dok.Pozycje.Lista.Remove(Me)
        If Not IsDBNull(ObId) Then Dok.Pozycje.Usuniete.Add(ObId)
    End Sub

    Private Function PoRabacie(cena As Decimal) As Decimal
        Return Math.Round(cena * (100 - Rabat) / 100, 2)
    End Function
    ''' <summary>Wartości netto, VAT, brutto w PLN od ceny po rabacie wg LiczonyOdCen*; magazynowe bez VAT.</summary>
    Friend Function Wartosci() As Decimal()
        Dim n, b As Decimal
        If Dok.LiczonyOdCenNetto OrElse Dok.BezVat Then
            n = Math.Round(Ilosc * PoRabacie(Math.Round(Netto * Dok.Kurs, 2)), 2)
            b = n + If(Dok.BezVat, 0, Math.Round(n * VatProc / 100, 2))
        Else
            b = Math.Round(Ilosc * PoRabacie(Math.Round(Brutto * Dok.Kurs, 2)), 2)
            n = Math.Round(b * 100 / (100 + VatProc), 2)
        End If
        Return {n, b - n, b}
    End Function
    ''' <summary>Wiersz dok_Pozycja do zapisu (ceny i wartości w PLN, ob_CenaWaluta w walucie).</summary>
    Friend Function Wiersz(kolumna As String, dokId As Integer, lp As Integer) As Dictionary(Of String, Object)
        Dim w = Wartosci(), k As Decimal = Dok.Kurs
        Return New Dictionary(Of String, Object) From {
            {"ob_Id", ObId}, {kolumna, dokId}, {kolumna.Replace("Id", "Lp"), lp}, {"ob_TowId", TowarId}, {"ob_TowRodzaj", CInt(TowarRodzaj)},
            {"ob_Ilosc", Ilosc}, {"ob_Jm", Jm}, {"ob_Rabat", Rabat}, {"ob_VatId", mVatId}, {"ob_VatProc", VatProc},
            {"ob_CenaWaluta", If(Dok.LiczonyOdCenNetto, Netto, Brutto)}, {"ob_CenaNetto", Math.Round(Netto * k, 2)}, {"ob_CenaBrutto", Math.Round(Brutto * k, 2)},
            {"ob_CenaNettoPoRab", PoRabacie(Math.Round(Netto * k, 2))}, {"ob_CenaBruttoPoRab", PoRabacie(Math.Round(Brutto * k, 2))},
            {"ob_WartNetto", w(0)}, {"ob_WartVat", w(1)}, {"ob_WartBrutto", w(2)}, {"ob_Znak", Znak}, {"ob_CenaMag", CenaMag}, {"ob_WartMag", Math.Round(Ilosc * CenaMag, 2)},
            {"ob_Opis", If(UslugaJednorazowa, UslJednNazwa.ToString & If(IsDBNull(Opis) OrElse Opis.ToString = "", "", vbLf & Opis.ToString), Opis)},
            {"ob_PKWiU", UslJednPKWiU}}
    End Function
End Class

''' <summary>Dokument: nagłówek to kolumny dok__Dokument (słownik H), pozycje dok_Pozycja, flaga fl_Wartosc, skutek w tw_Stan.</summary>
Public Class SuDokument
    Friend S As Sesja
    Friend H As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private Stan As New List(Of Object())
    Private mFlaga As Object = DBNull.Value, mFlagaKom As Object = DBNull.Value, FlagaZmieniona As Boolean
    Public ReadOnly Property Pozycje As New SuPozycje(Me)
    Public ReadOnly Property PozycjeBrakujace As New PozycjeBrakujace
    Public Property AutoPrzeliczanie As Boolean = True
    Public Property DrukarkaFiskalnaId As Object = DBNull.Value
    Public Property RejestrujNaUF As Boolean
    Public Property KursCenyDataKursu As Object = DBNull.Value
    Public Property WSTOInformacjeDodatkowe As Object = DBNull.Value
    Public Property WSTOPanstwoKonsumentaId As Object = DBNull.Value
    Public Property WSTOPanstwoRozpoczeciaWysylkiId As Object = DBNull.Value

    Friend Sub New(s As Sesja, typ As Integer, podtyp As Integer)
        Me.S = s
        H("dok_Typ") = typ : H("dok_PodTyp") = podtyp : H("dok_MagId") = s.MagazynId : H("dok_DataWyst") = Today : H("dok_PlatTermin") = Today
        H("dok_NrPelnyOryg") = "" : H("dok_CenyTyp") = If(typ = 21, 0, 1) : H("dok_Waluta") = "PLN" : H("dok_WalutaKurs") = 1D : H("dok_WalutaLiczbaJednostek") = 1
        H("dok_Status") = CInt(If(typ = 15 OrElse typ = 16, SubiektDokumentStatusEnum.gtaSubiektDokumentStatusBezRezerwacji, SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany))
    End Sub
    Friend Sub New(s As Sesja, id As Integer)
        Me.S = s
        Dim t = s.Tabela("SELECT * FROM dok__Dokument WHERE dok_Id=@p0", id)
        If t.Rows.Count = 0 Then Throw New COMException("Dokument o identyfikatorze " & id & " nie istnieje.")
        For Each c As DataColumn In t.Columns
            H(c.ColumnName) = t.Rows(0)(c)
        Next
        For Each r As DataRow In s.Tabela("SELECT * FROM dok_Pozycja WHERE " & KolumnaPoz & "=@p0 ORDER BY " & KolumnaPoz.Replace("Id", "Lp") & ", ob_Id", id).Rows
            Pozycje.Lista.Add(New SuPozycja(Me, r))
        Next
        Dim f = s.Tabela("SELECT flg_Text, flw_Komentarz FROM fl_Wartosc INNER JOIN fl__Flagi ON flg_Id=flw_IdFlagi WHERE flw_IdObiektu=@p0 AND flw_IdGrupyFlag=@p1", id, GrupaFlag)
        If f.Rows.Count > 0 Then mFlaga = f.Rows(0)(0) : mFlagaKom = f.Rows(0)(1)
        Stan = Skutek()
    End Sub

    Private Property K(kol As String) As Object
        Get
            Dim v As Object = Nothing
            Return If(H.TryGetValue(kol, v), v, DBNull.Value)
        End Get
        Set(v As Object)
            H(kol) = If(v, DBNull.Value)
        End Set
    End Property
    Private Function D(kol As String) As Decimal
        Return If(IsDBNull(K(kol)), 0D, CDec(K(kol)))
    End Function
    ''' <summary>PLN za jednostkę waluty; magazynowe bez VAT (WZ, PZ, MM, RW, PW) zawsze w PLN.</summary>
    Friend ReadOnly Property Kurs As Decimal
        Get
            If BezVat Then Return 1D
            Return D("dok_WalutaKurs") / If(D("dok_WalutaLiczbaJednostek") = 0, 1, D("dok_WalutaLiczbaJednostek"))
        End Get
    End Property
    Private ReadOnly Property Magazynowy As Boolean
        Get
            Return {9, 10, 11, 12, 13}.Contains(Typ)
        End Get
    End Property
    Friend ReadOnly Property BezVat As Boolean
        Get
            Return Magazynowy AndAlso Podtyp = 0
        End Get
    End Property
    Private ReadOnly Property KolumnaPoz As String
        Get
            Return If(Magazynowy, "ob_DokMagId", "ob_DokHanId")
        End Get
    End Property
    Private ReadOnly Property GrupaFlag As Integer
        Get
            Select Case Typ
                Case 2, 4, 62 : Return 4
                Case 21 : Return 6
                Case 14 : Return 7
                Case 16 : Return 8
                Case 15 : Return 9
                Case 1, 3 : Return 10
                Case 9, 11, 13 : Return 12
                Case 10, 12 : Return 13
            End Select
            Return -1
        End Get
    End Property

    Public ReadOnly Property Typ As Integer
        Get
            Return CInt(H("dok_Typ"))
        End Get
    End Property
    Public ReadOnly Property Podtyp As Integer
        Get
            Return CInt(H("dok_PodTyp"))
        End Get
    End Property
    Public ReadOnly Property Identyfikator As Object
        Get
            Return K("dok_Id")
        End Get
    End Property
    Public Property Numer As Object
        Get
            Return K("dok_Nr")
        End Get
        Set(v As Object)
            K("dok_Nr") = v
        End Set
    End Property
    Public Property NumerRozszerzenie As Object
        Get
            Return K("dok_NrRoz")
        End Get
        Set(v As Object)
            K("dok_NrRoz") = v
        End Set
    End Property
    Public ReadOnly Property NumerPelny As Object
        Get
            Return K("dok_NrPelny")
        End Get
    End Property
    Public Property NumerOryginalny As Object
        Get
            Return K("dok_NrPelnyOryg")
        End Get
        Set(v As Object)
            K("dok_NrPelnyOryg") = v
        End Set
    End Property
    Public Property DoDokumentuNumerPelny As Object
        Get
            Return K("dok_DoDokNrPelny")
        End Get
        Set(v As Object)
            K("dok_DoDokNrPelny") = v
        End Set
    End Property
    Public Property DataWystawienia As Object
        Get
            Return K("dok_DataWyst")
        End Get
        Set(v As Object)
            If Equals(K("dok_PlatTermin"), K("dok_DataWyst")) Then K("dok_PlatTermin") = CDate(v).Date
            K("dok_DataWyst") = CDate(v).Date
        End Set
    End Property
    Public Property StatusDokumentu As SubiektDokumentStatusEnum
        Get
            Return CInt(H("dok_Status"))
        End Get
        Set(v As SubiektDokumentStatusEnum)
            H("dok_Status") = CInt(v)
        End Set
    End Property
    ''' <summary>Płatnik (adres z historii); pusty odbiorca albo równy dotychczasowemu płatnikowi idzie za nim.</summary>
    Public Property KontrahentId As Object
        Get
            Return K("dok_PlatnikId")
        End Get
        Set(v As Object)
            Dim dotychczasowy As Object = K("dok_PlatnikId")
            K("dok_PlatnikId") = v : K("dok_PlatnikAdreshId") = AdresH(v)
            If IsDBNull(OdbiorcaId) OrElse Equals(OdbiorcaId, dotychczasowy) Then OdbiorcaId = v
        End Set
    End Property
    Public Property OdbiorcaId As Object
        Get
            Return K("dok_OdbiorcaId")
        End Get
        Set(v As Object)
            K("dok_OdbiorcaId") = v : K("dok_OdbiorcaAdreshId") = AdresH(v)
        End Set
    End Property
    Private Function AdresH(khId As Object) As Object
        If khId Is Nothing OrElse IsDBNull(khId) Then Return DBNull.Value
        Dim a As Object = S.Wartosc("SELECT adr_IdHistoria FROM kh__Kontrahent INNER JOIN adr__Ewid ON adr_Id=kh_IdAdresu WHERE kh_Id=@p0", khId)
        If a Is Nothing Then Throw New COMException("Kontrahent o identyfikatorze " & khId.ToString & " nie istnieje.")
        Return a
    End Function
    Public Property AdresDostawyId As Object
        Get
            Return K("dok_AdresDostawyId")
        End Get
        Set(v As Object)
            K("dok_AdresDostawyId") = v
        End Set
    End Property
    Public Property CesjaPlatnosciNaOdbiorce As Boolean
        Get
            Return Not IsDBNull(K("dok_CesjaPlatnosci")) AndAlso CBool(K("dok_CesjaPlatnosci"))
        End Get
        Set(v As Boolean)
            H("dok_CesjaPlatnosci") = v
        End Set
    End Property
    Public Property KategoriaId As Object
        Get
            Return K("dok_KatId")
        End Get
        Set(v As Object)
            K("dok_KatId") = v
        End Set
    End Property
    Public Property Uwagi As Object
        Get
            Return K("dok_Uwagi")
        End Get
        Set(v As Object)
            K("dok_Uwagi") = v
        End Set
    End Property
    Public Property MagazynNadawczyId As Object
        Get
            Return K("dok_MagId")
        End Get
        Set(v As Object)
            K("dok_MagId") = v
        End Set
    End Property
    ''' <summary>MM: magazyn docelowy w dok_OdbiorcaId.</summary>
    Public Property MagazynOdbiorczyId As Object
        Get
            Return K("dok_OdbiorcaId")
        End Get
        Set(v As Object)
            K("dok_OdbiorcaId") = v
        End Set
    End Property
    Public Property LiczonyOdCenNetto As Boolean
        Get
            Return CInt(H("dok_CenyTyp")) = 1
        End Get
        Set(v As Boolean)
            H("dok_CenyTyp") = If(v, 1, 0)
        End Set
    End Property
    Public Property LiczonyOdCenBrutto As Boolean
        Get
            Return Not LiczonyOdCenNetto
        End Get
        Set(v As Boolean)
            LiczonyOdCenNetto = Not v
        End Set
    End Property
    Public Property TransakcjaRodzajOperacjiVat As Object
        Get
            Return K("dok_RodzajOperacjiVat")
        End Get
        Set(v As Object)
            K("dok_RodzajOperacjiVat") = v
        End Set
    End Property
    Public Property TransakcjaKod As Object
        Get
            Return K("dok_TransakcjaKod")
        End Get
        Set(v As Object)
            K("dok_TransakcjaKod") = v
        End Set
    End Property
    Public Property WalutaSymbol As Object
        Get
            Return K("dok_Waluta")
        End Get
        Set(v As Object)
            K("dok_Waluta") = v
        End Set
    End Property
    Public Property WalutaKurs As Object
        Get
            Return K("dok_WalutaKurs")
        End Get
        Set(v As Object)
            K("dok_WalutaKurs") = CDec(v)
        End Set
    End Property
    Public Property WalutaLiczbaJednostek As Object
        Get
            Return K("dok_WalutaLiczbaJednostek")
        End Get
        Set(v As Object)
            K("dok_WalutaLiczbaJednostek") = CInt(v)
        End Set
    End Property
    Public Property WalutaDataKursu As Object
        Get
            Return K("dok_WalutaDataKursu")
        End Get
        Set(v As Object)
            K("dok_WalutaDataKursu") = v
        End Set
    End Property
    Public ReadOnly Property KwotaDoZaplaty As Object
        Get
            Return D("dok_WartBrutto")
        End Get
    End Property
    Public Property PlatnoscGotowkaKwota As Object
        Get
            Return D("dok_KwGotowka")
        End Get
        Set(v As Object)
            H("dok_KwGotowka") = CDec(v)
        End Set
    End Property
    Public Property PlatnoscKartaKwota As Object
        Get
            Return D("dok_KwKarta")
        End Get
        Set(v As Object)
            H("dok_KwKarta") = CDec(v)
        End Set
    End Property
    Public Property PlatnoscKartaId As Object
        Get
            Return K("dok_KartaId")
        End Get
        Set(v As Object)
            K("dok_KartaId") = v
        End Set
    End Property
    Public Property PlatnoscKredytKwota As Object
        Get
            Return D("dok_KwDoZaplaty")
        End Get
        Set(v As Object)
            H("dok_KwDoZaplaty") = CDec(v)
        End Set
    End Property
    ''' <summary>Forma płatności odroczonej (kredyt kupiecki) – w bazie bez osobnej kolumny.</summary>
    Public Property PlatnoscKredytId As Object = DBNull.Value
    Public Property PlatnoscKredytTermin As Object
        Get
            Return K("dok_PlatTermin")
        End Get
        Set(v As Object)
            K("dok_PlatTermin") = v
        End Set
    End Property
    Public Property PlatnoscRatyKwota As Object
        Get
            Return D("dok_KwKredyt")
        End Get
        Set(v As Object)
            H("dok_KwKredyt") = CDec(v)
        End Set
    End Property
    Public Property PlatnoscRatyId As Object
        Get
            Return K("dok_KredytId")
        End Get
        Set(v As Object)
            K("dok_KredytId") = v
        End Set
    End Property
    Public Property PlatnoscPrzelewKwota As Object
        Get
            Return D("dok_KwPrzelew")
        End Get
        Set(v As Object)
            H("dok_KwPrzelew") = CDec(v)
        End Set
    End Property
    Public Property FlagaNazwa As Object
        Get
            Return mFlaga
        End Get
        Set(v As Object)
            mFlaga = If(v, DBNull.Value) : FlagaZmieniona = True
        End Set
    End Property
    Public Property FlagaKomentarz As Object
        Get
            Return mFlagaKom
        End Get
        Set(v As Object)
            mFlagaKom = If(v, DBNull.Value) : FlagaZmieniona = True
        End Set
    End Property

    ''' <summary>Kurs wg dok_Parametr (typ kursu, ostatni/z dnia, data kursu) z tabel banku podstawowego; brak = wyjątek.</summary>
    Public Sub PobierzKursWalutyWgParametrow()
        If WalutaSymbol.ToString = "PLN" Then
            H("dok_WalutaKurs") = 1D : H("dok_WalutaLiczbaJednostek") = 1
            Return
        End If
        Dim p = S.Tabela("SELECT dkp_WalutaKursTyp, dkp_PobierajOstatniKurs, dkp_TypDatyKursu FROM dok_Parametr WHERE dkp_Typ=@p0 AND dkp_PodTyp=@p1", Typ, Podtyp)
        If p.Rows.Count = 0 Then Throw New COMException("Brak parametrów kursu waluty dla dokumentu.")
        Dim data As Date = CDate(DataWystawienia).AddDays(If({2, 3, 5}.Contains(CInt(p.Rows(0)(2))), -1, 0))
        Dim k = S.Tabela("SELECT TOP 1 wk_Data, wk_Zakup, wk_Sredni, wk_Sprzedaz, wl_LiczbaJednostek FROM sl_WalutaKurs INNER JOIN sl_WalutaTabelaKursow ON wtk_Id=wk_IdTabeli " &
                         "INNER JOIN sl_WalutaBank ON wbn_Id=wtk_IdBanku INNER JOIN sl_Waluta ON wl_Symbol=wk_Symbol WHERE wbn_Podstawowy=1 AND wk_Symbol=@p0 AND wk_Data" &
                         If(CBool(p.Rows(0)(1)), "<=", "=") & "@p1 ORDER BY wk_Data DESC", WalutaSymbol, data)
        Dim typKursu As Integer = p.Rows(0)(0)
        If k.Rows.Count = 0 OrElse typKursu < 0 OrElse typKursu > 2 OrElse IsDBNull(k.Rows(0)(1 + typKursu)) Then
            Throw New COMException("Brak kursu waluty " & WalutaSymbol.ToString & " na dzień " & data.ToString("dd.MM.yyyy") & ".")
        End If
        H("dok_WalutaKurs") = CDec(k.Rows(0)(1 + typKursu)) : H("dok_WalutaLiczbaJednostek") = k.Rows(0)(4) : H("dok_WalutaDataKursu") = k.Rows(0)(0)
    End Sub
    ''' <summary>Waluta i forma płatności z kartoteki kontrahenta.</summary>
    Public Sub PobierzParametryKontrahenta()
        Dim t = S.Tabela("SELECT kh_Waluta, fp_Typ, fp_Termin FROM kh__Kontrahent LEFT JOIN sl_FormaPlatnosci ON fp_Id=kh_IdFormaP WHERE kh_Id=@p0", KontrahentId)
        If t.Rows.Count = 0 Then Throw New COMException("Dokument nie ma kontrahenta.")
        If Not IsDBNull(t.Rows(0)(0)) Then WalutaSymbol = t.Rows(0)(0)
        If Not IsDBNull(t.Rows(0)(2)) Then PlatnoscKredytTermin = CDate(DataWystawienia).AddDays(t.Rows(0)(2))
    End Sub

    ''' <summary>
    ''' Sumy z pozycji; KwotaDoZaplaty = brutto. Płatności sumują się do brutto: forma bezgotówkowa, która się
    ''' już nie mieści, jest obcinana do reszty, a gotówka bierze to, co zostaje.
    ''' </summary>
    Public Sub Przelicz()
        Sumy()
        If Magazynowy Then Return
        Dim reszta As Decimal = D("dok_WartBrutto")
        For Each kol In {"dok_KwKarta", "dok_KwDoZaplaty", "dok_KwKredyt", "dok_KwPrzelew"}
            If D(kol) > reszta Then H(kol) = Math.Max(0, reszta)
            reszta -= D(kol)
        Next
        H("dok_KwGotowka") = Math.Max(0, reszta)
    End Sub
    Private Sub Sumy()
        Dim s(2) As Decimal
        For Each p In Pozycje.Lista
            Dim w = p.Wartosci()
            For i = 0 To 2 : s(i) += w(i) : Next
        Next
        H("dok_WartNetto") = s(0) : H("dok_WartVat") = s(1) : H("dok_WartBrutto") = s(2)
    End Sub

    ''' <summary>Skutek w tw_Stan {towar, magazyn, ilość, kolumna}: status wywołany rusza st_Stan (MM też w dok_OdbiorcaId), ZK zarezerwowane st_StanRez.</summary>
    Private Function Skutek() As List(Of Object())
        Dim l As New List(Of Object())
        Dim znak As Integer = If({2, 4, 21, 11, 13, 62, 9}.Contains(Typ), -1, If({1, 3, 10, 12, 14}.Contains(Typ), 1, 0))
        Dim kol As String = "st_Stan"
        If Typ = 16 AndAlso StatusDokumentu = SubiektDokumentStatusEnum.gtaSubiektDokumentStatusZarezerwowany Then
            znak = 1 : kol = "st_StanRez"
        ElseIf StatusDokumentu <> SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany Then
            znak = 0
        End If
        For Each p In Pozycje.Lista
            If znak = 0 OrElse p.UslugaJednorazowa OrElse p.TowarRodzaj = TowarRodzajEnum.gtaTowarRodzajUsluga Then Continue For
            l.Add({p.TowarId, K("dok_MagId"), znak * p.Znak * p.Ilosc, kol})
            If Typ = 9 Then l.Add({p.TowarId, K("dok_OdbiorcaId"), p.Znak * p.Ilosc, kol})
        Next
        Return l
    End Function
    ''' <summary>Zmiana stanów względem zapisanej wersji, po towarze, magazynie i kolumnie.</summary>
    Private Function Zmiany() As IEnumerable(Of Object())
        Return Stan.Select(Function(z) New Object() {z(0), z(1), -CDec(z(2)), z(3)}).Concat(Skutek()).
            GroupBy(Function(z) z(0).ToString & "/" & z(1).ToString & "/" & z(3).ToString).
            Select(Function(g) New Object() {g.First()(0), g.First()(1), g.Sum(Function(z) CDec(z(2))), g.First()(3)})
    End Function
    Private Sub SprawdzStan()
        For Each z In Zmiany().Where(Function(x) CDec(x(2)) < 0 AndAlso x(3) = "st_Stan")
            If IsDBNull(z(1)) Then Throw New COMException("Nie wskazano magazynu dokumentu.")
            Dim st As Object = S.Wartosc("SELECT st_Stan" & If(PozycjeBrakujace.PomijanieRezerwacji, "", "-st_StanRez") & " FROM tw_Stan WHERE st_TowId=@p0 AND st_MagId=@p1", z(0), z(1))
            If If(st Is Nothing OrElse IsDBNull(st), 0D, CDec(st)) + CDec(z(2)) < 0 Then
                Throw New COMException("Brak towaru na magazynie (towar " & z(0).ToString & ", magazyn " & z(1).ToString & "). Błąd 0x80040F60", &H80040F60)
            End If
        Next
    End Sub

    ''' <summary>Sprawdza dokument jak Zapisz (sumy, stany), nic nie zapisując.</summary>
    Public Sub ZapiszSymulacja()
        Sumy()
        SprawdzStan()
    End Sub
    ''' <summary>Numeruje (Numer pusty = następny w typie, magazynie i roku), zapisuje nagłówek, pozycje, flagę i stany w jednej transakcji.</summary>
    Public Sub Zapisz()
        Sumy()
        SprawdzStan()
        If BezVat Then H("dok_Waluta") = "PLN" : H("dok_WalutaKurs") = 1D : H("dok_WalutaLiczbaJednostek") = 1
        Dim nowy As Boolean = IsDBNull(Identyfikator), nowe As New List(Of SuPozycja)
        Dim rok As New Date(CDate(DataWystawienia).Year, 1, 1), stary As New Dictionary(Of String, Object)(H, StringComparer.OrdinalIgnoreCase)
        SyncLock S
            S.Transakcja = S.Polaczenie.BeginTransaction()
            Try
                If IsDBNull(Numer) OrElse CInt(Numer) <= 0 Then
                    H("dok_Nr") = CInt(S.Wartosc("SELECT ISNULL(MAX(dok_Nr),0)+1 FROM dok__Dokument WHERE dok_Typ=@p0 AND dok_MagId=@p1 AND dok_DataWyst>=@p2 AND dok_DataWyst<@p3", Typ, K("dok_MagId"), rok, rok.AddYears(1)))
                    H("dok_NrPelny") = DBNull.Value
                ElseIf nowy AndAlso CInt(S.Wartosc("SELECT COUNT(*) FROM dok__Dokument WHERE dok_Typ=@p0 AND dok_MagId=@p1 AND dok_DataWyst>=@p2 AND dok_DataWyst<@p3 AND dok_Nr=@p4 AND ISNULL(dok_NrRoz,'')=@p5",
                                                   Typ, K("dok_MagId"), rok, rok.AddYears(1), Numer, NumerRozszerzenie.ToString)) > 0 Then
                    Throw New COMException("Dokument o numerze " & Numer.ToString & NumerRozszerzenie.ToString & " już istnieje.")
                End If
                If nowy OrElse IsDBNull(NumerPelny) Then H("dok_NrPelny") = ZlozNumerPelny()
                If nowy Then
                    Dim w As New Dictionary(Of String, Object)(H)
                    w.Remove("dok_Id")
                    H("dok_Id") = S.Wstaw("dok__Dokument", w)
                Else
                    S.Zmien("dok__Dokument", "dok_Id", H)
                End If
                For Each id In Pozycje.Usuniete
                    S.Wykonaj("DELETE FROM dok_Pozycja WHERE ob_Id=@p0", id)
                Next
                For Each p In Pozycje.Lista
                    Dim w = p.Wiersz(KolumnaPoz, Identyfikator, p.Lp)
                    If IsDBNull(p.ObId) Then
                        w.Remove("ob_Id")
                        p.ObId = S.Wstaw("dok_Pozycja", w)
                        nowe.Add(p)
                    Else
                        S.Zmien("dok_Pozycja", "ob_Id", w)
                    End If
                Next
                If FlagaZmieniona Then
                    S.Wykonaj("DELETE FROM fl_Wartosc WHERE flw_IdObiektu=@p0 AND flw_IdGrupyFlag=@p1", Identyfikator, GrupaFlag)
                    If Not IsDBNull(mFlaga) AndAlso mFlaga.ToString <> "" Then
                        Dim f As Object = S.Wartosc("SELECT flg_Id FROM fl__Flagi WHERE flg_IdGrupy=@p0 AND flg_Text=@p1", GrupaFlag, mFlaga)
                        If f Is Nothing Then Throw New COMException("Flaga """ & mFlaga.ToString & """ nie istnieje w grupie " & GrupaFlag & ".")
                        S.Wykonaj("INSERT INTO fl_Wartosc (flw_IdGrupyFlag, flw_IdFlagi, flw_IdObiektu, flw_Komentarz) VALUES (@p0, @p1, @p2, @p3)", GrupaFlag, f, Identyfikator, mFlagaKom)
                    End If
                End If
                For Each z In Zmiany()
                    If S.Wykonaj("UPDATE tw_Stan SET " & z(3) & "=" & z(3) & "+@p2 WHERE st_TowId=@p0 AND st_MagId=@p1", z(0), z(1), z(2)) = 0 Then
                        S.Wykonaj("INSERT INTO tw_Stan (st_TowId, st_MagId, " & z(3) & ") VALUES (@p0, @p1, @p2)", z(0), z(1), z(2))
                    End If
                Next
                S.Transakcja.Commit()
            Catch
                S.Transakcja.Rollback()
                H = stary
                For Each p In nowe
                    p.ObId = DBNull.Value
                Next
                Throw
            Finally
                S.Transakcja = Nothing
            End Try
        End SyncLock
        Pozycje.Usuniete.Clear()
        Stan = Skutek()
        FlagaZmieniona = False
    End Sub
    ''' <summary>Skrót typu, numer z rozszerzeniem, symbol magazynu, rok: "ZK 4A/MAG/2026".</summary>
    Private Function ZlozNumerPelny() As String
        Dim skrot As String = "FZ FS RZ RS MM PZ WZ PW RW ZW ZD ZK PA FM".Split(" "c)(Array.IndexOf({1, 2, 3, 4, 9, 10, 11, 12, 13, 14, 15, 16, 21, 62}, Typ))
        Return skrot & " " & Numer.ToString & NumerRozszerzenie.ToString & "/" & S.Wartosc("SELECT mag_Symbol FROM sl_Magazyn WHERE mag_Id=@p0", K("dok_MagId")).ToString & "/" & CDate(DataWystawienia).ToString("yyyy")
    End Function

    ''' <summary>Okno dokumentu w wątku okien (UI); wraca po jego zamknięciu.</summary>
    Public Sub Wyswietl(Optional tylkoDoOdczytu As Boolean = False)
        Dim pokaz As Threading.SendOrPostCallback = Sub(x)
                                                         Using f As New OknoDokumentu(Me, tylkoDoOdczytu)
                                                             f.ShowDialog()
                                                         End Using
                                                     End Sub
        If S.Ui IsNot Nothing Then
            S.Ui.Send(pokaz, Nothing)
        ElseIf Application.OpenForms.Count > 0 Then
            Application.OpenForms(0).Invoke(pokaz, New Object() {Nothing})
        Else
            pokaz(Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Empty body in this stub: the document is neither closed nor released, unlike Sfera, where
    ''' Zamknij closes the document object.
    ''' </summary>
    Public Sub Zamknij()
    End Sub

    ''' <summary>
    ''' Nothing is printed in this stub. The call only writes a line to Sesja's log, with zOknem
    ''' merely recorded, unlike Sfera, where Drukuj prints the document.
    ''' </summary>
    Public Sub Drukuj(Optional zOknem As Boolean = False)
        Sesja.ZapiszWDzienniku("Drukuj dokument=" & NumerPelny.ToString & " id=" & Identyfikator.ToString & " oknoWydruku=" & zOknem)
    End Sub
    ''' <summary>Ustawienia wzorca z wy_Wzorzec (liczba kopii); brak wzorca = wyjątek.</summary>
    Public Function PodajUstawieniaDrukowania(wzorzecId As Integer) As UstawieniaWydruku
        Dim kopie As Object = S.Wartosc("SELECT wzw_IloscKopii FROM wy_Wzorzec WHERE wzw_Id=@p0", wzorzecId)
        If kopie Is Nothing Then Throw New COMException("Wzorzec wydruku o identyfikatorze " & wzorzecId & " nie istnieje.")
        Return New UstawieniaWydruku With {.WzorzecId = wzorzecId, .IloscKopii = kopie}
    End Function
    ''' <summary>
    ''' This is also only logged in this stub: neither a printout nor, with RejestrujNaUF set, a
    ''' fiscal registration happens, unlike Sfera, which prints according to these settings.
    ''' </summary>
    Public Sub DrukujWgUstawienEx(u As UstawieniaWydruku)
        If RejestrujNaUF Then Sesja.ZapiszWDzienniku("RejestrujNaUF dokument=" & NumerPelny.ToString & " id=" & Identyfikator.ToString & " drukarkaFiskalna=" & DrukarkaFiskalnaId.ToString)
        Sesja.ZapiszWDzienniku("DrukujWgUstawienEx dokument=" & NumerPelny.ToString & " id=" & Identyfikator.ToString & " wzorzec=" & u.WzorzecId &
                     " drukarka=" & If(u.DrukarkaDomyslSysOp, "(domyślna)", u.Drukarka) & " kopie=" & u.IloscKopii & " tylkoKopie=" & u.DrukujTylkoKopie &
                     " glowny=" & u.DrukujDokumentGlowny & String.Concat(u.Powiazane.Select(Function(p) " " & p.Key.ToString.Replace("gtaWydrukPowiazanyTyp", "") & "=" & If(p.Value.Drukuj, p.Value.Drukarka, "nie"))))
    End Sub
End Class
