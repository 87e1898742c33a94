Partial Class Form1
    Inherits System.Windows.Forms.Form

    'UWAGA: następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Możesz to modyfikować, używając Projektanta formularzy systemu Windows. 
    'Nie należy modyfikować za pomocą edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.grid_insmail.AllowUserToDeleteRows = False
        Me.grid_insmail.AllowUserToResizeColumns = False
        Me.grid_insmail.AllowUserToResizeRows = False
        Me.grid_insmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grid_insmail.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_insmail.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grid_insmail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_insmail.ContextMenuStrip = Me.CMnu_InsMail_Zaznacz
        Me.grid_insmail.Location = New System.Drawing.Point(6, 180)
        Me.grid_insmail.Name = "grid_insmail"
        Me.grid_insmail.ReadOnly = True
        Me.grid_insmail.RowHeadersVisible = False
        Me.grid_insmail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_insmail.ShowCellToolTips = False
        Me.grid_insmail.Size = New System.Drawing.Size(878, 212)
        Me.grid_insmail.TabIndex = 21
        '
        'CMnu_InsMail_Zaznacz
        '
        Me.CMnu_InsMail_Zaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemInsMail_Zaznacz, Me.MenuItemInsMail_Odznacz})
        Me.CMnu_InsMail_Zaznacz.Name = "CMnu_Zaznacz"
        Me.CMnu_InsMail_Zaznacz.Size = New System.Drawing.Size(174, 48)
        '
        'MenuItemInsMail_Zaznacz
        '
        Me.MenuItemInsMail_Zaznacz.Name = "MenuItemInsMail_Zaznacz"
        Me.MenuItemInsMail_Zaznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemInsMail_Zaznacz.Text = "&Zaznacz Wszystkie"
        '
        'MenuItemInsMail_Odznacz
        '
        Me.MenuItemInsMail_Odznacz.Name = "MenuItemInsMail_Odznacz"
        Me.MenuItemInsMail_Odznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemInsMail_Odznacz.Text = "&Odznacz Wszystkie"
        '
        'bt_insmail_off
        '
        Me.bt_insmail_off.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_insmail_off.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_insmail_off.Image = My.Resources.Resources.switch_off_16x16
        Me.bt_insmail_off.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_insmail_off.Location = New System.Drawing.Point(718, 398)
        Me.bt_insmail_off.Name = "bt_insmail_off"
        Me.bt_insmail_off.Size = New System.Drawing.Size(166, 32)
        Me.bt_insmail_off.TabIndex = 25
        Me.bt_insmail_off.Text = "W&yłącz obsługę InsMail"
        Me.bt_insmail_off.UseVisualStyleBackColor = False
        '
        'bt_insmail_on
        '
        Me.bt_insmail_on.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_insmail_on.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_insmail_on.Image = My.Resources.Resources.switch_on_16x16
        Me.bt_insmail_on.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_insmail_on.Location = New System.Drawing.Point(514, 398)
        Me.bt_insmail_on.Name = "bt_insmail_on"
        Me.bt_insmail_on.Size = New System.Drawing.Size(185, 32)
        Me.bt_insmail_on.TabIndex = 24
        Me.bt_insmail_on.Text = "Włącz/Ustaw &obsługę InsMail"
        Me.bt_insmail_on.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_insmail_on.UseVisualStyleBackColor = False
        '
        'TabAktualizacje
        '
        Me.TabAktualizacje.BackColor = System.Drawing.Color.LightYellow
        Me.TabAktualizacje.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TabAktualizacje.Controls.Add(Me.ch_uzytk_instalacja)
        Me.TabAktualizacje.Controls.Add(Me.Label74)
        Me.TabAktualizacje.Controls.Add(Me.tx_aa_lokalizacja)
        Me.TabAktualizacje.Controls.Add(Me.cmb_aa_stacja)
        Me.TabAktualizacje.Controls.Add(Me.Label73)
        Me.TabAktualizacje.Controls.Add(Me.Label29)
        Me.TabAktualizacje.Controls.Add(Me.rb_aa_inst_sieciowa)
        Me.TabAktualizacje.Controls.Add(Me.rb_aa_inst_lokalna)
        Me.TabAktualizacje.Controls.Add(Me.ch_aa_usuwaj_inst)
        Me.TabAktualizacje.Controls.Add(Me.ch_aa_proponuj_instalacje_zamykanie)
        Me.TabAktualizacje.Controls.Add(Me.ch_aa_automat_pobieraj)
        Me.TabAktualizacje.Controls.Add(Me.lb_aa_opis)
        Me.TabAktualizacje.Controls.Add(Me.lk_aa_zaznacz)
        Me.TabAktualizacje.Controls.Add(Me.Label76)
        Me.TabAktualizacje.Controls.Add(Me.grid_aa)
        Me.TabAktualizacje.Controls.Add(Me.bt_aa_ustaw)
        Me.TabAktualizacje.Controls.Add(Me.pic_aa_folder)
        Me.TabAktualizacje.Location = New System.Drawing.Point(4, 22)
        Me.TabAktualizacje.Name = "TabAktualizacje"
        Me.TabAktualizacje.Size = New System.Drawing.Size(893, 442)
        Me.TabAktualizacje.TabIndex = 6
        Me.TabAktualizacje.Text = "Obsługa aktualizacji"
        '
        'ch_uzytk_instalacja
        '
        Me.ch_uzytk_instalacja.AutoSize = True
        Me.ch_uzytk_instalacja.Location = New System.Drawing.Point(8, 89)
        Me.ch_uzytk_instalacja.Name = "ch_uzytk_instalacja"
        Me.ch_uzytk_instalacja.Size = New System.Drawing.Size(388, 17)
        Me.ch_uzytk_instalacja.TabIndex = 3
        Me.ch_uzytk_instalacja.Text = "Zabierz użytkownikom (poza Szefem) uprawnienie do instalacji nowych wersji"
        Me.ch_uzytk_instalacja.UseVisualStyleBackColor = True
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(554, 100)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(65, 13)
        Me.Label74.TabIndex = 10
        Me.Label74.Text = "za pobranie:"
        '
        'tx_aa_lokalizacja
        '
        Me.tx_aa_lokalizacja.Enabled = False
        Me.tx_aa_lokalizacja.Location = New System.Drawing.Point(564, 61)
        Me.tx_aa_lokalizacja.MaxLength = 512
        Me.tx_aa_lokalizacja.Name = "tx_aa_lokalizacja"
        Me.tx_aa_lokalizacja.Size = New System.Drawing.Size(248, 20)
        Me.tx_aa_lokalizacja.TabIndex = 8
        '
        'cmb_aa_stacja
        '
        Me.cmb_aa_stacja.Enabled = False
        Me.cmb_aa_stacja.FormattingEnabled = True
        Me.cmb_aa_stacja.Location = New System.Drawing.Point(628, 87)
        Me.cmb_aa_stacja.Name = "cmb_aa_stacja"
        Me.cmb_aa_stacja.Size = New System.Drawing.Size(211, 21)
        Me.cmb_aa_stacja.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.cmb_aa_stacja, "Po chwili zostanie zaktualizowana lista komputerów")
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(492, 87)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(127, 13)
        Me.Label73.TabIndex = 9
        Me.Label73.Text = "Komputer odpowiedzialny"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(495, 65)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(66, 13)
        Me.Label29.TabIndex = 7
        Me.Label29.Text = "Lokalizacja: "
        '
        'rb_aa_inst_sieciowa
        '
        Me.rb_aa_inst_sieciowa.AutoSize = True
        Me.rb_aa_inst_sieciowa.Location = New System.Drawing.Point(495, 42)
        Me.rb_aa_inst_sieciowa.Name = "rb_aa_inst_sieciowa"
        Me.rb_aa_inst_sieciowa.Size = New System.Drawing.Size(114, 17)
        Me.rb_aa_inst_sieciowa.TabIndex = 6
        Me.rb_aa_inst_sieciowa.Text = "Instalacja sieciowa"
        Me.rb_aa_inst_sieciowa.UseVisualStyleBackColor = True
        '
        'rb_aa_inst_lokalna
        '
        Me.rb_aa_inst_lokalna.AutoSize = True
        Me.rb_aa_inst_lokalna.Checked = True
        Me.rb_aa_inst_lokalna.Location = New System.Drawing.Point(293, 42)
        Me.rb_aa_inst_lokalna.Name = "rb_aa_inst_lokalna"
        Me.rb_aa_inst_lokalna.Size = New System.Drawing.Size(107, 17)
        Me.rb_aa_inst_lokalna.TabIndex = 4
        Me.rb_aa_inst_lokalna.TabStop = True
        Me.rb_aa_inst_lokalna.Text = "Instalacja lokalna"
        Me.rb_aa_inst_lokalna.UseVisualStyleBackColor = True
        '
        'ch_aa_usuwaj_inst
        '
        Me.ch_aa_usuwaj_inst.AutoSize = True
        Me.ch_aa_usuwaj_inst.Location = New System.Drawing.Point(306, 65)
        Me.ch_aa_usuwaj_inst.Name = "ch_aa_usuwaj_inst"
        Me.ch_aa_usuwaj_inst.Size = New System.Drawing.Size(171, 17)
        Me.ch_aa_usuwaj_inst.TabIndex = 5
        Me.ch_aa_usuwaj_inst.Text = "Usuwaj wykorzystane pliki inst."
        Me.ch_aa_usuwaj_inst.UseVisualStyleBackColor = True
        '
        'ch_aa_proponuj_instalacje_zamykanie
        '
        Me.ch_aa_proponuj_instalacje_zamykanie.AutoSize = True
        Me.ch_aa_proponuj_instalacje_zamykanie.Location = New System.Drawing.Point(8, 65)
        Me.ch_aa_proponuj_instalacje_zamykanie.Name = "ch_aa_proponuj_instalacje_zamykanie"
        Me.ch_aa_proponuj_instalacje_zamykanie.Size = New System.Drawing.Size(271, 17)
        Me.ch_aa_proponuj_instalacje_zamykanie.TabIndex = 2
        Me.ch_aa_proponuj_instalacje_zamykanie.Text = "Proponuj instalację nowej wersji podczas zamykania"
        Me.ch_aa_proponuj_instalacje_zamykanie.UseVisualStyleBackColor = True
        '
        'ch_aa_automat_pobieraj
        '
        Me.ch_aa_automat_pobieraj.AutoSize = True
        Me.ch_aa_automat_pobieraj.Checked = True
        Me.ch_aa_automat_pobieraj.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_aa_automat_pobieraj.Location = New System.Drawing.Point(8, 42)
        Me.ch_aa_automat_pobieraj.Name = "ch_aa_automat_pobieraj"
        Me.ch_aa_automat_pobieraj.Size = New System.Drawing.Size(197, 17)
        Me.ch_aa_automat_pobieraj.TabIndex = 1
        Me.ch_aa_automat_pobieraj.Text = "Automatycznie pobieraj nową wersję"
        Me.ch_aa_automat_pobieraj.UseVisualStyleBackColor = True
        '
        'lb_aa_opis
        '
        Me.lb_aa_opis.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_aa_opis.AutoSize = True
        Me.lb_aa_opis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_aa_opis.Location = New System.Drawing.Point(199, 9)
        Me.lb_aa_opis.Name = "lb_aa_opis"
        Me.lb_aa_opis.Size = New System.Drawing.Size(482, 20)
        Me.lb_aa_opis.TabIndex = 0
        Me.lb_aa_opis.Text = "Zbiorcze ustawianie parametrów automatycznej aktualizacji"
        '
        'lk_aa_zaznacz
        '
        Me.lk_aa_zaznacz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lk_aa_zaznacz.AutoSize = True
        Me.lk_aa_zaznacz.LinkColor = System.Drawing.Color.Black
        Me.lk_aa_zaznacz.Location = New System.Drawing.Point(5, 409)
        Me.lk_aa_zaznacz.Name = "lk_aa_zaznacz"
        Me.lk_aa_zaznacz.Size = New System.Drawing.Size(73, 13)
        Me.lk_aa_zaznacz.TabIndex = 14
        Me.lk_aa_zaznacz.TabStop = True
        Me.lk_aa_zaznacz.Text = "Zaznacz bazy"
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(5, 115)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(96, 13)
        Me.Label76.TabIndex = 12
        Me.Label76.Text = "Zaznacz podmioty:"
        '
        'grid_aa
        '
        Me.grid_aa.AllowUserToAddRows = False
        Me.grid_aa.AllowUserToDeleteRows = False
        Me.grid_aa.AllowUserToResizeColumns = False
        Me.grid_aa.AllowUserToResizeRows = False
        Me.grid_aa.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_aa.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_aa.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grid_aa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_aa.ContextMenuStrip = Me.CMnu_AA_Zaznacz
        Me.grid_aa.Location = New System.Drawing.Point(8, 131)
        Me.grid_aa.Name = "grid_aa"
        Me.grid_aa.ReadOnly = True
        Me.grid_aa.RowHeadersVisible = False
        Me.grid_aa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_aa.ShowCellToolTips = False
        Me.grid_aa.Size = New System.Drawing.Size(878, 258)
        Me.grid_aa.TabIndex = 13
        '
        'CMnu_AA_Zaznacz
        '
        Me.CMnu_AA_Zaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemAA_Zaznacz, Me.MenuItemAA_Odznacz})
        Me.CMnu_AA_Zaznacz.Name = "CMnu_Zaznacz"
        Me.CMnu_AA_Zaznacz.Size = New System.Drawing.Size(174, 48)
        '
        'MenuItemAA_Zaznacz
        '
        Me.MenuItemAA_Zaznacz.Name = "MenuItemAA_Zaznacz"
        Me.MenuItemAA_Zaznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemAA_Zaznacz.Text = "&Zaznacz Wszystkie"
        '
        'MenuItemAA_Odznacz
        '
        Me.MenuItemAA_Odznacz.Name = "MenuItemAA_Odznacz"
        Me.MenuItemAA_Odznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemAA_Odznacz.Text = "&Odznacz Wszystkie"
        '
        'bt_aa_ustaw
        '
        Me.bt_aa_ustaw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_aa_ustaw.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_aa_ustaw.Image = My.Resources.Resources.Internet_Options_icon_16x16
        Me.bt_aa_ustaw.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_aa_ustaw.Location = New System.Drawing.Point(645, 399)
        Me.bt_aa_ustaw.Name = "bt_aa_ustaw"
        Me.bt_aa_ustaw.Size = New System.Drawing.Size(241, 32)
        Me.bt_aa_ustaw.TabIndex = 16
        Me.bt_aa_ustaw.Text = "Ustaw parametry Automatycznej &Aktualizacji"
        Me.bt_aa_ustaw.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_aa_ustaw.UseVisualStyleBackColor = False
        '
        'pic_aa_folder
        '
        Me.pic_aa_folder.Image = My.Resources.Resources.Folder_16x16
        Me.pic_aa_folder.InitialImage = CType(resources.GetObject("pic_aa_folder.InitialImage"), System.Drawing.Image)
        Me.pic_aa_folder.Location = New System.Drawing.Point(815, 63)
        Me.pic_aa_folder.Name = "pic_aa_folder"
        Me.pic_aa_folder.Size = New System.Drawing.Size(20, 20)
        Me.pic_aa_folder.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_aa_folder.TabIndex = 46
        Me.pic_aa_folder.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pic_aa_folder, "Wybierz folder")
        '
        'TabSkutekMag
        '
        Me.TabSkutekMag.BackColor = System.Drawing.Color.LightYellow
        Me.TabSkutekMag.Controls.Add(Me.ch_sm_wywolaj_kontynuuj)
        Me.TabSkutekMag.Controls.Add(Me.lb_sm_uwaga)
        Me.TabSkutekMag.Controls.Add(Me.lb_sm_Dokum)
        Me.TabSkutekMag.Controls.Add(Me.bt_sm_Dokum)
        Me.TabSkutekMag.Controls.Add(Me.cmb_sm_pdm)
        Me.TabSkutekMag.Controls.Add(Me.lb_sm_pdm)
        Me.TabSkutekMag.Controls.Add(Me.grid_sm)
        Me.TabSkutekMag.Controls.Add(Me.tx_sm_info)
        Me.TabSkutekMag.Controls.Add(Me.plus_skutekMag)
        Me.TabSkutekMag.Controls.Add(Me.bt_sm_wywolaj)
        Me.TabSkutekMag.Controls.Add(Me.bt_sm_odloz)
        Me.TabSkutekMag.Location = New System.Drawing.Point(4, 22)
        Me.TabSkutekMag.Name = "TabSkutekMag"
        Me.TabSkutekMag.Size = New System.Drawing.Size(893, 442)
        Me.TabSkutekMag.TabIndex = 8
        Me.TabSkutekMag.Text = "Skutek Mag."
        '
        'ch_sm_wywolaj_kontynuuj
        '
        Me.ch_sm_wywolaj_kontynuuj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ch_sm_wywolaj_kontynuuj.AutoSize = True
        Me.ch_sm_wywolaj_kontynuuj.Location = New System.Drawing.Point(697, 384)
        Me.ch_sm_wywolaj_kontynuuj.Name = "ch_sm_wywolaj_kontynuuj"
        Me.ch_sm_wywolaj_kontynuuj.Size = New System.Drawing.Size(193, 17)
        Me.ch_sm_wywolaj_kontynuuj.TabIndex = 8
        Me.ch_sm_wywolaj_kontynuuj.Text = "Kontynuuj mimo błędów wywołania"
        Me.ToolTip1.SetToolTip(Me.ch_sm_wywolaj_kontynuuj, "Program będzie kontynuował wykonywanie skutków mimo wystąpienia błędów wykonania")
        Me.ch_sm_wywolaj_kontynuuj.UseVisualStyleBackColor = True
        '
        'lb_sm_uwaga
        '
        Me.lb_sm_uwaga.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lb_sm_uwaga.AutoSize = True
        Me.lb_sm_uwaga.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_sm_uwaga.ForeColor = System.Drawing.Color.Red
        Me.lb_sm_uwaga.Location = New System.Drawing.Point(3, 402)
        Me.lb_sm_uwaga.Name = "lb_sm_uwaga"
        Me.lb_sm_uwaga.Size = New System.Drawing.Size(238, 20)
        Me.lb_sm_uwaga.TabIndex = 6
        Me.lb_sm_uwaga.Text = "Inni pracują na bazie danych"
        Me.lb_sm_uwaga.Visible = False
        '
        'lb_sm_Dokum
        '
        Me.lb_sm_Dokum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb_sm_Dokum.AutoSize = True
        Me.lb_sm_Dokum.Location = New System.Drawing.Point(586, 101)
        Me.lb_sm_Dokum.Name = "lb_sm_Dokum"
        Me.lb_sm_Dokum.Size = New System.Drawing.Size(102, 13)
        Me.lb_sm_Dokum.TabIndex = 4
        Me.lb_sm_Dokum.Text = "Wybrany dokument:"
        '
        'bt_sm_Dokum
        '
        Me.bt_sm_Dokum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_sm_Dokum.Location = New System.Drawing.Point(438, 96)
        Me.bt_sm_Dokum.Name = "bt_sm_Dokum"
        Me.bt_sm_Dokum.Size = New System.Drawing.Size(142, 23)
        Me.bt_sm_Dokum.TabIndex = 3
        Me.bt_sm_Dokum.Text = "Wybierz dokument"
        Me.bt_sm_Dokum.UseVisualStyleBackColor = True
        '
        'cmb_sm_pdm
        '
        Me.cmb_sm_pdm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_sm_pdm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_sm_pdm.FormattingEnabled = True
        Me.cmb_sm_pdm.Location = New System.Drawing.Point(75, 98)
        Me.cmb_sm_pdm.Name = "cmb_sm_pdm"
        Me.cmb_sm_pdm.Size = New System.Drawing.Size(346, 21)
        Me.cmb_sm_pdm.TabIndex = 2
        '
        'lb_sm_pdm
        '
        Me.lb_sm_pdm.AutoSize = True
        Me.lb_sm_pdm.Location = New System.Drawing.Point(3, 101)
        Me.lb_sm_pdm.Name = "lb_sm_pdm"
        Me.lb_sm_pdm.Size = New System.Drawing.Size(66, 13)
        Me.lb_sm_pdm.TabIndex = 1
        Me.lb_sm_pdm.Text = "Podmiot GT:"
        '
        'grid_sm
        '
        Me.grid_sm.AllowUserToAddRows = False
        Me.grid_sm.AllowUserToDeleteRows = False
        Me.grid_sm.AllowUserToResizeColumns = False
        Me.grid_sm.AllowUserToResizeRows = False
        Me.grid_sm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_sm.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_sm.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grid_sm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_sm.ContextMenuStrip = Me.CMnuSkutekMag
        Me.grid_sm.Location = New System.Drawing.Point(3, 127)
        Me.grid_sm.Name = "grid_sm"
        Me.grid_sm.ReadOnly = True
        Me.grid_sm.RowHeadersVisible = False
        Me.grid_sm.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grid_sm.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_sm.ShowCellToolTips = False
        Me.grid_sm.Size = New System.Drawing.Size(887, 251)
        Me.grid_sm.TabIndex = 5
        '
        'CMnuSkutekMag
        '
        Me.CMnuSkutekMag.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sm_KopiujWynikToolStripMenuItem})
        Me.CMnuSkutekMag.Name = "SkutekMag_Contex"
        Me.CMnuSkutekMag.Size = New System.Drawing.Size(143, 26)
        '
        'sm_KopiujWynikToolStripMenuItem
        '
        Me.sm_KopiujWynikToolStripMenuItem.Name = "sm_KopiujWynikToolStripMenuItem"
        Me.sm_KopiujWynikToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.sm_KopiujWynikToolStripMenuItem.Text = "&Kopiuj wynik"
        '
        'tx_sm_info
        '
        Me.tx_sm_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.tx_sm_info.BackColor = System.Drawing.Color.LightYellow
        Me.tx_sm_info.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_sm_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_sm_info.Location = New System.Drawing.Point(19, 6)
        Me.tx_sm_info.Multiline = True
        Me.tx_sm_info.Name = "tx_sm_info"
        Me.tx_sm_info.Size = New System.Drawing.Size(854, 84)
        Me.tx_sm_info.TabIndex = 0
        Me.tx_sm_info.Text = "Odłożenie/Wywołanie skutku magazynowego dla dokumentów " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "rozchodowych (RW,MM,WZ,FS) aby umo" & _
    "żliwić poprawę dokumentu " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "przychodowego (FZ,PZ,PW) Wymagana Sfera + Niebieski" & _
    " PLUS"
        Me.tx_sm_info.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'plus_skutekMag
        '
        Me.plus_skutekMag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.plus_skutekMag.Image = My.Resources.Resources.CynoZa_Plus_32x32
        Me.plus_skutekMag.Location = New System.Drawing.Point(483, 402)
        Me.plus_skutekMag.Name = "plus_skutekMag"
        Me.plus_skutekMag.Size = New System.Drawing.Size(32, 32)
        Me.plus_skutekMag.TabIndex = 27
        Me.plus_skutekMag.TabStop = False
        '
        'bt_sm_wywolaj
        '
        Me.bt_sm_wywolaj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_sm_wywolaj.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_sm_wywolaj.Enabled = False
        Me.bt_sm_wywolaj.Image = My.Resources.Resources.Check_16x16
        Me.bt_sm_wywolaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_sm_wywolaj.Location = New System.Drawing.Point(714, 402)
        Me.bt_sm_wywolaj.Name = "bt_sm_wywolaj"
        Me.bt_sm_wywolaj.Size = New System.Drawing.Size(176, 32)
        Me.bt_sm_wywolaj.TabIndex = 9
        Me.bt_sm_wywolaj.Text = "W&ywołaj skutek Magazynowy"
        Me.bt_sm_wywolaj.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_sm_wywolaj.UseVisualStyleBackColor = False
        '
        'bt_sm_odloz
        '
        Me.bt_sm_odloz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_sm_odloz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_sm_odloz.Enabled = False
        Me.bt_sm_odloz.Image = My.Resources.Resources.Delete_16x16
        Me.bt_sm_odloz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_sm_odloz.Location = New System.Drawing.Point(521, 402)
        Me.bt_sm_odloz.Name = "bt_sm_odloz"
        Me.bt_sm_odloz.Size = New System.Drawing.Size(176, 32)
        Me.bt_sm_odloz.TabIndex = 7
        Me.bt_sm_odloz.Text = "&Odłóż Skutek Magazynowy"
        Me.bt_sm_odloz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_sm_odloz.UseVisualStyleBackColor = False
        '
        'TabGTExtProp
        '
        Me.TabGTExtProp.BackColor = System.Drawing.Color.LightYellow
        Me.TabGTExtProp.Controls.Add(Me.cmb_ExtProp_GTWer)
        Me.TabGTExtProp.Controls.Add(Me.tx_ExtProp_Baza)
        Me.TabGTExtProp.Controls.Add(Me.lb_ExtProp_Baza)
        Me.TabGTExtProp.Controls.Add(Me.lb_ExtProp_navireo)
        Me.TabGTExtProp.Controls.Add(Me.bt_ExtProp_GTWer)
        Me.TabGTExtProp.Controls.Add(Me.tx_ExtProp_wer)
        Me.TabGTExtProp.Controls.Add(Me.lb_ExtProp_wer)
        Me.TabGTExtProp.Controls.Add(Me.tx_ExtProp_nwer)
        Me.TabGTExtProp.Controls.Add(Me.lb_ExtProp_nwer)
        Me.TabGTExtProp.Controls.Add(Me.tx_ExtProp_Nazwa)
        Me.TabGTExtProp.Controls.Add(Me.lb_ExtProp_Nazwa)
        Me.TabGTExtProp.Controls.Add(Me.lb_ExtProp_Pdm)
        Me.TabGTExtProp.Controls.Add(Me.lb_ExtProp_Info)
        Me.TabGTExtProp.Controls.Add(Me.cmb_pdm10_extProp)
        Me.TabGTExtProp.Controls.Add(Me.bt_ExtProp_Wgraj)
        Me.TabGTExtProp.Location = New System.Drawing.Point(4, 22)
        Me.TabGTExtProp.Name = "TabGTExtProp"
        Me.TabGTExtProp.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGTExtProp.Size = New System.Drawing.Size(893, 442)
        Me.TabGTExtProp.TabIndex = 10
        Me.TabGTExtProp.Text = "GT Extended Properties"
        '
        'cmb_ExtProp_GTWer
        '
        Me.cmb_ExtProp_GTWer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ExtProp_GTWer.FormattingEnabled = True
        Me.cmb_ExtProp_GTWer.Location = New System.Drawing.Point(552, 140)
        Me.cmb_ExtProp_GTWer.Name = "cmb_ExtProp_GTWer"
        Me.cmb_ExtProp_GTWer.Size = New System.Drawing.Size(250, 21)
        Me.cmb_ExtProp_GTWer.TabIndex = 18
        '
        'tx_ExtProp_Baza
        '
        Me.tx_ExtProp_Baza.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_ExtProp_Baza.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_ExtProp_Baza.Location = New System.Drawing.Point(113, 69)
        Me.tx_ExtProp_Baza.Name = "tx_ExtProp_Baza"
        Me.tx_ExtProp_Baza.ReadOnly = True
        Me.tx_ExtProp_Baza.Size = New System.Drawing.Size(689, 13)
        Me.tx_ExtProp_Baza.TabIndex = 17
        '
        'lb_ExtProp_Baza
        '
        Me.lb_ExtProp_Baza.AutoSize = True
        Me.lb_ExtProp_Baza.Location = New System.Drawing.Point(41, 69)
        Me.lb_ExtProp_Baza.Name = "lb_ExtProp_Baza"
        Me.lb_ExtProp_Baza.Size = New System.Drawing.Size(58, 13)
        Me.lb_ExtProp_Baza.TabIndex = 16
        Me.lb_ExtProp_Baza.Text = "Baza SQL:"
        '
        'lb_ExtProp_navireo
        '
        Me.lb_ExtProp_navireo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb_ExtProp_navireo.AutoSize = True
        Me.lb_ExtProp_navireo.Location = New System.Drawing.Point(808, 47)
        Me.lb_ExtProp_navireo.Name = "lb_ExtProp_navireo"
        Me.lb_ExtProp_navireo.Size = New System.Drawing.Size(71, 13)
        Me.lb_ExtProp_navireo.TabIndex = 14
        Me.lb_ExtProp_navireo.Text = "Baza Navireo"
        Me.lb_ExtProp_navireo.Visible = False
        '
        'bt_ExtProp_GTWer
        '
        Me.bt_ExtProp_GTWer.Location = New System.Drawing.Point(421, 138)
        Me.bt_ExtProp_GTWer.Name = "bt_ExtProp_GTWer"
        Me.bt_ExtProp_GTWer.Size = New System.Drawing.Size(125, 23)
        Me.bt_ExtProp_GTWer.TabIndex = 12
        Me.bt_ExtProp_GTWer.Text = "Wpisz wersję GT"
        Me.bt_ExtProp_GTWer.UseVisualStyleBackColor = True
        '
        'tx_ExtProp_wer
        '
        Me.tx_ExtProp_wer.Location = New System.Drawing.Point(176, 154)
        Me.tx_ExtProp_wer.Name = "tx_ExtProp_wer"
        Me.tx_ExtProp_wer.Size = New System.Drawing.Size(221, 20)
        Me.tx_ExtProp_wer.TabIndex = 11
        '
        'lb_ExtProp_wer
        '
        Me.lb_ExtProp_wer.AutoSize = True
        Me.lb_ExtProp_wer.Location = New System.Drawing.Point(41, 157)
        Me.lb_ExtProp_wer.Name = "lb_ExtProp_wer"
        Me.lb_ExtProp_wer.Size = New System.Drawing.Size(95, 13)
        Me.lb_ExtProp_wer.TabIndex = 10
        Me.lb_ExtProp_wer.Text = "Numer wersji bazy:"
        '
        'tx_ExtProp_nwer
        '
        Me.tx_ExtProp_nwer.Location = New System.Drawing.Point(176, 129)
        Me.tx_ExtProp_nwer.Name = "tx_ExtProp_nwer"
        Me.tx_ExtProp_nwer.Size = New System.Drawing.Size(221, 20)
        Me.tx_ExtProp_nwer.TabIndex = 9
        '
        'lb_ExtProp_nwer
        '
        Me.lb_ExtProp_nwer.AutoSize = True
        Me.lb_ExtProp_nwer.Location = New System.Drawing.Point(41, 132)
        Me.lb_ExtProp_nwer.Name = "lb_ExtProp_nwer"
        Me.lb_ExtProp_nwer.Size = New System.Drawing.Size(97, 13)
        Me.lb_ExtProp_nwer.TabIndex = 8
        Me.lb_ExtProp_nwer.Text = "Nazwa wersji bazy:"
        '
        'tx_ExtProp_Nazwa
        '
        Me.tx_ExtProp_Nazwa.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_ExtProp_Nazwa.Location = New System.Drawing.Point(176, 103)
        Me.tx_ExtProp_Nazwa.Name = "tx_ExtProp_Nazwa"
        Me.tx_ExtProp_Nazwa.Size = New System.Drawing.Size(507, 20)
        Me.tx_ExtProp_Nazwa.TabIndex = 7
        '
        'lb_ExtProp_Nazwa
        '
        Me.lb_ExtProp_Nazwa.AutoSize = True
        Me.lb_ExtProp_Nazwa.Location = New System.Drawing.Point(41, 106)
        Me.lb_ExtProp_Nazwa.Name = "lb_ExtProp_Nazwa"
        Me.lb_ExtProp_Nazwa.Size = New System.Drawing.Size(43, 13)
        Me.lb_ExtProp_Nazwa.TabIndex = 6
        Me.lb_ExtProp_Nazwa.Text = "Nazwa:"
        '
        'lb_ExtProp_Pdm
        '
        Me.lb_ExtProp_Pdm.AutoSize = True
        Me.lb_ExtProp_Pdm.Location = New System.Drawing.Point(41, 47)
        Me.lb_ExtProp_Pdm.Name = "lb_ExtProp_Pdm"
        Me.lb_ExtProp_Pdm.Size = New System.Drawing.Size(66, 13)
        Me.lb_ExtProp_Pdm.TabIndex = 4
        Me.lb_ExtProp_Pdm.Text = "Podmiot GT:"
        '
        'lb_ExtProp_Info
        '
        Me.lb_ExtProp_Info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_ExtProp_Info.AutoSize = True
        Me.lb_ExtProp_Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_ExtProp_Info.Location = New System.Drawing.Point(269, 13)
        Me.lb_ExtProp_Info.Name = "lb_ExtProp_Info"
        Me.lb_ExtProp_Info.Size = New System.Drawing.Size(371, 20)
        Me.lb_ExtProp_Info.TabIndex = 3
        Me.lb_ExtProp_Info.Text = "Edycja Extended Properties z wersją bazy GT"
        '
        'cmb_pdm10_extProp
        '
        Me.cmb_pdm10_extProp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_pdm10_extProp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm10_extProp.FormattingEnabled = True
        Me.cmb_pdm10_extProp.Location = New System.Drawing.Point(113, 44)
        Me.cmb_pdm10_extProp.Name = "cmb_pdm10_extProp"
        Me.cmb_pdm10_extProp.Size = New System.Drawing.Size(689, 21)
        Me.cmb_pdm10_extProp.TabIndex = 5
        '
        'bt_ExtProp_Wgraj
        '
        Me.bt_ExtProp_Wgraj.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.bt_ExtProp_Wgraj.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_ExtProp_Wgraj.Image = My.Resources.Resources.Save_16x16
        Me.bt_ExtProp_Wgraj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ExtProp_Wgraj.Location = New System.Drawing.Point(338, 195)
        Me.bt_ExtProp_Wgraj.Name = "bt_ExtProp_Wgraj"
        Me.bt_ExtProp_Wgraj.Size = New System.Drawing.Size(220, 33)
        Me.bt_ExtProp_Wgraj.TabIndex = 15
        Me.bt_ExtProp_Wgraj.Text = "Wgraj ustawienia do bazy danych"
        Me.bt_ExtProp_Wgraj.UseVisualStyleBackColor = False
        '
        'TabImportXLS
        '
        Me.TabImportXLS.BackColor = System.Drawing.Color.FloralWhite
        Me.TabImportXLS.Controls.Add(Me.plus_importKart)
        Me.TabImportXLS.Controls.Add(Me.lb_ikt_nagl1)
        Me.TabImportXLS.Controls.Add(Me.ikt_Panel1)
        Me.TabImportXLS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabImportXLS.Location = New System.Drawing.Point(4, 22)
        Me.TabImportXLS.Name = "TabImportXLS"
        Me.TabImportXLS.Size = New System.Drawing.Size(910, 511)
        Me.TabImportXLS.TabIndex = 8
        Me.TabImportXLS.Text = "Import Kartotek"
        '
        'plus_importKart
        '
        Me.plus_importKart.Image = My.Resources.Resources.CynoZa_Plus_32x32
        Me.plus_importKart.Location = New System.Drawing.Point(3, 3)
        Me.plus_importKart.Name = "plus_importKart"
        Me.plus_importKart.Size = New System.Drawing.Size(32, 32)
        Me.plus_importKart.TabIndex = 49
        Me.plus_importKart.TabStop = False
        '
        'lb_ikt_nagl1
        '
        Me.lb_ikt_nagl1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_ikt_nagl1.AutoSize = True
        Me.lb_ikt_nagl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_ikt_nagl1.Location = New System.Drawing.Point(212, 10)
        Me.lb_ikt_nagl1.Margin = New System.Windows.Forms.Padding(3, 10, 3, 0)
        Me.lb_ikt_nagl1.Name = "lb_ikt_nagl1"
        Me.lb_ikt_nagl1.Size = New System.Drawing.Size(534, 20)
        Me.lb_ikt_nagl1.TabIndex = 1
        Me.lb_ikt_nagl1.Text = "Import kartotek towarów, kontrahentów/stanów mag. do Insert GT"
        '
        'ikt_Panel1
        '
        Me.ikt_Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ikt_Panel1.Controls.Add(Me.lk_ikt_SynchroTwRozKh)
        Me.ikt_Panel1.Controls.Add(Me.lk_ikt_RodzajImportu)
        Me.ikt_Panel1.Controls.Add(Me.ch_ikt_PominKhNIP)
        Me.ikt_Panel1.Controls.Add(Me.dt_ikt_DataPw)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_DataPw)
        Me.ikt_Panel1.Controls.Add(Me.tx_ikt_csv)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_csv)
        Me.ikt_Panel1.Controls.Add(Me.ikt_Panel2)
        Me.ikt_Panel1.Controls.Add(Me.cmb_ikt_Magazyn)
        Me.ikt_Panel1.Controls.Add(Me.cmb_ikt_baza)
        Me.ikt_Panel1.Controls.Add(Me.tx_ikt_nazwa)
        Me.ikt_Panel1.Controls.Add(Me.bt_ikt_login)
        Me.ikt_Panel1.Controls.Add(Me.tx_ikt_login)
        Me.ikt_Panel1.Controls.Add(Me.tx_ikt_pass)
        Me.ikt_Panel1.Controls.Add(Me.lk_ikt_WybierzRekordy)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_baza)
        Me.ikt_Panel1.Controls.Add(Me.ch_ikt_WybierzRekordy)
        Me.ikt_Panel1.Controls.Add(Me.ch_ikt_winauth)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_zrodlo)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_nazwa)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_login)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_pass)
        Me.ikt_Panel1.Controls.Add(Me.cmb_ikt_ZrodloDanych)
        Me.ikt_Panel1.Controls.Add(Me.tx_ikt_sqlSel)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_sqlSel)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_Magazyn)
        Me.ikt_Panel1.Controls.Add(Me.cmb_ikt_tabela)
        Me.ikt_Panel1.Controls.Add(Me.bt_ikt_WyslijSfera)
        Me.ikt_Panel1.Controls.Add(Me.cmb_ikt_tabelaSQLWybor)
        Me.ikt_Panel1.Controls.Add(Me.SendEppButton)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_tabelaSQL)
        Me.ikt_Panel1.Controls.Add(Me.cmb_ikt_pdm)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_co)
        Me.ikt_Panel1.Controls.Add(Me.lb_ikt_pdm)
        Me.ikt_Panel1.Controls.Add(Me.bt_ikt_polacz)
        Me.ikt_Panel1.Location = New System.Drawing.Point(3, 38)
        Me.ikt_Panel1.Name = "ikt_Panel1"
        Me.ikt_Panel1.Size = New System.Drawing.Size(904, 470)
        Me.ikt_Panel1.TabIndex = 0
        '
        'lk_ikt_SynchroTwRozKh
        '
        Me.lk_ikt_SynchroTwRozKh.AutoSize = True
        Me.lk_ikt_SynchroTwRozKh.LinkColor = System.Drawing.Color.Black
        Me.lk_ikt_SynchroTwRozKh.Location = New System.Drawing.Point(417, 144)
        Me.lk_ikt_SynchroTwRozKh.Name = "lk_ikt_SynchroTwRozKh"
        Me.lk_ikt_SynchroTwRozKh.Size = New System.Drawing.Size(48, 13)
        Me.lk_ikt_SynchroTwRozKh.TabIndex = 22
        Me.lk_ikt_SynchroTwRozKh.TabStop = True
        Me.lk_ikt_SynchroTwRozKh.Text = "Ustal wg"
        Me.lk_ikt_SynchroTwRozKh.Visible = False
        '
        'lk_ikt_RodzajImportu
        '
        Me.lk_ikt_RodzajImportu.AutoSize = True
        Me.lk_ikt_RodzajImportu.Enabled = False
        Me.lk_ikt_RodzajImportu.LinkColor = System.Drawing.Color.Black
        Me.lk_ikt_RodzajImportu.Location = New System.Drawing.Point(295, 144)
        Me.lk_ikt_RodzajImportu.Name = "lk_ikt_RodzajImportu"
        Me.lk_ikt_RodzajImportu.Size = New System.Drawing.Size(119, 13)
        Me.lk_ikt_RodzajImportu.TabIndex = 21
        Me.lk_ikt_RodzajImportu.TabStop = True
        Me.lk_ikt_RodzajImportu.Text = "Wybierz Rodzaj Importu"
        '
        'ch_ikt_PominKhNIP
        '
        Me.ch_ikt_PominKhNIP.AutoSize = True
        Me.ch_ikt_PominKhNIP.Location = New System.Drawing.Point(417, 168)
        Me.ch_ikt_PominKhNIP.Name = "ch_ikt_PominKhNIP"
        Me.ch_ikt_PominKhNIP.Size = New System.Drawing.Size(196, 17)
        Me.ch_ikt_PominKhNIP.TabIndex = 26
        Me.ch_ikt_PominKhNIP.Text = "Pomiń firmy z tym samym NIP (Sfera)"
        Me.ch_ikt_PominKhNIP.UseVisualStyleBackColor = True
        Me.ch_ikt_PominKhNIP.Visible = False
        '
        'dt_ikt_DataPw
        '
        Me.dt_ikt_DataPw.CustomFormat = "yyyy-MM-dd"
        Me.dt_ikt_DataPw.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_ikt_DataPw.Location = New System.Drawing.Point(755, 166)
        Me.dt_ikt_DataPw.MaxDate = New Date(2050, 12, 31, 0, 0, 0, 0)
        Me.dt_ikt_DataPw.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.dt_ikt_DataPw.Name = "dt_ikt_DataPw"
        Me.dt_ikt_DataPw.Size = New System.Drawing.Size(100, 20)
        Me.dt_ikt_DataPw.TabIndex = 28
        Me.dt_ikt_DataPw.Visible = False
        '
        'lb_ikt_DataPw
        '
        Me.lb_ikt_DataPw.AutoSize = True
        Me.lb_ikt_DataPw.Enabled = False
        Me.lb_ikt_DataPw.Location = New System.Drawing.Point(695, 169)
        Me.lb_ikt_DataPw.Name = "lb_ikt_DataPw"
        Me.lb_ikt_DataPw.Size = New System.Drawing.Size(54, 13)
        Me.lb_ikt_DataPw.TabIndex = 27
        Me.lb_ikt_DataPw.Text = "Data PW:"
        Me.lb_ikt_DataPw.Visible = False
        '
        'tx_ikt_csv
        '
        Me.tx_ikt_csv.Location = New System.Drawing.Point(627, 30)
        Me.tx_ikt_csv.MaxLength = 3
        Me.tx_ikt_csv.Name = "tx_ikt_csv"
        Me.tx_ikt_csv.Size = New System.Drawing.Size(36, 20)
        Me.tx_ikt_csv.TabIndex = 13
        Me.tx_ikt_csv.Text = ","
        Me.ToolTip1.SetToolTip(Me.tx_ikt_csv, "Wpisz TAB dla separatora Tabulator")
        Me.tx_ikt_csv.Visible = False
        '
        'lb_ikt_csv
        '
        Me.lb_ikt_csv.AutoSize = True
        Me.lb_ikt_csv.Location = New System.Drawing.Point(492, 33)
        Me.lb_ikt_csv.Name = "lb_ikt_csv"
        Me.lb_ikt_csv.Size = New System.Drawing.Size(129, 13)
        Me.lb_ikt_csv.TabIndex = 12
        Me.lb_ikt_csv.Text = "Separator tekstu dla CSV:"
        Me.lb_ikt_csv.Visible = False
        '
        'ikt_Panel2
        '
        Me.ikt_Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ikt_Panel2.IsSplitterFixed = True
        Me.ikt_Panel2.Location = New System.Drawing.Point(0, 210)
        Me.ikt_Panel2.Name = "ikt_Panel2"
        '
        'ikt_Panel2.Panel1
        '
        Me.ikt_Panel2.Panel1.Controls.Add(Me.MappingGrid)
        '
        'ikt_Panel2.Panel2
        '
        Me.ikt_Panel2.Panel2.Controls.Add(Me.bt_ikt_warunek)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.pic_ikt_info)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.lb_ikt_info)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.bt_ikt_WczytajMapowania)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.bt_ikt_ZapiszMapowania)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.cmb_ikt_PoleGT)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.bt_ikt_usun)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.bt_ikt_Zatwierdz)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.ch_ikt_PoprawIstniejaceRekordy)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.bt_ikt_nowy)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.lb_ikt_PoleGT)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.lk_ikt_SprawdzWarunek)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.lb_ikt_PoleDB)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.lk_ikt_PrzykladWarunku)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.cmb_ikt_PoleDB)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.tx_ikt_warunek)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.ClearMappingsButton)
        Me.ikt_Panel2.Panel2.Controls.Add(Me.lb_ikt_warunek)
        Me.ikt_Panel2.Size = New System.Drawing.Size(901, 257)
        Me.ikt_Panel2.SplitterDistance = 495
        Me.ikt_Panel2.TabIndex = 30
        '
        'MappingGrid
        '
        Me.MappingGrid.AllowUserToAddRows = False
        Me.MappingGrid.AllowUserToDeleteRows = False
        Me.MappingGrid.AllowUserToResizeColumns = False
        Me.MappingGrid.AllowUserToResizeRows = False
        Me.MappingGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MappingGrid.BackgroundColor = System.Drawing.Color.FloralWhite
        Me.MappingGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MappingGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MappingGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.MappingGrid.Enabled = False
        Me.MappingGrid.GridColor = System.Drawing.SystemColors.Control
        Me.MappingGrid.Location = New System.Drawing.Point(0, 0)
        Me.MappingGrid.MultiSelect = False
        Me.MappingGrid.Name = "ikt_dgv"
        Me.MappingGrid.ReadOnly = True
        Me.MappingGrid.RowHeadersVisible = False
        Me.MappingGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MappingGrid.ShowEditingIcon = False
        Me.MappingGrid.Size = New System.Drawing.Size(495, 257)
        Me.MappingGrid.TabIndex = 0
        '
        'bt_ikt_warunek
        '
        Me.bt_ikt_warunek.Image = My.Resources.Resources.Files_icon_12x12
        Me.bt_ikt_warunek.Location = New System.Drawing.Point(120, 98)
        Me.bt_ikt_warunek.Name = "bt_ikt_warunek"
        Me.bt_ikt_warunek.Size = New System.Drawing.Size(20, 20)
        Me.bt_ikt_warunek.TabIndex = 7
        Me.bt_ikt_warunek.UseVisualStyleBackColor = True
        Me.bt_ikt_warunek.Visible = False
        '
        'pic_ikt_info
        '
        Me.pic_ikt_info.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_ikt_info.Image = My.Resources.Resources.info_przezroczyste
        Me.pic_ikt_info.InitialImage = My.Resources.Resources.info_przezroczyste
        Me.pic_ikt_info.Location = New System.Drawing.Point(240, 145)
        Me.pic_ikt_info.Name = "pic_ikt_info"
        Me.pic_ikt_info.Size = New System.Drawing.Size(28, 21)
        Me.pic_ikt_info.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pic_ikt_info.TabIndex = 72
        Me.pic_ikt_info.TabStop = False
        '
        'lb_ikt_info
        '
        Me.lb_ikt_info.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb_ikt_info.AutoSize = True
        Me.lb_ikt_info.Location = New System.Drawing.Point(274, 150)
        Me.lb_ikt_info.Name = "lb_ikt_info"
        Me.lb_ikt_info.Size = New System.Drawing.Size(112, 13)
        Me.lb_ikt_info.TabIndex = 16
        Me.lb_ikt_info.Text = "Informacja jak używać"
        '
        'bt_ikt_WczytajMapowania
        '
        Me.bt_ikt_WczytajMapowania.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_ikt_WczytajMapowania.Enabled = False
        Me.bt_ikt_WczytajMapowania.Image = CType(resources.GetObject("bt_ikt_WczytajMapowania.Image"), System.Drawing.Image)
        Me.bt_ikt_WczytajMapowania.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ikt_WczytajMapowania.Location = New System.Drawing.Point(146, 226)
        Me.bt_ikt_WczytajMapowania.Name = "bt_ikt_WczytajMapowania"
        Me.bt_ikt_WczytajMapowania.Size = New System.Drawing.Size(130, 28)
        Me.bt_ikt_WczytajMapowania.TabIndex = 15
        Me.bt_ikt_WczytajMapowania.Text = "&Wczytaj Mapowania"
        Me.bt_ikt_WczytajMapowania.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_ikt_WczytajMapowania.UseVisualStyleBackColor = True
        '
        'bt_ikt_ZapiszMapowania
        '
        Me.bt_ikt_ZapiszMapowania.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_ikt_ZapiszMapowania.Enabled = False
        Me.bt_ikt_ZapiszMapowania.Image = My.Resources.Resources.Save_16x16
        Me.bt_ikt_ZapiszMapowania.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ikt_ZapiszMapowania.Location = New System.Drawing.Point(146, 192)
        Me.bt_ikt_ZapiszMapowania.Name = "bt_ikt_ZapiszMapowania"
        Me.bt_ikt_ZapiszMapowania.Size = New System.Drawing.Size(130, 28)
        Me.bt_ikt_ZapiszMapowania.TabIndex = 14
        Me.bt_ikt_ZapiszMapowania.Text = "Zapisz &Mapowania"
        Me.bt_ikt_ZapiszMapowania.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_ikt_ZapiszMapowania.UseVisualStyleBackColor = True
        '
        'cmb_ikt_PoleGT
        '
        Me.cmb_ikt_PoleGT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_ikt_PoleGT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_PoleGT.Enabled = False
        Me.cmb_ikt_PoleGT.FormattingEnabled = True
        Me.cmb_ikt_PoleGT.Location = New System.Drawing.Point(108, 38)
        Me.cmb_ikt_PoleGT.Name = "cmb_ikt_PoleGT"
        Me.cmb_ikt_PoleGT.Size = New System.Drawing.Size(278, 21)
        Me.cmb_ikt_PoleGT.TabIndex = 3
        '
        'bt_ikt_usun
        '
        Me.bt_ikt_usun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_ikt_usun.Enabled = False
        Me.bt_ikt_usun.Image = My.Resources.Resources.Delete_24x24
        Me.bt_ikt_usun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ikt_usun.Location = New System.Drawing.Point(8, 192)
        Me.bt_ikt_usun.Name = "bt_ikt_usun"
        Me.bt_ikt_usun.Size = New System.Drawing.Size(108, 28)
        Me.bt_ikt_usun.TabIndex = 12
        Me.bt_ikt_usun.Text = "Skasuj"
        Me.bt_ikt_usun.UseVisualStyleBackColor = True
        '
        'bt_ikt_Zatwierdz
        '
        Me.bt_ikt_Zatwierdz.Enabled = False
        Me.bt_ikt_Zatwierdz.Image = My.Resources.Resources.Check_16x16
        Me.bt_ikt_Zatwierdz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ikt_Zatwierdz.Location = New System.Drawing.Point(214, 0)
        Me.bt_ikt_Zatwierdz.Name = "bt_ikt_Zatwierdz"
        Me.bt_ikt_Zatwierdz.Size = New System.Drawing.Size(131, 26)
        Me.bt_ikt_Zatwierdz.TabIndex = 1
        Me.bt_ikt_Zatwierdz.Text = "&Zapisz/Zatwierdź"
        Me.ToolTip1.SetToolTip(Me.bt_ikt_Zatwierdz, "Nowe mapowanie")
        Me.bt_ikt_Zatwierdz.UseVisualStyleBackColor = True
        '
        'ch_ikt_PoprawIstniejaceRekordy
        '
        Me.ch_ikt_PoprawIstniejaceRekordy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ch_ikt_PoprawIstniejaceRekordy.AutoSize = True
        Me.ch_ikt_PoprawIstniejaceRekordy.Enabled = False
        Me.ch_ikt_PoprawIstniejaceRekordy.Location = New System.Drawing.Point(23, 149)
        Me.ch_ikt_PoprawIstniejaceRekordy.Name = "ch_ikt_PoprawIstniejaceRekordy"
        Me.ch_ikt_PoprawIstniejaceRekordy.Size = New System.Drawing.Size(199, 17)
        Me.ch_ikt_PoprawIstniejaceRekordy.TabIndex = 11
        Me.ch_ikt_PoprawIstniejaceRekordy.Text = "Popraw istniejące rekordy (Sfera GT)"
        Me.ch_ikt_PoprawIstniejaceRekordy.UseVisualStyleBackColor = True
        Me.ch_ikt_PoprawIstniejaceRekordy.Visible = False
        '
        'bt_ikt_nowy
        '
        Me.bt_ikt_nowy.Enabled = False
        Me.bt_ikt_nowy.Image = My.Resources.Resources.Add_24x24
        Me.bt_ikt_nowy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ikt_nowy.Location = New System.Drawing.Point(32, 0)
        Me.bt_ikt_nowy.Name = "bt_ikt_nowy"
        Me.bt_ikt_nowy.Size = New System.Drawing.Size(131, 28)
        Me.bt_ikt_nowy.TabIndex = 0
        Me.bt_ikt_nowy.Text = "&Nowy"
        Me.bt_ikt_nowy.UseVisualStyleBackColor = True
        '
        'lb_ikt_PoleGT
        '
        Me.lb_ikt_PoleGT.AutoSize = True
        Me.lb_ikt_PoleGT.Enabled = False
        Me.lb_ikt_PoleGT.Location = New System.Drawing.Point(5, 41)
        Me.lb_ikt_PoleGT.Name = "lb_ikt_PoleGT"
        Me.lb_ikt_PoleGT.Size = New System.Drawing.Size(78, 13)
        Me.lb_ikt_PoleGT.TabIndex = 2
        Me.lb_ikt_PoleGT.Text = "Pole Insert GT:"
        '
        'lk_ikt_SprawdzWarunek
        '
        Me.lk_ikt_SprawdzWarunek.AutoSize = True
        Me.lk_ikt_SprawdzWarunek.Enabled = False
        Me.lk_ikt_SprawdzWarunek.LinkColor = System.Drawing.Color.Black
        Me.lk_ikt_SprawdzWarunek.Location = New System.Drawing.Point(142, 127)
        Me.lk_ikt_SprawdzWarunek.Name = "lk_ikt_SprawdzWarunek"
        Me.lk_ikt_SprawdzWarunek.Size = New System.Drawing.Size(92, 13)
        Me.lk_ikt_SprawdzWarunek.TabIndex = 10
        Me.lk_ikt_SprawdzWarunek.TabStop = True
        Me.lk_ikt_SprawdzWarunek.Text = "Sprawdź warunek"
        Me.lk_ikt_SprawdzWarunek.Visible = False
        '
        'lb_ikt_PoleDB
        '
        Me.lb_ikt_PoleDB.AutoSize = True
        Me.lb_ikt_PoleDB.Enabled = False
        Me.lb_ikt_PoleDB.Location = New System.Drawing.Point(5, 72)
        Me.lb_ikt_PoleDB.Name = "lb_ikt_PoleDB"
        Me.lb_ikt_PoleDB.Size = New System.Drawing.Size(97, 13)
        Me.lb_ikt_PoleDB.TabIndex = 4
        Me.lb_ikt_PoleDB.Text = "Pole Bazy Danych:"
        '
        'lk_ikt_PrzykladWarunku
        '
        Me.lk_ikt_PrzykladWarunku.AutoSize = True
        Me.lk_ikt_PrzykladWarunku.Enabled = False
        Me.lk_ikt_PrzykladWarunku.LinkColor = System.Drawing.Color.Black
        Me.lk_ikt_PrzykladWarunku.Location = New System.Drawing.Point(29, 127)
        Me.lk_ikt_PrzykladWarunku.Name = "lk_ikt_PrzykladWarunku"
        Me.lk_ikt_PrzykladWarunku.Size = New System.Drawing.Size(93, 13)
        Me.lk_ikt_PrzykladWarunku.TabIndex = 9
        Me.lk_ikt_PrzykladWarunku.TabStop = True
        Me.lk_ikt_PrzykladWarunku.Text = "Przykład warunku"
        Me.lk_ikt_PrzykladWarunku.Visible = False
        '
        'cmb_ikt_PoleDB
        '
        Me.cmb_ikt_PoleDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_ikt_PoleDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_PoleDB.Enabled = False
        Me.cmb_ikt_PoleDB.FormattingEnabled = True
        Me.cmb_ikt_PoleDB.Location = New System.Drawing.Point(108, 69)
        Me.cmb_ikt_PoleDB.Name = "cmb_ikt_PoleDB"
        Me.cmb_ikt_PoleDB.Size = New System.Drawing.Size(278, 21)
        Me.cmb_ikt_PoleDB.TabIndex = 5
        '
        'tx_ikt_warunek
        '
        Me.tx_ikt_warunek.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_ikt_warunek.Enabled = False
        Me.tx_ikt_warunek.Location = New System.Drawing.Point(146, 98)
        Me.tx_ikt_warunek.MaxLength = 100
        Me.tx_ikt_warunek.Name = "tx_ikt_warunek"
        Me.tx_ikt_warunek.Size = New System.Drawing.Size(240, 20)
        Me.tx_ikt_warunek.TabIndex = 8
        Me.tx_ikt_warunek.Visible = False
        '
        'ClearMappingsButton
        '
        Me.ClearMappingsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ClearMappingsButton.Enabled = False
        Me.ClearMappingsButton.Image = My.Resources.Resources.ClearAll_24x24
        Me.ClearMappingsButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ClearMappingsButton.Location = New System.Drawing.Point(8, 226)
        Me.ClearMappingsButton.Name = "bt_ikt_czysc"
        Me.ClearMappingsButton.Size = New System.Drawing.Size(108, 28)
        Me.ClearMappingsButton.TabIndex = 13
        Me.ClearMappingsButton.Text = "Czyść z&apisy"
        Me.ClearMappingsButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ClearMappingsButton.UseVisualStyleBackColor = True
        '
        'lb_ikt_warunek
        '
        Me.lb_ikt_warunek.AutoSize = True
        Me.lb_ikt_warunek.Enabled = False
        Me.lb_ikt_warunek.Location = New System.Drawing.Point(5, 101)
        Me.lb_ikt_warunek.Name = "lb_ikt_warunek"
        Me.lb_ikt_warunek.Size = New System.Drawing.Size(135, 13)
        Me.lb_ikt_warunek.TabIndex = 6
        Me.lb_ikt_warunek.Text = "Warunek wybor parametru:"
        Me.lb_ikt_warunek.Visible = False
        '
        'cmb_ikt_Magazyn
        '
        Me.cmb_ikt_Magazyn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_ikt_Magazyn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_Magazyn.FormattingEnabled = True
        Me.cmb_ikt_Magazyn.Location = New System.Drawing.Point(675, 141)
        Me.cmb_ikt_Magazyn.Name = "cmb_ikt_Magazyn"
        Me.cmb_ikt_Magazyn.Size = New System.Drawing.Size(213, 21)
        Me.cmb_ikt_Magazyn.TabIndex = 25
        Me.cmb_ikt_Magazyn.Visible = False
        '
        'cmb_ikt_baza
        '
        Me.cmb_ikt_baza.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_baza.FormattingEnabled = True
        Me.cmb_ikt_baza.Location = New System.Drawing.Point(489, 3)
        Me.cmb_ikt_baza.Name = "cmb_ikt_baza"
        Me.cmb_ikt_baza.Size = New System.Drawing.Size(366, 21)
        Me.cmb_ikt_baza.TabIndex = 3
        Me.cmb_ikt_baza.Visible = False
        '
        'tx_ikt_nazwa
        '
        Me.tx_ikt_nazwa.Location = New System.Drawing.Point(87, 30)
        Me.tx_ikt_nazwa.MaxLength = 255
        Me.tx_ikt_nazwa.Name = "tx_ikt_nazwa"
        Me.tx_ikt_nazwa.Size = New System.Drawing.Size(305, 20)
        Me.tx_ikt_nazwa.TabIndex = 5
        '
        'bt_ikt_login
        '
        Me.bt_ikt_login.Location = New System.Drawing.Point(398, 28)
        Me.bt_ikt_login.Name = "bt_ikt_login"
        Me.bt_ikt_login.Size = New System.Drawing.Size(85, 23)
        Me.bt_ikt_login.TabIndex = 6
        Me.bt_ikt_login.Text = "Prze&glądaj"
        Me.bt_ikt_login.UseVisualStyleBackColor = True
        '
        'tx_ikt_login
        '
        Me.tx_ikt_login.Location = New System.Drawing.Point(87, 55)
        Me.tx_ikt_login.MaxLength = 100
        Me.tx_ikt_login.Name = "tx_ikt_login"
        Me.tx_ikt_login.Size = New System.Drawing.Size(112, 20)
        Me.tx_ikt_login.TabIndex = 8
        Me.tx_ikt_login.Visible = False
        '
        'tx_ikt_pass
        '
        Me.tx_ikt_pass.Location = New System.Drawing.Point(255, 55)
        Me.tx_ikt_pass.MaxLength = 100
    End Sub

End Class
