Imports System.IO
Imports System.Net

Namespace Global.Wspolne_RALSAZA

    ''' <summary>
    ''' Nowa wersja programu. Plik wersji (XML) pod adresem Url, np.:
    ''' &lt;Wersje&gt;&lt;Program Nazwa="Zamówienia_GT" Wersja="407" Plik="ZamowieniaGT_407.exe"/&gt;&lt;/Wersje&gt;
    ''' Plik - adres pliku aktualizacji (względny do Url lub pełny). Bez połączenia: brak informacji o wersji.
    ''' </summary>
    Public Class UpdateProgramVersion
        ''' <summary>True gdy odczytano plik wersji.</summary>
        Public UpdateInfoVersion As Boolean = False
        ''' <summary>
        ''' Stays -1 until a version file is read; JestNowaWersja compares it with UBiezacaWersja.
        ''' </summary>
        Public NewProgramVersion As Integer = -1
        Private UBiezacaWersja As Integer
        ''' <summary>
        ''' Init sets UPlik and DownloadUpdateFiles sets UPobrany, so UpdateMainProgram only works
        ''' after a successful download.
        ''' </summary>
        Private UPlik, UPobrany As String
        ''' <summary>
        ''' WithEvents, so UObraz_Click follows whichever PictureBox is assigned here.
        ''' </summary>
        Private WithEvents UObraz As PictureBox

        Public Sub New(Optional ByVal Url As String = "", Optional ByVal NazwaProgramu As String = "", Optional ByVal ProgramNumer As Integer = -1)
        End Sub

        ''' <summary>Odczytuje plik wersji i pokazuje ObrazNowaWersja, gdy jest nowsza wersja niż BiezacaWersja.</summary>
        Public Sub Init(ByVal Url As String, ByVal NazwaProgramu As String, ByVal ProgramNumer As Integer, ByVal Sprawdzaj As Boolean, ByVal Menu As ToolStripMenuItem, ByVal MenuNowaWersja As ToolStripItem,
                        ByVal ObrazNowaWersja As PictureBox, ByVal Tip As ToolTip, ByVal MinWersja As Integer, ByVal BiezacaWersja As Integer, ByVal Produkt As String, ByVal Okno As Form)
            UBiezacaWersja = BiezacaWersja
            ' Cleared on every call, so a skipped or failed check leaves no old version behind and
            ' the picture gets hidden.
            UpdateInfoVersion = False : NewProgramVersion = -1
            If Sprawdzaj AndAlso Not String.IsNullOrEmpty(Url) Then
                Try
                    Dim req = WebRequest.Create(Url)
                    ' Gives up after 5 seconds.
                    req.Timeout = 5000
                    Using odp = req.GetResponse(), st = odp.GetResponseStream()
                        ' First throws when no Program element has the given Nazwa. That throw is
                        ' caught below and leaves UpdateInfoVersion False.
                        Dim p = XDocument.Load(st).Descendants("Program").First(Function(e) CStr(e.Attribute("Nazwa")) = NazwaProgramu)
                        ' A bare file name in Plik resolves to the folder of the version file; an
                        ' absolute address is kept as it is.
                        UPlik = New Uri(New Uri(Url), CStr(p.Attribute("Plik"))).AbsoluteUri
                        NewProgramVersion = CInt(p.Attribute("Wersja"))
                        ' Set last, so a missing or non-numeric Wersja throws before this line and
                        ' the version info does not count.
                        UpdateInfoVersion = True
                    End Using
                Catch ex As Exception
                End Try
            End If
            ' Runs even when the check was skipped or failed, so the picture is hidden in those
            ' cases.
            SetUpPictureNewVersion(ObrazNowaWersja)
        End Sub

        Private ReadOnly Property JestNowaWersja As Boolean
            Get
                ' Example: current version 406 and file version 407 give True; 407 against 407
                ' gives False.
                Return UpdateInfoVersion AndAlso NewProgramVersion > UBiezacaWersja
            End Get
        End Property

        ''' <summary>Obraz nowej wersji widoczny tylko gdy jest nowsza wersja; kliknięcie proponuje aktualizację.</summary>
        Public Sub SetUpPictureNewVersion(Optional ByVal ObrazNowaWersja As PictureBox = Nothing)
            ' Called without an argument, it keeps the earlier picture and only refreshes its
            ' visibility.
            If ObrazNowaWersja IsNot Nothing Then UObraz = ObrazNowaWersja
            If UObraz IsNot Nothing Then UObraz.Visible = JestNowaWersja
        End Sub

        Private Sub UObraz_Click(sender As Object, e As EventArgs) Handles UObraz.Click
            ' The number is divided by 100, so 407 is shown as 4.07, with the decimal separator of
            ' the current culture.
            If MsgBox("Dostępna jest nowa wersja programu (" & (NewProgramVersion / 100).ToString("0.00") & "). Pobrać i uruchomić aktualizację ?",
                      MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Nowa wersja programu") <> MsgBoxResult.Yes Then Exit Sub
            If Not DownloadUpdateFiles() Then
                blad("Błąd pobrania nowej wersji programu")
            ElseIf Not UpdateMainProgram() Then
                blad("Błąd aktualizacji programu")
            Else
                ' The program exits only after both the download and the start succeeded.
                Application.Exit()
            End If
        End Sub

        ''' <summary>Pobiera plik aktualizacji do Katalog (domyślnie katalog tymczasowy).</summary>
        Public Function DownloadUpdateFiles(Optional ByVal Katalog As String = "", Optional ByVal Plik As String = "", Optional ByVal Postep As ProgressBar = Nothing) As Boolean
            ' Without version info, no update file address has been read.
            If Not UpdateInfoVersion Then Return False
            Try
                ' Defaults are the temp folder and the file name taken from the update address's
                ' path.
                Dim cel = Path.Combine(If(Katalog = "", Path.GetTempPath(), Katalog), If(Plik = "", Path.GetFileName(New Uri(UPlik).LocalPath), Plik))
                Using wc As New WebClient()
                    wc.DownloadFile(UPlik, cel)
                End Using
                ' Remembered only after the download finished without an exception.
                UPobrany = cel
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Uruchamia pobrany plik aktualizacji.</summary>
        Public Function UpdateMainProgram(Optional ByVal Argumenty As String = "") As Boolean
            Try
                ' False when nothing was downloaded or the file no longer exists.
                If String.IsNullOrEmpty(UPobrany) OrElse Not File.Exists(UPobrany) Then Return False
                Process.Start(UPobrany, Argumenty)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
