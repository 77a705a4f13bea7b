' Declares the shared and per-instance state of a Windows Forms window, whose other partial parts
' supply the controls and logic: license and update objects, version and licensing settings,
' lookup tables, filter menus and the documents being handled. Shared members are one copy for the
' whole process, so every instance of the form reads and writes the same data. The combo menus,
' document references and filter text belong to each instance. The constructor only builds the
' controls, and Dispose releases the component container before the base form.
Imports Wspolne_RALSAZA
Imports System.Data.SqlClient
Imports InsERT
Imports System.Xml
Imports System.Runtime.Serialization.Formatters.Binary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container the designer fills with non-control components; it stays Nothing when there are
    ''' none, which Dispose checks before using it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ZaznaczWybraneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdznaczWybraneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZaznaczWszystkieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdznaczWszystkieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lk_Zaznacz As System.Windows.Forms.LinkLabel
    Friend WithEvents CMnu_Zaznacz As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ZaznaczWybraneToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdznaczZaznaczoneToolStrip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZaznaczWszystkieToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdznaczWszystkieToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lk_F8_szukaj As System.Windows.Forms.LinkLabel
    Friend WithEvents OdwróćWybraneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdwróćWszystkieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdwróćWybraneToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdwróćWszystkieToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lb_Rezerwacja As System.Windows.Forms.Label
    Friend WithEvents lk_Rezerwacja As System.Windows.Forms.LinkLabel
    Friend WithEvents pic_nowaWersja As System.Windows.Forms.PictureBox
    Friend WithEvents bt_ZrealizujSeryjnie As System.Windows.Forms.Button
    Friend WithEvents MnuPoprawDok As System.Windows.Forms.ToolStripMenuItem

    Public Const Reg_Proj As String = "Zamówienia GT - Przekształcanie dokumentów"
    Public Const Reg_Proj_XML As String = "Zamówienia_GT"

    Public Shared ProgramNumer As Byte = 9
    ''' <summary>
    ''' Built while instance fields initialize. It reads the shared MinWersjaUprawenien, which
    ''' shared initialization has already set to 400 by then even though it is declared further
    ''' down.
    ''' </summary>
    Public LicInfo As New RALSAZALicense(ProgramNumer, MinWersjaUprawenien, PomocToolStripMenuItem, Nothing, -1)
    Public NowaWersja As New UpdateProgramVersion("", "", -1)
    Public Shared MinWersjaUprawenien As Integer = 400
    Public Shared Reg_Proj_Wersja_Int As Integer = 406
    Public Shared Reg_Proj_Wersja As String = "4.07 27.02.2022"
    Public Shared okNip As String = "111-11-11-111"
    Public Shared licNazwa As String = "Wersja Demonstracyjna"
    Public Shared Demo As Boolean = False
    Public Shared DemoData As Date
    Public Shared Licencja_Numer As Integer = 0
    Public Shared RegPath As RegistryConfiguration
    Public Shared WersjaUprawenien As Integer = 400
    Public Shared SerwisInsert As Boolean = False
    Public Shared Login_Serwis As String = ""
    Public Shared WersjaDoPisania As Boolean = False
    Friend Shared ComRun As Boolean = False
    ''' <summary>
    ''' One DataTable per kind of lookup, shared by all form instances, so filling or clearing one
    ''' in any instance changes what every instance sees.
    ''' </summary>
    Friend Shared DtMagazyn As New DataTable
    Friend Shared DTDok As New DataTable
    Friend Shared DtKategoria As New DataTable
    Friend Shared DtFlagi As New DataTable
    ''' <summary>
    ''' The numbers are upper bounds, so FlagaImage holds 101 bitmaps (0 to 100). StatusImage holds
    ''' 11 (0 to 10), matching the 11 entries of StatusTxt, and RezerwacjaImage holds 2, matching
    ''' the 2 entries of StatusRezTxt.
    ''' </summary>
    Public Shared FlagaImage(100) As Bitmap
    Public Shared StatusImage(10) As Bitmap
    Public Shared RezerwacjaImage(1) As Bitmap

    Public Const Reg_Proj_Update_Url As String = "https://updates.example/dane/AktualneWersje/ZamowieniaGT.xml"

    Public Const NIPLPC As String = "6710200705"

    Public Myconn As New StructBazaSQL_NonCOM
    Public PrgInit As Boolean = False

    Public Const GTWersjaMin As Short = 5700
    Public Const TxWersjaMin As String = "1.57"

    Public OSF As GT_SferaGT
    Public Shared konf As Konfiguracja_RALSAZA
    Private ReadOnly fmLogRes As New LogResult
    Public Shared Data_Waznosci_Hasla As Date
    Public Shared Liczba_Stanowisk As Integer
    Public Shared Haslo_Serwis As String
    Public Shared Master_Haslo_Serwis As String
    Friend GTOkres As New GT_WyborDaty
    ''' <summary>
    ''' Each ComboMenuBox is created per form instance, so two open forms keep separate filter
    ''' selections.
    ''' </summary>
    Friend cmbM_status As New ComboMenuBox
    Friend cmbM_terminowe As New ComboMenuBox
    Friend cmbM_Rezerwacja As New ComboMenuBox
    Friend cmbM_kategoria As New ComboMenuBox
    Friend cmbM_MagDst As New ComboMenuBox
    Friend cmbM_MagSrc As New ComboMenuBox
    Friend cmbM_rodzaj_src As New ComboMenuBox
    Friend cmbM_rodzaj As New ComboMenuBox
    Friend cmbM_flaga As New ComboMenuBox
    Friend cmbM_F8_Szukaj As New ComboMenuBox
    Friend opc_MagSrc As New Wybor_Opcji

    ''' <summary>
    ''' Index 0 is Nothing, so a lookup with 0 yields no text. Indexes 3 and 4 carry the same text,
    ''' so the text alone cannot tell those two codes apart.
    ''' </summary>
    Public StatusTxt() As String = {Nothing, "Wycofany", "Anulowany", "Odłożony", "Odłożony", "Niezrealizowe bez rezerw.", "Zrealizowane cześciowo", "Zrealizowane", "Zrealizowane z fakt. zal. cząstk.", "Zrealizowane fakt. zal. końcową", "Niezrealizowane z rezerw."}
    Public StatusRezTxt() As String = {"bez rezerwacji", "R - z rezerwacją"}

    Public RodzajDokTransakcjaVATSPrzed As New List(Of Integer)({131072, 131073, 131074, 262144, 720898, 1048576, 1048577, 1376256, 1376258, 4063232})
    Public DokumentyPLNBezVAT As New List(Of Integer)({589824, 655360, 720896, 786432, 851968})
    ''' <summary>
    ''' Sixteen codes indexed from 0. Code 11 occurs at indexes 6 and 7 and code 10 at indexes 11
    ''' and 12, so mapping a code back to an index is not unique, and Array.IndexOf returns the
    ''' first match.
    ''' </summary>
    Public src_dok_typ() As Byte = {16, 15, 2, 4, 21, 14, 11, 11, 13, 9, 1, 10, 10, 12, 62, 3}

    '0     16=zamówienie klienta 
    '1     15=zamówienie odbiorcy     
    '2     2=FK
    '3     4=FSZ
    '4     21=korekta FS

    Private oDok As SuDokument 'dokument Sfery (tworzony lub wyświetlany)
    Private oDokDst As SuDokument 'dokument docelowy realizacji seryjnej
    Private oPoz As SuPozycja 'pozycja dokumentu
    Private oDokReadOnly As Boolean
    Private WatekTrwa As Boolean = False

    'fitry na F8
    Public left_filtr_f8 As String = ""

    ''' <summary>
    ''' Instance field initializers, including LicInfo, NowaWersja and the combo menus, run before
    ''' this body, so those objects already exist when InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form dispose even if disposing the components throws. Components
        ' are released only on an explicit Dispose call, not when disposing is False.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
