' Zastępuje parser T-SQL SQL Servera: tłumaczy podzbiór T-SQL, który wysyła program, na SQL SQLite
Friend Enum RodzajTok
    Slowo
    Tekst
    Liczba
    Znak
    Zmienna
    Surowy
End Enum

Friend Class Tok
    Public R As RodzajTok
    Public T As String
    Public Cytowany As Boolean

    Sub New(r As RodzajTok, t As String, Optional cytowany As Boolean = False)
        Me.R = r : Me.T = t : Me.Cytowany = cytowany
    End Sub

    Function Jest(ParamArray slowa() As String) As Boolean
        Return R = RodzajTok.Slowo AndAlso Not Cytowany AndAlso slowa.Any(Function(s) String.Equals(s, T, StringComparison.OrdinalIgnoreCase))
    End Function

    Function Z(s As String) As Boolean
        Return R = RodzajTok.Znak AndAlso T = s
    End Function

    Public Overrides Function ToString() As String
        Select Case R
            Case RodzajTok.Tekst : Return "'" & T.Replace("'", "''") & "'"
            Case RodzajTok.Slowo : Return If(Cytowany, """" & T.Replace("""", """""") & """", T)
            Case Else : Return T
        End Select
    End Function
End Class

''' <summary>Jedno przetłumaczone polecenie partii.</summary>
Friend Class Polecenie
    Public Sql As String
    Public Rodzaj As String ' SELECT, INSERT, UPDATE, DELETE, USE, INNE
    Public Baza As String
    Public Wyrazenia As New MapaAliasow
End Class

''' <summary>Wyrażenia list SELECT według aliasu, wszystkie wystąpienia od najbardziej zewnętrznego.</summary>
Friend Class MapaAliasow
    Inherits Dictionary(Of String, List(Of List(Of Tok)))
    Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub
End Class

Friend Class Tlumacz
    ''' <summary>Typy deklarowane kolumn tabel i widoków bazy (nazwa kolumny → typ).</summary>
    Public Kolumny As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Spid As Integer
    ''' <summary>Parametry bieżącego wywołania RPC (typ wyniku "SELECT @p").</summary>
    Public Parametry As Dictionary(Of String, Object)
    ''' <summary>Wyrażenia list SELECT bieżącego polecenia według aliasu.</summary>
    Public Aliasy As MapaAliasow
    Private ReadOnly wToku As New HashSet(Of List(Of Tok))
    Public Bazy As Func(Of IEnumerable(Of String))

    Private Shared ReadOnly SlowaKoncaListy As String() = {"FROM", "INTO", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT"}
    Private Shared ReadOnly Kluczowe As String() = {"END", "NULL", "AND", "OR", "NOT", "ELSE", "THEN", "FROM", "WHERE", "AS", "ON", "IS", "IN", "CASE", "WHEN", "DISTINCT", "SELECT", "BETWEEN", "LIKE", "EXISTS"}
    Private Shared ReadOnly Znane As String() = {"ISNULL", "LEN", "GETDATE", "SCOPE_IDENTITY", "YEAR", "DATEDIFF", "CAST"}
    Private Shared ReadOnly FunkcjeTekstu As String() = {"UPPER", "LOWER", "RTRIM", "LTRIM", "SUBSTR", "REPLACE"}

    ''' <summary>Czyta typy kolumn tabel i widoków bazy; kolumnom widoków bez typu daje typ ich wyrażenia.</summary>
    Sub Wczytaj(b As Baza)
        Kolumny.Clear()
        For Each o In b.Wykonaj("SELECT name, type, sql FROM sqlite_master WHERE type IN ('table', 'view') ORDER BY type, rowid").Wiersze
            Dim wyr = If(o(1) = "view", Wyrazenia(Tokenizuj(o(2))), Nothing)
            For Each k In b.Wykonaj("PRAGMA table_info(""" & o(0) & """)").Wiersze
                Dim typ As String = k(2)
                Aliasy = wyr
                If typ = "" Then typ = TypAliasu(k(1))
                If typ <> "" AndAlso Not Kolumny.ContainsKey(k(1)) Then Kolumny(k(1)) = typ
            Next
        Next
    End Sub

#Region "Tokeny"
    Shared Function Tokenizuj(s As String) As List(Of Tok)
        Dim w As New List(Of Tok)
        Dim i = 0, n = s.Length
        While i < n
            Dim c = s(i)
            Dim nast = If(i + 1 < n, s(i + 1), ChrW(0))
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso nast = "-"c Then
                While i < n AndAlso s(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso nast = "*"c Then
                Dim k = s.IndexOf("*/", i + 2)
                i = If(k < 0, n, k + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso nast = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder
                i += 1
                While i < n
                    If s(i) = "'"c Then
                        If i + 1 < n AndAlso s(i + 1) = "'"c Then sb.Append("'"c) : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(s(i)) : i += 1
                End While
                i += 1
                w.Add(New Tok(RodzajTok.Tekst, sb.ToString))
            ElseIf c = "["c OrElse c = """"c Then
                Dim kon = If(c = "["c, "]"c, """"c)
                Dim k = s.IndexOf(kon, i + 1)
                If k < 0 Then k = n
                w.Add(New Tok(RodzajTok.Slowo, s.Substring(i + 1, k - i - 1), True))
                i = k + 1
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(nast)) Then
                Dim k = i
                While k < n AndAlso (Char.IsDigit(s(k)) OrElse s(k) = "."c) : k += 1 : End While
                If k < n AndAlso (s(k) = "e"c OrElse s(k) = "E"c) AndAlso k + 1 < n AndAlso (Char.IsDigit(s(k + 1)) OrElse s(k + 1) = "-"c OrElse s(k + 1) = "+"c) Then
                    k += 2
                    While k < n AndAlso Char.IsDigit(s(k)) : k += 1 : End While
                End If
                w.Add(New Tok(RodzajTok.Liczba, s.Substring(i, k - i)))
                i = k
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "@"c Then
                Dim k = i + 1
                While k < n AndAlso (Char.IsLetterOrDigit(s(k)) OrElse s(k) = "_"c OrElse s(k) = "$"c OrElse s(k) = "#"c OrElse s(k) = "@"c) : k += 1 : End While
                w.Add(New Tok(If(c = "@"c, RodzajTok.Zmienna, RodzajTok.Slowo), s.Substring(i, k - i)))
                i = k
            Else
                Dim dwa = If(i + 1 < n, s.Substring(i, 2), "")
                If {"<=", ">=", "<>", "!=", "||", "!<", "!>"}.Contains(dwa) Then
                    w.Add(New Tok(RodzajTok.Znak, dwa)) : i += 2
                Else
                    w.Add(New Tok(RodzajTok.Znak, c.ToString)) : i += 1
                End If
            End If
        End While
        Return w
    End Function

    Shared Function Tekst(t As IEnumerable(Of Tok)) As String
        Dim sb As New StringBuilder
        Dim poprz As Tok = Nothing
        For Each k In t
            If poprz IsNot Nothing AndAlso Not (k.Z(".") OrElse poprz.Z(".")) Then sb.Append(" "c)
            sb.Append(k.ToString)
            poprz = k
        Next
        Return sb.ToString
    End Function

    ''' <summary>Indeks nawiasu zamykającego dla nawiasu otwierającego w t(i).</summary>
    Shared Function Zamkniecie(t As List(Of Tok), i As Integer) As Integer
        Dim g = 0
        For k = i To t.Count - 1
            If t(k).Z("(") Then g += 1
            If t(k).Z(")") Then g -= 1 : If g = 0 Then Return k
        Next
        Return t.Count - 1
    End Function

    ''' <summary>Dzieli t(od..do) po przecinkach leżących na zewnątrz nawiasów.</summary>
    Shared Function Argumenty(t As List(Of Tok), od As Integer, doI As Integer) As List(Of List(Of Tok))
        Dim w As New List(Of List(Of Tok)) From {New List(Of Tok)}
        Dim g = 0
        For k = od To doI
            If t(k).Z("(") Then g += 1
            If t(k).Z(")") Then g -= 1
            If g = 0 AndAlso t(k).Z(",") Then w.Add(New List(Of Tok)) Else w.Last.Add(t(k))
        Next
        Return w
    End Function
#End Region

    ''' <summary>Tłumaczy partię T-SQL na listę poleceń SQLite.</summary>
    Function Przetlumacz(tsql As String) As List(Of Polecenie)
        Dim t = Tokenizuj(tsql)
        ' dbo., [dbo]. i baza.dbo. przed nazwami obiektów
        For i = t.Count - 2 To 0 Step -1
            ' Both the dbo schema and any database name before it are dropped, so a three-part
            ' name always refers to the currently open file, unlike SQL Server, which resolves it
            ' in the named database.
            If i < t.Count - 1 AndAlso t(i).R = RodzajTok.Slowo AndAlso t(i).T.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso t(i + 1).Z(".") Then
                t.RemoveRange(i, 2)
                If i >= 2 AndAlso t(i - 1).Z(".") AndAlso t(i - 2).R = RodzajTok.Slowo Then t.RemoveRange(i - 2, 2)
            End If
        Next
        Dim wynik As New List(Of Polecenie)
        Dim biezace As New List(Of Tok)
        Dim g = 0
        For Each k In t.Concat({New Tok(RodzajTok.Znak, ";")})
            If k.Z("(") Then g += 1
            If k.Z(")") Then g -= 1
            If k.Z(";") AndAlso g <= 0 Then
                If biezace.Count > 0 Then wynik.AddRange(Polecenia(biezace))
                biezace = New List(Of Tok)
                g = 0
            Else
                biezace.Add(k)
            End If
        Next
        Return wynik
    End Function

    Private Function Polecenia(s As List(Of Tok)) As List(Of Polecenie)
        Dim w As New List(Of Polecenie)
        Dim p As New Polecenie With {.Rodzaj = "INNE"}
        Dim pierwszy = s(0)
        ' SET statements produce no SQLite command at all, so options and variable assignments
        ' have no effect, unlike SQL Server, which applies them.
        If pierwszy.Jest("SET") Then Return w
        If pierwszy.Jest("USE") Then
            p.Rodzaj = "USE" : p.Baza = s(1).T
            w.Add(p) : Return w
        End If
        If pierwszy.Jest("BEGIN", "COMMIT", "ROLLBACK") AndAlso (s.Count = 1 OrElse s(1).Jest("TRAN", "TRANSACTION", "WORK")) Then
            p.Sql = If(pierwszy.Jest("BEGIN"), "BEGIN", pierwszy.T.ToUpper)
            w.Add(p) : Return w
        End If
        ' CREATE OR ALTER VIEW / ALTER VIEW → DROP VIEW IF EXISTS + CREATE VIEW
        Dim zamien = If(pierwszy.Jest("ALTER") AndAlso s(1).Jest("VIEW"), 1, If(pierwszy.Jest("CREATE") AndAlso s(1).Jest("OR") AndAlso s(2).Jest("ALTER"), 3, 0))
        If zamien > 0 Then
            w.Add(New Polecenie With {.Rodzaj = "INNE", .Sql = "DROP VIEW IF EXISTS " & s(zamien + 1).ToString})
            s.RemoveRange(0, zamien)
            s.Insert(0, New Tok(RodzajTok.Slowo, "CREATE"))
        End If
        If pierwszy.Jest("INSERT") AndAlso Not s(1).Jest("INTO") Then s.Insert(1, New Tok(RodzajTok.Slowo, "INTO"))
        If pierwszy.Jest("DELETE") AndAlso Not s(1).Jest("FROM") Then s.Insert(1, New Tok(RodzajTok.Slowo, "FROM"))
        If pierwszy.Jest("SELECT", "INSERT", "UPDATE", "DELETE") Then p.Rodzaj = pierwszy.T.ToUpper
        If pierwszy.Jest("WITH") Then p.Rodzaj = "SELECT"
        p.Wyrazenia = Wyrazenia(s)
        Aliasy = p.Wyrazenia
        TopNaLimit(s)
        p.Sql = Tekst(Przeksztalc(s))
        w.Add(p)
        Return w
    End Function

    ''' <summary>SELECT TOP n … → SELECT … LIMIT n (na końcu tego samego zapytania).</summary>
    Private Shared Sub TopNaLimit(s As List(Of Tok))
        For i = 0 To s.Count - 3
            If Not s(i).Jest("SELECT") Then Continue For
            Dim k = i + 1
            If s(k).Jest("DISTINCT", "ALL") Then k += 1
            If k >= s.Count OrElse Not s(k).Jest("TOP") Then Continue For
            Dim ile As Tok, dl = 2
            If s(k + 1).Z("(") Then ile = s(k + 2) : dl = 4 Else ile = s(k + 1)
            ' TOP n PERCENT is removed with no LIMIT added, so every row comes back, unlike SQL
            ' Server, which returns only that share of the rows.
            If k + dl < s.Count AndAlso s(k + dl).Jest("PERCENT") Then
                s.RemoveRange(k, dl + 1)
                Continue For
            End If
            s.RemoveRange(k, dl)
            Dim g = 0, j = k
            While j < s.Count
                If s(j).Z("(") Then g += 1
                If s(j).Z(")") Then g -= 1 : If g < 0 Then Exit While
                j += 1
            End While
            s.InsertRange(j, {New Tok(RodzajTok.Slowo, "LIMIT"), ile})
        Next
    End Sub

    ''' <summary>Wyrażenia list SELECT (wszystkich, także podzapytań) według aliasu.</summary>
    Shared Function Wyrazenia(s As List(Of Tok)) As MapaAliasow
        Dim w As New MapaAliasow
        For i = 0 To s.Count - 1
            If Not s(i).Jest("SELECT") Then Continue For
            Dim k = i + 1
            If k < s.Count AndAlso s(k).Jest("DISTINCT", "ALL") Then k += 1
            If k < s.Count AndAlso s(k).Jest("TOP") Then k += If(s(k + 1).Z("("), 4, 2) : If k < s.Count AndAlso s(k).Jest("PERCENT") Then k += 1
            Dim g = 0, pozycja As New List(Of Tok)
            While k <= s.Count
                Dim koniec = k = s.Count
                If Not koniec Then
                    If s(k).Z("(") Then g += 1
                    If s(k).Z(")") Then g -= 1
                    koniec = g < 0 OrElse (g = 0 AndAlso s(k).Jest(SlowaKoncaListy))
                End If
                If koniec OrElse (g = 0 AndAlso s(k).Z(",")) Then
                    DodajPozycje(w, pozycja)
                    pozycja = New List(Of Tok)
                    If koniec Then Exit While
                Else
                    pozycja.Add(s(k))
                End If
                k += 1
            End While
        Next
        Return w
    End Function

    Private Shared Sub DodajPozycje(w As MapaAliasow, p As List(Of Tok))
        If p.Count = 0 Then Return
        Dim nazwa As String = Nothing, wyr = p
        Dim ost = p.Last
        If p.Count >= 3 AndAlso p(0).R = RodzajTok.Slowo AndAlso p(1).Z("=") Then
            nazwa = p(0).T : wyr = p.Skip(2).ToList
        ElseIf ost.R = RodzajTok.Slowo AndAlso Not ost.Jest(Kluczowe) Then
            If p.Count >= 2 AndAlso p(p.Count - 2).Jest("AS") Then
                nazwa = ost.T : wyr = p.Take(p.Count - 2).ToList
            ElseIf p.Count >= 2 AndAlso (p(p.Count - 2).R <> RodzajTok.Znak OrElse p(p.Count - 2).Z(")")) Then
                nazwa = ost.T : wyr = p.Take(p.Count - 1).ToList
            Else
                nazwa = ost.T
            End If
        ElseIf ost.R = RodzajTok.Tekst AndAlso p.Count >= 2 AndAlso p(p.Count - 2).Jest("AS") Then
            nazwa = ost.T : wyr = p.Take(p.Count - 2).ToList
        End If
        If nazwa Is Nothing Then Return
        If Not w.ContainsKey(nazwa) Then w(nazwa) = New List(Of List(Of Tok))
        w(nazwa).Add(wyr)
    End Sub

#Region "Przekształcenia"
    Private Function Przeksztalc(t As List(Of Tok)) As List(Of Tok)
        Dim w As New List(Of Tok)
        Dim i = 0
        While i < t.Count
            Dim k = t(i)
            If k.R = RodzajTok.Slowo AndAlso Not k.Cytowany AndAlso i + 1 < t.Count AndAlso t(i + 1).Z("(") Then
                Dim j = Zamkniecie(t, i + 1)
                Dim zast = Funkcja(k.T.ToUpper, t, i + 2, j - 1)
                If zast IsNot Nothing Then
                    w.AddRange(zast)
                    i = j + 1
                    Continue While
                End If
            End If
            Select Case k.R
                Case RodzajTok.Zmienna
                    Select Case k.T.ToUpper
                        Case "@@SPID" : k = New Tok(RodzajTok.Liczba, Spid.ToString)
                        Case "@@VERSION" : k = New Tok(RodzajTok.Tekst, Program.Wersja)
                        Case "@@IDENTITY" : k = New Tok(RodzajTok.Surowy, "last_insert_rowid()")
                    End Select
                Case RodzajTok.Tekst
                    k = New Tok(RodzajTok.Tekst, DataLiteral(k.T, False))
                Case RodzajTok.Znak
                    ' '+' becomes concatenation only when one operand's type resolves to text;
                    ' with an unknown type it stays '+', which SQLite evaluates as numeric
                    ' addition even where SQL Server would join the strings.
                    If k.T = "+" AndAlso w.Count > 0 AndAlso (JestTekstem(Operand(w, w.Count - 1, -1)) OrElse JestTekstem(Operand(t, i + 1, 1))) Then
                        k = New Tok(RodzajTok.Znak, "||")
                    ElseIf k.T = "/" Then
                        ' Emits '* 1.0' before the '/', so integer division gives a fraction (7 /
                        ' 2 gives 3.5), unlike SQL Server, which truncates int / int to 3.
                        w.Add(New Tok(RodzajTok.Znak, "*")) : w.Add(New Tok(RodzajTok.Liczba, "1.0"))
                    End If
                Case RodzajTok.Slowo
                    If k.Jest("sys") AndAlso i + 2 < t.Count AndAlso t(i + 1).Z(".") AndAlso t(i + 2).Jest("databases") Then
                        Dim n = 0
                        ' Replaces sys.databases with a subquery that has only name and
                        ' database_id, numbered from 1 in file listing order, unlike SQL Server's
                        ' catalog view with its many columns and fixed ids.
                        Dim sql = String.Join(" UNION ALL ", Bazy().Select(Function(b) String.Format("SELECT '{0}' AS name, {1} AS database_id", b.Replace("'", "''"), Interlocked.Increment(n))))
                        k = New Tok(RodzajTok.Surowy, "(" & sql & ")")
                        i += 2
                    End If
            End Select
            w.Add(k)
            i += 1
        End While
        Return w
    End Function

    ''' <summary>Zastępuje wywołanie funkcji T-SQL (argumenty w t(od..doI)); Nothing – zostaje jak jest.</summary>
    Private Function Funkcja(nazwa As String, t As List(Of Tok), od As Integer, doI As Integer) As List(Of Tok)
        If Not Znane.Contains(nazwa) Then Return Nothing
        Dim a = Argumenty(t, od, doI).Select(Function(x) Tekst(Przeksztalc(x))).ToList
        Dim sql As String
        Select Case nazwa
            Case "ISNULL" : sql = "IFNULL(" & String.Join(", ", a) & ")"
            Case "LEN" : sql = "length(rtrim(" & a(0) & "))"
            ' Local time has second precision here, unlike SQL Server's GETDATE, which also
            ' carries fractions of a second.
            Case "GETDATE" : sql = "datetime('now', 'localtime')"
            Case "SCOPE_IDENTITY" : sql = "last_insert_rowid()"
            Case "YEAR" : sql = "CAST(strftime('%Y', " & a(0) & ") AS INTEGER)"
            Case "DATEDIFF"
                ' Only the day unit is accepted and any other datepart throws, unlike SQL Server's
                ' DATEDIFF, which supports many dateparts.
                If Not {"dd", "day"}.Contains(a(0).ToLower) Then Throw New Exception("DATEDIFF: nieobsługiwana część daty " & a(0))
                sql = "CAST(julianday(date(" & a(2) & ")) - julianday(date(" & a(1) & ")) AS INTEGER)"
            Case "CAST"
                Dim g = 0, k = od
                While k <= doI AndAlso Not (g = 0 AndAlso t(k).Jest("AS"))
                    If t(k).Z("(") Then g += 1
                    If t(k).Z(")") Then g -= 1
                    k += 1
                End While
                Dim x = t.GetRange(od, k - od), typ = t.GetRange(k + 1, doI - k)
                Dim wx = Tekst(Przeksztalc(x))
                Select Case RodzajTypu(typ(0).T)
                    Case "D"
                        If x.Count = 1 AndAlso x(0).R = RodzajTok.Tekst Then
                            sql = New Tok(RodzajTok.Tekst, DataLiteral(x(0).T, True)).ToString
                        ElseIf typ(0).Jest("date") Then
                            sql = "datetime(date(" & wx & "))"
                        Else
                            sql = "datetime(" & wx & ")"
                        End If
                    Case "B" : sql = "CAST(" & wx & " AS BLOB)"
                    ' String target types become plain TEXT with the length dropped, so
                    ' CAST('abcdef' AS varchar(3)) keeps all six characters, unlike SQL Server,
                    ' which truncates to 'abc'.
                    Case "S" : sql = "CAST(" & wx & " AS TEXT)"
                    Case Else : sql = "CAST(" & wx & " AS " & Tekst(typ) & ")"
                End Select
        End Select
        Return New List(Of Tok) From {New Tok(RodzajTok.Surowy, sql)}
    End Function

    ''' <summary>'yyyyMMdd HH:mm:ss' (i 'yyyyMMdd' w CAST) → 'yyyy-MM-dd HH:mm:ss'.</summary>
    Shared Function DataLiteral(s As String, wCast As Boolean) As String
        Dim d As DateTime
        If s.Length >= 8 AndAlso s.Take(8).All(AddressOf Char.IsDigit) AndAlso (wCast OrElse s.Length > 8) AndAlso
            DateTime.TryParseExact(s, {"yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.fff", "yyyyMMdd HH:mm"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return Baza.DataTekst(d)
        If wCast AndAlso DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return Baza.DataTekst(d)
        Return s
    End Function

    ''' <summary>Operand obok operatora: t(i) i dalej (kierunek 1) albo t(i) i wstecz (kierunek -1).</summary>
    Private Shared Function Operand(t As List(Of Tok), i As Integer, kierunek As Integer) As List(Of Tok)
        If i < 0 OrElse i >= t.Count Then Return New List(Of Tok)
        Dim od = i, doI = i
        If kierunek > 0 Then
            If t(i).Jest("CASE") Then
                Dim g = 0
                For doI = i To t.Count - 1
                    If t(doI).Jest("CASE") Then g += 1
                    If t(doI).Jest("END") Then g -= 1 : If g = 0 Then Exit For
                Next
            ElseIf t(i).Z("(") Then
                doI = Zamkniecie(t, i)
            ElseIf t(i).R = RodzajTok.Slowo AndAlso i + 1 < t.Count AndAlso t(i + 1).Z("(") Then
                doI = Zamkniecie(t, i + 1)
            Else
                While doI + 2 < t.Count AndAlso t(doI + 1).Z(".") : doI += 2 : End While
            End If
        Else
            If t(i).Jest("END") Then
                Dim g = 0
                For od = i To 0 Step -1
                    If t(od).Jest("END") Then g += 1
                    If t(od).Jest("CASE") Then g -= 1 : If g = 0 Then Exit For
                Next
            ElseIf t(i).Z(")") Then
                Dim g = 0
                For od = i To 0 Step -1
                    If t(od).Z(")") Then g += 1
                    If t(od).Z("(") Then g -= 1 : If g = 0 Then Exit For
                Next
                If od > 0 AndAlso t(od - 1).R = RodzajTok.Slowo AndAlso Not t(od - 1).Jest(Kluczowe) Then od -= 1
            Else
                While od >= 2 AndAlso t(od - 1).Z(".") : od -= 2 : End While
            End If
        End If
        od = Math.Max(od, 0) : doI = Math.Min(doI, t.Count - 1)
        Return t.GetRange(od, doI - od + 1)
    End Function

    Private Function JestTekstem(e As List(Of Tok)) As Boolean
        Dim typ = TypWyrazenia(e)
        Return typ IsNot Nothing AndAlso RodzajTypu(typ) = "S"
    End Function
#End Region

#Region "Typy"
    ''' <summary>Rodzaj typu: I całkowity, L bit, M money, C decimal, F float, D data, B binarny, S tekst.</summary>
    Shared Function RodzajTypu(typ As String) As String
        Dim t = typ.ToLower.Trim
        Dim p = t.IndexOfAny({"("c, " "c})
        If p > 0 Then t = t.Substring(0, p)
        Select Case t
            Case "int", "integer", "bigint", "smallint", "tinyint", "mediumint" : Return "I"
            Case "bit", "boolean" : Return "L"
            Case "money", "smallmoney" : Return "M"
            Case "decimal", "numeric" : Return "C"
            Case "float", "real", "double" : Return "F"
            Case "datetime", "smalldatetime", "date", "datetime2" : Return "D"
            Case "image", "varbinary", "binary", "blob", "timestamp", "rowversion" : Return "B"
            Case Else : Return "S"
        End Select
    End Function

    ''' <summary>Typ wyrażenia listy SELECT wywiedziony z CAST, funkcji i typów kolumn; Nothing – nie wiadomo.</summary>
    Function TypWyrazenia(e As List(Of Tok)) As String
        While e.Count >= 2 AndAlso e(0).Z("(") AndAlso Zamkniecie(e, 0) = e.Count - 1
            e = e.GetRange(1, e.Count - 2)
        End While
        If e.Count = 0 Then Return Nothing
        Dim p = e(0)
        If e.Count = 1 Then
            Select Case p.R
                Case RodzajTok.Tekst : Return "nvarchar"
                ' A literal with a decimal point gets no type, unlike SQL Server, which gives it a
                ' decimal type.
                Case RodzajTok.Liczba : Return If(p.T.Contains("."), Nothing, "int")
                Case RodzajTok.Slowo : Return Kolumna(p.T)
                Case RodzajTok.Surowy : Return TypWyrazenia(Tokenizuj(p.T))
                Case RodzajTok.Zmienna
                    Dim v As Object = Nothing
                    If Parametry Is Nothing OrElse Not Parametry.TryGetValue(p.T, v) OrElse v Is Nothing Then Return Nothing
                    Return If(TypeOf v Is Decimal, "decimal(38,4)", If(TypeOf v Is DateTime, "datetime", If(TypeOf v Is Boolean, "bit", If(TypeOf v Is Long, "int", If(TypeOf v Is Double, "float", If(TypeOf v Is Byte(), "image", "nvarchar"))))))
                Case Else : Return Nothing
            End Select
        End If
        If e.Count = 3 AndAlso e(1).Z(".") Then Return Kolumna(e(2).T)
        If p.R = RodzajTok.Slowo AndAlso e(1).Z("(") AndAlso Zamkniecie(e, 1) = e.Count - 1 Then
            Dim a = Argumenty(e, 2, e.Count - 2)
            Select Case p.T.ToUpper
                Case "CAST"
                    Dim k = a(0).FindLastIndex(Function(x) x.Jest("AS"))
                    Return If(k < 0, Nothing, Tekst(a(0).Skip(k + 1)))
                Case "ISNULL", "IFNULL", "COALESCE" : Return If(TypWyrazenia(a(0)), TypWyrazenia(a.Last))
                Case "SUM", "MAX", "MIN", "ROUND", "ABS", "AVG" : Return TypWyrazenia(a(0))
                Case "GETDATE", "DATETIME", "DATE" : Return "datetime"
                Case "DATEDIFF", "YEAR", "LEN", "LENGTH", "COUNT", "LAST_INSERT_ROWID", "SCOPE_IDENTITY" : Return "int"
            End Select
            If p.Jest(FunkcjeTekstu) Then Return "nvarchar"
            Return Nothing
        End If
        Dim typy As New List(Of String)
        If p.Jest("CASE") Then
            ' typy gałęzi THEN/ELSE
            Dim g = 0, wGalezi = False, gal As New List(Of Tok)
            For k = 1 To e.Count - 1
                Dim x = e(k)
                If g = 0 AndAlso x.Jest("WHEN", "ELSE", "END", "THEN") Then
                    If wGalezi AndAlso gal.Count > 0 Then typy.Add(TypWyrazenia(gal))
                    gal = New List(Of Tok)
                    wGalezi = x.Jest("THEN", "ELSE")
                    Continue For
                End If
                If x.Z("(") OrElse x.Jest("CASE") Then g += 1
                If x.Z(")") OrElse x.Jest("END") Then g -= 1
                If wGalezi Then gal.Add(x)
            Next
        Else
            ' wyrażenie: typy kolumn, funkcji i nawiasów na najwyższym poziomie
            Dim k = 0
            While k < e.Count
                Dim x = e(k)
                If x.Z("(") OrElse (x.R = RodzajTok.Slowo AndAlso k + 1 < e.Count AndAlso e(k + 1).Z("(")) Then
                    Dim j = Zamkniecie(e, If(x.Z("("), k, k + 1))
                    typy.Add(TypWyrazenia(e.GetRange(k, j - k + 1)))
                    k = j
                ElseIf x.Jest("CASE") Then
                    Dim op = Operand(e, k, 1)
                    typy.Add(TypWyrazenia(op))
                    k += op.Count - 1
                ElseIf x.R = RodzajTok.Slowo AndAlso Not x.Jest(Kluczowe) AndAlso Not (k + 1 < e.Count AndAlso e(k + 1).Z(".")) Then
                    typy.Add(Kolumna(x.T))
                ElseIf x.R = RodzajTok.Tekst Then
                    typy.Add("nvarchar")
                ElseIf x.Z("||") Then
                    Return "nvarchar"
                End If
                k += 1
            End While
        End If
        Return Polacz(typy)
    End Function

    ''' <summary>Typ kolumny tabeli/widoku, a gdy takiej nie ma – typ wyrażenia o tym aliasie w bieżącym poleceniu.</summary>
    Private Function Kolumna(nazwa As String) As String
        Dim t As String = Nothing
        If Kolumny.TryGetValue(nazwa, t) AndAlso t <> "" Then Return t
        Return TypAliasu(nazwa)
    End Function

    ''' <summary>Typ pierwszego wyrażenia o tym aliasie, którego typ da się ustalić (bez zapętlenia).</summary>
    Function TypAliasu(nazwa As String) As String
        Dim lista As List(Of List(Of Tok)) = Nothing
        If Aliasy Is Nothing OrElse Not Aliasy.TryGetValue(nazwa, lista) Then Return Nothing
        For Each e In lista
            If Not wToku.Add(e) Then Continue For
            Try
                Dim t = TypWyrazenia(e)
                If t IsNot Nothing Then Return t
            Finally
                wToku.Remove(e)
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>Typ wspólny: decimal przed money przed float przed int; daty, bity i teksty gdy tylko one.</summary>
    Shared Function Polacz(typy As List(Of String)) As String
        Dim znane = typy.Where(Function(x) Not String.IsNullOrEmpty(x)).ToList
        ' Decimal wins over float here, unlike SQL Server's precedence, in which float outranks
        ' decimal and money.
        For Each r In {"C", "M", "F", "I", "D", "L", "S", "B"}
            Dim t = znane.FirstOrDefault(Function(x) RodzajTypu(x) = r)
            If t IsNot Nothing Then Return t
        Next
        Return Nothing
    End Function
#End Region
End Class
