' Stand-in for InsERT's DbMan CoScrambler (COM), which decodes operator passwords stored in the Subiekt database.
Imports System.Runtime.InteropServices
Imports System.Text

Public Interface IScrambler
    Function Decode(coded As String, n As Integer) As String
End Interface

<Guid("358DFEB7-A577-46CC-B684-58B8920F35FF"), ProgId("DbMan.CoScrambler"), ComVisible(True)>
Public Class CoScrambler
    Implements IScrambler

    ''' <summary>Bajt i hasła zapisany szesnastkowo (dwie cyfry), XOR z (&amp;H5A + 7*i) And &amp;HFF; n = podstawa zapisu (16).</summary>
    Public Function Decode(coded As String, n As Integer) As String Implements IScrambler.Decode
        Dim b(coded.Length \ 2 - 1) As Byte
        For i As Integer = 0 To b.Length - 1
            b(i) = CByte(Convert.ToInt32(coded.Substring(2 * i, 2), n) Xor ((&H5A + 7 * i) And &HFF))
        Next
        Return Encoding.UTF8.GetString(b)
    End Function
End Class
