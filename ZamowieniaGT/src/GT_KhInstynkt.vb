Imports System.Data.SqlClient

''' <summary>
''' Wyszukiwanie kontrahenta w trakcie pisania w polu tekstowym: lista pasujących (nazwa, symbol,
''' NIP) pod polem, Enter lub kliknięcie wybiera, etykieta pokazuje symbol.
''' </summary>
Public Class GT_KhInstynkt
    Public Enum GTTypDok
        FS = 2
    End Enum

    ''' <summary>
    ''' Raised only from Wybierz, after the text box shows the chosen name and the label shows its
    ''' symbol. It passes the contractor's symbol and its kh_Id.
    ''' </summary>
    Public Event PoWstepnymWybraniuKhEnter(Symbol As String, KhId As Integer)

    ''' <summary>
    ''' One result row, stored directly as a ListBox item. The list displays ToString, and Wybierz
    ''' casts SelectedItem back to Kh to read Id, Symbol and Nazwa.
    ''' </summary>
    Private Class Kh
        Public Id As Integer
        Public Symbol As String
        Public Nazwa As String
        Public NIP As String
        Public Overrides Function ToString() As String
            ' For example, Nazwa "ABC", Symbol "K1" and an empty NIP give "ABC  [K1]". The NIP
            ' part appears only when NIP has text.
            Return Nazwa & "  [" & Symbol & "]" & If(String.IsNullOrEmpty(NIP), "", "  NIP: " & NIP)
        End Function
    End Class

    Private WithEvents tx As TextBox
    Private lb As Label
    Private conn As SqlConnection
    Private iWierszy As Integer = 6
    Private WithEvents lista As ListBox
    ''' <summary>
    ''' True only while Wybierz writes the chosen name into tx, so the TextChanged it causes does
    ''' not start a new search.
    ''' </summary>
    Private bUstawiam As Boolean

    ''' <summary>Lista pod polem Tekst: najwyżej LiczbaWierszy kontrahentów; TypDok nie zmienia wyszukiwania.</summary>
    Public Sub Init(Tekst As TextBox, EtykietaSymbol As Label, Conn As SqlConnection, TypDok As GTTypDok, Szerokosc As Integer, LiczbaWierszy As Integer)
        tx = Tekst
        lb = EtykietaSymbol
        Me.conn = Conn
        ' Values below 1 become 1, so neither the query's TOP nor the list height can be zero. For
        ' example, 0 gives one row.
        iWierszy = Math.Max(LiczbaWierszy, 1)
        ' The list starts hidden and belongs to no form. PokazListe attaches it the first time
        ' there are results to show.
        lista = New ListBox With {.Visible = False, .Width = Szerokosc, .IntegralHeight = False, .TabStop = False}
    End Sub

    ''' <summary>Lista kontrahentów pochodzi z bazy; Sfera nie jest tu potrzebna.</summary>
    Public Sub InitSfera(Sfera As Object)
    End Sub

    Private Sub tx_TextChanged(sender As Object, e As EventArgs) Handles tx.TextChanged
        If bUstawiam Then Exit Sub
        Dim t As String = tx.Text.Trim
        ' Items are cleared on every change. Empty or blank text therefore leaves the list empty,
        ' and the check below hides it.
        lista.Items.Clear()
        If t.Length > 0 Then
            Dim dt As New DataTable
            ' Only the row limit is concatenated, and it is an Integer. The typed text goes
            ' through @t wrapped in %, so it matches anywhere in the name, symbol or NIP; for
            ' example, "12" finds any NIP containing 12. If sql_Select returns False, the list
            ' stays empty and hidden.
            If sql_Select(conn, True, dt, "SELECT TOP " & iWierszy.ToString & " kh_Id, kh_Symbol, adr_Nazwa, kh_NIP FROM dbo.kh__Kontrahent" &
                          " INNER JOIN dbo.adr__Ewid ON adr_Id = kh_IdAdresu" &
                          " WHERE adr_Nazwa LIKE @t OR kh_Symbol LIKE @t OR kh_NIP LIKE @t ORDER BY adr_Nazwa",
                          "Błąd wyszukiwania kontrahenta", {New SqlParameter("@t", SqlDbType.NVarChar, 255) With {.Value = "%" & t & "%"}}, 30, Nothing) Then
                For Each r As DataRow In dt.Rows
                    ' A NULL kh_NIP becomes an empty string through ToString, so ToString on Kh
                    ' leaves out the NIP part.
                    lista.Items.Add(New Kh With {.Id = CInt(r("kh_Id")), .Symbol = r("kh_Symbol").ToString, .Nazwa = r("adr_Nazwa").ToString, .NIP = r("kh_NIP").ToString})
                Next
            End If
        End If
        If lista.Items.Count = 0 Then lista.Visible = False : Exit Sub
        ' The first match is preselected so that Enter alone picks it.
        lista.SelectedIndex = 0
        PokazListe()
    End Sub

    ' Lista na formularzu pod polem, a gdy brak miejsca - nad nim.
    Private Sub PokazListe()
        Dim fm As Form = tx.FindForm
        If fm Is Nothing Then Exit Sub
        ' The list is added to the form only once; later calls reuse it.
        If lista.Parent IsNot fm Then fm.Controls.Add(lista)
        ' The list is one row per item plus 4 pixels. For example, 3 items at 13 pixels each give
        ' 3*13+4 = 43.
        lista.Height = Math.Min(lista.Items.Count, iWierszy) * lista.ItemHeight + 4
        ' Going through screen coordinates gives the text box position in form coordinates even
        ' when it sits inside nested containers.
        Dim p As Point = fm.PointToClient(tx.Parent.PointToScreen(tx.Location))
        ' The list is placed above only when it overflows below and fits above. Otherwise it goes
        ' below, even if it overflows.
        If p.Y + tx.Height + lista.Height > fm.ClientSize.Height AndAlso p.Y - lista.Height >= 0 Then
            lista.Location = New Point(p.X, p.Y - lista.Height)
        Else
            lista.Location = New Point(p.X, p.Y + tx.Height)
        End If
        lista.Visible = True
        ' Without this, sibling controls added earlier could cover the list.
        lista.BringToFront()
    End Sub

    Private Sub Wybierz()
        Dim k As Kh = TryCast(lista.SelectedItem, Kh)
        ' The list is hidden first. If nothing is selected, the label and the event stay
        ' untouched.
        lista.Visible = False
        If k Is Nothing Then Exit Sub
        bUstawiam = True
        tx.Text = k.Nazwa
        ' Puts the caret after the inserted name.
        tx.SelectionStart = tx.TextLength
        bUstawiam = False
        lb.Text = k.Symbol
        RaiseEvent PoWstepnymWybraniuKhEnter(k.Symbol, k.Id)
    End Sub

    ' Klawisze listy nie idą do przycisków formularza (Esc = Anuluj).
    Private Sub tx_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles tx.PreviewKeyDown
        ' Only while the list is visible; when it is hidden, these keys reach the form as usual.
        If lista.Visible AndAlso (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape OrElse e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) Then e.IsInputKey = True
    End Sub

    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles tx.KeyDown
        If Not lista.Visible Then Exit Sub
        Select Case e.KeyCode
            ' Index changes are clamped, so Down on the last item and Up on the first item stay in
            ' place.
            Case Keys.Down : lista.SelectedIndex = Math.Min(lista.SelectedIndex + 1, lista.Items.Count - 1)
            Case Keys.Up : lista.SelectedIndex = Math.Max(lista.SelectedIndex - 1, 0)
            Case Keys.Enter : Wybierz()
            Case Keys.Escape : lista.Visible = False
            ' Other keys are not marked handled, so typing continues normally.
            Case Else : Exit Sub
        End Select
        ' Handled keys never reach the text box, so they don't move the caret.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub tx_Leave(sender As Object, e As EventArgs) Handles tx.Leave
        If Not lista.Visible OrElse lista.Parent Is Nothing Then Exit Sub
        ' When focus moves because the user clicks the list, the cursor is inside the list's
        ' bounds. The list then stays visible so lista_Click can still pick the item.
        If Not lista.Bounds.Contains(lista.Parent.PointToClient(Cursor.Position)) Then lista.Visible = False
    End Sub

    Private Sub lista_Click(sender As Object, e As EventArgs) Handles lista.Click
        Wybierz()
        ' Clicking the list took focus, so it is returned to the text box.
        tx.Focus()
    End Sub
End Class
