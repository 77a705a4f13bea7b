Imports ZestManLib

' Przykład części Subiekta GT przy zestawieniu własnym: tworzy wtyczkę (ZestManLib.dll obok, z programem)
' po ProgId i woła Wykonaj z połączeniem bazy demo, operatorem i magazynem.
' Argumenty: serwer, baza, login, hasło, id operatora, id magazynu.
Public Module HostZestawienia

    ''' <summary>Połączenie ADO hosta – wtyczka czyta z niego tylko ConnectionString.</summary>
    Public Class PolaczenieAdo
        Public Property ConnectionString As String
    End Class

    Public Class DaneZestawienia
        Implements IZestawienieComDane
        ''' <summary>
        ''' Connection returns this object, and the plugin reads its ConnectionString by late
        ''' binding (CallByName), so only that property's name and value matter.
        ''' </summary>
        Public Polaczenie As New PolaczenieAdo
        Public OperatorId As String
        Public Magazyn As Integer

        Public ReadOnly Property Connection As Object Implements IZestawienieComDane.Connection
            Get
                Return Polaczenie
            End Get
        End Property
        Public ReadOnly Property Program As Integer Implements IZestawienieComDane.Program
            Get
                Return ZestawienieZamowieniaGT.ProgramSubiektGT
            End Get
        End Property
        Public ReadOnly Property WersjaBazyDanych As String Implements IZestawienieComDane.WersjaBazyDanych
            Get
                Return ""
            End Get
        End Property
        Public ReadOnly Property PersonelIdentyfikator As String Implements IZestawienieComDane.PersonelIdentyfikator
            Get
                Return OperatorId
            End Get
        End Property
        Public ReadOnly Property MagazynId As Integer Implements IZestawienieComDane.MagazynId
            Get
                Return Magazyn
            End Get
        End Property
    End Class

    Function Main(args As String()) As Integer
        ' a(i, d) gives the i-th argument, or d when fewer arguments were passed; with no
        ' arguments, a(4, "2") yields "2".
        Dim a = Function(i As Integer, d As String) If(args.Length > i, args(i), d)
        ' CreateObject resolves the ProgId through COM registration, so ZestManLib must be
        ' registered for this to work.
        Dim wtyczka As IZestawienieWlasne = CType(CreateObject("ZestManLib.ZamowieniaGT"), IZestawienieWlasne)
        Console.WriteLine(wtyczka.Nazwa & " – " & wtyczka.Opis)
        Dim dane As New DaneZestawienia With {.OperatorId = a(4, "2"), .Magazyn = CInt(a(5, "3"))}
        ' Wykonaj parses this with DbConnectionStringBuilder. Data Source, Initial Catalog, User
        ' ID and Password become the environment variables, and with no Integrated Security key
        ' ZGT_COM_WINAUTH is "0". Provider and Persist Security Info are not passed on.
        dane.Polaczenie.ConnectionString = "Provider=SQLOLEDB.1;Persist Security Info=True;Data Source=" & a(0, "127.0.0.1,1433") & ";Initial Catalog=" & a(1, "SubiektDemo") & ";User ID=" & a(2, "sa") & ";Password=" & a(3, "Demo1234")
        wtyczka.Wykonaj(dane)
        ' Proces is not part of the interface, so the object is cast to the class. Waiting lets
        ' the host return ZamowieniaGT.exe's exit code as its own.
        CType(wtyczka, ZestawienieZamowieniaGT).Proces.WaitForExit()
        Return CType(wtyczka, ZestawienieZamowieniaGT).Proces.ExitCode
    End Function

End Module
