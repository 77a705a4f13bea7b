Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports ZamowieniaGT.JR.Utils.GUI.Forms

Namespace Global.Wspolne_RALSAZA

    ''' <summary>Ustawienia programu w rejestrze HKCU\Software\RALSAZA\&lt;nazwa&gt; (HKLM gdy WspolneDlaKomputera).</summary>
    Public Class RegistryConfiguration
        ''' <summary>
        ''' Root hive (HKCU or HKLM, picked by the constructor) and the subkey path under it. Czytaj
        ''' and both writers use them, so reads and writes always address the same key.
        ''' </summary>
        Private ReadOnly Galaz As RegistryKey
        Private ReadOnly Sciezka As String

        Public Sub New(ByVal NazwaProgramu As String, Optional ByVal WspolneDlaKomputera As Boolean = False)
            Galaz = If(WspolneDlaKomputera, Registry.LocalMachine, Registry.CurrentUser)
            Sciezka = "Software\RALSAZA\" & NazwaProgramu
        End Sub

        ''' <summary>Wartość liczbowa; Domyslna gdy brak klucza lub wartość nie jest liczbą.</summary>
        Public Function ReadRegConfigKey(ByVal Klucz As String, ByVal Domyslna As Integer) As Integer
            Dim w As Integer
            ' Both stored kinds end up as text before parsing. A DWord 12 written by
            ' WriteRegConfigKey comes back as "12" and gives 12, and a string value "12" gives 12
            ' as well. A missing value, a read error (Convert.ToString of Nothing gives "") or
            ' text such as "abc" gives Domyslna.
            Return If(Integer.TryParse(Convert.ToString(Czytaj(Klucz)), w), w, Domyslna)
        End Function

        Public Function ReadRegConfigKey(ByVal Klucz As String, ByVal Domyslna As String) As String
            Dim w As Object = Czytaj(Klucz)
            ' Any stored kind is returned as text, so a DWord 5 comes back as "5". Only a missing
            ' key, a missing value or a read error gives Domyslna; a stored empty string is
            ' returned as "".
            Return If(w Is Nothing, Domyslna, w.ToString())
        End Function

        Public Sub WriteRegConfigKey(ByVal Klucz As String, ByVal Wartosc As Integer)
            ' CreateSubKey opens the path or creates it, so a first write works on a clean
            ' machine. Unlike Czytaj, there is no Try here, so a failure from CreateSubKey or
            ' SetValue reaches the caller.
            Using k = Galaz.CreateSubKey(Sciezka)
                k.SetValue(Klucz, Wartosc, RegistryValueKind.DWord)
            End Using
        End Sub

        Public Sub WriteRegConfigKey(ByVal Klucz As String, ByVal Wartosc As String)
            Using k = Galaz.CreateSubKey(Sciezka)
                ' Nothing is written as an empty string, so a value is still created and a later
                ' read returns "" rather than Domyslna.
                k.SetValue(Klucz, If(Wartosc, ""), RegistryValueKind.String)
            End Using
        End Sub

        ''' <summary>
        ''' Shared by both readers. A missing subkey is handled by the k Is Nothing test, and any
        ''' exception (for example, denied access) is swallowed, so reads never throw and callers
        ''' only see Nothing.
        ''' </summary>
        Private Function Czytaj(ByVal Klucz As String) As Object
            Try
                Using k = Galaz.OpenSubKey(Sciezka)
                    Return If(k Is Nothing, Nothing, k.GetValue(Klucz))
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Konfiguracja programu w bazie podmiotu (tabela zgt_Konfiguracja), wiersz na numer programu i zestaw.
    ''' Gdy wiersza brak: DefaultData=True, liczby -1, teksty puste, logiczne False.
    ''' </summary>
    Public Class Konfiguracja_RALSAZA
        ''' <summary>
        ''' The names must match the entries in Pola and the columns kfg_&lt;name&gt;, because they
        ''' are read and written by reflection. GetField(String) finds only public fields, so these
        ''' must stay Public.
        ''' </summary>
        Public VBool1, VBool2, VBool3, VBool4, VBool5, VBool6, VBool7, VBool8, VBool9 As Boolean
        Public VInt1, VInt2, VInt3, VInt4, VInt5, VInt6 As Integer
        Public VStr1, VStr5 As String
        Public VMoney4 As Decimal
        Public DefaultData As Boolean = True

        ''' <summary>
        ''' This one list drives both the column mapping in the constructor and the column and
        ''' parameter lists in WriteConfig. A new setting needs a field, an entry here and a kfg_
        ''' column.
        ''' </summary>
        Private Shared ReadOnly Pola As String() = {"VBool1", "VBool2", "VBool3", "VBool4", "VBool5", "VBool6", "VBool7", "VBool8", "VBool9",
                                                   "VInt1", "VInt2", "VInt3", "VInt4", "VInt5", "VInt6", "VStr1", "VStr5", "VMoney4"}
        Private ReadOnly KConn As SqlConnection
        Private ReadOnly KTransakcja As SqlTransaction
        Private ReadOnly KZestaw, KProgram As Integer

        Public Sub New(ByVal Conn As SqlConnection, ByVal Zestaw As Integer, ByVal ProgramNumer As Integer, Optional ByVal Transakcja As SqlTransaction = Nothing)
            KConn = Conn : KZestaw = Zestaw : KProgram = ProgramNumer : KTransakcja = Transakcja
            ' Defaults are set before the query, so a missing row or a NULL column leaves them in
            ' place. Boolean fields keep their False default.
            VInt1 = -1 : VInt2 = -1 : VInt3 = -1 : VInt4 = -1 : VInt5 = -1 : VInt6 = -1 : VMoney4 = -1 : VStr1 = "" : VStr5 = ""
            Dim dt As DataTable = Nothing
            ' Settings are applied only when the select reports success and returns at least one
            ' row. Only the first row is used, and otherwise DefaultData stays True.
            If sql_Select(Conn, True, dt, "SELECT * FROM dbo.zgt_Konfiguracja WHERE kfg_Program=@prg AND kfg_Zestaw=@zest", "Błąd odczytu konfiguracji programu", Klucz(), 30, Transakcja) _
                    AndAlso dt.Rows.Count > 0 Then
                For Each n In Pola
                    Dim w = dt.Rows(0)("kfg_" & n)
                    Dim p = Me.GetType().GetField(n)
                    ' Convert.ChangeType turns the column value into the field's own type, for
                    ' example a numeric column into the Decimal VMoney4. A DBNull column keeps the
                    ' default from above.
                    If Not IsDBNull(w) Then p.SetValue(Me, Convert.ChangeType(w, p.FieldType))
                Next
                ' Set as soon as a row exists, even if all of its columns were NULL.
                DefaultData = False
            End If
        End Sub

        ''' <summary>Zapisuje wszystkie ustawienia (Conn/Transakcja Nothing - te z konstruktora).</summary>
        Public Function WriteConfig(Optional ByVal Conn As SqlConnection = Nothing, Optional ByVal Transakcja As SqlTransaction = Nothing) As Boolean
            ' The key parameters go first, then one @<field> parameter per Pola entry, matching
            ' the names used in the SQL text below.
            Dim par As New List(Of SqlParameter)(Klucz())
            For Each n In Pola
                ' The fields are Boolean, Integer, Decimal or String, so only VStr1 or VStr5 can
                ' be Nothing here; a Nothing string is sent as DBNull, i.e. NULL.
                par.Add(New SqlParameter("@" & n, If(Me.GetType().GetField(n).GetValue(Me), DBNull.Value)))
            Next
            ' Delete-then-insert replaces the whole row for this program and set, so it also
            ' creates the row on first save. The joined column list reads kfg_VBool1, kfg_VBool2,
            ' … and the values read @VBool1, @VBool2, …. A Nothing argument falls back to the
            ' connection or transaction from the constructor.
            Return sql_Exec(If(Conn, KConn), True, "DELETE FROM dbo.zgt_Konfiguracja WHERE kfg_Program=@prg AND kfg_Zestaw=@zest; " &
                            "INSERT INTO dbo.zgt_Konfiguracja (kfg_Program, kfg_Zestaw, kfg_" & String.Join(", kfg_", Pola) & ") VALUES (@prg, @zest, @" & String.Join(", @", Pola) & ")",
                            "Błąd zapisu konfiguracji programu", par.ToArray(), If(Transakcja, KTransakcja), 30)
        End Function

        ''' <summary>
        ''' A new array is built on every call because a SqlParameter can belong to only one
        ''' command's parameter collection at a time.
        ''' </summary>
        Private Function Klucz() As SqlParameter()
            Return {New SqlParameter("@prg", KProgram), New SqlParameter("@zest", KZestaw)}
        End Function

        ''' <summary>Długość czasowej wersji próbnej w dniach (dzień startu i 29 kolejnych).</summary>
        Private Const DniWersjiProbnej As Integer = 30

        ''' <summary>
        ''' Czasowa wersja próbna dla Demo (NIP podmiotu bez licencji). Start zapisany w zgt_Proba przy
        ''' pierwszym uruchomieniu; DemoData = ostatni dzień okresu. W okresie: komunikat (pierwszy raz
        ''' KomunikatAktywacja, potem KomunikatOkresProbny) i Demo=False. Po okresie: KomunikatPoOkresie,
        ''' Demo zostaje True, widoczne WerDem. False gdy nie udało się odczytać/zapisać startu (koniec programu).
        ''' </summary>
        Public Shared Function SprawdzWersjaDemoCzasowa(ByVal ProgramNumer As Integer, ByRef Demo As Boolean, ByVal WersjaDoPisania As Boolean, ByVal WersjaUprawnien As Integer,
                                                       ByVal Conn As SqlConnection, ByVal RegProj As String, ByRef DemoData As Date, ByVal LicencjaNumer As Integer,
                                                       ByVal WerDem As Control, ByVal OkNip As String, ByVal BezKomunikatow As Boolean,
                                                       ByVal KomunikatAktywacja As String, ByVal KomunikatOkresProbny As String, ByVal KomunikatPoOkresie As String) As Boolean
            ' A licensed (non-demo) program skips the trial table entirely.
            If Not Demo Then Return True
            Dim dt As DataTable = Nothing
            Dim prg = {New SqlParameter("@prg", ProgramNumer)}
            ' A failed read returns False before anything is written.
            If Not sql_Select(Conn, True, dt, "SELECT prb_DataStartu FROM dbo.zgt_Proba WHERE prb_Program=@prg", "Błąd odczytu wersji próbnej programu", prg) Then Return False
            ' First-run defaults: the trial starts today and the activation message is shown.
            Dim Start As Date = Date.Today
            Dim Komunikat As String = KomunikatAktywacja
            ' A stored start date is used with its time part dropped, and the message switches to
            ' the trial-period one.
            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)(0)) Then
                Start = CDate(dt.Rows(0)(0)).Date
                Komunikat = KomunikatOkresProbny
            ElseIf Not sql_Exec(Conn, True, "INSERT INTO dbo.zgt_Proba (prb_Program, prb_DataStartu) VALUES (@prg, @start)", "Błąd zapisu wersji próbnej programu",
                                {New SqlParameter("@prg", ProgramNumer), New SqlParameter("@start", SqlDbType.DateTime) With {.Value = Start}}) Then
                Return False
            End If
            ' The start day counts as day 1, so a start on day 1 gives DemoData = day 30, i.e. the
            ' start plus 29 days.
            DemoData = Start.AddDays(DniWersjiProbnej - 1)
            ' The test is strict, so DemoData itself is still inside the trial. Inside the trial
            ' Demo becomes False; after it the after-period message is chosen and Demo stays True.
            If Date.Today > DemoData Then Komunikat = KomunikatPoOkresie Else Demo = False
            ' WerDem therefore becomes visible only once the trial has ended.
            If WerDem IsNot Nothing Then WerDem.Visible = Demo
            If Not BezKomunikatow Then
                ' The placeholders <RegProj> and <DemoData> are replaced in whichever message was
                ' chosen, with the date formatted as dd.MM.yyyy.
                FlexibleMessageBox.Show(Komunikat.Replace("<RegProj>", RegProj).Replace("<DemoData>", dt2str(DemoData, Daty2StrEnum.Dt2StrPolska)),
                                        RegProj, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
            ' True is returned after expiry too; False comes only from a failed database read or
            ' write.
            Return True
        End Function

    End Class

End Namespace
