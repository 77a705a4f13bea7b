Imports System.Data.SqlClient

Namespace Global.Wspolne_RALSAZA

    Public Module StrukturyKonfiguracji

        ''' <summary>
        ''' Dane połączenia z bazą podmiotu i zalogowanego operatora GT. Klasa, bo przekazywana jest
        ''' przez referencję i uzupełniana przez okna logowania i UstawSQL.
        ''' </summary>
        Public Class StructBazaSQL_NonCOM
            Public SqlConn As SqlConnection
            Public SqlSrv As String = ""
            Public SqlBaza As String = ""
            Public WinAuth As Boolean = False
            Public SqlLogin As String = ""
            Public SqlHaslo As String = ""
            Public Navireo As Boolean = False
            Public GTUserId As Integer = -1
            Public GTUserNazwiskoImie As String = ""
            Public GTUserHaslo As String = ""
            Public GTUserHasloOdkodowane As String = ""
            Public GTUserHasloOdkodowaneOK As Boolean = False
            Public GTMagazynId As Integer = -1
            ''' <summary>Wersja bazy podmiotu (np. 5700 dla 1.57), -1 dopóki nie odczytana.</summary>
            Public GTWersja As Integer = -1
            Public GTNazwaPodmiotu As String = ""
        End Class

        ''' <summary>Rodzaj aplikacji zapisywany w sesji pd_Sesja.</summary>
        Public Enum pdSesjaApplicationId
            Subiekt = 1
        End Enum

    End Module

End Namespace
