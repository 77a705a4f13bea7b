Imports System.Text.RegularExpressions

Namespace JR.Utils.GUI.Forms
    ''' <summary>
    ''' Okno komunikatu ze znacznikami: &lt;cr&gt; nowy wiersz, &lt;c&gt; wyśrodkowanie wiersza, w którym stoi,
    ''' &lt;b&gt;…&lt;/b&gt; pogrubienie (bez &lt;/b&gt; do końca tekstu).
    ''' </summary>
    Public Class FlexibleMessageBox
        ''' <summary>
        ''' The form is disposed once the dialog closes, and the DialogResult it returned is passed
        ''' back.
        ''' </summary>
        Public Shared Function Show(Tekst As String, Optional Tytul As String = "", Optional Przyciski As MessageBoxButtons = MessageBoxButtons.OK, Optional Ikona As MessageBoxIcon = MessageBoxIcon.None, Optional DomyslnyPrzycisk As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Using fm As New FlexibleMessageBoxForm(Tekst, Tytul, Przyciski, Ikona, DomyslnyPrzycisk)
                Return fm.ShowDialog()
            End Using
        End Function
    End Class

    Friend Class FlexibleMessageBoxForm
        Inherits Form

        Public pnl_Tekst As New TekstZeZnacznikami
        ''' <summary>
        ''' Docked at the bottom with buttons flowing right to left, so the last button added
        ''' appears leftmost.
        ''' </summary>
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
            ' Only these four icons produce a picture. With any other value, such as None, no
            ' picture is added and the text starts at x 12.
            Select Case Ikona
                Case MessageBoxIcon.Error : ik = SystemIcons.Error
                Case MessageBoxIcon.Question : ik = SystemIcons.Question
                Case MessageBoxIcon.Warning : ik = SystemIcons.Warning
                Case MessageBoxIcon.Information : ik = SystemIcons.Information
            End Select
            Dim lewy As Integer = 12
            If ik IsNot Nothing Then
                Controls.Add(New PictureBox With {.Image = ik.ToBitmap, .Location = New Point(12, 12), .Size = New Size(32, 32)})
                ' 56 = 12 margin + 32 icon + 12 gap.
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
                ' OK-only and any other value get a single OK button.
                Case Else : wyniki = {DialogResult.OK}
            End Select
            Dim napisy As New Dictionary(Of DialogResult, String) From {{DialogResult.OK, "OK"}, {DialogResult.Cancel, "Anuluj"}, {DialogResult.Yes, "Tak"},
                {DialogResult.No, "Nie"}, {DialogResult.Retry, "Ponów"}, {DialogResult.Abort, "Przerwij"}, {DialogResult.Ignore, "Ignoruj"}}
            Dim bt(wyniki.Length - 1) As Button
            ' bt keeps the same indexes as wyniki. Adding from last to first into the
            ' right-to-left panel shows the buttons in wyniki order from left to right:
            ' YesNoCancel reads Tak, Nie, Anuluj.
            For i As Integer = wyniki.Length - 1 To 0 Step -1
                bt(i) = New Button With {.Text = napisy(wyniki(i)), .DialogResult = wyniki(i)}
                pnl_Przyciski.Controls.Add(bt(i))
            Next

            ' Rozmiar wg tekstu, najwyżej 2/3 ekranu (dalej przewijanie)
            Dim ekran As Rectangle = Screen.PrimaryScreen.WorkingArea
            ' The font must be set before Ustaw and the measuring below, so that sizes use the
            ' dialog's font.
            pnl_Tekst.Font = Font
            pnl_Tekst.Ustaw(If(Tekst, ""))
            ' The width is the natural text width plus 4, capped at 2/3 of the screen and never
            ' below 240. For example, text 900 wide on a 1920-wide screen gives min(904, 1280) =
            ' 904.
            Dim w As Integer = Math.Max(Math.Min(pnl_Tekst.Szerokosc + 4, ekran.Width * 2 \ 3), 240)
            Dim h As Integer = Math.Min(pnl_Tekst.Wysokosc(w), ekran.Height * 2 \ 3)
            ' When the wrapped height exceeds the cap, a vertical scroll bar will appear, so its
            ' width is added to keep the text area at w.
            If h < pnl_Tekst.Wysokosc(w) Then w += SystemInformation.VerticalScrollBarWidth
            pnl_Tekst.Location = New Point(lewy, 12)
            ' A height of at least 32 keeps the panel as tall as the icon.
            pnl_Tekst.Size = New Size(w, Math.Max(h, 32))
            ' 12 above the text, 12 below it, and the button panel under that.
            ClientSize = New Size(lewy + w + 12, pnl_Tekst.Height + 24 + pnl_Przyciski.Height)
            Controls.Add(pnl_Tekst)
            Controls.Add(pnl_Przyciski)

            ' The MessageBoxDefaultButton values 0, 256 and 512 become indexes 0, 1 and 2, clamped
            ' to the buttons that exist. For example, Button3 with OK only gives index 0.
            Dim d As Integer = Math.Min(CInt(DomyslnyPrzycisk) \ 256, wyniki.Length - 1)
            AcceptButton = bt(d)
            ActiveControl = bt(d)
            ' Esc is tied to the Cancel button when there is one. In a one-button box, Esc
            ' triggers that single button.
            If wyniki.Contains(DialogResult.Cancel) Then CancelButton = bt(Array.IndexOf(wyniki, DialogResult.Cancel))
            If wyniki.Length = 1 Then CancelButton = bt(0)
        End Sub
    End Class

    ''' <summary>
    ''' Tekst rysowany z pogrubieniami i wyśrodkowanymi wierszami, zawijany do szerokości, z przewijaniem.
    ''' </summary>
    Friend Class TekstZeZnacznikami
        Inherits Panel

        ''' <summary>
        ''' A run of text with one weight. X is set only in the wrapped lines and holds the run's
        ''' horizontal offset there.
        ''' </summary>
        Private Class Kawalek
            Public Tekst As String
            Public Gruby As Boolean
            Public X As Integer
        End Class
        Private Class Wiersz
            ''' <summary>
            ''' Srodek centers the whole line, and wrapped continuation lines inherit it.
            ''' </summary>
            Public Srodek As Boolean
            Public Kawalki As New List(Of Kawalek)
        End Class

        ''' <summary>Wiersze tekstu (bez znaczników), do odczytu np. w testach.</summary>
        Public ReadOnly Property TekstBezZnacznikow As String
            Get
                ' Built from the source lines, before any wrapping.
                Return String.Join(vbLf, Wiersze.Select(Function(w) String.Concat(w.Kawalki.Select(Function(k) k.Tekst))))
            End Get
        End Property

        Private ReadOnly Wiersze As New List(Of Wiersz)
        ''' <summary>
        ''' Ulozone holds the lines wrapped to the current client width and is rebuilt in OnLayout.
        ''' </summary>
        Private Ulozone As New List(Of Wiersz)
        ''' <summary>
        ''' NoPrefix keeps '&amp;' as literal text. NoPadding lets measured widths add up when runs
        ''' are placed side by side.
        ''' </summary>
        Private Const Flagi As TextFormatFlags = TextFormatFlags.NoPadding Or TextFormatFlags.NoPrefix

        Public Sub New()
            DoubleBuffered = True
            AutoScroll = True
        End Sub

        ''' <summary>
        ''' Must run before Szerokosc or Wysokosc is read, because both work from Wiersze.
        ''' </summary>
        Public Sub Ustaw(Tekst As String)
            ' Every kind of line break becomes LF, and <cr> in any letter case does too.
            Dim s As String = Regex.Replace(Tekst.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf), "<cr>", vbLf, RegexOptions.IgnoreCase)
            Dim gruby As Boolean = False
            Dim w As New Wiersz
            Wiersze.Clear()
            Wiersze.Add(w)
            ' A lone "<" is its own token, so an unknown tag such as "<i>" stays as literal text
            ' split into "<" and "i>".
            For Each m As Match In Regex.Matches(s, "<b>|</b>|<c>|\n|[^<\n]+|<", RegexOptions.IgnoreCase)
                Select Case m.Value.ToLower
                    ' Bold state is not reset at line ends; it lasts until </b>.
                    Case "<b>" : gruby = True
                    Case "</b>" : gruby = False
                    ' A <c> anywhere in a line centers the whole line.
                    Case "<c>" : w.Srodek = True
                    Case vbLf : w = New Wiersz : Wiersze.Add(w)
                    Case Else : w.Kawalki.Add(New Kawalek With {.Tekst = m.Value, .Gruby = gruby})
                End Select
            Next
            ' puste wiersze na końcu pomijane
            Do While Wiersze.Count > 1 AndAlso Wiersze.Last.Kawalki.Count = 0
                Wiersze.RemoveAt(Wiersze.Count - 1)
            Loop
        End Sub

        Private fGruby As Font
        ''' <summary>
        ''' The bold font is created once and cached. OnFontChanged clears the cache so it follows a
        ''' new Font.
        ''' </summary>
        Private Function Czcionka(Gruby As Boolean) As Font
            If Not Gruby Then Return Font
            If fGruby Is Nothing Then fGruby = New Font(Font, FontStyle.Bold)
            Return fGruby
        End Function
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            fGruby = Nothing
            MyBase.OnFontChanged(e)
        End Sub

        Private Function Mierz(t As String, Gruby As Boolean) As Integer
            If t = "" Then Return 0
            ' spacje na końcu mierzone osobno (TextRenderer je pomija)
            Dim sp As Integer = TextRenderer.MeasureText("a a", Czcionka(Gruby), Size.Empty, Flagi).Width - TextRenderer.MeasureText("aa", Czcionka(Gruby), Size.Empty, Flagi).Width
            Dim tt As String = t.TrimEnd(" "c)
            Return If(tt = "", 0, TextRenderer.MeasureText(tt, Czcionka(Gruby), Size.Empty, Flagi).Width) + (t.Length - tt.Length) * sp
        End Function

        ''' <summary>Szerokość najdłuższego wiersza bez zawijania.</summary>
        Public ReadOnly Property Szerokosc As Integer
            Get
                ' This is 0 when there are no lines.
                Return Wiersze.Select(Function(w) w.Kawalki.Sum(Function(k) Mierz(k.Tekst, k.Gruby))).DefaultIfEmpty(0).Max
            End Get
        End Property

        Public Function Wysokosc(Szer As Integer) As Integer
            ' The line height Font.Height + 2 matches the step that OnPaint uses.
            Return Uloz(Szer).Count * (Font.Height + 2)
        End Function

        ' Zawijanie po słowach do szerokości Szer
        Private Function Uloz(Szer As Integer) As List(Of Wiersz)
            Dim wynik As New List(Of Wiersz)
            For Each w As Wiersz In Wiersze
                Dim r As New Wiersz With {.Srodek = w.Srodek}
                Dim x As Integer = 0
                wynik.Add(r)
                For Each k As Kawalek In w.Kawalki
                    For Each m As Match In Regex.Matches(k.Tekst, "\S+\s*|\s+")
                        Dim sz As Integer = Mierz(m.Value, k.Gruby)
                        ' Only the trimmed word must fit, so trailing spaces never force a wrap. A
                        ' line that is still empty never wraps.
                        If x > 0 AndAlso x + Mierz(m.Value.TrimEnd, k.Gruby) > Szer Then
                            r = New Wiersz With {.Srodek = w.Srodek}
                            wynik.Add(r)
                            x = 0
                        End If
                        r.Kawalki.Add(New Kawalek With {.Tekst = m.Value, .Gruby = k.Gruby, .X = x})
                        x += sz
                    Next
                Next
            Next
            Return wynik
        End Function

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            ' ClientSize narrows when the vertical scroll bar shows, so the wrapping follows the
            ' width that is really visible.
            Ulozone = Uloz(ClientSize.Width)
            ' A width of 0 means no horizontal scrolling, only vertical.
            AutoScrollMinSize = New Size(0, Ulozone.Count * (Font.Height + 2))
            MyBase.OnLayout(levent)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' AutoScrollPosition.Y is negative when the panel is scrolled, so drawing starts above
            ' the visible area.
            Dim y As Integer = AutoScrollPosition.Y
            For Each r As Wiersz In Ulozone
                ' The centering width leaves out trailing spaces, and the offset is never
                ' negative.
                Dim szer As Integer = r.Kawalki.Select(Function(k) k.X + Mierz(k.Tekst.TrimEnd, k.Gruby)).DefaultIfEmpty(0).Max
                Dim dx As Integer = If(r.Srodek, Math.Max((ClientSize.Width - szer) \ 2, 0), 0)
                For Each k As Kawalek In r.Kawalki
                    TextRenderer.DrawText(e.Graphics, k.Tekst, Czcionka(k.Gruby), New Point(k.X + dx, y), ForeColor, Flagi)
                Next
                y += Font.Height + 2
            Next
        End Sub
    End Class
End Namespace
