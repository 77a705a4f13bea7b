Namespace Global.Wspolne_RALSAZA

    ''' <summary>
    ''' Okno dziennika operacji seryjnej: tekst dopisywany przez f, przycisk Przerwij. Zamknąć je można
    ''' dopiero po LogPrzyciski; zamknięcie tylko chowa okno (jedno na cały czas programu).
    ''' </summary>
    Public Class LogResult
        Inherits Form

        Private ReadOnly tx_Log As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
        Private WithEvents bt_Przerwij As New Button With {.Text = "Przerwij", .Dock = DockStyle.Bottom, .Height = 30}
        Private LPrzerwij, LZamykanie As Boolean
        Private LWlasciciel As Form
        ' Okno z właścicielem jest na Windows zawsze nad nim; pod Mono bez menedżera okien właściciel podniesiony
        ' (MeTopMost) albo okno pokazane ponownie zostaje nad nim, więc zegar podnosi okno, gdy poza nim i
        ' właścicielem nie ma innych widocznych okien programu (okna dokumentu Sfery, komunikaty).
        Private WithEvents tm_NadWlascicielem As New Timer With {.Interval = 250}

        Public Sub New()
            Text = "Wynik operacji"
            Size = New Size(700, 450)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(tx_Log)
            Controls.Add(bt_Przerwij)
        End Sub

        ''' <summary>True po kliknięciu Przerwij.</summary>
        Public ReadOnly Property Przerwij As Boolean
            Get
                Return LPrzerwij
            End Get
        End Property

        ''' <summary>Czyści i pokazuje okno; BlokujWlasciciela - okno właściciela nieaktywne do PgStop.</summary>
        Public Sub PgStart(Optional ByVal Pokaz As Boolean = True, Optional ByVal PrzyciskPrzerwij As Boolean = True, Optional ByVal Wlasciciel As Form = Nothing,
                           Optional ByVal NaWierzchu As Boolean = False, Optional ByVal BlokujWlasciciela As Boolean = True)
            LPrzerwij = False : LZamykanie = False
            tx_Log.Clear()
            bt_Przerwij.Text = "Przerwij"
            bt_Przerwij.Visible = PrzyciskPrzerwij
            TopMost = NaWierzchu
            LWlasciciel = If(BlokujWlasciciela, Wlasciciel, Nothing)
            If LWlasciciel IsNot Nothing Then LWlasciciel.Enabled = False
            If Pokaz Then
                If Wlasciciel IsNot Nothing Then Show(Wlasciciel) Else Show()
                BringToFront()
                tm_NadWlascicielem.Enabled = Wlasciciel IsNot Nothing
            End If
            Application.DoEvents()
        End Sub

        ''' <summary>Dopisuje tekst do dziennika.</summary>
        Public Sub f(ByVal Tekst As String)
            tx_Log.AppendText(Tekst)
            Application.DoEvents()
        End Sub

        ''' <summary>Koniec operacji: przycisk zamyka okno.</summary>
        Public Sub LogPrzyciski()
            LZamykanie = True
            bt_Przerwij.Text = "Zamknij"
            bt_Przerwij.Visible = True
        End Sub

        Public Sub CzekajNaZamkniecieLoguPrzyciski()
            While Visible
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        End Sub

        Public Sub PgStop()
            If LWlasciciel IsNot Nothing Then LWlasciciel.Enabled = True
            LWlasciciel = Nothing
            tm_NadWlascicielem.Enabled = False
            Hide()
        End Sub

        Private Sub tm_NadWlascicielem_Tick(sender As Object, e As EventArgs) Handles tm_NadWlascicielem.Tick
            If Visible AndAlso Application.OpenForms.Cast(Of Form).All(Function(o) o Is Me OrElse o Is Owner OrElse Not o.Visible) Then BringToFront()
        End Sub

        Private Sub bt_Przerwij_Click(sender As Object, e As EventArgs) Handles bt_Przerwij.Click
            If LZamykanie Then Hide() Else LPrzerwij = True
        End Sub

        Private Sub LogResult_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
            e.Cancel = True
            If LZamykanie Then Hide()
        End Sub

    End Class

End Namespace
