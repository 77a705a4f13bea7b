Partial Class Form1
    Inherits System.Windows.Forms.Form

    'UWAGA: następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Możesz to modyfikować, używając Projektanta formularzy systemu Windows.  
    'Nie należy modyfikować za pomocą edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.DGVdane = New System.Windows.Forms.DataGridView()
        Me.menu_clippboard = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.KopiujDoSchowkaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuPokazDok = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPoprawDok = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SzukajF7ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FiltrujF8ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.DrukujListęToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PodglądwydrukuListyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZaznaczWybraneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdznaczWybraneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdwróćWybraneToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZaznaczWszystkieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdznaczWszystkieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdwróćWszystkieToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lb_Okres = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ProgramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KonfiguracjaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.KoniecToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PomocToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OProgramieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lb_mg_zamow = New System.Windows.Forms.Label()
        Me.lb_rodzaj = New System.Windows.Forms.Label()
        Me.lb_mg_realiz = New System.Windows.Forms.Label()
        Me.lb_Status = New System.Windows.Forms.Label()
        Me.lb_terminowe = New System.Windows.Forms.Label()
        Me.lnk_odswiez = New System.Windows.Forms.LinkLabel()
        Me.lb_Kategoria = New System.Windows.Forms.Label()
        Me.ch_OznaczZrealizowane = New System.Windows.Forms.CheckBox()
        Me.tx_left_filtr = New System.Windows.Forms.TextBox()
        Me.lb_left_filtr = New System.Windows.Forms.Label()
        Me.lb_rodzaj_src = New System.Windows.Forms.Label()
        Me.lb_flaga = New System.Windows.Forms.Label()
        Me.ch_genMM = New System.Windows.Forms.CheckBox()
        Me.Panel_TOP = New System.Windows.Forms.FlowLayoutPanel()
        Me.lk_Okres = New System.Windows.Forms.LinkLabel()
        Me.lk_Status = New System.Windows.Forms.LinkLabel()
        Me.lk_Terminowe = New System.Windows.Forms.LinkLabel()
        Me.lb_Rezerwacja = New System.Windows.Forms.Label()
        Me.lk_Rezerwacja = New System.Windows.Forms.LinkLabel()
        Me.lk_Kategoria = New System.Windows.Forms.LinkLabel()
        Me.lk_rodzaj_src = New System.Windows.Forms.LinkLabel()
        Me.lk_flaga = New System.Windows.Forms.LinkLabel()
        Me.lk_MagSrc = New System.Windows.Forms.LinkLabel()
        Me.Panel_TOP2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.lk_rodzaj = New System.Windows.Forms.LinkLabel()
        Me.lk_MagDst = New System.Windows.Forms.LinkLabel()
        Me.Panel_F8 = New System.Windows.Forms.Panel()
        Me.lk_F8_szukaj = New System.Windows.Forms.LinkLabel()
        Me.Panel_Down = New System.Windows.Forms.Panel()
        Me.lk_Zaznacz = New System.Windows.Forms.LinkLabel()
        Me.WerDem = New System.Windows.Forms.Label()
        Me.Panel_Data = New System.Windows.Forms.Panel()
        Me.CMnu_Zaznacz = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZaznaczWybraneToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdznaczZaznaczoneToolStrip = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdwróćWybraneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZaznaczWszystkieToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdznaczWszystkieToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OdwróćWszystkieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pic_nowaWersja = New System.Windows.Forms.PictureBox()
        Me.bt_left_filtr_cancel = New System.Windows.Forms.Button()
        Me.bt_left_filtr_ok = New System.Windows.Forms.Button()
        Me.bt_LPCWz = New System.Windows.Forms.Button()
        Me.bt_LPCFs = New System.Windows.Forms.Button()
        Me.bt_LPCPa = New System.Windows.Forms.Button()
        Me.bt_ZrealizujSeryjnie = New System.Windows.Forms.Button()
        Me.bt_zamknij = New System.Windows.Forms.Button()
        Me.bt_ZrealizujGrupujac = New System.Windows.Forms.Button()
        Me.bt_pokaz = New System.Windows.Forms.Button()
        CType(Me.DGVdane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menu_clippboard.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel_TOP.SuspendLayout()
        Me.Panel_TOP2.SuspendLayout()
        Me.Panel_F8.SuspendLayout()
        Me.Panel_Down.SuspendLayout()
        Me.Panel_Data.SuspendLayout()
        Me.CMnu_Zaznacz.SuspendLayout()
        CType(Me.pic_nowaWersja, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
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
        'DGVdane
        '
        Me.DGVdane.AllowUserToAddRows = False
        Me.DGVdane.AllowUserToDeleteRows = False
        Me.DGVdane.AllowUserToOrderColumns = True
        Me.DGVdane.AllowUserToResizeRows = False
        Me.DGVdane.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DGVdane.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVdane.ContextMenuStrip = Me.menu_clippboard
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVdane.DefaultCellStyle = DataGridViewCellStyle1
        Me.DGVdane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVdane.Location = New System.Drawing.Point(5, 5)
        Me.DGVdane.Name = "DGVdane"
        Me.DGVdane.RowHeadersVisible = False
        Me.DGVdane.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGVdane.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVdane.Size = New System.Drawing.Size(1092, 540)
        Me.DGVdane.TabIndex = 0
        '
        'menu_clippboard
        '
        Me.menu_clippboard.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KopiujDoSchowkaToolStripMenuItem, Me.ToolStripSeparator1, Me.MnuPokazDok, Me.MnuPoprawDok, Me.ToolStripSeparator3, Me.SzukajF7ToolStripMenuItem, Me.FiltrujF8ToolStripMenuItem, Me.ToolStripSeparator4, Me.DrukujListęToolStripMenuItem, Me.PodglądwydrukuListyToolStripMenuItem, Me.ToolStripSeparator5, Me.ZaznaczWybraneToolStripMenuItem, Me.OdznaczWybraneToolStripMenuItem, Me.OdwróćWybraneToolStripMenuItem1, Me.ToolStripSeparator6, Me.ZaznaczWszystkieToolStripMenuItem, Me.OdznaczWszystkieToolStripMenuItem, Me.OdwróćWszystkieToolStripMenuItem1})
        Me.menu_clippboard.Name = "ContextMenuStrip1"
        Me.menu_clippboard.Size = New System.Drawing.Size(199, 320)
        '
        'KopiujDoSchowkaToolStripMenuItem
        '
        Me.KopiujDoSchowkaToolStripMenuItem.Name = "KopiujDoSchowkaToolStripMenuItem"
        Me.KopiujDoSchowkaToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.KopiujDoSchowkaToolStripMenuItem.Text = "&Kopiuj listę do schowka"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(195, 6)
        '
        'MnuPokazDok
        '
        Me.MnuPokazDok.Name = "MnuPokazDok"
        Me.MnuPokazDok.Size = New System.Drawing.Size(198, 22)
        Me.MnuPokazDok.Text = "&Pokaż dokument (F3)"
        '
        'MnuPoprawDok
        '
        Me.MnuPoprawDok.Name = "MnuPoprawDok"
        Me.MnuPoprawDok.Size = New System.Drawing.Size(198, 22)
        Me.MnuPoprawDok.Text = "Popraw do&kument (F4)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(195, 6)
        '
        'SzukajF7ToolStripMenuItem
        '
        Me.SzukajF7ToolStripMenuItem.Name = "SzukajF7ToolStripMenuItem"
        Me.SzukajF7ToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.SzukajF7ToolStripMenuItem.Text = "&Szukaj (F7)"
        '
        'FiltrujF8ToolStripMenuItem
        '
        Me.FiltrujF8ToolStripMenuItem.Name = "FiltrujF8ToolStripMenuItem"
        Me.FiltrujF8ToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.FiltrujF8ToolStripMenuItem.Text = "&Filtruj (F8)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(195, 6)
        '
        'DrukujListęToolStripMenuItem
        '
        Me.DrukujListęToolStripMenuItem.Name = "DrukujListęToolStripMenuItem"
        Me.DrukujListęToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.DrukujListęToolStripMenuItem.Text = "&Drukuj listę"
        '
        'PodglądwydrukuListyToolStripMenuItem
        '
        Me.PodglądwydrukuListyToolStripMenuItem.Name = "PodglądwydrukuListyToolStripMenuItem"
        Me.PodglądwydrukuListyToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.PodglądwydrukuListyToolStripMenuItem.Text = "Podgląd &wydruku listy"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(195, 6)
        '
        'ZaznaczWybraneToolStripMenuItem
        '
        Me.ZaznaczWybraneToolStripMenuItem.Name = "ZaznaczWybraneToolStripMenuItem"
        Me.ZaznaczWybraneToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.ZaznaczWybraneToolStripMenuItem.Text = "&Zaznacz Wybrane"
        '
        'OdznaczWybraneToolStripMenuItem
        '
        Me.OdznaczWybraneToolStripMenuItem.Name = "OdznaczWybraneToolStripMenuItem"
        Me.OdznaczWybraneToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.OdznaczWybraneToolStripMenuItem.Text = "&Odznacz Wybrane"
        '
        'OdwróćWybraneToolStripMenuItem1
        '
        Me.OdwróćWybraneToolStripMenuItem1.Name = "OdwróćWybraneToolStripMenuItem1"
        Me.OdwróćWybraneToolStripMenuItem1.Size = New System.Drawing.Size(198, 22)
        Me.OdwróćWybraneToolStripMenuItem1.Text = "Odw&róć Wybrane"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(195, 6)
        '
        'ZaznaczWszystkieToolStripMenuItem
        '
        Me.ZaznaczWszystkieToolStripMenuItem.Name = "ZaznaczWszystkieToolStripMenuItem"
        Me.ZaznaczWszystkieToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.ZaznaczWszystkieToolStripMenuItem.Text = "Z&aznacz Wszystkie"
        '
        'OdznaczWszystkieToolStripMenuItem
        '
        Me.OdznaczWszystkieToolStripMenuItem.Name = "OdznaczWszystkieToolStripMenuItem"
        Me.OdznaczWszystkieToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.OdznaczWszystkieToolStripMenuItem.Text = "Odznacz &Wszystkie"
        '
        'OdwróćWszystkieToolStripMenuItem1
        '
        Me.OdwróćWszystkieToolStripMenuItem1.Name = "OdwróćWszystkieToolStripMenuItem1"
        Me.OdwróćWszystkieToolStripMenuItem1.Size = New System.Drawing.Size(198, 22)
        Me.OdwróćWszystkieToolStripMenuItem1.Text = "O&dwróć Wszystkie"
        '
        'lb_Okres
        '
        Me.lb_Okres.AutoSize = True
        Me.lb_Okres.Location = New System.Drawing.Point(5, 8)
        Me.lb_Okres.Margin = New System.Windows.Forms.Padding(0)
        Me.lb_Okres.Name = "lb_Okres"
        Me.lb_Okres.Size = New System.Drawing.Size(41, 13)
        Me.lb_Okres.TabIndex = 0
        Me.lb_Okres.Text = "Okres: "
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgramToolStripMenuItem, Me.PomocToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1102, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ProgramToolStripMenuItem
        '
        Me.ProgramToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KonfiguracjaToolStripMenuItem, Me.ToolStripSeparator2, Me.KoniecToolStripMenuItem})
        Me.ProgramToolStripMenuItem.Name = "ProgramToolStripMenuItem"
        Me.ProgramToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.ProgramToolStripMenuItem.Text = "&Program"
        '
        'KonfiguracjaToolStripMenuItem
        '
        Me.KonfiguracjaToolStripMenuItem.Name = "KonfiguracjaToolStripMenuItem"
        Me.KonfiguracjaToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.KonfiguracjaToolStripMenuItem.Text = "K&onfiguracja"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(138, 6)
        '
        'KoniecToolStripMenuItem
        '
        Me.KoniecToolStripMenuItem.Name = "KoniecToolStripMenuItem"
        Me.KoniecToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.KoniecToolStripMenuItem.Text = "&Koniec"
        '
        'PomocToolStripMenuItem
        '
        Me.PomocToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OProgramieToolStripMenuItem})
        Me.PomocToolStripMenuItem.Name = "PomocToolStripMenuItem"
        Me.PomocToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.PomocToolStripMenuItem.Text = "Po&moc"
        '
        'OProgramieToolStripMenuItem
        '
        Me.OProgramieToolStripMenuItem.Name = "OProgramieToolStripMenuItem"
        Me.OProgramieToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.OProgramieToolStripMenuItem.Text = "O p&rogramie"
        '
        'lb_mg_zamow
        '
        Me.lb_mg_zamow.AutoSize = True
        Me.lb_mg_zamow.Location = New System.Drawing.Point(226, 8)
        Me.lb_mg_zamow.Name = "lb_mg_zamow"
        Me.lb_mg_zamow.Size = New System.Drawing.Size(102, 13)
        Me.lb_mg_zamow.TabIndex = 1
        Me.lb_mg_zamow.Text = "Magazyn źródłowy: "
        '
        'lb_rodzaj
        '
        Me.lb_rodzaj.AutoSize = True
        Me.lb_rodzaj.Location = New System.Drawing.Point(428, 8)
        Me.lb_rodzaj.Name = "lb_rodzaj"
        Me.lb_rodzaj.Size = New System.Drawing.Size(69, 13)
        Me.lb_rodzaj.TabIndex = 3
        Me.lb_rodzaj.Text = "Zrealizuj jako"
        '
        'lb_mg_realiz
        '
        Me.lb_mg_realiz.AutoSize = True
        Me.lb_mg_realiz.Location = New System.Drawing.Point(597, 8)
        Me.lb_mg_realiz.Name = "lb_mg_realiz"
        Me.lb_mg_realiz.Size = New System.Drawing.Size(71, 13)
        Me.lb_mg_realiz.TabIndex = 5
        Me.lb_mg_realiz.Text = "w magazynie:"
        '
        'lb_Status
        '
        Me.lb_Status.AutoSize = True
        Me.lb_Status.Location = New System.Drawing.Point(131, 8)
        Me.lb_Status.Name = "lb_Status"
        Me.lb_Status.Size = New System.Drawing.Size(40, 13)
        Me.lb_Status.TabIndex = 2
        Me.lb_Status.Text = "Status:"
        '
        'lb_terminowe
        '
        Me.lb_terminowe.AutoSize = True
        Me.lb_terminowe.Location = New System.Drawing.Point(271, 8)
        Me.lb_terminowe.Name = "lb_terminowe"
        Me.lb_terminowe.Size = New System.Drawing.Size(62, 13)
        Me.lb_terminowe.TabIndex = 4
        Me.lb_terminowe.Text = "Terminowe:"
        '
        'lnk_odswiez
        '
        Me.lnk_odswiez.AutoSize = True
        Me.lnk_odswiez.LinkColor = System.Drawing.Color.Black
        Me.lnk_odswiez.Location = New System.Drawing.Point(204, 18)
        Me.lnk_odswiez.Name = "lnk_odswiez"
        Me.lnk_odswiez.Size = New System.Drawing.Size(47, 13)
        Me.lnk_odswiez.TabIndex = 2
        Me.lnk_odswiez.TabStop = True
        Me.lnk_odswiez.Text = "Odśwież"
        '
        'lb_Kategoria
        '
        Me.lb_Kategoria.AutoSize = True
        Me.lb_Kategoria.Location = New System.Drawing.Point(599, 8)
        Me.lb_Kategoria.Name = "lb_Kategoria"
        Me.lb_Kategoria.Size = New System.Drawing.Size(58, 13)
        Me.lb_Kategoria.TabIndex = 8
        Me.lb_Kategoria.Text = "Kategoria: "
        '
        'ch_OznaczZrealizowane
        '
        Me.ch_OznaczZrealizowane.AutoSize = True
        Me.ch_OznaczZrealizowane.Checked = True
        Me.ch_OznaczZrealizowane.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_OznaczZrealizowane.Location = New System.Drawing.Point(8, 8)
        Me.ch_OznaczZrealizowane.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ch_OznaczZrealizowane.Name = "ch_OznaczZrealizowane"
        Me.ch_OznaczZrealizowane.Size = New System.Drawing.Size(212, 17)
        Me.ch_OznaczZrealizowane.TabIndex = 0
        Me.ch_OznaczZrealizowane.Text = "Z&aznacz zamówienia jako zrealizowane"
        Me.ch_OznaczZrealizowane.UseVisualStyleBackColor = True
        '
        'tx_left_filtr
        '
        Me.tx_left_filtr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_left_filtr.Location = New System.Drawing.Point(52, 6)
        Me.tx_left_filtr.Name = "tx_left_filtr"
        Me.tx_left_filtr.Size = New System.Drawing.Size(974, 20)
        Me.tx_left_filtr.TabIndex = 1
        '
        'lb_left_filtr
        '
        Me.lb_left_filtr.AutoSize = True
        Me.lb_left_filtr.Location = New System.Drawing.Point(10, 9)
        Me.lb_left_filtr.Name = "lb_left_filtr"
        Me.lb_left_filtr.Size = New System.Drawing.Size(26, 13)
        Me.lb_left_filtr.TabIndex = 0
        Me.lb_left_filtr.Text = "Filtr:"
        '
        'lb_rodzaj_src
        '
        Me.lb_rodzaj_src.AutoSize = True
        Me.lb_rodzaj_src.Location = New System.Drawing.Point(757, 8)
        Me.lb_rodzaj_src.Name = "lb_rodzaj_src"
        Me.lb_rodzaj_src.Size = New System.Drawing.Size(40, 13)
        Me.lb_rodzaj_src.TabIndex = 10
        Me.lb_rodzaj_src.Text = "Pokaż:"
        '
        'lb_flaga
        '
        Me.lb_flaga.AutoSize = True
        Me.lb_flaga.Location = New System.Drawing.Point(897, 8)
        Me.lb_flaga.Name = "lb_flaga"
        Me.lb_flaga.Size = New System.Drawing.Size(36, 13)
        Me.lb_flaga.TabIndex = 12
        Me.lb_flaga.Text = "Flaga:"
        Me.lb_flaga.Visible = False
        '
        'ch_genMM
        '
        Me.ch_genMM.AutoSize = True
        Me.ch_genMM.Enabled = False
        Me.ch_genMM.Location = New System.Drawing.Point(768, 8)
        Me.ch_genMM.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ch_genMM.Name = "ch_genMM"
        Me.ch_genMM.Size = New System.Drawing.Size(84, 17)
        Me.ch_genMM.TabIndex = 7
        Me.ch_genMM.Text = "Generuj &MM"
        Me.ch_genMM.UseVisualStyleBackColor = True
        '
        'Panel_TOP
        '
        Me.Panel_TOP.AutoSize = True
        Me.Panel_TOP.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_TOP.Controls.Add(Me.lb_Okres)
        Me.Panel_TOP.Controls.Add(Me.lk_Okres)
        Me.Panel_TOP.Controls.Add(Me.lb_Status)
        Me.Panel_TOP.Controls.Add(Me.lk_Status)
        Me.Panel_TOP.Controls.Add(Me.lb_terminowe)
        Me.Panel_TOP.Controls.Add(Me.lk_Terminowe)
        Me.Panel_TOP.Controls.Add(Me.lb_Rezerwacja)
        Me.Panel_TOP.Controls.Add(Me.lk_Rezerwacja)
        Me.Panel_TOP.Controls.Add(Me.lb_Kategoria)
        Me.Panel_TOP.Controls.Add(Me.lk_Kategoria)
        Me.Panel_TOP.Controls.Add(Me.lb_rodzaj_src)
        Me.Panel_TOP.Controls.Add(Me.lk_rodzaj_src)
        Me.Panel_TOP.Controls.Add(Me.lb_flaga)
        Me.Panel_TOP.Controls.Add(Me.lk_flaga)
        Me.Panel_TOP.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_TOP.Location = New System.Drawing.Point(0, 24)
        Me.Panel_TOP.Name = "Panel_TOP"
        Me.Panel_TOP.Padding = New System.Windows.Forms.Padding(5, 8, 0, 0)
        Me.Panel_TOP.Size = New System.Drawing.Size(1102, 21)
        Me.Panel_TOP.TabIndex = 1
        '
        'lk_Okres
        '
        Me.lk_Okres.AutoSize = True
        Me.lk_Okres.LinkColor = System.Drawing.Color.Black
        Me.lk_Okres.Location = New System.Drawing.Point(49, 8)
        Me.lk_Okres.Name = "lk_Okres"
        Me.lk_Okres.Size = New System.Drawing.Size(76, 13)
        Me.lk_Okres.TabIndex = 1
        Me.lk_Okres.TabStop = True
        Me.lk_Okres.Text = "Wybierz Okres"
        '
        'lk_Status
        '
        Me.lk_Status.AutoSize = True
        Me.lk_Status.LinkColor = System.Drawing.Color.Black
        Me.lk_Status.Location = New System.Drawing.Point(177, 8)
        Me.lk_Status.Name = "lk_Status"
        Me.lk_Status.Size = New System.Drawing.Size(88, 13)
        Me.lk_Status.TabIndex = 3
        Me.lk_Status.TabStop = True
        Me.lk_Status.Text = "Wybierz Wartość"
        '
        'lk_Terminowe
        '
        Me.lk_Terminowe.AutoSize = True
        Me.lk_Terminowe.LinkColor = System.Drawing.Color.Black
        Me.lk_Terminowe.Location = New System.Drawing.Point(339, 8)
        Me.lk_Terminowe.Name = "lk_Terminowe"
        Me.lk_Terminowe.Size = New System.Drawing.Size(88, 13)
        Me.lk_Terminowe.TabIndex = 5
        Me.lk_Terminowe.TabStop = True
        Me.lk_Terminowe.Text = "Wybierz Wartość"
        '
        'lb_Rezerwacja
        '
        Me.lb_Rezerwacja.AutoSize = True
        Me.lb_Rezerwacja.Location = New System.Drawing.Point(433, 8)
        Me.lb_Rezerwacja.Name = "lb_Rezerwacja"
        Me.lb_Rezerwacja.Size = New System.Drawing.Size(66, 13)
        Me.lb_Rezerwacja.TabIndex = 6
        Me.lb_Rezerwacja.Text = "Rezerwacja:"
        '
        'lk_Rezerwacja
        '
        Me.lk_Rezerwacja.AutoSize = True
        Me.lk_Rezerwacja.LinkColor = System.Drawing.Color.Black
        Me.lk_Rezerwacja.Location = New System.Drawing.Point(505, 8)
        Me.lk_Rezerwacja.Name = "lk_Rezerwacja"
        Me.lk_Rezerwacja.Size = New System.Drawing.Size(88, 13)
        Me.lk_Rezerwacja.TabIndex = 7
        Me.lk_Rezerwacja.TabStop = True
        Me.lk_Rezerwacja.Text = "Wybierz Wartość"
        '
        'lk_Kategoria
        '
        Me.lk_Kategoria.AutoSize = True
        Me.lk_Kategoria.LinkColor = System.Drawing.Color.Black
        Me.lk_Kategoria.Location = New System.Drawing.Point(663, 8)
        Me.lk_Kategoria.Name = "lk_Kategoria"
        Me.lk_Kategoria.Size = New System.Drawing.Size(88, 13)
        Me.lk_Kategoria.TabIndex = 9
        Me.lk_Kategoria.TabStop = True
        Me.lk_Kategoria.Text = "Wybierz Wartość"
        '
        'lk_rodzaj_src
        '
        Me.lk_rodzaj_src.AutoSize = True
        Me.lk_rodzaj_src.LinkColor = System.Drawing.Color.Black
        Me.lk_rodzaj_src.Location = New System.Drawing.Point(803, 8)
        Me.lk_rodzaj_src.Name = "lk_rodzaj_src"
        Me.lk_rodzaj_src.Size = New System.Drawing.Size(88, 13)
        Me.lk_rodzaj_src.TabIndex = 11
        Me.lk_rodzaj_src.TabStop = True
        Me.lk_rodzaj_src.Text = "Wybierz Wartość"
        '
        'lk_flaga
        '
        Me.lk_flaga.AutoSize = True
        Me.lk_flaga.LinkColor = System.Drawing.Color.Black
        Me.lk_flaga.Location = New System.Drawing.Point(939, 8)
        Me.lk_flaga.Name = "lk_flaga"
        Me.lk_flaga.Size = New System.Drawing.Size(85, 13)
        Me.lk_flaga.TabIndex = 13
        Me.lk_flaga.TabStop = True
        Me.lk_flaga.Text = "Wybierz wartość"
        '
        'lk_MagSrc
        '
        Me.lk_MagSrc.AutoSize = True
        Me.lk_MagSrc.LinkColor = System.Drawing.Color.Black
        Me.lk_MagSrc.Location = New System.Drawing.Point(334, 8)
        Me.lk_MagSrc.Name = "lk_MagSrc"
        Me.lk_MagSrc.Size = New System.Drawing.Size(88, 13)
        Me.lk_MagSrc.TabIndex = 2
        Me.lk_MagSrc.TabStop = True
        Me.lk_MagSrc.Text = "Wybierz Wartość"
        '
        'Panel_TOP2
        '
        Me.Panel_TOP2.AutoSize = True
        Me.Panel_TOP2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel_TOP2.Controls.Add(Me.ch_OznaczZrealizowane)
        Me.Panel_TOP2.Controls.Add(Me.lb_mg_zamow)
        Me.Panel_TOP2.Controls.Add(Me.lk_MagSrc)
        Me.Panel_TOP2.Controls.Add(Me.lb_rodzaj)
        Me.Panel_TOP2.Controls.Add(Me.lk_rodzaj)
        Me.Panel_TOP2.Controls.Add(Me.lb_mg_realiz)
        Me.Panel_TOP2.Controls.Add(Me.lk_MagDst)
        Me.Panel_TOP2.Controls.Add(Me.ch_genMM)
        Me.Panel_TOP2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_TOP2.Location = New System.Drawing.Point(0, 45)
        Me.Panel_TOP2.Name = "Panel_TOP2"
        Me.Panel_TOP2.Padding = New System.Windows.Forms.Padding(5, 8, 0, 0)
        Me.Panel_TOP2.Size = New System.Drawing.Size(1102, 28)
        Me.Panel_TOP2.TabIndex = 2
        '
        'lk_rodzaj
        '
        Me.lk_rodzaj.AutoSize = True
        Me.lk_rodzaj.LinkColor = System.Drawing.Color.Black
        Me.lk_rodzaj.Location = New System.Drawing.Point(503, 8)
        Me.lk_rodzaj.Name = "lk_rodzaj"
        Me.lk_rodzaj.Size = New System.Drawing.Size(88, 13)
        Me.lk_rodzaj.TabIndex = 4
        Me.lk_rodzaj.TabStop = True
        Me.lk_rodzaj.Text = "Wybierz Wartość"
        '
        'lk_MagDst
        '
        Me.lk_MagDst.AutoSize = True
        Me.lk_MagDst.LinkColor = System.Drawing.Color.Black
        Me.lk_MagDst.Location = New System.Drawing.Point(674, 8)
        Me.lk_MagDst.Name = "lk_MagDst"
        Me.lk_MagDst.Size = New System.Drawing.Size(88, 13)
        Me.lk_MagDst.TabIndex = 6
        Me.lk_MagDst.TabStop = True
        Me.lk_MagDst.Text = "Wybierz Wartość"
        '
        'Panel_F8
        '
        Me.Panel_F8.Controls.Add(Me.lk_F8_szukaj)
        Me.Panel_F8.Controls.Add(Me.lb_left_filtr)
        Me.Panel_F8.Controls.Add(Me.tx_left_filtr)
        Me.Panel_F8.Controls.Add(Me.bt_left_filtr_cancel)
        Me.Panel_F8.Controls.Add(Me.bt_left_filtr_ok)
        Me.Panel_F8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_F8.Location = New System.Drawing.Point(0, 73)
        Me.Panel_F8.Name = "Panel_F8"
        Me.Panel_F8.Size = New System.Drawing.Size(1102, 47)
        Me.Panel_F8.TabIndex = 3
        Me.Panel_F8.Visible = False
        '
        'lk_F8_szukaj
        '
        Me.lk_F8_szukaj.AutoSize = True
        Me.lk_F8_szukaj.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lk_F8_szukaj.LinkColor = System.Drawing.Color.Black
        Me.lk_F8_szukaj.Location = New System.Drawing.Point(50, 29)
        Me.lk_F8_szukaj.Name = "lk_F8_szukaj"
        Me.lk_F8_szukaj.Size = New System.Drawing.Size(95, 12)
        Me.lk_F8_szukaj.TabIndex = 4
        Me.lk_F8_szukaj.TabStop = True
        Me.lk_F8_szukaj.Text = "Wybierz gdzie szukać"
        '
        'Panel_Down
        '
        Me.Panel_Down.Controls.Add(Me.bt_LPCWz)
        Me.Panel_Down.Controls.Add(Me.bt_LPCFs)
        Me.Panel_Down.Controls.Add(Me.bt_LPCPa)
        Me.Panel_Down.Controls.Add(Me.bt_ZrealizujSeryjnie)
        Me.Panel_Down.Controls.Add(Me.lk_Zaznacz)
        Me.Panel_Down.Controls.Add(Me.bt_zamknij)
        Me.Panel_Down.Controls.Add(Me.bt_ZrealizujGrupujac)
        Me.Panel_Down.Controls.Add(Me.bt_pokaz)
        Me.Panel_Down.Controls.Add(Me.lnk_odswiez)
        Me.Panel_Down.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Down.Location = New System.Drawing.Point(0, 670)
        Me.Panel_Down.Name = "Panel_Down"
        Me.Panel_Down.Size = New System.Drawing.Size(1102, 46)
        Me.Panel_Down.TabIndex = 4
        '
        'lk_Zaznacz
        '
        Me.lk_Zaznacz.AutoSize = True
        Me.lk_Zaznacz.LinkColor = System.Drawing.Color.Black
        Me.lk_Zaznacz.Location = New System.Drawing.Point(150, 18)
        Me.lk_Zaznacz.Name = "lk_Zaznacz"
        Me.lk_Zaznacz.Size = New System.Drawing.Size(48, 13)
        Me.lk_Zaznacz.TabIndex = 5
        Me.lk_Zaznacz.TabStop = True
        Me.lk_Zaznacz.Text = "Zaznacz"
        '
        'WerDem
        '
        Me.WerDem.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.WerDem.AutoSize = True
        Me.WerDem.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.WerDem.ForeColor = System.Drawing.Color.Red
        Me.WerDem.Location = New System.Drawing.Point(432, 1)
        Me.WerDem.Name = "WerDem"
        Me.WerDem.Size = New System.Drawing.Size(129, 20)
        Me.WerDem.TabIndex = 1
        Me.WerDem.Text = "Wersja DEMO"
        Me.WerDem.Visible = False
        '
        'Panel_Data
        '
        Me.Panel_Data.Controls.Add(Me.DGVdane)
        Me.Panel_Data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Data.Location = New System.Drawing.Point(0, 120)
        Me.Panel_Data.Name = "Panel_Data"
        Me.Panel_Data.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel_Data.Size = New System.Drawing.Size(1102, 550)
        Me.Panel_Data.TabIndex = 0
        '
        'CMnu_Zaznacz
        '
        Me.CMnu_Zaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZaznaczWybraneToolStripMenuItem1, Me.OdznaczZaznaczoneToolStrip, Me.OdwróćWybraneToolStripMenuItem, Me.ToolStripSeparator7, Me.ZaznaczWszystkieToolStripMenuItem1, Me.OdznaczWszystkieToolStripMenuItem1, Me.OdwróćWszystkieToolStripMenuItem})
        Me.CMnu_Zaznacz.Name = "CMnu_Zaznacz"
        Me.CMnu_Zaznacz.Size = New System.Drawing.Size(174, 142)
        '
        'ZaznaczWybraneToolStripMenuItem1
        '
        Me.ZaznaczWybraneToolStripMenuItem1.Name = "ZaznaczWybraneToolStripMenuItem1"
        Me.ZaznaczWybraneToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.ZaznaczWybraneToolStripMenuItem1.Text = "&Zaznacz Wybrane"
        '
        'OdznaczZaznaczoneToolStrip
        '
        Me.OdznaczZaznaczoneToolStrip.Name = "OdznaczZaznaczoneToolStrip"
        Me.OdznaczZaznaczoneToolStrip.Size = New System.Drawing.Size(173, 22)
        Me.OdznaczZaznaczoneToolStrip.Text = "&Odznacz Wybrane"
        '
        'OdwróćWybraneToolStripMenuItem
        '
        Me.OdwróćWybraneToolStripMenuItem.Name = "OdwróćWybraneToolStripMenuItem"
        Me.OdwróćWybraneToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.OdwróćWybraneToolStripMenuItem.Text = "Odw&róć Wybrane"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(170, 6)
        '
        'ZaznaczWszystkieToolStripMenuItem1
        '
        Me.ZaznaczWszystkieToolStripMenuItem1.Name = "ZaznaczWszystkieToolStripMenuItem1"
        Me.ZaznaczWszystkieToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.ZaznaczWszystkieToolStripMenuItem1.Text = "Z&aznacz Wszystkie"
        '
        'OdznaczWszystkieToolStripMenuItem1
        '
        Me.OdznaczWszystkieToolStripMenuItem1.Name = "OdznaczWszystkieToolStripMenuItem1"
        Me.OdznaczWszystkieToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.OdznaczWszystkieToolStripMenuItem1.Text = "Odznacz &Wszystkie"
        '
        'OdwróćWszystkieToolStripMenuItem
        '
        Me.OdwróćWszystkieToolStripMenuItem.Name = "OdwróćWszystkieToolStripMenuItem"
        Me.OdwróćWszystkieToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.OdwróćWszystkieToolStripMenuItem.Text = "O&dwróć Wszystkie"
        '
        'pic_nowaWersja
        '
        Me.pic_nowaWersja.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_nowaWersja.Image = My.Resources.Resources.NowaWersjaPlaska
        Me.pic_nowaWersja.Location = New System.Drawing.Point(832, 0)
        Me.pic_nowaWersja.Name = "pic_nowaWersja"
        Me.pic_nowaWersja.Size = New System.Drawing.Size(270, 25)
        Me.pic_nowaWersja.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_nowaWersja.TabIndex = 6
        Me.pic_nowaWersja.TabStop = False
        Me.pic_nowaWersja.Visible = False
        '
        'bt_left_filtr_cancel
        '
        Me.bt_left_filtr_cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_left_filtr_cancel.ImageIndex = 6
        Me.bt_left_filtr_cancel.ImageList = Me.ImageList1
        Me.bt_left_filtr_cancel.Location = New System.Drawing.Point(1060, 4)
        Me.bt_left_filtr_cancel.Name = "bt_left_filtr_cancel"
        Me.bt_left_filtr_cancel.Size = New System.Drawing.Size(22, 22)
        Me.bt_left_filtr_cancel.TabIndex = 3
        Me.bt_left_filtr_cancel.UseVisualStyleBackColor = True
        '
        'bt_left_filtr_ok
        '
        Me.bt_left_filtr_ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_left_filtr_ok.ImageIndex = 2
        Me.bt_left_filtr_ok.ImageList = Me.ImageList1
        Me.bt_left_filtr_ok.Location = New System.Drawing.Point(1032, 4)
        Me.bt_left_filtr_ok.Name = "bt_left_filtr_ok"
        Me.bt_left_filtr_ok.Size = New System.Drawing.Size(22, 22)
        Me.bt_left_filtr_ok.TabIndex = 2
        Me.bt_left_filtr_ok.UseVisualStyleBackColor = True
        '
        'bt_LPCWz
        '
        Me.bt_LPCWz.Image = My.Resources.Resources.delivery_note_16_16
        Me.bt_LPCWz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_LPCWz.Location = New System.Drawing.Point(446, 12)
        Me.bt_LPCWz.Name = "bt_LPCWz"
        Me.bt_LPCWz.Size = New System.Drawing.Size(74, 25)
        Me.bt_LPCWz.TabIndex = 9
        Me.bt_LPCWz.Text = "&WZ"
        Me.bt_LPCWz.UseVisualStyleBackColor = True
        Me.bt_LPCWz.Visible = False
        '
        'bt_LPCFs
        '
        Me.bt_LPCFs.Image = My.Resources.Resources.invoice_16x16
        Me.bt_LPCFs.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_LPCFs.Location = New System.Drawing.Point(366, 12)
        Me.bt_LPCFs.Name = "bt_LPCFs"
        Me.bt_LPCFs.Size = New System.Drawing.Size(74, 25)
        Me.bt_LPCFs.TabIndex = 8
        Me.bt_LPCFs.Text = "&Faktura"
        Me.bt_LPCFs.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_LPCFs.UseVisualStyleBackColor = True
        Me.bt_LPCFs.Visible = False
        '
        'bt_LPCPa
        '
        Me.bt_LPCPa.Image = My.Resources.Resources.Receipt_16x16
        Me.bt_LPCPa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_LPCPa.Location = New System.Drawing.Point(286, 12)
        Me.bt_LPCPa.Name = "bt_LPCPa"
        Me.bt_LPCPa.Size = New System.Drawing.Size(74, 25)
        Me.bt_LPCPa.TabIndex = 7
        Me.bt_LPCPa.Text = "&Paragon"
        Me.bt_LPCPa.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_LPCPa.UseVisualStyleBackColor = True
        Me.bt_LPCPa.Visible = False
        '
        'bt_ZrealizujSeryjnie
        '
        Me.bt_ZrealizujSeryjnie.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_ZrealizujSeryjnie.Image = My.Resources.Resources.primary_copy_16_16
        Me.bt_ZrealizujSeryjnie.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ZrealizujSeryjnie.Location = New System.Drawing.Point(711, 12)
        Me.bt_ZrealizujSeryjnie.Name = "bt_ZrealizujSeryjnie"
        Me.bt_ZrealizujSeryjnie.Size = New System.Drawing.Size(115, 25)
        Me.bt_ZrealizujSeryjnie.TabIndex = 6
        Me.bt_ZrealizujSeryjnie.Text = "&Zrealizuj Seryjnie"
        Me.bt_ZrealizujSeryjnie.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_ZrealizujSeryjnie.UseVisualStyleBackColor = True
        '
        'bt_zamknij
        '
        Me.bt_zamknij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_zamknij.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_zamknij.ImageIndex = 13
        Me.bt_zamknij.ImageList = Me.ImageList1
        Me.bt_zamknij.Location = New System.Drawing.Point(968, 12)
        Me.bt_zamknij.Name = "bt_zamknij"
        Me.bt_zamknij.Size = New System.Drawing.Size(105, 25)
        Me.bt_zamknij.TabIndex = 4
        Me.bt_zamknij.Text = "Zam&knij"
        Me.bt_zamknij.UseVisualStyleBackColor = True
        '
        'bt_ZrealizujGrupujac
        '
        Me.bt_ZrealizujGrupujac.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_ZrealizujGrupujac.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ZrealizujGrupujac.ImageKey = "Copy v2_16x16.png"
        Me.bt_ZrealizujGrupujac.ImageList = Me.ImageList1
        Me.bt_ZrealizujGrupujac.Location = New System.Drawing.Point(832, 12)
        Me.bt_ZrealizujGrupujac.Name = "bt_ZrealizujGrupujac"
        Me.bt_ZrealizujGrupujac.Size = New System.Drawing.Size(115, 25)
        Me.bt_ZrealizujGrupujac.TabIndex = 3
        Me.bt_ZrealizujGrupujac.Text = "&Zrealizuj Łącząc"
        Me.bt_ZrealizujGrupujac.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_ZrealizujGrupujac.UseVisualStyleBackColor = True
        '
        'bt_pokaz
        '
        Me.bt_pokaz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_pokaz.ImageKey = "Find_16x16.png"
        Me.bt_pokaz.ImageList = Me.ImageList1
        Me.bt_pokaz.Location = New System.Drawing.Point(20, 12)
        Me.bt_pokaz.Name = "bt_pokaz"
        Me.bt_pokaz.Size = New System.Drawing.Size(105, 25)
        Me.bt_pokaz.TabIndex = 0
        Me.bt_pokaz.Text = "P&okaż"
        Me.bt_pokaz.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1102, 716)
        Me.Controls.Add(Me.WerDem)
        Me.Controls.Add(Me.pic_nowaWersja)
        Me.Controls.Add(Me.Panel_Data)
        Me.Controls.Add(Me.Panel_F8)
        Me.Controls.Add(Me.Panel_TOP2)
        Me.Controls.Add(Me.Panel_TOP)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel_Down)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(1018, 600)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zamówienia GT"
        CType(Me.DGVdane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menu_clippboard.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel_TOP.ResumeLayout(False)
        Me.Panel_TOP.PerformLayout()
        Me.Panel_TOP2.ResumeLayout(False)
        Me.Panel_TOP2.PerformLayout()
        Me.Panel_F8.ResumeLayout(False)
        Me.Panel_F8.PerformLayout()
        Me.Panel_Down.ResumeLayout(False)
        Me.Panel_Down.PerformLayout()
        Me.Panel_Data.ResumeLayout(False)
        Me.CMnu_Zaznacz.ResumeLayout(False)
        CType(Me.pic_nowaWersja, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
