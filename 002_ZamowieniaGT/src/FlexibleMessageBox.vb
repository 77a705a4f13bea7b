Namespace JR.Utils.GUI.Forms
    ''' <summary>
    ''' Okno komunikatu ze znacznikami: &lt;c&gt; wyśrodkowanie wiersza, &lt;b&gt;…&lt;/b&gt; pogrubienie, &lt;cr&gt; nowy wiersz.
    ''' </summary>
    Public Class FlexibleMessageBox
        Public Shared Function Show(Tekst As String, Optional Tytul As String = "", Optional Przyciski As MessageBoxButtons = MessageBoxButtons.OK, Optional Ikona As MessageBoxIcon = MessageBoxIcon.None, Optional DomyslnyPrzycisk As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Throw New NotImplementedException("FlexibleMessageBox – issue 6")
        End Function
    End Class
End Namespace
