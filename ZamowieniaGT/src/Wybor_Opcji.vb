''' <summary>
''' Wybór wielu opcji z listy otwieranej z LinkLabel. "Dowolny" wyklucza pozostałe opcje
''' i zaznacza się sam, gdy nic innego nie jest zaznaczone.
''' </summary>
Public Class Wybor_Opcji
    Private lk As LinkLabel
    Private lkTekst As String = ""
    Private tt As ToolTip
    Private sTytul As String = ""
    Private bDowolne As Boolean
    Private sDowolne As String = ""
    ''' <summary>
    ''' Ids and Nazwy are parallel lists with one entry per option at the same index. Zaznaczone
    ''' holds the selected ids in the order they were chosen.
    ''' </summary>
    Private ReadOnly Ids As New List(Of Integer)
    Private ReadOnly Nazwy As New List(Of String)
    Private ReadOnly Zaznaczone As New List(Of Integer)
    Private ReadOnly Procedury As New List(Of Action)
    Private dd As ToolStripDropDown
    Private lista As CheckedListBox
    ''' <summary>
    ''' While True, lista_ItemCheck ignores the check events raised when the code itself sets the
    ''' checks.
    ''' </summary>
    Private bUstawiam As Boolean

    Public ReadOnly Property Zainicjowany As Boolean
        Get
            Return lk IsNot Nothing
        End Get
    End Property
    ''' <summary>Id zaznaczonych opcji w kolejności listy (puste, gdy zaznaczone "dowolny").</summary>
    Public ReadOnly Property ZaznaczoneID As Integer()
        Get
            ' The result follows list order, not selection order: with Ids {5,3,8} and Zaznaczone
            ' {8,5} it gives {5,8}.
            Return Ids.Where(Function(i) Zaznaczone.Contains(i)).ToArray
        End Get
    End Property
    ''' <summary>Zaznaczone id rozdzielone przecinkami, do "IN (...)".</summary>
    Public ReadOnly Property ZaznaczoneIdSQLStr As String
        Get
            ' Gives "" when nothing is selected.
            Return String.Join(",", ZaznaczoneID)
        End Get
    End Property
    Public ReadOnly Property IsDowolneChecked As Boolean
        Get
            ' True only when the "dowolny" entry is offered and no option is selected.
            Return bDowolne AndAlso Zaznaczone.Count = 0
        End Get
    End Property

    Public Function Init(Link As LinkLabel, Tytul As String, Dt As DataTable, KolumnaId As String, KolumnaNazwa As String, PokazDowolne As Boolean, DowolneTekst As String, Opcja As Boolean, Podpowiedz As ToolTip, Opcja2 As Boolean) As Boolean
        If Link Is Nothing OrElse Dt Is Nothing Then Return False
        ' Re-initialising first drops the old lists, handler and dropdown, so options and handlers
        ' are not doubled.
        If Zainicjowany Then Zakoncz()
        Try
            For Each r As DataRow In Dt.Rows
                ' Rows with a NULL id are skipped. The name is taken with ToString, so a NULL name
                ' shows as an empty string.
                If Not IsDBNull(r(KolumnaId)) Then
                    Ids.Add(CInt(r(KolumnaId)))
                    Nazwy.Add(r(KolumnaNazwa).ToString)
                End If
            Next
        Catch ex As Exception
            blad("Błąd odczytu opcji do wyboru", ex)
            ' A partial load is discarded. lk is still Nothing here, so Zainicjowany stays False.
            Ids.Clear() : Nazwy.Clear()
            Return False
        End Try
        lk = Link
        lkTekst = Link.Text
        sTytul = Tytul
        bDowolne = PokazDowolne
        sDowolne = DowolneTekst
        tt = Podpowiedz
        ' Removed again in Zakoncz.
        AddHandler lk.LinkClicked, AddressOf lk_LinkClicked
        PokazWybor()
        Return True
    End Function

    Public Function ZaznaczID(Id As Integer, Zaznacz As Boolean) As Boolean
        ' An id that is not in the list changes nothing and returns False.
        If Not Ids.Contains(Id) Then Return False
        ' Removing first prevents duplicates; re-selecting an id moves it to the end of
        ' Zaznaczone.
        Zaznaczone.Remove(Id)
        If Zaznacz Then Zaznaczone.Add(Id)
        PokazWybor()
        Return True
    End Function

    Public Sub Zakoncz()
        If dd IsNot Nothing Then dd.Close() : dd.Dispose() : dd = Nothing
        If lk IsNot Nothing Then
            RemoveHandler lk.LinkClicked, AddressOf lk_LinkClicked
            ' Puts back the text the link had before Init.
            lk.Text = lkTekst
            If tt IsNot Nothing Then tt.SetToolTip(lk, "")
        End If
        lk = Nothing
        tt = Nothing
        Ids.Clear() : Nazwy.Clear() : Zaznaczone.Clear() : Procedury.Clear()
    End Sub

    Public Sub DodajUruchomienieProceduryPoKliknieciu(Procedura As Action)
        ' These actions run after each user change in the list, in the order they were added.
        If Procedura IsNot Nothing Then Procedury.Add(Procedura)
    End Sub

    Private Sub PokazWybor()
        Dim s As String
        If Zaznaczone.Count = 0 Then
            ' With nothing selected, the label shows the "dowolny" text, or "(brak)" when that
            ' entry is not offered.
            s = If(bDowolne, sDowolne, "(brak)")
        Else
            ' Each name is found by the position of its id in Ids.
            s = String.Join(", ", ZaznaczoneID.Select(Function(i) Nazwy(Ids.IndexOf(i))))
        End If
        lk.Text = s
        If tt IsNot Nothing Then tt.SetToolTip(lk, s)
    End Sub

    ' Lista z pozycją "dowolny" na początku (gdy pokazywana), zamykana kliknięciem poza nią.
    Private Sub lk_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        ' The list is rebuilt on every click, so it always reflects the current selection.
        If dd IsNot Nothing Then dd.Close() : dd.Dispose()
        lista = New CheckedListBox With {.CheckOnClick = True, .IntegralHeight = False, .BorderStyle = BorderStyle.None}
        bUstawiam = True
        ' When shown, "dowolny" sits at index 0 and shifts every option down by one;
        ' lista_ItemCheck undoes this shift with p.
        If bDowolne Then lista.Items.Add(sDowolne, IsDowolneChecked)
        For i As Integer = 0 To Ids.Count - 1
            lista.Items.Add(Nazwy(i), Zaznaczone.Contains(Ids(i)))
        Next
        bUstawiam = False
        AddHandler lista.ItemCheck, AddressOf lista_ItemCheck
        Dim host As New ToolStripControlHost(lista) With {.AutoSize = False, .Font = lk.Font}
        ' Height fits at most 15 items plus 6 pixels, so 4 items give 4 × ItemHeight + 6. Width is
        ' the link width but at least 220.
        lista.Size = New Size(Math.Max(lk.Width, 220), Math.Min(lista.Items.Count, 15) * lista.ItemHeight + 6)
        host.Size = lista.Size
        dd = New ToolStripDropDown
        dd.Items.Add(New ToolStripLabel(sTytul) With {.Font = New Font(lk.Font, FontStyle.Bold)})
        dd.Items.Add(host)
        dd.Show(lk, New Point(0, lk.Height))
        lista.Focus()
    End Sub

    Private Sub lista_ItemCheck(sender As Object, e As ItemCheckEventArgs)
        If bUstawiam Then Exit Sub
        ' The index offset: 1 when "dowolny" occupies the first row, otherwise 0.
        Dim p As Integer = If(bDowolne, 1, 0)
        ' ItemCheck fires before the check changes, so NewValue is the state about to be applied,
        ' and changing it changes the outcome.
        Dim zaznacz As Boolean = e.NewValue = CheckState.Checked
        If e.Index < p Then
            ' "dowolny" odznacza resztę; nie da się go odznaczyć samego
            If Not zaznacz Then e.NewValue = CheckState.Checked : Exit Sub
            ' Checking "dowolny" clears the selection, which makes IsDowolneChecked True.
            Zaznaczone.Clear()
        Else
            ZaznaczID(Ids(e.Index - p), zaznacz)
            ' bez "dowolny" ostatnia opcja zostaje zaznaczona
            If Not bDowolne AndAlso Zaznaczone.Count = 0 Then Zaznaczone.Add(Ids(e.Index - p)) : e.NewValue = CheckState.Checked : Exit Sub
        End If
        bUstawiam = True
        For i As Integer = 0 To lista.Items.Count - 1
            ' The clicked item is skipped because its state is applied after this handler.
            ' Checking an option unchecks "dowolny", and unchecking the last one re-checks it.
            If i <> e.Index Then lista.SetItemChecked(i, If(i < p, IsDowolneChecked, Zaznaczone.Contains(Ids(i - p))))
        Next
        bUstawiam = False
        PokazWybor()
        ' Iterates over a copy, so an action may call DodajUruchomienieProceduryPoKliknieciu
        ' without breaking the loop.
        For Each pr As Action In Procedury.ToArray
            pr()
        Next
    End Sub
End Class
