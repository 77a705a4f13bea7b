''' <summary>
''' Okno "O programie": nazwa programu, wersja i nazwa licencji (z Form1).
''' </summary>
Public Class fm_about
    Inherits Form

    Public lb_Program As New Label With {.Font = New Font("Arial", 11, FontStyle.Bold), .Location = New Point(12, 12), .AutoSize = True}
    Public lb_Wersja As New Label With {.Location = New Point(12, 42), .AutoSize = True}
    Public lb_Licencja As New Label With {.Location = New Point(12, 64), .AutoSize = True}
    ''' <summary>
    ''' DialogResult.OK closes the form only when it was opened with ShowDialog. After Show,
    ''' clicking OK, or pressing Enter or Esc (it is also AcceptButton and CancelButton), only sets
    ''' the form's DialogResult, and the window stays open.
    ''' </summary>
    Public bt_OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "O programie"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Controls.AddRange({lb_Program, lb_Wersja, lb_Licencja, bt_OK})
        AcceptButton = bt_OK
        CancelButton = bt_OK
    End Sub

    ''' <summary>Modalnie = ShowDialog, inaczej Show; Opcja nieużywana przez program.</summary>
    Public Sub init(Opcja As Boolean, Modalnie As Boolean)
        lb_Program.Text = Form1.Reg_Proj
        lb_Wersja.Text = "Wersja: " & Form1.Reg_Proj_Wersja
        lb_Licencja.Text = "Licencja: " & Form1.licNazwa
        ' Width is at least 360 px, or the bold program name's width plus 12 px on each side if
        ' that is wider: a 400 px name gives 424. This must follow the label texts because
        ' PreferredWidth depends on them.
        ClientSize = New Size(Math.Max(360, lb_Program.PreferredWidth + 24), 130)
        bt_OK.Location = New Point(ClientSize.Width - bt_OK.Width - 12, 94)
        If Modalnie Then ShowDialog() Else Show()
    End Sub
End Class
