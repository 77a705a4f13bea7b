Imports System.Data.SqlClient

''' <summary>
''' Okno logowania operatora Subiekta GT: aktywni operatorzy z bazy, hasło sprawdzane z zapisanym
''' (odkodowanym przez GT_DekodujHaslo). fmResult: 0 zalogowano, -1 anulowano.
''' </summary>
Public Class GT_Login
    Inherits Form

    ''' <summary>
    ''' Stays -1 unless bt_OK_Click accepts the password and sets it to 0.
    ''' </summary>
    Public fmResult As Integer = -1
    Public WithEvents cb_Operator As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(90, 12), .Width = 220}
    Public WithEvents tx_Haslo As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(90, 42), .Width = 220}
    Public lb_Komunikat As New Label With {.ForeColor = Color.Red, .Location = New Point(12, 72), .Size = New Size(300, 18)}
    Public WithEvents bt_OK As New Button With {.Text = "Zaloguj", .Location = New Point(154, 96)}
    ''' <summary>
    ''' DialogResult.Cancel closes the modal dialog without code; the Click handler only resets
    ''' fmResult.
    ''' </summary>
    Public WithEvents bt_Anuluj As New Button With {.Text = "Anuluj", .Location = New Point(235, 96), .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Filled by Init and bound to the combo box. Each row also carries the stored, encoded
    ''' uz_Haslo that bt_OK_Click decodes and compares.
    ''' </summary>
    Private DtOperatorzy As New DataTable
    ''' <summary>
    ''' Nothing when the registry could not be opened; the id is then neither read nor saved.
    ''' </summary>
    Private Reg As RegistryConfiguration
    ''' <summary>
    ''' Uzytkownik and HasloOdkodowane are set only on a successful login; UstawUzytkownikGT reads
    ''' them.
    ''' </summary>
    Private Uzytkownik As DataRow
    Private HasloOdkodowane As String = ""

    Public Sub New()
        Text = "Logowanie operatora Subiekta GT"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(322, 130)
        Controls.AddRange({New Label With {.Text = "Operator:", .Location = New Point(12, 15), .AutoSize = True}, cb_Operator,
                           New Label With {.Text = "Hasło:", .Location = New Point(12, 45), .AutoSize = True}, tx_Haslo, lb_Komunikat, bt_OK, bt_Anuluj})
        ' Enter triggers Zaloguj and Esc triggers Anuluj.
        AcceptButton = bt_OK
        CancelButton = bt_Anuluj
    End Sub

    ''' <summary>
    ''' Wczytuje aktywnych operatorów; zaznacza UzytkownikId, a gdy -1 - ostatnio zalogowanego (rejestr RegProj).
    ''' </summary>
    Public Function Init(Conn As SqlConnection, RegProj As String, Opcja As Boolean, UzytkownikId As Integer, Haslo As String) As Boolean
        ' Returns False when the query fails, and again below when no operator is active. Either
        ' way the dialog is left unfilled.
        If Not sql_Select(Conn, True, DtOperatorzy, "SELECT uz_Id, RTRIM(uz_Nazwisko + ' ' + uz_Imie) AS uz_NazwiskoImie, uz_Haslo FROM dbo.pd_Uzytkownik" &
                          " WHERE uz_Aktywny = @aktywny ORDER BY uz_Nazwisko, uz_Imie", "Błąd odczytu operatorów",
                          {New SqlParameter("@aktywny", SqlDbType.Bit) With {.Value = True}}, 30, Nothing) Then Return False
        If DtOperatorzy.Rows.Count = 0 Then
            blad("W bazie nie ma aktywnych operatorów.")
            Return False
        End If
        cb_Operator.DisplayMember = "uz_NazwiskoImie"
        cb_Operator.ValueMember = "uz_Id"
        ' DisplayMember and ValueMember are set before binding, and binding selects the first row.
        cb_Operator.DataSource = DtOperatorzy
        Try
            Reg = New RegistryConfiguration(RegProj, False)
            ' The registry is read only when the caller passes a negative id; a missing key gives
            ' -1.
            If UzytkownikId < 0 Then UzytkownikId = Reg.ReadRegConfigKey("GTOperatorId", -1)
        Catch ex As Exception
            Reg = Nothing
        End Try
        ' A saved id counts only if it belongs to an active operator. For example, if id 7 is
        ' saved but inactive, the first row stays selected.
        If UzytkownikId >= 0 AndAlso DtOperatorzy.Select("uz_Id = " & UzytkownikId.ToString).Length > 0 Then cb_Operator.SelectedValue = UzytkownikId
        ' A Nothing password becomes an empty string.
        tx_Haslo.Text = If(Haslo, "")
        fmResult = -1
        Return True
    End Function

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        Dim r As DataRowView = TryCast(cb_Operator.SelectedItem, DataRowView)
        If r Is Nothing Then lb_Komunikat.Text = "Wybierz operatora." : Exit Sub
        ' A NULL password is treated as empty. An empty stored password skips decoding, so only an
        ' empty typed password matches it.
        Dim zakodowane As String = If(IsDBNull(r("uz_Haslo")), "", r("uz_Haslo").ToString)
        Dim odkodowane As String = ""
        ' If decoding fails, a message is shown and the dialog stays open.
        If zakodowane <> "" AndAlso Not GT_DekodujHaslo.InsertGT_DecodePassword(zakodowane, odkodowane) Then
            lb_Komunikat.Text = "Nie można odkodować hasła operatora."
            Exit Sub
        End If
        If tx_Haslo.Text <> odkodowane Then
            lb_Komunikat.Text = "Nieprawidłowe hasło."
            tx_Haslo.SelectAll()
            tx_Haslo.Focus()
            Exit Sub
        End If
        Uzytkownik = r.Row
        HasloOdkodowane = odkodowane
        Try
            ' A failed registry write is ignored, and the login still succeeds.
            If Reg IsNot Nothing Then Reg.WriteRegConfigKey("GTOperatorId", CInt(r("uz_Id")))
        Catch ex As Exception
        End Try
        fmResult = 0
        ' Setting DialogResult closes the modal dialog.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        fmResult = -1
    End Sub

    Private Sub cb_Operator_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Operator.SelectedIndexChanged
        ' Clears the previous error when another operator is chosen.
        lb_Komunikat.Text = ""
    End Sub

    Private Sub GT_Login_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown fires after the form is displayed, so focus lands on the password field and not on
        ' the combo box.
        tx_Haslo.Focus()
    End Sub

    ''' <summary>Przepisuje zalogowanego operatora do Myconn (hasło operatora dla Sfery, odkodowane).</summary>
    Public Sub UstawUzytkownikGT(Myconn As StructBazaSQL_NonCOM)
        ' If no login succeeded, Myconn keeps its previous values.
        If Uzytkownik Is Nothing Then Exit Sub
        Myconn.GTUserId = CInt(Uzytkownik("uz_Id"))
        Myconn.GTUserNazwiskoImie = Uzytkownik("uz_NazwiskoImie").ToString
        ' Both password fields receive the same decoded text. SferaStart passes GTUserHaslo on the
        ' GT path and GTUserHasloOdkodowane on the Navireo path. The Navireo path starts only when
        ' GTUserHasloOdkodowaneOK is True.
        Myconn.GTUserHaslo = HasloOdkodowane
        Myconn.GTUserHasloOdkodowane = HasloOdkodowane
        Myconn.GTUserHasloOdkodowaneOK = True
    End Sub
End Class
