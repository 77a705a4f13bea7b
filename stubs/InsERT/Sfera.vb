' Stand-in for InsERT Sfera for Subiekt GT (GT, Subiekt, Navireo and the other modules, Dodatki): logs in against the Subiekt database.
Imports System.Runtime.InteropServices
Imports System.Threading

Public Enum ProduktEnum
    gtaProduktSubiekt = 1
    gtaProduktRewizor = 2
    gtaProduktGratyfikant = 3
    gtaProduktGestor = 4
End Enum

Public Enum AutentykacjaEnum
    gtaAutentykacjaMieszana = 0
    gtaAutentykacjaWindows = 1
End Enum

''' <summary>
''' These manager classes have empty bodies, whereas the Sfera managers expose methods for reading
''' and editing records, so any code that calls such a method will not compile against this stub.
''' </summary>
Public Class KontrahenciManager
End Class
Public Class TowaryManager
End Class
Public Class FinManager
End Class
Public Class WyciagiBankoweManager
End Class
Public Class DkrManager
End Class

Public Class Okno
    Public Property Widoczne As Boolean = True
    ''' <summary>
    ''' In this stub this only sets the flag, because no application window exists; in Sfera it
    ''' brings the program's main window to the front.
    ''' </summary>
    Public Sub Aktywuj()
        Widoczne = True
    End Sub
End Class

''' <summary>Szyfruj: hasło SQL dla GT.UzytkownikHaslo (Base64 z UTF-8), GT.Uruchom je odwraca.</summary>
Public Class Dodatki
    Public Function Szyfruj(tekst As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(If(tekst, "")))
    End Function
End Class

Public Class GT
    Public Property Produkt As ProduktEnum
    Public Property Serwer As String
    Public Property Baza As String
    Public Property Autentykacja As AutentykacjaEnum
    Public Property Uzytkownik As String
    Public Property UzytkownikHaslo As String
    Public Property [Operator] As String
    Public Property OperatorHaslo As String

    ''' <summary>Loguje operatora (pełna nazwa, hasło operatora jawne) i zwraca moduł wg Produkt; błędne dane = wyjątek.</summary>
    Public Function Uruchom(tryb As Integer, flagi As Integer) As Object
        ' The tryb and flagi arguments are ignored here, whereas Sfera uses them to choose how the
        ' module starts, for example hidden in the background; this stub only opens a database
        ' session for the chosen module.
        Dim m As Modul
        Select Case Produkt
            Case ProduktEnum.gtaProduktRewizor : m = New Rewizor
            Case ProduktEnum.gtaProduktGratyfikant : m = New Gratyfikant
            Case ProduktEnum.gtaProduktGestor : m = New Gestor
            Case Else : m = New Subiekt
        End Select
        Dim win As Boolean = Autentykacja = AutentykacjaEnum.gtaAutentykacjaWindows
        Dim haslo As String = If(win, "", Text.Encoding.UTF8.GetString(Convert.FromBase64String(If(UzytkownikHaslo, ""))))
        m.S = New Sesja(Serwer, Baza, Uzytkownik, haslo, win, [Operator], OperatorHaslo)
        Return m
    End Function
End Class

''' <summary>Wspólne dla modułów: okno, proces, podmiot, operator.</summary>
Public MustInherit Class Modul
    Friend S As Sesja
    Public ReadOnly Property Okno As New Okno
    Public ReadOnly Property IdentyfikatorProcesu As Integer
        Get
            Return Process.GetCurrentProcess().Id
        End Get
    End Property
    Public ReadOnly Property PodmiotNazwa As String
        Get
            Return S.Podmiot
        End Get
    End Property
    Public ReadOnly Property OperatorId As Integer
        Get
            Return S.OperatorId
        End Get
    End Property
    Public Sub Zakoncz()
        ' This only closes the database connection, whereas in Sfera Zakoncz shuts down the
        ' running module instance.
        S.Polaczenie.Close()
    End Sub
End Class

Public Class Subiekt
    Inherits Modul
    Public Property MagazynId As Object
        Get
            Return S.MagazynId
        End Get
        Set(value As Object)
            If CInt(S.Wartosc("SELECT COUNT(*) FROM sl_Magazyn WHERE mag_Id=@p0", CInt(value))) = 0 Then
                Throw New COMException("Magazyn o identyfikatorze " & value.ToString & " nie istnieje.")
            End If
            S.MagazynId = CInt(value)
        End Set
    End Property
    Public ReadOnly Property SuDokumentyManager As New SuDokumentyManager(Me)
    Public ReadOnly Property KontrahenciManager As New KontrahenciManager
    Public ReadOnly Property TowaryManager As New TowaryManager
    Public ReadOnly Property FinManager As New FinManager
    Public ReadOnly Property WyciagiBankoweManager As New WyciagiBankoweManager
End Class

Public Class Navireo
    Inherits Subiekt
    Public ReadOnly Property DkrManager As New DkrManager
    ''' <summary>Loguje operatora po Id z odkodowanym hasłem; błędne dane = wyjątek.</summary>
    Public Sub Zaloguj(serwer As String, autentykacjaWindows As Integer, uzytkownik As String, uzytkownikHaslo As String, baza As String,
                       a As String, b As String, autentykacja As AutentykacjaEnum, operatorId As Integer, operatorHaslo As String)
        S = New Sesja(serwer, baza, uzytkownik, uzytkownikHaslo, autentykacjaWindows <> 0, operatorId, operatorHaslo)
    End Sub
End Class

Public Class Rewizor
    Inherits Modul
    Public ReadOnly Property KontrahenciManager As New KontrahenciManager
    Public ReadOnly Property FinManager As New FinManager
    Public ReadOnly Property WyciagiBankoweManager As New WyciagiBankoweManager
    Public ReadOnly Property DkrManager As New DkrManager
End Class

Public Class Gratyfikant
    Inherits Modul
End Class

Public Class Gestor
    Inherits Modul
    Public ReadOnly Property KontrahenciManager As New KontrahenciManager
    Public ReadOnly Property TowaryManager As New TowaryManager
End Class

''' <summary>Połączenie z bazą podmiotu, operator, bieżący magazyn i wątek okien (UI) jednej sesji.</summary>
Friend Class Sesja
    Friend Polaczenie As SqlConnection
    Friend Transakcja As SqlTransaction
    Friend OperatorId, MagazynId As Integer
    Friend Podmiot As String
    Friend Ui As SynchronizationContext = SynchronizationContext.Current

    ''' <summary>Łączy z bazą; operator aktywny, po Id albo "Nazwisko Imię"; hasło jawne, porównane z uz_Haslo odkodowanym przez DbMan.</summary>
    Sub New(serwer As String, baza As String, login As String, haslo As String, windows As Boolean, oper As Object, operHaslo As String)
        Dim b As New SqlConnectionStringBuilder With {.DataSource = serwer, .InitialCatalog = baza, .IntegratedSecurity = windows}
        If Not windows Then b.UserID = login : b.Password = haslo
        Polaczenie = New SqlConnection(b.ConnectionString)
        Polaczenie.Open()
        Dim t = Tabela("SELECT uz_Id, uz_Haslo FROM pd_Uzytkownik WHERE uz_Aktywny=1 AND (uz_Id=@p0 OR RTRIM(uz_Nazwisko+' '+uz_Imie)=@p1)", If(TypeOf oper Is Integer, oper, -1), oper.ToString)
        If t.Rows.Count = 0 OrElse New DbManLib.CoScrambler().Decode(t.Rows(0)(1).ToString, 16) <> If(operHaslo, "") Then
            Polaczenie.Close()
            Throw New COMException("Nieprawidłowa nazwa lub hasło operatora.")
        End If
        OperatorId = t.Rows(0)(0)
        ' Każda sesja otwiera się w pierwszym magazynie bazy (najniższe mag_Id).
        MagazynId = CInt(Wartosc("SELECT MIN(mag_Id) FROM sl_Magazyn"))
        Podmiot = Wartosc("SELECT TOP 1 pd_Nazwa FROM pd__Podmiot").ToString
    End Sub

    Private Function Polecenie(sql As String, p() As Object) As SqlCommand
        Dim c As New SqlCommand(sql, Polaczenie, Transakcja)
        For i As Integer = 0 To p.Length - 1
            c.Parameters.AddWithValue("@p" & i, If(p(i), DBNull.Value))
        Next
        Return c
    End Function
    Friend Function Tabela(sql As String, ParamArray p() As Object) As DataTable
        Dim t As New DataTable
        SyncLock Me
            Using a As New SqlDataAdapter(Polecenie(sql, p))
                a.Fill(t)
            End Using
        End SyncLock
        Return t
    End Function
    Friend Function Wartosc(sql As String, ParamArray p() As Object) As Object
        SyncLock Me
            Return Polecenie(sql, p).ExecuteScalar()
        End SyncLock
    End Function
    Friend Function Wykonaj(sql As String, ParamArray p() As Object) As Integer
        SyncLock Me
            Return Polecenie(sql, p).ExecuteNonQuery()
        End SyncLock
    End Function
    ''' <summary>INSERT kolumn ze słownika, zwraca nowy identyfikator.</summary>
    Friend Function Wstaw(tabela As String, w As Dictionary(Of String, Object)) As Integer
        Dim k = w.Keys.ToArray()
        Return CInt(Wartosc("INSERT INTO " & tabela & " (" & String.Join(", ", k) & ") VALUES (" & String.Join(", ", k.Select(Function(x, i) "@p" & i)) & "); SELECT SCOPE_IDENTITY()", k.Select(Function(x) w(x)).ToArray()))
    End Function
    ''' <summary>UPDATE kolumn ze słownika (bez klucza) w wierszu klucz=id.</summary>
    Friend Sub Zmien(tabela As String, klucz As String, w As Dictionary(Of String, Object))
        Dim k = w.Keys.Where(Function(x) Not String.Equals(x, klucz, StringComparison.OrdinalIgnoreCase)).ToArray()
        Dim p = k.Select(Function(x) w(x)).ToList()
        p.Add(w(klucz))
        Wykonaj("UPDATE " & tabela & " SET " & String.Join(", ", k.Select(Function(x, i) x & "=@p" & i)) & " WHERE " & klucz & "=@p" & k.Length, p.ToArray())
    End Sub
    ''' <summary>Zapis żądania wydruku/fiskalizacji do pliku INSERT_STUB_LOG (domyślnie %TEMP%/InsERT-stub.log).</summary>
    Friend Shared Sub ZapiszWDzienniku(tekst As String)
        Dim plik As String = Environment.GetEnvironmentVariable("INSERT_STUB_LOG")
        If String.IsNullOrEmpty(plik) Then plik = IO.Path.Combine(IO.Path.GetTempPath(), "InsERT-stub.log")
        IO.File.AppendAllText(plik, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & tekst & Environment.NewLine)
    End Sub
End Class
