Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        '
        'ch_cpy_Grat_SkladPlac
        '
        Me.ch_cpy_Grat_SkladPlac.Name = "ch_cpy_Grat_SkladPlac"
        Me.ch_cpy_Grat_SkladPlac.Size = New System.Drawing.Size(15, 14)
        Me.ch_cpy_Grat_SkladPlac.TabIndex = 3
        Me.ch_cpy_Grat_SkladPlac.UseVisualStyleBackColor = True
        '
        'ch_cpy_Grat_Tresci
        '
        Me.ch_cpy_Grat_Tresci.AutoSize = True
        Me.ch_cpy_Grat_Tresci.Location = New System.Drawing.Point(15, 19)
        Me.ch_cpy_Grat_Tresci.Name = "ch_cpy_Grat_Tresci"
        Me.ch_cpy_Grat_Tresci.Size = New System.Drawing.Size(15, 14)
        Me.ch_cpy_Grat_Tresci.TabIndex = 0
        Me.ch_cpy_Grat_Tresci.UseVisualStyleBackColor = True
        '
        'gr_cpy_RewizorGT
        '
        Me.gr_cpy_RewizorGT.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gr_cpy_RewizorGT.Controls.Add(Me.lk_cpy_Rew_AnalCpy)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_SchemImpOff)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_AnalCpy)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.lk_cpy_piecz_wyb)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.lk_cpy_sch_im_wyb)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.lk_cpy_piecz)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.lk_cpy_Rew_AnalKh2)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.lk_cpy_sch_im)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.lb_cpy_Rew_SchemImpSynch2)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.lb_cpy_Rew_SchemImpSynch1)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_SchemImpSynch)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.cmb_cpy_Rew_AnalKh)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_AnalKh)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_KartWlasne)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_PieczecieKsg)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_SchemImp)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_RejKsg)
        Me.gr_cpy_RewizorGT.Controls.Add(Me.ch_cpy_Rew_EwidVat)
        Me.gr_cpy_RewizorGT.Location = New System.Drawing.Point(24, 275)
        Me.gr_cpy_RewizorGT.Name = "gr_cpy_RewizorGT"
        Me.gr_cpy_RewizorGT.Size = New System.Drawing.Size(848, 96)
        Me.gr_cpy_RewizorGT.TabIndex = 13
        Me.gr_cpy_RewizorGT.TabStop = False
        Me.gr_cpy_RewizorGT.Text = "Dane Rewizora GT"
        '
        'lk_cpy_Rew_AnalCpy
        '
        Me.lk_cpy_Rew_AnalCpy.AutoSize = True
        Me.lk_cpy_Rew_AnalCpy.Enabled = False
        Me.lk_cpy_Rew_AnalCpy.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_Rew_AnalCpy.Location = New System.Drawing.Point(694, 20)
        Me.lk_cpy_Rew_AnalCpy.MaximumSize = New System.Drawing.Size(133, 0)
        Me.lk_cpy_Rew_AnalCpy.Name = "lk_cpy_Rew_AnalCpy"
        Me.lk_cpy_Rew_AnalCpy.Size = New System.Drawing.Size(95, 13)
        Me.lk_cpy_Rew_AnalCpy.TabIndex = 13
        Me.lk_cpy_Rew_AnalCpy.TabStop = True
        Me.lk_cpy_Rew_AnalCpy.Text = "Wybierz Schematy"
        '
        'ch_cpy_Rew_SchemImpOff
        '
        Me.ch_cpy_Rew_SchemImpOff.AutoSize = True
        Me.ch_cpy_Rew_SchemImpOff.Enabled = False
        Me.ch_cpy_Rew_SchemImpOff.Location = New System.Drawing.Point(591, 71)
        Me.ch_cpy_Rew_SchemImpOff.Name = "ch_cpy_Rew_SchemImpOff"
        Me.ch_cpy_Rew_SchemImpOff.Size = New System.Drawing.Size(208, 17)
        Me.ch_cpy_Rew_SchemImpOff.TabIndex = 17
        Me.ch_cpy_Rew_SchemImpOff.Text = "Wyłącz skopiowane schematy importu"
        Me.ToolTip1.SetToolTip(Me.ch_cpy_Rew_SchemImpOff, "Synchronizacja Magazynów (w.g. symbolu), Synchronizacja Kategorii (w.g. nazwy). Pom" & _
        "ijane są spacje i znaki -.")
        Me.ch_cpy_Rew_SchemImpOff.UseVisualStyleBackColor = True
        '
        'ch_cpy_Rew_AnalCpy
        '
        Me.ch_cpy_Rew_AnalCpy.AutoSize = True
        Me.ch_cpy_Rew_AnalCpy.Location = New System.Drawing.Point(591, 19)
        Me.ch_cpy_Rew_AnalCpy.Name = "ch_cpy_Rew_AnalCpy"
        Me.ch_cpy_Rew_AnalCpy.Size = New System.Drawing.Size(97, 17)
        Me.ch_cpy_Rew_AnalCpy.TabIndex = 12
        Me.ch_cpy_Rew_AnalCpy.Text = "Kopiuj Analityki"
        Me.ToolTip1.SetToolTip(Me.ch_cpy_Rew_AnalCpy, "Synchronizacja Magazynów (w.g. symbolu), Synchronizacja Kategorii (w.g. nazwy). Pom" & _
        "ijane są spacje i znaki -.")
        Me.ch_cpy_Rew_AnalCpy.UseVisualStyleBackColor = True
        '
        'lk_cpy_piecz_wyb
        '
        Me.lk_cpy_piecz_wyb.AutoSize = True
        Me.lk_cpy_piecz_wyb.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_piecz_wyb.Location = New System.Drawing.Point(31, 66)
        Me.lk_cpy_piecz_wyb.MaximumSize = New System.Drawing.Size(149, 0)
        Me.lk_cpy_piecz_wyb.Name = "lk_cpy_piecz_wyb"
        Me.lk_cpy_piecz_wyb.Size = New System.Drawing.Size(134, 13)
        Me.lk_cpy_piecz_wyb.TabIndex = 3
        Me.lk_cpy_piecz_wyb.TabStop = True
        Me.lk_cpy_piecz_wyb.Text = "Kopiuj Pieczęcie Księgowe"
        '
        'lk_cpy_sch_im_wyb
        '
        Me.lk_cpy_sch_im_wyb.AutoSize = True
        Me.lk_cpy_sch_im_wyb.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_sch_im_wyb.Location = New System.Drawing.Point(305, 42)
        Me.lk_cpy_sch_im_wyb.MaximumSize = New System.Drawing.Size(149, 0)
        Me.lk_cpy_sch_im_wyb.Name = "lk_cpy_sch_im_wyb"
        Me.lk_cpy_sch_im_wyb.Size = New System.Drawing.Size(124, 13)
        Me.lk_cpy_sch_im_wyb.TabIndex = 7
        Me.lk_cpy_sch_im_wyb.TabStop = True
        Me.lk_cpy_sch_im_wyb.Text = "Kopiuj Schematy Importu"
        '
        'lk_cpy_piecz
        '
        Me.lk_cpy_piecz.AutoSize = True
        Me.lk_cpy_piecz.Enabled = False
        Me.lk_cpy_piecz.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_piecz.Location = New System.Drawing.Point(181, 66)
        Me.lk_cpy_piecz.MaximumSize = New System.Drawing.Size(100, 0)
        Me.lk_cpy_piecz.Name = "lk_cpy_piecz"
        Me.lk_cpy_piecz.Size = New System.Drawing.Size(94, 13)
        Me.lk_cpy_piecz.TabIndex = 4
        Me.lk_cpy_piecz.TabStop = True
        Me.lk_cpy_piecz.Text = "Wybierz Pieczęcie"
        '
        'lk_cpy_Rew_AnalKh2
        '
        Me.lk_cpy_Rew_AnalKh2.AutoSize = True
        Me.lk_cpy_Rew_AnalKh2.Location = New System.Drawing.Point(676, 56)
        Me.lk_cpy_Rew_AnalKh2.Name = "lk_cpy_Rew_AnalKh2"
        Me.lk_cpy_Rew_AnalKh2.Size = New System.Drawing.Size(84, 13)
        Me.lk_cpy_Rew_AnalKh2.TabIndex = 16
        Me.lk_cpy_Rew_AnalKh2.Text = "uzgadniając wg:"
        '
        'lk_cpy_sch_im
        '
        Me.lk_cpy_sch_im.AutoSize = True
        Me.lk_cpy_sch_im.Enabled = False
        Me.lk_cpy_sch_im.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_sch_im.Location = New System.Drawing.Point(444, 42)
        Me.lk_cpy_sch_im.MaximumSize = New System.Drawing.Size(139, 0)
        Me.lk_cpy_sch_im.Name = "lk_cpy_sch_im"
        Me.lk_cpy_sch_im.Size = New System.Drawing.Size(95, 13)
        Me.lk_cpy_sch_im.TabIndex = 8
        Me.lk_cpy_sch_im.TabStop = True
        Me.lk_cpy_sch_im.Text = "Wybierz Schematy"
        '
        'lb_cpy_Rew_SchemImpSynch2
        '
        Me.lb_cpy_Rew_SchemImpSynch2.AutoSize = True
        Me.lb_cpy_Rew_SchemImpSynch2.Location = New System.Drawing.Point(450, 75)
        Me.lb_cpy_Rew_SchemImpSynch2.Name = "lb_cpy_Rew_SchemImpSynch2"
        Me.lb_cpy_Rew_SchemImpSynch2.Size = New System.Drawing.Size(109, 13)
        Me.lb_cpy_Rew_SchemImpSynch2.TabIndex = 11
        Me.lb_cpy_Rew_SchemImpSynch2.Text = "Kasy/Rach.Bankowe"
        '
        'lb_cpy_Rew_SchemImpSynch1
        '
        Me.lb_cpy_Rew_SchemImpSynch1.AutoSize = True
        Me.lb_cpy_Rew_SchemImpSynch1.Location = New System.Drawing.Point(450, 61)
        Me.lb_cpy_Rew_SchemImpSynch1.Name = "lb_cpy_Rew_SchemImpSynch1"
        Me.lb_cpy_Rew_SchemImpSynch1.Size = New System.Drawing.Size(105, 13)
        Me.lb_cpy_Rew_SchemImpSynch1.TabIndex = 10
        Me.lb_cpy_Rew_SchemImpSynch1.Text = "Magazyny/Kategorie"
        '
        'ch_cpy_Rew_SchemImpSynch
        '
        Me.ch_cpy_Rew_SchemImpSynch.AutoSize = True
        Me.ch_cpy_Rew_SchemImpSynch.Enabled = False
        Me.ch_cpy_Rew_SchemImpSynch.Location = New System.Drawing.Point(290, 65)
        Me.ch_cpy_Rew_SchemImpSynch.Name = "ch_cpy_Rew_SchemImpSynch"
        Me.ch_cpy_Rew_SchemImpSynch.Size = New System.Drawing.Size(158, 17)
        Me.ch_cpy_Rew_SchemImpSynch.TabIndex = 9
        Me.ch_cpy_Rew_SchemImpSynch.Text = "Synchronizuj w schematach"
        Me.ToolTip1.SetToolTip(Me.ch_cpy_Rew_SchemImpSynch, "Synchronizacja Magazynów (w.g. symbolu), Synchronizacja Kategorii (w.g. nazwy). Pom" & _
        "ijane są spacje i znaki -.")
        Me.ch_cpy_Rew_SchemImpSynch.UseVisualStyleBackColor = True
        '
        'cmb_cpy_Rew_AnalKh
        '
        Me.cmb_cpy_Rew_AnalKh.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_cpy_Rew_AnalKh.Enabled = False
        Me.cmb_cpy_Rew_AnalKh.FormattingEnabled = True
        Me.cmb_cpy_Rew_AnalKh.Items.AddRange(New Object() {"Symbolu", "NIPu"})
        Me.cmb_cpy_Rew_AnalKh.Location = New System.Drawing.Point(761, 40)
        Me.cmb_cpy_Rew_AnalKh.Name = "cmb_cpy_Rew_AnalKh"
        Me.cmb_cpy_Rew_AnalKh.Size = New System.Drawing.Size(81, 21)
        Me.cmb_cpy_Rew_AnalKh.TabIndex = 15
        '
        'ch_cpy_Rew_AnalKh
        '
        Me.ch_cpy_Rew_AnalKh.AutoSize = True
        Me.ch_cpy_Rew_AnalKh.Location = New System.Drawing.Point(591, 42)
        Me.ch_cpy_Rew_AnalKh.Name = "ch_cpy_Rew_AnalKh"
        Me.ch_cpy_Rew_AnalKh.Size = New System.Drawing.Size(166, 17)
        Me.ch_cpy_Rew_AnalKh.TabIndex = 14
        Me.ch_cpy_Rew_AnalKh.Text = "Kopiuj Analityki Kontrahentów"
        Me.ch_cpy_Rew_AnalKh.UseVisualStyleBackColor = True
        '
        'ch_cpy_Rew_KartWlasne
        '
        Me.ch_cpy_Rew_KartWlasne.AutoSize = True
        Me.ch_cpy_Rew_KartWlasne.Location = New System.Drawing.Point(290, 19)
        Me.ch_cpy_Rew_KartWlasne.Name = "ch_cpy_Rew_KartWlasne"
        Me.ch_cpy_Rew_KartWlasne.Size = New System.Drawing.Size(193, 17)
        Me.ch_cpy_Rew_KartWlasne.TabIndex = 5
        Me.ch_cpy_Rew_KartWlasne.Text = "Kopiuj Kartoteki własne (Plan Kont)"
        Me.ch_cpy_Rew_KartWlasne.UseVisualStyleBackColor = True
        '
        'ch_cpy_Rew_PieczecieKsg
        '
        Me.ch_cpy_Rew_PieczecieKsg.AutoSize = True
        Me.ch_cpy_Rew_PieczecieKsg.Location = New System.Drawing.Point(15, 65)
        Me.ch_cpy_Rew_PieczecieKsg.Name = "ch_cpy_Rew_PieczecieKsg"
        Me.ch_cpy_Rew_PieczecieKsg.Size = New System.Drawing.Size(15, 14)
        Me.ch_cpy_Rew_PieczecieKsg.TabIndex = 2
        Me.ch_cpy_Rew_PieczecieKsg.UseVisualStyleBackColor = True
        '
        'ch_cpy_Rew_SchemImp
        '
        Me.ch_cpy_Rew_SchemImp.AutoSize = True
        Me.ch_cpy_Rew_SchemImp.Location = New System.Drawing.Point(290, 42)
        Me.ch_cpy_Rew_SchemImp.Name = "ch_cpy_Rew_SchemImp"
        Me.ch_cpy_Rew_SchemImp.Size = New System.Drawing.Size(15, 14)
        Me.ch_cpy_Rew_SchemImp.TabIndex = 6
        Me.ch_cpy_Rew_SchemImp.UseVisualStyleBackColor = True
        '
        'ch_cpy_Rew_RejKsg
        '
        Me.ch_cpy_Rew_RejKsg.AutoSize = True
        Me.ch_cpy_Rew_RejKsg.Location = New System.Drawing.Point(15, 42)
        Me.ch_cpy_Rew_RejKsg.Name = "ch_cpy_Rew_RejKsg"
        Me.ch_cpy_Rew_RejKsg.Size = New System.Drawing.Size(145, 17)
        Me.ch_cpy_Rew_RejKsg.TabIndex = 1
        Me.ch_cpy_Rew_RejKsg.Text = "Kopiuj Rejestry Księgowe"
        Me.ch_cpy_Rew_RejKsg.UseVisualStyleBackColor = True
        '
        'ch_cpy_Rew_EwidVat
        '
        Me.ch_cpy_Rew_EwidVat.AutoSize = True
        Me.ch_cpy_Rew_EwidVat.Location = New System.Drawing.Point(15, 19)
        Me.ch_cpy_Rew_EwidVat.Name = "ch_cpy_Rew_EwidVat"
        Me.ch_cpy_Rew_EwidVat.Size = New System.Drawing.Size(131, 17)
        Me.ch_cpy_Rew_EwidVat.TabIndex = 0
        Me.ch_cpy_Rew_EwidVat.Text = "Kopiuj Ewidencje VAT"
        Me.ch_cpy_Rew_EwidVat.UseVisualStyleBackColor = True
        '
        'gr_cpy_SrodkiTrwale
        '
        Me.gr_cpy_SrodkiTrwale.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.lk_cpy_st_kat)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.CopyStatusDatePicker)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.CopyStatusDateLabel)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.CopyStatusFromLabel)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.CopyStatusFromComboBox)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.CopyStatusCategoryNameComboBox)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.ch_cpy_st_sql)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.tx_cpy_st_sql)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.lb_cpy_st_status)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.cmb_cpy_st_status)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.CopyStatusCategoryCheckBox)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.ch_cpy_st_wnip)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.CopyStatusStateCheckBox)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.ch_cpy_st_all)
        Me.gr_cpy_SrodkiTrwale.Controls.Add(Me.CopyStatusCheckBox)
        Me.gr_cpy_SrodkiTrwale.Location = New System.Drawing.Point(24, 148)
        Me.gr_cpy_SrodkiTrwale.Name = "gr_cpy_SrodkiTrwale"
        Me.gr_cpy_SrodkiTrwale.Size = New System.Drawing.Size(848, 121)
        Me.gr_cpy_SrodkiTrwale.TabIndex = 12
        Me.gr_cpy_SrodkiTrwale.TabStop = False
        Me.gr_cpy_SrodkiTrwale.Text = "Środki Trwałe"
        '
        'lk_cpy_st_kat
        '
        Me.lk_cpy_st_kat.AutoSize = True
        Me.lk_cpy_st_kat.Enabled = False
        Me.lk_cpy_st_kat.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_st_kat.Location = New System.Drawing.Point(519, 43)
        Me.lk_cpy_st_kat.MaximumSize = New System.Drawing.Size(307, 0)
        Me.lk_cpy_st_kat.Name = "lk_cpy_st_kat"
        Me.lk_cpy_st_kat.Size = New System.Drawing.Size(93, 13)
        Me.lk_cpy_st_kat.TabIndex = 8
        Me.lk_cpy_st_kat.TabStop = True
        Me.lk_cpy_st_kat.Text = "Wybierz Kategorie"
        '
        'CopyStatusDatePicker
        '
        Me.CopyStatusDatePicker.CustomFormat = "yyyy-MM-dd"
        Me.CopyStatusDatePicker.Enabled = False
        Me.CopyStatusDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.CopyStatusDatePicker.Location = New System.Drawing.Point(730, 88)
        Me.CopyStatusDatePicker.Name = "dt_cpy_st_dt"
        Me.CopyStatusDatePicker.Size = New System.Drawing.Size(100, 20)
        Me.CopyStatusDatePicker.TabIndex = 14
        Me.CopyStatusDatePicker.Visible = False
        '
        'CopyStatusDateLabel
        '
        Me.CopyStatusDateLabel.AutoSize = True
        Me.CopyStatusDateLabel.Enabled = False
        Me.CopyStatusDateLabel.Location = New System.Drawing.Point(673, 90)
        Me.CopyStatusDateLabel.Name = "lb_cpy_st_dt"
        Me.CopyStatusDateLabel.Size = New System.Drawing.Size(51, 13)
        Me.CopyStatusDateLabel.TabIndex = 13
        Me.CopyStatusDateLabel.Text = "Data OT:"
        Me.CopyStatusDateLabel.Visible = False
        '
        'CopyStatusFromLabel
        '
        Me.CopyStatusFromLabel.AutoSize = True
        Me.CopyStatusFromLabel.Enabled = False
        Me.CopyStatusFromLabel.Location = New System.Drawing.Point(12, 90)
        Me.CopyStatusFromLabel.Name = "lb_cpy_st_ot"
        Me.CopyStatusFromLabel.Size = New System.Drawing.Size(104, 13)
        Me.CopyStatusFromLabel.TabIndex = 11
        Me.CopyStatusFromLabel.Text = "Środki trwałe kopiuj:"
        '
        'CopyStatusFromComboBox
        '
        Me.CopyStatusFromComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CopyStatusFromComboBox.Enabled = False
        Me.CopyStatusFromComboBox.FormattingEnabled = True
        Me.CopyStatusFromComboBox.Items.AddRange(New Object() {"z wszystkimi operacjami (OT,AM,SP,LP,MO,ZM i itd)", "tylko z OT (wartość początkowa bez zmian, dotychczasowe umożenie w OT jako HA) " & _
                "- do przekształceń firm", "NIE kopiuj operacji środków trwałych"})
        Me.CopyStatusFromComboBox.Location = New System.Drawing.Point(123, 87)
        Me.CopyStatusFromComboBox.Name = "cmb_cpy_st_ot"
        Me.CopyStatusFromComboBox.Size = New System.Drawing.Size(536, 21)
        Me.CopyStatusFromComboBox.TabIndex = 12
        '
        'CopyStatusCategoryNameComboBox
        '
        Me.CopyStatusCategoryNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CopyStatusCategoryNameComboBox.Enabled = False
        Me.CopyStatusCategoryNameComboBox.FormattingEnabled = True
        Me.CopyStatusCategoryNameComboBox.Items.AddRange(New Object() {"ŚT o kategorii", "ŚT bez kategorii"})
        Me.CopyStatusCategoryNameComboBox.Location = New System.Drawing.Point(367, 40)
        Me.CopyStatusCategoryNameComboBox.Name = "cmb_cpy_st_kat_bez"
        Me.CopyStatusCategoryNameComboBox.Size = New System.Drawing.Size(138, 21)
        Me.CopyStatusCategoryNameComboBox.TabIndex = 7
        '
        'ch_cpy_st_sql
        '
        Me.ch_cpy_st_sql.AutoSize = True
        Me.ch_cpy_st_sql.Enabled = False
        Me.ch_cpy_st_sql.Location = New System.Drawing.Point(252, 64)
        Me.ch_cpy_st_sql.Name = "ch_cpy_st_sql"
        Me.ch_cpy_st_sql.Size = New System.Drawing.Size(109, 17)
        Me.ch_cpy_st_sql.TabIndex = 9
        Me.ch_cpy_st_sql.Text = "Własny Filtr SQL:"
        Me.ch_cpy_st_sql.UseVisualStyleBackColor = True
        '
        'tx_cpy_st_sql
        '
        Me.tx_cpy_st_sql.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_cpy_st_sql.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tx_cpy_st_sql.CausesValidation = False
        Me.tx_cpy_st_sql.Cursor = System.Windows.Forms.Cursors.Default
        Me.tx_cpy_st_sql.Enabled = False
        Me.tx_cpy_st_sql.ImeMode = System.Windows.Forms.ImeMode.AlphaFull
        Me.tx_cpy_st_sql.Location = New System.Drawing.Point(367, 63)
        Me.tx_cpy_st_sql.Name = "tx_cpy_st_sql"
        Me.tx_cpy_st_sql.Size = New System.Drawing.Size(475, 20)
        Me.tx_cpy_st_sql.TabIndex = 10
        Me.tx_cpy_st_sql.WordWrap = False
        '
        'lb_cpy_st_status
        '
        Me.lb_cpy_st_status.AutoSize = True
        Me.lb_cpy_st_status.Enabled = False
        Me.lb_cpy_st_status.Location = New System.Drawing.Point(249, 20)
        Me.lb_cpy_st_status.Name = "lb_cpy_st_status"
        Me.lb_cpy_st_status.Size = New System.Drawing.Size(60, 13)
        Me.lb_cpy_st_status.TabIndex = 2
        Me.lb_cpy_st_status.Text = "O statusie: "
        '
        'cmb_cpy_st_status
        '
        Me.cmb_cpy_st_status.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmb_cpy_st_status.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_cpy_st_status.Enabled = False
        Me.cmb_cpy_st_status.FormattingEnabled = True
        Me.cmb_cpy_st_status.Items.AddRange(New Object() {"wszystkie", "użytkowane (bez zlikwidowanych, sprzedanych i itp)"})
        Me.cmb_cpy_st_status.Location = New System.Drawing.Point(325, 17)
        Me.cmb_cpy_st_status.Name = "cmb_cpy_st_status"
        Me.cmb_cpy_st_status.Size = New System.Drawing.Size(321, 21)
        Me.cmb_cpy_st_status.TabIndex = 3
        '
        'CopyStatusCategoryCheckBox
        '
        Me.CopyStatusCategoryCheckBox.AutoSize = True
        Me.CopyStatusCategoryCheckBox.Enabled = False
        Me.CopyStatusCategoryCheckBox.Location = New System.Drawing.Point(252, 42)
        Me.CopyStatusCategoryCheckBox.Name = "ch_cpy_st_kat"
        Me.CopyStatusCategoryCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.CopyStatusCategoryCheckBox.TabIndex = 6
        Me.CopyStatusCategoryCheckBox.Text = "Kategoria ŚT"
        Me.CopyStatusCategoryCheckBox.UseVisualStyleBackColor = True
        '
        'ch_cpy_st_wnip
        '
        Me.ch_cpy_st_wnip.AutoSize = True
        Me.ch_cpy_st_wnip.Enabled = False
        Me.ch_cpy_st_wnip.Location = New System.Drawing.Point(768, 19)
        Me.ch_cpy_st_wnip.Name = "ch_cpy_st_wnip"
        Me.ch_cpy_st_wnip.Size = New System.Drawing.Size(54, 17)
        Me.ch_cpy_st_wnip.TabIndex = 5
        Me.ch_cpy_st_wnip.Text = "WNiP"
        Me.ch_cpy_st_wnip.UseVisualStyleBackColor = True
        '
        'CopyStatusStateCheckBox
        '
        Me.CopyStatusStateCheckBox.AutoSize = True
        Me.CopyStatusStateCheckBox.Enabled = False
        Me.CopyStatusStateCheckBox.Location = New System.Drawing.Point(656, 19)
        Me.CopyStatusStateCheckBox.Name = "ch_cpy_st_st"
        Me.CopyStatusStateCheckBox.Size = New System.Drawing.Size(93, 17)
        Me.CopyStatusStateCheckBox.TabIndex = 4
        Me.CopyStatusStateCheckBox.Text = "Środki Trwałe"
        Me.CopyStatusStateCheckBox.UseVisualStyleBackColor = True
        '
        'ch_cpy_st_all
        '
        Me.ch_cpy_st_all.AutoSize = True
        Me.ch_cpy_st_all.Enabled = False
        Me.ch_cpy_st_all.Location = New System.Drawing.Point(160, 19)
        Me.ch_cpy_st_all.Name = "ch_cpy_st_all"
        Me.ch_cpy_st_all.Size = New System.Drawing.Size(74, 17)
        Me.ch_cpy_st_all.TabIndex = 1
        Me.ch_cpy_st_all.Text = "Wszystkie"
        Me.ch_cpy_st_all.UseVisualStyleBackColor = True
        '
        'CopyStatusCheckBox
        '
        Me.CopyStatusCheckBox.AutoSize = True
        Me.CopyStatusCheckBox.Location = New System.Drawing.Point(15, 19)
        Me.CopyStatusCheckBox.Name = "ch_cpy_st"
        Me.CopyStatusCheckBox.Size = New System.Drawing.Size(125, 17)
        Me.CopyStatusCheckBox.TabIndex = 0
        Me.CopyStatusCheckBox.Text = "Kopiuj Środki Trwałe"
        Me.CopyStatusCheckBox.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(221, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(496, 20)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Kopiowanie danych księgowych między podmiotami Insert GT"
        '
        'ch_cpy_Kategorie_Dopisz
        '
        Me.ch_cpy_Kategorie_Dopisz.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ch_cpy_Kategorie_Dopisz.AutoSize = True
        Me.ch_cpy_Kategorie_Dopisz.Location = New System.Drawing.Point(261, 125)
        Me.ch_cpy_Kategorie_Dopisz.Name = "ch_cpy_Kategorie_Dopisz"
        Me.ch_cpy_Kategorie_Dopisz.Size = New System.Drawing.Size(254, 17)
        Me.ch_cpy_Kategorie_Dopisz.TabIndex = 10
        Me.ch_cpy_Kategorie_Dopisz.Text = "Dopisz Kategorię zamiast kopiować/nadpisywać"
        Me.ch_cpy_Kategorie_Dopisz.UseVisualStyleBackColor = True
        '
        'CopyButton
        '
        Me.CopyButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CopyButton.Image = My.Resources.Resources.CynoZa_Plus_BO_16x16
        Me.CopyButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CopyButton.Location = New System.Drawing.Point(599, 56)
        Me.CopyButton.Name = "bt_cpy_kopiuj"
        Me.CopyButton.Size = New System.Drawing.Size(147, 38)
        Me.CopyButton.TabIndex = 6
        Me.CopyButton.Text = "Kopiuj d&ane"
        Me.CopyButton.UseVisualStyleBackColor = True
        '
        'pb_cpy_pdm_dst
        '
        Me.pb_cpy_pdm_dst.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pb_cpy_pdm_dst.Image = CType(resources.GetObject("pb_cpy_pdm_dst.Image"), System.Drawing.Image)
        Me.pb_cpy_pdm_dst.Location = New System.Drawing.Point(498, 73)
        Me.pb_cpy_pdm_dst.Name = "pb_cpy_pdm_dst"
        Me.pb_cpy_pdm_dst.Size = New System.Drawing.Size(17, 21)
        Me.pb_cpy_pdm_dst.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_cpy_pdm_dst.TabIndex = 35
        Me.pb_cpy_pdm_dst.TabStop = False
        '
        'plus_kopiowanie_ksg
        '
        Me.plus_kopiowanie_ksg.Image = My.Resources.Resources.CynoZa_Plus_32x32
        Me.plus_kopiowanie_ksg.Location = New System.Drawing.Point(5, 5)
        Me.plus_kopiowanie_ksg.Name = "plus_kopiowanie_ksg"
        Me.plus_kopiowanie_ksg.Size = New System.Drawing.Size(32, 32)
        Me.plus_kopiowanie_ksg.TabIndex = 5
        Me.plus_kopiowanie_ksg.TabStop = False
        '
        'lb_KsiegoweOpis
        '
        Me.lb_KsiegoweOpis.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_KsiegoweOpis.AutoSize = True
        Me.lb_KsiegoweOpis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_KsiegoweOpis.Location = New System.Drawing.Point(150, 10)
        Me.lb_KsiegoweOpis.Name = "lb_KsiegoweOpis"
        Me.lb_KsiegoweOpis.Size = New System.Drawing.Size(644, 20)
        Me.lb_KsiegoweOpis.TabIndex = 0
        Me.lb_KsiegoweOpis.Text = "Operacje serwisowe na programach księgowych  Insert GT (Rew/Rach/Grat GT)"
        '
        'TabTestyDane
        '
        Me.TabTestyDane.BackColor = System.Drawing.Color.LightGreen
        Me.TabTestyDane.Controls.Add(Me.tbc7_Panel1)
        Me.TabTestyDane.Controls.Add(Me.tbc7_Panel2)
        Me.TabTestyDane.Location = New System.Drawing.Point(4, 22)
        Me.TabTestyDane.Name = "TabTestyDane"
        Me.TabTestyDane.Size = New System.Drawing.Size(910, 511)
        Me.TabTestyDane.TabIndex = 6
        Me.TabTestyDane.Text = "Testy Danych"
        '
        'tbc7_Panel1
        '
        Me.tbc7_Panel1.Controls.Add(Me.LicenseCountLabel)
        Me.tbc7_Panel1.Controls.Add(Me.Label44)
        Me.tbc7_Panel1.Controls.Add(Me.cmb_pdm5_TestDane)
        Me.tbc7_Panel1.Controls.Add(Me.lb_il_wpisow)
        Me.tbc7_Panel1.Controls.Add(Me.Label46)
        Me.tbc7_Panel1.Controls.Add(Me.Label45)
        Me.tbc7_Panel1.Controls.Add(Me.bt_grid_zoom)
        Me.tbc7_Panel1.Controls.Add(Me.bt_lic_sgt)
        Me.tbc7_Panel1.Controls.Add(Me.bt_test_magazyn)
        Me.tbc7_Panel1.Controls.Add(Me.bt_kto_polaczony_gt)
        Me.tbc7_Panel1.Controls.Add(Me.bt_test_dekr_vat)
        Me.tbc7_Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbc7_Panel1.Location = New System.Drawing.Point(0, 0)
        Me.tbc7_Panel1.Name = "tbc7_Panel1"
        Me.tbc7_Panel1.Size = New System.Drawing.Size(910, 176)
        Me.tbc7_Panel1.TabIndex = 34
        '
        'LicenseCountLabel
        '
        Me.LicenseCountLabel.AutoSize = True
        Me.LicenseCountLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LicenseCountLabel.Location = New System.Drawing.Point(315, 154)
        Me.LicenseCountLabel.Name = "lb_il_Lic"
        Me.LicenseCountLabel.Size = New System.Drawing.Size(158, 16)
        Me.LicenseCountLabel.TabIndex = 33
        Me.LicenseCountLabel.Text = "Zajęte licencje: Subiekt: 0"
        Me.LicenseCountLabel.Visible = False
        '
        'Label44
        '
        Me.Label44.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label44.Location = New System.Drawing.Point(283, 14)
        Me.Label44.Margin = New System.Windows.Forms.Padding(3, 14, 3, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(363, 20)
        Me.Label44.TabIndex = 0
        Me.Label44.Text = "Testy spójności danych na bazach Insert GT"
        '
        'cmb_pdm5_TestDane
        '
        Me.cmb_pdm5_TestDane.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmb_pdm5_TestDane.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm5_TestDane.FormattingEnabled = True
        Me.cmb_pdm5_TestDane.Location = New System.Drawing.Point(176, 55)
        Me.cmb_pdm5_TestDane.Name = "cmb_pdm5_TestDane"
        Me.cmb_pdm5_TestDane.Size = New System.Drawing.Size(610, 21)
        Me.cmb_pdm5_TestDane.TabIndex = 2
        '
        'lb_il_wpisow
        '
        Me.lb_il_wpisow.AutoSize = True
        Me.lb_il_wpisow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_il_wpisow.Location = New System.Drawing.Point(192, 154)
        Me.lb_il_wpisow.Name = "lb_il_wpisow"
        Me.lb_il_wpisow.Size = New System.Drawing.Size(88, 16)
        Me.lb_il_wpisow.TabIndex = 32
        Me.lb_il_wpisow.Text = "Ilość wpisow: "
        Me.lb_il_wpisow.Visible = False
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(3, 156)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(151, 13)
        Me.Label46.TabIndex = 7
        Me.Label46.Text = "Wynik testu (błędy w danych):"
        '
        'Label45
        '
        Me.Label45.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(104, 58)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(66, 13)
        Me.Label45.TabIndex = 1
        Me.Label45.Text = "Podmiot GT:"
        '
        'bt_grid_zoom
        '
        Me.bt_grid_zoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_grid_zoom.Image = CType(resources.GetObject("bt_grid_zoom.Image"), System.Drawing.Image)
        Me.bt_grid_zoom.Location = New System.Drawing.Point(878, 146)
        Me.bt_grid_zoom.Name = "bt_grid_zoom"
        Me.bt_grid_zoom.Size = New System.Drawing.Size(29, 27)
        Me.bt_grid_zoom.TabIndex = 31
        Me.bt_grid_zoom.UseVisualStyleBackColor = True
        '
        'bt_lic_sgt
        '
        Me.bt_lic_sgt.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.bt_lic_sgt.Location = New System.Drawing.Point(637, 92)
        Me.bt_lic_sgt.Name = "bt_lic_sgt"
        Me.bt_lic_sgt.Size = New System.Drawing.Size(149, 39)
        Me.bt_lic_sgt.TabIndex = 6
        Me.bt_lic_sgt.Text = "Kto wykorzystuje licencje Subiekta GT/Gestora GT"
        Me.bt_lic_sgt.UseVisualStyleBackColor = True
        '
        'bt_test_magazyn
        '
        Me.bt_test_magazyn.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.bt_test_magazyn.Location = New System.Drawing.Point(107, 92)
        Me.bt_test_magazyn.Name = "bt_test_magazyn"
        Me.bt_test_magazyn.Size = New System.Drawing.Size(149, 39)
        Me.bt_test_magazyn.TabIndex = 3
        Me.bt_test_magazyn.Text = "Sprawdzenie stanu magazynów w Subiekcie GT"
        Me.bt_test_magazyn.UseVisualStyleBackColor = True
        '
        'bt_kto_polaczony_gt
        '
        Me.bt_kto_polaczony_gt.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.bt_kto_polaczony_gt.Location = New System.Drawing.Point(463, 92)
        Me.bt_kto_polaczony_gt.Name = "bt_kto_polaczony_gt"
        Me.bt_kto_polaczony_gt.Size = New System.Drawing.Size(149, 39)
        Me.bt_kto_polaczony_gt.TabIndex = 5
        Me.bt_kto_polaczony_gt.Text = "Sprawdzenie kto jest połączony z bazą GT"
        Me.bt_kto_polaczony_gt.UseVisualStyleBackColor = True
        '
        'bt_test_dekr_vat
        '
        Me.bt_test_dekr_vat.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.bt_test_dekr_vat.Location = New System.Drawing.Point(287, 92)
        Me.bt_test_dekr_vat.Name = "bt_test_dekr_vat"
        Me.bt_test_dekr_vat.Size = New System.Drawing.Size(149, 39)
        Me.bt_test_dekr_vat.TabIndex = 4
        Me.bt_test_dekr_vat.Text = "Sprawdzenie powiązań dekretów Rewizora GT"
        Me.bt_test_dekr_vat.UseVisualStyleBackColor = True
        '
        'tbc7_Panel2
        '
        Me.tbc7_Panel2.Controls.Add(Me.grid_test)
        Me.tbc7_Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbc7_Panel2.Location = New System.Drawing.Point(0, 0)
        Me.tbc7_Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.tbc7_Panel2.Name = "tbc7_Panel2"
        Me.tbc7_Panel2.Size = New System.Drawing.Size(910, 511)
        Me.tbc7_Panel2.TabIndex = 33
        '
        'grid_test
        '
        Me.grid_test.AllowUserToAddRows = False
        Me.grid_test.AllowUserToDeleteRows = False
        Me.grid_test.AllowUserToOrderColumns = True
        Me.grid_test.AllowUserToResizeColumns = False
        Me.grid_test.AllowUserToResizeRows = False
        Me.grid_test.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_test.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_test.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_test.ContextMenuStrip = Me.Testy_GT_Contex
        Me.grid_test.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grid_test.GridColor = System.Drawing.SystemColors.Control
        Me.grid_test.Location = New System.Drawing.Point(2, 179)
        Me.grid_test.MultiSelect = False
        Me.grid_test.Name = "grid_test"
        Me.grid_test.ReadOnly = True
        Me.grid_test.RowHeadersVisible = False
        Me.grid_test.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_test.ShowEditingIcon = False
        Me.grid_test.Size = New System.Drawing.Size(907, 329)
        Me.grid_test.TabIndex = 8
        '
        'Testy_GT_Contex
        '
        Me.Testy_GT_Contex.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Testy_gt_kopiuj})
        Me.Testy_GT_Contex.Name = "Testy_GT_Contex"
        Me.Testy_GT_Contex.Size = New System.Drawing.Size(143, 26)
        '
        'Testy_gt_kopiuj
        '
        Me.Testy_gt_kopiuj.Name = "Testy_gt_kopiuj"
        Me.Testy_gt_kopiuj.Size = New System.Drawing.Size(142, 22)
        Me.Testy_gt_kopiuj.Text = "&Kopiuj wynik"
        '
        'TabInneOperacje
        '
        Me.TabInneOperacje.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TabInneOperacje.Controls.Add(Me.lb_OperacjeSerwisowe)
        Me.TabInneOperacje.Controls.Add(Me.tbc2)
        Me.TabInneOperacje.Location = New System.Drawing.Point(4, 22)
        Me.TabInneOperacje.Name = "TabInneOperacje"
        Me.TabInneOperacje.Padding = New System.Windows.Forms.Padding(3)
        Me.TabInneOperacje.Size = New System.Drawing.Size(910, 511)
        Me.TabInneOperacje.TabIndex = 7
        Me.TabInneOperacje.Text = "Inne Operacje"
        '
        'lb_OperacjeSerwisowe
        '
        Me.lb_OperacjeSerwisowe.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_OperacjeSerwisowe.AutoSize = True
        Me.lb_OperacjeSerwisowe.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_OperacjeSerwisowe.Location = New System.Drawing.Point(268, 7)
        Me.lb_OperacjeSerwisowe.Name = "lb_OperacjeSerwisowe"
        Me.lb_OperacjeSerwisowe.Size = New System.Drawing.Size(337, 20)
        Me.lb_OperacjeSerwisowe.TabIndex = 1
        Me.lb_OperacjeSerwisowe.Text = "Operacje serwisowe na bazach Insert GT"
        '
        'tbc2
        '
        Me.tbc2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbc2.Controls.Add(Me.TabTerminator)
        Me.tbc2.Controls.Add(Me.TabDaneEPP)
        Me.tbc2.Controls.Add(Me.TabSkrypty)
        Me.tbc2.Controls.Add(Me.TabInsMail)
        Me.tbc2.Controls.Add(Me.TabAktualizacje)
        Me.tbc2.Controls.Add(Me.TabSkutekMag)
        Me.tbc2.Controls.Add(Me.TabGTExtProp)
        Me.tbc2.Location = New System.Drawing.Point(3, 40)
        Me.tbc2.Multiline = True
        Me.tbc2.Name = "tbc2"
        Me.tbc2.SelectedIndex = 0
        Me.tbc2.Size = New System.Drawing.Size(901, 468)
        Me.tbc2.TabIndex = 0
        '
        'TabTerminator
        '
        Me.TabTerminator.BackColor = System.Drawing.Color.LightYellow
        Me.TabTerminator.Controls.Add(Me.PictureBox5)
        Me.TabTerminator.Controls.Add(Me.PictureBox4)
        Me.TabTerminator.Controls.Add(Me.ch_term_PominInstynkt)
        Me.TabTerminator.Controls.Add(Me.lb_term_TowarySGT_Pozostaw)
        Me.TabTerminator.Controls.Add(Me.lk_term_TowarySGT_PozostawUsunPoz)
        Me.TabTerminator.Controls.Add(Me.plus_pb_term_komaktuj)
        Me.TabTerminator.Controls.Add(Me.ch_term_KompaktujWtrakcie)
        Me.TabTerminator.Controls.Add(Me.lk_term_TowarySGT_PozostawGCWybierz)
        Me.TabTerminator.Controls.Add(Me.lk_term_TowarySGT_PozostawGrupCech)
        Me.TabTerminator.Controls.Add(Me.ch_term_TowarySGT_Pozostaw)
        Me.TabTerminator.Controls.Add(Me.lk_term_FirmySGT_PozostawGCWybierz)
        Me.TabTerminator.Controls.Add(Me.lk_term_FirmySGT_PozostawGrupCech)
        Me.TabTerminator.Controls.Add(Me.lb_term_FirmySGT_Pozostaw)
        Me.TabTerminator.Controls.Add(Me.lk_term_FirmySGT_PozostawUsnPoz)
        Me.TabTerminator.Controls.Add(Me.ch_term_FirmySGT_Pozostaw)
        Me.TabTerminator.Controls.Add(Me.lk_term_DeklaracjeKsg)
        Me.TabTerminator.Controls.Add(Me.ch_term_DeklaracjeKsg)
        Me.TabTerminator.Controls.Add(Me.plus_pb_deklksg)
        Me.TabTerminator.Controls.Add(Me.plus_pb_term_pw)
        Me.TabTerminator.Controls.Add(Me.ch_term_SferaPW)
        Me.TabTerminator.Controls.Add(Me.ch_term_insident)
        Me.TabTerminator.Controls.Add(Me.dt_term_DataZK)
        Me.TabTerminator.Controls.Add(Me.PictureBox3)
        Me.TabTerminator.Controls.Add(Me.PictureBox2)
        Me.TabTerminator.Controls.Add(Me.ch_term_ZK)
        Me.TabTerminator.Controls.Add(Me.ch_term_FZal)
        Me.TabTerminator.Controls.Add(Me.ch_term_centrala)
        Me.TabTerminator.Controls.Add(Me.lk_term_NumStart)
        Me.TabTerminator.Controls.Add(Me.ch_term_NumStart)
        Me.TabTerminator.Controls.Add(Me.ch_term_GGT_Slowniki)
        Me.TabTerminator.Controls.Add(Me.plus_pb_term2)
        Me.TabTerminator.Controls.Add(Me.plus_pb_term1)
        Me.TabTerminator.Controls.Add(Me.rb_term_GGT_Full)
        Me.TabTerminator.Controls.Add(Me.rb_term_GGT_Kadry)
        Me.TabTerminator.Controls.Add(Me.num_term_podziel)
        Me.TabTerminator.Controls.Add(Me.ch_term_podziel)
        Me.TabTerminator.Controls.Add(Me.ch_term_Gratyf)
        Me.TabTerminator.Controls.Add(Me.lb_Vendero)
        Me.TabTerminator.Controls.Add(Me.ch_term_urzFiskal)
        Me.TabTerminator.Controls.Add(Me.ch_term_gestor_szanse)
        Me.TabTerminator.Controls.Add(Me.bt_terminator_wykonaj)
        Me.TabTerminator.Controls.Add(Me.tx_terminator_przegladaj)
        Me.TabTerminator.Controls.Add(Me.tx_term_Folder)
        Me.TabTerminator.Controls.Add(Me.lb_term_path)
        Me.TabTerminator.Controls.Add(Me.lb_Gestor)
        Me.TabTerminator.Controls.Add(Me.lb_RewGT)
        Me.TabTerminator.Controls.Add(Me.lb_GratGT)
        Me.TabTerminator.Controls.Add(Me.lb_RachGT)
        Me.TabTerminator.Controls.Add(Me.lb_SubGT)
        Me.TabTerminator.Controls.Add(Me.dt_term_DataRem)
        Me.TabTerminator.Controls.Add(Me.lb_Data)
        Me.TabTerminator.Controls.Add(Me.ch_term_rem)
        Me.TabTerminator.Controls.Add(Me.ch_term_nal)
        Me.TabTerminator.Controls.Add(Me.ch_term_FirmySGT)
        Me.TabTerminator.Controls.Add(Me.ch_term_TowarySGT)
        Me.TabTerminator.Controls.Add(Me.ch_term_DokSGT)
        Me.TabTerminator.Controls.Add(Me.bt_terminator_powieksz)
        Me.TabTerminator.Controls.Add(Me.grid_terminator)
        Me.TabTerminator.Controls.Add(Me.Label56)
        Me.TabTerminator.Controls.Add(Me.Label58)
        Me.TabTerminator.Controls.Add(Me.cmb_pdm6_terminator)
        Me.TabTerminator.Location = New System.Drawing.Point(4, 22)
        Me.TabTerminator.Name = "TabTerminator"
        Me.TabTerminator.Padding = New System.Windows.Forms.Padding(3)
        Me.TabTerminator.Size = New System.Drawing.Size(893, 442)
        Me.TabTerminator.TabIndex = 0
        Me.TabTerminator.Text = "Terminator"
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox5.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox5.Location = New System.Drawing.Point(307, 129)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox5.TabIndex = 53
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox4.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox4.Location = New System.Drawing.Point(2, 170)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox4.TabIndex = 52
        Me.PictureBox4.TabStop = False
        '
        'ch_term_PominInstynkt
        '
        Me.ch_term_PominInstynkt.AutoSize = True
        Me.ch_term_PominInstynkt.Location = New System.Drawing.Point(408, 215)
        Me.ch_term_PominInstynkt.Name = "ch_term_PominInstynkt"
        Me.ch_term_PominInstynkt.Size = New System.Drawing.Size(362, 17)
        Me.ch_term_PominInstynkt.TabIndex = 47
        Me.ch_term_PominInstynkt.Text = "Pomiń odbudowę Instyntku (towary/firmy). Można zrobić ręcznie później"
        Me.ch_term_PominInstynkt.UseVisualStyleBackColor = True
        Me.ch_term_PominInstynkt.Visible = False
        '
        'lb_term_TowarySGT_Pozostaw
        '
        Me.lb_term_TowarySGT_Pozostaw.AutoSize = True
        Me.lb_term_TowarySGT_Pozostaw.Enabled = False
        Me.lb_term_TowarySGT_Pozostaw.Location = New System.Drawing.Point(157, 130)
        Me.lb_term_TowarySGT_Pozostaw.Name = "lb_term_TowarySGT_Pozostaw"
        Me.lb_term_TowarySGT_Pozostaw.Size = New System.Drawing.Size(46, 13)
        Me.lb_term_TowarySGT_Pozostaw.TabIndex = 16
        Me.lb_term_TowarySGT_Pozostaw.Text = "towary z"
        '
        'lk_term_TowarySGT_PozostawUsunPoz
        '
        Me.lk_term_TowarySGT_PozostawUsunPoz.AutoSize = True
        Me.lk_term_TowarySGT_PozostawUsunPoz.Enabled = False
        Me.lk_term_TowarySGT_PozostawUsunPoz.LinkColor = System.Drawing.Color.Black
        Me.lk_term_TowarySGT_PozostawUsunPoz.Location = New System.Drawing.Point(108, 130)
        Me.lk_term_TowarySGT_PozostawUsunPoz.MaximumSize = New System.Drawing.Size(183, 0)
        Me.lk_term_TowarySGT_PozostawUsunPoz.Name = "lk_term_TowarySGT_PozostawUsunPoz"
        Me.lk_term_TowarySGT_PozostawUsunPoz.Size = New System.Drawing.Size(45, 13)
        Me.lk_term_TowarySGT_PozostawUsunPoz.TabIndex = 15
        Me.lk_term_TowarySGT_PozostawUsunPoz.TabStop = True
        Me.lk_term_TowarySGT_PozostawUsunPoz.Text = "Wybierz"
        '
        'plus_pb_term_komaktuj
        '
        Me.plus_pb_term_komaktuj.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_term_komaktuj.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_term_komaktuj.Location = New System.Drawing.Point(386, 194)
        Me.plus_pb_term_komaktuj.Name = "plus_pb_term_komaktuj"
        Me.plus_pb_term_komaktuj.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_term_komaktuj.TabIndex = 49
        Me.plus_pb_term_komaktuj.TabStop = False
        '
        'ch_term_KompaktujWtrakcie
        '
        Me.ch_term_KompaktujWtrakcie.AutoSize = True
        Me.ch_term_KompaktujWtrakcie.Location = New System.Drawing.Point(408, 194)
        Me.ch_term_KompaktujWtrakcie.Name = "ch_term_KompaktujWtrakcie"
        Me.ch_term_KompaktujWtrakcie.Size = New System.Drawing.Size(378, 17)
        Me.ch_term_KompaktujWtrakcie.TabIndex = 46
        Me.ch_term_KompaktujWtrakcie.Text = "Kompaktuj bazę w trakcie usuwania (jak mało miejsca lub ograniczony log)"
        Me.ch_term_KompaktujWtrakcie.UseVisualStyleBackColor = True
        '
        'lk_term_TowarySGT_PozostawGCWybierz
        '
        Me.lk_term_TowarySGT_PozostawGCWybierz.AutoSize = True
        Me.lk_term_TowarySGT_PozostawGCWybierz.Enabled = False
        Me.lk_term_TowarySGT_PozostawGCWybierz.LinkColor = System.Drawing.Color.Black
        Me.lk_term_TowarySGT_PozostawGCWybierz.Location = New System.Drawing.Point(256, 130)
        Me.lk_term_TowarySGT_PozostawGCWybierz.MaximumSize = New System.Drawing.Size(165, 0)
        Me.lk_term_TowarySGT_PozostawGCWybierz.Name = "lk_term_TowarySGT_PozostawGCWybierz"
        Me.lk_term_TowarySGT_PozostawGCWybierz.Size = New System.Drawing.Size(45, 13)
        Me.lk_term_TowarySGT_PozostawGCWybierz.TabIndex = 18
        Me.lk_term_TowarySGT_PozostawGCWybierz.TabStop = True
        Me.lk_term_TowarySGT_PozostawGCWybierz.Text = "Wybierz"
        '
        'lk_term_TowarySGT_PozostawGrupCech
        '
        Me.lk_term_TowarySGT_PozostawGrupCech.AutoSize = True
        Me.lk_term_TowarySGT_PozostawGrupCech.Enabled = False
        Me.lk_term_TowarySGT_PozostawGrupCech.LinkColor = System.Drawing.Color.Black
        Me.lk_term_TowarySGT_PozostawGrupCech.Location = New System.Drawing.Point(205, 130)
        Me.lk_term_TowarySGT_PozostawGrupCech.MaximumSize = New System.Drawing.Size(183, 0)
        Me.lk_term_TowarySGT_PozostawGrupCech.Name = "lk_term_TowarySGT_PozostawGrupCech"
        Me.lk_term_TowarySGT_PozostawGrupCech.Size = New System.Drawing.Size(45, 13)
        Me.lk_term_TowarySGT_PozostawGrupCech.TabIndex = 17
        Me.lk_term_TowarySGT_PozostawGrupCech.TabStop = True
        Me.lk_term_TowarySGT_PozostawGrupCech.Text = "Wybierz"
        '
        'ch_term_TowarySGT_Pozostaw
        '
        Me.ch_term_TowarySGT_Pozostaw.AutoSize = True
        Me.ch_term_TowarySGT_Pozostaw.Enabled = False
        Me.ch_term_TowarySGT_Pozostaw.Location = New System.Drawing.Point(91, 129)
        Me.ch_term_TowarySGT_Pozostaw.Name = "ch_term_TowarySGT_Pozostaw"
        Me.ch_term_TowarySGT_Pozostaw.Size = New System.Drawing.Size(15, 14)
        Me.ch_term_TowarySGT_Pozostaw.TabIndex = 14
        Me.ch_term_TowarySGT_Pozostaw.UseVisualStyleBackColor = True
        '
        'lk_term_FirmySGT_PozostawGCWybierz
        '
        Me.lk_term_FirmySGT_PozostawGCWybierz.AutoSize = True
        Me.lk_term_FirmySGT_PozostawGCWybierz.Enabled = False
        Me.lk_term_FirmySGT_PozostawGCWybierz.LinkColor = System.Drawing.Color.Black
        Me.lk_term_FirmySGT_PozostawGCWybierz.Location = New System.Drawing.Point(230, 174)
        Me.lk_term_FirmySGT_PozostawGCWybierz.MaximumSize = New System.Drawing.Size(174, 0)
        Me.lk_term_FirmySGT_PozostawGCWybierz.Name = "lk_term_FirmySGT_PozostawGCWybierz"
        Me.lk_term_FirmySGT_PozostawGCWybierz.Size = New System.Drawing.Size(45, 13)
        Me.lk_term_FirmySGT_PozostawGCWybierz.TabIndex = 24
        Me.lk_term_FirmySGT_PozostawGCWybierz.TabStop = True
        Me.lk_term_FirmySGT_PozostawGCWybierz.Text = "Wybierz"
        '
        'lk_term_FirmySGT_PozostawGrupCech
        '
        Me.lk_term_FirmySGT_PozostawGrupCech.AutoSize = True
        Me.lk_term_FirmySGT_PozostawGrupCech.Enabled = False
        Me.lk_term_FirmySGT_PozostawGrupCech.LinkColor = System.Drawing.Color.Black
        Me.lk_term_FirmySGT_PozostawGrupCech.Location = New System.Drawing.Point(183, 173)
        Me.lk_term_FirmySGT_PozostawGrupCech.MaximumSize = New System.Drawing.Size(183, 0)
        Me.lk_term_FirmySGT_PozostawGrupCech.Name = "lk_term_FirmySGT_PozostawGrupCech"
        Me.lk_term_FirmySGT_PozostawGrupCech.Size = New System.Drawing.Size(45, 13)
        Me.lk_term_FirmySGT_PozostawGrupCech.TabIndex = 23
        Me.lk_term_FirmySGT_PozostawGrupCech.TabStop = True
        Me.lk_term_FirmySGT_PozostawGrupCech.Text = "Wybierz"
        '
        'lb_term_FirmySGT_Pozostaw
        '
        Me.lb_term_FirmySGT_Pozostaw.AutoSize = True
        Me.lb_term_FirmySGT_Pozostaw.Enabled = False
        Me.lb_term_FirmySGT_Pozostaw.Location = New System.Drawing.Point(105, 173)
        Me.lb_term_FirmySGT_Pozostaw.Name = "lb_term_FirmySGT_Pozostaw"
        Me.lb_term_FirmySGT_Pozostaw.Size = New System.Drawing.Size(80, 13)
        Me.lb_term_FirmySGT_Pozostaw.TabIndex = 22
        Me.lb_term_FirmySGT_Pozostaw.Text = "kontrahentów z"
        '
        'lk_term_FirmySGT_PozostawUsnPoz
        '
        Me.lk_term_FirmySGT_PozostawUsnPoz.AutoSize = True
        Me.lk_term_FirmySGT_PozostawUsnPoz.Enabled = False
        Me.lk_term_FirmySGT_PozostawUsnPoz.LinkColor = System.Drawing.Color.Black
        Me.lk_term_FirmySGT_PozostawUsnPoz.Location = New System.Drawing.Point(54, 173)
        Me.lk_term_FirmySGT_PozostawUsnPoz.MaximumSize = New System.Drawing.Size(183, 0)
        Me.lk_term_FirmySGT_PozostawUsnPoz.Name = "lk_term_FirmySGT_PozostawUsnPoz"
        Me.lk_term_FirmySGT_PozostawUsnPoz.Size = New System.Drawing.Size(45, 13)
        Me.lk_term_FirmySGT_PozostawUsnPoz.TabIndex = 21
        Me.lk_term_FirmySGT_PozostawUsnPoz.TabStop = True
        Me.lk_term_FirmySGT_PozostawUsnPoz.Text = "Wybierz"
        '
        'ch_term_FirmySGT_Pozostaw
        '
        Me.ch_term_FirmySGT_Pozostaw.AutoSize = True
        Me.ch_term_FirmySGT_Pozostaw.Enabled = False
        Me.ch_term_FirmySGT_Pozostaw.Location = New System.Drawing.Point(33, 173)
        Me.ch_term_FirmySGT_Pozostaw.Name = "ch_term_FirmySGT_Pozostaw"
        Me.ch_term_FirmySGT_Pozostaw.Size = New System.Drawing.Size(15, 14)
        Me.ch_term_FirmySGT_Pozostaw.TabIndex = 20
        Me.ch_term_FirmySGT_Pozostaw.UseVisualStyleBackColor = True
        '
        'lk_term_DeklaracjeKsg
        '
        Me.lk_term_DeklaracjeKsg.AutoSize = True
        Me.lk_term_DeklaracjeKsg.LinkColor = System.Drawing.Color.Black
        Me.lk_term_DeklaracjeKsg.Location = New System.Drawing.Point(176, 195)
        Me.lk_term_DeklaracjeKsg.MaximumSize = New System.Drawing.Size(183, 0)
        Me.lk_term_DeklaracjeKsg.Name = "lk_term_DeklaracjeKsg"
        Me.lk_term_DeklaracjeKsg.Size = New System.Drawing.Size(92, 13)
        Me.lk_term_DeklaracjeKsg.TabIndex = 26
        Me.lk_term_DeklaracjeKsg.TabStop = True
        Me.lk_term_DeklaracjeKsg.Text = "Wybierz Programy"
        '
        'ch_term_DeklaracjeKsg
        '
        Me.ch_term_DeklaracjeKsg.AutoSize = True
        Me.ch_term_DeklaracjeKsg.Location = New System.Drawing.Point(24, 194)
        Me.ch_term_DeklaracjeKsg.Name = "ch_term_DeklaracjeKsg"
        Me.ch_term_DeklaracjeKsg.Size = New System.Drawing.Size(146, 17)
        Me.ch_term_DeklaracjeKsg.TabIndex = 25
        Me.ch_term_DeklaracjeKsg.Text = "Deklaracje z programów: "
        Me.ch_term_DeklaracjeKsg.UseVisualStyleBackColor = True
        '
        'plus_pb_deklksg
        '
        Me.plus_pb_deklksg.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_deklksg.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_deklksg.Location = New System.Drawing.Point(2, 194)
        Me.plus_pb_deklksg.Name = "plus_pb_deklksg"
        Me.plus_pb_deklksg.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_deklksg.TabIndex = 39
        Me.plus_pb_deklksg.TabStop = False
        '
        'plus_pb_term_pw
        '
        Me.plus_pb_term_pw.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_term_pw.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.plus_pb_term_pw.Location = New System.Drawing.Point(429, 152)
        Me.plus_pb_term_pw.Name = "plus_pb_term_pw"
        Me.plus_pb_term_pw.Size = New System.Drawing.Size(16, 16)
        Me.plus_pb_term_pw.TabIndex = 38
        Me.plus_pb_term_pw.TabStop = False
        '
        'ch_term_SferaPW
        '
        Me.ch_term_SferaPW.AutoSize = True
        Me.ch_term_SferaPW.Enabled = False
        Me.ch_term_SferaPW.Location = New System.Drawing.Point(452, 152)
        Me.ch_term_SferaPW.Name = "ch_term_SferaPW"
        Me.ch_term_SferaPW.Size = New System.Drawing.Size(423, 17)
        Me.ch_term_SferaPW.TabIndex = 44
        Me.ch_term_SferaPW.Text = "Stwórz dokumenty PW Remanentu (wymagana Sfera) + Kod Dostawy/Termin wazn."
        Me.ch_term_SferaPW.UseVisualStyleBackColor = True
        '
        'ch_term_insident
        '
        Me.ch_term_insident.AutoSize = True
        Me.ch_term_insident.Location = New System.Drawing.Point(408, 175)
        Me.ch_term_insident.Name = "ch_term_insident"
        Me.ch_term_insident.Size = New System.Drawing.Size(412, 17)
        Me.ch_term_insident.TabIndex = 45
        Me.ch_term_insident.Text = "Nie resetuj Identyfikatorów tabel, pozostaw istniejące (ins_ident) - NIE ZALECANE" & _
    ""
        Me.ch_term_insident.UseVisualStyleBackColor = True
        '
        'dt_term_DataZK
        '
        Me.dt_term_DataZK.CustomFormat = "yyyy-MM-dd"
        Me.dt_term_DataZK.Enabled = False
        Me.dt_term_DataZK.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt_term_DataZK.Location = New System.Drawing.Point(279, 79)
        Me.dt_term_DataZK.Name = "dt_term_DataZK"
        Me.dt_term_DataZK.Size = New System.Drawing.Size(90, 20)
        Me.dt_term_DataZK.TabIndex = 11
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox3.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox3.Location = New System.Drawing.Point(4, 83)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox3.TabIndex = 36
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox2.InitialImage = My.Resources.Resources.CynoZa_Plus_16x16
        Me.PictureBox2.Location = New System.Drawing.Point(4, 60)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox2.TabIndex = 35
        Me.PictureBox2.TabStop = False
        '
        'ch_term_ZK
        '
        Me.ch_term_ZK.AutoSize = True
        Me.ch_term_ZK.Enabled = False
        Me.ch_term_ZK.Location = New System.Drawing.Point(33, 82)
        Me.ch_term_ZK.Name = "ch_term_ZK"
        Me.ch_term_ZK.Size = New System.Drawing.Size(242, 17)
        Me.ch_term_ZK.TabIndex = 10
        Me.ch_term_ZK.Text = "Pozostaw niezrealizowane ZK/ZD nowsze niż"
        Me.ch_term_ZK.UseVisualStyleBackColor = True
        '
        'ch_term_FZal
        '
        Me.ch_term_FZal.AutoSize = True
        Me.ch_term_FZal.Enabled = False
        Me.ch_term_FZal.Location = New System.Drawing.Point(33, 60)
        Me.ch_term_FZal.Name = "ch_term_FZal"
        Me.ch_term_FZal.Size = New System.Drawing.Size(303, 17)
        Me.ch_term_FZal.TabIndex = 9
        Me.ch_term_FZal.Text = "Pozostaw otwarte/niezakończone faktury zaliczkowe + ZK"
        Me.ch_term_FZal.UseVisualStyleBackColor = True
        '
        'ch_term_centrala
        '
        Me.ch_term_centrala.AutoSize = True
        Me.ch_term_centrala.Enabled = False
        Me.ch_term_centrala.Location = New System.Drawing.Point(690, 108)
        Me.ch_term_centrala.Name = "ch_term_centrala"
        Me.ch_term_centrala.Size = New System.Drawing.Size(151, 17)
        Me.ch_term_centrala.TabIndex = 40
        Me.ch_term_centrala.Text = "Generuj EPP jako centrala"
        Me.ch_term_centrala.UseVisualStyleBackColor = True
        '
        'lk_term_NumStart
        '
        Me.lk_term_NumStart.AutoSize = True
        Me.lk_term_NumStart.Enabled = False
        Me.lk_term_NumStart.LinkColor = System.Drawing.Color.Black
        Me.lk_term_NumStart.Location = New System.Drawing.Point(620, 40)
        Me.lk_term_NumStart.Name = "lk_term_NumStart"
        Me.lk_term_NumStart.Size = New System.Drawing.Size(68, 13)
        Me.lk_term_NumStart.TabIndex = 33
        Me.lk_term_NumStart.TabStop = True
        Me.lk_term_NumStart.Text = "Wybierz Rok"
        '
        'ch_term_NumStart
        '
        Me.ch_term_NumStart.AutoSize = True
        Me.ch_term_NumStart.Enabled = False
        Me.ch_term_NumStart.Location = New System.Drawing.Point(408, 39)
        Me.ch_term_NumStart.Name = "ch_term_NumStart"
    End Sub

End Class
