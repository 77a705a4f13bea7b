Imports System.Reflection

''' <summary>
''' Odpowiada na okna programu tak jak użytkownik: gdy otworzy się okno spełniające warunek, wykonuje
''' zarejestrowaną akcję (wypełnia pola, klika przycisk). Komunikat, na który nikt nie czekał, jest
''' zapisywany i zamykany po kilku sekundach, żeby test nie zawisł.
''' </summary>
Public Module Okna

    ''' <summary>
    ''' Pairs of a condition and a response, tried in registration order. Each pair is removed on
    ''' its first match, so a response fires once, for the first visible form it fits.
    ''' </summary>
    Private ReadOnly Odpowiedzi As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    ''' <summary>
    ''' Records when the timer first saw each visible form. This time drives the 3-second limit for
    ''' unanswered message boxes.
    ''' </summary>
    Private ReadOnly Widziane As New Dictionary(Of Form, Date)
    ''' <summary>Teksty komunikatów, które się pokazały (z odpowiedzią lub bez).</summary>
    Public ReadOnly Komunikaty As New List(Of String)
    ''' <summary>
    ''' Collects the texts of message boxes closed for lack of a response, and the errors thrown by
    ''' responses.
    ''' </summary>
    Public ReadOnly Nieoczekiwane As New List(Of String)
    ''' <summary>
    ''' A WinForms timer ticks on the UI thread only while messages are pumped, for example inside a
    ''' modal dialog or Czekaj's DoEvents loop.
    ''' </summary>
    Private WithEvents Zegar As New Timer With {.Interval = 100, .Enabled = True}

    Public Sub Gdy(warunek As Func(Of Form, Boolean), akcja As Action(Of Form))
        Odpowiedzi.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(warunek, akcja))
    End Sub

    Public Sub Gdy(Of T As Form)(akcja As Action(Of T))
        Gdy(Function(f) TypeOf f Is T, Sub(f) akcja(CType(f, T)))
    End Sub

    ''' <summary>Odpowiada na komunikat (MsgBox albo FlexibleMessageBox) zawierający tekst, klikając przycisk.</summary>
    Public Sub Komunikat(zawiera As String, przycisk As String)
        ' Matches message forms only. The response then clicks the button whose caption equals
        ' przycisk.
        Gdy(Function(f) JestKomunikatem(f) AndAlso TekstOkna(f).Contains(zawiera), Sub(f) Kliknij(f, przycisk))
    End Sub

    Public Function JestKomunikatem(f As Form) As Boolean
        ' Compares type names, so the message form classes need not be referenced.
        Return f.GetType.Name = "MessageBoxForm" OrElse f.GetType.Name = "FlexibleMessageBoxForm"
    End Function

    Public Function TekstOkna(f As Control) As String
        ' Tries three sources in turn: the public field pnl_Tekst (read through
        ' TekstBezZnacznikow), then the private field msgbox_text, and otherwise the Text of every
        ' nested control.
        Dim p As FieldInfo = f.GetType.GetField("pnl_Tekst")
        If p IsNot Nothing Then Return CStr(CallByName(p.GetValue(f), "TekstBezZnacznikow", CallType.Get))
        Dim m As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If m IsNot Nothing Then Return CStr(m.GetValue(f))
        Return String.Join(" ", Kontrolki(f).Select(Function(c) c.Text))
    End Function

    Public Function Kontrolki(c As Control) As IEnumerable(Of Control)
        ' Depth-first and pre-order: each child comes before its own descendants.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Kontrolki(x)))
    End Function

    Public Sub Kliknij(f As Control, tekst As String)
        ' Ampersands are stripped, so "&Tak" matches "Tak". First throws when nothing matches;
        ' inside a response, Zegar_Tick catches that and closes the window.
        Dim b = Kontrolki(f).OfType(Of Button).First(Function(x) x.Text.Replace("&", "") = tekst)
        b.PerformClick()
    End Sub

    ''' <summary>Pompuje komunikaty, aż warunek będzie spełniony (albo minie czas).</summary>
    Public Function Czekaj(warunek As Func(Of Boolean), Optional sekundy As Double = 20) As Boolean
        Dim koniec = Date.Now.AddSeconds(sekundy)
        Do Until warunek()
            If Date.Now > koniec Then Return False
            ' DoEvents lets Zegar tick, so registered responses can run while waiting.
            Application.DoEvents() : Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Private Sub Zegar_Tick(sender As Object, e As EventArgs) Handles Zegar.Tick
        ' A snapshot, because closing forms changes OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible Then Continue For
            If Not Widziane.ContainsKey(f) Then
                Widziane(f) = Date.Now
                If JestKomunikatem(f) Then Komunikaty.Add(TekstOkna(f)) : Console.WriteLine("  [komunikat] " & TekstOkna(f).Replace(vbLf, " "))
            End If
            ' When nothing matches, FirstOrDefault returns a pair whose Key is Nothing.
            Dim o = Odpowiedzi.FirstOrDefault(Function(x) x.Key(f))
            If o.Key IsNot Nothing Then
                ' Removed before the response runs, so the next tick cannot fire it a second time
                ' while the form is still open.
                Odpowiedzi.Remove(o)
                ' Błąd w odpowiedzi zamyka okno, żeby test nie czekał bez końca.
                f.BeginInvoke(New Action(Sub()
                                             Try
                                                 o.Value.Invoke(f)
                                             Catch ex As Exception
                                                 Nieoczekiwane.Add("Błąd odpowiedzi: " & ex.Message) : f.Close()
                                             End Try
                                         End Sub))
            ElseIf JestKomunikatem(f) AndAlso Date.Now - Widziane(f) > TimeSpan.FromSeconds(3) Then
                Nieoczekiwane.Add(TekstOkna(f))
                f.Close()
            End If
        Next
        ' Drops disposed forms so the dictionary does not keep them alive.
        For Each f In Widziane.Keys.Where(Function(x) x.IsDisposed).ToList() : Widziane.Remove(f) : Next
    End Sub

End Module
