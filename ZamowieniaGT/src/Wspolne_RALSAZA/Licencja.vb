Imports System.Data.SqlClient
Imports ZamowieniaGT.JR.Utils.GUI.Forms

Namespace Global.Wspolne_RALSAZA

    ''' <summary>
    ''' Licencja programu. Ważnej licencji tu nie ma (klucza się nie tworzy): zostaje licencja
    ''' demonstracyjna, NIP 111-11-11-111.
    ''' </summary>
    Public Class RALSAZALicense
        Public LicencjaZaktualizowanaWymaganyRestart As Boolean = False
        Public ReadOnly LicencjaNazwa As String = "Wersja Demonstracyjna"
        Public ReadOnly LicencjaNip As String = "111-11-11-111"
        Private ReadOnly LProgramNumer, LMinWersja As Integer
        Private LMenu As ToolStripMenuItem

        Public Sub New(ByVal ProgramNumer As Integer, ByVal MinWersja As Integer, ByVal MenuPomoc As ToolStripMenuItem, Optional ByVal Okno As Form = Nothing, Optional ByVal LicencjaNumer As Integer = -1)
            LProgramNumer = ProgramNumer : LMinWersja = MinWersja
        End Sub

        ''' <summary>
        ''' Sprawdza licencję dla podmiotu bazy. Brak ważnej licencji: True, zostaje licencja demonstracyjna.
        ''' False tylko gdy nie ma połączenia z bazą.
        ''' </summary>
        Public Function ReadLicenseDB(ByVal Conn As SqlConnection, Optional ByVal Komunikaty As Boolean = False, Optional ByVal PlikLicencji As String = "", Optional ByVal Aktualizuj As Boolean = False) As Boolean
            Try
                If Conn.State <> ConnectionState.Open Then Conn.Open()
                Return True
            Catch ex As Exception
                blad("Błąd odczytu licencji programu" & NewLine(1), ex)
                Return False
            End Try
        End Function

        ''' <summary>Dodaje do menu Pomoc pozycję z informacją o licencji (raz).</summary>
        Public Sub SetUpMenu(ByVal MenuPomoc As ToolStripMenuItem)
            If MenuPomoc Is Nothing OrElse MenuPomoc Is LMenu Then Exit Sub
            LMenu = MenuPomoc
            MenuPomoc.DropDownItems.Add(New ToolStripSeparator())
            MenuPomoc.DropDownItems.Add("Licencja: " & LicencjaNazwa, Nothing,
                Sub() FlexibleMessageBox.Show("<b>" & LicencjaNazwa & "</b><cr>NIP licencji: " & LicencjaNip & "<cr>Numer programu: " & LProgramNumer &
                                              ", minimalna wersja uprawnień: " & LMinWersja & "<cr>Brak ważnej licencji - program działa jako wersja demonstracyjna.",
                                              "Licencja", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1))
        End Sub

    End Class

End Namespace
