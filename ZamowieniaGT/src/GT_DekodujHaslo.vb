Public Class GT_DekodujHaslo

    Public Shared Function InsertGT_DecodePassword_Avaible(Optional ByVal PathToInterop As String = "") As Boolean
        Dim ReadFromReg As String = ""
        Dim tReturn As Boolean = False
        Try

            Dim reg1 As Microsoft.Win32.RegistryKey

            ' A missing key yields Nothing, so the next line throws; the catch logs it and returns
            ' False.
            reg1 = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("DbMan.CoScrambler\\CLSID\\", False)

            ReadFromReg = reg1.GetValue("", "_BRAK_")

            reg1.Close()

            ' Case-sensitive exact match; the "_BRAK_" fallback for an absent default value never
            ' matches.
            If (String.Compare(ReadFromReg, "{358DFEB7-A577-46CC-B684-58B8920F35FF}") = 0) Then
                tReturn = True
            End If
        Catch ex As Exception
            Wspolne_RALSAZA.blad("Błąd Czy jest", ex, Nothing, Nothing)
            tReturn = False
        End Try

        InsertGT_DecodePassword_Avaible = tReturn
    End Function

    '''<summary>
    '''Dekodowanie hasła za pomocą Interopa dostarczonego przez Insert GT
    '''</summary>
    '''<param name="PassCoded"> Zakodowane hasło </param>
    '''<param name="PassDeCoded"> Odkodowane hasło </param>
    '''<returns>Zwraca True jeśli hasło zostało odkodowane</returns>
    '''<remarks>Dodano 2020-12-19</remarks>
    Public Shared Function InsertGT_DecodePassword(ByVal PassCoded As String, ByRef PassDeCoded As String, Optional ByVal PathToInterop As String = "") As Boolean
        InsertGT_DecodePassword = False

        Dim tReturn As Boolean = False
        ' When the component is not registered, decoding is skipped and PassDeCoded keeps whatever
        ' the caller passed in.
        If InsertGT_DecodePassword_Avaible(PathToInterop) Then
            tReturn = InsertGT_DecodePasswordPrv(PassCoded, PassDeCoded)
        End If
        InsertGT_DecodePassword = tReturn
    End Function

    Private Shared Function InsertGT_DecodePasswordPrv(ByVal PassCoded As String, ByRef PassDeCoded As String) As Boolean

        Dim tReturn As Object
        Try
            Dim objInterop As DbManLib.CoScrambler = New DbManLib.CoScrambler

            ' A Nothing PassCoded or any COM error lands in the catch and returns False without
            ' logging.
            PassDeCoded = CType(objInterop, DbManLib.IScrambler).Decode(PassCoded.ToString, 16)
            If Runtime.InteropServices.Marshal.IsComObject(objInterop) Then Runtime.InteropServices.Marshal.ReleaseComObject(objInterop)
            tReturn = True
        Catch ex As Exception
            tReturn = False
        End Try

        Return CBool(tReturn)

    End Function
End Class
