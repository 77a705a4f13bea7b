''' <summary>
''' Okno wyboru serwera i bazy SQL oraz danych logowania.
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

    Public fmResult As Boolean = False
    Public SQLWybranaBaza As String = ""
    ' Uruchomienie z Subiekta GT (wtyczka) – ustawiane przy starcie wtyczki
    Public com_dll As Boolean = False
    Public com_GTUserID As Integer = -1
    Public com_GTUserNazwiskoImie As String = ""
    Public com_GTUserPasswd As String = ""
    Public com_GTMagId As Integer = -1

    Public Function Init(Wlasciciel As Form, RodzajUzycia As RodzajUzyciaEnum, RegProj As String, RegProjXML As String, RodzajLogin As RodzajBazLoginEnum, Serwer As String, Baza As String, Login As String, Opcja As Boolean, ZapiszBaze As ZapiszWybranaBazeEnum) As Boolean
        Throw New NotImplementedException("fm_konfiguracja_bazy – issue 6")
    End Function
    Public Sub UstawSQLDaneBaza(Myconn As StructBazaSQL_NonCOM)
        Throw New NotImplementedException("fm_konfiguracja_bazy – issue 6")
    End Sub
End Class
