Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ch_term_NumStart.Size = New System.Drawing.Size(206, 17)
        Me.ch_term_NumStart.TabIndex = 32
        Me.ch_term_NumStart.Text = "Stwórz Numery Początkowe dla roku: "
        Me.ch_term_NumStart.UseVisualStyleBackColor = True
        Me.ch_term_GGT_Slowniki.AutoSize = True
        Me.ch_term_GGT_Slowniki.Enabled = False
        Me.ch_term_GGT_Slowniki.Location = New System.Drawing.Point(452, 235)
        Me.ch_term_GGT_Slowniki.Name = "ch_term_GGT_Slowniki"
        Me.ch_term_GGT_Slowniki.Size = New System.Drawing.Size(238, 17)
        Me.ch_term_GGT_Slowniki.TabIndex = 31
        Me.ch_term_GGT_Slowniki.Text = "Pozostaw Słowniki (Składniki, Kalendarze...)"
        Me.ch_term_GGT_Slowniki.UseVisualStyleBackColor = True
        Me.plus_pb_term2.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_term2.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_term2.Location = New System.Drawing.Point(429, 107)
        Me.plus_pb_term2.Name = "plus_pb_term2"
        Me.plus_pb_term2.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_term2.TabIndex = 30
        Me.plus_pb_term2.TabStop = False
        Me.plus_pb_term1.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_term1.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_term1.Location = New System.Drawing.Point(2, 236)
        Me.plus_pb_term1.Name = "plus_pb_term1"
        Me.plus_pb_term1.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_term1.TabIndex = 29
        Me.plus_pb_term1.TabStop = False
        Me.rb_term_GGT_Full.AutoSize = True
        Me.rb_term_GGT_Full.Enabled = False
        Me.rb_term_GGT_Full.Location = New System.Drawing.Point(125, 235)
        Me.rb_term_GGT_Full.Name = "rb_term_GGT_Full"
        Me.rb_term_GGT_Full.Size = New System.Drawing.Size(96, 17)
        Me.rb_term_GGT_Full.TabIndex = 29
        Me.rb_term_GGT_Full.TabStop = True
        Me.rb_term_GGT_Full.Text = "Usuń wszystko"
        Me.rb_term_GGT_Full.UseVisualStyleBackColor = True
        Me.rb_term_GGT_Kadry.AutoSize = True
        Me.rb_term_GGT_Kadry.Enabled = False
        Me.rb_term_GGT_Kadry.Location = New System.Drawing.Point(240, 235)
        Me.rb_term_GGT_Kadry.Name = "rb_term_GGT_Kadry"
        Me.rb_term_GGT_Kadry.Size = New System.Drawing.Size(205, 17)
        Me.rb_term_GGT_Kadry.TabIndex = 30
        Me.rb_term_GGT_Kadry.Text = "Pozostaw dane kadrowe (pracownicy)"
        Me.rb_term_GGT_Kadry.UseVisualStyleBackColor = True
        Me.num_term_podziel.Enabled = False
        Me.num_term_podziel.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.num_term_podziel.Location = New System.Drawing.Point(610, 106)
        Me.num_term_podziel.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_term_podziel.Name = "num_term_podziel"
        Me.num_term_podziel.Size = New System.Drawing.Size(67, 20)
        Me.num_term_podziel.TabIndex = 39
        Me.ch_term_podziel.AutoSize = True
        Me.ch_term_podziel.Enabled = False
        Me.ch_term_podziel.Location = New System.Drawing.Point(452, 108)
        Me.ch_term_podziel.Name = "ch_term_podziel"
        Me.ch_term_podziel.Size = New System.Drawing.Size(159, 17)
        Me.ch_term_podziel.TabIndex = 38
        Me.ch_term_podziel.Text = "Podziel plik EPP po pozycji: "
        Me.ch_term_podziel.UseVisualStyleBackColor = True
        Me.ch_term_Gratyf.AutoSize = True
        Me.ch_term_Gratyf.Enabled = False
        Me.ch_term_Gratyf.Location = New System.Drawing.Point(24, 236)
        Me.ch_term_Gratyf.Name = "ch_term_Gratyf"
        Me.ch_term_Gratyf.Size = New System.Drawing.Size(95, 17)
        Me.ch_term_Gratyf.TabIndex = 28
        Me.ch_term_Gratyf.Text = "&Gratyfikant GT"
        Me.ch_term_Gratyf.UseVisualStyleBackColor = True
        Me.lb_Vendero.AutoSize = True
        Me.lb_Vendero.ForeColor = System.Drawing.Color.Gray
        Me.lb_Vendero.Location = New System.Drawing.Point(729, 13)
        Me.lb_Vendero.Name = "lb_Vendero"
        Me.lb_Vendero.Size = New System.Drawing.Size(47, 13)
        Me.lb_Vendero.TabIndex = 7
        Me.lb_Vendero.Text = "Vendero"
        Me.ch_term_urzFiskal.AutoSize = True
        Me.ch_term_urzFiskal.Location = New System.Drawing.Point(24, 106)
        Me.ch_term_urzFiskal.Name = "ch_term_urzFiskal"
        Me.ch_term_urzFiskal.Size = New System.Drawing.Size(253, 17)
        Me.ch_term_urzFiskal.TabIndex = 12
        Me.ch_term_urzFiskal.Text = "&Urządzenia zewn. (fiskalne, rejestry komunikacji)"
        Me.ch_term_urzFiskal.UseVisualStyleBackColor = True
        Me.ch_term_gestor_szanse.AutoSize = True
        Me.ch_term_gestor_szanse.Enabled = False
        Me.ch_term_gestor_szanse.Location = New System.Drawing.Point(24, 215)
        Me.ch_term_gestor_szanse.Name = "ch_term_gestor_szanse"
        Me.ch_term_gestor_szanse.Size = New System.Drawing.Size(331, 17)
        Me.ch_term_gestor_szanse.TabIndex = 27
        Me.ch_term_gestor_szanse.Text = "&Gestor GT (Szanse sprzedaży, Zadania, Wiadomości, Kalendarz)"
        Me.ch_term_gestor_szanse.UseVisualStyleBackColor = True
        Me.bt_terminator_wykonaj.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_terminator_wykonaj.Image = My.Resources.Resources.delete_page_folded_icon_16x16
        Me.bt_terminator_wykonaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_terminator_wykonaj.Location = New System.Drawing.Point(711, 235)
        Me.bt_terminator_wykonaj.Name = "bt_terminator_wykonaj"
        Me.bt_terminator_wykonaj.Size = New System.Drawing.Size(109, 32)
        Me.bt_terminator_wykonaj.TabIndex = 48
        Me.bt_terminator_wykonaj.Text = "&Wykonaj"
        Me.bt_terminator_wykonaj.UseVisualStyleBackColor = False
        Me.tx_terminator_przegladaj.Enabled = False
        Me.tx_terminator_przegladaj.Location = New System.Drawing.Point(797, 127)
        Me.tx_terminator_przegladaj.Name = "tx_terminator_przegladaj"
        Me.tx_terminator_przegladaj.Size = New System.Drawing.Size(75, 23)
        Me.tx_terminator_przegladaj.TabIndex = 43
        Me.tx_terminator_przegladaj.Text = "&Przeglądaj"
        Me.tx_terminator_przegladaj.UseVisualStyleBackColor = True
        Me.tx_term_Folder.Enabled = False
        Me.tx_term_Folder.Location = New System.Drawing.Point(562, 129)
        Me.tx_term_Folder.Name = "tx_term_Folder"
        Me.tx_term_Folder.Size = New System.Drawing.Size(229, 20)
        Me.tx_term_Folder.TabIndex = 42
        Me.lb_term_path.AutoSize = True
        Me.lb_term_path.Enabled = False
        Me.lb_term_path.Location = New System.Drawing.Point(442, 132)
        Me.lb_term_path.Name = "lb_term_path"
        Me.lb_term_path.Size = New System.Drawing.Size(119, 13)
        Me.lb_term_path.TabIndex = 41
        Me.lb_term_path.Text = "Folder na pliki eksportu:"
        Me.lb_Gestor.AutoSize = True
        Me.lb_Gestor.ForeColor = System.Drawing.Color.Gray
        Me.lb_Gestor.Location = New System.Drawing.Point(669, 13)
        Me.lb_Gestor.Name = "lb_Gestor"
        Me.lb_Gestor.Size = New System.Drawing.Size(38, 13)
        Me.lb_Gestor.TabIndex = 6
        Me.lb_Gestor.Text = "Gestor"
        Me.lb_RewGT.AutoSize = True
        Me.lb_RewGT.ForeColor = System.Drawing.Color.Gray
        Me.lb_RewGT.Location = New System.Drawing.Point(526, 13)
        Me.lb_RewGT.Name = "lb_RewGT"
        Me.lb_RewGT.Size = New System.Drawing.Size(45, 13)
        Me.lb_RewGT.TabIndex = 4
        Me.lb_RewGT.Text = "Rewizor"
        Me.lb_GratGT.AutoSize = True
        Me.lb_GratGT.ForeColor = System.Drawing.Color.Gray
        Me.lb_GratGT.Location = New System.Drawing.Point(586, 13)
        Me.lb_GratGT.Name = "lb_GratGT"
        Me.lb_GratGT.Size = New System.Drawing.Size(58, 13)
        Me.lb_GratGT.TabIndex = 5
        Me.lb_GratGT.Text = "Gratyfikant"
        Me.lb_RachGT.AutoSize = True
        Me.lb_RachGT.ForeColor = System.Drawing.Color.Gray
        Me.lb_RachGT.Location = New System.Drawing.Point(448, 13)
        Me.lb_RachGT.Name = "lb_RachGT"
        Me.lb_RachGT.Size = New System.Drawing.Size(59, 13)
        Me.lb_RachGT.TabIndex = 3
        Me.lb_RachGT.Text = "Rachmistrz"
        Me.lb_SubGT.AutoSize = True
        Me.lb_SubGT.ForeColor = System.Drawing.Color.Gray
        Me.lb_SubGT.Location = New System.Drawing.Point(387, 13)
        Me.lb_SubGT.Name = "lb_SubGT"
        Me.lb_SubGT.Size = New System.Drawing.Size(43, 13)
        Me.lb_SubGT.TabIndex = 2
        Me.lb_SubGT.Text = "Subiekt"
        Me.dt_term_DataRem.CustomFormat = "yyyy-MM-dd"
        Me.dt_term_DataRem.Enabled = False
        Me.dt_term_DataRem.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_term_DataRem.Location = New System.Drawing.Point(660, 82)
        Me.dt_term_DataRem.Name = "dt_term_DataRem"
        Me.dt_term_DataRem.Size = New System.Drawing.Size(94, 20)
        Me.dt_term_DataRem.TabIndex = 37
        Me.lb_Data.AutoSize = True
        Me.lb_Data.Enabled = False
        Me.lb_Data.Location = New System.Drawing.Point(568, 86)
        Me.lb_Data.Name = "lb_Data"
        Me.lb_Data.Size = New System.Drawing.Size(86, 13)
        Me.lb_Data.TabIndex = 36
        Me.lb_Data.Text = "Data remanentu:"
        Me.ch_term_rem.AutoSize = True
        Me.ch_term_rem.Location = New System.Drawing.Point(408, 85)
        Me.ch_term_rem.Name = "ch_term_rem"
        Me.ch_term_rem.Size = New System.Drawing.Size(122, 17)
        Me.ch_term_rem.TabIndex = 35
        Me.ch_term_rem.Text = "Eksport &Remanetów"
        Me.ch_term_rem.UseVisualStyleBackColor = True
        Me.ch_term_nal.AutoSize = True
        Me.ch_term_nal.Location = New System.Drawing.Point(408, 62)
        Me.ch_term_nal.Name = "ch_term_nal"
        Me.ch_term_nal.Size = New System.Drawing.Size(312, 17)
        Me.ch_term_nal.TabIndex = 34
        Me.ch_term_nal.Text = "Eksport Ro&zrachunków (tylko rozrachunki dla Kontrahentów)"
        Me.ch_term_nal.UseVisualStyleBackColor = True
        Me.ch_term_FirmySGT.AutoSize = True
        Me.ch_term_FirmySGT.Location = New System.Drawing.Point(24, 152)
        Me.ch_term_FirmySGT.Name = "ch_term_FirmySGT"
        Me.ch_term_FirmySGT.Size = New System.Drawing.Size(83, 17)
        Me.ch_term_FirmySGT.TabIndex = 19
        Me.ch_term_FirmySGT.Text = "&Kontrahenci"
        Me.ch_term_FirmySGT.UseVisualStyleBackColor = True
        Me.ch_term_TowarySGT.AutoSize = True
        Me.ch_term_TowarySGT.Location = New System.Drawing.Point(24, 129)
        Me.ch_term_TowarySGT.Name = "ch_term_TowarySGT"
        Me.ch_term_TowarySGT.Size = New System.Drawing.Size(61, 17)
        Me.ch_term_TowarySGT.TabIndex = 13
        Me.ch_term_TowarySGT.Text = "&Towary"
        Me.ch_term_TowarySGT.UseVisualStyleBackColor = True
        Me.ch_term_DokSGT.AutoSize = True
        Me.ch_term_DokSGT.Location = New System.Drawing.Point(23, 39)
        Me.ch_term_DokSGT.Name = "ch_term_DokSGT"
        Me.ch_term_DokSGT.Size = New System.Drawing.Size(308, 17)
        Me.ch_term_DokSGT.TabIndex = 8
        Me.ch_term_DokSGT.Text = "Subiekt GT (&Dokumenty, Rozrachunki, Stany Magazynowe)"
        Me.ch_term_DokSGT.UseVisualStyleBackColor = True
        Me.bt_terminator_powieksz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_terminator_powieksz.Image = CType(resources.GetObject("bt_terminator_powieksz.Image"), System.Drawing.Image)
        Me.bt_terminator_powieksz.Location = New System.Drawing.Point(843, 238)
        Me.bt_terminator_powieksz.Name = "bt_terminator_powieksz"
        Me.bt_terminator_powieksz.Size = New System.Drawing.Size(29, 27)
        Me.bt_terminator_powieksz.TabIndex = 51
        Me.bt_terminator_powieksz.UseVisualStyleBackColor = True
        Me.grid_terminator.AllowUserToAddRows = False
        Me.grid_terminator.AllowUserToDeleteRows = False
        Me.grid_terminator.AllowUserToResizeColumns = False
        Me.grid_terminator.AllowUserToResizeRows = False
        Me.grid_terminator.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_terminator.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_terminator.ContextMenuStrip = Me.Terminator_context
        Me.grid_terminator.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grid_terminator.GridColor = System.Drawing.SystemColors.Control
        Me.grid_terminator.Location = New System.Drawing.Point(24, 273)
        Me.grid_terminator.Name = "grid_terminator"
        Me.grid_terminator.ReadOnly = True
        Me.grid_terminator.RowHeadersVisible = False
        Me.grid_terminator.ShowEditingIcon = False
        Me.grid_terminator.Size = New System.Drawing.Size(848, 157)
        Me.grid_terminator.TabIndex = 49
        Me.Terminator_context.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KopiujDaneToolStripMenuItem})
        Me.Terminator_context.Name = "Terminator_context"
        Me.Terminator_context.Size = New System.Drawing.Size(143, 26)
        Me.KopiujDaneToolStripMenuItem.Name = "KopiujDaneToolStripMenuItem"
        Me.KopiujDaneToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.KopiujDaneToolStripMenuItem.Text = "&Kopiuj wynik"
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(21, 257)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(165, 13)
        Me.Label56.TabIndex = 50
        Me.Label56.Text = "Wynik operacji (błędy w danych):"
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(21, 13)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(66, 13)
        Me.Label58.TabIndex = 0
        Me.Label58.Text = "Podmiot GT:"
        Me.cmb_pdm6_terminator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm6_terminator.FormattingEnabled = True
        Me.cmb_pdm6_terminator.Location = New System.Drawing.Point(93, 10)
        Me.cmb_pdm6_terminator.Name = "cmb_pdm6_terminator"
        Me.cmb_pdm6_terminator.Size = New System.Drawing.Size(259, 21)
        Me.cmb_pdm6_terminator.TabIndex = 1
        Me.TabDaneEPP.BackColor = System.Drawing.Color.LightYellow
        Me.TabDaneEPP.Controls.Add(Me.PictureBox1)
        Me.TabDaneEPP.Controls.Add(Me.ch_epp_centrala)
        Me.TabDaneEPP.Controls.Add(Me.num_epp_podziel)
        Me.TabDaneEPP.Controls.Add(Me.ch_epp_podziel)
        Me.TabDaneEPP.Controls.Add(Me.lb_magazyn_epp)
        Me.TabDaneEPP.Controls.Add(Me.epp_Label43)
        Me.TabDaneEPP.Controls.Add(Me.epp_Label42)
        Me.TabDaneEPP.Controls.Add(Me.cmb_epp_uzganianie)
        Me.TabDaneEPP.Controls.Add(Me.epp_Label41)
        Me.TabDaneEPP.Controls.Add(Me.cmb_epp_sfera)
        Me.TabDaneEPP.Controls.Add(Me.cb_szob)
        Me.TabDaneEPP.Controls.Add(Me.cb_snal)
        Me.TabDaneEPP.Controls.Add(Me.cb_zob)
        Me.TabDaneEPP.Controls.Add(Me.cb_nal)
        Me.TabDaneEPP.Controls.Add(Me.epp_Label40)
        Me.TabDaneEPP.Controls.Add(Me.epp_Label39)
        Me.TabDaneEPP.Controls.Add(Me.bt_wczytaj_Rozrach)
        Me.TabDaneEPP.Controls.Add(Me.bt_gen_epp_rozr)
        Me.TabDaneEPP.Controls.Add(Me.epp_dtr)
        Me.TabDaneEPP.Controls.Add(Me.epp_Label38)
        Me.TabDaneEPP.Controls.Add(Me.bt_genepp)
        Me.TabDaneEPP.Controls.Add(Me.bt_EPP_przegladaj)
        Me.TabDaneEPP.Controls.Add(Me.tx_file)
        Me.TabDaneEPP.Controls.Add(Me.Label26)
        Me.TabDaneEPP.Controls.Add(Me.rb_rw)
        Me.TabDaneEPP.Controls.Add(Me.rb_pw)
        Me.TabDaneEPP.Controls.Add(Me.lb_eppOpis)
        Me.TabDaneEPP.Controls.Add(Me.epp_Label15)
        Me.TabDaneEPP.Controls.Add(Me.Label16)
        Me.TabDaneEPP.Controls.Add(Me.cmb_pdm4_eppExport)
        Me.TabDaneEPP.Controls.Add(Me.plus_pb_epp)
        Me.TabDaneEPP.Location = New System.Drawing.Point(4, 22)
        Me.TabDaneEPP.Name = "TabDaneEPP"
        Me.TabDaneEPP.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDaneEPP.Size = New System.Drawing.Size(893, 442)
        Me.TabDaneEPP.TabIndex = 7
        Me.TabDaneEPP.Text = "Dane do/z EPP"
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox1.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox1.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox1.Location = New System.Drawing.Point(27, 309)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 33
        Me.PictureBox1.TabStop = False
        Me.ch_epp_centrala.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ch_epp_centrala.AutoSize = True
        Me.ch_epp_centrala.Location = New System.Drawing.Point(49, 309)
        Me.ch_epp_centrala.Name = "ch_epp_centrala"
        Me.ch_epp_centrala.Size = New System.Drawing.Size(302, 17)
        Me.ch_epp_centrala.TabIndex = 15
        Me.ch_epp_centrala.Text = "Plik EPP Komunikacja jako centrala (bez danych towarów)"
        Me.ch_epp_centrala.UseVisualStyleBackColor = True
        Me.num_epp_podziel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.num_epp_podziel.Enabled = False
        Me.num_epp_podziel.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.num_epp_podziel.Location = New System.Drawing.Point(222, 283)
        Me.num_epp_podziel.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_epp_podziel.Name = "num_epp_podziel"
        Me.num_epp_podziel.Size = New System.Drawing.Size(70, 20)
        Me.num_epp_podziel.TabIndex = 14
        Me.ch_epp_podziel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ch_epp_podziel.AutoSize = True
        Me.ch_epp_podziel.Location = New System.Drawing.Point(49, 284)
        Me.ch_epp_podziel.Name = "ch_epp_podziel"
        Me.ch_epp_podziel.Size = New System.Drawing.Size(167, 17)
        Me.ch_epp_podziel.TabIndex = 13
        Me.ch_epp_podziel.Text = "Podziel plik EPP po towarów: "
        Me.ch_epp_podziel.UseVisualStyleBackColor = True
        Me.lb_magazyn_epp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lb_magazyn_epp.AutoSize = True
        Me.lb_magazyn_epp.Location = New System.Drawing.Point(135, 170)
        Me.lb_magazyn_epp.MaximumSize = New System.Drawing.Size(335, 0)
        Me.lb_magazyn_epp.Name = "lb_magazyn_epp"
        Me.lb_magazyn_epp.Size = New System.Drawing.Size(90, 13)
        Me.lb_magazyn_epp.TabIndex = 8
        Me.lb_magazyn_epp.TabStop = True
        Me.lb_magazyn_epp.Text = "Wybierz magazyn"
        Me.epp_Label43.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.epp_Label43.AutoSize = True
        Me.epp_Label43.Location = New System.Drawing.Point(626, 284)
        Me.epp_Label43.Name = "epp_Label43"
        Me.epp_Label43.Size = New System.Drawing.Size(159, 13)
        Me.epp_Label43.TabIndex = 24
        Me.epp_Label43.Text = "kontrahentów dla rozrachunków"
        Me.epp_Label42.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.epp_Label42.AutoSize = True
        Me.epp_Label42.Location = New System.Drawing.Point(626, 271)
        Me.epp_Label42.Name = "epp_Label42"
        Me.epp_Label42.Size = New System.Drawing.Size(151, 13)
        Me.epp_Label42.TabIndex = 23
        Me.epp_Label42.Text = "Wybierz sposób synchronizacji"
        Me.cmb_epp_uzganianie.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmb_epp_uzganianie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_epp_uzganianie.FormattingEnabled = True
        Me.cmb_epp_uzganianie.Items.AddRange(New Object() {"Po Symbolu Kontrahenta", "Po NIPie Kontrahenta", "Po Symbolu i NIPie Kontrahenta"})
        Me.cmb_epp_uzganianie.Location = New System.Drawing.Point(629, 300)
        Me.cmb_epp_uzganianie.Name = "cmb_epp_uzganianie"
        Me.cmb_epp_uzganianie.Size = New System.Drawing.Size(163, 21)
        Me.cmb_epp_uzganianie.TabIndex = 26
        Me.epp_Label41.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.epp_Label41.AutoSize = True
        Me.epp_Label41.Location = New System.Drawing.Point(448, 271)
        Me.epp_Label41.Name = "epp_Label41"
        Me.epp_Label41.Size = New System.Drawing.Size(121, 13)
        Me.epp_Label41.TabIndex = 22
        Me.epp_Label41.Text = "Wybierz sferę programu:"
        Me.cmb_epp_sfera.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmb_epp_sfera.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_epp_sfera.FormattingEnabled = True
        Me.cmb_epp_sfera.Items.AddRange(New Object() {"Sfera Subiekt GT", "Sfera Rewizor GT", "Bez użycia Sfery"})
        Me.cmb_epp_sfera.Location = New System.Drawing.Point(451, 300)
        Me.cmb_epp_sfera.Name = "cmb_epp_sfera"
        Me.cmb_epp_sfera.Size = New System.Drawing.Size(163, 21)
        Me.cmb_epp_sfera.TabIndex = 25
        Me.cb_szob.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cb_szob.AutoSize = True
        Me.cb_szob.Checked = True
        Me.cb_szob.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_szob.Location = New System.Drawing.Point(496, 238)
        Me.cb_szob.Name = "cb_szob"
        Me.cb_szob.Size = New System.Drawing.Size(336, 17)
        Me.cb_szob.TabIndex = 21
        Me.cb_szob.Text = "Zapis/Odczyt nierozliczonych spłat zobowiązań dla kontrahentów"
        Me.cb_szob.UseVisualStyleBackColor = True
        Me.cb_snal.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cb_snal.AutoSize = True
        Me.cb_snal.Checked = True
        Me.cb_snal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_snal.Location = New System.Drawing.Point(496, 215)
        Me.cb_snal.Name = "cb_snal"
        Me.cb_snal.Size = New System.Drawing.Size(330, 17)
        Me.cb_snal.TabIndex = 20
        Me.cb_snal.Text = "Zapis/Odczyt nierozliczonych spłat należności dla kontrahentów"
        Me.cb_snal.UseVisualStyleBackColor = True
        Me.cb_zob.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cb_zob.AutoSize = True
        Me.cb_zob.Checked = True
        Me.cb_zob.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_zob.Location = New System.Drawing.Point(496, 192)
        Me.cb_zob.Name = "cb_zob"
        Me.cb_zob.Size = New System.Drawing.Size(309, 17)
        Me.cb_zob.TabIndex = 19
        Me.cb_zob.Text = "Zapis/Odczyt nierozliczonych zobowiązań dla kontrahentów"
        Me.cb_zob.UseVisualStyleBackColor = True
        Me.cb_nal.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cb_nal.AutoSize = True
        Me.cb_nal.Checked = True
        Me.cb_nal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_nal.Location = New System.Drawing.Point(496, 169)
        Me.cb_nal.Name = "cb_nal"
        Me.cb_nal.Size = New System.Drawing.Size(303, 17)
        Me.cb_nal.TabIndex = 18
        Me.cb_nal.Text = "Zapis/Odczyt nierozliczonych należności dla kontrahentów"
        Me.cb_nal.UseVisualStyleBackColor = True
        Me.epp_Label40.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.epp_Label40.AutoSize = True
        Me.epp_Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.epp_Label40.Location = New System.Drawing.Point(447, 131)
        Me.epp_Label40.Name = "epp_Label40"
        Me.epp_Label40.Size = New System.Drawing.Size(372, 20)
        Me.epp_Label40.TabIndex = 17
        Me.epp_Label40.Text = "Rozrachunki do/z pliku EPP dla kontrahentów"
        Me.epp_Label39.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.epp_Label39.AutoSize = True
        Me.epp_Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.epp_Label39.Location = New System.Drawing.Point(45, 131)
        Me.epp_Label39.Name = "epp_Label39"
        Me.epp_Label39.Size = New System.Drawing.Size(343, 20)
        Me.epp_Label39.TabIndex = 6
        Me.epp_Label39.Text = "Stan magazynu do pliku EPP jako PW/RW"
        Me.bt_wczytaj_Rozrach.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bt_wczytaj_Rozrach.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_wczytaj_Rozrach.Location = New System.Drawing.Point(629, 370)
        Me.bt_wczytaj_Rozrach.Name = "bt_wczytaj_Rozrach"
        Me.bt_wczytaj_Rozrach.Size = New System.Drawing.Size(163, 40)
        Me.bt_wczytaj_Rozrach.TabIndex = 28
        Me.bt_wczytaj_Rozrach.Text = "&Wczytaj Rozrachunki"
        Me.bt_wczytaj_Rozrach.UseVisualStyleBackColor = False
        Me.bt_gen_epp_rozr.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bt_gen_epp_rozr.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_gen_epp_rozr.Location = New System.Drawing.Point(451, 370)
        Me.bt_gen_epp_rozr.Name = "bt_gen_epp_rozr"
        Me.bt_gen_epp_rozr.Size = New System.Drawing.Size(163, 40)
        Me.bt_gen_epp_rozr.TabIndex = 27
        Me.bt_gen_epp_rozr.Text = "Generuj EPP &Rozrachunkowe"
        Me.bt_gen_epp_rozr.UseVisualStyleBackColor = False
        Me.epp_dtr.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.epp_dtr.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.epp_dtr.Location = New System.Drawing.Point(138, 195)
        Me.epp_dtr.Name = "epp_dtr"
        Me.epp_dtr.Size = New System.Drawing.Size(94, 20)
        Me.epp_dtr.TabIndex = 10
        Me.epp_Label38.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.epp_Label38.AutoSize = True
        Me.epp_Label38.Location = New System.Drawing.Point(46, 196)
        Me.epp_Label38.Name = "epp_Label38"
        Me.epp_Label38.Size = New System.Drawing.Size(86, 13)
        Me.epp_Label38.TabIndex = 9
        Me.epp_Label38.Text = "Data remanentu:"
        Me.bt_genepp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bt_genepp.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_genepp.Location = New System.Drawing.Point(49, 370)
        Me.bt_genepp.Name = "bt_genepp"
        Me.bt_genepp.Size = New System.Drawing.Size(163, 40)
        Me.bt_genepp.TabIndex = 16
        Me.bt_genepp.Text = "&Generuj EPP Magazynowe"
        Me.bt_genepp.UseVisualStyleBackColor = False
        Me.bt_EPP_przegladaj.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bt_EPP_przegladaj.Location = New System.Drawing.Point(672, 87)
        Me.bt_EPP_przegladaj.Name = "bt_EPP_przegladaj"
        Me.bt_EPP_przegladaj.Size = New System.Drawing.Size(75, 23)
        Me.bt_EPP_przegladaj.TabIndex = 5
        Me.bt_EPP_przegladaj.Text = "&Przeglądaj"
        Me.bt_EPP_przegladaj.UseVisualStyleBackColor = True
        Me.tx_file.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tx_file.Location = New System.Drawing.Point(181, 89)
        Me.tx_file.Name = "tx_file"
        Me.tx_file.Size = New System.Drawing.Size(474, 20)
        Me.tx_file.TabIndex = 4
        Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(46, 92)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(129, 13)
        Me.Label26.TabIndex = 3
        Me.Label26.Text = "Nazwa pliku/folderu EPP:"
        Me.rb_rw.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rb_rw.AutoSize = True
        Me.rb_rw.Location = New System.Drawing.Point(49, 257)
        Me.rb_rw.Name = "rb_rw"
        Me.rb_rw.Size = New System.Drawing.Size(243, 17)
        Me.rb_rw.TabIndex = 12
        Me.rb_rw.TabStop = True
        Me.rb_rw.Text = "Wygeneruj jako RW (bez rozbicia na dostawy)"
        Me.rb_rw.UseVisualStyleBackColor = True
        Me.rb_pw.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rb_pw.AutoSize = True
        Me.rb_pw.Checked = True
        Me.rb_pw.Location = New System.Drawing.Point(49, 234)
        Me.rb_pw.Name = "rb_pw"
        Me.rb_pw.Size = New System.Drawing.Size(233, 17)
        Me.rb_pw.TabIndex = 11
        Me.rb_pw.TabStop = True
        Me.rb_pw.Text = "Wygeneruj jako PW (w rozbiciu na dostawy)"
        Me.rb_pw.UseVisualStyleBackColor = True
        Me.lb_eppOpis.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_eppOpis.AutoSize = True
        Me.lb_eppOpis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_eppOpis.Location = New System.Drawing.Point(291, 12)
        Me.lb_eppOpis.Name = "lb_eppOpis"
        Me.lb_eppOpis.Size = New System.Drawing.Size(257, 20)
        Me.lb_eppOpis.TabIndex = 0
        Me.lb_eppOpis.Text = "Dane do/z pliku EDI++ (*. EPP)"
        Me.epp_Label15.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.epp_Label15.AutoSize = True
        Me.epp_Label15.Location = New System.Drawing.Point(46, 170)
        Me.epp_Label15.Name = "epp_Label15"
        Me.epp_Label15.Size = New System.Drawing.Size(53, 13)
        Me.epp_Label15.TabIndex = 7
        Me.epp_Label15.Text = "Magazyn:"
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(46, 62)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(66, 13)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "Podmiot GT:"
        Me.cmb_pdm4_eppExport.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmb_pdm4_eppExport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm4_eppExport.FormattingEnabled = True
        Me.cmb_pdm4_eppExport.Location = New System.Drawing.Point(181, 59)
        Me.cmb_pdm4_eppExport.Name = "cmb_pdm4_eppExport"
        Me.cmb_pdm4_eppExport.Size = New System.Drawing.Size(306, 21)
        Me.cmb_pdm4_eppExport.TabIndex = 2
        Me.plus_pb_epp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.plus_pb_epp.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_epp.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_epp.Location = New System.Drawing.Point(27, 284)
        Me.plus_pb_epp.Name = "plus_pb_epp"
        Me.plus_pb_epp.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_epp.TabIndex = 31
        Me.plus_pb_epp.TabStop = False
        Me.TabSkrypty.BackColor = System.Drawing.Color.LightYellow
        Me.TabSkrypty.Controls.Add(Me.pic_skrypt_plus)
        Me.TabSkrypty.Controls.Add(Me.ch_skrypt_WszystkieBazy)
        Me.TabSkrypty.Controls.Add(Me.lb_pdm8)
        Me.TabSkrypty.Controls.Add(Me.cmb_pdm8_skrypty)
        Me.TabSkrypty.Controls.Add(Me.lk_skryp_zaznacz)
        Me.TabSkrypty.Controls.Add(Me.Label59)
        Me.TabSkrypty.Controls.Add(Me.Label57)
        Me.TabSkrypty.Controls.Add(Me.cmb_skrypt)
        Me.TabSkrypty.Controls.Add(Me.lb_DodawanieSkryptowOpis)
        Me.TabSkrypty.Controls.Add(Me.grid_sql_wlasne)
        Me.TabSkrypty.Controls.Add(Me.bt_wlasny_skrypt)
        Me.TabSkrypty.Controls.Add(Me.bt_przyworc_skrypt)
        Me.TabSkrypty.Controls.Add(Me.bt_dodaj_skrypt)
        Me.TabSkrypty.Location = New System.Drawing.Point(4, 22)
        Me.TabSkrypty.Name = "TabSkrypty"
        Me.TabSkrypty.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSkrypty.Size = New System.Drawing.Size(893, 442)
        Me.TabSkrypty.TabIndex = 2
        Me.TabSkrypty.Text = "Dodawanie skryptów"
        Me.pic_skrypt_plus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_skrypt_plus.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.pic_skrypt_plus.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.pic_skrypt_plus.Location = New System.Drawing.Point(641, 106)
        Me.pic_skrypt_plus.Name = "pic_skrypt_plus"
        Me.pic_skrypt_plus.Size = New System.Drawing.Size(16, 16)
        Me.pic_skrypt_plus.TabIndex = 31
        Me.pic_skrypt_plus.TabStop = False
        Me.ch_skrypt_WszystkieBazy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ch_skrypt_WszystkieBazy.AutoSize = True
        Me.ch_skrypt_WszystkieBazy.Location = New System.Drawing.Point(663, 106)
        Me.ch_skrypt_WszystkieBazy.Name = "ch_skrypt_WszystkieBazy"
        Me.ch_skrypt_WszystkieBazy.Size = New System.Drawing.Size(224, 17)
        Me.ch_skrypt_WszystkieBazy.TabIndex = 12
        Me.ch_skrypt_WszystkieBazy.Text = "Pokaż wszystkie bazy (nie tylko Insert GT)"
        Me.ch_skrypt_WszystkieBazy.UseVisualStyleBackColor = True
        Me.lb_pdm8.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_pdm8.AutoSize = True
        Me.lb_pdm8.Location = New System.Drawing.Point(57, 78)
        Me.lb_pdm8.Margin = New System.Windows.Forms.Padding(3, 88, 3, 0)
        Me.lb_pdm8.Name = "lb_pdm8"
        Me.lb_pdm8.Size = New System.Drawing.Size(94, 13)
        Me.lb_pdm8.TabIndex = 3
        Me.lb_pdm8.Text = "Podmiot źródłowy:"
        Me.lb_pdm8.Visible = False
        Me.cmb_pdm8_skrypty.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmb_pdm8_skrypty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm8_skrypty.FormattingEnabled = True
        Me.cmb_pdm8_skrypty.Location = New System.Drawing.Point(157, 75)
        Me.cmb_pdm8_skrypty.Margin = New System.Windows.Forms.Padding(3, 85, 3, 3)
        Me.cmb_pdm8_skrypty.Name = "cmb_pdm8_skrypty"
        Me.cmb_pdm8_skrypty.Size = New System.Drawing.Size(663, 21)
        Me.cmb_pdm8_skrypty.TabIndex = 4
        Me.cmb_pdm8_skrypty.Visible = False
        Me.lk_skryp_zaznacz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lk_skryp_zaznacz.AutoSize = True
        Me.lk_skryp_zaznacz.LinkColor = System.Drawing.Color.Black
        Me.lk_skryp_zaznacz.Location = New System.Drawing.Point(6, 409)
        Me.lk_skryp_zaznacz.Name = "lk_skryp_zaznacz"
        Me.lk_skryp_zaznacz.Size = New System.Drawing.Size(73, 13)
        Me.lk_skryp_zaznacz.TabIndex = 7
        Me.lk_skryp_zaznacz.TabStop = True
        Me.lk_skryp_zaznacz.Text = "Zaznacz bazy"
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(6, 110)
        Me.Label59.Margin = New System.Windows.Forms.Padding(6, 120, 3, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(96, 13)
        Me.Label59.TabIndex = 5
        Me.Label59.Text = "Zaznacz podmioty:"
        Me.Label57.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(71, 51)
        Me.Label57.Margin = New System.Windows.Forms.Padding(3, 61, 3, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(80, 13)
        Me.Label57.TabIndex = 1
        Me.Label57.Text = "Rodzaj skryptu:"
        Me.cmb_skrypt.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmb_skrypt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_skrypt.FormattingEnabled = True
        Me.cmb_skrypt.Location = New System.Drawing.Point(157, 48)
        Me.cmb_skrypt.Margin = New System.Windows.Forms.Padding(3, 58, 3, 3)
        Me.cmb_skrypt.Name = "cmb_skrypt"
        Me.cmb_skrypt.Size = New System.Drawing.Size(663, 21)
        Me.cmb_skrypt.TabIndex = 2
        Me.lb_DodawanieSkryptowOpis.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_DodawanieSkryptowOpis.AutoSize = True
        Me.lb_DodawanieSkryptowOpis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_DodawanieSkryptowOpis.Location = New System.Drawing.Point(268, 12)
        Me.lb_DodawanieSkryptowOpis.Margin = New System.Windows.Forms.Padding(3, 22, 3, 0)
        Me.lb_DodawanieSkryptowOpis.Name = "lb_DodawanieSkryptowOpis"
        Me.lb_DodawanieSkryptowOpis.Size = New System.Drawing.Size(357, 20)
        Me.lb_DodawanieSkryptowOpis.TabIndex = 0
        Me.lb_DodawanieSkryptowOpis.Text = "Dodawanie własnych skryptów do Insert GT"
        Me.grid_sql_wlasne.AllowUserToAddRows = False
        Me.grid_sql_wlasne.AllowUserToDeleteRows = False
        Me.grid_sql_wlasne.AllowUserToResizeColumns = False
        Me.grid_sql_wlasne.AllowUserToResizeRows = False
        Me.grid_sql_wlasne.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_sql_wlasne.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_sql_wlasne.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grid_sql_wlasne.ContextMenuStrip = Me.CMen_Skrypt_Zaznacz
        Me.grid_sql_wlasne.Location = New System.Drawing.Point(6, 126)
        Me.grid_sql_wlasne.Name = "grid_sql_wlasne"
        Me.grid_sql_wlasne.ReadOnly = True
        Me.grid_sql_wlasne.RowHeadersVisible = False
        Me.grid_sql_wlasne.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grid_sql_wlasne.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_sql_wlasne.ShowCellErrors = False
        Me.grid_sql_wlasne.ShowCellToolTips = False
        Me.grid_sql_wlasne.Size = New System.Drawing.Size(881, 267)
        Me.grid_sql_wlasne.TabIndex = 6
        Me.CMen_Skrypt_Zaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemSkrypt_Zaznacz, Me.MenuItemSkrypt_Odznacz})
        Me.CMen_Skrypt_Zaznacz.Name = "CMnu_Zaznacz"
        Me.CMen_Skrypt_Zaznacz.Size = New System.Drawing.Size(174, 48)
        Me.MenuItemSkrypt_Zaznacz.Name = "MenuItemSkrypt_Zaznacz"
        Me.MenuItemSkrypt_Zaznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemSkrypt_Zaznacz.Text = "&Zaznacz Wszystkie"
        Me.MenuItemSkrypt_Odznacz.Name = "MenuItemSkrypt_Odznacz"
        Me.MenuItemSkrypt_Odznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemSkrypt_Odznacz.Text = "&Odznacz Wszystkie"
        Me.bt_wlasny_skrypt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_wlasny_skrypt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_wlasny_skrypt.Image = My.Resources.Resources.sql_icon_16x16
        Me.bt_wlasny_skrypt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_wlasny_skrypt.Location = New System.Drawing.Point(365, 399)
        Me.bt_wlasny_skrypt.Name = "bt_wlasny_skrypt"
        Me.bt_wlasny_skrypt.Size = New System.Drawing.Size(170, 32)
        Me.bt_wlasny_skrypt.TabIndex = 9
        Me.bt_wlasny_skrypt.Text = "&Wprowadź własny skrypt"
        Me.bt_wlasny_skrypt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_wlasny_skrypt.UseVisualStyleBackColor = False
        Me.bt_wlasny_skrypt.Visible = False
        Me.bt_przyworc_skrypt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_przyworc_skrypt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_przyworc_skrypt.Image = My.Resources.Resources.Go_back_icon_16x16
        Me.bt_przyworc_skrypt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_przyworc_skrypt.Location = New System.Drawing.Point(717, 399)
        Me.bt_przyworc_skrypt.Name = "bt_przyworc_skrypt"
        Me.bt_przyworc_skrypt.Size = New System.Drawing.Size(170, 32)
        Me.bt_przyworc_skrypt.TabIndex = 11
        Me.bt_przyworc_skrypt.Text = "Przywróć or&yginalny skrypt"
        Me.bt_przyworc_skrypt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_przyworc_skrypt.UseVisualStyleBackColor = False
        Me.bt_dodaj_skrypt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_dodaj_skrypt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.bt_dodaj_skrypt.Image = My.Resources.Resources.Actions_system_run_icon_16x16
        Me.bt_dodaj_skrypt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_dodaj_skrypt.Location = New System.Drawing.Point(541, 399)
        Me.bt_dodaj_skrypt.Name = "bt_dodaj_skrypt"
        Me.bt_dodaj_skrypt.Size = New System.Drawing.Size(170, 32)
        Me.bt_dodaj_skrypt.TabIndex = 10
        Me.bt_dodaj_skrypt.Text = "&Uruchom skrypt modyfikujący"
        Me.bt_dodaj_skrypt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_dodaj_skrypt.UseVisualStyleBackColor = False
        Me.TabInsMail.BackColor = System.Drawing.Color.LightYellow
        Me.TabInsMail.Controls.Add(Me.ch_ins_telemetria)
        Me.TabInsMail.Controls.Add(Me.cmb_AB_Podatkowe)
        Me.TabInsMail.Controls.Add(Me.cmb_AB_Kursy)
        Me.TabInsMail.Controls.Add(Me.Label79)
        Me.TabInsMail.Controls.Add(Me.Label75)
        Me.TabInsMail.Controls.Add(Me.Label28)
        Me.TabInsMail.Controls.Add(Me.ch_eabon_wylacz)
        Me.TabInsMail.Controls.Add(Me.ch_ins_ukryj)
        Me.TabInsMail.Controls.Add(Me.Label72)
        Me.TabInsMail.Controls.Add(Me.Label71)
        Me.TabInsMail.Controls.Add(Me.ch_ins_dni)
        Me.TabInsMail.Controls.Add(Me.ch_ins_inf_marketingowe)
        Me.TabInsMail.Controls.Add(Me.ch_ins_inf_merytoryczne)
        Me.TabInsMail.Controls.Add(Me.ch_ins_inf_techn)
        Me.TabInsMail.Controls.Add(Me.ch_ins_lic_rozbieznosci)
        Me.TabInsMail.Controls.Add(Me.ch_ins_lic_wygasajace)
        Me.TabInsMail.Controls.Add(Me.ch_ins_nowewaluty)
        Me.TabInsMail.Controls.Add(Me.ch_ins_noweparam)
        Me.TabInsMail.Controls.Add(Me.Label70)
        Me.TabInsMail.Controls.Add(Me.ch_ins_noweprg)
        Me.TabInsMail.Controls.Add(Me.lb_ins_mail_opis)
        Me.TabInsMail.Controls.Add(Me.lk_insmail_zaznacz)
        Me.TabInsMail.Controls.Add(Me.Label68)
        Me.TabInsMail.Controls.Add(Me.grid_insmail)
        Me.TabInsMail.Controls.Add(Me.bt_insmail_off)
        Me.TabInsMail.Controls.Add(Me.bt_insmail_on)
        Me.TabInsMail.Location = New System.Drawing.Point(4, 22)
        Me.TabInsMail.Name = "TabInsMail"
        Me.TabInsMail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TabInsMail.Size = New System.Drawing.Size(893, 442)
        Me.TabInsMail.TabIndex = 5
        Me.TabInsMail.Text = "InsMail"
        Me.ch_ins_telemetria.AutoSize = True
        Me.ch_ins_telemetria.Location = New System.Drawing.Point(675, 98)
        Me.ch_ins_telemetria.Name = "ch_ins_telemetria"
        Me.ch_ins_telemetria.Size = New System.Drawing.Size(120, 17)
        Me.ch_ins_telemetria.TabIndex = 14
        Me.ch_ins_telemetria.Text = "Zgoda na telemetrię"
        Me.ch_ins_telemetria.UseVisualStyleBackColor = True
        Me.cmb_AB_Podatkowe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_AB_Podatkowe.FormattingEnabled = True
        Me.cmb_AB_Podatkowe.Items.AddRange(New Object() {"Nie zmieniaj ustawień", "Wyłączone", "Po zalogowaniu", "Gdy dostępne na serwerze"})
        Me.cmb_AB_Podatkowe.Location = New System.Drawing.Point(357, 134)
        Me.cmb_AB_Podatkowe.Name = "cmb_AB_Podatkowe"
        Me.cmb_AB_Podatkowe.Size = New System.Drawing.Size(150, 21)
        Me.cmb_AB_Podatkowe.TabIndex = 19
        Me.cmb_AB_Kursy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_AB_Kursy.FormattingEnabled = True
        Me.cmb_AB_Kursy.Items.AddRange(New Object() {"Nie zmieniaj ustawień", "Wyłączone", "Po zalogowaniu", "Gdy dostępne na serwerze"})
        Me.cmb_AB_Kursy.Location = New System.Drawing.Point(73, 134)
        Me.cmb_AB_Kursy.Name = "cmb_AB_Kursy"
        Me.cmb_AB_Kursy.Size = New System.Drawing.Size(150, 21)
        Me.cmb_AB_Kursy.TabIndex = 17
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(245, 137)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(116, 13)
        Me.Label79.TabIndex = 18
        Me.Label79.Text = "Parametry podatkowe: "
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(3, 137)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(67, 13)
        Me.Label75.TabIndex = 15
        Me.Label75.Text = "Kursy walut: "
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label28.Location = New System.Drawing.Point(3, 118)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(147, 13)
        Me.Label28.TabIndex = 16
        Me.Label28.Text = "Aktualizacje biznesowe: "
        Me.ch_eabon_wylacz.AutoSize = True
        Me.ch_eabon_wylacz.Checked = True
        Me.ch_eabon_wylacz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_eabon_wylacz.Location = New System.Drawing.Point(248, 98)
        Me.ch_eabon_wylacz.Name = "ch_eabon_wylacz"
        Me.ch_eabon_wylacz.Size = New System.Drawing.Size(204, 17)
        Me.ch_eabon_wylacz.TabIndex = 6
        Me.ch_eabon_wylacz.Text = "Wyłącz proponowanie e-abonamentu"
        Me.ch_eabon_wylacz.UseVisualStyleBackColor = True
        Me.ch_ins_ukryj.AutoSize = True
        Me.ch_ins_ukryj.Checked = True
        Me.ch_ins_ukryj.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_ins_ukryj.Location = New System.Drawing.Point(675, 52)
        Me.ch_ins_ukryj.Name = "ch_ins_ukryj"
        Me.ch_ins_ukryj.Size = New System.Drawing.Size(144, 17)
        Me.ch_ins_ukryj.TabIndex = 10
        Me.ch_ins_ukryj.Text = "Ukryj wiadomości starsze"
        Me.ch_ins_ukryj.UseVisualStyleBackColor = True
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(700, 77)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(23, 13)
        Me.Label72.TabIndex = 11
        Me.Label72.Text = "niż:"
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(783, 77)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(21, 13)
        Me.Label71.TabIndex = 13
        Me.Label71.Text = "dni"
        Me.ch_ins_dni.Location = New System.Drawing.Point(729, 74)
        Me.ch_ins_dni.Name = "ch_ins_dni"
        Me.ch_ins_dni.Size = New System.Drawing.Size(48, 20)
        Me.ch_ins_dni.TabIndex = 12
        Me.ch_ins_dni.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ch_ins_dni.Value = New Decimal(New Integer() {30, 0, 0, 0})
        Me.ch_ins_inf_marketingowe.AutoSize = True
        Me.ch_ins_inf_marketingowe.Location = New System.Drawing.Point(507, 98)
        Me.ch_ins_inf_marketingowe.Name = "ch_ins_inf_marketingowe"
        Me.ch_ins_inf_marketingowe.Size = New System.Drawing.Size(144, 17)
        Me.ch_ins_inf_marketingowe.TabIndex = 9
        Me.ch_ins_inf_marketingowe.Text = "Informacje marketingowe"
        Me.ch_ins_inf_marketingowe.UseVisualStyleBackColor = True
        Me.ch_ins_inf_merytoryczne.AutoSize = True
        Me.ch_ins_inf_merytoryczne.Checked = True
        Me.ch_ins_inf_merytoryczne.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_ins_inf_merytoryczne.Location = New System.Drawing.Point(507, 75)
        Me.ch_ins_inf_merytoryczne.Name = "ch_ins_inf_merytoryczne"
        Me.ch_ins_inf_merytoryczne.Size = New System.Drawing.Size(140, 17)
        Me.ch_ins_inf_merytoryczne.TabIndex = 8
        Me.ch_ins_inf_merytoryczne.Text = "Informacje merytoryczne"
        Me.ch_ins_inf_merytoryczne.UseVisualStyleBackColor = True
        Me.ch_ins_inf_techn.AutoSize = True
        Me.ch_ins_inf_techn.Checked = True
        Me.ch_ins_inf_techn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_ins_inf_techn.Location = New System.Drawing.Point(507, 52)
        Me.ch_ins_inf_techn.Name = "ch_ins_inf_techn"
        Me.ch_ins_inf_techn.Size = New System.Drawing.Size(130, 17)
        Me.ch_ins_inf_techn.TabIndex = 7
        Me.ch_ins_inf_techn.Text = "Informacje techniczne"
        Me.ch_ins_inf_techn.UseVisualStyleBackColor = True
        Me.ch_ins_lic_rozbieznosci.AutoSize = True
        Me.ch_ins_lic_rozbieznosci.Location = New System.Drawing.Point(248, 75)
        Me.ch_ins_lic_rozbieznosci.Name = "ch_ins_lic_rozbieznosci"
        Me.ch_ins_lic_rozbieznosci.Size = New System.Drawing.Size(247, 17)
        Me.ch_ins_lic_rozbieznosci.TabIndex = 5
        Me.ch_ins_lic_rozbieznosci.Text = "Powiadomienie o rozbieżnościach w licencjach"
        Me.ch_ins_lic_rozbieznosci.UseVisualStyleBackColor = True
        Me.ch_ins_lic_wygasajace.AutoSize = True
        Me.ch_ins_lic_wygasajace.Location = New System.Drawing.Point(248, 52)
        Me.ch_ins_lic_wygasajace.Name = "ch_ins_lic_wygasajace"
        Me.ch_ins_lic_wygasajace.Size = New System.Drawing.Size(227, 17)
        Me.ch_ins_lic_wygasajace.TabIndex = 4
        Me.ch_ins_lic_wygasajace.Text = "Powiadomienie o wygasających licencjach"
        Me.ch_ins_lic_wygasajace.UseVisualStyleBackColor = True
        Me.ch_ins_nowewaluty.AutoSize = True
        Me.ch_ins_nowewaluty.Location = New System.Drawing.Point(6, 98)
        Me.ch_ins_nowewaluty.Name = "ch_ins_nowewaluty"
        Me.ch_ins_nowewaluty.Size = New System.Drawing.Size(215, 17)
        Me.ch_ins_nowewaluty.TabIndex = 3
        Me.ch_ins_nowewaluty.Text = "Powiadomienie o nowych kursach walut"
        Me.ch_ins_nowewaluty.UseVisualStyleBackColor = True
        Me.ch_ins_noweparam.AutoSize = True
        Me.ch_ins_noweparam.Checked = True
        Me.ch_ins_noweparam.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_ins_noweparam.Location = New System.Drawing.Point(6, 75)
        Me.ch_ins_noweparam.Name = "ch_ins_noweparam"
        Me.ch_ins_noweparam.Size = New System.Drawing.Size(208, 17)
        Me.ch_ins_noweparam.TabIndex = 2
        Me.ch_ins_noweparam.Text = "Powiadomienie o nowych parametrach"
        Me.ch_ins_noweparam.UseVisualStyleBackColor = True
        Me.Label70.AutoSize = True
        Me.Label70.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label70.Location = New System.Drawing.Point(3, 36)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(194, 13)
        Me.Label70.TabIndex = 0
        Me.Label70.Text = "Ustaw następujące opcje InsMail"
        Me.ch_ins_noweprg.AutoSize = True
        Me.ch_ins_noweprg.Location = New System.Drawing.Point(6, 52)
        Me.ch_ins_noweprg.Name = "ch_ins_noweprg"
        Me.ch_ins_noweprg.Size = New System.Drawing.Size(205, 17)
        Me.ch_ins_noweprg.TabIndex = 1
        Me.ch_ins_noweprg.Text = "Powiadomienie o nowych programach"
        Me.ch_ins_noweprg.UseVisualStyleBackColor = True
        Me.lb_ins_mail_opis.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_ins_mail_opis.AutoSize = True
        Me.lb_ins_mail_opis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_ins_mail_opis.Location = New System.Drawing.Point(254, 13)
        Me.lb_ins_mail_opis.Name = "lb_ins_mail_opis"
        Me.lb_ins_mail_opis.Size = New System.Drawing.Size(379, 20)
        Me.lb_ins_mail_opis.TabIndex = 0
        Me.lb_ins_mail_opis.Text = "Zbiorcze włączanie/wyłączanie obsługi InsMail"
        Me.lk_insmail_zaznacz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lk_insmail_zaznacz.AutoSize = True
        Me.lk_insmail_zaznacz.LinkColor = System.Drawing.Color.Black
        Me.lk_insmail_zaznacz.Location = New System.Drawing.Point(3, 412)
        Me.lk_insmail_zaznacz.Name = "lk_insmail_zaznacz"
        Me.lk_insmail_zaznacz.Size = New System.Drawing.Size(73, 13)
        Me.lk_insmail_zaznacz.TabIndex = 22
        Me.lk_insmail_zaznacz.TabStop = True
        Me.lk_insmail_zaznacz.Text = "Zaznacz bazy"
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(3, 164)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(96, 13)
        Me.Label68.TabIndex = 20
        Me.Label68.Text = "Zaznacz podmioty:"
        Me.grid_insmail.AllowUserToAddRows = False
    End Sub

End Class
