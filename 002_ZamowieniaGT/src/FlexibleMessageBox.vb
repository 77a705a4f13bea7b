Namespace JR.Utils.GUI.Forms
    ''' <summary>
    ''' Okno komunikatu ze znacznikami: &lt;cr&gt; nowy wiersz, &lt;c&gt; wyśrodkowanie wiersza, w którym stoi,
    ''' &lt;b&gt;…&lt;/b&gt; pogrubienie (bez &lt;/b&gt; do końca tekstu).
    ''' </summary>
    Public Class FlexibleMessageBox
        Public Shared Function Show(Tekst As String, Optional Tytul As String = "", Optional Przyciski As MessageBoxButtons = MessageBoxButtons.OK, Optional Ikona As MessageBoxIcon = MessageBoxIcon.None, Optional DomyslnyPrzycisk As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Using fm As New FlexibleMessageBoxForm(Tekst, Tytul, Przyciski, Ikona, DomyslnyPrzycisk)
                Return fm.ShowDialog()
            End Using
        End Function
    End Class

    Friend Class FlexibleMessageBoxForm
        Inherits Form

        Public tx_Tekst As New RichTextBox With {.ReadOnly = True, .BorderStyle = BorderStyle.None, .BackColor = SystemColors.Control, .TabStop = False, .ScrollBars = RichTextBoxScrollBars.Vertical}
        Public pnl_Przyciski As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 40, .Padding = New Padding(6)}

        Public Sub New(Tekst As String, Tytul As String, Przyciski As MessageBoxButtons, Ikona As MessageBoxIcon, DomyslnyPrzycisk As MessageBoxDefaultButton)
            Text = Tytul
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            TopMost = True

            Dim ik As Icon = Nothing
            Select Case Ikona
                Case MessageBoxIcon.Error : ik = SystemIcons.Error
                Case MessageBoxIcon.Question : ik = SystemIcons.Question
                Case MessageBoxIcon.Warning : ik = SystemIcons.Warning
                Case MessageBoxIcon.Information : ik = SystemIcons.Information
            End Select
            Dim lewy As Integer = 12
            If ik IsNot Nothing Then
                Controls.Add(New PictureBox With {.Image = ik.ToBitmap, .Location = New Point(12, 12), .Size = New Size(32, 32)})
                lewy = 56
            End If

            ' Przyciski od prawej (RightToLeft), więc dodawane w odwrotnej kolejności
            Dim wyniki As DialogResult()
            Select Case Przyciski
                Case MessageBoxButtons.OKCancel : wyniki = {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : wyniki = {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.YesNoCancel : wyniki = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MessageBoxButtons.RetryCancel : wyniki = {DialogResult.Retry, DialogResult.Cancel}
                Case MessageBoxButtons.AbortRetryIgnore : wyniki = {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case Else : wyniki = {DialogResult.OK}
            End Select
            Dim napisy As New Dictionary(Of DialogResult, String) From {{DialogResult.OK, "OK"}, {DialogResult.Cancel, "Anuluj"}, {DialogResult.Yes, "Tak"},
                {DialogResult.No, "Nie"}, {DialogResult.Retry, "Ponów"}, {DialogResult.Abort, "Przerwij"}, {DialogResult.Ignore, "Ignoruj"}}
            Dim bt(wyniki.Length - 1) As Button
            For i As Integer = wyniki.Length - 1 To 0 Step -1
                bt(i) = New Button With {.Text = napisy(wyniki(i)), .DialogResult = wyniki(i)}
                pnl_Przyciski.Controls.Add(bt(i))
            Next

            Formatuj(Tekst)
            ' Rozmiar wg tekstu, najwyżej 2/3 ekranu (dalej przewijanie)
            Dim ekran As Rectangle = Screen.PrimaryScreen.WorkingArea
            Dim fb As New Font(tx_Tekst.Font, FontStyle.Bold)
            Dim rozm As Size = TextRenderer.MeasureText(tx_Tekst.Text, fb, New Size(ekran.Width * 2 \ 3, 0), TextFormatFlags.WordBreak)
            fb.Dispose()
            Dim w As Integer = Math.Max(Math.Min(rozm.Width + 30, ekran.Width * 2 \ 3), 260)
            Dim h As Integer = Math.Min(rozm.Height + tx_Tekst.Font.Height * 2, ekran.Height * 2 \ 3)
            tx_Tekst.Location = New Point(lewy, 12)
            tx_Tekst.Size = New Size(w, Math.Max(h, 40))
            ClientSize = New Size(lewy + w + 12, tx_Tekst.Height + 24 + pnl_Przyciski.Height)
            tx_Tekst.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            Controls.Add(tx_Tekst)
            Controls.Add(pnl_Przyciski)
            Dim d As Integer = Math.Min(CInt(DomyslnyPrzycisk) \ 256, wyniki.Length - 1)
            AcceptButton = bt(d)
            ActiveControl = bt(d)
            If wyniki.Contains(DialogResult.Cancel) Then CancelButton = bt(Array.IndexOf(wyniki, DialogResult.Cancel))
            If wyniki.Length = 1 Then CancelButton = bt(0)
        End Sub

        ' Tekst bez znaczników, potem pogrubienia i wyśrodkowane wiersze
        Private Sub Formatuj(Tekst As String)
            Dim s As String = If(Tekst, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            s = System.Text.RegularExpressions.Regex.Replace(s, "<cr>", vbLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim czysty As New System.Text.StringBuilder
            Dim pogrubione As New List(Of Integer())
            Dim srodek As New List(Of Integer)
            Dim bOd As Integer = -1
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(s, "<b>|</b>|<c>|[^<]+|<", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Select Case m.Value.ToLower
                    Case "<b>" : If bOd < 0 Then bOd = czysty.Length
                    Case "</b>" : If bOd >= 0 Then pogrubione.Add({bOd, czysty.Length}) : bOd = -1
                    Case "<c>" : srodek.Add(czysty.Length)
                    Case Else : czysty.Append(m.Value)
                End Select
            Next
            If bOd >= 0 Then pogrubione.Add({bOd, czysty.Length})
            tx_Tekst.Text = czysty.ToString.TrimEnd(ChrW(10))
            Dim fb As New Font(tx_Tekst.Font, FontStyle.Bold)
            For Each p As Integer() In pogrubione
                tx_Tekst.Select(p(0), Math.Max(Math.Min(p(1), tx_Tekst.TextLength) - p(0), 0))
                tx_Tekst.SelectionFont = fb
            Next
            For Each p As Integer In srodek
                If p > tx_Tekst.TextLength Then Continue For
                Dim a As Integer = tx_Tekst.Text.LastIndexOf(ChrW(10), Math.Max(p - 1, 0)) + 1
                If p = 0 Then a = 0
                Dim k As Integer = tx_Tekst.Text.IndexOf(ChrW(10), p)
                If k < 0 Then k = tx_Tekst.TextLength
                tx_Tekst.Select(a, k - a)
                tx_Tekst.SelectionAlignment = HorizontalAlignment.Center
            Next
            tx_Tekst.Select(0, 0)
        End Sub
    End Class
End Namespace
