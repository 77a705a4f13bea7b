Imports System.Data.Common
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Zestawienie własne Subiekta GT uruchamiające Zamówienia GT: Subiekt tworzy je po ProgId i woła
''' Wykonaj z danymi swojego połączenia, operatora i magazynu. Program startuje jako osobny proces
''' (ZamowieniaGT.exe obok tej biblioteki), więc jego End nie kończy Subiekta.
''' </summary>
<ComVisible(True)>
<Guid("D2DCFD3D-0DAC-44AE-B2E6-A78E4A572D63")>
<ProgId("ZestManLib.ZamowieniaGT")>
<ClassInterface(ClassInterfaceType.None)>
Public Class ZestawienieZamowieniaGT
    Implements IZestawienieWlasne

    ''' <summary>Program, dla którego jest zestawienie: 1 = Subiekt GT.</summary>
    Public Const ProgramSubiektGT As Integer = 1

    ''' <summary>Nazwy zmiennych środowiska, którymi dane hosta trafiają do fm_konfiguracja_bazy.Init.</summary>
    Public Const ZmiennaSerwer As String = "ZGT_COM_SERWER"
    Public Const ZmiennaBaza As String = "ZGT_COM_BAZA"
    Public Const ZmiennaWinAuth As String = "ZGT_COM_WINAUTH"
    Public Const ZmiennaLogin As String = "ZGT_COM_LOGIN"
    Public Const ZmiennaHaslo As String = "ZGT_COM_HASLO"
    Public Const ZmiennaOperator As String = "ZGT_COM_OPERATOR"
    Public Const ZmiennaMagazyn As String = "ZGT_COM_MAGAZYN"

    ''' <summary>Uruchomiony proces programu (Nothing, dopóki Wykonaj nie zostało wywołane).</summary>
    Public Proces As Process

    Public ReadOnly Property Nazwa As String Implements IZestawienieWlasne.Nazwa
        Get
            Return "Zamówienia GT"
        End Get
    End Property

    Public ReadOnly Property Opis As String Implements IZestawienieWlasne.Opis
        Get
            Return "Zamówienia GT - Przekształcanie dokumentów"
        End Get
    End Property

    Public ReadOnly Property Programy As Integer Implements IZestawienieWlasne.Programy
        Get
            Return ProgramSubiektGT
        End Get
    End Property

    Public Sub Wykonaj(pZestawienieComDane As IZestawienieComDane) Implements IZestawienieWlasne.Wykonaj
        ' Połączenie ADO hosta: serwer, baza i login SQL z jego ConnectionString.
        Dim cs As New DbConnectionStringBuilder With {.ConnectionString = CStr(CallByName(pZestawienieComDane.Connection, "ConnectionString", CallType.Get))}
        Dim Wartosc = Function(klucz As String) If(cs.ContainsKey(klucz), CStr(cs(klucz)), "")
        Dim sp As New ProcessStartInfo(Path.Combine(Path.GetDirectoryName(GetType(ZestawienieZamowieniaGT).Assembly.Location), "ZamowieniaGT.exe")) With {.UseShellExecute = False}
        sp.EnvironmentVariables(ZmiennaSerwer) = Wartosc("Data Source")
        sp.EnvironmentVariables(ZmiennaBaza) = Wartosc("Initial Catalog")
        sp.EnvironmentVariables(ZmiennaWinAuth) = If(Wartosc("Integrated Security") <> "", "1", "0")
        sp.EnvironmentVariables(ZmiennaLogin) = Wartosc("User ID")
        sp.EnvironmentVariables(ZmiennaHaslo) = Wartosc("Password")
        sp.EnvironmentVariables(ZmiennaOperator) = pZestawienieComDane.PersonelIdentyfikator
        sp.EnvironmentVariables(ZmiennaMagazyn) = pZestawienieComDane.MagazynId.ToString
        Proces = Process.Start(sp)
    End Sub

End Class
