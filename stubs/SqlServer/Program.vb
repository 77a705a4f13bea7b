' Zastępuje Microsoft SQL Server: serwer TDS na 127.0.0.1, bazy w plikach SQLite (NAZWA.db w folderze danych)
Module Program
    Public Const Wersja As String = "Microsoft SQL Server 2014 - 12.0.2000.8 (zastępczy serwer na SQLite)"
    Public Port As Integer = 1433
    Public Dane As String = "dane"
    Public DomyslnaBaza As String = "master"
    Public Loginy As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private licznik As Integer = 50

    ''' <summary>
    ''' mono SqlServer.exe [--port N] [--dane FOLDER]                                – serwer
    ''' mono SqlServer.exe [--dane FOLDER] --baza NAZWA (--sqlite PLIK | --tsql PLIK)… – tworzy/uzupełnia bazę skryptami i kończy
    ''' Zmienne SQLSERVER_PORT i SQLSERVER_DANE zastępują ustawienia z SqlServer.ini; opcje zastępują zmienne.
    ''' </summary>
    Function Main(args As String()) As Integer
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        For Each linia In File.ReadAllLines(Path.Combine(folder, "SqlServer.ini"))
            Dim p = linia.IndexOf("="c)
            If linia.StartsWith(";") OrElse p < 0 Then Continue For
            Dim w = linia.Substring(p + 1).Trim
            Select Case linia.Substring(0, p).Trim.ToLower
                Case "port" : Port = CInt(w)
                Case "dane" : Dane = w
                Case "baza" : DomyslnaBaza = w
                Case "login" : Loginy(w.Split(";"c)(0)) = w.Substring(w.IndexOf(";"c) + 1)
            End Select
        Next
        If Environment.GetEnvironmentVariable("SQLSERVER_PORT") <> "" Then Port = CInt(Environment.GetEnvironmentVariable("SQLSERVER_PORT"))
        If Environment.GetEnvironmentVariable("SQLSERVER_DANE") <> "" Then Dane = Environment.GetEnvironmentVariable("SQLSERVER_DANE")
        Dim baza As String = Nothing, skrypty As New List(Of String())
        For i = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--port" : Port = CInt(args(i + 1))
                Case "--dane" : Dane = args(i + 1)
                Case "--baza" : baza = args(i + 1)
                Case "--sqlite", "--tsql" : skrypty.Add({args(i), args(i + 1)})
            End Select
        Next
        Dane = Path.GetFullPath(Path.Combine(folder, Dane))
        Directory.CreateDirectory(Dane)
        If baza IsNot Nothing Then Return WykonajSkrypty(baza, skrypty)

        ' Listens only on the loopback address, so only local clients can connect, unlike SQL
        ' Server, which can also accept TCP connections from other hosts.
        Dim s As New TcpListener(IPAddress.Loopback, Port)
        s.Start()
        Console.WriteLine("SqlServer: 127.0.0.1," & CType(s.LocalEndpoint, IPEndPoint).Port & ", dane: " & Dane)
        Do
            Dim k = s.AcceptTcpClient()
            k.NoDelay = True
            ' Each connection gets the next number from a shared counter, starting at 51, and is
            ' served on its own background thread.
            Dim p As New Polaczenie(k, Interlocked.Increment(licznik))
            Dim w As New Thread(AddressOf p.Obsluz) With {.IsBackground = True}
            w.Start()
        Loop
    End Function

    ''' <summary>Skrypty instalacyjne: --sqlite wprost do SQLite, --tsql przez tłumacza (partie rozdzielone liniami GO).</summary>
    Private Function WykonajSkrypty(nazwa As String, lista As List(Of String())) As Integer
        Using b As New Baza(nazwa, Path.Combine(Dane, nazwa & ".db"), True)
            Dim tl As New Tlumacz With {.Bazy = Function() Directory.GetFiles(Dane, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f))}
            b.Wykonaj("PRAGMA journal_mode=WAL")
            For Each s In lista
                Try
                    Dim tekst = File.ReadAllText(s(1))
                    If s(0) = "--sqlite" Then
                        b.WykonajSkrypt("BEGIN;" & tekst & ";COMMIT;")
                        Continue For
                    End If
                    For Each partia In RegularExpressions.Regex.Split(tekst, "^\s*GO\s*$", RegularExpressions.RegexOptions.Multiline Or RegularExpressions.RegexOptions.IgnoreCase)
                        tl.Wczytaj(b)
                        For Each p In tl.Przetlumacz(partia)
                            If p.Sql IsNot Nothing Then b.Wykonaj(p.Sql)
                        Next
                    Next
                Catch ex As Exception
                    Console.Error.WriteLine(s(1) & ": " & ex.Message)
                    Return 1
                End Try
            Next
        End Using
        Return 0
    End Function
End Module
