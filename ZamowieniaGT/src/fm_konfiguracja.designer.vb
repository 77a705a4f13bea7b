<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_konfiguracja))
        Me.bt_zapisz = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.cmb_sfera = New System.Windows.Forms.ComboBox()
        Me.lb_sfera = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmb_uwagi = New System.Windows.Forms.ComboBox()
        Me.cmb_DokDomyslny = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmb_grupuj_towary = New System.Windows.Forms.ComboBox()
        Me.cmb_NumeryZamowien = New System.Windows.Forms.ComboBox()
        Me.lb_NumeryZamowien = New System.Windows.Forms.Label()
        Me.cmb_DokDomyslny_src = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmb_MagDomyslny_dst = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ch_flagi = New System.Windows.Forms.CheckBox()
        Me.tx_flaga = New System.Windows.Forms.TextBox()
        Me.cmb_flaga = New System.Windows.Forms.ComboBox()
        Me.ch_mm = New System.Windows.Forms.CheckBox()
        Me.ch_roznicowe_numer = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmb_przepiszDoPozycjiNr = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lb_MagazynSrc = New System.Windows.Forms.Label()
        Me.cmb_MagazynSrc = New System.Windows.Forms.ComboBox()
        Me.ch_ZapisEdycjaPoj = New System.Windows.Forms.CheckBox()
        Me.ch_ZapisEdycjaSer = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'bt_zapisz
        '
        Me.bt_zapisz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_zapisz.ImageKey = "Save.ico"
        Me.bt_zapisz.ImageList = Me.ImageList1
        Me.bt_zapisz.Location = New System.Drawing.Point(382, 457)
        Me.bt_zapisz.Name = "bt_zapisz"
        Me.bt_zapisz.Size = New System.Drawing.Size(100, 25)
        Me.bt_zapisz.TabIndex = 26
        Me.bt_zapisz.Text = "&Zapisz"
        Me.bt_zapisz.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Add_16x16.png")
        Me.ImageList1.Images.SetKeyName(1, "bar_chart.png")
        Me.ImageList1.Images.SetKeyName(2, "Check_16x16.png")
        Me.ImageList1.Images.SetKeyName(3, "cle a molette.png")
        Me.ImageList1.Images.SetKeyName(4, "Column-Chart-icon.png")
        Me.ImageList1.Images.SetKeyName(5, "Copy v2_16x16.png")
        Me.ImageList1.Images.SetKeyName(6, "Delete_16x16.png")
        Me.ImageList1.Images.SetKeyName(7, "fichier images BMP .png")
        Me.ImageList1.Images.SetKeyName(8, "Find_16x16.png")
        Me.ImageList1.Images.SetKeyName(9, "fork-1-icon.png")
        Me.ImageList1.Images.SetKeyName(10, "icontexto-webdev-home-032x032.png")
        Me.ImageList1.Images.SetKeyName(11, "invoice.png")
        Me.ImageList1.Images.SetKeyName(12, "line_chart.png")
        Me.ImageList1.Images.SetKeyName(13, "Log Out_16x16.png")
        Me.ImageList1.Images.SetKeyName(14, "molecule1.ico")
        Me.ImageList1.Images.SetKeyName(15, "palet-02-icon.png")
        Me.ImageList1.Images.SetKeyName(16, "Save.ico")
        Me.ImageList1.Images.SetKeyName(17, "Strong box money.png")
        Me.ImageList1.Images.SetKeyName(18, "Strong box robbed.png")
        Me.ImageList1.Images.SetKeyName(19, "User_16x16.png")
        Me.ImageList1.Images.SetKeyName(20, "User_24x24.png")
        Me.ImageList1.Images.SetKeyName(21, "User_32x32.png")
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.ImageKey = "Delete_16x16.png"
        Me.bt_Anuluj.ImageList = Me.ImageList1
        Me.bt_Anuluj.Location = New System.Drawing.Point(507, 457)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(100, 25)
        Me.bt_Anuluj.TabIndex = 27
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'cmb_sfera
        '
        Me.cmb_sfera.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_sfera.FormattingEnabled = True
        Me.cmb_sfera.Items.AddRange(New Object() {"Minimalizuj użycie licencji Sfery - ważne w sieci komputerowej", "Wygodne użycie programu, nie przejmuj się licencjami Sfery"})
        Me.cmb_sfera.Location = New System.Drawing.Point(173, 66)
        Me.cmb_sfera.Name = "cmb_sfera"
        Me.cmb_sfera.Size = New System.Drawing.Size(434, 21)
        Me.cmb_sfera.TabIndex = 2
        '
        'lb_sfera
        '
        Me.lb_sfera.AutoSize = True
        Me.lb_sfera.Location = New System.Drawing.Point(12, 69)
        Me.lb_sfera.Name = "lb_sfera"
        Me.lb_sfera.Size = New System.Drawing.Size(77, 13)
        Me.lb_sfera.TabIndex = 1
        Me.lb_sfera.Text = "Licencje Sfery:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 123)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Uwagi:"
        '
        'cmb_uwagi
        '
        Me.cmb_uwagi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_uwagi.FormattingEnabled = True
        Me.cmb_uwagi.Items.AddRange(New Object() {"Przenoś uwagi z dokumentu źródłowego na docelowe", "Nie przenoś uwag z dokumentu źródłowego na docelowe"})
        Me.cmb_uwagi.Location = New System.Drawing.Point(173, 120)
        Me.cmb_uwagi.Name = "cmb_uwagi"
        Me.cmb_uwagi.Size = New System.Drawing.Size(434, 21)
        Me.cmb_uwagi.TabIndex = 4
        '
        'cmb_DokDomyslny
        '
        Me.cmb_DokDomyslny.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_DokDomyslny.FormattingEnabled = True
        Me.cmb_DokDomyslny.Items.AddRange(New Object() {"FS - Faktura sprzedaży", "RS - Rachunek sprzedaży", "PA - Paragon", "PAi - Paragon imienny", "WZ - Wydanie zewnętrzne", "WZv - Wydanie zewnętrzne z VAT", "RW - Rozchód wewnętrzny", "MM - Przesunięcie międzymagazynowe", "FZ - Faktura zakupu", "PZ - Przyjęcie zewnętrzne", "PZv - Przyjęcie zewnętrzne z VAT", "PW - Przychód wewnętrzny", "ZD - Zamówienie do dostawcy", "ZK - Zamówienie od klienta", "ZKzal - Zamówienie od klienta zaliczkowe", "FM - Faktura VAT Marża", "FSd - Faktura sprzedaży detaliczna", "FZr - Faktura Zakupu RR"})
        Me.cmb_DokDomyslny.Location = New System.Drawing.Point(173, 228)
        Me.cmb_DokDomyslny.Name = "cmb_DokDomyslny"
        Me.cmb_DokDomyslny.Size = New System.Drawing.Size(434, 21)
        Me.cmb_DokDomyslny.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 231)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(141, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Domyślny dokum. docelowy:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(224, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 25)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Konfiguracja"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 150)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Grupowanie towarów:"
        '
        'cmb_grupuj_towary
        '
        Me.cmb_grupuj_towary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_grupuj_towary.FormattingEnabled = True
        Me.cmb_grupuj_towary.Items.AddRange(New Object() {"Grupuj towary o tej samej cenie przed rabatem i tym samym rabacie", "Nie grupuj towarów", "Grupuj towary bez względu na cenę (po rabacie), uśrenia cenę"})
        Me.cmb_grupuj_towary.Location = New System.Drawing.Point(173, 147)
        Me.cmb_grupuj_towary.Name = "cmb_grupuj_towary"
        Me.cmb_grupuj_towary.Size = New System.Drawing.Size(434, 21)
        Me.cmb_grupuj_towary.TabIndex = 6
        '
        'cmb_NumeryZamowien
        '
        Me.cmb_NumeryZamowien.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_NumeryZamowien.FormattingEnabled = True
        Me.cmb_NumeryZamowien.Items.AddRange(New Object() {"Nie przenoś numerów zrealizowanych dokumentów do uwag", "Przenoś numery zrealizowanych dokumentów do uwag", "Przenieś nr/datę dokumentu źródłowego do uwag", "Przenieś nr/datę dokumentu źródłowego do uwag (tylko czysty numer i data)", "Przenieś datę dokumentu źródłowego do uwag", "Przenieś datę dokumentu źródłowego do uwag (tylko czysta data)"})
        Me.cmb_NumeryZamowien.Location = New System.Drawing.Point(173, 174)
        Me.cmb_NumeryZamowien.Name = "cmb_NumeryZamowien"
        Me.cmb_NumeryZamowien.Size = New System.Drawing.Size(434, 21)
        Me.cmb_NumeryZamowien.TabIndex = 8
        '
        'lb_NumeryZamowien
        '
        Me.lb_NumeryZamowien.AutoSize = True
        Me.lb_NumeryZamowien.Location = New System.Drawing.Point(12, 177)
        Me.lb_NumeryZamowien.Name = "lb_NumeryZamowien"
        Me.lb_NumeryZamowien.Size = New System.Drawing.Size(137, 13)
        Me.lb_NumeryZamowien.TabIndex = 7
        Me.lb_NumeryZamowien.Text = "Numery/Daty dokumentów:"
        '
        'cmb_DokDomyslny_src
        '
        Me.cmb_DokDomyslny_src.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_DokDomyslny_src.FormattingEnabled = True
        Me.cmb_DokDomyslny_src.Items.AddRange(New Object() {"ZK - Zamówienie od klienta", "ZD - Zamówienie do dostawcy", "FS - Faktura sprzedaży", "RS - Rachunek sprzedaży", "PA - Paragon", "ZW - Zwrot Paragonu", "WZ - Wydanie zewnętrzne", "WZ - Wydanie zewn. (bez dok. handl.)", "RW - Rozchód wewnętrzny", "MM - Przesunięcie międzymagazynowe", "FZ - Faktura zakupu", "PZ - Przyjęcie zewnętrzne", "PZ - Przyjęcie zewn. (bez dok. handl.)", "PW - Przychód wewnętrzny"})
        Me.cmb_DokDomyslny_src.Location = New System.Drawing.Point(172, 201)
        Me.cmb_DokDomyslny_src.Name = "cmb_DokDomyslny_src"
        Me.cmb_DokDomyslny_src.Size = New System.Drawing.Size(434, 21)
        Me.cmb_DokDomyslny_src.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 204)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(139, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Domyślny dokum. źródłowy:"
        '
        'cmb_MagDomyslny_dst
        '
        Me.cmb_MagDomyslny_dst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_MagDomyslny_dst.FormattingEnabled = True
        Me.cmb_MagDomyslny_dst.Location = New System.Drawing.Point(173, 255)
        Me.cmb_MagDomyslny_dst.Name = "cmb_MagDomyslny_dst"
        Me.cmb_MagDomyslny_dst.Size = New System.Drawing.Size(434, 21)
        Me.cmb_MagDomyslny_dst.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 258)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(129, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Domyślny mag. docelowy:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 323)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(263, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Przy rrealizuji dokumentu, po zapisie umożliwiaj edycję:"
        '
        'ch_flagi
        '
        Me.ch_flagi.AutoSize = True
        Me.ch_flagi.Location = New System.Drawing.Point(15, 403)
        Me.ch_flagi.Name = "ch_flagi"
        Me.ch_flagi.Size = New System.Drawing.Size(85, 17)
        Me.ch_flagi.TabIndex = 23
        Me.ch_flagi.Text = "Używaj Flagi"
        Me.ch_flagi.UseVisualStyleBackColor = True
        '
        'tx_flaga
        '
        Me.tx_flaga.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_flaga.Enabled = False
        Me.tx_flaga.Location = New System.Drawing.Point(22, 426)
        Me.tx_flaga.Multiline = True
        Me.tx_flaga.Name = "tx_flaga"
        Me.tx_flaga.ReadOnly = True
        Me.tx_flaga.Size = New System.Drawing.Size(129, 66)
        Me.tx_flaga.TabIndex = 24
        Me.tx_flaga.Text = "Oznacz zrealizowany " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dokument flagą. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "!!! Uwaga !!! wybrana flaga " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "musi istnieć dla danego " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "typu dokumetu"
        '
        'cmb_flaga
        '
        Me.cmb_flaga.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_flaga.Enabled = False
        Me.cmb_flaga.FormattingEnabled = True
        Me.cmb_flaga.Items.AddRange(New Object() {"Nie oznaczaj falgą"})
        Me.cmb_flaga.Location = New System.Drawing.Point(172, 423)
        Me.cmb_flaga.Name = "cmb_flaga"
        Me.cmb_flaga.Size = New System.Drawing.Size(435, 21)
        Me.cmb_flaga.TabIndex = 25
        '
        'ch_mm
        '
        Me.ch_mm.AutoSize = True
        Me.ch_mm.Location = New System.Drawing.Point(173, 347)
        Me.ch_mm.Name = "ch_mm"
        Me.ch_mm.Size = New System.Drawing.Size(338, 17)
        Me.ch_mm.TabIndex = 20
        Me.ch_mm.Text = "Twórz domyślnie dokument MM przy realizacji na innym magazynie"
        Me.ch_mm.UseVisualStyleBackColor = True
        '
        'ch_roznicowe_numer
        '
        Me.ch_roznicowe_numer.AutoSize = True
        Me.ch_roznicowe_numer.Location = New System.Drawing.Point(172, 370)
        Me.ch_roznicowe_numer.Name = "ch_roznicowe_numer"
        Me.ch_roznicowe_numer.Size = New System.Drawing.Size(426, 17)
        Me.ch_roznicowe_numer.TabIndex = 21
        Me.ch_roznicowe_numer.Text = "Zamówienia różnicowe twórz z tym samym numerem i kolejnym rozszerzeniem numeru"
        Me.ch_roznicowe_numer.UseVisualStyleBackColor = True
        Me.ch_roznicowe_numer.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(191, 391)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(283, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "A,B,C... Wymaga włączenia rozszerzeń numerów (ZK, ZD)"
        Me.Label10.Visible = False
        '
        'cmb_przepiszDoPozycjiNr
        '
        Me.cmb_przepiszDoPozycjiNr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_przepiszDoPozycjiNr.FormattingEnabled = True
        Me.cmb_przepiszDoPozycjiNr.Items.AddRange(New Object() {"Nie przenoś", "Przenieś nr dokumentu źródłowego do opisu pozycji", "Przenieś nr dokumentu źródłowego do opisu pozycji (tylko czysty numer)", "Przenieś nr/datę dokumentu źródłowego do opisu pozycji", "Przenieś nr/datę dokumentu źródłowego do opisu pozycji (tylko czysty numer i data)", "Przenieś datę dokumentu źródłowego do opisu pozycji", "Przenieś datę dokumentu źródłowego do opisu pozycji (tylko czysta data)"})
        Me.cmb_przepiszDoPozycjiNr.Location = New System.Drawing.Point(173, 282)
        Me.cmb_przepiszDoPozycjiNr.Name = "cmb_przepiszDoPozycjiNr"
        Me.cmb_przepiszDoPozycjiNr.Size = New System.Drawing.Size(434, 21)
        Me.cmb_przepiszDoPozycjiNr.TabIndex = 17
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 282)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(123, 13)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Przenoś do opisu pozycji"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 298)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(119, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "dokumentu zródłowego"
        '
        'lb_MagazynSrc
        '
        Me.lb_MagazynSrc.AutoSize = True
        Me.lb_MagazynSrc.Location = New System.Drawing.Point(12, 96)
        Me.lb_MagazynSrc.Name = "lb_MagazynSrc"
        Me.lb_MagazynSrc.Size = New System.Drawing.Size(151, 13)
        Me.lb_MagazynSrc.TabIndex = 28
        Me.lb_MagazynSrc.Text = "Wybór magazynu źródłowego:"
        '
        'cmb_MagazynSrc
        '
        Me.cmb_MagazynSrc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_MagazynSrc.FormattingEnabled = True
        Me.cmb_MagazynSrc.Items.AddRange(New Object() {"WYŁĄCZ możliwość wyboru wielu magazynów (łatwiejszy wybór magazynu)", "Włącz możlwiość zaznaczenia wielu magazynów źródłowych"})
        Me.cmb_MagazynSrc.Location = New System.Drawing.Point(173, 93)
        Me.cmb_MagazynSrc.Name = "cmb_MagazynSrc"
        Me.cmb_MagazynSrc.Size = New System.Drawing.Size(434, 21)
        Me.cmb_MagazynSrc.TabIndex = 29
        '
        'ch_ZapisEdycjaPoj
        '
        Me.ch_ZapisEdycjaPoj.AutoSize = True
        Me.ch_ZapisEdycjaPoj.Location = New System.Drawing.Point(299, 323)
        Me.ch_ZapisEdycjaPoj.Name = "ch_ZapisEdycjaPoj"
        Me.ch_ZapisEdycjaPoj.Size = New System.Drawing.Size(159, 17)
        Me.ch_ZapisEdycjaPoj.TabIndex = 30
        Me.ch_ZapisEdycjaPoj.Text = "W tybie jednego dokumentu"
        Me.ch_ZapisEdycjaPoj.UseVisualStyleBackColor = True
        '
        'ch_ZapisEdycjaSer
        '
        Me.ch_ZapisEdycjaSer.AutoSize = True
        Me.ch_ZapisEdycjaSer.Location = New System.Drawing.Point(464, 322)
        Me.ch_ZapisEdycjaSer.Name = "ch_ZapisEdycjaSer"
        Me.ch_ZapisEdycjaSer.Size = New System.Drawing.Size(105, 17)
        Me.ch_ZapisEdycjaSer.TabIndex = 31
        Me.ch_ZapisEdycjaSer.Text = "W tybie seryjnym"
        Me.ch_ZapisEdycjaSer.UseVisualStyleBackColor = True
        '
        'fm_konfiguracja
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(630, 527)
        Me.Controls.Add(Me.ch_ZapisEdycjaSer)
        Me.Controls.Add(Me.ch_ZapisEdycjaPoj)
        Me.Controls.Add(Me.lb_MagazynSrc)
        Me.Controls.Add(Me.cmb_MagazynSrc)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cmb_przepiszDoPozycjiNr)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ch_roznicowe_numer)
        Me.Controls.Add(Me.ch_mm)
        Me.Controls.Add(Me.cmb_flaga)
        Me.Controls.Add(Me.tx_flaga)
        Me.Controls.Add(Me.ch_flagi)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmb_MagDomyslny_dst)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmb_DokDomyslny_src)
        Me.Controls.Add(Me.lb_NumeryZamowien)
        Me.Controls.Add(Me.cmb_NumeryZamowien)
        Me.Controls.Add(Me.cmb_grupuj_towary)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmb_DokDomyslny)
        Me.Controls.Add(Me.cmb_uwagi)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lb_sfera)
        Me.Controls.Add(Me.cmb_sfera)
        Me.Controls.Add(Me.bt_Anuluj)
        Me.Controls.Add(Me.bt_zapisz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fm_konfiguracja"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zamówienia GT - Konfiguracja"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bt_zapisz As Button
    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents cmb_sfera As ComboBox
    Friend WithEvents lb_sfera As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents cmb_uwagi As ComboBox
    Friend WithEvents cmb_DokDomyslny As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents cmb_grupuj_towary As ComboBox
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents cmb_NumeryZamowien As ComboBox
    Friend WithEvents lb_NumeryZamowien As Label
    Friend WithEvents cmb_DokDomyslny_src As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents cmb_MagDomyslny_dst As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents ch_flagi As CheckBox
    Friend WithEvents tx_flaga As TextBox
    Friend WithEvents cmb_flaga As ComboBox
    Friend WithEvents ch_mm As CheckBox
    Friend WithEvents ch_roznicowe_numer As CheckBox
    Friend WithEvents Label10 As Label
    Friend WithEvents cmb_przepiszDoPozycjiNr As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents lb_MagazynSrc As Label
    Friend WithEvents cmb_MagazynSrc As ComboBox
    Friend WithEvents ch_ZapisEdycjaPoj As CheckBox
    Friend WithEvents ch_ZapisEdycjaSer As CheckBox
End Class
