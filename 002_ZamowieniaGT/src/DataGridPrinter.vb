Imports System.Drawing.Printing

''' <summary>
''' Wydruk widocznych kolumn i wierszy DataGridView z tytułem.
''' </summary>
Public Class DataGridPrinter
    Public TitleForeColor As Color = Color.Black
    Public TitleFont As Font
    Public CenterOnPage As Boolean = False
    Public Title As String = ""
    Public ProgressBar As ProgressBar

    Public Sub New(Grid As DataGridView)
        Throw New NotImplementedException("DataGridPrinter – issue 6")
    End Sub
    Public Sub SetPageSettings(Poziomo As Boolean)
        Throw New NotImplementedException("DataGridPrinter – issue 6")
    End Sub
    Public Sub Print(Akcja As PrintAction)
        Throw New NotImplementedException("DataGridPrinter – issue 6")
    End Sub
End Class
