Imports System.Data.SqlClient
Imports ZamowieniaGT.JR.Utils.GUI.Forms

Namespace Global.Wspolne_RALSAZA

    Public Module PomocProces

        ''' <summary>Okno błędu (FlexibleMessageBox, znaczniki &lt;c&gt; &lt;b&gt; &lt;cr&gt;) z opisem blad_opis.</summary>
        Public Sub blad(ByVal Opis As String, Optional ByVal ex As Exception = Nothing, Optional ByVal Conn As SqlConnection = Nothing, Optional ByVal Baza As String = Nothing)
            FlexibleMessageBox.Show(blad_opis(Opis, ex, Conn, Baza), "Błąd", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Sub

        ''' <summary>
        ''' Tekst błędu: opis (z ": " gdy nie kończy się spacją ani dwukropkiem), komunikat wyjątku, z WyjatkiWewnetrzne komunikaty wyjątków wewnętrznych (każda linia raz),
        ''' bez BezStosu stos wywołań; z Conn/Baza serwer i baza.
        ''' </summary>
        Public Function blad_opis(ByVal Opis As String, ByVal ex As Exception, Optional ByVal Conn As SqlConnection = Nothing, Optional ByVal Baza As String = Nothing,
                                  Optional ByVal WyjatkiWewnetrzne As Boolean = True, Optional ByVal BezStosu As Boolean = True) As String
            Dim s As String = If(Opis, "")
            If ex IsNot Nothing Then
                If s <> "" AndAlso Not Char.IsWhiteSpace(s.Last()) AndAlso s.Last() <> ":"c Then s &= ": "
                ' Każda linia komunikatu raz: SqlException powtarza tekst swoich błędów, a wyjątek wewnętrzny bywa już w komunikacie.
                Dim linie As New List(Of String)
                Dim w As Exception = ex
                While w IsNot Nothing
                    For Each l As String In w.Message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                        If Not linie.Contains(l) Then linie.Add(l)
                    Next
                    w = If(WyjatkiWewnetrzne, w.InnerException, Nothing)
                End While
                s &= String.Join(NewLine(1), linie)
                If Not BezStosu AndAlso ex.StackTrace IsNot Nothing Then s &= NewLine(1) & ex.StackTrace
            End If
            If Conn IsNot Nothing OrElse Not String.IsNullOrEmpty(Baza) Then
                s &= NewLine(1) & "Serwer: " & If(Conn Is Nothing, "", Conn.DataSource) & ", baza: " & If(String.IsNullOrEmpty(Baza), If(Conn Is Nothing, "", Conn.Database), Baza)
            End If
            Return s
        End Function

        ''' <summary>Wysuwa okno na wierzch (np. nad okna Sfery).</summary>
        Public Sub MeTopMost(ByVal Okno As Form)
            If Okno Is Nothing OrElse Okno.IsDisposed Then Exit Sub
            Okno.TopMost = True
            Okno.BringToFront()
            Okno.Activate()
            Okno.TopMost = False
        End Sub

        ''' <summary>Dymek z tekstem nad kontrolką na podaną liczbę sekund.</summary>
        Public Sub TipShowUni(ByVal Kontrolka As Control, ByVal Tip As ToolTip, ByVal Tekst As String, Optional ByVal Dymek As Boolean = True, Optional ByVal Sekundy As Decimal = 1.5D)
            If Kontrolka Is Nothing OrElse Tip Is Nothing Then Exit Sub
            Tip.IsBalloon = Dymek
            Tip.Show(Tekst, Kontrolka, Kontrolka.Width \ 2, Kontrolka.Height \ 2, CInt(Sekundy * 1000))
        End Sub

        ''' <summary>Widoczne kolumny i wiersze siatki (nagłówek w pierwszym wierszu) rozdzielone tabulatorem do schowka.</summary>
        Public Function kopiuj_grid_do_schowka(ByVal Siatka As DataGridView, Optional ByVal TylkoZaznaczone As Boolean = False) As Boolean
            Try
                Dim kolumny = Siatka.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
                Dim sb As New Text.StringBuilder(String.Join(vbTab, kolumny.Select(Function(c) c.HeaderText)) & vbCrLf)
                For Each w As DataGridViewRow In Siatka.Rows
                    If w.IsNewRow OrElse Not w.Visible OrElse (TylkoZaznaczone AndAlso Not w.Selected) Then Continue For
                    sb.Append(String.Join(vbTab, kolumny.Select(Function(c) TekstKomorki(w.Cells(c.Index).FormattedValue))) & vbCrLf)
                Next
                Clipboard.SetText(sb.ToString())
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function TekstKomorki(ByVal Wartosc As Object) As String
            Return If(TypeOf Wartosc Is Image, "", Convert.ToString(Wartosc))
        End Function

    End Module

End Namespace
