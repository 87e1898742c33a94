Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        '
        'tx_ikt_pass
        '
        Me.tx_ikt_pass.Name = "tx_ikt_pass"
        Me.tx_ikt_pass.Size = New System.Drawing.Size(137, 20)
        Me.tx_ikt_pass.TabIndex = 10
        Me.tx_ikt_pass.Visible = False
        '
        'lk_ikt_WybierzRekordy
        '
        Me.lk_ikt_WybierzRekordy.AutoSize = True
        Me.lk_ikt_WybierzRekordy.Enabled = False
        Me.lk_ikt_WybierzRekordy.LinkColor = System.Drawing.Color.Black
        Me.lk_ikt_WybierzRekordy.Location = New System.Drawing.Point(672, 188)
        Me.lk_ikt_WybierzRekordy.Name = "lk_ikt_WybierzRekordy"
        Me.lk_ikt_WybierzRekordy.Size = New System.Drawing.Size(136, 13)
        Me.lk_ikt_WybierzRekordy.TabIndex = 30
        Me.lk_ikt_WybierzRekordy.TabStop = True
        Me.lk_ikt_WybierzRekordy.Text = "Wybrano wszystkie rekordy"
        Me.lk_ikt_WybierzRekordy.VisitedLinkColor = System.Drawing.Color.Black
        '
        'lb_ikt_baza
        '
        Me.lb_ikt_baza.AutoSize = True
        Me.lb_ikt_baza.Location = New System.Drawing.Point(425, 6)
        Me.lb_ikt_baza.Name = "lb_ikt_baza"
        Me.lb_ikt_baza.Size = New System.Drawing.Size(58, 13)
        Me.lb_ikt_baza.TabIndex = 2
        Me.lb_ikt_baza.Text = "Baza SQL:"
        Me.lb_ikt_baza.Visible = False
        '
        'ch_ikt_WybierzRekordy
        '
        Me.ch_ikt_WybierzRekordy.AutoSize = True
        Me.ch_ikt_WybierzRekordy.Enabled = False
        Me.ch_ikt_WybierzRekordy.Location = New System.Drawing.Point(417, 187)
        Me.ch_ikt_WybierzRekordy.Name = "ch_ikt_WybierzRekordy"
        Me.ch_ikt_WybierzRekordy.Size = New System.Drawing.Size(249, 17)
        Me.ch_ikt_WybierzRekordy.TabIndex = 29
        Me.ch_ikt_WybierzRekordy.Text = "Ogranicz/Wybierz Rekody (zamiast wszystkich)"
        Me.ch_ikt_WybierzRekordy.UseVisualStyleBackColor = True
        '
        'ch_ikt_winauth
        '
        Me.ch_ikt_winauth.AutoSize = True
        Me.ch_ikt_winauth.Location = New System.Drawing.Point(398, 57)
        Me.ch_ikt_winauth.Name = "ch_ikt_winauth"
        Me.ch_ikt_winauth.Size = New System.Drawing.Size(150, 17)
        Me.ch_ikt_winauth.TabIndex = 11
        Me.ch_ikt_winauth.Text = "&Autententykacja Windows"
        Me.ch_ikt_winauth.UseVisualStyleBackColor = True
        Me.ch_ikt_winauth.Visible = False
        '
        'lb_ikt_zrodlo
        '
        Me.lb_ikt_zrodlo.AutoSize = True
        Me.lb_ikt_zrodlo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_ikt_zrodlo.Location = New System.Drawing.Point(11, 6)
        Me.lb_ikt_zrodlo.Name = "lb_ikt_zrodlo"
        Me.lb_ikt_zrodlo.Size = New System.Drawing.Size(94, 13)
        Me.lb_ikt_zrodlo.TabIndex = 0
        Me.lb_ikt_zrodlo.Text = "Źródło danych:"
        '
        'lb_ikt_nazwa
        '
        Me.lb_ikt_nazwa.AutoSize = True
        Me.lb_ikt_nazwa.Location = New System.Drawing.Point(14, 33)
        Me.lb_ikt_nazwa.Name = "lb_ikt_nazwa"
        Me.lb_ikt_nazwa.Size = New System.Drawing.Size(27, 13)
        Me.lb_ikt_nazwa.TabIndex = 4
        Me.lb_ikt_nazwa.Text = "&Plik:"
        '
        'lb_ikt_login
        '
        Me.lb_ikt_login.AutoSize = True
        Me.lb_ikt_login.Location = New System.Drawing.Point(14, 58)
        Me.lb_ikt_login.Name = "lb_ikt_login"
        Me.lb_ikt_login.Size = New System.Drawing.Size(36, 13)
        Me.lb_ikt_login.TabIndex = 7
        Me.lb_ikt_login.Text = "&Login:"
        Me.lb_ikt_login.Visible = False
        '
        'lb_ikt_pass
        '
        Me.lb_ikt_pass.AutoSize = True
        Me.lb_ikt_pass.Location = New System.Drawing.Point(205, 58)
        Me.lb_ikt_pass.Name = "lb_ikt_pass"
        Me.lb_ikt_pass.Size = New System.Drawing.Size(39, 13)
        Me.lb_ikt_pass.TabIndex = 9
        Me.lb_ikt_pass.Text = "&Hasło:"
        Me.lb_ikt_pass.Visible = False
        '
        'cmb_ikt_ZrodloDanych
        '
        Me.cmb_ikt_ZrodloDanych.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_ZrodloDanych.FormattingEnabled = True
        Me.cmb_ikt_ZrodloDanych.Items.AddRange(New Object() {"Plik Excel/DBF/CSV/MDB", "Serwer SQL", "Połączenie OleDB / ADO", "Połączenie ODBC"})
        Me.cmb_ikt_ZrodloDanych.Location = New System.Drawing.Point(111, 3)
        Me.cmb_ikt_ZrodloDanych.Name = "cmb_ikt_ZrodloDanych"
        Me.cmb_ikt_ZrodloDanych.Size = New System.Drawing.Size(281, 21)
        Me.cmb_ikt_ZrodloDanych.TabIndex = 1
        '
        'tx_ikt_sqlSel
        '
        Me.tx_ikt_sqlSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_ikt_sqlSel.Location = New System.Drawing.Point(104, 108)
        Me.tx_ikt_sqlSel.Name = "tx_ikt_sqlSel"
        Me.tx_ikt_sqlSel.Size = New System.Drawing.Size(784, 20)
        Me.tx_ikt_sqlSel.TabIndex = 17
        Me.tx_ikt_sqlSel.Visible = False
        '
        'lb_ikt_sqlSel
        '
        Me.lb_ikt_sqlSel.AutoSize = True
        Me.lb_ikt_sqlSel.Location = New System.Drawing.Point(14, 111)
        Me.lb_ikt_sqlSel.Name = "lb_ikt_sqlSel"
        Me.lb_ikt_sqlSel.Size = New System.Drawing.Size(84, 13)
        Me.lb_ikt_sqlSel.TabIndex = 16
        Me.lb_ikt_sqlSel.Text = "Zapytanie SQL: "
        '
        'lb_ikt_Magazyn
        '
        Me.lb_ikt_Magazyn.AutoSize = True
        Me.lb_ikt_Magazyn.Enabled = False
        Me.lb_ikt_Magazyn.Location = New System.Drawing.Point(616, 144)
        Me.lb_ikt_Magazyn.Name = "lb_ikt_Magazyn"
        Me.lb_ikt_Magazyn.Size = New System.Drawing.Size(53, 13)
        Me.lb_ikt_Magazyn.TabIndex = 24
        Me.lb_ikt_Magazyn.Text = "Magazyn:"
        Me.lb_ikt_Magazyn.Visible = False
        '
        'cmb_ikt_tabela
        '
        Me.cmb_ikt_tabela.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_ikt_tabela.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_tabela.FormattingEnabled = True
        Me.cmb_ikt_tabela.Location = New System.Drawing.Point(801, 30)
        Me.cmb_ikt_tabela.Name = "cmb_ikt_tabela"
        Me.cmb_ikt_tabela.Size = New System.Drawing.Size(87, 21)
        Me.cmb_ikt_tabela.TabIndex = 18
        Me.cmb_ikt_tabela.Visible = False
        '
        'bt_ikt_WyslijSfera
        '
        Me.bt_ikt_WyslijSfera.Enabled = False
        Me.bt_ikt_WyslijSfera.Image = My.Resources.Resources.Sfera_16x16
        Me.bt_ikt_WyslijSfera.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ikt_WyslijSfera.Location = New System.Drawing.Point(196, 172)
        Me.bt_ikt_WyslijSfera.Name = "bt_ikt_WyslijSfera"
        Me.bt_ikt_WyslijSfera.Size = New System.Drawing.Size(183, 32)
        Me.bt_ikt_WyslijSfera.TabIndex = 32
        Me.bt_ikt_WyslijSfera.Text = "Wyślij do Subiekta przez &Sferę"
        Me.bt_ikt_WyslijSfera.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_ikt_WyslijSfera.UseVisualStyleBackColor = True
        '
        'cmb_ikt_tabelaSQLWybor
        '
        Me.cmb_ikt_tabelaSQLWybor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_tabelaSQLWybor.FormattingEnabled = True
        Me.cmb_ikt_tabelaSQLWybor.Items.AddRange(New Object() {"Żródłem tabela bazy danych", "Żródłem Zapytanie SQL"})
        Me.cmb_ikt_tabelaSQLWybor.Location = New System.Drawing.Point(104, 81)
        Me.cmb_ikt_tabelaSQLWybor.Name = "cmb_ikt_tabelaSQLWybor"
        Me.cmb_ikt_tabelaSQLWybor.Size = New System.Drawing.Size(199, 21)
        Me.cmb_ikt_tabelaSQLWybor.TabIndex = 15
        '
        'SendEppButton
        '
        Me.SendEppButton.Enabled = False
        Me.SendEppButton.Image = CType(resources.GetObject("bt_ikt_WyslijEPP.Image"), System.Drawing.Image)
        Me.SendEppButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SendEppButton.Location = New System.Drawing.Point(17, 172)
        Me.SendEppButton.Name = "bt_ikt_WyslijEPP"
        Me.SendEppButton.Size = New System.Drawing.Size(164, 32)
        Me.SendEppButton.TabIndex = 31
        Me.SendEppButton.Text = "Stwórz plik &EPP"
        Me.SendEppButton.UseVisualStyleBackColor = True
        '
        'lb_ikt_tabelaSQL
        '
        Me.lb_ikt_tabelaSQL.AutoSize = True
        Me.lb_ikt_tabelaSQL.Location = New System.Drawing.Point(14, 84)
        Me.lb_ikt_tabelaSQL.Name = "lb_ikt_tabelaSQL"
        Me.lb_ikt_tabelaSQL.Size = New System.Drawing.Size(80, 13)
        Me.lb_ikt_tabelaSQL.TabIndex = 14
        Me.lb_ikt_tabelaSQL.Text = "Dane pobrać z:"
        '
        'cmb_ikt_pdm
        '
        Me.cmb_ikt_pdm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_ikt_pdm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_pdm.FormattingEnabled = True
        Me.cmb_ikt_pdm.Location = New System.Drawing.Point(483, 81)
        Me.cmb_ikt_pdm.Name = "cmb_ikt_pdm"
        Me.cmb_ikt_pdm.Size = New System.Drawing.Size(405, 21)
        Me.cmb_ikt_pdm.TabIndex = 23
        '
        'lb_ikt_co
        '
        Me.lb_ikt_co.AutoSize = True
        Me.lb_ikt_co.Enabled = False
        Me.lb_ikt_co.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_ikt_co.Location = New System.Drawing.Point(193, 144)
        Me.lb_ikt_co.Name = "lb_ikt_co"
        Me.lb_ikt_co.Size = New System.Drawing.Size(96, 13)
        Me.lb_ikt_co.TabIndex = 20
        Me.lb_ikt_co.Text = "Rodzaj Importu:"
        '
        'lb_ikt_pdm
        '
        Me.lb_ikt_pdm.AutoSize = True
        Me.lb_ikt_pdm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_ikt_pdm.Location = New System.Drawing.Point(321, 84)
        Me.lb_ikt_pdm.Name = "lb_ikt_pdm"
        Me.lb_ikt_pdm.Size = New System.Drawing.Size(156, 13)
        Me.lb_ikt_pdm.TabIndex = 22
        Me.lb_ikt_pdm.Text = "Baza Docelowa Insert GT:"
        '
        'bt_ikt_polacz
        '
        Me.bt_ikt_polacz.Image = CType(resources.GetObject("bt_ikt_polacz.Image"), System.Drawing.Image)
        Me.bt_ikt_polacz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ikt_polacz.Location = New System.Drawing.Point(17, 134)
        Me.bt_ikt_polacz.Name = "bt_ikt_polacz"
        Me.bt_ikt_polacz.Size = New System.Drawing.Size(164, 32)
        Me.bt_ikt_polacz.TabIndex = 19
        Me.bt_ikt_polacz.Text = "P&ołącz ze źródłem danych"
        Me.bt_ikt_polacz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_ikt_polacz.UseVisualStyleBackColor = True
        '
        'TabSQLBazy
        '
        Me.TabSQLBazy.BackColor = System.Drawing.Color.LightCoral
        Me.TabSQLBazy.Controls.Add(Me.bt_db_sqlsrv)
        Me.TabSQLBazy.Controls.Add(Me.lk_sql_sposobBackup)
        Me.TabSQLBazy.Controls.Add(Me.lk_sql_overwrite)
        Me.TabSQLBazy.Controls.Add(Me.lk_db_backup_DIR)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_backup_SQLUsers)
        Me.TabSQLBazy.Controls.Add(Me.db_panel_db_info)
        Me.TabSQLBazy.Controls.Add(Me.db_panel_top)
        Me.TabSQLBazy.Controls.Add(Me.lk_db_CompatLevel)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_CompatLevel)
        Me.TabSQLBazy.Controls.Add(Me.lk_db_AutoClose)
        Me.TabSQLBazy.Controls.Add(Me.lk_db_RecoveyModel)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_RecoveyModel)
        Me.TabSQLBazy.Controls.Add(Me.ch_db_7zip)
        Me.TabSQLBazy.Controls.Add(Me.ch_db_compress)
        Me.TabSQLBazy.Controls.Add(Me.lb_db_bak_info)
        Me.TabSQLBazy.Controls.Add(Me.BatchModeCheckBox)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_trigger)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_zajetosc)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_suspect)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_AutoClose)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_backup)
        Me.TabSQLBazy.Controls.Add(Me.lb_db_backup)
        Me.TabSQLBazy.Controls.Add(Me.Label30)
        Me.TabSQLBazy.Controls.Add(Me.tx_db_backup)
        Me.TabSQLBazy.Controls.Add(Me.db_usage)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_attach)
        Me.TabSQLBazy.Controls.Add(Me.DVgrid_log)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_backup_przelg)
        Me.TabSQLBazy.Controls.Add(Me.db_reindex)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_ldf)
        Me.TabSQLBazy.Controls.Add(Me.bt_dbcc_data_loss)
        Me.TabSQLBazy.Controls.Add(Me.bt_dbcc_rebuild)
        Me.TabSQLBazy.Controls.Add(Me.lb_db_ldf)
        Me.TabSQLBazy.Controls.Add(Me.bt_dbcc)
        Me.TabSQLBazy.Controls.Add(Me.tx_db_nazwa_bazy)
        Me.TabSQLBazy.Controls.Add(Me.bt_usun)
        Me.TabSQLBazy.Controls.Add(Me.LogFilePathBox)
        Me.TabSQLBazy.Controls.Add(Me.bt_shrink)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_restore)
        Me.TabSQLBazy.Controls.Add(Me.bt_odlacz)
        Me.TabSQLBazy.Controls.Add(Me.bt_db_mdf)
        Me.TabSQLBazy.Controls.Add(Me.lb_db_restore)
        Me.TabSQLBazy.Controls.Add(Me.DataFilePathBox)
        Me.TabSQLBazy.Controls.Add(Me.lb_db_mdf)
        Me.TabSQLBazy.Controls.Add(Me.AbortButton)
        Me.TabSQLBazy.Controls.Add(Me.plus_pb_sql_attach)
        Me.TabSQLBazy.Controls.Add(Me.plus_pb_sql_restore)
        Me.TabSQLBazy.Controls.Add(Me.plus_pb_sql_Backup)
        Me.TabSQLBazy.Controls.Add(Me.grid_zoom)
        Me.TabSQLBazy.Location = New System.Drawing.Point(4, 22)
        Me.TabSQLBazy.Name = "TabSQLBazy"
        Me.TabSQLBazy.Size = New System.Drawing.Size(910, 511)
        Me.TabSQLBazy.TabIndex = 5
        Me.TabSQLBazy.Text = "SQL Bazy"
        '
        'bt_db_sqlsrv
        '
        Me.bt_db_sqlsrv.Cursor = System.Windows.Forms.Cursors.Default
        Me.bt_db_sqlsrv.Location = New System.Drawing.Point(12, 148)
        Me.bt_db_sqlsrv.Name = "bt_db_sqlsrv"
        Me.bt_db_sqlsrv.Size = New System.Drawing.Size(84, 37)
        Me.bt_db_sqlsrv.TabIndex = 19
        Me.bt_db_sqlsrv.Text = "Parametry Serwera SQL"
        Me.bt_db_sqlsrv.UseVisualStyleBackColor = True
        '
        'lk_sql_sposobBackup
        '
        Me.lk_sql_sposobBackup.AutoSize = True
        Me.lk_sql_sposobBackup.LinkColor = System.Drawing.Color.Black
        Me.lk_sql_sposobBackup.Location = New System.Drawing.Point(454, 321)
        Me.lk_sql_sposobBackup.Name = "lk_sql_sposobBackup"
        Me.lk_sql_sposobBackup.Size = New System.Drawing.Size(127, 13)
        Me.lk_sql_sposobBackup.TabIndex = 44
        Me.lk_sql_sposobBackup.TabStop = True
        Me.lk_sql_sposobBackup.Text = "Wybierz Rodzaj Backupu"
        Me.lk_sql_sposobBackup.Visible = False
        '
        'lk_sql_overwrite
        '
        Me.lk_sql_overwrite.AutoSize = True
        Me.lk_sql_overwrite.LinkColor = System.Drawing.Color.Black
        Me.lk_sql_overwrite.Location = New System.Drawing.Point(598, 321)
        Me.lk_sql_overwrite.Name = "lk_sql_overwrite"
        Me.lk_sql_overwrite.Size = New System.Drawing.Size(150, 13)
        Me.lk_sql_overwrite.TabIndex = 45
        Me.lk_sql_overwrite.TabStop = True
        Me.lk_sql_overwrite.Text = "Wybierz Rodzaj Nadpisywania"
        Me.lk_sql_overwrite.Visible = False
        '
        'lk_db_backup_DIR
        '
        Me.lk_db_backup_DIR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lk_db_backup_DIR.AutoSize = True
        Me.lk_db_backup_DIR.LinkColor = System.Drawing.Color.Black
        Me.lk_db_backup_DIR.Location = New System.Drawing.Point(758, 223)
        Me.lk_db_backup_DIR.MaximumSize = New System.Drawing.Size(520, 0)
        Me.lk_db_backup_DIR.Name = "lk_db_backup_DIR"
        Me.lk_db_backup_DIR.Size = New System.Drawing.Size(140, 13)
        Me.lk_db_backup_DIR.TabIndex = 27
        Me.lk_db_backup_DIR.TabStop = True
        Me.lk_db_backup_DIR.Text = "Katalog backup SQL Server"
        '
        'bt_db_backup_SQLUsers
        '
        Me.bt_db_backup_SQLUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_db_backup_SQLUsers.Location = New System.Drawing.Point(773, 182)
        Me.bt_db_backup_SQLUsers.Name = "bt_db_backup_SQLUsers"
        Me.bt_db_backup_SQLUsers.Size = New System.Drawing.Size(111, 30)
        Me.bt_db_backup_SQLUsers.TabIndex = 26
        Me.bt_db_backup_SQLUsers.Text = "Backup SQL Użytk."
        Me.bt_db_backup_SQLUsers.UseVisualStyleBackColor = True
        '
        'db_panel_db_info
        '
        Me.db_panel_db_info.Controls.Add(Me.lb_db_RozmiarBazy)
        Me.db_panel_db_info.Controls.Add(Me.lb_db_Status)
        Me.db_panel_db_info.Controls.Add(Me.lb_db_AutoClose)
        Me.db_panel_db_info.Controls.Add(Me.lb_db_RecoveryModel)
        Me.db_panel_db_info.Controls.Add(Me.lb_db_CompLevel)
        Me.db_panel_db_info.Dock = System.Windows.Forms.DockStyle.Top
        Me.db_panel_db_info.Location = New System.Drawing.Point(0, 37)
        Me.db_panel_db_info.Name = "db_panel_db_info"
        Me.db_panel_db_info.Size = New System.Drawing.Size(910, 19)
        Me.db_panel_db_info.TabIndex = 1
        '
        'lb_db_RozmiarBazy
        '
        Me.lb_db_RozmiarBazy.AutoSize = True
        Me.lb_db_RozmiarBazy.Location = New System.Drawing.Point(3, 0)
        Me.lb_db_RozmiarBazy.Name = "lb_db_RozmiarBazy"
        Me.lb_db_RozmiarBazy.Size = New System.Drawing.Size(73, 13)
        Me.lb_db_RozmiarBazy.TabIndex = 0
        Me.lb_db_RozmiarBazy.Text = "Rozmiar bazy:"
        '
        'lb_db_Status
        '
        Me.lb_db_Status.AutoSize = True
        Me.lb_db_Status.Location = New System.Drawing.Point(82, 0)
        Me.lb_db_Status.Name = "lb_db_Status"
        Me.lb_db_Status.Size = New System.Drawing.Size(68, 13)
        Me.lb_db_Status.TabIndex = 1
        Me.lb_db_Status.Text = "Status bazy: "
        '
        'lb_db_AutoClose
        '
        Me.lb_db_AutoClose.AutoSize = True
        Me.lb_db_AutoClose.Location = New System.Drawing.Point(156, 0)
        Me.lb_db_AutoClose.Name = "lb_db_AutoClose"
        Me.lb_db_AutoClose.Size = New System.Drawing.Size(57, 13)
        Me.lb_db_AutoClose.TabIndex = 2
        Me.lb_db_AutoClose.Text = "Autoclose:"
        '
        'lb_db_RecoveryModel
        '
        Me.lb_db_RecoveryModel.AutoSize = True
        Me.lb_db_RecoveryModel.Location = New System.Drawing.Point(219, 0)
        Me.lb_db_RecoveryModel.Name = "lb_db_RecoveryModel"
        Me.lb_db_RecoveryModel.Size = New System.Drawing.Size(87, 13)
        Me.lb_db_RecoveryModel.TabIndex = 3
        Me.lb_db_RecoveryModel.Text = "Recovery model:"
        '
        'lb_db_CompLevel
        '
        Me.lb_db_CompLevel.AutoSize = True
        Me.lb_db_CompLevel.Location = New System.Drawing.Point(312, 0)
        Me.lb_db_CompLevel.Name = "lb_db_CompLevel"
        Me.lb_db_CompLevel.Size = New System.Drawing.Size(66, 13)
        Me.lb_db_CompLevel.TabIndex = 4
        Me.lb_db_CompLevel.Text = "Comp.Level:"
        '
        'db_panel_top
        '
        Me.db_panel_top.Controls.Add(Me.cmb_db_SqlBaza)
        Me.db_panel_top.Controls.Add(Me.lb_napis_BazaSQL)
        Me.db_panel_top.Controls.Add(Me.Label31)
        Me.db_panel_top.Controls.Add(Me.BatchModeLink)
        Me.db_panel_top.Dock = System.Windows.Forms.DockStyle.Top
        Me.db_panel_top.Location = New System.Drawing.Point(0, 0)
        Me.db_panel_top.Name = "db_panel_top"
        Me.db_panel_top.Size = New System.Drawing.Size(910, 37)
        Me.db_panel_top.TabIndex = 0
        '
        'cmb_db_SqlBaza
        '
        Me.cmb_db_SqlBaza.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_db_SqlBaza.FormattingEnabled = True
        Me.cmb_db_SqlBaza.Location = New System.Drawing.Point(341, 7)
        Me.cmb_db_SqlBaza.Name = "cmb_db_SqlBaza"
        Me.cmb_db_SqlBaza.Size = New System.Drawing.Size(407, 21)
        Me.cmb_db_SqlBaza.TabIndex = 2
        '
        'lb_napis_BazaSQL
        '
        Me.lb_napis_BazaSQL.AutoSize = True
        Me.lb_napis_BazaSQL.Location = New System.Drawing.Point(267, 10)
        Me.lb_napis_BazaSQL.Name = "lb_napis_BazaSQL"
        Me.lb_napis_BazaSQL.Size = New System.Drawing.Size(58, 13)
        Me.lb_napis_BazaSQL.TabIndex = 1
        Me.lb_napis_BazaSQL.Text = "Baza SQL:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label31.Location = New System.Drawing.Point(38, 5)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(194, 20)
        Me.Label31.TabIndex = 0
        Me.Label31.Text = "Operacje na bazie SQL"
        '
        'BatchModeLink
        '
        Me.BatchModeLink.AutoSize = True
        Me.BatchModeLink.LinkColor = System.Drawing.Color.Black
        Me.BatchModeLink.Location = New System.Drawing.Point(758, 12)
        Me.BatchModeLink.MaximumSize = New System.Drawing.Size(520, 0)
        Me.BatchModeLink.Name = "lk_db_zbiorcza"
        Me.BatchModeLink.Size = New System.Drawing.Size(109, 13)
        Me.BatchModeLink.TabIndex = 3
        Me.BatchModeLink.TabStop = True
        Me.BatchModeLink.Text = "Wybierz bazę danych"
        Me.BatchModeLink.Visible = False
        '
        'lk_db_CompatLevel
        '
        Me.lk_db_CompatLevel.AutoSize = True
        Me.lk_db_CompatLevel.LinkColor = System.Drawing.Color.Black
        Me.lk_db_CompatLevel.Location = New System.Drawing.Point(804, 117)
        Me.lk_db_CompatLevel.MaximumSize = New System.Drawing.Size(520, 0)
        Me.lk_db_CompatLevel.Name = "lk_db_CompatLevel"
        Me.lk_db_CompatLevel.Size = New System.Drawing.Size(45, 13)
        Me.lk_db_CompatLevel.TabIndex = 18
        Me.lk_db_CompatLevel.TabStop = True
        Me.lk_db_CompatLevel.Text = "Wybierz"
        '
        'bt_db_CompatLevel
        '
        Me.bt_db_CompatLevel.Location = New System.Drawing.Point(700, 105)
        Me.bt_db_CompatLevel.Name = "bt_db_CompatLevel"
        Me.bt_db_CompatLevel.Size = New System.Drawing.Size(102, 37)
        Me.bt_db_CompatLevel.TabIndex = 17
        Me.bt_db_CompatLevel.Text = "Zmień Compatibility Level"
        Me.bt_db_CompatLevel.UseVisualStyleBackColor = True
        '
        'lk_db_AutoClose
        '
        Me.lk_db_AutoClose.AutoSize = True
        Me.lk_db_AutoClose.LinkColor = System.Drawing.Color.Black
        Me.lk_db_AutoClose.Location = New System.Drawing.Point(550, 74)
        Me.lk_db_AutoClose.MaximumSize = New System.Drawing.Size(520, 0)
        Me.lk_db_AutoClose.Name = "lk_db_AutoClose"
        Me.lk_db_AutoClose.Size = New System.Drawing.Size(23, 13)
        Me.lk_db_AutoClose.TabIndex = 7
        Me.lk_db_AutoClose.TabStop = True
        Me.lk_db_AutoClose.Text = "Nie"
        '
        'lk_db_RecoveyModel
        '
        Me.lk_db_RecoveyModel.AutoSize = True
        Me.lk_db_RecoveyModel.LinkColor = System.Drawing.Color.Black
        Me.lk_db_RecoveyModel.Location = New System.Drawing.Point(804, 74)
        Me.lk_db_RecoveyModel.MaximumSize = New System.Drawing.Size(520, 0)
        Me.lk_db_RecoveyModel.Name = "lk_db_RecoveyModel"
        Me.lk_db_RecoveyModel.Size = New System.Drawing.Size(45, 13)
        Me.lk_db_RecoveyModel.TabIndex = 10
        Me.lk_db_RecoveyModel.TabStop = True
        Me.lk_db_RecoveyModel.Text = "Wybierz"
        '
        'bt_db_RecoveyModel
        '
        Me.bt_db_RecoveyModel.Location = New System.Drawing.Point(700, 62)
        Me.bt_db_RecoveyModel.Name = "bt_db_RecoveyModel"
        Me.bt_db_RecoveyModel.Size = New System.Drawing.Size(102, 37)
        Me.bt_db_RecoveyModel.TabIndex = 9
        Me.bt_db_RecoveyModel.Text = "Zmień Recovery Model"
        Me.bt_db_RecoveyModel.UseVisualStyleBackColor = True
        '
        'ch_db_7zip
        '
        Me.ch_db_7zip.AutoSize = True
        Me.ch_db_7zip.Location = New System.Drawing.Point(339, 210)
        Me.ch_db_7zip.Name = "ch_db_7zip"
        Me.ch_db_7zip.Size = New System.Drawing.Size(214, 17)
        Me.ch_db_7zip.TabIndex = 29
        Me.ch_db_7zip.Text = "Dekompresuj bazy spakowane zip/7-zip"
        Me.ToolTip1.SetToolTip(Me.ch_db_7zip, "Wymaga obecności w katalogu z programem plików 7z.exe, 7z.dll,  7-zip.dll")
        Me.ch_db_7zip.UseVisualStyleBackColor = True
        Me.ch_db_7zip.Visible = False
        '
        'ch_db_compress
        '
        Me.ch_db_compress.AutoSize = True
        Me.ch_db_compress.Location = New System.Drawing.Point(113, 210)
        Me.ch_db_compress.Name = "ch_db_compress"
        Me.ch_db_compress.Size = New System.Drawing.Size(210, 17)
        Me.ch_db_compress.TabIndex = 28
        Me.ch_db_compress.Text = "Kompresuj backup mechanizmami SQL"
        Me.ch_db_compress.UseVisualStyleBackColor = True
        '
        'lb_db_bak_info
        '
        Me.lb_db_bak_info.AutoSize = True
        Me.lb_db_bak_info.Location = New System.Drawing.Point(110, 172)
        Me.lb_db_bak_info.Name = "lb_db_bak_info"
        Me.lb_db_bak_info.Size = New System.Drawing.Size(54, 13)
        Me.lb_db_bak_info.TabIndex = 21
        Me.lb_db_bak_info.Text = "Plik bak:  "
        Me.lb_db_bak_info.Visible = False
        '
        'BatchModeCheckBox
        '
        Me.BatchModeCheckBox.AutoSize = True
        Me.BatchModeCheckBox.Location = New System.Drawing.Point(562, 159)
        Me.BatchModeCheckBox.Name = "ch_db_zbiorcza"
        Me.BatchModeCheckBox.Size = New System.Drawing.Size(223, 17)
        Me.BatchModeCheckBox.TabIndex = 20
        Me.BatchModeCheckBox.Text = "Opracja zbiorcza na wielu bazach danych"
        Me.BatchModeCheckBox.UseVisualStyleBackColor = True
        '
        'bt_db_trigger
        '
        Me.bt_db_trigger.Location = New System.Drawing.Point(585, 105)
        Me.bt_db_trigger.Name = "bt_db_trigger"
        Me.bt_db_trigger.Size = New System.Drawing.Size(107, 37)
        Me.bt_db_trigger.TabIndex = 16
        Me.bt_db_trigger.Text = "Włącz/wyłącz triggery/constraity"
        Me.bt_db_trigger.UseVisualStyleBackColor = True
        '
        'bt_db_zajetosc
        '
        Me.bt_db_zajetosc.Location = New System.Drawing.Point(595, 62)
        Me.bt_db_zajetosc.Name = "bt_db_zajetosc"
        Me.bt_db_zajetosc.Size = New System.Drawing.Size(97, 37)
        Me.bt_db_zajetosc.TabIndex = 8
        Me.bt_db_zajetosc.Text = "Raport zajętości tabel"
        Me.bt_db_zajetosc.UseVisualStyleBackColor = True
        '
        'bt_db_suspect
        '
        Me.bt_db_suspect.Location = New System.Drawing.Point(470, 105)
        Me.bt_db_suspect.Name = "bt_db_suspect"
        Me.bt_db_suspect.Size = New System.Drawing.Size(107, 37)
        Me.bt_db_suspect.TabIndex = 15
        Me.bt_db_suspect.Text = "Zmień status bazy 'suspect'"
        Me.bt_db_suspect.UseVisualStyleBackColor = True
        '
        'bt_db_AutoClose
        '
        Me.bt_db_AutoClose.Location = New System.Drawing.Point(470, 62)
        Me.bt_db_AutoClose.Name = "bt_db_AutoClose"
        Me.bt_db_AutoClose.Size = New System.Drawing.Size(78, 37)
        Me.bt_db_AutoClose.TabIndex = 6
        Me.bt_db_AutoClose.Text = "Zmień status AutoClose"
        Me.bt_db_AutoClose.UseVisualStyleBackColor = True
        '
        'bt_db_backup
        '
        Me.bt_db_backup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_db_backup.Location = New System.Drawing.Point(634, 182)
        Me.bt_db_backup.Name = "bt_db_backup"
        Me.bt_db_backup.Size = New System.Drawing.Size(111, 30)
        Me.bt_db_backup.TabIndex = 25
        Me.bt_db_backup.Text = "Backup bazy SQL"
        Me.bt_db_backup.UseVisualStyleBackColor = True
        '
        'lb_db_backup
        '
        Me.lb_db_backup.AutoSize = True
        Me.lb_db_backup.Location = New System.Drawing.Point(27, 191)
        Me.lb_db_backup.Name = "lb_db_backup"
        Me.lb_db_backup.Size = New System.Drawing.Size(72, 13)
        Me.lb_db_backup.TabIndex = 22
        Me.lb_db_backup.Text = "Plik backupu:"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(9, 321)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(68, 13)
        Me.Label30.TabIndex = 41
        Me.Label30.Text = "Log operacji:"
        '
        'tx_db_backup
        '
        Me.tx_db_backup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_db_backup.Location = New System.Drawing.Point(113, 188)
        Me.tx_db_backup.Name = "tx_db_backup"
        Me.tx_db_backup.Size = New System.Drawing.Size(396, 20)
        Me.tx_db_backup.TabIndex = 23
        '
        'db_usage
        '
        Me.db_usage.Location = New System.Drawing.Point(355, 105)
        Me.db_usage.Name = "db_usage"
        Me.db_usage.Size = New System.Drawing.Size(107, 37)
        Me.db_usage.TabIndex = 14
        Me.db_usage.Text = "Kto używa bazę"
        Me.db_usage.UseVisualStyleBackColor = True
        '
        'bt_db_attach
        '
        Me.bt_db_attach.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_db_attach.Location = New System.Drawing.Point(634, 279)
        Me.bt_db_attach.Name = "bt_db_attach"
        Me.bt_db_attach.Size = New System.Drawing.Size(111, 30)
        Me.bt_db_attach.TabIndex = 40
        Me.bt_db_attach.Text = "Podłącz bazę SQL"
        Me.bt_db_attach.UseVisualStyleBackColor = True
        '
        'DVgrid_log
        '
        Me.DVgrid_log.AllowUserToAddRows = False
        Me.DVgrid_log.AllowUserToDeleteRows = False
        Me.DVgrid_log.AllowUserToResizeRows = False
        Me.DVgrid_log.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DVgrid_log.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DVgrid_log.BackgroundColor = System.Drawing.Color.LightCoral
        Me.DVgrid_log.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DVgrid_log.ContextMenuStrip = Me.CMnuBazySQL
        Me.DVgrid_log.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DVgrid_log.GridColor = System.Drawing.SystemColors.Control
        Me.DVgrid_log.Location = New System.Drawing.Point(10, 337)
        Me.DVgrid_log.Name = "DVgrid_log"
        Me.DVgrid_log.ReadOnly = True
        Me.DVgrid_log.RowHeadersVisible = False
        Me.DVgrid_log.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DVgrid_log.ShowEditingIcon = False
        Me.DVgrid_log.Size = New System.Drawing.Size(890, 171)
        Me.DVgrid_log.TabIndex = 42
        '
        'CMnuBazySQL
        '
        Me.CMnuBazySQL.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KopiujWynikToolStripMenuItem})
        Me.CMnuBazySQL.Name = "Bazy_SQL_contex"
        Me.CMnuBazySQL.Size = New System.Drawing.Size(145, 26)
        '
        'KopiujWynikToolStripMenuItem
        '
        Me.KopiujWynikToolStripMenuItem.Name = "KopiujWynikToolStripMenuItem"
        Me.KopiujWynikToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.KopiujWynikToolStripMenuItem.Text = "&Kopiuj Wynik"
        '
        'bt_db_backup_przelg
        '
        Me.bt_db_backup_przelg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_db_backup_przelg.Location = New System.Drawing.Point(515, 186)
        Me.bt_db_backup_przelg.Name = "bt_db_backup_przelg"
        Me.bt_db_backup_przelg.Size = New System.Drawing.Size(87, 23)
        Me.bt_db_backup_przelg.TabIndex = 24
        Me.bt_db_backup_przelg.Text = "Przeglądaj"
        Me.bt_db_backup_przelg.UseVisualStyleBackColor = True
        '
        'db_reindex
        '
        Me.db_reindex.Location = New System.Drawing.Point(355, 62)
        Me.db_reindex.Name = "db_reindex"
        Me.db_reindex.Size = New System.Drawing.Size(107, 37)
        Me.db_reindex.TabIndex = 5
        Me.db_reindex.Text = "Odbudowa indeksów, statystyk"
        Me.db_reindex.UseVisualStyleBackColor = True
        '
        'bt_db_ldf
        '
        Me.bt_db_ldf.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_db_ldf.Location = New System.Drawing.Point(515, 291)
        Me.bt_db_ldf.Name = "bt_db_ldf"
        Me.bt_db_ldf.Size = New System.Drawing.Size(87, 23)
        Me.bt_db_ldf.TabIndex = 39
        Me.bt_db_ldf.Text = "Przeglądaj"
        Me.bt_db_ldf.UseVisualStyleBackColor = True
        '
        'bt_dbcc_data_loss
        '
        Me.bt_dbcc_data_loss.Location = New System.Drawing.Point(240, 105)
        Me.bt_dbcc_data_loss.Name = "bt_dbcc_data_loss"
        Me.bt_dbcc_data_loss.Size = New System.Drawing.Size(107, 37)
        Me.bt_dbcc_data_loss.TabIndex = 13
        Me.bt_dbcc_data_loss.Text = "Napraw bazę możliwa utrata danych"
        Me.bt_dbcc_data_loss.UseVisualStyleBackColor = True
        '
        'bt_dbcc_rebuild
        '
        Me.bt_dbcc_rebuild.Location = New System.Drawing.Point(240, 62)
        Me.bt_dbcc_rebuild.Name = "bt_dbcc_rebuild"
        Me.bt_dbcc_rebuild.Size = New System.Drawing.Size(107, 37)
        Me.bt_dbcc_rebuild.TabIndex = 4
        Me.bt_dbcc_rebuild.Text = "Napraw bazę (bezstratnie)"
        Me.bt_dbcc_rebuild.UseVisualStyleBackColor = True
        '
        'lb_db_ldf
        '
        Me.lb_db_ldf.AutoSize = True
        Me.lb_db_ldf.Location = New System.Drawing.Point(27, 296)
        Me.lb_db_ldf.Name = "lb_db_ldf"
        Me.lb_db_ldf.Size = New System.Drawing.Size(69, 13)
        Me.lb_db_ldf.TabIndex = 37
        Me.lb_db_ldf.Text = "Plik index ldf:"
        '
        'bt_dbcc
        '
        Me.bt_dbcc.Location = New System.Drawing.Point(125, 105)
        Me.bt_dbcc.Name = "bt_dbcc"
        Me.bt_dbcc.Size = New System.Drawing.Size(107, 37)
        Me.bt_dbcc.TabIndex = 12
        Me.bt_dbcc.Text = "Sprawdź bazę"
        Me.bt_dbcc.UseVisualStyleBackColor = True
        '
        'tx_db_nazwa_bazy
        '
        Me.tx_db_nazwa_bazy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_db_nazwa_bazy.Location = New System.Drawing.Point(113, 232)
        Me.tx_db_nazwa_bazy.Name = "tx_db_nazwa_bazy"
        Me.tx_db_nazwa_bazy.Size = New System.Drawing.Size(396, 20)
        Me.tx_db_nazwa_bazy.TabIndex = 31
        '
        'bt_usun
        '
        Me.bt_usun.Location = New System.Drawing.Point(125, 62)
        Me.bt_usun.Name = "bt_usun"
        Me.bt_usun.Size = New System.Drawing.Size(107, 37)
        Me.bt_usun.TabIndex = 3
        Me.bt_usun.Text = "Usuń bazę"
        Me.bt_usun.UseVisualStyleBackColor = True
        '
        'LogFilePathBox
        '
        Me.LogFilePathBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogFilePathBox.Location = New System.Drawing.Point(113, 293)
        Me.LogFilePathBox.Name = "tx_db_ldf"
        Me.LogFilePathBox.Size = New System.Drawing.Size(396, 20)
        Me.LogFilePathBox.TabIndex = 38
        '
        'bt_shrink
        '
        Me.bt_shrink.Cursor = System.Windows.Forms.Cursors.Default
        Me.bt_shrink.Location = New System.Drawing.Point(12, 105)
        Me.bt_shrink.Name = "bt_shrink"
        Me.bt_shrink.Size = New System.Drawing.Size(107, 37)
        Me.bt_shrink.TabIndex = 11
        Me.bt_shrink.Text = "Kompaktuj bazę"
        Me.bt_shrink.UseVisualStyleBackColor = True
        '
        'bt_db_restore
        '
        Me.bt_db_restore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_db_restore.Location = New System.Drawing.Point(634, 214)
        Me.bt_db_restore.Name = "bt_db_restore"
        Me.bt_db_restore.Size = New System.Drawing.Size(111, 30)
        Me.bt_db_restore.TabIndex = 32
        Me.bt_db_restore.Text = "Restore bazy SQL"
        Me.bt_db_restore.UseVisualStyleBackColor = True
        '
        'bt_odlacz
        '
        Me.bt_odlacz.Location = New System.Drawing.Point(10, 62)
        Me.bt_odlacz.Name = "bt_odlacz"
        Me.bt_odlacz.Size = New System.Drawing.Size(107, 37)
        Me.bt_odlacz.TabIndex = 2
        Me.bt_odlacz.Text = "Odłącz bazę"
        Me.bt_odlacz.UseVisualStyleBackColor = True
        '
        'bt_db_mdf
        '
        Me.bt_db_mdf.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_db_mdf.Location = New System.Drawing.Point(515, 265)
        Me.bt_db_mdf.Name = "bt_db_mdf"
        Me.bt_db_mdf.Size = New System.Drawing.Size(87, 23)
        Me.bt_db_mdf.TabIndex = 36
        Me.bt_db_mdf.Text = "Przeglądaj"
        Me.bt_db_mdf.UseVisualStyleBackColor = True
        '
        'lb_db_restore
        '
        Me.lb_db_restore.AutoSize = True
        Me.lb_db_restore.Location = New System.Drawing.Point(27, 223)
        Me.lb_db_restore.MaximumSize = New System.Drawing.Size(80, 100)
        Me.lb_db_restore.Name = "lb_db_restore"
        Me.lb_db_restore.Size = New System.Drawing.Size(80, 39)
        Me.lb_db_restore.TabIndex = 30
        Me.lb_db_restore.Text = "Nazwa bazy do restore lub podłączenia:"
        '
        'DataFilePathBox
        '
        Me.DataFilePathBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataFilePathBox.Location = New System.Drawing.Point(113, 267)
        Me.DataFilePathBox.Name = "tx_db_mdf"
        Me.DataFilePathBox.Size = New System.Drawing.Size(396, 20)
        Me.DataFilePathBox.TabIndex = 35
        '
        'lb_db_mdf
        '
        Me.lb_db_mdf.AutoSize = True
        Me.lb_db_mdf.Location = New System.Drawing.Point(27, 270)
        Me.lb_db_mdf.Name = "lb_db_mdf"
        Me.lb_db_mdf.Size = New System.Drawing.Size(72, 13)
        Me.lb_db_mdf.TabIndex = 34
        Me.lb_db_mdf.Text = "Plik bazy mdf:"
        '
        'AbortButton
        '
        Me.AbortButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AbortButton.Image = CType(resources.GetObject("bt_db_przerwij.Image"), System.Drawing.Image)
        Me.AbortButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AbortButton.Location = New System.Drawing.Point(773, 267)
        Me.AbortButton.Name = "bt_db_przerwij"
        Me.AbortButton.Size = New System.Drawing.Size(111, 30)
        Me.AbortButton.TabIndex = 33
        Me.AbortButton.Text = "Przerwij"
        Me.AbortButton.UseVisualStyleBackColor = True
        Me.AbortButton.Visible = False
        '
        'plus_pb_sql_attach
        '
        Me.plus_pb_sql_attach.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.plus_pb_sql_attach.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_sql_attach.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_sql_attach.Location = New System.Drawing.Point(612, 286)
        Me.plus_pb_sql_attach.Name = "plus_pb_sql_attach"
        Me.plus_pb_sql_attach.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_sql_attach.TabIndex = 42
        Me.plus_pb_sql_attach.TabStop = False
        Me.plus_pb_sql_attach.Visible = False
        '
        'plus_pb_sql_restore
        '
        Me.plus_pb_sql_restore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.plus_pb_sql_restore.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_sql_restore.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_sql_restore.Location = New System.Drawing.Point(612, 220)
        Me.plus_pb_sql_restore.Name = "plus_pb_sql_restore"
        Me.plus_pb_sql_restore.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_sql_restore.TabIndex = 41
        Me.plus_pb_sql_restore.TabStop = False
        Me.plus_pb_sql_restore.Visible = False
        '
        'plus_pb_sql_Backup
        '
        Me.plus_pb_sql_Backup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.plus_pb_sql_Backup.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_sql_Backup.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_sql_Backup.Location = New System.Drawing.Point(612, 188)
        Me.plus_pb_sql_Backup.Name = "plus_pb_sql_Backup"
        Me.plus_pb_sql_Backup.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_sql_Backup.TabIndex = 40
        Me.plus_pb_sql_Backup.TabStop = False
        Me.plus_pb_sql_Backup.Visible = False
        '
        'grid_zoom
        '
        Me.grid_zoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_zoom.Image = CType(resources.GetObject("grid_zoom.Image"), System.Drawing.Image)
        Me.grid_zoom.Location = New System.Drawing.Point(871, 309)
        Me.grid_zoom.Name = "grid_zoom"
        Me.grid_zoom.Size = New System.Drawing.Size(29, 27)
        Me.grid_zoom.TabIndex = 43
        Me.grid_zoom.UseVisualStyleBackColor = True
        '
        'TabSQLUsers
        '
        Me.TabSQLUsers.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TabSQLUsers.Controls.Add(Me.bt_mapuser)
        Me.TabSQLUsers.Controls.Add(Me.bt_usunmapowanie)
        Me.TabSQLUsers.Controls.Add(Me.Label52)
        Me.TabSQLUsers.Controls.Add(Me.bt_zmiany)
        Me.TabSQLUsers.Controls.Add(Me.Label51)
        Me.TabSQLUsers.Controls.Add(Me.bt_haslozmiana)
        Me.TabSQLUsers.Controls.Add(Me.bt_usunusr)
        Me.TabSQLUsers.Controls.Add(Me.Label50)
        Me.TabSQLUsers.Controls.Add(Me.grid_db_roles)
        Me.TabSQLUsers.Controls.Add(Me.bt_dodajusr)
        Me.TabSQLUsers.Controls.Add(Me.chl_uprawnienia)
        Me.TabSQLUsers.Controls.Add(Me.Label49)
        Me.TabSQLUsers.Controls.Add(Me.SqlDatabaseComboBox)
        Me.TabSQLUsers.Controls.Add(Me.Label48)
        Me.TabSQLUsers.Controls.Add(Me.SqlUserComboBox)
        Me.TabSQLUsers.Controls.Add(Me.Label47)
        Me.TabSQLUsers.Location = New System.Drawing.Point(4, 22)
        Me.TabSQLUsers.Name = "TabSQLUsers"
        Me.TabSQLUsers.Size = New System.Drawing.Size(910, 511)
        Me.TabSQLUsers.TabIndex = 4
        Me.TabSQLUsers.Text = "SQL Użytkownicy"
        '
        'bt_mapuser
        '
        Me.bt_mapuser.Location = New System.Drawing.Point(539, 12)
        Me.bt_mapuser.Name = "bt_mapuser"
        Me.bt_mapuser.Size = New System.Drawing.Size(250, 40)
        Me.bt_mapuser.TabIndex = 3
        Me.bt_mapuser.Text = "&Mapowanie błędnych użytkowników baz SQL do loginów (Orphan users)"
        Me.bt_mapuser.UseVisualStyleBackColor = True
        '
        'bt_usunmapowanie
        '
        Me.bt_usunmapowanie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_usunmapowanie.Location = New System.Drawing.Point(698, 328)
        Me.bt_usunmapowanie.Name = "bt_usunmapowanie"
        Me.bt_usunmapowanie.Size = New System.Drawing.Size(113, 40)
        Me.bt_usunmapowanie.TabIndex = 9
        Me.bt_usunmapowanie.Text = "Usuń mapowanie do &bazy"
        Me.bt_usunmapowanie.UseVisualStyleBackColor = True
        '
        'Label52
        '
        Me.Label52.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label52.Location = New System.Drawing.Point(19, 328)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(361, 18)
        Me.Label52.TabIndex = 10
        Me.Label52.Text = "Dodawania uprawnień do bazy dla użytkownika"
        '
        'bt_zmiany
        '
        Me.bt_zmiany.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_zmiany.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.bt_zmiany.Location = New System.Drawing.Point(170, 447)
        Me.bt_zmiany.Name = "bt_zmiany"
        Me.bt_zmiany.Size = New System.Drawing.Size(213, 59)
        Me.bt_zmiany.TabIndex = 15
        Me.bt_zmiany.Text = "Dodaj/&Zastosuj zmiany"
        Me.bt_zmiany.UseVisualStyleBackColor = True
        '
        'Label51
        '
        Me.Label51.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(19, 354)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(69, 13)
        Me.Label51.TabIndex = 11
        Me.Label51.Text = "Uprawnienia:"
        '
        'bt_haslozmiana
        '
        Me.bt_haslozmiana.Location = New System.Drawing.Point(676, 63)
        Me.bt_haslozmiana.Name = "bt_haslozmiana"
        Me.bt_haslozmiana.Size = New System.Drawing.Size(113, 40)
        Me.bt_haslozmiana.TabIndex = 6
        Me.bt_haslozmiana.Text = "&Zmiana hasła/roli użytkownika SQL"
        Me.bt_haslozmiana.UseVisualStyleBackColor = True
        '
        'bt_usunusr
        '
        Me.bt_usunusr.Location = New System.Drawing.Point(539, 63)
        Me.bt_usunusr.Name = "bt_usunusr"
        Me.bt_usunusr.Size = New System.Drawing.Size(113, 40)
        Me.bt_usunusr.TabIndex = 5
        Me.bt_usunusr.Text = "&Usuń użytkownika SQL"
        Me.bt_usunusr.UseVisualStyleBackColor = True
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(19, 113)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(208, 13)
        Me.Label50.TabIndex = 7
        Me.Label50.Text = "Mapowania użytkowników do baz danych:"
        '
        'grid_db_roles
        '
        Me.grid_db_roles.AllowUserToAddRows = False
        Me.grid_db_roles.AllowUserToDeleteRows = False
        Me.grid_db_roles.AllowUserToResizeColumns = False
        Me.grid_db_roles.AllowUserToResizeRows = False
        Me.grid_db_roles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_db_roles.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_db_roles.BackgroundColor = System.Drawing.SystemColors.ControlLight
        Me.grid_db_roles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_db_roles.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grid_db_roles.GridColor = System.Drawing.SystemColors.Control
        Me.grid_db_roles.Location = New System.Drawing.Point(7, 129)
        Me.grid_db_roles.MultiSelect = False
        Me.grid_db_roles.Name = "grid_db_roles"
        Me.grid_db_roles.ReadOnly = True
        Me.grid_db_roles.RowHeadersVisible = False
        Me.grid_db_roles.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_db_roles.ShowEditingIcon = False
        Me.grid_db_roles.Size = New System.Drawing.Size(896, 193)
        Me.grid_db_roles.TabIndex = 8
        '
        'bt_dodajusr
        '
        Me.bt_dodajusr.Location = New System.Drawing.Point(399, 63)
        Me.bt_dodajusr.Name = "bt_dodajusr"
        Me.bt_dodajusr.Size = New System.Drawing.Size(113, 40)
        Me.bt_dodajusr.TabIndex = 4
        Me.bt_dodajusr.Text = "&Dodaj użytkownika SQL"
        Me.bt_dodajusr.UseVisualStyleBackColor = True
        '
        'chl_uprawnienia
        '
        Me.chl_uprawnienia.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chl_uprawnienia.FormattingEnabled = True
        Me.chl_uprawnienia.Location = New System.Drawing.Point(22, 367)
        Me.chl_uprawnienia.Name = "chl_uprawnienia"
        Me.chl_uprawnienia.Size = New System.Drawing.Size(142, 139)
        Me.chl_uprawnienia.TabIndex = 12
        '
        'Label49
        '
        Me.Label49.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(170, 354)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(58, 13)
        Me.Label49.TabIndex = 13
        Me.Label49.Text = "Baza SQL:"
        '
        'SqlDatabaseComboBox
        '
        Me.SqlDatabaseComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SqlDatabaseComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SqlDatabaseComboBox.FormattingEnabled = True
        Me.SqlDatabaseComboBox.Location = New System.Drawing.Point(173, 367)
        Me.SqlDatabaseComboBox.Name = "cmb_sqlbaza2"
        Me.SqlDatabaseComboBox.Size = New System.Drawing.Size(210, 21)
        Me.SqlDatabaseComboBox.TabIndex = 14
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label48.Location = New System.Drawing.Point(18, 32)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(365, 20)
        Me.Label48.TabIndex = 0
        Me.Label48.Text = "Zmiana ustawień użytkowników SQL Servera"
        '
        'SqlUserComboBox
        '
        Me.SqlUserComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SqlUserComboBox.FormattingEnabled = True
        Me.SqlUserComboBox.Location = New System.Drawing.Point(124, 74)
        Me.SqlUserComboBox.Name = "cmb_sqlusr"
        Me.SqlUserComboBox.Size = New System.Drawing.Size(240, 21)
        Me.SqlUserComboBox.TabIndex = 2
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(19, 77)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(98, 13)
        Me.Label47.TabIndex = 1
        Me.Label47.Text = "Użytkownik SQLa: "
        '
        'TabWzroceWydruku
        '
        Me.TabWzroceWydruku.BackColor = System.Drawing.Color.SkyBlue
        Me.TabWzroceWydruku.Controls.Add(Me.tbc8)
        Me.TabWzroceWydruku.Controls.Add(Me.lb_WzorceWydruku)
        Me.TabWzroceWydruku.Location = New System.Drawing.Point(4, 22)
        Me.TabWzroceWydruku.Name = "TabWzroceWydruku"
        Me.TabWzroceWydruku.Size = New System.Drawing.Size(910, 511)
        Me.TabWzroceWydruku.TabIndex = 9
        Me.TabWzroceWydruku.Text = "Wzorce Wydruku"
        '
        'tbc8
        '
        Me.tbc8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbc8.Controls.Add(Me.TabWzorcePoprawa)
        Me.tbc8.Controls.Add(Me.TabWzorceDomyslne)
        Me.tbc8.Controls.Add(Me.TabWzorceKopiowanie)
        Me.tbc8.Controls.Add(Me.TabWzorceNaglowki)
        Me.tbc8.Location = New System.Drawing.Point(3, 40)
        Me.tbc8.Name = "tbc8"
        Me.tbc8.SelectedIndex = 0
        Me.tbc8.Size = New System.Drawing.Size(904, 470)
        Me.tbc8.TabIndex = 1
        '
        'TabWzorcePoprawa
        '
        Me.TabWzorcePoprawa.BackColor = System.Drawing.Color.GhostWhite
        Me.TabWzorcePoprawa.Controls.Add(Me.pnl_Crx_Data)
        Me.TabWzorcePoprawa.Controls.Add(Me.pnl_crx_operacje)
        Me.TabWzorcePoprawa.Controls.Add(Me.pnl_crx_top)
        Me.TabWzorcePoprawa.Controls.Add(Me.pnl_crx_top_info)
        Me.TabWzorcePoprawa.Location = New System.Drawing.Point(4, 22)
        Me.TabWzorcePoprawa.Name = "TabWzorcePoprawa"
        Me.TabWzorcePoprawa.Padding = New System.Windows.Forms.Padding(3)
        Me.TabWzorcePoprawa.Size = New System.Drawing.Size(896, 444)
        Me.TabWzorcePoprawa.TabIndex = 0
        Me.TabWzorcePoprawa.Text = "Zbiorcza poprawa wzorców wydr."
        '
        'pnl_Crx_Data
        '
        Me.pnl_Crx_Data.Controls.Add(Me.bt_crx_kopia_przegladaj)
        Me.pnl_Crx_Data.Controls.Add(Me.tx_crx_kopia_katalog)
        Me.pnl_Crx_Data.Controls.Add(Me.grid_crx_popraw)
        Me.pnl_Crx_Data.Controls.Add(Me.ch_crx_ZrobKopie)
        Me.pnl_Crx_Data.Controls.Add(Me.lk_crx_zaznacz_wzorce)
        Me.pnl_Crx_Data.Controls.Add(Me.ch_crx_OznaczZewn)
        Me.pnl_Crx_Data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Crx_Data.Location = New System.Drawing.Point(3, 68)
        Me.pnl_Crx_Data.Name = "pnl_Crx_Data"
        Me.pnl_Crx_Data.Size = New System.Drawing.Size(890, 213)
        Me.pnl_Crx_Data.TabIndex = 2
        '
        'bt_crx_kopia_przegladaj
        '
        Me.bt_crx_kopia_przegladaj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_crx_kopia_przegladaj.Enabled = False
        Me.bt_crx_kopia_przegladaj.Location = New System.Drawing.Point(812, 184)
        Me.bt_crx_kopia_przegladaj.Name = "bt_crx_kopia_przegladaj"
        Me.bt_crx_kopia_przegladaj.Size = New System.Drawing.Size(75, 23)
        Me.bt_crx_kopia_przegladaj.TabIndex = 5
        Me.bt_crx_kopia_przegladaj.Text = "&Przeglądaj"
        Me.bt_crx_kopia_przegladaj.UseVisualStyleBackColor = True
        '
        'tx_crx_kopia_katalog
        '
        Me.tx_crx_kopia_katalog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_crx_kopia_katalog.Enabled = False
        Me.tx_crx_kopia_katalog.Location = New System.Drawing.Point(467, 186)
        Me.tx_crx_kopia_katalog.Name = "tx_crx_kopia_katalog"
        Me.tx_crx_kopia_katalog.Size = New System.Drawing.Size(341, 20)
        Me.tx_crx_kopia_katalog.TabIndex = 4
        '
        'grid_crx_popraw
        '
        Me.grid_crx_popraw.AllowUserToAddRows = False
        Me.grid_crx_popraw.AllowUserToDeleteRows = False
        Me.grid_crx_popraw.AllowUserToResizeColumns = False
        Me.grid_crx_popraw.AllowUserToResizeRows = False
        Me.grid_crx_popraw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_crx_popraw.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_crx_popraw.BackgroundColor = System.Drawing.Color.GhostWhite
        Me.grid_crx_popraw.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_crx_popraw.ContextMenuStrip = Me.CMnu_crx_Zaznacz
        Me.grid_crx_popraw.Location = New System.Drawing.Point(3, 3)
        Me.grid_crx_popraw.Name = "grid_crx_popraw"
        Me.grid_crx_popraw.ReadOnly = True
        Me.grid_crx_popraw.RowHeadersVisible = False
        Me.grid_crx_popraw.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grid_crx_popraw.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_crx_popraw.ShowCellToolTips = False
        Me.grid_crx_popraw.Size = New System.Drawing.Size(881, 179)
        Me.grid_crx_popraw.TabIndex = 0
        '
        'CMnu_crx_Zaznacz
        '
        Me.CMnu_crx_Zaznacz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemInsCrx_Zaznacz, Me.MenuItemCrx_Odznacz, Me.ToolStripSeparator1, Me.MenuItemInsCrx_Wybrane})
        Me.CMnu_crx_Zaznacz.Name = "CMnu_Zaznacz"
        Me.CMnu_crx_Zaznacz.Size = New System.Drawing.Size(174, 76)
        '
        'MenuItemInsCrx_Zaznacz
        '
        Me.MenuItemInsCrx_Zaznacz.Name = "MenuItemInsCrx_Zaznacz"
        Me.MenuItemInsCrx_Zaznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemInsCrx_Zaznacz.Text = "&Zaznacz Wszystkie"
        '
        'MenuItemCrx_Odznacz
        '
        Me.MenuItemCrx_Odznacz.Name = "MenuItemCrx_Odznacz"
        Me.MenuItemCrx_Odznacz.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemCrx_Odznacz.Text = "&Odznacz Wszystkie"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(170, 6)
        '
        'MenuItemInsCrx_Wybrane
        '
        Me.MenuItemInsCrx_Wybrane.Name = "MenuItemInsCrx_Wybrane"
        Me.MenuItemInsCrx_Wybrane.Size = New System.Drawing.Size(173, 22)
        Me.MenuItemInsCrx_Wybrane.Text = "Zazn&acz Wybrane"
    End Sub
End Class
