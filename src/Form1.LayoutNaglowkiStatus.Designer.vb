Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart9()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ch_CpWz_tekstowe.Name = "ch_CpWz_tekstowe"
        Me.ch_CpWz_tekstowe.Size = New System.Drawing.Size(109, 17)
        Me.ch_CpWz_tekstowe.TabIndex = 8
        Me.ch_CpWz_tekstowe.Text = "Wzorce tekstowe"
        Me.ch_CpWz_tekstowe.UseVisualStyleBackColor = True
        '
        'ch_CpWz_graficzne
        '
        Me.ch_CpWz_graficzne.AutoSize = True
        Me.ch_CpWz_graficzne.Checked = True
        Me.ch_CpWz_graficzne.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_CpWz_graficzne.Location = New System.Drawing.Point(28, 102)
        Me.ch_CpWz_graficzne.Name = "ch_CpWz_graficzne"
        Me.ch_CpWz_graficzne.Size = New System.Drawing.Size(109, 17)
        Me.ch_CpWz_graficzne.TabIndex = 7
        Me.ch_CpWz_graficzne.Text = "Wzorce graficzne"
        Me.ch_CpWz_graficzne.UseVisualStyleBackColor = True
        '
        'grid_wz_cp
        '
        Me.grid_wz_cp.AllowUserToAddRows = False
        Me.grid_wz_cp.AllowUserToDeleteRows = False
        Me.grid_wz_cp.AllowUserToResizeColumns = False
        Me.grid_wz_cp.AllowUserToResizeRows = False
        Me.grid_wz_cp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.grid_wz_cp.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_wz_cp.BackgroundColor = System.Drawing.Color.GhostWhite
        Me.grid_wz_cp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_wz_cp.ContextMenuStrip = Me.CMnu_CpWz_Zaznacz
        Me.grid_wz_cp.Location = New System.Drawing.Point(6, 125)
        Me.grid_wz_cp.Name = "grid_wz_cp"
        Me.grid_wz_cp.ReadOnly = True
        Me.grid_wz_cp.RowHeadersVisible = False
        Me.grid_wz_cp.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grid_wz_cp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_wz_cp.ShowCellToolTips = False
        Me.grid_wz_cp.Size = New System.Drawing.Size(884, 279)
        Me.grid_wz_cp.TabIndex = 12
        '
        'CMnu_CpWz_Zaznacz
        '
        Me.CMnu_CpWz_Zaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemInsCpWz_Zaznacz, Me.MenuItemCpWz_Odznacz})
        Me.CMnu_CpWz_Zaznacz.Name = "CMnu_Zaznacz"
        Me.CMnu_CpWz_Zaznacz.Size = New System.Drawing.Size(174, 48)
        '
        'MenuItemInsCpWz_Zaznacz
        '
        Me.MenuItemInsCpWz_Zaznacz.Name = "MenuItemInsCpWz_Zaznacz"
        Me.MenuItemInsCpWz_Zaznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemInsCpWz_Zaznacz.Text = "&Zaznacz Wszystkie"
        '
        'MenuItemCpWz_Odznacz
        '
        Me.MenuItemCpWz_Odznacz.Name = "MenuItemCpWz_Odznacz"
        Me.MenuItemCpWz_Odznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemCpWz_Odznacz.Text = "&Odznacz Wszystkie"
        '
        '_templateSourceComboBox
        '
        Me._templateSourceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._templateSourceComboBox.FormattingEnabled = True
        Me._templateSourceComboBox.Location = New System.Drawing.Point(156, 45)
        Me._templateSourceComboBox.Name = "cmb_CpWz_pdm_src"
        Me._templateSourceComboBox.Size = New System.Drawing.Size(269, 21)
        Me._templateSourceComboBox.TabIndex = 2
        '
        'lb_kopiuj_wzorce
        '
        Me.lb_kopiuj_wzorce.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_kopiuj_wzorce.AutoSize = True
        Me.lb_kopiuj_wzorce.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_kopiuj_wzorce.Location = New System.Drawing.Point(201, 12)
        Me.lb_kopiuj_wzorce.Name = "lb_kopiuj_wzorce"
        Me.lb_kopiuj_wzorce.Size = New System.Drawing.Size(420, 20)
        Me.lb_kopiuj_wzorce.TabIndex = 0
        Me.lb_kopiuj_wzorce.Text = "Kopiowanie wzorców wydruku pomiędzy podmiotami"
        '
        'lb_CpWz_pdm_dst
        '
        Me.lb_CpWz_pdm_dst.AutoSize = True
        Me.lb_CpWz_pdm_dst.Location = New System.Drawing.Point(34, 74)
        Me.lb_CpWz_pdm_dst.Name = "lb_CpWz_pdm_dst"
        Me.lb_CpWz_pdm_dst.Size = New System.Drawing.Size(114, 13)
        Me.lb_CpWz_pdm_dst.TabIndex = 3
        Me.lb_CpWz_pdm_dst.Text = "Podmiot GT docelowy:"
        '
        'lb_CpWz_pdm_src
        '
        Me.lb_CpWz_pdm_src.AutoSize = True
        Me.lb_CpWz_pdm_src.Location = New System.Drawing.Point(34, 48)
        Me.lb_CpWz_pdm_src.Name = "lb_CpWz_pdm_src"
        Me.lb_CpWz_pdm_src.Size = New System.Drawing.Size(116, 13)
        Me.lb_CpWz_pdm_src.TabIndex = 1
        Me.lb_CpWz_pdm_src.Text = "Podmiot GT wzorcowy:"
        '
        'bt_CpWz_kopiuj_wzorce
        '
        Me.bt_CpWz_kopiuj_wzorce.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_CpWz_kopiuj_wzorce.Image = My.Resources.Resources.Tool_Copy_icon_16x16
        Me.bt_CpWz_kopiuj_wzorce.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_CpWz_kopiuj_wzorce.Location = New System.Drawing.Point(767, 410)
        Me.bt_CpWz_kopiuj_wzorce.Name = "bt_CpWz_kopiuj_wzorce"
        Me.bt_CpWz_kopiuj_wzorce.Size = New System.Drawing.Size(123, 28)
        Me.bt_CpWz_kopiuj_wzorce.TabIndex = 15
        Me.bt_CpWz_kopiuj_wzorce.Text = "&Kopiuj wzorce"
        Me.bt_CpWz_kopiuj_wzorce.UseVisualStyleBackColor = True
        '
        'cmb_CpWz_pdm_dst_image
        '
        Me.cmb_CpWz_pdm_dst_image.Image = CType(resources.GetObject("cmb_CpWz_pdm_dst_image.Image"), System.Drawing.Image)
        Me.cmb_CpWz_pdm_dst_image.Location = New System.Drawing.Point(408, 70)
        Me.cmb_CpWz_pdm_dst_image.Name = "cmb_CpWz_pdm_dst_image"
        Me.cmb_CpWz_pdm_dst_image.Size = New System.Drawing.Size(17, 21)
        Me.cmb_CpWz_pdm_dst_image.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.cmb_CpWz_pdm_dst_image.TabIndex = 20
        Me.cmb_CpWz_pdm_dst_image.TabStop = False
        '
        'TabWzorceNaglowki
        '
        Me.TabWzorceNaglowki.BackColor = System.Drawing.Color.GhostWhite
        Me.TabWzorceNaglowki.Controls.Add(Me.bt_NaglStopka_Usun)
        Me.TabWzorceNaglowki.Controls.Add(Me.bt_NaglStopka_Popraw)
        Me.TabWzorceNaglowki.Controls.Add(Me.lb_NaglStopka_PDM)
        Me.TabWzorceNaglowki.Controls.Add(Me.lb_NaglStopka_Info)
        Me.TabWzorceNaglowki.Controls.Add(Me.grid_NaglStopka)
        Me.TabWzorceNaglowki.Controls.Add(Me.cmb_pdm9)
        Me.TabWzorceNaglowki.Controls.Add(Me.bt_NaglStopka_Powiel)
        Me.TabWzorceNaglowki.Location = New System.Drawing.Point(4, 22)
        Me.TabWzorceNaglowki.Name = "TabWzorceNaglowki"
        Me.TabWzorceNaglowki.Padding = New System.Windows.Forms.Padding(3)
        Me.TabWzorceNaglowki.Size = New System.Drawing.Size(896, 444)
        Me.TabWzorceNaglowki.TabIndex = 10
        Me.TabWzorceNaglowki.Text = "Serwisowanie Nagłówków"
        '
        'bt_NaglStopka_Usun
        '
        Me.bt_NaglStopka_Usun.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.bt_NaglStopka_Usun.Image = My.Resources.Resources.Delete_16x16
        Me.bt_NaglStopka_Usun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_NaglStopka_Usun.Location = New System.Drawing.Point(781, 298)
        Me.bt_NaglStopka_Usun.Name = "bt_NaglStopka_Usun"
        Me.bt_NaglStopka_Usun.Size = New System.Drawing.Size(105, 30)
        Me.bt_NaglStopka_Usun.TabIndex = 6
        Me.bt_NaglStopka_Usun.Text = "&Usuń"
        Me.bt_NaglStopka_Usun.UseVisualStyleBackColor = True
        '
        'bt_NaglStopka_Popraw
        '
        Me.bt_NaglStopka_Popraw.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.bt_NaglStopka_Popraw.Image = My.Resources.Resources.Edit_16x16
        Me.bt_NaglStopka_Popraw.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_NaglStopka_Popraw.Location = New System.Drawing.Point(781, 262)
        Me.bt_NaglStopka_Popraw.Name = "bt_NaglStopka_Popraw"
        Me.bt_NaglStopka_Popraw.Size = New System.Drawing.Size(105, 30)
        Me.bt_NaglStopka_Popraw.TabIndex = 5
        Me.bt_NaglStopka_Popraw.Text = "Pop&raw"
        Me.bt_NaglStopka_Popraw.UseVisualStyleBackColor = True
        '
        'lb_NaglStopka_PDM
        '
        Me.lb_NaglStopka_PDM.AutoSize = True
        Me.lb_NaglStopka_PDM.Location = New System.Drawing.Point(6, 45)
        Me.lb_NaglStopka_PDM.Name = "lb_NaglStopka_PDM"
        Me.lb_NaglStopka_PDM.Size = New System.Drawing.Size(66, 13)
        Me.lb_NaglStopka_PDM.TabIndex = 1
        Me.lb_NaglStopka_PDM.Text = "Podmiot GT:"
        '
        'lb_NaglStopka_Info
        '
        Me.lb_NaglStopka_Info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_NaglStopka_Info.AutoSize = True
        Me.lb_NaglStopka_Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_NaglStopka_Info.Location = New System.Drawing.Point(233, 9)
        Me.lb_NaglStopka_Info.Name = "lb_NaglStopka_Info"
        Me.lb_NaglStopka_Info.Size = New System.Drawing.Size(384, 20)
        Me.lb_NaglStopka_Info.TabIndex = 0
        Me.lb_NaglStopka_Info.Text = "Serwisowanie Nagłówków i Stopek w Subiekcie"
        '
        'grid_NaglStopka
        '
        Me.grid_NaglStopka.AllowUserToAddRows = False
        Me.grid_NaglStopka.AllowUserToDeleteRows = False
        Me.grid_NaglStopka.AllowUserToResizeColumns = False
        Me.grid_NaglStopka.AllowUserToResizeRows = False
        Me.grid_NaglStopka.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.grid_NaglStopka.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_NaglStopka.BackgroundColor = System.Drawing.Color.GhostWhite
        Me.grid_NaglStopka.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_NaglStopka.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.grid_NaglStopka.GridColor = System.Drawing.SystemColors.Control
        Me.grid_NaglStopka.Location = New System.Drawing.Point(6, 69)
        Me.grid_NaglStopka.MultiSelect = False
        Me.grid_NaglStopka.Name = "grid_NaglStopka"
        Me.grid_NaglStopka.ReadOnly = True
        Me.grid_NaglStopka.RowHeadersVisible = False
        Me.grid_NaglStopka.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_NaglStopka.ShowEditingIcon = False
        Me.grid_NaglStopka.Size = New System.Drawing.Size(764, 369)
        Me.grid_NaglStopka.TabIndex = 3
        '
        'cmb_pdm9
        '
        Me.cmb_pdm9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm9.FormattingEnabled = True
        Me.cmb_pdm9.Location = New System.Drawing.Point(78, 42)
        Me.cmb_pdm9.Name = "cmb_pdm9"
        Me.cmb_pdm9.Size = New System.Drawing.Size(659, 21)
        Me.cmb_pdm9.TabIndex = 2
        '
        'bt_NaglStopka_Powiel
        '
        Me.bt_NaglStopka_Powiel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.bt_NaglStopka_Powiel.Image = My.Resources.Resources.page_copy_icon_16x16
        Me.bt_NaglStopka_Powiel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_NaglStopka_Powiel.Location = New System.Drawing.Point(781, 198)
        Me.bt_NaglStopka_Powiel.Name = "bt_NaglStopka_Powiel"
        Me.bt_NaglStopka_Powiel.Size = New System.Drawing.Size(105, 30)
        Me.bt_NaglStopka_Powiel.TabIndex = 4
        Me.bt_NaglStopka_Powiel.Text = "&Powiel"
        Me.bt_NaglStopka_Powiel.UseVisualStyleBackColor = True
        '
        'lb_WzorceWydruku
        '
        Me.lb_WzorceWydruku.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_WzorceWydruku.AutoSize = True
        Me.lb_WzorceWydruku.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_WzorceWydruku.Location = New System.Drawing.Point(266, 10)
        Me.lb_WzorceWydruku.Name = "lb_WzorceWydruku"
        Me.lb_WzorceWydruku.Size = New System.Drawing.Size(355, 20)
        Me.lb_WzorceWydruku.TabIndex = 0
        Me.lb_WzorceWydruku.Text = "Operacje serwisowe na wzorcach wydruków"
        '
        'MainStatusStrip
        '
        Me.MainStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_mag, Me.ProgressBar, Me.st_label})
        Me.MainStatusStrip.Location = New System.Drawing.Point(0, 639)
        Me.MainStatusStrip.Name = "ss1"
        Me.MainStatusStrip.Size = New System.Drawing.Size(934, 22)
        Me.MainStatusStrip.TabIndex = 10
        Me.MainStatusStrip.Text = "StatusStrip1"
        '
        'st_mag
        '
        Me.st_mag.Name = "st_mag"
        Me.st_mag.Size = New System.Drawing.Size(55, 17)
        Me.st_mag.Text = "Magazyn"
        Me.st_mag.Visible = False
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "pg1"
        Me.ProgressBar.Size = New System.Drawing.Size(150, 16)
        Me.ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar.Visible = False
        '
        'st_label
        '
        Me.st_label.Name = "st_label"
        Me.st_label.Size = New System.Drawing.Size(121, 17)
        Me.st_label.Text = "Brak połączenia z SQL"
        Me.st_label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sqlwerbottom
        '
        Me.sqlwerbottom.Name = "sqlwerbottom"
        Me.sqlwerbottom.Size = New System.Drawing.Size(0, 17)
        '
        'lb_lic
        '
        Me.lb_lic.AutoSize = True
        Me.lb_lic.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_lic.Location = New System.Drawing.Point(254, 75)
        Me.lb_lic.Name = "lb_lic"
        Me.lb_lic.Size = New System.Drawing.Size(59, 18)
        Me.lb_lic.TabIndex = 13
        Me.lb_lic.Text = "&Login: "
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'CMnu_Zaznacz
        '
        Me.CMnu_Zaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMenu_ZaznaczPoz, Me.CMenu_ZaznaczOd})
        Me.CMnu_Zaznacz.Name = "CMnu_Zaznacz"
        Me.CMnu_Zaznacz.Size = New System.Drawing.Size(174, 48)
        '
        'CMenu_ZaznaczPoz
        '
        Me.CMenu_ZaznaczPoz.Name = "CMenu_ZaznaczPoz"
        Me.CMenu_ZaznaczPoz.Size = New System.Drawing.Size(173, 22)
        Me.CMenu_ZaznaczPoz.Text = "&Zaznacz Wszystkie"
        '
        'CMenu_ZaznaczOd
        '
        Me.CMenu_ZaznaczOd.Name = "CMenu_ZaznaczOd"
        Me.CMenu_ZaznaczOd.Size = New System.Drawing.Size(173, 22)
        Me.CMenu_ZaznaczOd.Text = "&Odznacz Wszystkie"
        '
        'pic_SqlPasswordShow
        '
        Me.pic_SqlPasswordShow.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pic_SqlPasswordShow.Image = My.Resources.Resources.PasswordEye
        Me.pic_SqlPasswordShow.Location = New System.Drawing.Point(224, 76)
        Me.pic_SqlPasswordShow.Name = "pic_SqlPasswordShow"
        Me.pic_SqlPasswordShow.Size = New System.Drawing.Size(22, 15)
        Me.pic_SqlPasswordShow.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_SqlPasswordShow.TabIndex = 26
        Me.pic_SqlPasswordShow.TabStop = False
        '
        'plus_main
        '
        Me.plus_main.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.plus_main.Image = My.Resources.Resources.CynoZa_Plus_32x32
        Me.plus_main.Location = New System.Drawing.Point(902, 0)
        Me.plus_main.Name = "plus_main"
        Me.plus_main.Size = New System.Drawing.Size(32, 32)
        Me.plus_main.TabIndex = 14
        Me.plus_main.TabStop = False
        Me.plus_main.Visible = False
        '
        'bt_KoniecProgramu
        '
        Me.bt_KoniecProgramu.Image = My.Resources.Resources.Log_Out_16x16
        Me.bt_KoniecProgramu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_KoniecProgramu.Location = New System.Drawing.Point(768, 54)
        Me.bt_KoniecProgramu.Name = "bt_KoniecProgramu"
        Me.bt_KoniecProgramu.Size = New System.Drawing.Size(126, 30)
        Me.bt_KoniecProgramu.TabIndex = 8
        Me.bt_KoniecProgramu.Text = "&Wyjście z programu"
        Me.bt_KoniecProgramu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_KoniecProgramu.UseVisualStyleBackColor = True
        '
        'CMnuKillSQL
        '
        Me.CMnuKillSQL.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KopiujWynikToolStripMenuItem1, Me.ToolStripSeparator5, Me.RozlaczPolaczenieToolStripMenuItem})
        Me.CMnuKillSQL.Name = "CMnuKillSQL"
        Me.CMnuKillSQL.Size = New System.Drawing.Size(173, 54)
        '
        'KopiujWynikToolStripMenuItem1
        '
        Me.KopiujWynikToolStripMenuItem1.Name = "KopiujWynikToolStripMenuItem1"
        Me.KopiujWynikToolStripMenuItem1.Size = New System.Drawing.Size(172, 22)
        Me.KopiujWynikToolStripMenuItem1.Text = "&Kopiuj Wynik"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(169, 6)
        '
        'RozlaczPolaczenieToolStripMenuItem
        '
        Me.RozlaczPolaczenieToolStripMenuItem.Name = "RozlaczPolaczenieToolStripMenuItem"
        Me.RozlaczPolaczenieToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.RozlaczPolaczenieToolStripMenuItem.Text = "&Rozłącz Połączenie"
        '
        'lb_Abonament
        '
        Me.lb_Abonament.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lb_Abonament.AutoSize = True
        Me.lb_Abonament.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Abonament.Location = New System.Drawing.Point(650, 2)
        Me.lb_Abonament.Name = "lb_Abonament"
        Me.lb_Abonament.Size = New System.Drawing.Size(130, 16)
        Me.lb_Abonament.TabIndex = 27
        Me.lb_Abonament.Text = "Abonament do dnia: "
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(934, 661)
        Me.Controls.Add(Me.lb_Abonament)
        Me.Controls.Add(Me.pic_SqlPasswordShow)
        Me.Controls.Add(Me.plus_main)
        Me.Controls.Add(Me.MainStatusStrip)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.tx_SqlSrv)
        Me.Controls.Add(Me.tbc)
        Me.Controls.Add(Me.tx_SqlLogin)
        Me.Controls.Add(Me.tx_SqlPasswd)
        Me.Controls.Add(Me.Label_passwd)
        Me.Controls.Add(Me.lb_info_serwis)
        Me.Controls.Add(Me.Label_login)
        Me.Controls.Add(Me.bt_KoniecProgramu)
        Me.Controls.Add(Me.Label_srv)
        Me.Controls.Add(Me.lb_lic)
        Me.Controls.Add(Me.Bt_zaloguj)
        Me.Controls.Add(Me.ch_sqlauth)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(950, 650)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CynoZa"
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        CType(Me.grid_sql, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnuGridSQL.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.tbc.ResumeLayout(False)
        Me.TabUsunKopie.ResumeLayout(False)
        Me.pnl_gridsql.ResumeLayout(False)
        Me.pnl_UsunKopieF8.ResumeLayout(False)
        Me.pnl_UsunKopieF8.PerformLayout()
        Me.pnl_UsunKopie3.ResumeLayout(False)
        Me.pnl_UsunKopie3.PerformLayout()
        CType(Me.plus_UK_wszystkie_bazy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_UsunKopie1.ResumeLayout(False)
        Me.pnl_UsunKopie1.PerformLayout()
        CType(Me.pic_NowaWersja, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabHasla.ResumeLayout(False)
        Me.TabHasla.PerformLayout()
        Me.GridGroupBox.ResumeLayout(False)
        Me.GridGroupBox.PerformLayout()
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.OptionsGroupBox.PerformLayout()
        Me.gr2.ResumeLayout(False)
        Me.gr2.PerformLayout()
        Me.gr1.ResumeLayout(False)
        Me.gr1.PerformLayout()
        Me.TabLicencje.ResumeLayout(False)
        Me.TabLicencje.PerformLayout()
        Me.gr_tb3_pdm.ResumeLayout(False)
        Me.gr_tb3_pdm.PerformLayout()
        Me.spc_ResetLic.Panel1.ResumeLayout(False)
        Me.spc_ResetLic.Panel1.PerformLayout()
        Me.spc_ResetLic.Panel2.ResumeLayout(False)
        Me.spc_ResetLic.Panel2.PerformLayout()
        CType(Me.spc_ResetLic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spc_ResetLic.ResumeLayout(False)
        Me.cmb_pdm2_ContextMenuStrip.ResumeLayout(False)
        CType(Me.cmb_pdm2_image, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabKsiegowe.ResumeLayout(False)
        Me.TabKsiegowe.PerformLayout()
        Me.tbc3.ResumeLayout(False)
        Me.TabOdksiegowanieRew.ResumeLayout(False)
        Me.TabOdksiegowanieRew.PerformLayout()
        Me.gr_rew_odksieg_akcje.ResumeLayout(False)
        Me.gr_rew_odksieg.ResumeLayout(False)
        Me.gr_rew_odksieg.PerformLayout()
        Me.TabPrzeniesienieBO.ResumeLayout(False)
        Me.TabPrzeniesienieBO.PerformLayout()
        CType(Me.plus_bo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.bo_gr2.ResumeLayout(False)
        Me.bo_gr2.PerformLayout()
        CType(Me.pb_bo_zamien_konta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb_bo_kasuj_rozrachunki, System.ComponentModel.ISupportInitialize).EndInit()
        Me.bo_gr1.ResumeLayout(False)
        Me.bo_gr1.PerformLayout()
        Me.TabKopiowanieDanychRew.ResumeLayout(False)
        Me.TabKopiowanieDanychRew.PerformLayout()
        CType(Me.pic_cpy_info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.chl_cpy_pdm_dst_ContextMenuStrip.ResumeLayout(False)
        Me.gr_cpy_Grat.ResumeLayout(False)
        Me.gr_cpy_Grat.PerformLayout()
        Me.gr_cpy_RewizorGT.ResumeLayout(False)
        Me.gr_cpy_RewizorGT.PerformLayout()
        Me.gr_cpy_SrodkiTrwale.ResumeLayout(False)
        Me.gr_cpy_SrodkiTrwale.PerformLayout()
        CType(Me.pb_cpy_pdm_dst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_kopiowanie_ksg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTestyDane.ResumeLayout(False)
        Me.tbc7_Panel1.ResumeLayout(False)
        Me.tbc7_Panel1.PerformLayout()
        Me.tbc7_Panel2.ResumeLayout(False)
        CType(Me.grid_test, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Testy_GT_Contex.ResumeLayout(False)
        Me.TabInneOperacje.ResumeLayout(False)
        Me.TabInneOperacje.PerformLayout()
        Me.tbc2.ResumeLayout(False)
        Me.TabTerminator.ResumeLayout(False)
        Me.TabTerminator.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_pb_term_komaktuj, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_pb_deklksg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_pb_term_pw, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_pb_term2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_pb_term1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_term_podziel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_terminator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Terminator_context.ResumeLayout(False)
        Me.TabDaneEPP.ResumeLayout(False)
        Me.TabDaneEPP.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_epp_podziel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_pb_epp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabSkrypty.ResumeLayout(False)
        Me.TabSkrypty.PerformLayout()
        CType(Me.pic_skrypt_plus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_sql_wlasne, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMen_Skrypt_Zaznacz.ResumeLayout(False)
        Me.TabInsMail.ResumeLayout(False)
        Me.TabInsMail.PerformLayout()
        CType(Me.ch_ins_dni, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_insmail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnu_InsMail_Zaznacz.ResumeLayout(False)
        Me.TabAktualizacje.ResumeLayout(False)
        Me.TabAktualizacje.PerformLayout()
        CType(Me.grid_aa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnu_AA_Zaznacz.ResumeLayout(False)
        CType(Me.pic_aa_folder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabSkutekMag.ResumeLayout(False)
        Me.TabSkutekMag.PerformLayout()
        CType(Me.grid_sm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnuSkutekMag.ResumeLayout(False)
        CType(Me.plus_skutekMag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabGTExtProp.ResumeLayout(False)
        Me.TabGTExtProp.PerformLayout()
        Me.TabImportXLS.ResumeLayout(False)
        Me.TabImportXLS.PerformLayout()
        CType(Me.plus_importKart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ikt_Panel1.ResumeLayout(False)
        Me.ikt_Panel1.PerformLayout()
        Me.ikt_Panel2.Panel1.ResumeLayout(False)
        Me.ikt_Panel2.Panel2.ResumeLayout(False)
        Me.ikt_Panel2.Panel2.PerformLayout()
        CType(Me.ikt_Panel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ikt_Panel2.ResumeLayout(False)
        CType(Me.MappingGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_ikt_info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabSQLBazy.ResumeLayout(False)
        Me.TabSQLBazy.PerformLayout()
        Me.db_panel_db_info.ResumeLayout(False)
        Me.db_panel_db_info.PerformLayout()
        Me.db_panel_top.ResumeLayout(False)
        Me.db_panel_top.PerformLayout()
        CType(Me.DVgrid_log, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnuBazySQL.ResumeLayout(False)
        CType(Me.plus_pb_sql_attach, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_pb_sql_restore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_pb_sql_Backup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabSQLUsers.ResumeLayout(False)
        Me.TabSQLUsers.PerformLayout()
        CType(Me.grid_db_roles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabWzroceWydruku.ResumeLayout(False)
        Me.TabWzroceWydruku.PerformLayout()
        Me.tbc8.ResumeLayout(False)
        Me.TabWzorcePoprawa.ResumeLayout(False)
        Me.pnl_Crx_Data.ResumeLayout(False)
        Me.pnl_Crx_Data.PerformLayout()
        CType(Me.grid_crx_popraw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnu_crx_Zaznacz.ResumeLayout(False)
        Me.pnl_crx_operacje.ResumeLayout(False)
        Me.tbc_Crx_operacje.ResumeLayout(False)
        Me.tab_crx_nagl_stopka.ResumeLayout(False)
        Me.tab_crx_nagl_stopka.PerformLayout()
        CType(Me.num_crx_NagStop_StoNowa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_crx_NagStop_NagNowa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_crx_mpp.ResumeLayout(False)
        Me.tab_crx_mpp.PerformLayout()
        Me.tab_crx_PlatOdb.ResumeLayout(False)
        Me.tab_crx_PlatOdb.PerformLayout()
        Me.tab_crx_Kwadraty.ResumeLayout(False)
        Me.tab_crx_Kwadraty.PerformLayout()
        Me.tab_crx_JPKVAT.ResumeLayout(False)
        Me.tab_crx_JPKVAT.PerformLayout()
        Me.tab_crx_KSefQR.ResumeLayout(False)
        Me.tab_crx_KSefQR.PerformLayout()
        Me.pnl_crx_top.ResumeLayout(False)
        Me.pnl_crx_top.PerformLayout()
        CType(Me.pic_crx_plus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_crx_top_info.ResumeLayout(False)
        Me.pnl_crx_top_info.PerformLayout()
        Me.TabWzorceDomyslne.ResumeLayout(False)
        Me.TabWzorceDomyslne.PerformLayout()
        CType(Me.grid_WzorceDomyslne, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabWzorceKopiowanie.ResumeLayout(False)
        Me.TabWzorceKopiowanie.PerformLayout()
        CType(Me.grid_wz_cp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnu_CpWz_Zaznacz.ResumeLayout(False)
        CType(Me.cmb_CpWz_pdm_dst_image, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabWzorceNaglowki.ResumeLayout(False)
        Me.TabWzorceNaglowki.PerformLayout()
        CType(Me.grid_NaglStopka, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainStatusStrip.ResumeLayout(False)
        Me.MainStatusStrip.PerformLayout()
        Me.CMnu_Zaznacz.ResumeLayout(False)
        CType(Me.pic_SqlPasswordShow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.plus_main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMnuKillSQL.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
