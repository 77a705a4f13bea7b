Imports ZamowieniaGT

''' <summary>
''' Program uruchomiony jak przez użytkownika: Form1 jako instancja domyślna (My.Forms, jak w
''' frameworku aplikacji), okno bazy i logowania wypełnione, komunikat wersji próbnej potwierdzony.
''' </summary>
Public Module ProgramTestowy

    Public Const Operator2 As Integer = 2
    Public Const HasloOperatora2 As String = "demo"

    ''' <summary>Odpowiada na okna startu: baza SubiektDemo na zastępniku, operator i jego hasło.</summary>
    Public Sub OdpowiedzNaStart(Optional operatorId As Integer = Operator2, Optional haslo As String = HasloOperatora2)
        Okna.Gdy(Of fm_konfiguracja_bazy)(
            Sub(f)
                f.tx_Serwer.Text = Srodowisko.Serwer
                f.tx_Login.Text = Srodowisko.Login
                f.tx_Haslo.Text = Srodowisko.Haslo
                f.bt_Bazy.PerformClick()
                f.cb_Baza.SelectedItem = Srodowisko.Baza
                f.bt_OK.PerformClick()
            End Sub)
        Okna.Gdy(Of GT_Login)(
            Sub(f)
                f.cb_Operator.SelectedValue = operatorId
                f.tx_Haslo.Text = haslo
                f.bt_OK.PerformClick()
            End Sub)
        Okna.Komunikat("programu", "OK")
    End Sub

    ''' <summary>Form1 po starcie (raz na proces), z wypełnionym oknem głównym.</summary>
    Public Function Uruchomiony() As Form1
        Dim f As Form1 = Global.ZamowieniaGT.My.MyProject.Forms.Form1
        If Not f.PrgInit Then
            OdpowiedzNaStart()
            f.Show()
            Assert.True(Okna.Czekaj(Function() f.PrgInit), "Program nie wystartował")
        End If
        Return f
    End Function

End Module
