' Zastępuje SQL Server: jedno połączenie klienta przez TDS 7.4 (PRELOGIN, LOGIN7, SQL_BATCH, RPC sp_executesql, TM, ATTENTION)
Friend Class Kolumna
    Public Nazwa As String
    Public Rodzaj As String ' jak Tlumacz.RodzajTypu
    Public Dlugosc As Integer
    Public Skala As Integer
    Public Max As Boolean
End Class

Friend Class Polaczenie
    Private ReadOnly klient As TcpClient
    Private ReadOnly strumien As NetworkStream
    Private ReadOnly spid As Integer
    Private rozmiarPakietu As Integer = 4096
    Private baza As Baza
    Private ReadOnly tl As New Tlumacz
    Private bufor As New MemoryStream
    Private o As New BinaryWriter(bufor)
    Private transakcja As Long
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Dzien0 As New DateTime(1900, 1, 1)

    Sub New(k As TcpClient, spid As Integer)
        klient = k : strumien = k.GetStream : Me.spid = spid
        tl.Spid = spid
        tl.Bazy = Function() Directory.GetFiles(Program.Dane, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(f) f)
    End Sub

    Sub Obsluz()
        Try
            Do
                Dim typ, status As Byte
                Dim d = CzytajWiadomosc(typ, status)
                If d Is Nothing Then Exit Do
                ' When a request carries a reset-connection status bit, this stub only rolls back
                ' an open transaction; SQL Server also resets session state such as SET options
                ' and temporary objects.
                If (status And &H18) <> 0 AndAlso baza IsNot Nothing AndAlso baza.WTransakcji Then baza.Wykonaj("ROLLBACK")
                Select Case typ
                    Case &H12 : Wyslij(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, 12, 0, 7, &HD0, 0, 0, 2, 0, 0}) ' PRELOGIN: ENCRYPT_NOT_SUP
                    Case &H10 : If Not Login(d) Then Exit Do
                    Case 1 : Partia(d)
                    Case 3 : Rpc(d)
                    Case 14 : Tm(d)
                    ' An ATTENTION is answered with a DONE that has the attention flag set, and
                    ' nothing is cancelled, because each request has already been handled to
                    ' completion before the next message is read.
                    Case 6 : Done(&H20, 0, 0) : Wyslij()
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            If baza IsNot Nothing Then baza.Dispose()
            klient.Close()
        End Try
    End Sub

#Region "Pakiety"
    Private Function CzytajWiadomosc(ByRef typ As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim pierwszy = True
        Do
            Dim nag = Czytaj(8)
            If nag Is Nothing Then Return Nothing
            If pierwszy Then typ = nag(0) : status = nag(1) : pierwszy = False
            Dim d = Czytaj(nag(2) * 256 + nag(3) - 8)
            If d Is Nothing Then Return Nothing
            ms.Write(d, 0, d.Length)
            If (nag(1) And 1) <> 0 Then Return ms.ToArray
        Loop
    End Function

    Private Function Czytaj(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim przeczytane = 0
        While przeczytane < n
            Dim r = strumien.Read(b, przeczytane, n - przeczytane)
            If r <= 0 Then Return Nothing
            przeczytane += r
        End While
        Return b
    End Function

    ''' <summary>Wysyła zebrane tokeny (albo podane dane) jako odpowiedź typu 4 w pakietach.</summary>
    Private Sub Wyslij(Optional dane As Byte() = Nothing)
        o.Flush()
        If dane Is Nothing Then dane = bufor.ToArray
        bufor = New MemoryStream : o = New BinaryWriter(bufor)
        Dim naPakiet = rozmiarPakietu - 8, nr = 1, p = 0
        Do
            Dim n = Math.Min(naPakiet, dane.Length - p)
            Dim ost = p + n >= dane.Length
            Dim pak(n + 7) As Byte
            pak(0) = 4 : pak(1) = If(ost, 1, 0)
            pak(2) = CByte((n + 8) >> 8) : pak(3) = CByte((n + 8) And 255)
            pak(4) = CByte(spid >> 8) : pak(5) = CByte(spid And 255) : pak(6) = CByte(nr And 255)
            Array.Copy(dane, p, pak, 8, n)
            strumien.Write(pak, 0, pak.Length)
            p += n : nr += 1
            If ost Then Exit Do
        Loop
    End Sub

    Private Shared Function DlugoscNaglowkow(d As Byte()) As Integer
        Return BitConverter.ToInt32(d, 0) ' ALL_HEADERS: długość razem z polem długości
    End Function

    Private Shared Function BVarchar(s As String) As Byte()
        Dim b = Encoding.Unicode.GetBytes(s)
        Return {CByte(s.Length)}.Concat(b).ToArray
    End Function

    Private Shared Function BVarbyte(b As Byte()) As Byte()
        Return {CByte(b.Length)}.Concat(b).ToArray
    End Function

    Private Sub Token(typ As Byte, tresc As Byte())
        o.Write(typ) : o.Write(CUShort(tresc.Length)) : o.Write(tresc)
    End Sub

    Private Sub EnvChange(typ As Byte, nowa As Byte(), stara As Byte())
        Token(&HE3, {typ}.Concat(nowa).Concat(stara).ToArray)
    End Sub

    Private Sub Done(status As Integer, polecenie As Integer, wiersze As Long, Optional typ As Byte = &HFD)
        o.Write(typ) : o.Write(CUShort(status)) : o.Write(CUShort(polecenie)) : o.Write(wiersze)
    End Sub

    Private Sub Blad(numer As Integer, klasa As Byte, tekst As String)
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        w.Write(numer) : w.Write(CByte(1)) : w.Write(klasa)
        w.Write(CUShort(tekst.Length)) : w.Write(Encoding.Unicode.GetBytes(tekst))
        w.Write(BVarchar("SqlServer")) : w.Write(BVarchar("")) : w.Write(1)
        w.Flush()
        Token(&HAA, ms.ToArray)
    End Sub
#End Region

#Region "Logowanie"
    Private Function Login(d As Byte()) As Boolean
        Dim pole = Function(przesuniecie As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, przesuniecie), BitConverter.ToUInt16(d, przesuniecie + 2) * 2)
        Dim rozm = BitConverter.ToInt32(d, 8)
        If rozm >= 512 AndAlso rozm <= 32767 Then rozmiarPakietu = rozm
        Dim uzytkownik = pole(40)
        Dim hb(BitConverter.ToUInt16(d, 46) * 2 - 1) As Byte
        Array.Copy(d, BitConverter.ToUInt16(d, 44), hb, 0, hb.Length)
        For i = 0 To hb.Length - 1
            Dim b = hb(i) Xor &HA5
            hb(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim haslo As String = Nothing
        If Not Program.Loginy.TryGetValue(uzytkownik, haslo) OrElse haslo <> Encoding.Unicode.GetString(hb) Then
            Blad(18456, 14, "Login failed for user '" & uzytkownik & "'.")
            Done(2, 0, 0) : Wyslij()
            Return False
        End If
        Dim nazwa = pole(68)
        If nazwa = "" Then nazwa = Program.DomyslnaBaza
        Try
            OtworzBaze(nazwa)
        Catch ex As Exception
            Blad(4060, 11, "Cannot open database """ & nazwa & """ requested by the login. The login failed.")
            Done(2, 0, 0) : Wyslij()
            Return False
        End Try
        EnvChange(1, BVarchar(baza.Nazwa), BVarchar("master"))
        EnvChange(7, BVarbyte(Collation), New Byte() {0})
        EnvChange(4, BVarchar(rozmiarPakietu.ToString), BVarchar("4096"))
        Token(&HAD, New Byte() {1, &H74, 0, 0, 4}.Concat(BVarchar("Microsoft SQL Server")).Concat(New Byte() {12, 0, 7, &HD0}).ToArray)
        Done(0, 0, 0) : Wyslij()
        Return True
    End Function

    Private Sub OtworzBaze(nazwa As String)
        Dim nowa As Baza
        If nazwa.Equals("master", StringComparison.OrdinalIgnoreCase) OrElse nazwa.Equals("tempdb", StringComparison.OrdinalIgnoreCase) Then
            ' Both master and tempdb open as a fresh in-memory database named "master", so tempdb
            ' reports itself as master and nothing in either survives the connection, unlike SQL
            ' Server's shared, distinct system databases.
            nowa = New Baza("master", ":memory:", True)
        Else
            Dim plik = Directory.GetFiles(Program.Dane, "*.db").FirstOrDefault(Function(f) Path.GetFileNameWithoutExtension(f).Equals(nazwa, StringComparison.OrdinalIgnoreCase))
            If plik Is Nothing Then Throw New Exception("Database '" & nazwa & "' does not exist. Make sure that the name is entered correctly.")
            nowa = New Baza(Path.GetFileNameWithoutExtension(plik), plik, False)
        End If
        If baza IsNot Nothing Then baza.Dispose()
        baza = nowa
        tl.Wczytaj(baza)
    End Sub
#End Region

#Region "Polecenia"
    Private Sub Partia(d As Byte())
        Dim h = DlugoscNaglowkow(d)
        If Not Wykonaj(Encoding.Unicode.GetString(d, h, d.Length - h), Nothing, False) Then Done(2, 0, 0)
        Wyslij()
    End Sub

    Private Sub Rpc(d As Byte())
        Dim p = DlugoscNaglowkow(d)
        Do While p < d.Length
            Dim dl = BitConverter.ToUInt16(d, p) : p += 2
            Dim proc As String
            If dl = &HFFFF Then
                proc = If(BitConverter.ToUInt16(d, p) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(d, p)) : p += 2
            Else
                proc = Encoding.Unicode.GetString(d, p, dl * 2) : p += dl * 2
            End If
            p += 2 ' flagi
            Dim nazwy As New List(Of String), wartosci As New List(Of Object)
            While p < d.Length AndAlso d(p) <> &H80 AndAlso d(p) < &HFE
                Dim n = d(p)
                nazwy.Add(Encoding.Unicode.GetString(d, p + 1, n * 2)) : p += 1 + n * 2 + 1
                wartosci.Add(Wartosc(d, p))
            End While
            Dim ostatni = p >= d.Length
            If Not ostatni Then p += 1
            Dim ok As Boolean
            ' Only sp_executesql with at least one parameter is run; any other procedure name,
            ' including system procedures SQL Server provides such as sp_prepexec, gets error
            ' 2812.
            If proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) AndAlso wartosci.Count > 0 Then
                Dim par As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For i = 2 To nazwy.Count - 1
                    par(If(nazwy(i).StartsWith("@"), nazwy(i), "@" & nazwy(i))) = wartosci(i)
                Next
                ok = Wykonaj(CStr(wartosci(0)), par, True)
            Else
                Blad(2812, 16, "Could not find stored procedure '" & proc & "'.")
                ok = False
            End If
            o.Write(CByte(&H79)) : o.Write(0) ' RETURNSTATUS
            Done(If(ok, 0, 2) Or If(ostatni, 0, 1), 0, 0, &HFE)
        Loop
        Wyslij()
    End Sub

    Private Sub Tm(d As Byte())
        Dim p = DlugoscNaglowkow(d)
        Try
            Dim opis = Function() BVarbyte(BitConverter.GetBytes(transakcja))
            ' Only begin, commit and rollback requests do anything here; any other
            ' transaction-manager request type, such as a savepoint, is answered with a successful
            ' DONE and has no effect, unlike SQL Server.
            Select Case BitConverter.ToUInt16(d, p)
                Case 5
                    baza.Wykonaj("BEGIN")
                    transakcja += 1
                    EnvChange(8, opis(), New Byte() {0})
                Case 7
                    If baza.WTransakcji Then baza.Wykonaj("COMMIT")
                    EnvChange(9, New Byte() {0}, opis())
                Case 8
                    If baza.WTransakcji Then baza.Wykonaj("ROLLBACK")
                    EnvChange(10, New Byte() {0}, opis())
            End Select
            Done(0, 0, 0)
        Catch ex As Exception
            Blad(50000, 16, ex.Message)
            Done(2, 0, 0)
        End Try
        Wyslij()
    End Sub

    ''' <summary>Wykonuje polecenia partii i zapisuje ich wyniki; False – błąd (token ERROR już zapisany).</summary>
    Private Function Wykonaj(sql As String, parametry As Dictionary(Of String, Object), wRpc As Boolean) As Boolean
        Try
            tl.Parametry = parametry
            Dim polecenia = tl.Przetlumacz(sql)
            Dim typDone As Byte = If(wRpc, &HFF, &HFD)
            For i = 0 To polecenia.Count - 1
                Dim p = polecenia(i)
                Dim dalej = If(wRpc OrElse i < polecenia.Count - 1, 1, 0)
                If p.Rodzaj = "USE" Then
                    Dim stara = baza.Nazwa
                    OtworzBaze(p.Baza)
                    EnvChange(1, BVarchar(baza.Nazwa), BVarchar(stara))
                    Done(dalej, 0, 0, typDone)
                    Continue For
                End If
                Dim w = baza.Wykonaj(p.Sql, parametry)
                If w.Nazwy.Count > 0 Then
                    Dim kol = Kolumny(w, p)
                    Naglowek(kol)
                    For Each r In w.Wiersze
                        o.Write(CByte(&HD1))
                        For k = 0 To kol.Count - 1
                            Pole(kol(k), r(k))
                        Next
                    Next
                    Done(dalej Or &H10, &HC1, w.Wiersze.Count, typDone)
                ElseIf p.Rodzaj = "INSERT" OrElse p.Rodzaj = "UPDATE" OrElse p.Rodzaj = "DELETE" Then
                    Done(dalej Or &H10, If(p.Rodzaj = "INSERT", &HC3, If(p.Rodzaj = "UPDATE", &HC5, &HC4)), w.Zmienione, typDone)
                Else
                    If p.Sql.StartsWith("CREATE") OrElse p.Sql.StartsWith("DROP") OrElse p.Sql.StartsWith("ALTER") Then tl.Wczytaj(baza)
                    Done(dalej, 0, 0, typDone)
                End If
            Next
            If polecenia.Count = 0 AndAlso Not wRpc Then Done(0, 0, 0)
            Return True
        Catch ex As Exception
            Blad(50000, 16, ex.Message)
            Console.Error.WriteLine("Błąd: " & ex.Message & vbLf & "  SQL: " & sql)
            Return False
        End Try
    End Function
#End Region

#Region "Wyniki"
    ''' <summary>Typy kolumn wyniku: typ deklarowany, CAST/wyrażenie z listy SELECT, typ kolumny o tej nazwie, wartości.</summary>
    Private Function Kolumny(w As Wynik, p As Polecenie) As List(Of Kolumna)
        Dim lista As New List(Of Kolumna)
        For i = 0 To w.Nazwy.Count - 1
            Dim nazwa = w.Nazwy(i), typ = w.Deklarowane(i)
            If String.IsNullOrEmpty(typ) Then
                tl.Aliasy = p.Wyrazenia
                typ = tl.TypAliasu(nazwa)
                If typ Is Nothing Then tl.Kolumny.TryGetValue(nazwa, typ)
                If Not Tlumacz.Tokenizuj(nazwa).All(Function(t) t.R = RodzajTok.Slowo) Then nazwa = "" ' wyrażenie bez aliasu
            End If
            Dim k As New Kolumna With {.Nazwa = nazwa}
            Dim kol = i
            Dim wartosci = w.Wiersze.Select(Function(r) r(kol)).Where(Function(v) v IsNot Nothing).ToList
            If Not String.IsNullOrEmpty(typ) Then
                k.Rodzaj = Tlumacz.RodzajTypu(typ)
                If k.Rodzaj = "I" AndAlso wartosci.Any(Function(v) TypeOf v Is Double) Then k.Rodzaj = "F"
                Try
                    For Each r In w.Wiersze
                        r(kol) = Zamien(k.Rodzaj, r(kol))
                    Next
                Catch ex As Exception
                    k.Rodzaj = Nothing
                End Try
            End If
            If k.Rodzaj Is Nothing Then
                k.Rodzaj = If(wartosci.Any(Function(v) TypeOf v Is Byte()), "B", If(wartosci.Any(Function(v) TypeOf v Is String), "S",
                    If(wartosci.Any(Function(v) TypeOf v Is Double), "F", If(wartosci.Any, "I", "S"))))
                For Each r In w.Wiersze
                    r(kol) = Zamien(k.Rodzaj, r(kol))
                Next
            End If
            Dim tn = If(typ, "").ToLower
            Select Case k.Rodzaj
                Case "I"
                    k.Dlugosc = If(tn.StartsWith("bigint"), 8, If(tn.StartsWith("smallint"), 2, If(tn.StartsWith("tinyint"), 1, 4)))
                    Dim mx = If(k.Dlugosc = 1, 255L, If(k.Dlugosc = 2, 32767L, Integer.MaxValue))
                    If w.Wiersze.Any(Function(r) r(kol) IsNot Nothing AndAlso (r(kol) > mx OrElse r(kol) < If(k.Dlugosc = 1, 0, -mx - 1))) Then k.Dlugosc = 8
                Case "F" : k.Dlugosc = If(tn.StartsWith("real"), 4, 8)
                Case "C"
                    Dim m = RegularExpressions.Regex.Match(tn, "\(\s*\d+\s*,\s*(\d+)\s*\)")
                    k.Skala = If(m.Success, CInt(m.Groups(1).Value), 0)
                Case "S" : k.Max = w.Wiersze.Any(Function(r) r(kol) IsNot Nothing AndAlso r(kol).Length > 4000)
                Case "B" : k.Max = w.Wiersze.Any(Function(r) r(kol) IsNot Nothing AndAlso r(kol).Length > 8000)
            End Select
            lista.Add(k)
        Next
        Return lista
    End Function

    ''' <summary>Wartość SQLite (Long, Double, String, Byte()) na wartość typu kolumny.</summary>
    Private Shared Function Zamien(rodzaj As String, v As Object) As Object
        If v Is Nothing Then Return Nothing
        Dim ic = CultureInfo.InvariantCulture
        Select Case rodzaj
            Case "I" : Return If(TypeOf v Is String, Long.Parse(v, ic), CLng(Fix(v)))
            Case "L" : Return If(TypeOf v Is String, Double.Parse(v, ic), v) <> 0
            Case "M", "C" : Return If(TypeOf v Is String, Decimal.Parse(v, NumberStyles.Float, ic), CDec(v))
            Case "F" : Return If(TypeOf v Is String, Double.Parse(v, ic), CDbl(v))
            Case "D"
                If TypeOf v IsNot String Then Throw New FormatException
                Return DateTime.ParseExact(v, {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy-MM-dd HH:mm", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF"}, ic, DateTimeStyles.None)
            Case "B" : Return If(TypeOf v Is Byte(), v, Encoding.UTF8.GetBytes(CStr(v)))
            Case Else
                If TypeOf v Is Double Then Return CDbl(v).ToString("R", ic)
                If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(v)
                Return Convert.ToString(v, ic)
        End Select
    End Function

    Private Sub Naglowek(kol As List(Of Kolumna))
        o.Write(CByte(&H81)) : o.Write(CUShort(kol.Count))
        For Each k In kol
            ' Every column is described with UserType 0 and flagged nullable regardless of the
            ' schema, whereas SQL Server reports each column's real nullability.
            o.Write(0) : o.Write(CUShort(9)) ' UserType, flagi: nullable
            Select Case k.Rodzaj
                Case "I" : o.Write({CByte(&H26), CByte(k.Dlugosc)})
                Case "L" : o.Write({CByte(&H68), CByte(1)})
                Case "M" : o.Write({CByte(&H6E), CByte(8)})
                ' Decimal columns always go out with 17-byte length and precision 38, keeping only
                ' the scale parsed from the type name, while SQL Server sends the declared
                ' precision.
                Case "C" : o.Write({CByte(&H6A), CByte(17), CByte(38), CByte(k.Skala)})
                Case "D" : o.Write({CByte(&H6F), CByte(8)})
                Case "F" : o.Write({CByte(&H6D), CByte(k.Dlugosc)})
                Case "B" : o.Write(CByte(&HA5)) : o.Write(CUShort(If(k.Max, &HFFFF, 8000)))
                ' Any column not mapped to another kind is described as nvarchar, using the
                ' 8000-byte length or the max marker when a value exceeds 4000 characters, rather
                ' than the column's declared character type.
                Case Else : o.Write(CByte(&HE7)) : o.Write(CUShort(If(k.Max, &HFFFF, 8000))) : o.Write(Collation)
            End Select
            o.Write(BVarchar(k.Nazwa))
        Next
    End Sub

    Private Sub Pole(k As Kolumna, v As Object)
        If v Is Nothing Then
            If k.Rodzaj = "S" OrElse k.Rodzaj = "B" Then
                If k.Max Then o.Write(ULong.MaxValue) Else o.Write(CUShort(&HFFFF))
            Else
                o.Write(CByte(0))
            End If
            Return
        End If
        Select Case k.Rodzaj
            Case "I"
                o.Write(CByte(k.Dlugosc))
                Select Case k.Dlugosc
                    Case 1 : o.Write(CByte(v))
                    Case 2 : o.Write(CShort(v))
                    Case 4 : o.Write(CInt(v))
                    Case Else : o.Write(CLng(v))
                End Select
            Case "L" : o.Write(CByte(1)) : o.Write(CByte(If(v, 1, 0)))
            Case "M"
                Dim x = CLng(Decimal.Round(CDec(v) * 10000D))
                o.Write(CByte(8)) : o.Write(CInt(x >> 32)) : o.Write(CUInt(x And &HFFFFFFFFL))
            Case "C"
                Dim x = Decimal.Truncate(Decimal.Round(Math.Abs(CDec(v)), k.Skala) * CDec(Math.Pow(10, k.Skala)))
                Dim b = Decimal.GetBits(x)
                o.Write(CByte(17)) : o.Write(CByte(If(v < 0, 0, 1))) : o.Write(b(0)) : o.Write(b(1)) : o.Write(b(2)) : o.Write(0)
            Case "D"
                Dim d As DateTime = v
                o.Write(CByte(8)) : o.Write((d.Date - Dzien0).Days) : o.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
            Case "F"
                o.Write(CByte(k.Dlugosc))
                If k.Dlugosc = 4 Then o.Write(CSng(v)) Else o.Write(CDbl(v))
            Case Else
                Dim b As Byte() = If(k.Rodzaj = "B", v, Encoding.Unicode.GetBytes(CStr(v)))
                If k.Max Then
                    o.Write(CULng(b.Length))
                    If b.Length > 0 Then o.Write(b.Length) : o.Write(b)
                    o.Write(0)
                Else
                    o.Write(CUShort(b.Length)) : o.Write(b)
                End If
        End Select
    End Sub
#End Region

#Region "Parametry RPC"
    ''' <summary>Czyta TYPE_INFO i wartość parametru RPC.</summary>
    Private Shared Function Wartosc(d As Byte(), ByRef p As Integer) As Object
        Dim typ = d(p) : p += 1
        Dim ic = CultureInfo.InvariantCulture
        Select Case typ
            Case &H26, &H68, &H6D, &H6E, &H6F, &H6A, &H6C, &H28, &H2A
                Dim skala = 0
                If typ = &H6A OrElse typ = &H6C Then
                    skala = d(p + 2) : p += 3
                ElseIf typ = &H2A Then
                    skala = d(p) : p += 1
                ElseIf typ <> &H28 Then
                    p += 1
                End If
                Dim n = d(p) : p += 1
                If n = 0 Then Return Nothing
                Dim v As Object
                Dim dzien = Function(k As Integer) New DateTime(1, 1, 1).AddDays(d(k) + d(k + 1) * 256 + d(k + 2) * 65536)
                Select Case typ
                    Case &H26 : v = If(n = 1, CLng(d(p)), If(n = 2, CLng(BitConverter.ToInt16(d, p)), If(n = 4, CLng(BitConverter.ToInt32(d, p)), BitConverter.ToInt64(d, p))))
                    Case &H68 : v = d(p) <> 0
                    Case &H6D : v = If(n = 4, CDbl(BitConverter.ToSingle(d, p)), BitConverter.ToDouble(d, p))
                    Case &H6E : v = If(n = 4, BitConverter.ToInt32(d, p), (CLng(BitConverter.ToInt32(d, p)) << 32) Or BitConverter.ToUInt32(d, p + 4)) / 10000D
                    Case &H6F : v = If(n = 4, Dzien0.AddDays(BitConverter.ToUInt16(d, p)).AddMinutes(BitConverter.ToUInt16(d, p + 2)),
                                       Dzien0.AddDays(BitConverter.ToInt32(d, p)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, p + 4) / 0.3)))
                    Case &H28 : v = dzien(p)
                    Case &H2A
                        Dim czas = 0L
                        For i = n - 4 To 0 Step -1 : czas = czas * 256 + d(p + i) : Next
                        v = dzien(p + n - 3).AddTicks(czas * CLng(Math.Pow(10, 7 - skala)))
                    Case Else
                        Dim b(15) As Byte
                        Array.Copy(d, p + 1, b, 0, n - 1)
                        v = New Decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), d(p) = 0, CByte(skala))
                End Select
                p += n
                Return v
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                Dim max = BitConverter.ToUInt16(d, p) : p += 2
                Dim tekst = typ = &HE7 OrElse typ = &HEF
                If typ <> &HA5 AndAlso typ <> &HAD Then p += 5 ' collation
                Dim b As Byte()
                If max = &HFFFF Then
                    Dim calosc = BitConverter.ToUInt64(d, p) : p += 8
                    If calosc = ULong.MaxValue Then Return Nothing
                    Dim ms As New MemoryStream
                    Do
                        Dim k = BitConverter.ToInt32(d, p) : p += 4
                        If k = 0 Then Exit Do
                        ms.Write(d, p, k) : p += k
                    Loop
                    b = ms.ToArray
                Else
                    Dim n = BitConverter.ToUInt16(d, p) : p += 2
                    If n = &HFFFF Then Return Nothing
                    b = d.Skip(p).Take(n).ToArray : p += n
                End If
                Return If(typ = &HA5 OrElse typ = &HAD, CObj(b), If(tekst, Encoding.Unicode.GetString(b), Encoding.GetEncoding(28591).GetString(b)))
            Case &H22, &H23, &H63 ' IMAGE, TEXT, NTEXT (np. @stmt dłuższe niż 4000 znaków)
                p += 4
                If typ <> &H22 Then p += 5
                Dim n = BitConverter.ToInt32(d, p) : p += 4
                If n = -1 Then Return Nothing
                Dim b = d.Skip(p).Take(n).ToArray : p += n
                Return If(typ = &H22, CObj(b), If(typ = &H63, Encoding.Unicode.GetString(b), Encoding.GetEncoding(28591).GetString(b)))
            Case Else
                ' A parameter type outside this list throws, and the exception is caught by
                ' Obsluz's general handler, which closes the connection. SQL Server accepts
                ' further types, such as uniqueidentifier and datetimeoffset.
                Throw New Exception("Nieobsługiwany typ parametru 0x" & typ.ToString("X2"))
        End Select
    End Function

#End Region
End Class
