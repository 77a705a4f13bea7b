<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_RealizacjaSeryjna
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_RealizacjaSeryjna))
        Me.lb_info = New System.Windows.Forms.Label()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.bt_realizuj = New System.Windows.Forms.Button()
        Me.PanelBt = New System.Windows.Forms.Panel()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.tx_info2 = New System.Windows.Forms.TextBox()
        Me.pnl_Drukowanie = New System.Windows.Forms.Panel()
        Me.ch_DrukujDokument = New System.Windows.Forms.CheckBox()
        Me.gr_DrukujDokument = New System.Windows.Forms.GroupBox()
        Me.ch_DrukPowiazane = New System.Windows.Forms.CheckBox()
        Me.lk_WzorzecWydruku = New System.Windows.Forms.LinkLabel()
        Me.lk_Drukarka = New System.Windows.Forms.LinkLabel()
        Me.num_IloscKopii = New System.Windows.Forms.NumericUpDown()
        Me.lb_IloscKopii = New System.Windows.Forms.Label()
        Me.lb_Drukarka = New System.Windows.Forms.Label()
        Me.lb_WzorzecWydruku = New System.Windows.Forms.Label()
        Me.lk_Fiskalizuj = New System.Windows.Forms.LinkLabel()
        Me.ch_Fiskalizuj = New System.Windows.Forms.CheckBox()
        Me.pnl_FormaPl = New System.Windows.Forms.Panel()
        Me.gr_FormaPlatnosci = New System.Windows.Forms.GroupBox()
        Me.lk_PKredyt = New System.Windows.Forms.LinkLabel()
        Me.lk_PKarta = New System.Windows.Forms.LinkLabel()
        Me.lb_PKredytKupiecki = New System.Windows.Forms.Label()
        Me.dt_PKredytKupiecki = New System.Windows.Forms.DateTimePicker()
        Me.num_PKredytKupiecki = New System.Windows.Forms.NumericUpDown()
        Me.lk_PKredytKupiecki = New System.Windows.Forms.LinkLabel()
        Me.rb_PKredytKupiecki = New System.Windows.Forms.RadioButton()
        Me.rb_PZaplPrzelewem = New System.Windows.Forms.RadioButton()
        Me.rb_PKredyt = New System.Windows.Forms.RadioButton()
        Me.rb_PKarta = New System.Windows.Forms.RadioButton()
        Me.rb_PGotowka = New System.Windows.Forms.RadioButton()
        Me.lk_FormaPlatnosci = New System.Windows.Forms.LinkLabel()
        Me.lb_FormaPlatnosci = New System.Windows.Forms.Label()
        Me.pnl_Kh = New System.Windows.Forms.Panel()
        Me.ch_Cesja = New System.Windows.Forms.CheckBox()
        Me.lb_OdbSymbol = New System.Windows.Forms.Label()
        Me.lb_KhSymbol = New System.Windows.Forms.Label()
        Me.lb_SymbolKh = New System.Windows.Forms.Label()
        Me.lb_NazwaKh = New System.Windows.Forms.Label()
        Me.tx_OdbNazwa = New System.Windows.Forms.TextBox()
        Me.tx_KhNazwa = New System.Windows.Forms.TextBox()
        Me.lk_OdbPoleWlasne = New System.Windows.Forms.LinkLabel()
        Me.lk_KhPoleWlasne = New System.Windows.Forms.LinkLabel()
        Me.lk_Odb = New System.Windows.Forms.LinkLabel()
        Me.lb_Odb = New System.Windows.Forms.Label()
        Me.lk_Kh = New System.Windows.Forms.LinkLabel()
        Me.lb_Kh = New System.Windows.Forms.Label()
        Me.pnl_Data = New System.Windows.Forms.Panel()
        Me.lk_Ceny = New System.Windows.Forms.LinkLabel()
        Me.lb_Ceny = New System.Windows.Forms.Label()
        Me.lk_FlagaSrc = New System.Windows.Forms.LinkLabel()
        Me.lb_FlagaSrc = New System.Windows.Forms.Label()
        Me.ch_UwagiDokumentRealizowany = New System.Windows.Forms.CheckBox()
        Me.ch_UwagiPrzenos = New System.Windows.Forms.CheckBox()
        Me.lk_BrakTowaru = New System.Windows.Forms.LinkLabel()
        Me.lb_BrakTowaru = New System.Windows.Forms.Label()
        Me.lk_DokStatus = New System.Windows.Forms.LinkLabel()
        Me.lb_DokStatus = New System.Windows.Forms.Label()
        Me.ch_PrzerwijBlad = New System.Windows.Forms.CheckBox()
        Me.lk_FlagaDst = New System.Windows.Forms.LinkLabel()
        Me.lb_FlagaDst = New System.Windows.Forms.Label()
        Me.lk_Kategoria = New System.Windows.Forms.LinkLabel()
        Me.lb_Kategoria = New System.Windows.Forms.Label()
        Me.lb_DataDok = New System.Windows.Forms.Label()
        Me.dt_DataDok = New System.Windows.Forms.DateTimePicker()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ch_EdytujDokument = New System.Windows.Forms.CheckBox()
        Me.PanelBt.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.pnl_Drukowanie.SuspendLayout()
        Me.gr_DrukujDokument.SuspendLayout()
        CType(Me.num_IloscKopii, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_FormaPl.SuspendLayout()
        Me.gr_FormaPlatnosci.SuspendLayout()
        CType(Me.num_PKredytKupiecki, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Kh.SuspendLayout()
        Me.pnl_Data.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb_info
        '
        Me.lb_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_info.AutoSize = True
        Me.lb_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_info.Location = New System.Drawing.Point(293, 19)
        Me.lb_info.Name = "lb_info"
        Me.lb_info.Size = New System.Drawing.Size(455, 24)
        Me.lb_info.TabIndex = 0
        Me.lb_info.Text = "Ustaw parametry realizacji seryjnej dokumentów"
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Image = My.Resources.Resources.Delete_16x16
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(893, 19)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(102, 32)
        Me.bt_Anuluj.TabIndex = 1
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'bt_realizuj
        '
        Me.bt_realizuj.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_realizuj.Image = My.Resources.Resources.Synchronize_16x16
        Me.bt_realizuj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_realizuj.Location = New System.Drawing.Point(761, 19)
        Me.bt_realizuj.Name = "bt_realizuj"
        Me.bt_realizuj.Size = New System.Drawing.Size(102, 32)
        Me.bt_realizuj.TabIndex = 0
        Me.bt_realizuj.Text = "&Wykonaj"
        Me.bt_realizuj.UseVisualStyleBackColor = True
        '
        'PanelBt
        '
        Me.PanelBt.BackColor = System.Drawing.SystemColors.Window
        Me.PanelBt.Controls.Add(Me.bt_realizuj)
        Me.PanelBt.Controls.Add(Me.bt_Anuluj)
        Me.PanelBt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBt.Location = New System.Drawing.Point(0, 589)
        Me.PanelBt.Name = "PanelBt"
        Me.PanelBt.Size = New System.Drawing.Size(1030, 63)
        Me.PanelBt.TabIndex = 4
        '
        'PanelTop
        '
        Me.PanelTop.BackColor = System.Drawing.SystemColors.Window
        Me.PanelTop.Controls.Add(Me.tx_info2)
        Me.PanelTop.Controls.Add(Me.lb_info)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(1030, 90)
        Me.PanelTop.TabIndex = 5
        '
        'tx_info2
        '
        Me.tx_info2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_info2.BackColor = System.Drawing.SystemColors.Window
        Me.tx_info2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_info2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_info2.Location = New System.Drawing.Point(3, 47)
        Me.tx_info2.Name = "tx_info2"
        Me.tx_info2.ReadOnly = True
        Me.tx_info2.Size = New System.Drawing.Size(1024, 19)
        Me.tx_info2.TabIndex = 1
        Me.tx_info2.Text = "Realizacja:"
        Me.tx_info2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Drukowanie
        '
        Me.pnl_Drukowanie.BackColor = System.Drawing.SystemColors.Window
        Me.pnl_Drukowanie.Controls.Add(Me.ch_DrukujDokument)
        Me.pnl_Drukowanie.Controls.Add(Me.gr_DrukujDokument)
        Me.pnl_Drukowanie.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Drukowanie.Location = New System.Drawing.Point(0, 462)
        Me.pnl_Drukowanie.Name = "pnl_Drukowanie"
        Me.pnl_Drukowanie.Size = New System.Drawing.Size(1030, 127)
        Me.pnl_Drukowanie.TabIndex = 3
        '
        'ch_DrukujDokument
        '
        Me.ch_DrukujDokument.AutoSize = True
        Me.ch_DrukujDokument.Location = New System.Drawing.Point(16, 3)
        Me.ch_DrukujDokument.Name = "ch_DrukujDokument"
        Me.ch_DrukujDokument.Size = New System.Drawing.Size(109, 17)
        Me.ch_DrukujDokument.TabIndex = 0
        Me.ch_DrukujDokument.Text = "Drukuj Dokument"
        Me.ch_DrukujDokument.UseVisualStyleBackColor = True
        '
        'gr_DrukujDokument
        '
        Me.gr_DrukujDokument.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gr_DrukujDokument.Controls.Add(Me.ch_DrukPowiazane)
        Me.gr_DrukujDokument.Controls.Add(Me.lk_WzorzecWydruku)
        Me.gr_DrukujDokument.Controls.Add(Me.lk_Drukarka)
        Me.gr_DrukujDokument.Controls.Add(Me.num_IloscKopii)
        Me.gr_DrukujDokument.Controls.Add(Me.lb_IloscKopii)
        Me.gr_DrukujDokument.Controls.Add(Me.lb_Drukarka)
        Me.gr_DrukujDokument.Controls.Add(Me.lb_WzorzecWydruku)
        Me.gr_DrukujDokument.Controls.Add(Me.lk_Fiskalizuj)
        Me.gr_DrukujDokument.Controls.Add(Me.ch_Fiskalizuj)
        Me.gr_DrukujDokument.Enabled = False
        Me.gr_DrukujDokument.Location = New System.Drawing.Point(16, 21)
        Me.gr_DrukujDokument.Name = "gr_DrukujDokument"
        Me.gr_DrukujDokument.Size = New System.Drawing.Size(1011, 100)
        Me.gr_DrukujDokument.TabIndex = 1
        Me.gr_DrukujDokument.TabStop = False
        '
        'ch_DrukPowiazane
        '
        Me.ch_DrukPowiazane.AutoSize = True
        Me.ch_DrukPowiazane.Checked = True
        Me.ch_DrukPowiazane.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_DrukPowiazane.Location = New System.Drawing.Point(204, 51)
        Me.ch_DrukPowiazane.Name = "ch_DrukPowiazane"
        Me.ch_DrukPowiazane.Size = New System.Drawing.Size(203, 17)
        Me.ch_DrukPowiazane.TabIndex = 6
        Me.ch_DrukPowiazane.Text = "Nie drukuj dokumentów powiązanych"
        Me.ch_DrukPowiazane.UseVisualStyleBackColor = True
        '
        'lk_WzorzecWydruku
        '
        Me.lk_WzorzecWydruku.AutoSize = True
        Me.lk_WzorzecWydruku.LinkColor = System.Drawing.Color.Black
        Me.lk_WzorzecWydruku.Location = New System.Drawing.Point(134, 10)
        Me.lk_WzorzecWydruku.Name = "lk_WzorzecWydruku"
        Me.lk_WzorzecWydruku.Size = New System.Drawing.Size(130, 13)
        Me.lk_WzorzecWydruku.TabIndex = 1
        Me.lk_WzorzecWydruku.TabStop = True
        Me.lk_WzorzecWydruku.Text = "Wybierz wzorzec wydruku"
        '
        'lk_Drukarka
        '
        Me.lk_Drukarka.AutoSize = True
        Me.lk_Drukarka.LinkColor = System.Drawing.Color.Black
        Me.lk_Drukarka.Location = New System.Drawing.Point(134, 30)
        Me.lk_Drukarka.Name = "lk_Drukarka"
        Me.lk_Drukarka.Size = New System.Drawing.Size(90, 13)
        Me.lk_Drukarka.TabIndex = 3
        Me.lk_Drukarka.TabStop = True
        Me.lk_Drukarka.Text = "Wybierz drukarkę"
        '
        'num_IloscKopii
        '
        Me.num_IloscKopii.Location = New System.Drawing.Point(137, 50)
        Me.num_IloscKopii.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.num_IloscKopii.Name = "num_IloscKopii"
        Me.num_IloscKopii.Size = New System.Drawing.Size(36, 20)
        Me.num_IloscKopii.TabIndex = 5
        '
        'lb_IloscKopii
        '
        Me.lb_IloscKopii.AutoSize = True
        Me.lb_IloscKopii.Location = New System.Drawing.Point(7, 52)
        Me.lb_IloscKopii.Name = "lb_IloscKopii"
        Me.lb_IloscKopii.Size = New System.Drawing.Size(60, 13)
        Me.lb_IloscKopii.TabIndex = 4
        Me.lb_IloscKopii.Text = "Ilość kopii: "
        '
        'lb_Drukarka
        '
        Me.lb_Drukarka.AutoSize = True
        Me.lb_Drukarka.Location = New System.Drawing.Point(7, 30)
        Me.lb_Drukarka.Name = "lb_Drukarka"
        Me.lb_Drukarka.Size = New System.Drawing.Size(57, 13)
        Me.lb_Drukarka.TabIndex = 2
        Me.lb_Drukarka.Text = "Drukarka: "
        '
        'lb_WzorzecWydruku
        '
        Me.lb_WzorzecWydruku.AutoSize = True
        Me.lb_WzorzecWydruku.Location = New System.Drawing.Point(7, 10)
        Me.lb_WzorzecWydruku.Name = "lb_WzorzecWydruku"
        Me.lb_WzorzecWydruku.Size = New System.Drawing.Size(101, 13)
        Me.lb_WzorzecWydruku.TabIndex = 0
        Me.lb_WzorzecWydruku.Text = "Wzorzec Wydruku: "
        '
        'lk_Fiskalizuj
        '
        Me.lk_Fiskalizuj.AutoSize = True
        Me.lk_Fiskalizuj.LinkColor = System.Drawing.Color.Black
        Me.lk_Fiskalizuj.Location = New System.Drawing.Point(134, 76)
        Me.lk_Fiskalizuj.Name = "lk_Fiskalizuj"
        Me.lk_Fiskalizuj.Size = New System.Drawing.Size(129, 13)
        Me.lk_Fiskalizuj.TabIndex = 8
        Me.lk_Fiskalizuj.TabStop = True
        Me.lk_Fiskalizuj.Text = "Wybierz drukarkę fiskalną"
        Me.lk_Fiskalizuj.Visible = False
        '
        'ch_Fiskalizuj
        '
        Me.ch_Fiskalizuj.AutoSize = True
        Me.ch_Fiskalizuj.Location = New System.Drawing.Point(10, 75)
        Me.ch_Fiskalizuj.Name = "ch_Fiskalizuj"
        Me.ch_Fiskalizuj.Size = New System.Drawing.Size(118, 17)
        Me.ch_Fiskalizuj.TabIndex = 7
        Me.ch_Fiskalizuj.Text = "Fiskalizuj dokument"
        Me.ch_Fiskalizuj.UseVisualStyleBackColor = True
        '
        'pnl_FormaPl
        '
        Me.pnl_FormaPl.BackColor = System.Drawing.SystemColors.Window
        Me.pnl_FormaPl.Controls.Add(Me.gr_FormaPlatnosci)
        Me.pnl_FormaPl.Controls.Add(Me.lk_FormaPlatnosci)
        Me.pnl_FormaPl.Controls.Add(Me.lb_FormaPlatnosci)
        Me.pnl_FormaPl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_FormaPl.Location = New System.Drawing.Point(0, 354)
        Me.pnl_FormaPl.Name = "pnl_FormaPl"
        Me.pnl_FormaPl.Size = New System.Drawing.Size(1030, 108)
        Me.pnl_FormaPl.TabIndex = 1
        '
        'gr_FormaPlatnosci
        '
        Me.gr_FormaPlatnosci.Controls.Add(Me.lk_PKredyt)
        Me.gr_FormaPlatnosci.Controls.Add(Me.lk_PKarta)
        Me.gr_FormaPlatnosci.Controls.Add(Me.lb_PKredytKupiecki)
        Me.gr_FormaPlatnosci.Controls.Add(Me.dt_PKredytKupiecki)
        Me.gr_FormaPlatnosci.Controls.Add(Me.num_PKredytKupiecki)
        Me.gr_FormaPlatnosci.Controls.Add(Me.lk_PKredytKupiecki)
        Me.gr_FormaPlatnosci.Controls.Add(Me.rb_PKredytKupiecki)
        Me.gr_FormaPlatnosci.Controls.Add(Me.rb_PZaplPrzelewem)
        Me.gr_FormaPlatnosci.Controls.Add(Me.rb_PKredyt)
        Me.gr_FormaPlatnosci.Controls.Add(Me.rb_PKarta)
        Me.gr_FormaPlatnosci.Controls.Add(Me.rb_PGotowka)
        Me.gr_FormaPlatnosci.Location = New System.Drawing.Point(16, 21)
        Me.gr_FormaPlatnosci.Name = "gr_FormaPlatnosci"
        Me.gr_FormaPlatnosci.Size = New System.Drawing.Size(1011, 70)
        Me.gr_FormaPlatnosci.TabIndex = 2
        Me.gr_FormaPlatnosci.TabStop = False
        '
        'lk_PKredyt
        '
        Me.lk_PKredyt.AutoSize = True
        Me.lk_PKredyt.LinkColor = System.Drawing.Color.Black
        Me.lk_PKredyt.Location = New System.Drawing.Point(352, 40)
        Me.lk_PKredyt.Name = "lk_PKredyt"
        Me.lk_PKredyt.Size = New System.Drawing.Size(77, 13)
        Me.lk_PKredyt.TabIndex = 5
        Me.lk_PKredyt.TabStop = True
        Me.lk_PKredyt.Text = "Wybierz kredyt"
        '
        'lk_PKarta
        '
        Me.lk_PKarta.AutoSize = True
        Me.lk_PKarta.LinkColor = System.Drawing.Color.Black
        Me.lk_PKarta.Location = New System.Drawing.Point(84, 40)
        Me.lk_PKarta.MaximumSize = New System.Drawing.Size(200, 0)
        Me.lk_PKarta.Name = "lk_PKarta"
        Me.lk_PKarta.Size = New System.Drawing.Size(124, 13)
        Me.lk_PKarta.TabIndex = 2
        Me.lk_PKarta.TabStop = True
        Me.lk_PKarta.Text = "Wybierz kartę kredytową"
        '
        'lb_PKredytKupiecki
        '
        Me.lb_PKredytKupiecki.AutoSize = True
        Me.lb_PKredytKupiecki.Location = New System.Drawing.Point(767, 40)
        Me.lb_PKredytKupiecki.Name = "lb_PKredytKupiecki"
        Me.lb_PKredytKupiecki.Size = New System.Drawing.Size(33, 13)
        Me.lb_PKredytKupiecki.TabIndex = 9
        Me.lb_PKredytKupiecki.Text = "dni = "
        '
        'dt_PKredytKupiecki
        '
        Me.dt_PKredytKupiecki.CustomFormat = "yyyy-MM-dd"
        Me.dt_PKredytKupiecki.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_PKredytKupiecki.Location = New System.Drawing.Point(806, 38)
        Me.dt_PKredytKupiecki.Name = "dt_PKredytKupiecki"
        Me.dt_PKredytKupiecki.Size = New System.Drawing.Size(93, 20)
        Me.dt_PKredytKupiecki.TabIndex = 10
        '
        'num_PKredytKupiecki
        '
        Me.num_PKredytKupiecki.Location = New System.Drawing.Point(715, 38)
        Me.num_PKredytKupiecki.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.num_PKredytKupiecki.Name = "num_PKredytKupiecki"
        Me.num_PKredytKupiecki.Size = New System.Drawing.Size(46, 20)
        Me.num_PKredytKupiecki.TabIndex = 8
        '
        'lk_PKredytKupiecki
        '
        Me.lk_PKredytKupiecki.AutoSize = True
        Me.lk_PKredytKupiecki.LinkColor = System.Drawing.Color.Black
        Me.lk_PKredytKupiecki.Location = New System.Drawing.Point(713, 17)
        Me.lk_PKredytKupiecki.MaximumSize = New System.Drawing.Size(250, 0)
        Me.lk_PKredytKupiecki.Name = "lk_PKredytKupiecki"
        Me.lk_PKredytKupiecki.Size = New System.Drawing.Size(123, 13)
        Me.lk_PKredytKupiecki.TabIndex = 7
        Me.lk_PKredytKupiecki.TabStop = True
        Me.lk_PKredytKupiecki.Text = "Wybierz termin płatności"
        '
        'rb_PKredytKupiecki
        '
        Me.rb_PKredytKupiecki.AutoSize = True
        Me.rb_PKredytKupiecki.Location = New System.Drawing.Point(565, 15)
        Me.rb_PKredytKupiecki.Name = "rb_PKredytKupiecki"
        Me.rb_PKredytKupiecki.Size = New System.Drawing.Size(142, 17)
        Me.rb_PKredytKupiecki.TabIndex = 6
        Me.rb_PKredytKupiecki.TabStop = True
        Me.rb_PKredytKupiecki.Text = "Kredyt Kupiecki/Termin: "
        Me.rb_PKredytKupiecki.UseVisualStyleBackColor = True
        '
        'rb_PZaplPrzelewem
        '
        Me.rb_PZaplPrzelewem.AutoSize = True
        Me.rb_PZaplPrzelewem.Location = New System.Drawing.Point(291, 15)
        Me.rb_PZaplPrzelewem.Name = "rb_PZaplPrzelewem"
        Me.rb_PZaplPrzelewem.Size = New System.Drawing.Size(131, 17)
        Me.rb_PZaplPrzelewem.TabIndex = 3
        Me.rb_PZaplPrzelewem.TabStop = True
        Me.rb_PZaplPrzelewem.Text = "Zapłacono przelewem"
        Me.rb_PZaplPrzelewem.UseVisualStyleBackColor = True
        '
        'rb_PKredyt
        '
        Me.rb_PKredyt.AutoSize = True
        Me.rb_PKredyt.Location = New System.Drawing.Point(291, 38)
        Me.rb_PKredyt.Name = "rb_PKredyt"
        Me.rb_PKredyt.Size = New System.Drawing.Size(55, 17)
        Me.rb_PKredyt.TabIndex = 4
        Me.rb_PKredyt.TabStop = True
        Me.rb_PKredyt.Text = "Kredyt"
        Me.rb_PKredyt.UseVisualStyleBackColor = True
        '
        'rb_PKarta
        '
        Me.rb_PKarta.AutoSize = True
        Me.rb_PKarta.Location = New System.Drawing.Point(17, 38)
        Me.rb_PKarta.Name = "rb_PKarta"
        Me.rb_PKarta.Size = New System.Drawing.Size(50, 17)
        Me.rb_PKarta.TabIndex = 1
        Me.rb_PKarta.TabStop = True
        Me.rb_PKarta.Text = "Karta"
        Me.rb_PKarta.UseVisualStyleBackColor = True
        '
        'rb_PGotowka
        '
        Me.rb_PGotowka.AutoSize = True
        Me.rb_PGotowka.Location = New System.Drawing.Point(17, 15)
        Me.rb_PGotowka.Name = "rb_PGotowka"
        Me.rb_PGotowka.Size = New System.Drawing.Size(68, 17)
        Me.rb_PGotowka.TabIndex = 0
        Me.rb_PGotowka.TabStop = True
        Me.rb_PGotowka.Text = "Gotówka"
        Me.rb_PGotowka.UseVisualStyleBackColor = True
        '
        'lk_FormaPlatnosci
        '
        Me.lk_FormaPlatnosci.AutoSize = True
        Me.lk_FormaPlatnosci.LinkColor = System.Drawing.Color.Black
        Me.lk_FormaPlatnosci.Location = New System.Drawing.Point(126, 4)
        Me.lk_FormaPlatnosci.Name = "lk_FormaPlatnosci"
        Me.lk_FormaPlatnosci.Size = New System.Drawing.Size(121, 13)
        Me.lk_FormaPlatnosci.TabIndex = 1
        Me.lk_FormaPlatnosci.TabStop = True
        Me.lk_FormaPlatnosci.Text = "Wybierz formę płatności"
        '
        'lb_FormaPlatnosci
        '
        Me.lb_FormaPlatnosci.AutoSize = True
        Me.lb_FormaPlatnosci.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_FormaPlatnosci.Location = New System.Drawing.Point(13, 4)
        Me.lb_FormaPlatnosci.Name = "lb_FormaPlatnosci"
        Me.lb_FormaPlatnosci.Size = New System.Drawing.Size(107, 13)
        Me.lb_FormaPlatnosci.TabIndex = 0
        Me.lb_FormaPlatnosci.Text = "Forma Płatności: "
        '
        'pnl_Kh
        '
        Me.pnl_Kh.BackColor = System.Drawing.SystemColors.Window
        Me.pnl_Kh.Controls.Add(Me.ch_Cesja)
        Me.pnl_Kh.Controls.Add(Me.lb_OdbSymbol)
        Me.pnl_Kh.Controls.Add(Me.lb_KhSymbol)
        Me.pnl_Kh.Controls.Add(Me.lb_SymbolKh)
        Me.pnl_Kh.Controls.Add(Me.lb_NazwaKh)
        Me.pnl_Kh.Controls.Add(Me.tx_OdbNazwa)
        Me.pnl_Kh.Controls.Add(Me.tx_KhNazwa)
        Me.pnl_Kh.Controls.Add(Me.lk_OdbPoleWlasne)
        Me.pnl_Kh.Controls.Add(Me.lk_KhPoleWlasne)
        Me.pnl_Kh.Controls.Add(Me.lk_Odb)
        Me.pnl_Kh.Controls.Add(Me.lb_Odb)
        Me.pnl_Kh.Controls.Add(Me.lk_Kh)
        Me.pnl_Kh.Controls.Add(Me.lb_Kh)
        Me.pnl_Kh.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Kh.Location = New System.Drawing.Point(0, 239)
        Me.pnl_Kh.Name = "pnl_Kh"
        Me.pnl_Kh.Size = New System.Drawing.Size(1030, 115)
        Me.pnl_Kh.TabIndex = 2
        '
        'ch_Cesja
        '
        Me.ch_Cesja.AutoSize = True
        Me.ch_Cesja.Location = New System.Drawing.Point(573, 92)
        Me.ch_Cesja.Name = "ch_Cesja"
        Me.ch_Cesja.Size = New System.Drawing.Size(158, 17)
        Me.ch_Cesja.TabIndex = 12
        Me.ch_Cesja.Text = "Cesja płatności na odbiorcę"
        Me.ch_Cesja.UseVisualStyleBackColor = True
        '
        'lb_OdbSymbol
        '
        Me.lb_OdbSymbol.AutoSize = True
        Me.lb_OdbSymbol.Location = New System.Drawing.Point(570, 71)
        Me.lb_OdbSymbol.Name = "lb_OdbSymbol"
        Me.lb_OdbSymbol.Size = New System.Drawing.Size(65, 13)
        Me.lb_OdbSymbol.TabIndex = 11
        Me.lb_OdbSymbol.Text = "Symbol firmy"
        Me.lb_OdbSymbol.Visible = False
        '
        'lb_KhSymbol
        '
        Me.lb_KhSymbol.AutoSize = True
        Me.lb_KhSymbol.Location = New System.Drawing.Point(137, 71)
        Me.lb_KhSymbol.Name = "lb_KhSymbol"
        Me.lb_KhSymbol.Size = New System.Drawing.Size(65, 13)
        Me.lb_KhSymbol.TabIndex = 6
        Me.lb_KhSymbol.Text = "Symbol firmy"
        Me.lb_KhSymbol.Visible = False
        '
        'lb_SymbolKh
        '
        Me.lb_SymbolKh.AutoSize = True
        Me.lb_SymbolKh.Location = New System.Drawing.Point(27, 71)
        Me.lb_SymbolKh.Name = "lb_SymbolKh"
        Me.lb_SymbolKh.Size = New System.Drawing.Size(105, 13)
        Me.lb_SymbolKh.TabIndex = 5
        Me.lb_SymbolKh.Text = "Symbol Kontrahenta:"
        Me.lb_SymbolKh.Visible = False
        '
        'lb_NazwaKh
        '
        Me.lb_NazwaKh.AutoSize = True
        Me.lb_NazwaKh.Location = New System.Drawing.Point(27, 49)
        Me.lb_NazwaKh.Name = "lb_NazwaKh"
        Me.lb_NazwaKh.Size = New System.Drawing.Size(104, 13)
        Me.lb_NazwaKh.TabIndex = 3
        Me.lb_NazwaKh.Text = "Nazwa Kontrahenta:"
        Me.lb_NazwaKh.Visible = False
        '
        'tx_OdbNazwa
        '
        Me.tx_OdbNazwa.Location = New System.Drawing.Point(573, 46)
        Me.tx_OdbNazwa.Name = "tx_OdbNazwa"
        Me.tx_OdbNazwa.Size = New System.Drawing.Size(377, 20)
        Me.tx_OdbNazwa.TabIndex = 10
        Me.tx_OdbNazwa.Visible = False
        '
        'tx_KhNazwa
        '
        Me.tx_KhNazwa.Location = New System.Drawing.Point(140, 46)
        Me.tx_KhNazwa.Name = "tx_KhNazwa"
        Me.tx_KhNazwa.Size = New System.Drawing.Size(377, 20)
        Me.tx_KhNazwa.TabIndex = 4
        Me.tx_KhNazwa.Visible = False
        '
        'lk_OdbPoleWlasne
        '
        Me.lk_OdbPoleWlasne.AutoSize = True
        Me.lk_OdbPoleWlasne.LinkColor = System.Drawing.Color.Black
        Me.lk_OdbPoleWlasne.Location = New System.Drawing.Point(570, 26)
        Me.lk_OdbPoleWlasne.Name = "lk_OdbPoleWlasne"
        Me.lk_OdbPoleWlasne.Size = New System.Drawing.Size(106, 13)
        Me.lk_OdbPoleWlasne.TabIndex = 9
        Me.lk_OdbPoleWlasne.TabStop = True
        Me.lk_OdbPoleWlasne.Text = "Wybierz pole własne"
        Me.lk_OdbPoleWlasne.Visible = False
        '
        'lk_KhPoleWlasne
        '
        Me.lk_KhPoleWlasne.AutoSize = True
        Me.lk_KhPoleWlasne.LinkColor = System.Drawing.Color.Black
        Me.lk_KhPoleWlasne.Location = New System.Drawing.Point(137, 26)
        Me.lk_KhPoleWlasne.Name = "lk_KhPoleWlasne"
        Me.lk_KhPoleWlasne.Size = New System.Drawing.Size(106, 13)
        Me.lk_KhPoleWlasne.TabIndex = 2
        Me.lk_KhPoleWlasne.TabStop = True
        Me.lk_KhPoleWlasne.Text = "Wybierz pole własne"
        Me.lk_KhPoleWlasne.Visible = False
        '
        'lk_Odb
        '
        Me.lk_Odb.AutoSize = True
        Me.lk_Odb.LinkColor = System.Drawing.Color.Black
        Me.lk_Odb.Location = New System.Drawing.Point(650, 4)
        Me.lk_Odb.Name = "lk_Odb"
        Me.lk_Odb.Size = New System.Drawing.Size(91, 13)
        Me.lk_Odb.TabIndex = 8
        Me.lk_Odb.TabStop = True
        Me.lk_Odb.Text = "Wybierz Odbiorcę"
        '
        'lb_Odb
        '
        Me.lb_Odb.AutoSize = True
        Me.lb_Odb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Odb.Location = New System.Drawing.Point(570, 4)
        Me.lb_Odb.Name = "lb_Odb"
        Me.lb_Odb.Size = New System.Drawing.Size(62, 13)
        Me.lb_Odb.TabIndex = 7
        Me.lb_Odb.Text = "Odbiorca:"
        '
        'lk_Kh
        '
        Me.lk_Kh.AutoSize = True
        Me.lk_Kh.LinkColor = System.Drawing.Color.Black
        Me.lk_Kh.Location = New System.Drawing.Point(137, 4)
        Me.lk_Kh.Name = "lk_Kh"
        Me.lk_Kh.Size = New System.Drawing.Size(151, 13)
        Me.lk_Kh.TabIndex = 1
        Me.lk_Kh.TabStop = True
        Me.lk_Kh.Text = "Wybierz Kontrahenta/Płatnika"
        '
        'lb_Kh
        '
        Me.lb_Kh.AutoSize = True
        Me.lb_Kh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Kh.Location = New System.Drawing.Point(13, 4)
        Me.lb_Kh.Name = "lb_Kh"
        Me.lb_Kh.Size = New System.Drawing.Size(118, 13)
        Me.lb_Kh.TabIndex = 0
        Me.lb_Kh.Text = "Kontrahent Płatnik:"
        '
        'pnl_Data
        '
        Me.pnl_Data.BackColor = System.Drawing.SystemColors.Window
        Me.pnl_Data.Controls.Add(Me.ch_EdytujDokument)
        Me.pnl_Data.Controls.Add(Me.lk_Ceny)
        Me.pnl_Data.Controls.Add(Me.lb_Ceny)
        Me.pnl_Data.Controls.Add(Me.lk_FlagaSrc)
        Me.pnl_Data.Controls.Add(Me.lb_FlagaSrc)
        Me.pnl_Data.Controls.Add(Me.ch_UwagiDokumentRealizowany)
        Me.pnl_Data.Controls.Add(Me.ch_UwagiPrzenos)
        Me.pnl_Data.Controls.Add(Me.lk_BrakTowaru)
        Me.pnl_Data.Controls.Add(Me.lb_BrakTowaru)
        Me.pnl_Data.Controls.Add(Me.lk_DokStatus)
        Me.pnl_Data.Controls.Add(Me.lb_DokStatus)
        Me.pnl_Data.Controls.Add(Me.ch_PrzerwijBlad)
        Me.pnl_Data.Controls.Add(Me.lk_FlagaDst)
        Me.pnl_Data.Controls.Add(Me.lb_FlagaDst)
        Me.pnl_Data.Controls.Add(Me.lk_Kategoria)
        Me.pnl_Data.Controls.Add(Me.lb_Kategoria)
        Me.pnl_Data.Controls.Add(Me.lb_DataDok)
        Me.pnl_Data.Controls.Add(Me.dt_DataDok)
        Me.pnl_Data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Data.Location = New System.Drawing.Point(0, 90)
        Me.pnl_Data.Name = "pnl_Data"
        Me.pnl_Data.Size = New System.Drawing.Size(1030, 149)
        Me.pnl_Data.TabIndex = 0
        '
        'lk_Ceny
        '
        Me.lk_Ceny.AutoSize = True
        Me.lk_Ceny.LinkColor = System.Drawing.Color.Black
        Me.lk_Ceny.Location = New System.Drawing.Point(146, 106)
        Me.lk_Ceny.MaximumSize = New System.Drawing.Size(350, 0)
        Me.lk_Ceny.Name = "lk_Ceny"
        Me.lk_Ceny.Size = New System.Drawing.Size(196, 13)
        Me.lk_Ceny.TabIndex = 9
        Me.lk_Ceny.TabStop = True
        Me.lk_Ceny.Text = "Ustaw Ceny na dokumencie docelowym"
        '
        'lb_Ceny
        '
        Me.lb_Ceny.AutoSize = True
        Me.lb_Ceny.Location = New System.Drawing.Point(13, 106)
        Me.lb_Ceny.Name = "lb_Ceny"
        Me.lb_Ceny.Size = New System.Drawing.Size(110, 13)
        Me.lb_Ceny.TabIndex = 8
        Me.lb_Ceny.Text = "Ceny na dokumencie:"
        '
        'lk_FlagaSrc
        '
        Me.lk_FlagaSrc.AutoSize = True
        Me.lk_FlagaSrc.LinkColor = System.Drawing.Color.Black
        Me.lk_FlagaSrc.Location = New System.Drawing.Point(189, 81)
        Me.lk_FlagaSrc.MaximumSize = New System.Drawing.Size(300, 0)
        Me.lk_FlagaSrc.Name = "lk_FlagaSrc"
        Me.lk_FlagaSrc.Size = New System.Drawing.Size(127, 13)
        Me.lk_FlagaSrc.TabIndex = 7
        Me.lk_FlagaSrc.TabStop = True
        Me.lk_FlagaSrc.Text = "Wybierz flagę dokumetnu"
        '
        'lb_FlagaSrc
        '
        Me.lb_FlagaSrc.AutoSize = True
        Me.lb_FlagaSrc.Location = New System.Drawing.Point(13, 82)
        Me.lb_FlagaSrc.Name = "lb_FlagaSrc"
        Me.lb_FlagaSrc.Size = New System.Drawing.Size(168, 13)
        Me.lb_FlagaSrc.TabIndex = 6
        Me.lb_FlagaSrc.Text = "Oznacz dokument źródłowy flagą:"
        '
        'ch_UwagiDokumentRealizowany
        '
        Me.ch_UwagiDokumentRealizowany.AutoSize = True
        Me.ch_UwagiDokumentRealizowany.Location = New System.Drawing.Point(538, 81)
        Me.ch_UwagiDokumentRealizowany.Name = "ch_UwagiDokumentRealizowany"
        Me.ch_UwagiDokumentRealizowany.Size = New System.Drawing.Size(271, 17)
        Me.ch_UwagiDokumentRealizowany.TabIndex = 15
        Me.ch_UwagiDokumentRealizowany.Text = "Przenieś do Uwag numer dokumentu realizowanego"
        Me.ch_UwagiDokumentRealizowany.UseVisualStyleBackColor = True
        '
        'ch_UwagiPrzenos
        '
        Me.ch_UwagiPrzenos.AutoSize = True
        Me.ch_UwagiPrzenos.Location = New System.Drawing.Point(538, 105)
        Me.ch_UwagiPrzenos.Name = "ch_UwagiPrzenos"
        Me.ch_UwagiPrzenos.Size = New System.Drawing.Size(285, 17)
        Me.ch_UwagiPrzenos.TabIndex = 16
        Me.ch_UwagiPrzenos.Text = "Przenieś Uwagi z dokumentu źródłowego na docelowy"
        Me.ch_UwagiPrzenos.UseVisualStyleBackColor = True
        '
        'lk_BrakTowaru
        '
        Me.lk_BrakTowaru.AutoSize = True
        Me.lk_BrakTowaru.LinkColor = System.Drawing.Color.Black
        Me.lk_BrakTowaru.Location = New System.Drawing.Point(668, 34)
        Me.lk_BrakTowaru.MaximumSize = New System.Drawing.Size(300, 0)
        Me.lk_BrakTowaru.Name = "lk_BrakTowaru"
        Me.lk_BrakTowaru.Size = New System.Drawing.Size(219, 13)
        Me.lk_BrakTowaru.TabIndex = 13
        Me.lk_BrakTowaru.TabStop = True
        Me.lk_BrakTowaru.Text = "Wybierz co zrobić, gdy brak towaru na stanie"
        '
        'lb_BrakTowaru
        '
        Me.lb_BrakTowaru.AutoSize = True
        Me.lb_BrakTowaru.Location = New System.Drawing.Point(535, 34)
        Me.lb_BrakTowaru.Name = "lb_BrakTowaru"
        Me.lb_BrakTowaru.Size = New System.Drawing.Size(113, 13)
        Me.lb_BrakTowaru.TabIndex = 12
        Me.lb_BrakTowaru.Text = "Brak towaru na stanie:"
        '
        'lk_DokStatus
        '
        Me.lk_DokStatus.AutoSize = True
        Me.lk_DokStatus.LinkColor = System.Drawing.Color.Black
        Me.lk_DokStatus.Location = New System.Drawing.Point(668, 10)
        Me.lk_DokStatus.MaximumSize = New System.Drawing.Size(200, 0)
        Me.lk_DokStatus.Name = "lk_DokStatus"
        Me.lk_DokStatus.Size = New System.Drawing.Size(188, 13)
        Me.lk_DokStatus.TabIndex = 11
        Me.lk_DokStatus.TabStop = True
        Me.lk_DokStatus.Text = "Wybierz rodzaj skutku magazynowego"
        '
        'lb_DokStatus
        '
        Me.lb_DokStatus.AutoSize = True
        Me.lb_DokStatus.Location = New System.Drawing.Point(535, 10)
        Me.lb_DokStatus.Name = "lb_DokStatus"
        Me.lb_DokStatus.Size = New System.Drawing.Size(110, 13)
        Me.lb_DokStatus.TabIndex = 10
        Me.lb_DokStatus.Text = "Skutem magazynowy:"
        '
        'ch_PrzerwijBlad
        '
        Me.ch_PrzerwijBlad.AutoSize = True
        Me.ch_PrzerwijBlad.Location = New System.Drawing.Point(538, 57)
        Me.ch_PrzerwijBlad.Name = "ch_PrzerwijBlad"
        Me.ch_PrzerwijBlad.Size = New System.Drawing.Size(213, 17)
        Me.ch_PrzerwijBlad.TabIndex = 14
        Me.ch_PrzerwijBlad.Text = "Przerwij realizację po wystąpieniu błedu"
        Me.ch_PrzerwijBlad.UseVisualStyleBackColor = True
        '
        'lk_FlagaDst
        '
        Me.lk_FlagaDst.AutoSize = True
        Me.lk_FlagaDst.LinkColor = System.Drawing.Color.Black
        Me.lk_FlagaDst.Location = New System.Drawing.Point(189, 58)
        Me.lk_FlagaDst.MaximumSize = New System.Drawing.Size(250, 0)
        Me.lk_FlagaDst.Name = "lk_FlagaDst"
        Me.lk_FlagaDst.Size = New System.Drawing.Size(127, 13)
        Me.lk_FlagaDst.TabIndex = 5
        Me.lk_FlagaDst.TabStop = True
        Me.lk_FlagaDst.Text = "Wybierz flagę dokumetnu"
        '
        'lb_FlagaDst
        '
        Me.lb_FlagaDst.AutoSize = True
        Me.lb_FlagaDst.Location = New System.Drawing.Point(13, 58)
        Me.lb_FlagaDst.Name = "lb_FlagaDst"
        Me.lb_FlagaDst.Size = New System.Drawing.Size(170, 13)
        Me.lb_FlagaDst.TabIndex = 4
        Me.lb_FlagaDst.Text = "Oznacz dokument docelowy flagą:"
        '
        'lk_Kategoria
        '
        Me.lk_Kategoria.AutoSize = True
        Me.lk_Kategoria.LinkColor = System.Drawing.Color.Black
        Me.lk_Kategoria.Location = New System.Drawing.Point(146, 34)
        Me.lk_Kategoria.MaximumSize = New System.Drawing.Size(350, 0)
        Me.lk_Kategoria.Name = "lk_Kategoria"
        Me.lk_Kategoria.Size = New System.Drawing.Size(148, 13)
        Me.lk_Kategoria.TabIndex = 3
        Me.lk_Kategoria.TabStop = True
        Me.lk_Kategoria.Text = "Wybierz kategorię dokumentu"
        '
        'lb_Kategoria
        '
        Me.lb_Kategoria.AutoSize = True
        Me.lb_Kategoria.Location = New System.Drawing.Point(13, 34)
        Me.lb_Kategoria.Name = "lb_Kategoria"
        Me.lb_Kategoria.Size = New System.Drawing.Size(113, 13)
        Me.lb_Kategoria.TabIndex = 2
        Me.lb_Kategoria.Text = "Kategoria Dokumentu:"
        '
        'lb_DataDok
        '
        Me.lb_DataDok.AutoSize = True
        Me.lb_DataDok.Location = New System.Drawing.Point(13, 10)
        Me.lb_DataDok.Name = "lb_DataDok"
        Me.lb_DataDok.Size = New System.Drawing.Size(89, 13)
        Me.lb_DataDok.TabIndex = 0
        Me.lb_DataDok.Text = "Data dokumentu:"
        '
        'dt_DataDok
        '
        Me.dt_DataDok.CustomFormat = "yyyy-MM-dd"
        Me.dt_DataDok.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_DataDok.Location = New System.Drawing.Point(149, 6)
        Me.dt_DataDok.Name = "dt_DataDok"
        Me.dt_DataDok.Size = New System.Drawing.Size(93, 20)
        Me.dt_DataDok.TabIndex = 1
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'ch_EdytujDokument
        '
        Me.ch_EdytujDokument.AutoSize = True
        Me.ch_EdytujDokument.Location = New System.Drawing.Point(538, 126)
        Me.ch_EdytujDokument.Name = "ch_EdytujDokument"
        Me.ch_EdytujDokument.Size = New System.Drawing.Size(192, 17)
        Me.ch_EdytujDokument.TabIndex = 17
        Me.ch_EdytujDokument.Text = "Edytuj każdy dokumnent po zapisie"
        Me.ch_EdytujDokument.UseVisualStyleBackColor = True
        '
        'fm_RealizacjaSeryjna
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(1030, 652)
        Me.Controls.Add(Me.pnl_Data)
        Me.Controls.Add(Me.pnl_Kh)
        Me.Controls.Add(Me.pnl_FormaPl)
        Me.Controls.Add(Me.pnl_Drukowanie)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelBt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fm_RealizacjaSeryjna"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Realizacja Seryjna dokumentów"
        Me.PanelBt.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.pnl_Drukowanie.ResumeLayout(False)
        Me.pnl_Drukowanie.PerformLayout()
        Me.gr_DrukujDokument.ResumeLayout(False)
        Me.gr_DrukujDokument.PerformLayout()
        CType(Me.num_IloscKopii, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_FormaPl.ResumeLayout(False)
        Me.pnl_FormaPl.PerformLayout()
        Me.gr_FormaPlatnosci.ResumeLayout(False)
        Me.gr_FormaPlatnosci.PerformLayout()
        CType(Me.num_PKredytKupiecki, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Kh.ResumeLayout(False)
        Me.pnl_Kh.PerformLayout()
        Me.pnl_Data.ResumeLayout(False)
        Me.pnl_Data.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lb_info As Label
    Friend WithEvents bt_realizuj As Button
    Friend WithEvents bt_Anuluj As Button
    Friend WithEvents PanelBt As Panel
    Friend WithEvents PanelTop As Panel
    Friend WithEvents pnl_Drukowanie As Panel
    Friend WithEvents pnl_FormaPl As Panel
    Friend WithEvents tx_info2 As TextBox
    Friend WithEvents ch_DrukujDokument As CheckBox
    Friend WithEvents gr_DrukujDokument As GroupBox
    Friend WithEvents ch_Fiskalizuj As CheckBox
    Friend WithEvents lk_Fiskalizuj As LinkLabel
    Friend WithEvents lb_IloscKopii As Label
    Friend WithEvents lb_Drukarka As Label
    Friend WithEvents lb_WzorzecWydruku As Label
    Friend WithEvents num_IloscKopii As NumericUpDown
    Friend WithEvents lk_WzorzecWydruku As LinkLabel
    Friend WithEvents lk_Drukarka As LinkLabel
    Friend WithEvents lb_FormaPlatnosci As Label
    Friend WithEvents lk_FormaPlatnosci As LinkLabel
    Friend WithEvents gr_FormaPlatnosci As GroupBox
    Friend WithEvents rb_PGotowka As RadioButton
    Friend WithEvents rb_PZaplPrzelewem As RadioButton
    Friend WithEvents rb_PKredyt As RadioButton
    Friend WithEvents rb_PKarta As RadioButton
    Friend WithEvents rb_PKredytKupiecki As RadioButton
    Friend WithEvents lk_PKredytKupiecki As LinkLabel
    Friend WithEvents dt_PKredytKupiecki As DateTimePicker
    Friend WithEvents num_PKredytKupiecki As NumericUpDown
    Friend WithEvents lb_PKredytKupiecki As Label
    Friend WithEvents lk_PKredyt As LinkLabel
    Friend WithEvents lk_PKarta As LinkLabel
    Friend WithEvents pnl_Kh As Panel
    Friend WithEvents pnl_Data As Panel
    Friend WithEvents dt_DataDok As DateTimePicker
    Friend WithEvents lk_Kh As LinkLabel
    Friend WithEvents lb_Kh As Label
    Friend WithEvents lk_Odb As LinkLabel
    Friend WithEvents lb_Odb As Label
    Friend WithEvents lk_KhPoleWlasne As LinkLabel
    Friend WithEvents lk_OdbPoleWlasne As LinkLabel
    Friend WithEvents tx_OdbNazwa As TextBox
    Friend WithEvents tx_KhNazwa As TextBox
    Friend WithEvents lb_KhSymbol As Label
    Friend WithEvents lb_SymbolKh As Label
    Friend WithEvents lb_NazwaKh As Label
    Friend WithEvents lb_OdbSymbol As Label
    Friend WithEvents lb_DataDok As Label
    Friend WithEvents lk_FlagaDst As LinkLabel
    Friend WithEvents lb_FlagaDst As Label
    Friend WithEvents lk_Kategoria As LinkLabel
    Friend WithEvents lb_Kategoria As Label
    Friend WithEvents ch_PrzerwijBlad As CheckBox
    Friend WithEvents lk_BrakTowaru As LinkLabel
    Friend WithEvents lb_BrakTowaru As Label
    Friend WithEvents lk_DokStatus As LinkLabel
    Friend WithEvents lb_DokStatus As Label
    Friend WithEvents ch_UwagiPrzenos As CheckBox
    Friend WithEvents ch_UwagiDokumentRealizowany As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents lk_FlagaSrc As LinkLabel
    Friend WithEvents lb_FlagaSrc As Label
    Friend WithEvents ch_DrukPowiazane As CheckBox
    Friend WithEvents lb_Ceny As Label
    Friend WithEvents lk_Ceny As LinkLabel
    Friend WithEvents ch_Cesja As CheckBox
    Friend WithEvents ch_EdytujDokument As CheckBox
End Class
