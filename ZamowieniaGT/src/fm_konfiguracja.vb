''' <summary>
''' A settings dialog that loads values from the shared Form1.konf object into its combo boxes and
''' check boxes on Load, and writes them back and persists them with WriteConfig when the save
''' button is clicked. The public fields ZmianaFlagi and ZmianaMagSrc tell the caller whether the
''' ch_flagi setting or the cmb_MagazynSrc choice changed. Load and cancel reset both fields, and
''' only save can set them, so the caller should read them after the form closes. The flag and
''' warehouse lists put a placeholder at index 0, so each data row sits at its row index plus one.
''' </summary>
Public Class fm_konfiguracja
    Public ZmianaFlagi As Boolean
    Public ZmianaMagSrc As Boolean
    Private Sub bt_zapisz_Click(sender As Object, e As EventArgs) Handles bt_zapisz.Click

        ' Both change flags must be computed here, before VBool5 and VBool9 are overwritten below,
        ' or they would always compare equal.
        ZmianaFlagi = Not (Form1.konf.VBool5 = ch_flagi.Checked)
        ZmianaMagSrc = Form1.konf.VBool9 <> IIf(cmb_MagazynSrc.SelectedIndex = 0, True, False)


        Form1.konf.VBool1 = IIf(cmb_sfera.SelectedIndex = 0, True, False)
        Form1.konf.VBool2 = IIf(cmb_uwagi.SelectedIndex = 0, True, False)

        ' Only index 1 maps to False, so any other index, including -1 with nothing selected,
        ' stores True.
        Form1.konf.VBool3 = IIf(cmb_grupuj_towary.SelectedIndex = 1, False, True)
        Form1.konf.VBool4 = ch_ZapisEdycjaSer.Checked
        Form1.konf.VBool5 = ch_flagi.Checked
        Form1.konf.VBool6 = ch_ZapisEdycjaPoj.Checked
        Form1.konf.VBool7 = ch_mm.Checked
        Form1.konf.VBool8 = ch_roznicowe_numer.Checked
        Form1.konf.VBool9 = IIf(cmb_MagazynSrc.SelectedIndex = 0, True, False)
        ' VStr1 holds flag text only when flags are enabled and a real flag is picked, because
        ' index 0 is the placeholder item.
        If ch_flagi.Checked Then
            If cmb_flaga.SelectedIndex = 0 Then
                Form1.konf.VStr1 = ""
            Else
                Form1.konf.VStr1 = cmb_flaga.Text.Trim()
            End If
        Else
            Form1.konf.VStr1 = ""
        End If

        Form1.konf.VInt1 = cmb_DokDomyslny.SelectedIndex
        Form1.konf.VInt2 = cmb_DokDomyslny_src.SelectedIndex

        ' Item 0 is the placeholder, so the row index is shifted by one; for example,
        ' SelectedIndex 3 reads row 2 of DtMagazyn.
        If cmb_MagDomyslny_dst.SelectedIndex > 0 Then
            Form1.konf.VInt3 = Form1.DtMagazyn.Rows(cmb_MagDomyslny_dst.SelectedIndex - 1).Item("mag_id")
        Else
            Form1.konf.VInt3 = 0
        End If

        Form1.konf.VInt4 = cmb_grupuj_towary.SelectedIndex
        Form1.konf.VInt5 = cmb_przepiszDoPozycjiNr.SelectedIndex
        Form1.konf.VInt6 = cmb_NumeryZamowien.SelectedIndex
        ' The form closes only after the configuration has been written.
        Form1.konf.WriteConfig(Nothing, Nothing)
        Me.Close()
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        ZmianaFlagi = False
        ZmianaMagSrc = False
        Me.Close()
    End Sub

    Private Sub fm_konfiguracja_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim i As Integer
        Dim Index, IndexMagazynu As Integer
        Dim worktable As DataTable = New DataTable
        ZmianaFlagi = False
        ZmianaMagSrc = False
        cmb_sfera.SelectedIndex = IIf(Form1.konf.VBool1 = True, 0, 1)
        cmb_uwagi.SelectedIndex = IIf(Form1.konf.VBool2 = True, 0, 1)

        cmb_grupuj_towary.SelectedIndex = Form1.konf.VInt4

        ' A stored value outside 0 to 5 falls back to 0.
        cmb_NumeryZamowien.SelectedIndex = If((Form1.konf.VInt6 < 0) OrElse (Form1.konf.VInt6 > 5), 0, Form1.konf.VInt6)
        ch_ZapisEdycjaSer.Checked = Form1.konf.VBool4

        ch_ZapisEdycjaPoj.Checked = Form1.konf.VBool6
        ch_flagi.Checked = Form1.konf.VBool5
        ch_mm.Checked = Form1.konf.VBool7
        ch_roznicowe_numer.Checked = Form1.konf.VBool8
        cmb_MagazynSrc.SelectedIndex = IIf(Form1.konf.VBool9 = True, 0, 1)


        cmb_flaga.Items.Clear()
        cmb_flaga.Items.Add("Nie oznaczaj falgą")
        cmb_flaga.SelectedIndex = 0

        ' If the query fails, only the placeholder remains, and it stays selected.
        If Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, worktable, "SELECT DISTINCT flg_Text FROM dbo.fl__Flagi WHERE flg_Text<>'' ORDER BY flg_Text", "Błąd odczytu flag", Nothing, 1500, Nothing) Then
            For i = 0 To worktable.Rows.Count - 1
                cmb_flaga.Items.Add(worktable.Rows(i).Item("flg_Text"))
                ' The match ignores case and applies only when flags are enabled; if several rows
                ' match, the last one wins.
                If (Form1.konf.VBool5 And (Not String.IsNullOrEmpty(Form1.konf.VStr1)) And (worktable.Rows(i).Item("flg_Text").ToString.ToUpper = Form1.konf.VStr1.ToUpper)) Then
                    cmb_flaga.SelectedIndex = i + 1
                End If
            Next
        End If


        Index = If(Form1.konf.VInt1 >= 0, Form1.konf.VInt1, 0)
        cmb_DokDomyslny.SelectedIndex = Index
        Index = If(Form1.konf.VInt2 >= 0, Form1.konf.VInt2, 0)
        cmb_DokDomyslny_src.SelectedIndex = Index
        cmb_MagDomyslny_dst.Items.Clear()
        cmb_MagDomyslny_dst.Items.Add("Taki sam jak źródłowy")
        IndexMagazynu = -1
        ' A negative VInt3 is compared as 0.
        For i = 0 To Form1.DtMagazyn.Rows.Count - 1
            cmb_MagDomyslny_dst.Items.Add(Form1.DtMagazyn.Rows(i)("mag_nazwa"))
            ' If no warehouse matches, IndexMagazynu stays -1 and item 0 is selected.
            If Form1.DtMagazyn.Rows(i).Item("mag_id") = If(Form1.konf.VInt3 >= 0, Form1.konf.VInt3, 0) Then IndexMagazynu = i + 1
        Next

        cmb_MagDomyslny_dst.SelectedIndex = If(IndexMagazynu = -1, 0, IndexMagazynu)
        ' A stored value outside 0 to 6 falls back to 0.
        cmb_przepiszDoPozycjiNr.SelectedIndex = If((Form1.konf.VInt5 >= 0) AndAlso (Form1.konf.VInt5 < 7), Form1.konf.VInt5, 0)

    End Sub

    Private Sub ch_flagi_CheckedChanged(sender As Object, e As EventArgs) Handles ch_flagi.CheckedChanged
        ' Load assigns ch_flagi.Checked, which fires this handler when the value changes.
        If ch_flagi.Checked Then
            tx_flaga.Enabled = True
            cmb_flaga.Enabled = True
        Else
            tx_flaga.Enabled = False
            cmb_flaga.Enabled = False
        End If

    End Sub
End Class
