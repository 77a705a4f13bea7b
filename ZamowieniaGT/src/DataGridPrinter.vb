Imports System.Drawing.Printing

''' <summary>
''' Wydruk widocznych kolumn i wierszy DataGridView z tytułem na pierwszej stronie i nagłówkiem
''' kolumn na każdej; kolumny zwężane do szerokości strony.
''' </summary>
Public Class DataGridPrinter
    ''' <summary>
    ''' These settings are read when the pages are drawn. If TitleFont is Nothing, the bold grid
    ''' font is used for the title.
    ''' </summary>
    Public TitleForeColor As Color = Color.Black
    Public TitleFont As Font
    Public CenterOnPage As Boolean = False
    Public Title As String = ""
    Public ProgressBar As ProgressBar

    Private ReadOnly Grid As DataGridView
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below bind to BeginPrint and PrintPage.
    ''' </summary>
    Private WithEvents Dok As New PrintDocument
    Private Kolumny As List(Of DataGridViewColumn)
    Private Wiersze As List(Of DataGridViewRow)
    ''' <summary>
    ''' iWiersz is the index of the next row to print, and it carries over from one page to the
    ''' next.
    ''' </summary>
    Private iWiersz As Integer

    Public Sub New(Grid As DataGridView)
        Me.Grid = Grid
        Dok.DocumentName = "Lista"
    End Sub

    ''' <summary>Marginesy 1,5 cm; Poziomo = strona pozioma.</summary>
    Public Sub SetPageSettings(Poziomo As Boolean)
        Dok.DefaultPageSettings.Landscape = Poziomo
        ' 59 hundredths of an inch is about 1.5 cm on every side. Without this call the document's
        ' default margins apply.
        Dok.DefaultPageSettings.Margins = New Margins(59, 59, 59, 59)
    End Sub

    Public Sub Print(Akcja As PrintAction)
        Try
            ' The preview renders through the same BeginPrint and PrintPage events as real
            ' printing. Errors from the dialogs or from printing are reported through blad.
            If Akcja = PrintAction.PrintToPreview Then
                Using pp As New PrintPreviewDialog With {.Document = Dok, .Width = 900, .Height = 700}
                    pp.ShowDialog()
                End Using
            Else
                Using pd As New PrintDialog With {.Document = Dok, .UseEXDialog = True}
                    If pd.ShowDialog() = DialogResult.OK Then Dok.Print()
                End Using
            End If
        Catch ex As Exception
            blad("Błąd wydruku listy", ex)
        End Try
    End Sub

    ''' <summary>
    ''' BeginPrint runs at the start of every preview or print run, so taking the snapshot and
    ''' resetting iWiersz here lets one object preview and then print. Hidden columns and rows and
    ''' the new-row placeholder are excluded, and columns follow their on-screen order.
    ''' </summary>
    Private Sub Dok_BeginPrint(sender As Object, e As PrintEventArgs) Handles Dok.BeginPrint
        Kolumny = Grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList
        Wiersze = Grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible AndAlso Not r.IsNewRow).ToList
        iWiersz = 0
        ' The Maximum is kept at 1 or more even when the grid has no rows.
        If ProgressBar IsNot Nothing Then ProgressBar.Maximum = Math.Max(Wiersze.Count, 1) : ProgressBar.Value = 0
    End Sub

    Private Sub Dok_PrintPage(sender As Object, e As PrintPageEventArgs) Handles Dok.PrintPage
        Dim g As Graphics = e.Graphics
        ' Mono na stronie drukarki (nie w podglądzie) stawia tekst w jednostkach Display tak, jakby były punktami,
        ' poza prostokątem, który go obcina: strona w punktach przeskalowana do setnych części cala, jak linie.
        Dim monoDrukarka As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not Dok.PrintController.IsPreview
        ' Under Mono this maps 100 hundredths of an inch onto 72 points, the factor 0.72, so the
        ' text lines up with the rectangles.
        If monoDrukarka Then g.PageUnit = GraphicsUnit.Point : g.ScaleTransform(0.72F, 0.72F)
        ' Under Mono on a printer, font height is taken at 100 dpi to match hundredths of an inch.
        ' Otherwise it is taken from the page Graphics.
        Dim Wysokosc = Function(ft As Font) If(monoDrukarka, ft.GetHeight(100.0F), ft.GetHeight(g))
        Dim m As Rectangle = e.MarginBounds
        Dim f As Font = Grid.Font
        Dim fb As New Font(f, FontStyle.Bold)
        Dim h As Single = Wysokosc(f) + 4
        Dim y As Single = m.Top
        Dim szer As Single = Kolumny.Sum(Function(c) c.Width)
        ' Columns are only ever shrunk, never widened. For example, columns totalling 1000 units
        ' on a 650-wide margin area give a skala of 0.65.
        Dim skala As Single = If(szer > m.Width, m.Width / szer, 1)
        ' Centering applies only when the table is narrower than the margin area.
        Dim x0 As Single = If(CenterOnPage AndAlso szer < m.Width, m.Left + (m.Width - szer) / 2, m.Left)
        Dim sf As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap, .LineAlignment = StringAlignment.Center}

        ' The title is drawn while no row has been printed yet, which is normally only the first
        ' page.
        If iWiersz = 0 AndAlso Title <> "" Then
            Dim ft As Font = If(TitleFont, fb)
            Using b As New SolidBrush(TitleForeColor)
                g.DrawString(Title, ft, b, New RectangleF(m.Left, y, m.Width, Wysokosc(ft) * 2), New StringFormat With {.Alignment = StringAlignment.Center})
            End Using
            ' The position advances by the title's measured, wrapped height, not by the two-line
            ' rectangle it was drawn in.
            y += g.MeasureString(Title, ft, m.Width).Height + 8
        End If

        ' Nagłówek kolumn
        Dim x As Single = x0
        ' The column header is repeated on every page.
        For Each c As DataGridViewColumn In Kolumny
            Dim r As New RectangleF(x, y, c.Width * skala, h)
            g.FillRectangle(Brushes.Gainsboro, r)
            g.DrawRectangle(Pens.Gray, r.X, r.Y, r.Width, r.Height)
            g.DrawString(c.HeaderText, fb, Brushes.Black, r, sf)
            x += r.Width
        Next
        y += h

        ' Rows are printed while a whole row still fits above the bottom margin.
        Do While iWiersz < Wiersze.Count AndAlso y + h <= m.Bottom
            x = x0
            For Each c As DataGridViewColumn In Kolumny
                Dim r As New RectangleF(x, y, c.Width * skala, h)
                ' c.Index selects the cell of that column, whatever its display position.
                Dim w As Object = Wiersze(iWiersz).Cells(c.Index).FormattedValue
                g.DrawRectangle(Pens.Gray, r.X, r.Y, r.Width, r.Height)
                If TypeOf w Is Image Then
                    Dim im As Image = CType(w, Image)
                    ' The image is drawn at its own size, or squeezed to fit inside the 1-unit
                    ' cell border when it is larger.
                    g.DrawImage(im, r.X + 1, r.Y + 1, Math.Min(im.Width, r.Width - 2), Math.Min(im.Height, r.Height - 2))
                Else
                    ' pola wyboru jako "X"
                    Dim t As String = If(TypeOf w Is Boolean, If(CBool(w), "X", ""), If(TypeOf w Is CheckState, If(CType(w, CheckState) = CheckState.Checked, "X", ""), Convert.ToString(w)))
                    g.DrawString(t, f, Brushes.Black, r, sf)
                End If
                x += r.Width
            Next
            y += h
            iWiersz += 1
            If ProgressBar IsNot Nothing Then ProgressBar.Value = iWiersz
        Loop
        ' Another page is requested as long as rows remain.
        e.HasMorePages = iWiersz < Wiersze.Count
        fb.Dispose()
    End Sub
End Class
