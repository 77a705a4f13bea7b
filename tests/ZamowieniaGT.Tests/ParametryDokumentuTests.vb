Imports ZamowieniaGT

Public Class ParametryDokumentuTests

    ''' <summary>
    ''' Każdy rodzaj źródłowy z listy cmbM_rodzaj_src daje parametry dokumentu o typie z src_dok_typ
    ''' (PW, FM i RZ na końcu listy też).
    ''' </summary>
    <Fact>
    Public Sub ZrodloweDajaTypZListyZrodel()
        Using f As New Form1
            For i As Integer = 0 To f.src_dok_typ.Length - 1
                Assert.Equal(CInt(f.src_dok_typ(i)), Form1.PodajParametryDokumentu(i, True).DokTyp)
                Assert.Equal(i, Form1.PodajParametryDokumentu(i, True).DokRodzajZamGT)
            Next
        End Using
    End Sub

    ''' <summary>Rodzaje docelowe 0-18 w kolejności listy cmbM_rodzaj.</summary>
    <Fact>
    Public Sub DoceloweWKolejnosciListy()
        Dim oczekiwane() As String = {"FS", "RS", "PA", "PAi", "WZ", "WZv", "RW", "MM", "FZ", "PZ", "PZv", "PW", "ZD", "ZK", "ZKzal", "FM", "FSd", "FZRR", "RZ"}
        For i As Integer = 0 To oczekiwane.Length - 1
            Assert.Equal(oczekiwane(i), Form1.PodajParametryDokumentu(i, False).Mnemonik)
        Next
        Assert.Equal(-1, Form1.PodajParametryDokumentu(19, False).DokTyp)
    End Sub

End Class
