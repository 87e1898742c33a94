Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.tab_crx_Kwadraty.SuspendLayout()
        Me.tab_crx_JPKVAT.SuspendLayout()
        Me.tab_crx_KSefQR.SuspendLayout()
        Me.pnl_crx_top.SuspendLayout()
        CType(Me.pic_crx_plus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_crx_top_info.SuspendLayout()
        Me.TabWzorceDomyslne.SuspendLayout()
        CType(Me.grid_WzorceDomyslne, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabWzorceKopiowanie.SuspendLayout()
        CType(Me.grid_wz_cp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMnu_CpWz_Zaznacz.SuspendLayout()
        CType(Me.cmb_CpWz_pdm_dst_image, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabWzorceNaglowki.SuspendLayout()
        CType(Me.grid_NaglStopka, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainStatusStrip.SuspendLayout()
        Me.CMnu_Zaznacz.SuspendLayout()
        CType(Me.pic_SqlPasswordShow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.plus_main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMnuKillSQL.SuspendLayout()
        Me.SuspendLayout()
        '
        'ch_sqlauth
        '
        Me.ch_sqlauth.AutoSize = True
        Me.ch_sqlauth.Location = New System.Drawing.Point(224, 54)
        Me.ch_sqlauth.Name = "ch_sqlauth"
        Me.ch_sqlauth.Size = New System.Drawing.Size(135, 17)
        Me.ch_sqlauth.TabIndex = 4
        Me.ch_sqlauth.Text = "&Autentykacja Windows"
        Me.ch_sqlauth.UseVisualStyleBackColor = True
        '
        'grid_sql
        '
        Me.grid_sql.AllowUserToAddRows = False
        Me.grid_sql.AllowUserToDeleteRows = False
        Me.grid_sql.AllowUserToResizeColumns = False
        Me.grid_sql.AllowUserToResizeRows = False
        Me.grid_sql.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_sql.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.grid_sql.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grid_sql.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_sql.ContextMenuStrip = Me.CMnuGridSQL
        Me.grid_sql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid_sql.Location = New System.Drawing.Point(0, 0)
        Me.grid_sql.Name = "grid_sql"
        Me.grid_sql.ReadOnly = True
        Me.grid_sql.RowHeadersVisible = False
        Me.grid_sql.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_sql.ShowCellToolTips = False
        Me.grid_sql.Size = New System.Drawing.Size(904, 290)
        Me.grid_sql.TabIndex = 0
        '
        'CMnuGridSQL
        '
        Me.CMnuGridSQL.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZaznaczWybraneToolStripMenuItem, Me.ZaznaczAutomatemToolStripMenuItem, Me.ToolStripSeparator3, Me.OdznaczWszystkieToolStripMenuItem, Me.ToolStripSeparator4, Me.ListaBazSchowekToolStripMenuItem})
        Me.CMnuGridSQL.Name = "gridsql_ContexMenu"
        Me.CMnuGridSQL.Size = New System.Drawing.Size(220, 104)
        '
        'ZaznaczWybraneToolStripMenuItem
        '
        Me.ZaznaczWybraneToolStripMenuItem.Name = "ZaznaczWybraneToolStripMenuItem"
        Me.ZaznaczWybraneToolStripMenuItem.ShortcutKeyDisplayString = "F8"
        Me.ZaznaczWybraneToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.ZaznaczWybraneToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ZaznaczWybraneToolStripMenuItem.Text = "Zaznacz wybrane"
        '
        'ZaznaczAutomatemToolStripMenuItem
        '
        Me.ZaznaczAutomatemToolStripMenuItem.Name = "ZaznaczAutomatemToolStripMenuItem"
        Me.ZaznaczAutomatemToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ZaznaczAutomatemToolStripMenuItem.Text = "Zaznacz automatem"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(216, 6)
        '
        'OdznaczWszystkieToolStripMenuItem
        '
        Me.OdznaczWszystkieToolStripMenuItem.Name = "OdznaczWszystkieToolStripMenuItem"
        Me.OdznaczWszystkieToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.OdznaczWszystkieToolStripMenuItem.Text = "Odznacz wszystkie"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(216, 6)
        '
        'ListaBazSchowekToolStripMenuItem
        '
        Me.ListaBazSchowekToolStripMenuItem.Name = "ListaBazSchowekToolStripMenuItem"
        Me.ListaBazSchowekToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ListaBazSchowekToolStripMenuItem.Text = "&Kopiuj listę baz do schowka"
        '
        'Bt_zaloguj
        '
        Me.Bt_zaloguj.Location = New System.Drawing.Point(318, 27)
        Me.Bt_zaloguj.Name = "Bt_zaloguj"
        Me.Bt_zaloguj.Size = New System.Drawing.Size(110, 23)
        Me.Bt_zaloguj.TabIndex = 7
        Me.Bt_zaloguj.Text = "&Zaloguj do serwera"
        Me.Bt_zaloguj.UseVisualStyleBackColor = True
        '
        'tx_SqlSrv
        '
        Me.tx_SqlSrv.Location = New System.Drawing.Point(79, 29)
        Me.tx_SqlSrv.MaxLength = 255
        Me.tx_SqlSrv.Name = "tx_SqlSrv"
        Me.tx_SqlSrv.Size = New System.Drawing.Size(233, 20)
        Me.tx_SqlSrv.TabIndex = 1
        '
        'tx_SqlLogin
        '
        Me.tx_SqlLogin.Location = New System.Drawing.Point(79, 51)
        Me.tx_SqlLogin.MaxLength = 100
        Me.tx_SqlLogin.Name = "tx_SqlLogin"
        Me.tx_SqlLogin.Size = New System.Drawing.Size(139, 20)
        Me.tx_SqlLogin.TabIndex = 3
        '
        'Label_srv
        '
        Me.Label_srv.AutoSize = True
        Me.Label_srv.Location = New System.Drawing.Point(6, 32)
        Me.Label_srv.Name = "Label_srv"
        Me.Label_srv.Size = New System.Drawing.Size(67, 13)
        Me.Label_srv.TabIndex = 0
        Me.Label_srv.Text = "&Serwer SQL:"
        '
        'Label_login
        '
        Me.Label_login.AutoSize = True
        Me.Label_login.Location = New System.Drawing.Point(6, 55)
        Me.Label_login.Name = "Label_login"
        Me.Label_login.Size = New System.Drawing.Size(36, 13)
        Me.Label_login.TabIndex = 2
        Me.Label_login.Text = "&Login:"
        '
        'Label_passwd
        '
        Me.Label_passwd.AutoSize = True
        Me.Label_passwd.Location = New System.Drawing.Point(6, 76)
        Me.Label_passwd.Name = "Label_passwd"
        Me.Label_passwd.Size = New System.Drawing.Size(39, 13)
        Me.Label_passwd.TabIndex = 5
        Me.Label_passwd.Text = "&Hasło:"
        '
        'tx_SqlPasswd
        '
        Me.tx_SqlPasswd.Location = New System.Drawing.Point(79, 73)
        Me.tx_SqlPasswd.MaxLength = 100
        Me.tx_SqlPasswd.Name = "tx_SqlPasswd"
        Me.tx_SqlPasswd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_SqlPasswd.Size = New System.Drawing.Size(139, 20)
        Me.tx_SqlPasswd.TabIndex = 6
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FunkcjeToolStripMenuItem1, Me.OToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(934, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FunkcjeToolStripMenuItem1
        '
        Me.FunkcjeToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WyjdźToolStripMenuItem1})
        Me.FunkcjeToolStripMenuItem1.Name = "FunkcjeToolStripMenuItem1"
        Me.FunkcjeToolStripMenuItem1.Size = New System.Drawing.Size(60, 20)
        Me.FunkcjeToolStripMenuItem1.Text = "&Funkcje"
        '
        'WyjdźToolStripMenuItem1
        '
        Me.WyjdźToolStripMenuItem1.Name = "WyjdźToolStripMenuItem1"
        Me.WyjdźToolStripMenuItem1.Size = New System.Drawing.Size(106, 22)
        Me.WyjdźToolStripMenuItem1.Text = "&Wyjdź"
        '
        'OToolStripMenuItem
        '
        Me.OToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SprawdzCzyNowaWersjaToolStripMenuItem, Me.ToolStripSeparator2, Me.OProgramieToolStripMenuItem1})
        Me.OToolStripMenuItem.Name = "OToolStripMenuItem"
        Me.OToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.OToolStripMenuItem.Text = "&Pomoc"
        '
        'SprawdzCzyNowaWersjaToolStripMenuItem
        '
        Me.SprawdzCzyNowaWersjaToolStripMenuItem.Name = "SprawdzCzyNowaWersjaToolStripMenuItem"
        Me.SprawdzCzyNowaWersjaToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.SprawdzCzyNowaWersjaToolStripMenuItem.Text = "&Sprawdz czy jest nowa wersja programu"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(280, 6)
        '
        'OProgramieToolStripMenuItem1
        '
        Me.OProgramieToolStripMenuItem1.Name = "OProgramieToolStripMenuItem1"
        Me.OProgramieToolStripMenuItem1.Size = New System.Drawing.Size(283, 22)
        Me.OProgramieToolStripMenuItem1.Text = "&O programie"
        '
        'FunkcjeToolStripMenuItem
        '
        Me.FunkcjeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WyjdźToolStripMenuItem})
        Me.FunkcjeToolStripMenuItem.Name = "FunkcjeToolStripMenuItem"
        Me.FunkcjeToolStripMenuItem.Size = New System.Drawing.Size(60, 20)
        Me.FunkcjeToolStripMenuItem.Text = "&Funkcje"
        '
        'WyjdźToolStripMenuItem
        '
        Me.WyjdźToolStripMenuItem.Name = "WyjdźToolStripMenuItem"
        Me.WyjdźToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.WyjdźToolStripMenuItem.Text = "&Wyjdź"
        '
        'PomocToolStripMenuItem
        '
        Me.PomocToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OProgramieToolStripMenuItem})
        Me.PomocToolStripMenuItem.Name = "PomocToolStripMenuItem"
        Me.PomocToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.PomocToolStripMenuItem.Text = "&Pomoc"
        '
        'OProgramieToolStripMenuItem
        '
        Me.OProgramieToolStripMenuItem.Name = "OProgramieToolStripMenuItem"
        Me.OProgramieToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.OProgramieToolStripMenuItem.Text = "&O programie"
        '
        'tx_UK_kopia_z_wersji
        '
        Me.tx_UK_kopia_z_wersji.Location = New System.Drawing.Point(198, 79)
        Me.tx_UK_kopia_z_wersji.Name = "tx_UK_kopia_z_wersji"
        Me.tx_UK_kopia_z_wersji.Size = New System.Drawing.Size(131, 20)
        Me.tx_UK_kopia_z_wersji.TabIndex = 3
        '
        'tx_UK_wersja
        '
        Me.tx_UK_wersja.Location = New System.Drawing.Point(198, 105)
        Me.tx_UK_wersja.Name = "tx_UK_wersja"
        Me.tx_UK_wersja.Size = New System.Drawing.Size(131, 20)
        Me.tx_UK_wersja.TabIndex = 5
        '
        'lb_UK_w_nazwie
        '
        Me.lb_UK_w_nazwie.AutoSize = True
        Me.lb_UK_w_nazwie.Location = New System.Drawing.Point(50, 82)
        Me.lb_UK_w_nazwie.Name = "lb_UK_w_nazwie"
        Me.lb_UK_w_nazwie.Size = New System.Drawing.Size(136, 13)
        Me.lb_UK_w_nazwie.TabIndex = 2
        Me.lb_UK_w_nazwie.Text = "W &nazwie ""kopia z wersji"" :"
        '
        'lb_UK_o_wersji
        '
        Me.lb_UK_o_wersji.AutoSize = True
        Me.lb_UK_o_wersji.Location = New System.Drawing.Point(50, 108)
        Me.lb_UK_o_wersji.Name = "lb_UK_o_wersji"
        Me.lb_UK_o_wersji.Size = New System.Drawing.Size(47, 13)
        Me.lb_UK_o_wersji.TabIndex = 4
        Me.lb_UK_o_wersji.Text = "O w&ersji:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(50, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(271, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Automatyczne zaznaczanie podmiotów"
        '
        'bt_UKZaznacz
        '
        Me.bt_UKZaznacz.Location = New System.Drawing.Point(344, 77)
        Me.bt_UKZaznacz.Name = "bt_UKZaznacz"
        Me.bt_UKZaznacz.Size = New System.Drawing.Size(122, 23)
        Me.bt_UKZaznacz.TabIndex = 6
        Me.bt_UKZaznacz.Text = "&Zaznacz automatem"
        Me.bt_UKZaznacz.UseVisualStyleBackColor = True
        '
        'rb_UK_usun
        '
        Me.rb_UK_usun.AutoSize = True
        Me.rb_UK_usun.Location = New System.Drawing.Point(512, 80)
        Me.rb_UK_usun.Name = "rb_UK_usun"
        Me.rb_UK_usun.Size = New System.Drawing.Size(99, 17)
        Me.rb_UK_usun.TabIndex = 7
        Me.rb_UK_usun.TabStop = True
        Me.rb_UK_usun.Text = "&Usuń bazy SQL"
        Me.rb_UK_usun.UseVisualStyleBackColor = True
        '
        'rb_UK_odlacz
        '
        Me.rb_UK_odlacz.AutoSize = True
        Me.rb_UK_odlacz.Location = New System.Drawing.Point(512, 103)
        Me.rb_UK_odlacz.Name = "rb_UK_odlacz"
        Me.rb_UK_odlacz.Size = New System.Drawing.Size(109, 17)
        Me.rb_UK_odlacz.TabIndex = 8
        Me.rb_UK_odlacz.TabStop = True
        Me.rb_UK_odlacz.Text = "&Odłącz bazy SQL"
        Me.rb_UK_odlacz.UseVisualStyleBackColor = True
        '
        'lb_info_serwis
        '
        Me.lb_info_serwis.AutoSize = True
        Me.lb_info_serwis.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_info_serwis.ForeColor = System.Drawing.Color.Red
        Me.lb_info_serwis.Location = New System.Drawing.Point(544, 31)
        Me.lb_info_serwis.Name = "lb_info_serwis"
        Me.lb_info_serwis.Size = New System.Drawing.Size(359, 18)
        Me.lb_info_serwis.TabIndex = 12
        Me.lb_info_serwis.Text = "SERWIS GT2, Jan Nowak, Firma Przykładowa 2026"
        '
        'tbc
        '
        Me.tbc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbc.Controls.Add(Me.TabUsunKopie)
        Me.tbc.Controls.Add(Me.TabHasla)
        Me.tbc.Controls.Add(Me.TabLicencje)
        Me.tbc.Controls.Add(Me.TabKsiegowe)
        Me.tbc.Controls.Add(Me.TabTestyDane)
        Me.tbc.Controls.Add(Me.TabInneOperacje)
        Me.tbc.Controls.Add(Me.TabImportXLS)
        Me.tbc.Controls.Add(Me.TabSQLBazy)
        Me.tbc.Controls.Add(Me.TabSQLUsers)
        Me.tbc.Controls.Add(Me.TabWzroceWydruku)
        Me.tbc.Location = New System.Drawing.Point(9, 99)
        Me.tbc.Margin = New System.Windows.Forms.Padding(13, 3, 13, 3)
        Me.tbc.Name = "tbc"
        Me.tbc.SelectedIndex = 0
        Me.tbc.ShowToolTips = True
        Me.tbc.Size = New System.Drawing.Size(918, 537)
        Me.tbc.TabIndex = 9
        '
        'TabUsunKopie
        '
        Me.TabUsunKopie.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.TabUsunKopie.Controls.Add(Me.pnl_gridsql)
        Me.TabUsunKopie.Controls.Add(Me.pnl_UsunKopieF8)
        Me.TabUsunKopie.Controls.Add(Me.pnl_UsunKopie3)
        Me.TabUsunKopie.Controls.Add(Me.pnl_UsunKopie1)
        Me.TabUsunKopie.Location = New System.Drawing.Point(4, 22)
        Me.TabUsunKopie.Name = "TabUsunKopie"
        Me.TabUsunKopie.Padding = New System.Windows.Forms.Padding(3)
        Me.TabUsunKopie.Size = New System.Drawing.Size(910, 511)
        Me.TabUsunKopie.TabIndex = 0
        Me.TabUsunKopie.Text = "Usuń/Odłącz Bazy"
        '
        'pnl_gridsql
        '
        Me.pnl_gridsql.Controls.Add(Me.grid_sql)
        Me.pnl_gridsql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_gridsql.Location = New System.Drawing.Point(3, 178)
        Me.pnl_gridsql.Name = "pnl_gridsql"
        Me.pnl_gridsql.Size = New System.Drawing.Size(904, 290)
        Me.pnl_gridsql.TabIndex = 4
        '
        'pnl_UsunKopieF8
        '
        Me.pnl_UsunKopieF8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_UsunKopieF8.Controls.Add(Me.lb_UK_zaznacz_bazy)
        Me.pnl_UsunKopieF8.Controls.Add(Me.tx_UK_sql_F8_filtr)
        Me.pnl_UsunKopieF8.Controls.Add(Me.bt_UK_sql_F8_zamknij)
        Me.pnl_UsunKopieF8.Controls.Add(Me.bt_UK_sql_F8_wybierz)
        Me.pnl_UsunKopieF8.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_UsunKopieF8.Enabled = False
        Me.pnl_UsunKopieF8.Location = New System.Drawing.Point(3, 142)
        Me.pnl_UsunKopieF8.Name = "pnl_UsunKopieF8"
        Me.pnl_UsunKopieF8.Size = New System.Drawing.Size(904, 36)
        Me.pnl_UsunKopieF8.TabIndex = 1
        Me.pnl_UsunKopieF8.Visible = False
        '
        'lb_UK_zaznacz_bazy
        '
        Me.lb_UK_zaznacz_bazy.AutoSize = True
        Me.lb_UK_zaznacz_bazy.Location = New System.Drawing.Point(3, 9)
        Me.lb_UK_zaznacz_bazy.Name = "lb_UK_zaznacz_bazy"
        Me.lb_UK_zaznacz_bazy.Size = New System.Drawing.Size(122, 13)
        Me.lb_UK_zaznacz_bazy.TabIndex = 0
        Me.lb_UK_zaznacz_bazy.Text = "Zaznacz wybrane bazy: "
        Me.lb_UK_zaznacz_bazy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tx_UK_sql_F8_filtr
        '
        Me.tx_UK_sql_F8_filtr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_UK_sql_F8_filtr.Location = New System.Drawing.Point(129, 6)
        Me.tx_UK_sql_F8_filtr.Name = "tx_UK_sql_F8_filtr"
        Me.tx_UK_sql_F8_filtr.Size = New System.Drawing.Size(604, 20)
        Me.tx_UK_sql_F8_filtr.TabIndex = 1
        '
        'bt_UK_sql_F8_zamknij
        '
        Me.bt_UK_sql_F8_zamknij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_UK_sql_F8_zamknij.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bt_UK_sql_F8_zamknij.Location = New System.Drawing.Point(820, 4)
        Me.bt_UK_sql_F8_zamknij.Name = "bt_UK_sql_F8_zamknij"
        Me.bt_UK_sql_F8_zamknij.Size = New System.Drawing.Size(75, 22)
        Me.bt_UK_sql_F8_zamknij.TabIndex = 3
        Me.bt_UK_sql_F8_zamknij.Text = "Zamknij"
        Me.bt_UK_sql_F8_zamknij.UseVisualStyleBackColor = True
        '
        'bt_UK_sql_F8_wybierz
        '
        Me.bt_UK_sql_F8_wybierz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_UK_sql_F8_wybierz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bt_UK_sql_F8_wybierz.Location = New System.Drawing.Point(739, 4)
        Me.bt_UK_sql_F8_wybierz.Name = "bt_UK_sql_F8_wybierz"
        Me.bt_UK_sql_F8_wybierz.Size = New System.Drawing.Size(75, 22)
        Me.bt_UK_sql_F8_wybierz.TabIndex = 2
        Me.bt_UK_sql_F8_wybierz.Text = "Wybierz"
        Me.bt_UK_sql_F8_wybierz.UseVisualStyleBackColor = True
        '
        'pnl_UsunKopie3
        '
        Me.pnl_UsunKopie3.Controls.Add(Me.lk_UK_ZaznaczDok)
        Me.pnl_UsunKopie3.Controls.Add(Me.plus_UK_wszystkie_bazy)
        Me.pnl_UsunKopie3.Controls.Add(Me.chl_UK_WszystkieBazy)
        Me.pnl_UsunKopie3.Controls.Add(Me.bt_UK_UsunOdlacz)
        Me.pnl_UsunKopie3.Controls.Add(Me.lb_UK_ilBaz)
        Me.pnl_UsunKopie3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_UsunKopie3.Location = New System.Drawing.Point(3, 468)
        Me.pnl_UsunKopie3.Name = "pnl_UsunKopie3"
        Me.pnl_UsunKopie3.Size = New System.Drawing.Size(904, 40)
        Me.pnl_UsunKopie3.TabIndex = 2
        '
        'lk_UK_ZaznaczDok
        '
        Me.lk_UK_ZaznaczDok.AutoSize = True
        Me.lk_UK_ZaznaczDok.LinkColor = System.Drawing.Color.Black
        Me.lk_UK_ZaznaczDok.Location = New System.Drawing.Point(149, 16)
        Me.lk_UK_ZaznaczDok.Name = "lk_UK_ZaznaczDok"
        Me.lk_UK_ZaznaczDok.Size = New System.Drawing.Size(74, 13)
        Me.lk_UK_ZaznaczDok.TabIndex = 1
        Me.lk_UK_ZaznaczDok.TabStop = True
        Me.lk_UK_ZaznaczDok.Text = "Zaznacz Bazy"
        '
        'plus_UK_wszystkie_bazy
        '
        Me.plus_UK_wszystkie_bazy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.plus_UK_wszystkie_bazy.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_UK_wszystkie_bazy.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_UK_wszystkie_bazy.Location = New System.Drawing.Point(655, 13)
        Me.plus_UK_wszystkie_bazy.Name = "plus_UK_wszystkie_bazy"
        Me.plus_UK_wszystkie_bazy.Size = New System.Drawing.Size(16, 16)
        Me.plus_UK_wszystkie_bazy.TabIndex = 30
        Me.plus_UK_wszystkie_bazy.TabStop = False
        '
        'chl_UK_WszystkieBazy
        '
        Me.chl_UK_WszystkieBazy.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.chl_UK_WszystkieBazy.AutoSize = True
        Me.chl_UK_WszystkieBazy.Location = New System.Drawing.Point(677, 13)
        Me.chl_UK_WszystkieBazy.Name = "chl_UK_WszystkieBazy"
        Me.chl_UK_WszystkieBazy.Size = New System.Drawing.Size(224, 17)
        Me.chl_UK_WszystkieBazy.TabIndex = 3
        Me.chl_UK_WszystkieBazy.Text = "Pokaż wszystkie bazy (nie tylko Insert GT)"
        Me.chl_UK_WszystkieBazy.UseVisualStyleBackColor = True
        '
        'bt_UK_UsunOdlacz
        '
        Me.bt_UK_UsunOdlacz.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bt_UK_UsunOdlacz.Image = My.Resources.Resources.Delete_16x16
        Me.bt_UK_UsunOdlacz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_UK_UsunOdlacz.Location = New System.Drawing.Point(399, 5)
        Me.bt_UK_UsunOdlacz.Name = "bt_UK_UsunOdlacz"
        Me.bt_UK_UsunOdlacz.Size = New System.Drawing.Size(120, 30)
        Me.bt_UK_UsunOdlacz.TabIndex = 2
        Me.bt_UK_UsunOdlacz.Text = "&Usuń bazy"
        Me.bt_UK_UsunOdlacz.UseVisualStyleBackColor = True
        '
        'lb_UK_ilBaz
        '
        Me.lb_UK_ilBaz.AutoSize = True
        Me.lb_UK_ilBaz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_UK_ilBaz.Location = New System.Drawing.Point(22, 3)
        Me.lb_UK_ilBaz.Name = "lb_UK_ilBaz"
        Me.lb_UK_ilBaz.Size = New System.Drawing.Size(63, 16)
        Me.lb_UK_ilBaz.TabIndex = 0
        Me.lb_UK_ilBaz.Text = "Ilość baz:"
        Me.lb_UK_ilBaz.Visible = False
        '
        'pnl_UsunKopie1
        '
        Me.pnl_UsunKopie1.Controls.Add(Me.pic_NowaWersja)
        Me.pnl_UsunKopie1.Controls.Add(Me.bt_UKZaznacz)
        Me.pnl_UsunKopie1.Controls.Add(Me.lb_UK_o_wersji)
        Me.pnl_UsunKopie1.Controls.Add(Me.lb_UsunKopie_Info)
        Me.pnl_UsunKopie1.Controls.Add(Me.rb_UK_usun)
        Me.pnl_UsunKopie1.Controls.Add(Me.Label3)
        Me.pnl_UsunKopie1.Controls.Add(Me.lb_UK_w_nazwie)
        Me.pnl_UsunKopie1.Controls.Add(Me.tx_UK_kopia_z_wersji)
        Me.pnl_UsunKopie1.Controls.Add(Me.rb_UK_odlacz)
        Me.pnl_UsunKopie1.Controls.Add(Me.tx_UK_wersja)
        Me.pnl_UsunKopie1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_UsunKopie1.Location = New System.Drawing.Point(3, 3)
        Me.pnl_UsunKopie1.Name = "pnl_UsunKopie1"
        Me.pnl_UsunKopie1.Size = New System.Drawing.Size(904, 139)
        Me.pnl_UsunKopie1.TabIndex = 0
        '
        'pic_NowaWersja
        '
        Me.pic_NowaWersja.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_NowaWersja.Image = My.Resources.Resources.nowaWersja
        Me.pic_NowaWersja.Location = New System.Drawing.Point(801, 3)
        Me.pic_NowaWersja.Name = "pic_NowaWersja"
        Me.pic_NowaWersja.Size = New System.Drawing.Size(100, 125)
        Me.pic_NowaWersja.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_NowaWersja.TabIndex = 11
        Me.pic_NowaWersja.TabStop = False
        Me.pic_NowaWersja.Visible = False
        '
        'lb_UsunKopie_Info
        '
        Me.lb_UsunKopie_Info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_UsunKopie_Info.AutoSize = True
        Me.lb_UsunKopie_Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_UsunKopie_Info.Location = New System.Drawing.Point(262, 21)
        Me.lb_UsunKopie_Info.Name = "lb_UsunKopie_Info"
        Me.lb_UsunKopie_Info.Size = New System.Drawing.Size(396, 20)
        Me.lb_UsunKopie_Info.TabIndex = 0
        Me.lb_UsunKopie_Info.Text = "Usuwanie/Odłączanie kopii podmiotów Insert GT"
        '
        'TabHasla
        '
        Me.TabHasla.BackColor = System.Drawing.Color.Azure
        Me.TabHasla.Controls.Add(Me.GridGroupBox)
        Me.TabHasla.Controls.Add(Me.OptionsGroupBox)
        Me.TabHasla.Controls.Add(Me.gr2)
        Me.TabHasla.Controls.Add(Me.gr1)
        Me.TabHasla.Controls.Add(Me.Label10)
        Me.TabHasla.Location = New System.Drawing.Point(4, 22)
        Me.TabHasla.Name = "TabHasla"
        Me.TabHasla.Padding = New System.Windows.Forms.Padding(3)
        Me.TabHasla.Size = New System.Drawing.Size(910, 511)
        Me.TabHasla.TabIndex = 1
        Me.TabHasla.Text = "Użytkownicy"
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GridGroupBox.Controls.Add(Me.tx_grid_user)
        Me.GridGroupBox.Controls.Add(Me.Label78)
        Me.GridGroupBox.Controls.Add(Me.Label77)
        Me.GridGroupBox.Controls.Add(Me.cmb_grid_lista)
        Me.GridGroupBox.Controls.Add(Me.bt_grid_reset)
        Me.GridGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.GridGroupBox.Location = New System.Drawing.Point(87, 387)
        Me.GridGroupBox.Name = "GridGroupBox"
        Me.GridGroupBox.Size = New System.Drawing.Size(721, 100)
        Me.GridGroupBox.TabIndex = 4
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = "Resetowanie Ustawień list i gridów"
        '
        'tx_grid_user
        '
        Me.tx_grid_user.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_grid_user.Location = New System.Drawing.Point(79, 29)
        Me.tx_grid_user.Name = "tx_grid_user"
        Me.tx_grid_user.ReadOnly = True
        Me.tx_grid_user.Size = New System.Drawing.Size(421, 20)
        Me.tx_grid_user.TabIndex = 1
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label78.Location = New System.Drawing.Point(5, 32)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(68, 13)
        Me.Label78.TabIndex = 0
        Me.Label78.Text = "Użytkownik: "
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label77.Location = New System.Drawing.Point(7, 60)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(32, 13)
        Me.Label77.TabIndex = 2
        Me.Label77.Text = "Grid: "
        '
        'cmb_grid_lista
        '
        Me.cmb_grid_lista.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_grid_lista.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmb_grid_lista.FormattingEnabled = True
        Me.cmb_grid_lista.Location = New System.Drawing.Point(45, 57)
        Me.cmb_grid_lista.Name = "cmb_grid_lista"
        Me.cmb_grid_lista.Size = New System.Drawing.Size(455, 21)
        Me.cmb_grid_lista.TabIndex = 3
        '
        'bt_grid_reset
        '
        Me.bt_grid_reset.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.bt_grid_reset.Location = New System.Drawing.Point(525, 29)
        Me.bt_grid_reset.Name = "bt_grid_reset"
        Me.bt_grid_reset.Size = New System.Drawing.Size(174, 49)
        Me.bt_grid_reset.TabIndex = 4
        Me.bt_grid_reset.Text = "Zresetuj ustawienia list i &gridów dla wybranego użytkownika"
        Me.bt_grid_reset.UseVisualStyleBackColor = True
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OptionsGroupBox.Controls.Add(Me.cmb_pdm1_UsrPasswd)
        Me.OptionsGroupBox.Controls.Add(Me.pdm_Gt)
        Me.OptionsGroupBox.Controls.Add(Me.gt_user)
        Me.OptionsGroupBox.Controls.Add(Me.cmb_usr)
        Me.OptionsGroupBox.Controls.Add(Me.tx_haslo_zakodowane_wzor)
        Me.OptionsGroupBox.Controls.Add(Me.Label9)
        Me.OptionsGroupBox.Controls.Add(Me.tx_usrszef)
        Me.OptionsGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.OptionsGroupBox.Location = New System.Drawing.Point(87, 60)
        Me.OptionsGroupBox.Name = "OptionsGroupBox"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(721, 92)
        Me.OptionsGroupBox.TabIndex = 1
        Me.OptionsGroupBox.TabStop = False
        Me.OptionsGroupBox.Text = "Podmiot / Użytkownik"
        '
        'cmb_pdm1_UsrPasswd
        '
        Me.cmb_pdm1_UsrPasswd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm1_UsrPasswd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmb_pdm1_UsrPasswd.FormattingEnabled = True
        Me.cmb_pdm1_UsrPasswd.Location = New System.Drawing.Point(121, 23)
        Me.cmb_pdm1_UsrPasswd.Name = "cmb_pdm1_UsrPasswd"
        Me.cmb_pdm1_UsrPasswd.Size = New System.Drawing.Size(240, 21)
        Me.cmb_pdm1_UsrPasswd.TabIndex = 1
        '
        'pdm_Gt
        '
        Me.pdm_Gt.AutoSize = True
        Me.pdm_Gt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.pdm_Gt.Location = New System.Drawing.Point(7, 26)
        Me.pdm_Gt.Name = "pdm_Gt"
        Me.pdm_Gt.Size = New System.Drawing.Size(66, 13)
        Me.pdm_Gt.TabIndex = 0
        Me.pdm_Gt.Text = "Podmiot GT:"
        '
        'gt_user
        '
        Me.gt_user.AutoSize = True
        Me.gt_user.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.gt_user.Location = New System.Drawing.Point(7, 63)
        Me.gt_user.Name = "gt_user"
        Me.gt_user.Size = New System.Drawing.Size(68, 13)
        Me.gt_user.TabIndex = 2
        Me.gt_user.Text = "Użytkownik: "
        '
        'cmb_usr
        '
        Me.cmb_usr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_usr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmb_usr.FormattingEnabled = True
        Me.cmb_usr.Location = New System.Drawing.Point(121, 60)
        Me.cmb_usr.Name = "cmb_usr"
        Me.cmb_usr.Size = New System.Drawing.Size(240, 21)
        Me.cmb_usr.TabIndex = 3
        '
        'tx_haslo_zakodowane_wzor
        '
        Me.tx_haslo_zakodowane_wzor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_haslo_zakodowane_wzor.Location = New System.Drawing.Point(525, 23)
        Me.tx_haslo_zakodowane_wzor.Name = "tx_haslo_zakodowane_wzor"
        Me.tx_haslo_zakodowane_wzor.ReadOnly = True
        Me.tx_haslo_zakodowane_wzor.Size = New System.Drawing.Size(190, 20)
        Me.tx_haslo_zakodowane_wzor.TabIndex = 6
        Me.tx_haslo_zakodowane_wzor.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label9.Location = New System.Drawing.Point(395, 63)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(92, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Użytkownik Szef: "
        '
        'tx_usrszef
        '
        Me.tx_usrszef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_usrszef.Location = New System.Drawing.Point(494, 60)
        Me.tx_usrszef.Name = "tx_usrszef"
        Me.tx_usrszef.ReadOnly = True
        Me.tx_usrszef.Size = New System.Drawing.Size(220, 20)
        Me.tx_usrszef.TabIndex = 5
        '
        'gr2
        '
        Me.gr2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gr2.Controls.Add(Me.lb_pass_blad_dekode)
        Me.gr2.Controls.Add(Me.tx_pass_zakodowane_do_dek)
        Me.gr2.Controls.Add(Me.tx_pass_odkodowane_do_dek)
        Me.gr2.Controls.Add(Me.bt_pass_odkoduj)
        Me.gr2.Controls.Add(Me.lb_pass_co)
        Me.gr2.Controls.Add(Me.lb_pass_deco)
        Me.gr2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.gr2.Location = New System.Drawing.Point(87, 287)
        Me.gr2.Name = "gr2"
        Me.gr2.Size = New System.Drawing.Size(721, 85)
        Me.gr2.TabIndex = 3
        Me.gr2.TabStop = False
        Me.gr2.Text = "Dekodowanie Hasła Użytkownia / Serwer SQL"
        '
        'lb_pass_blad_dekode
        '
        Me.lb_pass_blad_dekode.AutoSize = True
        Me.lb_pass_blad_dekode.ForeColor = System.Drawing.Color.Red
        Me.lb_pass_blad_dekode.Location = New System.Drawing.Point(428, 51)
        Me.lb_pass_blad_dekode.Name = "lb_pass_blad_dekode"
        Me.lb_pass_blad_dekode.Size = New System.Drawing.Size(245, 13)
        Me.lb_pass_blad_dekode.TabIndex = 5
        Me.lb_pass_blad_dekode.Text = "Błąd: Brak Insert GT lub biblioteki Interop"
        Me.lb_pass_blad_dekode.Visible = False
        '
        'tx_pass_zakodowane_do_dek
        '
        Me.tx_pass_zakodowane_do_dek.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_pass_zakodowane_do_dek.Location = New System.Drawing.Point(170, 19)
        Me.tx_pass_zakodowane_do_dek.Name = "tx_pass_zakodowane_do_dek"
        Me.tx_pass_zakodowane_do_dek.Size = New System.Drawing.Size(240, 20)
        Me.tx_pass_zakodowane_do_dek.TabIndex = 1
        '
        'tx_pass_odkodowane_do_dek
        '
        Me.tx_pass_odkodowane_do_dek.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_pass_odkodowane_do_dek.Location = New System.Drawing.Point(170, 45)
        Me.tx_pass_odkodowane_do_dek.Name = "tx_pass_odkodowane_do_dek"
        Me.tx_pass_odkodowane_do_dek.ReadOnly = True
        Me.tx_pass_odkodowane_do_dek.Size = New System.Drawing.Size(240, 20)
        Me.tx_pass_odkodowane_do_dek.TabIndex = 4
        '
        'bt_pass_odkoduj
        '
        Me.bt_pass_odkoduj.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.bt_pass_odkoduj.Location = New System.Drawing.Point(428, 17)
        Me.bt_pass_odkoduj.Name = "bt_pass_odkoduj"
        Me.bt_pass_odkoduj.Size = New System.Drawing.Size(116, 22)
        Me.bt_pass_odkoduj.TabIndex = 2
        Me.bt_pass_odkoduj.Text = "&Odkoduj Hasło"
        Me.bt_pass_odkoduj.UseVisualStyleBackColor = True
        '
        'lb_pass_co
        '
        Me.lb_pass_co.AutoSize = True
        Me.lb_pass_co.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_pass_co.Location = New System.Drawing.Point(7, 22)
        Me.lb_pass_co.Name = "lb_pass_co"
        Me.lb_pass_co.Size = New System.Drawing.Size(103, 13)
        Me.lb_pass_co.TabIndex = 0
        Me.lb_pass_co.Text = "Hasło zakodowane:"
        '
        'lb_pass_deco
        '
        Me.lb_pass_deco.AutoSize = True
        Me.lb_pass_deco.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_pass_deco.Location = New System.Drawing.Point(7, 48)
        Me.lb_pass_deco.Name = "lb_pass_deco"
        Me.lb_pass_deco.Size = New System.Drawing.Size(109, 13)
        Me.lb_pass_deco.TabIndex = 3
        Me.lb_pass_deco.Text = "Hasło zdekodowane:"
        '
        'gr1
        '
        Me.gr1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gr1.Controls.Add(Me.cb_haslo_niezakodowane)
        Me.gr1.Controls.Add(Me.tx_haslo_zakodowane)
        Me.gr1.Controls.Add(Me.tx_haslo_nowe)
        Me.gr1.Controls.Add(Me.bt_haslo)
        Me.gr1.Controls.Add(Me.lb_haslo_kod_dekod)
        Me.gr1.Controls.Add(Me.lbl_haslo)
        Me.gr1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.gr1.Location = New System.Drawing.Point(87, 167)
        Me.gr1.Name = "gr1"
        Me.gr1.Size = New System.Drawing.Size(721, 105)
        Me.gr1.TabIndex = 2
        Me.gr1.TabStop = False
        Me.gr1.Text = "Hasło użytkownika"
        '
        'cb_haslo_niezakodowane
        '
        Me.cb_haslo_niezakodowane.AutoSize = True
        Me.cb_haslo_niezakodowane.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cb_haslo_niezakodowane.Location = New System.Drawing.Point(10, 21)
        Me.cb_haslo_niezakodowane.Name = "cb_haslo_niezakodowane"
        Me.cb_haslo_niezakodowane.Size = New System.Drawing.Size(271, 17)
        Me.cb_haslo_niezakodowane.TabIndex = 0
        Me.cb_haslo_niezakodowane.Text = "&Hasło w wersji niezakodowanej (wpisane normalnie)"
        Me.cb_haslo_niezakodowane.UseVisualStyleBackColor = True
        '
        'tx_haslo_zakodowane
        '
        Me.tx_haslo_zakodowane.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_haslo_zakodowane.Location = New System.Drawing.Point(170, 44)
        Me.tx_haslo_zakodowane.Name = "tx_haslo_zakodowane"
        Me.tx_haslo_zakodowane.ReadOnly = True
        Me.tx_haslo_zakodowane.Size = New System.Drawing.Size(240, 20)
        Me.tx_haslo_zakodowane.TabIndex = 2
        '
        'tx_haslo_nowe
        '
        Me.tx_haslo_nowe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_haslo_nowe.Location = New System.Drawing.Point(170, 70)
        Me.tx_haslo_nowe.Name = "tx_haslo_nowe"
        Me.tx_haslo_nowe.Size = New System.Drawing.Size(240, 20)
        Me.tx_haslo_nowe.TabIndex = 4
        '
        'bt_haslo
        '
        Me.bt_haslo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.bt_haslo.Location = New System.Drawing.Point(428, 68)
        Me.bt_haslo.Name = "bt_haslo"
        Me.bt_haslo.Size = New System.Drawing.Size(116, 22)
        Me.bt_haslo.TabIndex = 5
        Me.bt_haslo.Text = "&Zmień hasło"
        Me.bt_haslo.UseVisualStyleBackColor = True
        '
        'lb_haslo_kod_dekod
        '
        Me.lb_haslo_kod_dekod.AutoSize = True
        Me.lb_haslo_kod_dekod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_haslo_kod_dekod.Location = New System.Drawing.Point(7, 47)
        Me.lb_haslo_kod_dekod.Name = "lb_haslo_kod_dekod"
        Me.lb_haslo_kod_dekod.Size = New System.Drawing.Size(103, 13)
        Me.lb_haslo_kod_dekod.TabIndex = 1
        Me.lb_haslo_kod_dekod.Text = "Hasło zakodowane:"
        '
        'lbl_haslo
        '
        Me.lbl_haslo.AutoSize = True
        Me.lbl_haslo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbl_haslo.Location = New System.Drawing.Point(7, 73)
        Me.lbl_haslo.Name = "lbl_haslo"
        Me.lbl_haslo.Size = New System.Drawing.Size(132, 13)
        Me.lbl_haslo.TabIndex = 3
        Me.lbl_haslo.Text = "Nowe hasło zakodowane:"
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label10.Location = New System.Drawing.Point(246, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(350, 20)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Zmiana parametrów użytkownika Insert GT"
        '
        'TabLicencje
        '
        Me.TabLicencje.BackColor = System.Drawing.Color.Cornsilk
        Me.TabLicencje.Controls.Add(Me.bt_lic_Save)
        Me.TabLicencje.Controls.Add(Me.bt_lic_Load)
        Me.TabLicencje.Controls.Add(Me.bt_lic_CzyscLicencje)
        Me.TabLicencje.Controls.Add(Me.gr_tb3_pdm)
        Me.TabLicencje.Controls.Add(Me.lb_Lic_Reset)
        Me.TabLicencje.Controls.Add(Me.bt_lic_PodmienLic)
        Me.TabLicencje.Location = New System.Drawing.Point(4, 22)
        Me.TabLicencje.Name = "TabLicencje"
        Me.TabLicencje.Size = New System.Drawing.Size(910, 511)
        Me.TabLicencje.TabIndex = 2
        Me.TabLicencje.Text = "Resetowanie Licencji"
        '
        'bt_lic_Save
        '
        Me.bt_lic_Save.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_lic_Save.Image = My.Resources.Resources.Save_24x24
        Me.bt_lic_Save.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_lic_Save.Location = New System.Drawing.Point(752, 454)
        Me.bt_lic_Save.Name = "bt_lic_Save"
        Me.bt_lic_Save.Size = New System.Drawing.Size(125, 40)
        Me.bt_lic_Save.TabIndex = 5
        Me.bt_lic_Save.Text = "&Zapisz licencję"
        Me.bt_lic_Save.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_lic_Save.UseVisualStyleBackColor = True
        '
        'bt_lic_Load
        '
        Me.bt_lic_Load.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_lic_Load.Image = My.Resources.Resources.Files_icon_24x24
        Me.bt_lic_Load.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_lic_Load.Location = New System.Drawing.Point(621, 454)
        Me.bt_lic_Load.Name = "bt_lic_Load"
        Me.bt_lic_Load.Size = New System.Drawing.Size(125, 40)
        Me.bt_lic_Load.TabIndex = 4
        Me.bt_lic_Load.Text = "W&czytaj licencję"
        Me.bt_lic_Load.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_lic_Load.UseVisualStyleBackColor = True
        '
        'bt_lic_CzyscLicencje
        '
        Me.bt_lic_CzyscLicencje.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_lic_CzyscLicencje.Image = My.Resources.Resources.ClearAll_24x24
        Me.bt_lic_CzyscLicencje.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_lic_CzyscLicencje.Location = New System.Drawing.Point(490, 454)
        Me.bt_lic_CzyscLicencje.Name = "bt_lic_CzyscLicencje"
        Me.bt_lic_CzyscLicencje.Size = New System.Drawing.Size(125, 40)
        Me.bt_lic_CzyscLicencje.TabIndex = 3
        Me.bt_lic_CzyscLicencje.Text = "&Wyczyść licencje"
        Me.bt_lic_CzyscLicencje.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_lic_CzyscLicencje.UseVisualStyleBackColor = True
        '
        'gr_tb3_pdm
        '
        Me.gr_tb3_pdm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gr_tb3_pdm.Controls.Add(Me.ch_pdm_Lic_OdlaczKontoInsert)
        Me.gr_tb3_pdm.Controls.Add(Me.spc_ResetLic)
        Me.gr_tb3_pdm.Controls.Add(Me.cmb_pdm_lic_BiuroRach)
        Me.gr_tb3_pdm.Controls.Add(Me.Label27)
        Me.gr_tb3_pdm.Location = New System.Drawing.Point(15, 38)
        Me.gr_tb3_pdm.Name = "gr_tb3_pdm"
        Me.gr_tb3_pdm.Size = New System.Drawing.Size(878, 410)
        Me.gr_tb3_pdm.TabIndex = 1
        Me.gr_tb3_pdm.TabStop = False
        Me.gr_tb3_pdm.Text = "Podmioty"
        '
        'ch_pdm_Lic_OdlaczKontoInsert
        '
        Me.ch_pdm_Lic_OdlaczKontoInsert.AutoSize = True
        Me.ch_pdm_Lic_OdlaczKontoInsert.Checked = True
        Me.ch_pdm_Lic_OdlaczKontoInsert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_pdm_Lic_OdlaczKontoInsert.Location = New System.Drawing.Point(324, 377)
        Me.ch_pdm_Lic_OdlaczKontoInsert.Name = "ch_pdm_Lic_OdlaczKontoInsert"
        Me.ch_pdm_Lic_OdlaczKontoInsert.Size = New System.Drawing.Size(221, 17)
        Me.ch_pdm_Lic_OdlaczKontoInsert.TabIndex = 3
        Me.ch_pdm_Lic_OdlaczKontoInsert.Text = "Odłącz konto Insert po podmianie licencji"
        Me.ch_pdm_Lic_OdlaczKontoInsert.UseVisualStyleBackColor = True
        '
        'spc_ResetLic
        '
        Me.spc_ResetLic.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spc_ResetLic.IsSplitterFixed = True
        Me.spc_ResetLic.Location = New System.Drawing.Point(6, 19)
        Me.spc_ResetLic.Name = "spc_ResetLic"
        '
        'spc_ResetLic.Panel1
        '
        Me.spc_ResetLic.Panel1.Controls.Add(Me.Label7)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.cmb_pdm2_list)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.Label14)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.lk_lic_odznacz_wszystkie)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.cmb_pdm2_licDst_txt)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.Label17)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.lk_lic_dopasowanie)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.Label5)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.Label18)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.bt_lic_zaznacz)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.cmb_pdm2_image)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.Label19)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.lk_lic_prg)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.cmb_pdm2_lb)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.Label20)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.p1_kdr)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.p1_sgt)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.p1_ksg)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.p1_wer)
        Me.spc_ResetLic.Panel1.Controls.Add(Me.p1_crm)
        Me.spc_ResetLic.Panel1MinSize = 50
        '
        'spc_ResetLic.Panel2
        '
        Me.spc_ResetLic.Panel2.Controls.Add(Me.Label8)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.Label6)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.p2_wer)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.cmb_pdm3_licSrc)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.p2_crm)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.p2_kdr)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.Label21)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.p2_ksg)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.Label22)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.p2_Sgt)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.Label23)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.Label25)
        Me.spc_ResetLic.Panel2.Controls.Add(Me.Label24)
        Me.spc_ResetLic.Panel2MinSize = 50
        Me.spc_ResetLic.Size = New System.Drawing.Size(866, 294)
        Me.spc_ResetLic.SplitterDistance = 426
        Me.spc_ResetLic.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label7.Location = New System.Drawing.Point(69, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(263, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Podmiot w którym zmieniamy licencję"
        '
        'cmb_pdm2_list
        '
        Me.cmb_pdm2_list.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_pdm2_list.ContextMenuStrip = Me.cmb_pdm2_ContextMenuStrip
        Me.cmb_pdm2_list.FormattingEnabled = True
        Me.cmb_pdm2_list.HorizontalScrollbar = True
        Me.cmb_pdm2_list.Location = New System.Drawing.Point(6, 9)
        Me.cmb_pdm2_list.Name = "cmb_pdm2_list"
        Me.cmb_pdm2_list.Size = New System.Drawing.Size(98, 19)
        Me.cmb_pdm2_list.TabIndex = 3
        Me.cmb_pdm2_list.Visible = False
        '
        'cmb_pdm2_ContextMenuStrip
        '
        Me.cmb_pdm2_ContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZaznaczWszystkieToolStripMenuItem, Me.OdznaczWszystkoToolStripMenuItem})
        Me.cmb_pdm2_ContextMenuStrip.Name = "cmb_pdm2_ContextMenuStrip"
        Me.cmb_pdm2_ContextMenuStrip.Size = New System.Drawing.Size(170, 48)
        '
        'ZaznaczWszystkieToolStripMenuItem
        '
        Me.ZaznaczWszystkieToolStripMenuItem.Name = "ZaznaczWszystkieToolStripMenuItem"
        Me.ZaznaczWszystkieToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.ZaznaczWszystkieToolStripMenuItem.Text = "&Zaznacz wszystko"
        '
        'OdznaczWszystkoToolStripMenuItem
        '
        Me.OdznaczWszystkoToolStripMenuItem.Name = "OdznaczWszystkoToolStripMenuItem"
        Me.OdznaczWszystkoToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.OdznaczWszystkoToolStripMenuItem.Text = "&Odznacz wszystko"
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label14.Location = New System.Drawing.Point(50, 164)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(79, 13)
        Me.Label14.TabIndex = 9
        Me.Label14.Text = "Subiekt GT: "
        '
        'lk_lic_odznacz_wszystkie
        '
        Me.lk_lic_odznacz_wszystkie.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lk_lic_odznacz_wszystkie.AutoSize = True
        Me.lk_lic_odznacz_wszystkie.LinkColor = System.Drawing.Color.Black
        Me.lk_lic_odznacz_wszystkie.Location = New System.Drawing.Point(87, 132)
        Me.lk_lic_odznacz_wszystkie.Name = "lk_lic_odznacz_wszystkie"
        Me.lk_lic_odznacz_wszystkie.Size = New System.Drawing.Size(142, 13)
        Me.lk_lic_odznacz_wszystkie.TabIndex = 8
        Me.lk_lic_odznacz_wszystkie.TabStop = True
        Me.lk_lic_odznacz_wszystkie.Text = "Odznacz wszystkie podmioty"
        '
        'cmb_pdm2_licDst_txt
        '
        Me.cmb_pdm2_licDst_txt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_pdm2_licDst_txt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmb_pdm2_licDst_txt.CausesValidation = False
        Me.cmb_pdm2_licDst_txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmb_pdm2_licDst_txt.ImeMode = System.Windows.Forms.ImeMode.AlphaFull
        Me.cmb_pdm2_licDst_txt.Location = New System.Drawing.Point(82, 44)
        Me.cmb_pdm2_licDst_txt.Name = "cmb_pdm2_licDst_txt"
        Me.cmb_pdm2_licDst_txt.ReadOnly = True
        Me.cmb_pdm2_licDst_txt.Size = New System.Drawing.Size(299, 20)
        Me.cmb_pdm2_licDst_txt.TabIndex = 2
        Me.cmb_pdm2_licDst_txt.WordWrap = False
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label17.Location = New System.Drawing.Point(50, 214)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(47, 13)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "Kadry: "
        '
        'lk_lic_dopasowanie
        '
        Me.lk_lic_dopasowanie.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lk_lic_dopasowanie.AutoSize = True
        Me.lk_lic_dopasowanie.LinkColor = System.Drawing.Color.Black
        Me.lk_lic_dopasowanie.Location = New System.Drawing.Point(87, 111)
        Me.lk_lic_dopasowanie.Name = "lk_lic_dopasowanie"
        Me.lk_lic_dopasowanie.Size = New System.Drawing.Size(99, 13)
        Me.lk_lic_dopasowanie.TabIndex = 6
        Me.lk_lic_dopasowanie.TabStop = True
        Me.lk_lic_dopasowanie.Text = "Jeden z programów"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 46)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Podmiot GT:"
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label18.Location = New System.Drawing.Point(50, 189)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(82, 13)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Księgowość: "
        '
        'bt_lic_zaznacz
        '
        Me.bt_lic_zaznacz.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.bt_lic_zaznacz.Location = New System.Drawing.Point(224, 106)
        Me.bt_lic_zaznacz.Name = "bt_lic_zaznacz"
        Me.bt_lic_zaznacz.Size = New System.Drawing.Size(166, 23)
        Me.bt_lic_zaznacz.TabIndex = 7
        Me.bt_lic_zaznacz.Text = "Zaznacz podmioty z programami"
        Me.bt_lic_zaznacz.UseVisualStyleBackColor = True
        '
        'cmb_pdm2_image
        '
        Me.cmb_pdm2_image.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_pdm2_image.Image = CType(resources.GetObject("cmb_pdm2_image.Image"), System.Drawing.Image)
        Me.cmb_pdm2_image.Location = New System.Drawing.Point(381, 43)
        Me.cmb_pdm2_image.Name = "cmb_pdm2_image"
        Me.cmb_pdm2_image.Size = New System.Drawing.Size(17, 21)
        Me.cmb_pdm2_image.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.cmb_pdm2_image.TabIndex = 31
        Me.cmb_pdm2_image.TabStop = False
        '
        'Label19
        '
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label19.Location = New System.Drawing.Point(50, 239)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(42, 13)
        Me.Label19.TabIndex = 15
        Me.Label19.Text = "CRM: "
        '
        'lk_lic_prg
        '
        Me.lk_lic_prg.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lk_lic_prg.AutoSize = True
        Me.lk_lic_prg.LinkColor = System.Drawing.Color.Black
        Me.lk_lic_prg.Location = New System.Drawing.Point(87, 90)
        Me.lk_lic_prg.MaximumSize = New System.Drawing.Size(300, 13)
        Me.lk_lic_prg.Name = "lk_lic_prg"
        Me.lk_lic_prg.Size = New System.Drawing.Size(168, 13)
        Me.lk_lic_prg.TabIndex = 5
        Me.lk_lic_prg.TabStop = True
        Me.lk_lic_prg.Text = "Wybierz programy do zaznaczenia"
        '
        'cmb_pdm2_lb
        '
        Me.cmb_pdm2_lb.Anchor = System.Windows.Forms.AnchorStyles.Top
    End Sub

End Class
