' Closes the form unless WatekTrwa is set, first switching OSF back to the GT warehouse, and
' checks document type/subtype pairs against DokumentyPLNBezVAT.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents bt_LPCWz As Button
    Friend WithEvents bt_LPCFs As Button
    Friend WithEvents bt_LPCPa As Button

    Private Sub bt_zamknij_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_zamknij.Click
        If WatekTrwa Then
            Wspolne_RALSAZA.TipShowUni(bt_zamknij, ToolTip1, "Zamknij otwarty dokument", True, 1.5D)
        Else
            'Ustawiamy Magazyn GT
            Try
                ' Any exception here is swallowed, so the form still closes even if the warehouse
                ' switch fails.
                If OSF.MagazynId <> Myconn.GTMagazynId Then OSF.UstawMagazyn(Myconn.GTMagazynId)
            Catch ex As Exception
            End Try
            Me.Close()
        End If
    End Sub

    Private Function DokumMagWewnPLN(ByVal TypDok As Integer, ByVal TypPDok As Integer) As Boolean
        ' The type is packed above the subtype as TypDok * 65536 + TypPDok, so type 2 with subtype
        ' 3 looks up key 131075.
        DokumMagWewnPLN = DokumentyPLNBezVAT.Contains(TypDok * 65536 + TypPDok)
    End Function


End Class
