Imports ZamowieniaGT

Public Class StartTests

    ''' <summary>
    ''' Okno bazy → połączenie → licencja demo → logowanie operatora → konfiguracja domyślna
    ''' zapisana → Sfera → komunikat wersji próbnej → okno główne wypełnione.
    ''' </summary>
    <Fact>
    Public Sub StartILogowanieWypelniaOknoGlowne()
        Dim f As Form1 = ProgramTestowy.Uruchomiony()
        Assert.Equal(ProgramTestowy.Operator2, f.Myconn.GTUserId)
        Assert.Equal(6800, CInt(f.Myconn.GTWersja))
        Assert.True(f.DGVdane.Rows.Count > 0)
        Assert.True(f.cmbM_MagDst.WybraneId > 0)
        Assert.Equal(1, CInt(Srodowisko.Wartosc("SELECT COUNT(*) FROM zgt_Konfiguracja WHERE kfg_Program=9")))
        Assert.True(CInt(Srodowisko.Wartosc("SELECT COUNT(*) FROM pd_Sesja WHERE ses_UzytkId=2")) >= 1)
        Assert.Contains(Okna.Komunikaty, Function(k) k.Contains("Aktywowano czasową wersję próbną"))
        Assert.Empty(Okna.Nieoczekiwane)
    End Sub

End Class
