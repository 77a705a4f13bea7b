''' <summary>
''' Lista opcji na LinkLabel: kliknięcie otwiera menu, link pokazuje wybraną opcję.
''' Id -1 = "dowolny", 0 = "brak" (gdy Init o nie prosi), -2 = nic nie wybrano.
''' </summary>
Public Class ComboMenuBox
    ''' <summary>
    ''' One menu entry. ZInit marks the "dowolny"/"brak" entries created by Init, and Czysc keeps
    ''' only those entries.
    ''' </summary>
    Private Class Opcja
        Public Id As Integer
        Public Tekst As String
        Public Obrazek As Image
        Public ZInit As Boolean
    End Class

    ''' <summary>
    ''' A Nothing value here means the box is not initialized: each Dodaj overload returns False and
    ''' Wybierz does nothing. lkTekst keeps the link's original text so that Czysc and Zakoncz can
    ''' put it back.
    ''' </summary>
    Private lk As LinkLabel
    Private lkTekst As String = ""
    Private ReadOnly Opcje As New List(Of Opcja)
    Private ReadOnly Procedury As New List(Of Action)
    Private mnu As ContextMenuStrip
    ''' <summary>
    ''' -2 means that nothing is selected. Czysc and Zakoncz reset this field to -2.
    ''' </summary>
    Private _WybraneId As Integer = -2
    Private _WybranaNazwa As String = ""

    Public ReadOnly Property Zainicjowany As Boolean
        Get
            Return lk IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property WybraneId As Integer
        Get
            Return _WybraneId
        End Get
    End Property
    Public ReadOnly Property WybranaNazwa As String
        Get
            Return _WybranaNazwa
        End Get
    End Property

    ''' <summary>
    ''' Calling Init a second time first runs Zakoncz, which drops every option and callback, so the
    ''' box starts empty again. When both entries are requested, "dowolny" (-1) is added before
    ''' "brak" (0), and that is their order in the menu.
    ''' </summary>
    Public Function Init(Link As LinkLabel, PokazDowolny As Boolean, DowolnyTekst As String, PokazBrak As Boolean, BrakTekst As String, Opcja As Boolean) As Boolean
        If Link Is Nothing Then Return False
        If Zainicjowany Then Zakoncz()
        lk = Link
        lkTekst = Link.Text
        If PokazDowolny Then Opcje.Add(New Opcja With {.Id = -1, .Tekst = DowolnyTekst, .ZInit = True})
        If PokazBrak Then Opcje.Add(New Opcja With {.Id = 0, .Tekst = BrakTekst, .ZInit = True})
        ' Zakoncz removes this handler, so the next Init subscribes once and not twice.
        AddHandler lk.LinkClicked, AddressOf lk_LinkClicked
        Return True
    End Function

    Public Function Dodaj(Opcje As String(), PierwszeId As Integer, WybierzId As Integer) As Boolean
        If Opcje Is Nothing Then Return False
        Return Dodaj(New List(Of String)(Opcje), PierwszeId, WybierzId)
    End Function
    ''' <summary>
    ''' Ids run on from PierwszeId. For example, {"a","b"} with PierwszeId 1 gives ids 1 and 2. An
    ''' unknown WybierzId selects nothing but still returns True.
    ''' </summary>
    Public Function Dodaj(Opcje As List(Of String), PierwszeId As Integer, WybierzId As Integer) As Boolean
        If Not Zainicjowany OrElse Opcje Is Nothing Then Return False
        For i As Integer = 0 To Opcje.Count - 1
            Me.Opcje.Add(New Opcja With {.Id = PierwszeId + i, .Tekst = Opcje(i)})
        Next
        If WybierzId <> -2 Then WybierzOpcjeID(WybierzId)
        Return True
    End Function
    Public Function Dodaj(Dt As DataTable, KolumnaId As String, KolumnaNazwa As String, WybierzId As Integer) As Boolean
        If Not Zainicjowany OrElse Dt Is Nothing Then Return False
        Try
            For Each r As DataRow In Dt.Rows
                ' Rows whose id is DBNull are skipped. If CInt fails on a row, the error goes to
                ' blad and the method returns False, but the options added before that row stay in
                ' the list.
                If Not IsDBNull(r(KolumnaId)) Then Opcje.Add(New Opcja With {.Id = CInt(r(KolumnaId)), .Tekst = r(KolumnaNazwa).ToString})
            Next
        Catch ex As Exception
            blad("Błąd dodawania opcji do listy", ex)
            Return False
        End Try
        If WybierzId <> -2 Then WybierzOpcjeID(WybierzId)
        Return True
    End Function
    Public Function Dodaj(Tekst As String, Id As Integer, Wybierz As Boolean, Obrazek As Image) As Boolean
        If Not Zainicjowany Then Return False
        ' Ids are not checked for duplicates.
        Opcje.Add(New Opcja With {.Id = Id, .Tekst = Tekst, .Obrazek = Obrazek})
        If Wybierz Then WybierzOpcjeID(Id)
        Return True
    End Function

    Public Function WybierzOpcjeID(Id As Integer) As Boolean
        ' Find returns the first match, so with duplicate ids the earliest entry wins. When
        ' nothing matches, Wybierz gets Nothing and the result is False.
        Return Wybierz(Opcje.Find(Function(o) o.Id = Id))
    End Function
    Public Function WybierzOpcjeNazwa(Nazwa As String) As Boolean
        Return Wybierz(Opcje.Find(Function(o) o.Tekst = Nazwa))
    End Function
    Public Sub WybierzDowolny()
        ' This only has an effect if Init created the "dowolny" entry; otherwise nothing matches
        ' and nothing happens.
        WybierzOpcjeID(-1)
    End Sub
    Public Sub WybierzBrak()
        WybierzOpcjeID(0)
    End Sub

    ''' <summary>Usuwa dodane opcje (zostają "dowolny"/"brak") i wybór.</summary>
    Public Sub Czysc()
        ' Callbacks are not run here and stay registered.
        Opcje.RemoveAll(Function(o) Not o.ZInit)
        _WybraneId = -2
        _WybranaNazwa = ""
        If lk IsNot Nothing Then lk.Text = lkTekst
    End Sub

    Public Sub Zakoncz()
        If lk IsNot Nothing Then
            ' The handler must be removed while lk still holds the link, before lk is set to
            ' Nothing.
            RemoveHandler lk.LinkClicked, AddressOf lk_LinkClicked
            lk.Text = lkTekst
        End If
        lk = Nothing
        Opcje.Clear()
        Procedury.Clear()
        _WybraneId = -2
        _WybranaNazwa = ""
        If mnu IsNot Nothing Then mnu.Dispose() : mnu = Nothing
    End Sub

    Public Sub DodajUruchomienieProceduryPoZmianieWyboru(Procedura As Action)
        If Procedura IsNot Nothing Then Procedury.Add(Procedura)
    End Sub

    ' Procedury uruchamiane są tylko przy zmianie wybranej opcji.
    Private Function Wybierz(o As Opcja) As Boolean
        If o Is Nothing OrElse lk Is Nothing Then Return False
        Dim zmiana As Boolean = o.Id <> _WybraneId OrElse o.Tekst <> _WybranaNazwa
        _WybraneId = o.Id
        _WybranaNazwa = o.Tekst
        lk.Text = o.Tekst
        If zmiana Then
            For Each p As Action In Procedury.ToArray
                p()
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' The menu is rebuilt from the current Opcje on every click, so options added since the last
    ''' click appear, and the previous menu is disposed first. Items are checked by id, so entries
    ''' that share an id are all checked. With no options the menu is not shown. When shown, it
    ''' opens just below the link.
    ''' </summary>
    Private Sub lk_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        If mnu IsNot Nothing Then mnu.Dispose()
        mnu = New ContextMenuStrip
        For Each o As Opcja In Opcje
            Dim it As New ToolStripMenuItem(o.Tekst, o.Obrazek, Sub() Wybierz(o))
            it.Checked = (o.Id = _WybraneId)
            mnu.Items.Add(it)
        Next
        If mnu.Items.Count > 0 Then mnu.Show(lk, New Point(0, lk.Height))
    End Sub
End Class
