''' <summary>
''' Wybór okresu dat z menu na LinkLabel. DataOd od 00:00:00, DataDo do 23:59:59; tydzień od poniedziałku.
''' </summary>
Public Class GT_WyborDaty
    Public Enum RodzajOkresuEnum
        Dzisiaj = 0
        Wczoraj = 1
        Ostatnie7Dni = 2
        BiezacyTydzien = 3
        PoprzedniTydzien = 4
        BiezacyMiesiac = 5
        PoprzedniMiesiac = 6
        BiezacyRok = 7
        PoprzedniRok = 11
        ZakresDat = 12
    End Enum

    Private Shared ReadOnly Nazwy As New Dictionary(Of RodzajOkresuEnum, String) From {
        {RodzajOkresuEnum.Dzisiaj, "Dzisiaj"}, {RodzajOkresuEnum.Wczoraj, "Wczoraj"},
        {RodzajOkresuEnum.Ostatnie7Dni, "Ostatnie 7 dni"}, {RodzajOkresuEnum.BiezacyTydzien, "Bieżący tydzień"},
        {RodzajOkresuEnum.PoprzedniTydzien, "Poprzedni tydzień"}, {RodzajOkresuEnum.BiezacyMiesiac, "Bieżący miesiąc"},
        {RodzajOkresuEnum.PoprzedniMiesiac, "Poprzedni miesiąc"}, {RodzajOkresuEnum.BiezacyRok, "Bieżący rok"},
        {RodzajOkresuEnum.PoprzedniRok, "Poprzedni rok"}, {RodzajOkresuEnum.ZakresDat, "Zakres dat..."}}

    Private lk As LinkLabel
    Private _Rodzaj As RodzajOkresuEnum = RodzajOkresuEnum.BiezacyRok
    ''' <summary>
    ''' Custom range bounds, stored without a time part and used only while _Rodzaj is ZakresDat;
    ''' WybierzZakres sets both together so that ZakresOd is never later than ZakresDo.
    ''' </summary>
    Private ZakresOd As Date = Today
    Private ZakresDo As Date = Today
    ''' <summary>
    ''' Callbacks registered by callers; Wybierz runs them in registration order after a selection
    ''' that actually changes the kind or the bounds.
    ''' </summary>
    Private ReadOnly Procedury As New List(Of Action)

    Public ReadOnly Property DataOd As Date
        Get
            ' Recomputed on every read from Today, so a kept selection moves forward by itself
            ' after midnight.
            Return Okres(_Rodzaj)(0)
        End Get
    End Property
    Public ReadOnly Property DataDo As Date
        Get
            ' The period's last day at midnight plus one day minus one second gives 23:59:59 of
            ' that day, e.g. 31.12 00:00:00 becomes 31.12 23:59:59.
            Return Okres(_Rodzaj)(1).AddDays(1).AddSeconds(-1)
        End Get
    End Property
    Public ReadOnly Property WybranyRodzajOkresu As RodzajOkresuEnum
        Get
            Return _Rodzaj
        End Get
    End Property

    ''' <summary>Rodzaj spoza 0–7, 11–12 daje bieżący rok (7).</summary>
    Public Sub Init(Link As LinkLabel, Rodzaj As Integer)
        ' Unhooks the previous label first, so calling Init again does not leave a second handler
        ' that would open the menu twice.
        If lk IsNot Nothing Then RemoveHandler lk.LinkClicked, AddressOf lk_LinkClicked
        lk = Link
        ' Values missing from the enum (8, 9, 10, negatives) fall back to BiezacyRok, e.g.
        ' Init(link, 9) shows the current year.
        _Rodzaj = If([Enum].IsDefined(GetType(RodzajOkresuEnum), Rodzaj), CType(Rodzaj, RodzajOkresuEnum), RodzajOkresuEnum.BiezacyRok)
        AddHandler lk.LinkClicked, AddressOf lk_LinkClicked
        PokazOkres()
    End Sub

    Public Sub DodajUruchomienieProceduryPoZmianieDaty(Procedura As Action)
        ' Nothing is ignored; the same Action added twice runs twice.
        If Procedura IsNot Nothing Then Procedury.Add(Procedura)
    End Sub

    ' Pierwszy i ostatni dzień okresu (bez godzin).
    Private Function Okres(r As RodzajOkresuEnum) As Date()
        Dim d As Date = Today
        ' DayOfWeek counts Sunday as 0, so (DayOfWeek + 6) Mod 7 is the number of days since
        ' Monday: Wednesday (3) gives 9 Mod 7 = 2, Sunday gives 6.
        Dim pon As Date = d.AddDays(-((d.DayOfWeek + 6) Mod 7))
        Dim m As New Date(d.Year, d.Month, 1)
        Select Case r
            Case RodzajOkresuEnum.Dzisiaj : Return {d, d}
            Case RodzajOkresuEnum.Wczoraj : Return {d.AddDays(-1), d.AddDays(-1)}
            ' Seven days that include today: d-6 through d.
            Case RodzajOkresuEnum.Ostatnie7Dni : Return {d.AddDays(-6), d}
            Case RodzajOkresuEnum.BiezacyTydzien : Return {pon, pon.AddDays(6)}
            Case RodzajOkresuEnum.PoprzedniTydzien : Return {pon.AddDays(-7), pon.AddDays(-1)}
            ' Day before the first of next month; in February 2024 that is 1.03 minus one day,
            ' 29.02.
            Case RodzajOkresuEnum.BiezacyMiesiac : Return {m, m.AddMonths(1).AddDays(-1)}
            ' Previous month runs from the first of the previous month to the day before the first
            ' of this month.
            Case RodzajOkresuEnum.PoprzedniMiesiac : Return {m.AddMonths(-1), m.AddDays(-1)}
            Case RodzajOkresuEnum.PoprzedniRok : Return {New Date(d.Year - 1, 1, 1), New Date(d.Year - 1, 12, 31)}
            Case RodzajOkresuEnum.ZakresDat : Return {ZakresOd, ZakresDo}
            ' Covers BiezacyRok and any other value, matching the fallback in Init.
            Case Else : Return {New Date(d.Year, 1, 1), New Date(d.Year, 12, 31)}
        End Select
    End Function

    Private Sub PokazOkres()
        lk.Text = If(_Rodzaj = RodzajOkresuEnum.ZakresDat, ZakresOd.ToString("dd.MM.yyyy") & " - " & ZakresDo.ToString("dd.MM.yyyy"), Nazwy(_Rodzaj))
    End Sub

    Private Sub lk_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim mnu As New ContextMenuStrip
        For Each r As RodzajOkresuEnum In Nazwy.Keys
            ' VB gives each For Each iteration its own r, so every lambda selects its own period.
            Dim it As New ToolStripMenuItem(Nazwy(r), Nothing, Sub() Wybierz(r))
            it.Checked = (r = _Rodzaj)
            ' A separator is placed before the custom-range item only.
            If r = RodzajOkresuEnum.ZakresDat Then mnu.Items.Add(New ToolStripSeparator)
            mnu.Items.Add(it)
        Next
        ' Opens the menu directly below the link's left edge.
        mnu.Show(lk, New Point(0, lk.Height))
    End Sub

    Private Sub Wybierz(r As RodzajOkresuEnum)
        ' Snapshot of the old state, taken before WybierzZakres can change ZakresOd and ZakresDo,
        ' so that the comparison below sees the real difference.
        Dim stare As Date() = {DataOd, DataDo}
        Dim stary As RodzajOkresuEnum = _Rodzaj
        ' Cancelling the dialog leaves the kind and the range unchanged, and no callbacks run.
        If r = RodzajOkresuEnum.ZakresDat AndAlso Not WybierzZakres() Then Exit Sub
        _Rodzaj = r
        PokazOkres()
        ' Re-choosing the same period with the same bounds, e.g. Dzisiaj while Dzisiaj is already
        ' selected, fires no callbacks.
        If stary <> _Rodzaj OrElse stare(0) <> DataOd OrElse stare(1) <> DataDo Then
            ' Iterates over a copy, so a callback may register further procedures without breaking
            ' the loop.
            For Each p As Action In Procedury.ToArray
                p()
            Next
        End If
    End Sub

    ' Okienko z datami od–do; zaczyna od okresu wybranego teraz.
    Private Function WybierzZakres() As Boolean
        Using fm As New Form With {.Text = "Zakres dat", .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False,
            .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(250, 110)}
            ' Both pickers start from the currently selected period, including its dates when a
            ' preset is active.
            Dim dOd As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Value = DataOd.Date, .Location = New Point(40, 12), .Width = 200}
            Dim dDo As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Value = DataDo.Date, .Location = New Point(40, 42), .Width = 200}
            Dim btOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(84, 76)}
            Dim btAn As New Button With {.Text = "Anuluj", .DialogResult = DialogResult.Cancel, .Location = New Point(165, 76)}
            fm.Controls.AddRange({New Label With {.Text = "Od:", .Location = New Point(8, 15), .AutoSize = True}, dOd,
                                  New Label With {.Text = "Do:", .Location = New Point(8, 45), .AutoSize = True}, dDo, btOk, btAn})
            fm.AcceptButton = btOk
            fm.CancelButton = btAn
            ' The dialog is modal and owned by the form that contains the link.
            If fm.ShowDialog(lk.FindForm) <> DialogResult.OK Then Return False
            ' Reversed input is swapped: from 10.05 to 03.05 is stored as 03.05 to 10.05.
            ZakresOd = If(dOd.Value.Date <= dDo.Value.Date, dOd.Value.Date, dDo.Value.Date)
            ZakresDo = If(dOd.Value.Date <= dDo.Value.Date, dDo.Value.Date, dOd.Value.Date)
            Return True
        End Using
    End Function
End Class
