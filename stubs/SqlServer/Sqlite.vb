' Zastępuje silnik SQL Servera: wywołania systemowej biblioteki libsqlite3 (Mono: dllmap "sqlite3" → libsqlite3.so.0)
Friend Module Sqlite3
    Private Const SqliteLib As String = "sqlite3"
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_open_v2(nazwa As Byte(), ByRef db As IntPtr, flagi As Integer, vfs As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_close_v2(db As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_busy_timeout(db As IntPtr, ms As Integer) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_prepare_v2(db As IntPtr, sql As Byte(), n As Integer, ByRef st As IntPtr, ByRef reszta As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_exec(db As IntPtr, sql As Byte(), zwrotna As IntPtr, arg As IntPtr, ByRef blad As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_step(st As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_finalize(st As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_errmsg(db As IntPtr) As IntPtr
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_changes(db As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_get_autocommit(db As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_count(st As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_name(st As IntPtr, i As Integer) As IntPtr
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_decltype(st As IntPtr, i As Integer) As IntPtr
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_type(st As IntPtr, i As Integer) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_int64(st As IntPtr, i As Integer) As Long
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_double(st As IntPtr, i As Integer) As Double
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_text(st As IntPtr, i As Integer) As IntPtr
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_blob(st As IntPtr, i As Integer) As IntPtr
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_column_bytes(st As IntPtr, i As Integer) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_bind_parameter_count(st As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_bind_parameter_name(st As IntPtr, i As Integer) As IntPtr
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_bind_int64(st As IntPtr, i As Integer, v As Long) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_bind_double(st As IntPtr, i As Integer, v As Double) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_bind_text(st As IntPtr, i As Integer, v As Byte(), n As Integer, zwolnij As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_bind_blob(st As IntPtr, i As Integer, v As Byte(), n As Integer, zwolnij As IntPtr) As Integer
    End Function
    <DllImport(SqliteLib, CallingConvention:=CallingConvention.Cdecl)> Function sqlite3_bind_null(st As IntPtr, i As Integer) As Integer
    End Function

    Function Utf8(p As IntPtr, Optional n As Integer = -1) As String
        If p = IntPtr.Zero Then Return Nothing
        If n < 0 Then
            n = 0
            While Marshal.ReadByte(p, n) <> 0 : n += 1 : End While
        End If
        Dim b(n - 1) As Byte
        Marshal.Copy(p, b, 0, n)
        Return Encoding.UTF8.GetString(b)
    End Function

    Function Utf8ZakonczoneZerem(s As String) As Byte()
        Return Encoding.UTF8.GetBytes(s & vbNullChar)
    End Function
End Module

''' <summary>Wynik jednego polecenia: kolumny (nazwa, typ deklarowany) i wiersze, albo liczba zmienionych wierszy.</summary>
Friend Class Wynik
    Public Nazwy As New List(Of String)
    Public Deklarowane As New List(Of String)
    Public Wiersze As New List(Of Object())
    Public Zmienione As Integer = -1
End Class

''' <summary>Jedno połączenie z plikiem SQLite.</summary>
Friend Class Baza
    Implements IDisposable
    Public Nazwa As String
    Private db As IntPtr
    Private Shared ReadOnly Kopia As New IntPtr(-1) ' SQLITE_TRANSIENT

    Sub New(nazwa As String, plik As String, utworz As Boolean)
        Me.Nazwa = nazwa
        Dim rc = sqlite3_open_v2(Utf8ZakonczoneZerem(plik), db, If(utworz, 6, 2), IntPtr.Zero)
        If rc <> 0 Then
            Dim msg = Utf8(sqlite3_errmsg(db))
            sqlite3_close_v2(db)
            db = IntPtr.Zero
            Throw New Exception("Nie można otworzyć bazy " & nazwa & ": " & msg)
        End If
        ' A locked database file is waited on for at most 10 seconds before the call fails, unlike
        ' SQL Server, whose default lock timeout waits without limit.
        sqlite3_busy_timeout(db, 10000)
    End Sub

    ReadOnly Property WTransakcji As Boolean
        Get
            Return sqlite3_get_autocommit(db) = 0
        End Get
    End Property

    Function Wykonaj(sql As String, Optional parametry As Dictionary(Of String, Object) = Nothing) As Wynik
        Dim st As IntPtr, reszta As IntPtr
        If sqlite3_prepare_v2(db, Utf8ZakonczoneZerem(sql), -1, st, reszta) <> 0 Then Throw New Exception(Utf8(sqlite3_errmsg(db)))
        Dim w As New Wynik
        Try
            ' With no dictionary, nothing is bound and SQLite reads every placeholder as NULL,
            ' where SQL Server would reject an undeclared variable; the SQL Server-style error
            ' below is raised only when a dictionary is given.
            If parametry IsNot Nothing Then
                For i = 1 To sqlite3_bind_parameter_count(st)
                    Dim n = Utf8(sqlite3_bind_parameter_name(st, i))
                    Dim v As Object = Nothing
                    If n IsNot Nothing AndAlso Not parametry.TryGetValue(n, v) Then Throw New Exception("Must declare the scalar variable """ & n & """.")
                    Powiaz(st, i, v)
                Next
            End If
            Dim liczbaKolumn = sqlite3_column_count(st)
            For i = 0 To liczbaKolumn - 1
                w.Nazwy.Add(Utf8(sqlite3_column_name(st, i)))
                w.Deklarowane.Add(Utf8(sqlite3_column_decltype(st, i)))
            Next
            Do
                Dim rc = sqlite3_step(st)
                If rc = 101 Then Exit Do ' SQLITE_DONE
                If rc <> 100 Then Throw New Exception(Utf8(sqlite3_errmsg(db)))
                Dim r(liczbaKolumn - 1) As Object
                For i = 0 To liczbaKolumn - 1
                    Select Case sqlite3_column_type(st, i)
                        Case 1 : r(i) = sqlite3_column_int64(st, i)
                        Case 2 : r(i) = sqlite3_column_double(st, i)
                        Case 3 : r(i) = Utf8(sqlite3_column_text(st, i), sqlite3_column_bytes(st, i))
                        Case 4
                            Dim n = sqlite3_column_bytes(st, i)
                            Dim b(n - 1) As Byte
                            If n > 0 Then Marshal.Copy(sqlite3_column_blob(st, i), b, 0, n)
                            r(i) = b
                        Case Else : r(i) = Nothing
                    End Select
                Next
                w.Wiersze.Add(r)
            Loop
            If liczbaKolumn = 0 Then w.Zmienione = sqlite3_changes(db)
        Finally
            sqlite3_finalize(st)
        End Try
        Return w
    End Function

    Private Sub Powiaz(st As IntPtr, i As Integer, v As Object)
        If v Is Nothing OrElse v Is DBNull.Value Then
            sqlite3_bind_null(st, i)
        ElseIf TypeOf v Is Boolean Then
            sqlite3_bind_int64(st, i, If(v, 1, 0))
        ElseIf TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then
            sqlite3_bind_int64(st, i, CLng(v))
        ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
            ' Decimal values are stored as double here, unlike SQL Server's exact decimal and
            ' money types.
            sqlite3_bind_double(st, i, CDbl(v))
        ElseIf TypeOf v Is DateTime Then
            Dim b = Encoding.UTF8.GetBytes(DataTekst(v))
            sqlite3_bind_text(st, i, b, b.Length, Kopia)
        ElseIf TypeOf v Is Byte() Then
            sqlite3_bind_blob(st, i, v, v.Length, Kopia)
        Else
            Dim b = Encoding.UTF8.GetBytes(CStr(v))
            sqlite3_bind_text(st, i, b, b.Length, Kopia)
        End If
    End Sub

    ''' <summary>Wykonuje skrypt SQLite (wiele poleceń) bez tłumaczenia.</summary>
    Sub WykonajSkrypt(sql As String)
        Dim blad As IntPtr
        If sqlite3_exec(db, Utf8ZakonczoneZerem(sql), IntPtr.Zero, IntPtr.Zero, blad) <> 0 Then Throw New Exception(Utf8(blad))
    End Sub

    ''' <summary>Daty trzymane są jako tekst 'yyyy-MM-dd HH:mm:ss'.</summary>
    Shared Function DataTekst(d As DateTime) As String
        ' Dates are kept as text with whole seconds, plus milliseconds only when they are
        ' non-zero, unlike SQL Server's binary datetime.
        Return d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), CultureInfo.InvariantCulture)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If db <> IntPtr.Zero Then sqlite3_close_v2(db)
        db = IntPtr.Zero
    End Sub
End Class
