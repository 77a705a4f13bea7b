Imports System.Reflection


''' <summary>
''' Uruchamia testy oznaczone &lt;Fact&gt; po kolei w wątku STA (WinForms pod Mono ma jeden wątek UI)
''' i kończy linią "N passed, N failed".
''' </summary>
Public Module Uruchom

    <STAThread>
    Public Function Main(args As String()) As Integer
        Dim ok As Integer = 0, zle As Integer = 0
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
        Srodowisko.Zatrzymaj()
        Console.WriteLine(ok & " passed, " & zle & " failed")
        Return If(zle = 0 AndAlso ok > 0, 0, 1)
    End Function

End Module
