Imports System.Reflection

''' <summary>
''' Uruchamia testy oznaczone &lt;Fact&gt; po kolei w wątku STA (WinForms pod Mono ma jeden wątek UI)
''' i kończy linią "N passed, N failed".
''' </summary>
Public Module Uruchom

    <STAThread>
    Public Function Main(args As String()) As Integer
        Dim ok As Integer = 0, zle As Integer = 0
        If args.Length = 2 AndAlso args(0) = "--dziecko" Then
            ' Podproces: jedna metoda "Klasa.Metoda"; End programu kończy proces.
            Dim n = args(1).Split("."c)
            Dim t0 As Type = GetType(Uruchom).Assembly.GetTypes().First(Function(x) x.Name = n(0))
            Dim m0 As MethodInfo = t0.GetMethod(n(1))
            m0.Invoke(If(m0.IsStatic, Nothing, Activator.CreateInstance(t0)), Nothing)
            Return 0
        End If
        Dim filtr As String = If(args.Length > 0, args(0), "")
        For Each t As Type In GetType(Uruchom).Assembly.GetTypes().OrderBy(Function(x) x.Name)
            For Each m As MethodInfo In t.GetMethods().Where(Function(x) x.GetCustomAttributes(GetType(FactAttribute), False).Any()).OrderBy(Function(x) x.MetadataToken)
                Dim nazwa As String = t.Name & "." & m.Name
                If filtr <> "" AndAlso Not nazwa.Contains(filtr) Then Continue For
                Try
                    m.Invoke(If(m.IsStatic, Nothing, Activator.CreateInstance(t)), Nothing)
                    ok += 1 : Console.WriteLine("PASS " & nazwa)
                Catch ex As TargetInvocationException
                    zle += 1 : Console.WriteLine("FAIL " & nazwa & ": " & ex.InnerException.ToString())
                End Try
            Next
        Next
        ' Okna zamknięte tutaj, nie przez finalizator Mono przy wyjściu (tam Dispose okna z właścicielem pada).
        For Each fm As Form In Application.OpenForms.Cast(Of Form).ToList() : fm.Dispose() : Next
        Srodowisko.Zatrzymaj()
        Console.WriteLine(ok & " passed, " & zle & " failed")
        Return If(zle = 0 AndAlso ok > 0, 0, 1)
    End Function

End Module
