Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Prywatna instancja zastępnika SQL Servera (stubs/SqlServer/start.sh) ze świeżą bazą demo na wolnym
''' porcie oraz ProgId DbMan.CoScrambler w rejestrze Mono – tak jak robi to start.sh programu.
''' </summary>
Public Module Srodowisko

    Public ReadOnly Repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))
    Public Const Baza As String = "SubiektDemo"
    Public Const Login As String = "sa"
    Public Const Haslo As String = "Demo1234"
    ''' <summary>
    ''' A value of 0 means no instance has been started in this process; Uruchom returns early when
    ''' it is positive, and Zatrzymaj resets it.
    ''' </summary>
    Private _port As Integer = 0
    Private _dane As String
    ''' <summary>
    ''' True when the port came from the parent process, so Zatrzymaj neither stops that instance
    ''' nor deletes its data.
    ''' </summary>
    Private _wspolny As Boolean

    Public ReadOnly Property Serwer As String
        Get
            ' The first read starts the instance, so every connection goes through Uruchom without
            ' a separate setup call.
            Uruchom()
            Return "127.0.0.1," & _port
        End Get
    End Property

    Public Function Polaczenie() As SqlConnection
        Dim c As New SqlConnection("Server=" & Serwer & ";Database=" & Baza & ";User ID=" & Login & ";Password=" & Haslo & ";")
        ' The connection is returned already open; the caller must dispose it, as Wartosc does
        ' with Using.
        c.Open()
        Return c
    End Function

    ''' <summary>Zapytanie z parametrami @p0, @p1…; zwraca pierwszą wartość wyniku.</summary>
    Public Function Wartosc(sql As String, ParamArray wartosci As Object()) As Object
        Using c = Polaczenie(), k As New SqlCommand(sql, c)
            For i As Integer = 0 To wartosci.Length - 1
                ' Values bind by position: the first becomes @p0, the second @p1, and so on.
                k.Parameters.AddWithValue("@p" & i, wartosci(i))
            Next
            Return k.ExecuteScalar()
        End Using
    End Function

    Public Sub Wykonaj(sql As String, ParamArray wartosci As Object())
        Wartosc(sql, wartosci)
    End Sub

    Private Sub Uruchom()
        If _port > 0 Then Return
        ' Podproces testu korzysta z instancji procesu nadrzędnego.
        If Integer.TryParse(Environment.GetEnvironmentVariable("ZGT_TEST_PORT"), _port) Then _wspolny = True : Return
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        ' Port 0 makes the system pick a free loopback port; the listener is stopped at once so
        ' the server can bind it, and a port of 41233 gives the directory zgt-testy-41233.
        l.Start() : _port = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
        _dane = Path.Combine(Path.GetTempPath(), "zgt-testy-" & _port)
        ' Leftovers from an earlier run on the same port are removed, so each start gets a fresh
        ' database.
        If Directory.Exists(_dane) Then Directory.Delete(_dane, True)
        Skrypt("")
        Using k = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("DbMan.CoScrambler\CLSID")
            k.SetValue("", "{358DFEB7-A577-46CC-B684-58B8920F35FF}")
        End Using
    End Sub

    Public Sub Zatrzymaj()
        ' Only the process that started the instance stops it and removes its data directory.
        If _port > 0 AndAlso Not _wspolny Then Skrypt("stop") : Directory.Delete(_dane, True)
        _port = 0
    End Sub

    ''' <summary>
    ''' Uruchamia metodę testu w osobnym procesie (gdy program kończy się przez End) z tą samą bazą;
    ''' zwraca kod wyjścia i wypisany tekst.
    ''' </summary>
    Public Function Podproces(metoda As String, Optional sekundy As Integer = 120) As KeyValuePair(Of Integer, String)
        Dim p As New ProcessStartInfo("mono", """" & GetType(Srodowisko).Assembly.Location & """ --dziecko " & metoda) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        ' Reading Serwer first runs Uruchom, so _port is set before it is handed to the child as
        ' ZGT_TEST_PORT; the child's Uruchom then reuses that instance.
        p.EnvironmentVariables("ZGT_TEST_PORT") = If(Serwer <> "", _port.ToString, "")
        Using pr = Process.Start(p)
            ' Standard output is read to the end before waiting, so a child that writes a lot
            ' cannot block on a full pipe; the timeout only starts counting once the stream
            ' closes.
            Dim wyjscie As String = pr.StandardOutput.ReadToEnd()
            ' A child still running after the timeout is killed, and its exit code is returned
            ' along with whatever it printed.
            If Not pr.WaitForExit(sekundy * 1000) Then pr.Kill()
            Return New KeyValuePair(Of Integer, String)(pr.ExitCode, wyjscie)
        End Using
    End Function

    Private Sub Skrypt(arg As String)
        ' Both the start and the stop use the same script; the port and the data directory reach
        ' it through environment variables.
        Dim p As New ProcessStartInfo("bash", """" & Path.Combine(Repo, "stubs", "SqlServer", "start.sh") & """ " & arg) With {.UseShellExecute = False}
        p.EnvironmentVariables("SQLSERVER_PORT") = _port.ToString
        p.EnvironmentVariables("SQLSERVER_DANE") = _dane
        Using pr = Process.Start(p)
            pr.WaitForExit()
            If pr.ExitCode <> 0 Then Throw New Exception("start.sh " & arg & " zakończony kodem " & pr.ExitCode)
        End Using
    End Sub

End Module
