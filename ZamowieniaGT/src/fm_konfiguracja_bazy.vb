Imports System.Data.SqlClient

''' <summary>
''' Okno wyboru serwera i bazy SQL oraz danych logowania. Serwer, rodzaj autentykacji, login i Navireo
''' zapisywane są w rejestrze (RegistryConfiguration(RegProjXML)); hasło SQL nie jest zapisywane.
''' </summary>
Public Class fm_konfiguracja_bazy
    Inherits Form

    Public Enum RodzajUzyciaEnum
        OknoWyboruBazyIZapisaniaDanych = 0
    End Enum
    Public Enum RodzajBazLoginEnum
        LoginSubiektDbManager = 0
    End Enum
    Public Enum ZapiszWybranaBazeEnum
        NieZapisujWybranejBazy = 0
    End Enum

    ''' <summary>
    ''' True only after bt_OK_Click accepted a server and database, or after InitZSubiekta found and
    ''' decoded the host operator. Init and bt_Anuluj_Click set it back to False, so callers read it
    ''' after the dialog closes.
    ''' </summary>
    Public fmResult As Boolean = False
    ''' <summary>
    ''' Stays empty until bt_OK_Click or a successful InitZSubiekta fills it; UstawSQLDaneBaza
    ''' passes it on as the database.
    ''' </summary>
    Public SQLWybranaBaza As String = ""
    ' Uruchomienie z Subiekta GT (wtyczka) – ustawiane przy starcie wtyczki
    Public com_dll As Boolean = False
    ''' <summary>
    ''' These stay -1 unless InitZSubiekta reads them from the host's environment variables.
    ''' </summary>
    Public com_GTUserID As Integer = -1
    Public com_GTUserNazwiskoImie As String = ""
    Public com_GTUserPasswd As String = ""
    Public com_GTMagId As Integer = -1

    Public tx_Serwer As New TextBox With {.Location = New Point(110, 12), .Width = 250}
    Public cb_Autentykacja As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 40), .Width = 250}
    Public tx_Login As New TextBox With {.Location = New Point(110, 68), .Width = 250}
    Public tx_Haslo As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(110, 96), .Width = 250}
    Public WithEvents bt_Bazy As New Button With {.Text = "Pobierz listę baz", .Location = New Point(110, 124), .Width = 250}
    Public cb_Baza As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 154), .Width = 250}
    Public ch_Navireo As New CheckBox With {.Text = "Uruchamiaj Sferę przez Navireo", .Location = New Point(110, 182), .Width = 250}
    Public WithEvents bt_OK As New Button With {.Text = "OK", .Location = New Point(204, 216)}
    ''' <summary>
    ''' Cancel closes the modal dialog through DialogResult alone. bt_OK has no DialogResult, so its
    ''' handler decides whether the dialog closes.
    ''' </summary>
    Public WithEvents bt_Anuluj As New Button With {.Text = "Anuluj", .Location = New Point(285, 216), .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Created in Init; bt_OK_Click writes through it, so Init has to run before the dialog is
    ''' shown.
    ''' </summary>
    Private Reg As RegistryConfiguration

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(372, 250)
        cb_Autentykacja.Items.AddRange({"SQL Server", "Windows"})
        cb_Autentykacja.SelectedIndex = 0
        ' Labels start at y 15 and step 28. The empty entry leaves the bt_Bazy row without a label
        ' and steps 30, so "Baza danych:" sits at 157, beside cb_Baza at 154.
        Dim y As Integer = 15
        For Each s As String In {"Serwer SQL:", "Autentykacja:", "Login SQL:", "Hasło SQL:", "", "Baza danych:"}
            If s <> "" Then Controls.Add(New Label With {.Text = s, .Location = New Point(12, y), .AutoSize = True})
            y += If(s = "", 30, 28)
        Next
        Controls.AddRange({tx_Serwer, cb_Autentykacja, tx_Login, tx_Haslo, bt_Bazy, cb_Baza, ch_Navireo, bt_OK, bt_Anuluj})
        AcceptButton = bt_OK
        CancelButton = bt_Anuluj
    End Sub

    ''' <summary>
    ''' Wczytuje zapisane dane logowania; Serwer, Baza, Login (gdy niepuste) mają pierwszeństwo.
    ''' Wybrana baza nie jest zapisywana, więc SQLWybranaBaza zostaje pusta.
    ''' </summary>
    Public Function Init(Wlasciciel As Form, RodzajUzycia As RodzajUzyciaEnum, RegProj As String, RegProjXML As String, RodzajLogin As RodzajBazLoginEnum, Serwer As String, Baza As String, Login As String, Opcja As Boolean, ZapiszBaze As ZapiszWybranaBazeEnum) As Boolean
        Try
            Text = "Wybór bazy danych - " & RegProj
            Reg = New RegistryConfiguration(RegProjXML, False)
            ' A non-empty argument wins over the registry; Login below follows the same rule.
            tx_Serwer.Text = If(String.IsNullOrEmpty(Serwer), Reg.ReadRegConfigKey("SQLSerwer", ""), Serwer)
            ' Only a stored 1 selects Windows (index 1). Any other value, including a missing key
            ' read as 0, gives SQL Server.
            cb_Autentykacja.SelectedIndex = If(Reg.ReadRegConfigKey("SQLWinAuth", 0) = 1, 1, 0)
            tx_Login.Text = If(String.IsNullOrEmpty(Login), Reg.ReadRegConfigKey("SQLLogin", ""), Login)
            ch_Navireo.Checked = Reg.ReadRegConfigKey("SQLNavireo", 0) = 1
            ' Both statements after Then belong to the single-line If. The database is listed
            ' without checking the server, so OK can be pressed without fetching the list.
            If Not String.IsNullOrEmpty(Baza) Then cb_Baza.Items.Add(Baza) : cb_Baza.SelectedIndex = 0
            SQLWybranaBaza = ""
            fmResult = False
            ' InitZSubiekta runs last, so values from the launching environment override both the
            ' arguments and the registry; any exception inside it lands in the Catch below.
            If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable(ZestManLib.ZestawienieZamowieniaGT.ZmiennaSerwer)) Then InitZSubiekta()
            Return True
        Catch ex As Exception
            blad("Błąd odczytu danych logowania do bazy", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Start z Subiekta GT (zestawienie własne ZestManLib): baza, login SQL, operator i magazyn hosta;
    ''' nazwa operatora i jego hasło (odkodowane GT_DekodujHaslo) z bazy Subiekta.
    ''' </summary>
    Private Sub InitZSubiekta()
        ' Every value comes from environment variables; a non-numeric operator or warehouse id
        ' makes CInt throw, which Init's Catch reports before returning False.
        Dim Zmienna = Function(n As String) Environment.GetEnvironmentVariable(n)
        Dim dt As New DataTable
        com_dll = True
        ' Wtyczka Subiekta GT: Sfera GT z operatorem hosta, bez Navireo zapisanego w rejestrze.
        ch_Navireo.Checked = False
        tx_Serwer.Text = Zmienna(ZestManLib.ZestawienieZamowieniaGT.ZmiennaSerwer)
        cb_Autentykacja.SelectedIndex = If(Zmienna(ZestManLib.ZestawienieZamowieniaGT.ZmiennaWinAuth) = "1", 1, 0)
        tx_Login.Text = Zmienna(ZestManLib.ZestawienieZamowieniaGT.ZmiennaLogin)
        tx_Haslo.Text = Zmienna(ZestManLib.ZestawienieZamowieniaGT.ZmiennaHaslo)
        com_GTUserID = CInt(Zmienna(ZestManLib.ZestawienieZamowieniaGT.ZmiennaOperator))
        com_GTMagId = CInt(Zmienna(ZestManLib.ZestawienieZamowieniaGT.ZmiennaMagazyn))
        ' Polaczenie reads the text boxes filled just above, so this order matters; the database
        ' name comes from the environment, not from cb_Baza.
        Using c As SqlConnection = Polaczenie(Zmienna(ZestManLib.ZestawienieZamowieniaGT.ZmiennaBaza))
            ' If the query fails, the method ends here with fmResult still False.
            If Not sql_Select(c, True, dt, "SELECT RTRIM(uz_Nazwisko + ' ' + uz_Imie) AS uz_NazwiskoImie, uz_Haslo FROM pd_Uzytkownik WHERE uz_Id = @id AND uz_Aktywny = 1",
                              "Błąd odczytu operatora Subiekta GT", {New SqlParameter("@id", com_GTUserID)}, 30, Nothing) Then Exit Sub
            ' The filter on uz_Id and uz_Aktywny = 1 must yield exactly one row; none means the
            ' operator is missing or inactive.
            If dt.Rows.Count <> 1 Then
                blad("Nie znaleziono aktywnego operatora Subiekta GT o identyfikatorze " & com_GTUserID & " w bazie " & c.Database)
            ElseIf Not GT_DekodujHaslo.InsertGT_DecodePassword(dt.Rows(0)("uz_Haslo").ToString, com_GTUserPasswd) Then
                blad("Nie udało się odkodować hasła operatora Subiekta GT (DbMan)")
            Else
                com_GTUserNazwiskoImie = dt.Rows(0)("uz_NazwiskoImie").ToString
                ' c.Database is the name the connection was built with; fmResult turns True here
                ' without any button being pressed.
                SQLWybranaBaza = c.Database
                fmResult = True
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Returns an unopened connection. With Windows authentication (index 1), the login and
    ''' password boxes are ignored. The login is trimmed, but the password is kept verbatim, so
    ''' spaces in it count.
    ''' </summary>
    Private Function Polaczenie(Baza As String) As SqlConnection
        Dim b As New SqlConnectionStringBuilder With {.DataSource = tx_Serwer.Text.Trim, .InitialCatalog = Baza, .IntegratedSecurity = (cb_Autentykacja.SelectedIndex = 1)}
        If Not b.IntegratedSecurity Then b.UserID = tx_Login.Text.Trim : b.Password = tx_Haslo.Text
        Return New SqlConnection(b.ConnectionString)
    End Function

    ' Bazy serwera bez systemowych.
    Private Sub bt_Bazy_Click(sender As Object, e As EventArgs) Handles bt_Bazy.Click
        Dim dt As New DataTable
        ' The current choice is remembered, so a refetched list keeps it selected when the server
        ' still has that database; otherwise the first one is picked.
        Dim wybrana As Object = cb_Baza.SelectedItem
        Cursor = Cursors.WaitCursor
        ' The list is read from master, so only the server and credentials must be valid, not any
        ' chosen database.
        Using c As SqlConnection = Polaczenie("master")
            If sql_Select(c, True, dt, "SELECT name FROM sys.databases WHERE name NOT IN ('master', 'tempdb', 'model', 'msdb') ORDER BY name",
                          "Błąd odczytu listy baz z serwera " & tx_Serwer.Text, Nothing, 30, Nothing) Then
                ' The list is cleared only on success, so a failed fetch leaves the previous items
                ' and selection.
                cb_Baza.Items.Clear()
                For Each r As DataRow In dt.Rows
                    cb_Baza.Items.Add(r("name").ToString)
                Next
                If wybrana IsNot Nothing AndAlso cb_Baza.Items.Contains(wybrana) Then cb_Baza.SelectedItem = wybrana Else If cb_Baza.Items.Count > 0 Then cb_Baza.SelectedIndex = 0
            End If
        End Using
        Cursor = Cursors.Default
    End Sub

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        ' An empty server or no selected database keeps the dialog open with a warning, and
        ' nothing is saved.
        If tx_Serwer.Text.Trim = "" OrElse cb_Baza.SelectedItem Is Nothing Then
            JR.Utils.GUI.Forms.FlexibleMessageBox.Show("Podaj serwer i wybierz bazę danych.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The password is never written. A failed registry write is only reported, and the chosen
        ' database is still accepted below.
        Try
            Reg.WriteRegConfigKey("SQLSerwer", tx_Serwer.Text.Trim)
            ' Saved as 0 or 1, which Init maps back to the combo index.
            Reg.WriteRegConfigKey("SQLWinAuth", cb_Autentykacja.SelectedIndex)
            Reg.WriteRegConfigKey("SQLLogin", tx_Login.Text.Trim)
            Reg.WriteRegConfigKey("SQLNavireo", If(ch_Navireo.Checked, 1, 0))
        Catch ex As Exception
            blad("Błąd zapisu danych logowania do bazy", ex)
        End Try
        SQLWybranaBaza = cb_Baza.SelectedItem.ToString
        fmResult = True
        DialogResult = DialogResult.OK
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        fmResult = False
    End Sub

    Private Sub fm_konfiguracja_bazy_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' With a server already known, focus goes to the password, the one field never restored
        ' from the registry.
        If tx_Serwer.Text = "" Then tx_Serwer.Focus() Else tx_Haslo.Focus()
    End Sub

    ''' <summary>
    ''' Copies the dialog's state into Myconn. The database is SQLWybranaBaza, empty unless OK or
    ''' InitZSubiekta succeeded, and the password is the untrimmed text box value.
    ''' </summary>
    Public Sub UstawSQLDaneBaza(Myconn As StructBazaSQL_NonCOM)
        Myconn.SqlSrv = tx_Serwer.Text.Trim
        Myconn.SqlBaza = SQLWybranaBaza
        Myconn.WinAuth = (cb_Autentykacja.SelectedIndex = 1)
        Myconn.SqlLogin = tx_Login.Text.Trim
        Myconn.SqlHaslo = tx_Haslo.Text
        Myconn.Navireo = ch_Navireo.Checked
    End Sub
End Class
