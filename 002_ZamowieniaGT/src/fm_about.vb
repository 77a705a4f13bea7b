''' <summary>
''' Okno "O programie".
''' </summary>
Public Class fm_about
    Inherits Form

    Public Sub init(Opcja As Boolean, Modalnie As Boolean)
        Throw New NotImplementedException("fm_about – issue 6")
    End Sub
End Class
