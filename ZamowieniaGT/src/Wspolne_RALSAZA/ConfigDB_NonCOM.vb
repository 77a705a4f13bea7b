Imports System.Data.SqlClient

Namespace Global.Wspolne_RALSAZA

    Public Module ConfigDB_NonCOM

        ''' <summary>
        ''' Each query reads only the first row it returns.
        ''' </summary>
        Private Const ZapytanieWersja As String = "SELECT TOP 1 sw_Numer FROM dbo.sys_Wersja"
        Private Const ZapytaniePodmiot As String = "SELECT TOP 1 pd_Nazwa FROM dbo.pd__Podmiot"
        Private Const ZapytanieNip As String = "SELECT TOP 1 pd_NIP AS nip FROM dbo.pd__Podmiot"
        Private Const ZapytanieSesja As String = "DELETE FROM dbo.pd_Sesja WHERE ses_Spid=@@SPID; " &
            "INSERT INTO dbo.pd_Sesja (ses_UzytkId, ses_Aplikacja, ses_Stanowisko, ses_Spid, ses_Start) VALUES (@op, @app, @stan, @@SPID, GETDATE())"

        ''' <summary>
        ''' Tworzy i otwiera Myconn.SqlConn z danych serwera, bazy i loginu SQL, odczytuje wersję bazy
        ''' (GTWersja) i nazwę podmiotu (GTNazwaPodmiotu). Przy błędzie pokazuje przyczynę i zwraca False.
        ''' </summary>
        Public Function UstawSQL(ByVal Myconn As StructBazaSQL_NonCOM, ByVal NazwaAplikacji As String, Optional ByVal Okno As Form = Nothing) As Boolean
            Try
                ' With WinAuth the Windows identity is used; otherwise the SQL login and password
                ' are added on the next line. ApplicationName reports NazwaAplikacji to the
                ' server.
                Dim b As New SqlConnectionStringBuilder With {.DataSource = Myconn.SqlSrv, .InitialCatalog = Myconn.SqlBaza, .IntegratedSecurity = Myconn.WinAuth, .ApplicationName = NazwaAplikacji}
                If Not Myconn.WinAuth Then b.UserID = Myconn.SqlLogin : b.Password = Myconn.SqlHaslo
                ' Any previous connection in Myconn.SqlConn is closed before it is replaced.
                ZamknijSQL(Myconn.SqlConn)
                Myconn.SqlConn = New SqlConnection(b.ConnectionString)
                Myconn.SqlConn.Open()
                ' Skalar throws its message when there is no row or the value is NULL. That
                ' exception, like a failed open or a failed CInt, is caught below, so the user
                ' sees the cause and the function returns False.
                Myconn.GTWersja = CInt(Skalar(Myconn.SqlConn, ZapytanieWersja, "Brak wersji bazy danych - to nie jest baza podmiotu Subiekta GT"))
                Myconn.GTNazwaPodmiotu = CStr(Skalar(Myconn.SqlConn, ZapytaniePodmiot, "Brak danych podmiotu w bazie"))
                Return True
            Catch ex As Exception
                MeTopMost(Okno)
                blad("Błąd połączenia z bazą danych " & Myconn.SqlBaza & " na serwerze " & Myconn.SqlSrv & NewLine(1), ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Does nothing for Nothing or an already closed connection; any exception from Close is
        ''' discarded.
        ''' </summary>
        Public Sub ZamknijSQL(ByVal Conn As SqlConnection)
            Try
                If Conn IsNot Nothing AndAlso Conn.State <> ConnectionState.Closed Then Conn.Close()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Wynik zapytania do nowej tabeli dt (kolumny zapytania od nowa); przy błędzie dt zostaje bez zmian.
        ''' Parametry - wartości dla nowego SQL (@nazwa).
        ''' </summary>
        Public Function sql_Select(ByVal Conn As SqlConnection, ByVal Otworz As Boolean, ByRef dt As DataTable, ByVal Zapytanie As String, ByVal OpisBledu As String,
                                   Optional ByVal Parametry As SqlParameter() = Nothing, Optional ByVal Timeout As Integer = 30, Optional ByVal Transakcja As SqlTransaction = Nothing) As Boolean
            Try
                ' Fills a fresh table and assigns it to dt only after Fill succeeds, so on error
                ' the caller's table is left untouched and the query's columns never mix with old
                ' ones.
                Dim nowa As New DataTable
                Using cmd = Polecenie(Conn, Otworz, Zapytanie, Parametry, Timeout, Transakcja), da As New SqlDataAdapter(cmd)
                    da.Fill(nowa)
                End Using
                dt = nowa
                Return True
            Catch ex As Exception
                blad(OpisBledu & NewLine(1), ex)
                Return False
            End Try
        End Function

        ''' <summary>Wartość kolumny Kolumna z pierwszego wiersza; False gdy brak wiersza lub wartość NULL.</summary>
        Public Function sql_Select_Value(ByVal Conn As SqlConnection, ByVal Otworz As Boolean, ByRef Wartosc As Object, ByVal Zapytanie As String, ByVal Kolumna As String, ByVal OpisBledu As String,
                                         Optional ByVal Parametry As SqlParameter() = Nothing, Optional ByVal Timeout As Integer = 30) As Boolean
            Dim dt As DataTable = Nothing
            ' sql_Select has already shown any query error. After that, an empty result and a NULL
            ' value return False without a message, while a missing column is shown, so False
            ' alone does not tell these cases apart.
            If Not sql_Select(Conn, Otworz, dt, Zapytanie, OpisBledu, Parametry, Timeout) Then Return False
            If dt.Rows.Count = 0 Then Return False
            If Not dt.Columns.Contains(Kolumna) Then blad(OpisBledu & NewLine(1) & "Brak kolumny " & Kolumna) : Return False
            If IsDBNull(dt.Rows(0)(Kolumna)) Then Return False
            Wartosc = dt.Rows(0)(Kolumna)
            Return True
        End Function

        ''' <summary>
        ''' Runs a statement that returns no rows. Note that the optional arguments here are ordered
        ''' Transakcja then Timeout, the reverse of sql_Select.
        ''' </summary>
        Public Function sql_Exec(ByVal Conn As SqlConnection, ByVal Otworz As Boolean, ByVal Zapytanie As String, ByVal OpisBledu As String,
                                 Optional ByVal Parametry As SqlParameter() = Nothing, Optional ByVal Transakcja As SqlTransaction = Nothing, Optional ByVal Timeout As Integer = 30) As Boolean
            Try
                Using cmd = Polecenie(Conn, Otworz, Zapytanie, Parametry, Timeout, Transakcja)
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                blad(OpisBledu & NewLine(1), ex)
                Return False
            End Try
        End Function

        ''' <summary>Czy NIP podmiotu w bazie (same cyfry) jest równy podanemu.</summary>
        Public Function SprawdzNip(ByVal Conn As SqlConnection, ByVal Nip As String, Optional ByVal Komunikat As Boolean = False, Optional ByRef NipBazy As String = Nothing) As Boolean
            Dim w As Object = Nothing
            ' Passing True opens the connection if it is not already open.
            If Not sql_Select_Value(Conn, True, w, ZapytanieNip, "nip", "Błąd odczytu NIP podmiotu") Then Return False
            ' NipBazy is filled before the comparison, so the caller gets it even when the check
            ' fails.
            NipBazy = CStr(w)
            ' Only digits are compared, so "123-456-78-90" matches "1234567890". A database value
            ' with no digits always fails, even when Nip is empty as well.
            Dim ok As Boolean = Cyfry(NipBazy) <> "" AndAlso Cyfry(NipBazy) = Cyfry(Nip)
            If Not ok AndAlso Komunikat Then blad("NIP podmiotu " & NipBazy & " jest inny niż NIP licencji " & Nip)
            Return ok
        End Function

        ''' <summary>Wiersz sesji w pd_Sesja dla SPID tego połączenia, operatora i aplikacji.</summary>
        Public Function SetInsertGT_pd_Sesja(ByVal OperatorId As Integer, ByVal Aplikacja As pdSesjaApplicationId, ByVal Conn As SqlConnection) As Boolean
            ' The enum is sent as its integer value, and the workstation field is this machine's
            ' name.
            Return sql_Exec(Conn, True, ZapytanieSesja, "Błąd zapisu sesji pd_Sesja",
                            {New SqlParameter("@op", OperatorId), New SqlParameter("@app", CInt(Aplikacja)), New SqlParameter("@stan", Environment.MachineName)})
        End Function

        Private Function Polecenie(ByVal Conn As SqlConnection, ByVal Otworz As Boolean, ByVal Zapytanie As String, ByVal Parametry As SqlParameter(), ByVal Timeout As Integer, ByVal Transakcja As SqlTransaction) As SqlCommand
            ' With Otworz False, the caller must have opened the connection already.
            If Otworz AndAlso Conn.State <> ConnectionState.Open Then Conn.Open()
            Dim cmd As New SqlCommand(Zapytanie, Conn, Transakcja) With {.CommandTimeout = Timeout}
            ' Each parameter is cloned, because a SqlParameter can belong to only one command's
            ' collection; this lets callers reuse one array across several calls.
            If Parametry IsNot Nothing Then cmd.Parameters.AddRange(Parametry.Select(Function(x) CType(CType(x, ICloneable).Clone(), SqlParameter)).ToArray())
            Return cmd
        End Function

        Private Function Skalar(ByVal Conn As SqlConnection, ByVal Zapytanie As String, ByVal BrakOpis As String) As Object
            ' Runs with no transaction and the default command timeout, on the connection that
            ' UstawSQL has just opened.
            Using cmd As New SqlCommand(Zapytanie, Conn)
                Dim w = cmd.ExecuteScalar()
                If w Is Nothing OrElse IsDBNull(w) Then Throw New Exception(BrakOpis)
                Return w
            End Using
        End Function

        Private Function Cyfry(ByVal Tekst As String) As String
            ' Nothing is treated as an empty string. Char.IsDigit also accepts non-ASCII Unicode
            ' digits.
            Return New String(If(Tekst, "").Where(Function(z) Char.IsDigit(z)).ToArray())
        End Function

    End Module

End Namespace
