' Stand-in for WMI's "SELECT * FROM Win32_Printer" (System.Management): the printers Mono knows through CUPS.

Public Class WqlObjectQuery
    Public Sub New(query As String)
    End Sub
End Class

Public Class ManagementObjectSearcher
    ''' <summary>
    ''' Ignores the query, unlike System.Management, which runs it; this stub always returns the
    ''' installed printers.
    ''' </summary>
    Public Sub New(query As WqlObjectQuery)
    End Sub

    ''' <summary>Zainstalowane drukarki: Name i Default (drukarka domyślna).</summary>
    Public Function [Get]() As List(Of ManagementObject)
        Dim Domyslna As String = New PrinterSettings().PrinterName
        Dim Drukarki As New List(Of ManagementObject)
        For Each Nazwa As String In PrinterSettings.InstalledPrinters
            Drukarki.Add(New ManagementObject(Nazwa, Nazwa = Domyslna))
        Next
        Return Drukarki
    End Function
End Class

Public Class ManagementObject
    Private ReadOnly Wlasciwosci As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(nazwa As String, domyslna As Boolean)
        Wlasciwosci("Name") = nazwa
        Wlasciwosci("Default") = domyslna
    End Sub

    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return Wlasciwosci(propertyName)
        End Get
    End Property
End Class
