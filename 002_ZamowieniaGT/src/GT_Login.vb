''' <summary>
''' Okno logowania operatora Subiekta GT.
''' </summary>
Public Class GT_Login
    Inherits Form

    Public fmResult As Integer = -1

    Public Function Init(Conn As System.Data.SqlClient.SqlConnection, RegProj As String, Opcja As Boolean, UzytkownikId As Integer, Haslo As String) As Boolean
        Throw New NotImplementedException("GT_Login – issue 6")
    End Function
    Public Sub UstawUzytkownikGT(Myconn As StructBazaSQL_NonCOM)
        Throw New NotImplementedException("GT_Login – issue 6")
    End Sub
End Class
