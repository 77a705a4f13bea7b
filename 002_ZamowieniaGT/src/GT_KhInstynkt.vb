''' <summary>
''' Wyszukiwanie kontrahenta w trakcie pisania w polu tekstowym.
''' </summary>
Public Class GT_KhInstynkt
    Public Enum GTTypDok
        FS = 2
    End Enum

    Public Event PoWstepnymWybraniuKhEnter(Symbol As String, KhId As Integer)

    Public Sub Init(Tekst As TextBox, EtykietaSymbol As Label, Conn As System.Data.SqlClient.SqlConnection, TypDok As GTTypDok, Szerokosc As Integer, LiczbaWierszy As Integer)
        Throw New NotImplementedException("GT_KhInstynkt – issue 6")
    End Sub
    Public Sub InitSfera(Sfera As Object)
        Throw New NotImplementedException("GT_KhInstynkt – issue 6")
    End Sub
End Class
