Partial Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        '
        'cmb_pdm2_lb
        '
        Me.cmb_pdm2_lb.AutoSize = True
        Me.cmb_pdm2_lb.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmb_pdm2_lb.Location = New System.Drawing.Point(193, 67)
        Me.cmb_pdm2_lb.Name = "cmb_pdm2_lb"
        Me.cmb_pdm2_lb.Size = New System.Drawing.Size(52, 12)
        Me.cmb_pdm2_lb.TabIndex = 4
        Me.cmb_pdm2_lb.Text = "Wybrano: 0"
        '
        'Label20
        '
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label20.Location = New System.Drawing.Point(50, 264)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(109, 13)
        Me.Label20.TabIndex = 17
        Me.Label20.Text = "Wersja podmiotu: "
        '
        'p1_kdr
        '
        Me.p1_kdr.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p1_kdr.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p1_kdr.Location = New System.Drawing.Point(162, 211)
        Me.p1_kdr.Name = "p1_kdr"
        Me.p1_kdr.ReadOnly = True
        Me.p1_kdr.Size = New System.Drawing.Size(193, 20)
        Me.p1_kdr.TabIndex = 14
        '
        'p1_sgt
        '
        Me.p1_sgt.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p1_sgt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p1_sgt.Location = New System.Drawing.Point(162, 161)
        Me.p1_sgt.Name = "p1_sgt"
        Me.p1_sgt.ReadOnly = True
        Me.p1_sgt.Size = New System.Drawing.Size(193, 20)
        Me.p1_sgt.TabIndex = 10
        '
        'p1_ksg
        '
        Me.p1_ksg.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p1_ksg.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p1_ksg.Location = New System.Drawing.Point(162, 186)
        Me.p1_ksg.Name = "p1_ksg"
        Me.p1_ksg.ReadOnly = True
        Me.p1_ksg.Size = New System.Drawing.Size(193, 20)
        Me.p1_ksg.TabIndex = 12
        '
        'p1_wer
        '
        Me.p1_wer.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p1_wer.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p1_wer.Location = New System.Drawing.Point(162, 261)
        Me.p1_wer.Name = "p1_wer"
        Me.p1_wer.ReadOnly = True
        Me.p1_wer.Size = New System.Drawing.Size(193, 20)
        Me.p1_wer.TabIndex = 18
        '
        'p1_crm
        '
        Me.p1_crm.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p1_crm.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p1_crm.Location = New System.Drawing.Point(162, 236)
        Me.p1_crm.Name = "p1_crm"
        Me.p1_crm.ReadOnly = True
        Me.p1_crm.Size = New System.Drawing.Size(193, 20)
        Me.p1_crm.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label8.Location = New System.Drawing.Point(79, 12)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(297, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Podmiot z którego bierzemy nową licencję"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(27, 46)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Podmiot GT:"
        '
        'p2_wer
        '
        Me.p2_wer.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p2_wer.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p2_wer.Location = New System.Drawing.Point(184, 257)
        Me.p2_wer.Name = "p2_wer"
        Me.p2_wer.ReadOnly = True
        Me.p2_wer.Size = New System.Drawing.Size(193, 20)
        Me.p2_wer.TabIndex = 12
        '
        'cmb_pdm3_licSrc
        '
        Me.cmb_pdm3_licSrc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_pdm3_licSrc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm3_licSrc.FormattingEnabled = True
        Me.cmb_pdm3_licSrc.Location = New System.Drawing.Point(99, 43)
        Me.cmb_pdm3_licSrc.Name = "cmb_pdm3_licSrc"
        Me.cmb_pdm3_licSrc.Size = New System.Drawing.Size(317, 21)
        Me.cmb_pdm3_licSrc.TabIndex = 2
        '
        'p2_crm
        '
        Me.p2_crm.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p2_crm.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p2_crm.Location = New System.Drawing.Point(184, 232)
        Me.p2_crm.Name = "p2_crm"
        Me.p2_crm.ReadOnly = True
        Me.p2_crm.Size = New System.Drawing.Size(193, 20)
        Me.p2_crm.TabIndex = 10
        '
        'p2_kdr
        '
        Me.p2_kdr.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p2_kdr.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p2_kdr.Location = New System.Drawing.Point(184, 207)
        Me.p2_kdr.Name = "p2_kdr"
        Me.p2_kdr.ReadOnly = True
        Me.p2_kdr.Size = New System.Drawing.Size(193, 20)
        Me.p2_kdr.TabIndex = 8
        '
        'Label21
        '
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label21.Location = New System.Drawing.Point(68, 260)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(109, 13)
        Me.Label21.TabIndex = 11
        Me.Label21.Text = "Wersja podmiotu: "
        '
        'p2_ksg
        '
        Me.p2_ksg.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p2_ksg.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p2_ksg.Location = New System.Drawing.Point(184, 182)
        Me.p2_ksg.Name = "p2_ksg"
        Me.p2_ksg.ReadOnly = True
        Me.p2_ksg.Size = New System.Drawing.Size(193, 20)
        Me.p2_ksg.TabIndex = 6
        '
        'Label22
        '
        Me.Label22.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label22.Location = New System.Drawing.Point(69, 235)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(42, 13)
        Me.Label22.TabIndex = 9
        Me.Label22.Text = "CRM: "
        '
        'p2_Sgt
        '
        Me.p2_Sgt.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.p2_Sgt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.p2_Sgt.Location = New System.Drawing.Point(184, 157)
        Me.p2_Sgt.Name = "p2_Sgt"
        Me.p2_Sgt.ReadOnly = True
        Me.p2_Sgt.Size = New System.Drawing.Size(193, 20)
        Me.p2_Sgt.TabIndex = 4
        '
        'Label23
        '
        Me.Label23.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label23.Location = New System.Drawing.Point(69, 185)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(82, 13)
        Me.Label23.TabIndex = 5
        Me.Label23.Text = "Księgowość: "
        '
        'Label25
        '
        Me.Label25.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label25.Location = New System.Drawing.Point(69, 160)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(79, 13)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = "Subiekt GT: "
        '
        'Label24
        '
        Me.Label24.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label24.Location = New System.Drawing.Point(69, 210)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(47, 13)
        Me.Label24.TabIndex = 7
        Me.Label24.Text = "Kadry: "
        '
        'cmb_pdm_lic_BiuroRach
        '
        Me.cmb_pdm_lic_BiuroRach.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmb_pdm_lic_BiuroRach.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm_lic_BiuroRach.FormattingEnabled = True
        Me.cmb_pdm_lic_BiuroRach.Items.AddRange(New Object() {"Podmień tylko informację o licencji, NIE AKTUALIZUJE informacji o uruchomionych programach", "Podmienia informację o licencji i dane biura rachunkowego, NIE AKTUALIZUJE informacji o uruchomionych programach"})
        Me.cmb_pdm_lic_BiuroRach.Location = New System.Drawing.Point(123, 350)
        Me.cmb_pdm_lic_BiuroRach.Name = "cmb_pdm_lic_BiuroRach"
        Me.cmb_pdm_lic_BiuroRach.Size = New System.Drawing.Size(613, 21)
        Me.cmb_pdm_lic_BiuroRach.TabIndex = 2
        '
        'Label27
        '
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.Red
        Me.Label27.Location = New System.Drawing.Point(41, 316)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(780, 24)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "Pamiętaj o wykonaniu archiwizacji podmiotu, w którym jest podmieniana licencja !!" & _
            "!"
        '
        'lb_Lic_Reset
        '
        Me.lb_Lic_Reset.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_Lic_Reset.AutoSize = True
        Me.lb_Lic_Reset.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Lic_Reset.Location = New System.Drawing.Point(335, 15)
        Me.lb_Lic_Reset.Name = "lb_Lic_Reset"
        Me.lb_Lic_Reset.Size = New System.Drawing.Size(228, 20)
        Me.lb_Lic_Reset.TabIndex = 0
        Me.lb_Lic_Reset.Text = "Podmiana licnecji Insert GT"
        '
        'bt_lic_PodmienLic
        '
        Me.bt_lic_PodmienLic.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_lic_PodmienLic.Image = Global.CynoZa.My.Resources.Resources.Synchronize_16x16
        Me.bt_lic_PodmienLic.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_lic_PodmienLic.Location = New System.Drawing.Point(120, 454)
        Me.bt_lic_PodmienLic.Name = "bt_lic_PodmienLic"
        Me.bt_lic_PodmienLic.Size = New System.Drawing.Size(163, 40)
        Me.bt_lic_PodmienLic.TabIndex = 2
        Me.bt_lic_PodmienLic.Text = "&Podmień licencje"
        Me.bt_lic_PodmienLic.UseVisualStyleBackColor = True
        '
        'TabKsiegowe
        '
        Me.TabKsiegowe.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TabKsiegowe.Controls.Add(Me.tbc3)
        Me.TabKsiegowe.Controls.Add(Me.lb_KsiegoweOpis)
        Me.TabKsiegowe.Location = New System.Drawing.Point(4, 22)
        Me.TabKsiegowe.Name = "TabKsiegowe"
        Me.TabKsiegowe.Size = New System.Drawing.Size(910, 511)
        Me.TabKsiegowe.TabIndex = 3
        Me.TabKsiegowe.Text = "Księgowe"
        '
        'tbc3
        '
        Me.tbc3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbc3.Controls.Add(Me.TabOdksiegowanieRew)
        Me.tbc3.Controls.Add(Me.TabPrzeniesienieBO)
        Me.tbc3.Controls.Add(Me.TabKopiowanieDanychRew)
        Me.tbc3.Location = New System.Drawing.Point(3, 44)
        Me.tbc3.Name = "tbc3"
        Me.tbc3.SelectedIndex = 0
        Me.tbc3.Size = New System.Drawing.Size(904, 464)
        Me.tbc3.TabIndex = 0
        '
        'TabOdksiegowanieRew
        '
        Me.TabOdksiegowanieRew.BackColor = System.Drawing.Color.Thistle
        Me.TabOdksiegowanieRew.Controls.Add(Me.gr_rew_odksieg_akcje)
        Me.TabOdksiegowanieRew.Controls.Add(Me.gr_rew_odksieg)
        Me.TabOdksiegowanieRew.Controls.Add(Me.lb_historia_bo_elementy)
        Me.TabOdksiegowanieRew.Controls.Add(Me.lk_historia_bo_elementy)
        Me.TabOdksiegowanieRew.Controls.Add(Me.bt_bo_historia_usun)
        Me.TabOdksiegowanieRew.Controls.Add(Me.Label65)
        Me.TabOdksiegowanieRew.Location = New System.Drawing.Point(4, 22)
        Me.TabOdksiegowanieRew.Name = "TabOdksiegowanieRew"
        Me.TabOdksiegowanieRew.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOdksiegowanieRew.Size = New System.Drawing.Size(896, 438)
        Me.TabOdksiegowanieRew.TabIndex = 0
        Me.TabOdksiegowanieRew.Text = "Odksięgowanie dokumentów"
        '
        'gr_rew_odksieg_akcje
        '
        Me.gr_rew_odksieg_akcje.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gr_rew_odksieg_akcje.Controls.Add(Me.bt_odksieguj_dokumenty)
        Me.gr_rew_odksieg_akcje.Controls.Add(Me.bt_bo_odtwierdz)
        Me.gr_rew_odksieg_akcje.Controls.Add(Me.bt_rok_odtwierdz)
        Me.gr_rew_odksieg_akcje.Location = New System.Drawing.Point(121, 229)
        Me.gr_rew_odksieg_akcje.Name = "gr_rew_odksieg_akcje"
        Me.gr_rew_odksieg_akcje.Size = New System.Drawing.Size(666, 94)
        Me.gr_rew_odksieg_akcje.TabIndex = 16
        Me.gr_rew_odksieg_akcje.TabStop = False
        Me.gr_rew_odksieg_akcje.Text = "Akcje"
        '
        'bt_odksieguj_dokumenty
        '
        Me.bt_odksieguj_dokumenty.Enabled = False
        Me.bt_odksieguj_dokumenty.Location = New System.Drawing.Point(374, 19)
        Me.bt_odksieguj_dokumenty.Name = "bt_odksieguj_dokumenty"
        Me.bt_odksieguj_dokumenty.Size = New System.Drawing.Size(191, 23)
        Me.bt_odksieguj_dokumenty.TabIndex = 10
        Me.bt_odksieguj_dokumenty.Text = "&Odksięguj dokumenty"
        Me.bt_odksieguj_dokumenty.UseVisualStyleBackColor = True
        '
        'bt_bo_odtwierdz
        '
        Me.bt_bo_odtwierdz.Enabled = False
        Me.bt_bo_odtwierdz.Location = New System.Drawing.Point(229, 59)
        Me.bt_bo_odtwierdz.Name = "bt_bo_odtwierdz"
        Me.bt_bo_odtwierdz.Size = New System.Drawing.Size(191, 23)
        Me.bt_bo_odtwierdz.TabIndex = 11
        Me.bt_bo_odtwierdz.Text = "Anulowanie zatwierdzenia BO"
        Me.bt_bo_odtwierdz.UseVisualStyleBackColor = True
        '
        'bt_rok_odtwierdz
        '
        Me.bt_rok_odtwierdz.Enabled = False
        Me.bt_rok_odtwierdz.Location = New System.Drawing.Point(116, 19)
        Me.bt_rok_odtwierdz.Name = "bt_rok_odtwierdz"
        Me.bt_rok_odtwierdz.Size = New System.Drawing.Size(191, 23)
        Me.bt_rok_odtwierdz.TabIndex = 9
        Me.bt_rok_odtwierdz.Text = "Anulowanie zamknięcia roku obr."
        Me.bt_rok_odtwierdz.UseVisualStyleBackColor = True
        '
        'gr_rew_odksieg
        '
        Me.gr_rew_odksieg.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gr_rew_odksieg.Controls.Add(Me.cmb_pdm_odksiegowanie)
        Me.gr_rew_odksieg.Controls.Add(Me.Label66)
        Me.gr_rew_odksieg.Controls.Add(Me.Label67)
        Me.gr_rew_odksieg.Controls.Add(Me.cmb_RokObrotowy)
        Me.gr_rew_odksieg.Controls.Add(Me.lb_brak_rewgt)
        Me.gr_rew_odksieg.Controls.Add(Me.lb_zamkniety)
        Me.gr_rew_odksieg.Controls.Add(Me.lb_bo_txt)
        Me.gr_rew_odksieg.Controls.Add(Me.lb_bo_status)
        Me.gr_rew_odksieg.Location = New System.Drawing.Point(121, 78)
        Me.gr_rew_odksieg.Name = "gr_rew_odksieg"
        Me.gr_rew_odksieg.Size = New System.Drawing.Size(666, 133)
        Me.gr_rew_odksieg.TabIndex = 15
        Me.gr_rew_odksieg.TabStop = False
        Me.gr_rew_odksieg.Text = "Podmiot"
        '
        'cmb_pdm_odksiegowanie
        '
        Me.cmb_pdm_odksiegowanie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm_odksiegowanie.FormattingEnabled = True
        Me.cmb_pdm_odksiegowanie.Location = New System.Drawing.Point(105, 19)
        Me.cmb_pdm_odksiegowanie.Name = "cmb_pdm_odksiegowanie"
        Me.cmb_pdm_odksiegowanie.Size = New System.Drawing.Size(302, 21)
        Me.cmb_pdm_odksiegowanie.TabIndex = 2
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(18, 22)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(66, 13)
        Me.Label66.TabIndex = 1
        Me.Label66.Text = "Podmiot GT:"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(18, 53)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(76, 13)
        Me.Label67.TabIndex = 4
        Me.Label67.Text = "Rok obrotowy:"
        '
        'cmb_RokObrotowy
        '
        Me.cmb_RokObrotowy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_RokObrotowy.Enabled = False
        Me.cmb_RokObrotowy.FormattingEnabled = True
        Me.cmb_RokObrotowy.IntegralHeight = False
        Me.cmb_RokObrotowy.Items.AddRange(New Object() {"2009" & Global.Microsoft.VisualBasic.ChrW(9), "2010", "2011"})
        Me.cmb_RokObrotowy.Location = New System.Drawing.Point(105, 50)
        Me.cmb_RokObrotowy.Name = "cmb_RokObrotowy"
        Me.cmb_RokObrotowy.Size = New System.Drawing.Size(302, 21)
        Me.cmb_RokObrotowy.TabIndex = 5
        '
        'lb_brak_rewgt
        '
        Me.lb_brak_rewgt.AutoSize = True
        Me.lb_brak_rewgt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_brak_rewgt.ForeColor = System.Drawing.Color.Red
        Me.lb_brak_rewgt.Location = New System.Drawing.Point(430, 20)
        Me.lb_brak_rewgt.Name = "lb_brak_rewgt"
        Me.lb_brak_rewgt.Size = New System.Drawing.Size(210, 16)
        Me.lb_brak_rewgt.TabIndex = 3
        Me.lb_brak_rewgt.Text = "Brak aktywnego Rewizora GT"
        Me.lb_brak_rewgt.Visible = False
        '
        'lb_zamkniety
        '
        Me.lb_zamkniety.AutoSize = True
        Me.lb_zamkniety.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_zamkniety.Location = New System.Drawing.Point(430, 51)
        Me.lb_zamkniety.Name = "lb_zamkniety"
        Me.lb_zamkniety.Size = New System.Drawing.Size(200, 16)
        Me.lb_zamkniety.TabIndex = 6
        Me.lb_zamkniety.Text = "Rok obrotowy nie zakmnięty"
        Me.lb_zamkniety.Visible = False
        '
        'lb_bo_txt
        '
        Me.lb_bo_txt.AutoSize = True
        Me.lb_bo_txt.Location = New System.Drawing.Point(18, 86)
        Me.lb_bo_txt.Name = "lb_bo_txt"
        Me.lb_bo_txt.Size = New System.Drawing.Size(81, 13)
        Me.lb_bo_txt.TabIndex = 7
        Me.lb_bo_txt.Text = "Bilans otwarcia:"
        Me.lb_bo_txt.Visible = False
        '
        'lb_bo_status
        '
        Me.lb_bo_status.AutoSize = True
        Me.lb_bo_status.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_bo_status.Location = New System.Drawing.Point(104, 86)
        Me.lb_bo_status.Name = "lb_bo_status"
        Me.lb_bo_status.Size = New System.Drawing.Size(99, 13)
        Me.lb_bo_status.TabIndex = 8
        Me.lb_bo_status.Text = "Niezatwierdzony"
        Me.lb_bo_status.Visible = False
        '
        'lb_historia_bo_elementy
        '
        Me.lb_historia_bo_elementy.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lb_historia_bo_elementy.AutoSize = True
        Me.lb_historia_bo_elementy.Enabled = False
        Me.lb_historia_bo_elementy.Location = New System.Drawing.Point(502, 384)
        Me.lb_historia_bo_elementy.MaximumSize = New System.Drawing.Size(405, 0)
        Me.lb_historia_bo_elementy.Name = "lb_historia_bo_elementy"
        Me.lb_historia_bo_elementy.Size = New System.Drawing.Size(45, 13)
        Me.lb_historia_bo_elementy.TabIndex = 14
        Me.lb_historia_bo_elementy.TabStop = True
        Me.lb_historia_bo_elementy.Text = "Wybierz"
        '
        'lk_historia_bo_elementy
        '
        Me.lk_historia_bo_elementy.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lk_historia_bo_elementy.AutoSize = True
        Me.lk_historia_bo_elementy.Enabled = False
        Me.lk_historia_bo_elementy.Location = New System.Drawing.Point(290, 384)
        Me.lk_historia_bo_elementy.Name = "lk_historia_bo_elementy"
        Me.lk_historia_bo_elementy.Size = New System.Drawing.Size(206, 13)
        Me.lk_historia_bo_elementy.TabIndex = 13
        Me.lk_historia_bo_elementy.Text = "Wybierz elementy historii BO do usunięcia:"
        '
        'bt_bo_historia_usun
        '
        Me.bt_bo_historia_usun.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bt_bo_historia_usun.Enabled = False
        Me.bt_bo_historia_usun.Location = New System.Drawing.Point(93, 379)
        Me.bt_bo_historia_usun.Name = "bt_bo_historia_usun"
        Me.bt_bo_historia_usun.Size = New System.Drawing.Size(191, 23)
        Me.bt_bo_historia_usun.TabIndex = 12
        Me.bt_bo_historia_usun.Text = "&Usuń historię modyfikacji BO"
        Me.bt_bo_historia_usun.UseVisualStyleBackColor = True
        '
        'Label65
        '
        Me.Label65.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label65.AutoSize = True
        Me.Label65.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label65.Location = New System.Drawing.Point(297, 27)
        Me.Label65.Margin = New System.Windows.Forms.Padding(3, 17, 3, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(371, 20)
        Me.Label65.TabIndex = 0
        Me.Label65.Text = "Odksięgowywanie dokumentów w Rewizor GT"
        '
        'TabPrzeniesienieBO
        '
        Me.TabPrzeniesienieBO.BackColor = System.Drawing.Color.Thistle
        Me.TabPrzeniesienieBO.Controls.Add(Me.ch_bo_PK_PokazDekret)
        Me.TabPrzeniesienieBO.Controls.Add(Me.bt_bo_przenies)
        Me.TabPrzeniesienieBO.Controls.Add(Me.plus_bo)
        Me.TabPrzeniesienieBO.Controls.Add(Me.bo_gr2)
        Me.TabPrzeniesienieBO.Controls.Add(Me.bo_gr1)
        Me.TabPrzeniesienieBO.Controls.Add(Me.lb_bo_info)
        Me.TabPrzeniesienieBO.Location = New System.Drawing.Point(4, 22)
        Me.TabPrzeniesienieBO.Name = "TabPrzeniesienieBO"
        Me.TabPrzeniesienieBO.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPrzeniesienieBO.Size = New System.Drawing.Size(896, 438)
        Me.TabPrzeniesienieBO.TabIndex = 1
        Me.TabPrzeniesienieBO.Text = "Przeniesienie BO"
        '
        'ch_bo_PK_PokazDekret
        '
        Me.ch_bo_PK_PokazDekret.AutoSize = True
        Me.ch_bo_PK_PokazDekret.Location = New System.Drawing.Point(550, 389)
        Me.ch_bo_PK_PokazDekret.Name = "ch_bo_PK_PokazDekret"
        Me.ch_bo_PK_PokazDekret.Size = New System.Drawing.Size(237, 30)
        Me.ch_bo_PK_PokazDekret.TabIndex = 3
        Me.ch_bo_PK_PokazDekret.Text = "Pokaż wynikowy dekert na ekranie w celach" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "diagnostycznych TYLKO"
        Me.ch_bo_PK_PokazDekret.UseVisualStyleBackColor = True
        Me.ch_bo_PK_PokazDekret.Visible = False
        '
        'bt_bo_przenies
        '
        Me.bt_bo_przenies.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bt_bo_przenies.Enabled = False
        Me.bt_bo_przenies.Image = Global.CynoZa.My.Resources.Resources.CynoZa_Plus_BO_16x16
        Me.bt_bo_przenies.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_bo_przenies.Location = New System.Drawing.Point(402, 384)
        Me.bt_bo_przenies.Name = "bt_bo_przenies"
        Me.bt_bo_przenies.Size = New System.Drawing.Size(118, 38)
        Me.bt_bo_przenies.TabIndex = 4
        Me.bt_bo_przenies.Text = "Przenieś B&O"
        Me.bt_bo_przenies.UseVisualStyleBackColor = True
        '
        'plus_bo
        '
        Me.plus_bo.Image = Global.CynoZa.My.Resources.Resources.CynoZa_Plus_32x32
        Me.plus_bo.Location = New System.Drawing.Point(5, 5)
        Me.plus_bo.Name = "plus_bo"
        Me.plus_bo.Size = New System.Drawing.Size(32, 32)
        Me.plus_bo.TabIndex = 4
        Me.plus_bo.TabStop = False
        '
        'bo_gr2
        '
        Me.bo_gr2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bo_gr2.Controls.Add(Me.pb_bo_zamien_konta)
        Me.bo_gr2.Controls.Add(Me.pb_bo_kasuj_rozrachunki)
        Me.bo_gr2.Controls.Add(Me.lk_bo_PodmienKonta_Pokaz)
        Me.bo_gr2.Controls.Add(Me.ch_bo_KasujRozrachunkiZastane)
        Me.bo_gr2.Controls.Add(Me.lb_bo_PodmienKonta2)
        Me.bo_gr2.Controls.Add(Me.tx_bo_PodmienKonta2)
        Me.bo_gr2.Controls.Add(Me.lb_bo_PodmienKonta1)
        Me.bo_gr2.Controls.Add(Me.tx_bo_PodmienKonta1)
        Me.bo_gr2.Controls.Add(Me.ch_bo_PodmienKonta)
        Me.bo_gr2.Controls.Add(Me.bt_bo_kontoDo)
        Me.bo_gr2.Controls.Add(Me.tx_bo_kontoDo)
        Me.bo_gr2.Controls.Add(Me.lb_bo_KontoDo)
        Me.bo_gr2.Controls.Add(Me.bt_bo_kontoOd)
        Me.bo_gr2.Controls.Add(Me.tx_bo_kontoOd)
        Me.bo_gr2.Controls.Add(Me.lb_bo_KontoOd)
        Me.bo_gr2.Controls.Add(Me.Label38)
        Me.bo_gr2.Controls.Add(Me.ReconcileAccountsComboBox)
        Me.bo_gr2.Controls.Add(Me.ch_bo_KontrahentBrak)
        Me.bo_gr2.Controls.Add(Me.bt_bo_PK_konto)
        Me.bo_gr2.Controls.Add(Me.tx_bo_PK_konto)
        Me.bo_gr2.Controls.Add(Me.lb_bo_PK_konto)
        Me.bo_gr2.Controls.Add(Me.ch_bo_PK_RozliczRozrachunki)
        Me.bo_gr2.Controls.Add(Me.lb_bo_PK_Rodzaj)
        Me.bo_gr2.Controls.Add(Me.PostingTypeComboBox)
        Me.bo_gr2.Controls.Add(Me.lb_dt_bo_pk)
        Me.bo_gr2.Controls.Add(Me.PostingDatePicker)
        Me.bo_gr2.Controls.Add(Me.lb_bo_PK_Rejestr)
        Me.bo_gr2.Controls.Add(Me.cmb_bo_PK_Rejestr)
        Me.bo_gr2.Controls.Add(Me.OpeningBalanceRadioButton)
        Me.bo_gr2.Controls.Add(Me.PostingRadioButton)
        Me.bo_gr2.Enabled = False
        Me.bo_gr2.Location = New System.Drawing.Point(31, 174)
        Me.bo_gr2.Name = "bo_gr2"
        Me.bo_gr2.Size = New System.Drawing.Size(838, 204)
        Me.bo_gr2.TabIndex = 2
        Me.bo_gr2.TabStop = False
        Me.bo_gr2.Text = "Sposób przeniesienia BO"
        '
        'pb_bo_zamien_konta
        '
        Me.pb_bo_zamien_konta.Image = Global.CynoZa.My.Resources.Resources.info_przezroczyste
        Me.pb_bo_zamien_konta.Location = New System.Drawing.Point(9, 106)
        Me.pb_bo_zamien_konta.Name = "pb_bo_zamien_konta"
        Me.pb_bo_zamien_konta.Size = New System.Drawing.Size(16, 16)
        Me.pb_bo_zamien_konta.TabIndex = 29
        Me.pb_bo_zamien_konta.TabStop = False
        '
        'pb_bo_kasuj_rozrachunki
        '
        Me.pb_bo_kasuj_rozrachunki.Image = Global.CynoZa.My.Resources.Resources.info_przezroczyste
        Me.pb_bo_kasuj_rozrachunki.Location = New System.Drawing.Point(497, 19)
        Me.pb_bo_kasuj_rozrachunki.Name = "pb_bo_kasuj_rozrachunki"
        Me.pb_bo_kasuj_rozrachunki.Size = New System.Drawing.Size(16, 16)
        Me.pb_bo_kasuj_rozrachunki.TabIndex = 28
        Me.pb_bo_kasuj_rozrachunki.TabStop = False
        '
        'lk_bo_PodmienKonta_Pokaz
        '
        Me.lk_bo_PodmienKonta_Pokaz.AutoSize = True
        Me.lk_bo_PodmienKonta_Pokaz.Enabled = False
        Me.lk_bo_PodmienKonta_Pokaz.LinkColor = System.Drawing.Color.Black
        Me.lk_bo_PodmienKonta_Pokaz.Location = New System.Drawing.Point(207, 127)
        Me.lk_bo_PodmienKonta_Pokaz.Name = "lk_bo_PodmienKonta_Pokaz"
        Me.lk_bo_PodmienKonta_Pokaz.Size = New System.Drawing.Size(113, 13)
        Me.lk_bo_PodmienKonta_Pokaz.TabIndex = 17
        Me.lk_bo_PodmienKonta_Pokaz.TabStop = True
        Me.lk_bo_PodmienKonta_Pokaz.Text = "Pokaż pasujące konta"
        Me.lk_bo_PodmienKonta_Pokaz.VisitedLinkColor = System.Drawing.Color.Black
        '
        'ch_bo_KasujRozrachunkiZastane
        '
        Me.ch_bo_KasujRozrachunkiZastane.AutoSize = True
        Me.ch_bo_KasujRozrachunkiZastane.Location = New System.Drawing.Point(519, 20)
        Me.ch_bo_KasujRozrachunkiZastane.Name = "ch_bo_KasujRozrachunkiZastane"
        Me.ch_bo_KasujRozrachunkiZastane.Size = New System.Drawing.Size(245, 17)
        Me.ch_bo_KasujRozrachunkiZastane.TabIndex = 2
        Me.ch_bo_KasujRozrachunkiZastane.Text = "Kasuj zastane rozrachunki w BO (niezalecane)"
        Me.ch_bo_KasujRozrachunkiZastane.UseVisualStyleBackColor = True
        '
        'lb_bo_PodmienKonta2
        '
        Me.lb_bo_PodmienKonta2.AutoSize = True
        Me.lb_bo_PodmienKonta2.Enabled = False
        Me.lb_bo_PodmienKonta2.Location = New System.Drawing.Point(366, 107)
        Me.lb_bo_PodmienKonta2.Name = "lb_bo_PodmienKonta2"
        Me.lb_bo_PodmienKonta2.Size = New System.Drawing.Size(66, 13)
        Me.lb_bo_PodmienKonta2.TabIndex = 15
        Me.lb_bo_PodmienKonta2.Text = "Konto Stare:"
        '
        'tx_bo_PodmienKonta2
        '
        Me.tx_bo_PodmienKonta2.Enabled = False
        Me.tx_bo_PodmienKonta2.Location = New System.Drawing.Point(438, 104)
        Me.tx_bo_PodmienKonta2.Name = "tx_bo_PodmienKonta2"
        Me.tx_bo_PodmienKonta2.Size = New System.Drawing.Size(134, 20)
        Me.tx_bo_PodmienKonta2.TabIndex = 16
        '
        'lb_bo_PodmienKonta1
        '
        Me.lb_bo_PodmienKonta1.AutoSize = True
        Me.lb_bo_PodmienKonta1.Enabled = False
        Me.lb_bo_PodmienKonta1.Location = New System.Drawing.Point(126, 107)
        Me.lb_bo_PodmienKonta1.Name = "lb_bo_PodmienKonta1"
        Me.lb_bo_PodmienKonta1.Size = New System.Drawing.Size(66, 13)
        Me.lb_bo_PodmienKonta1.TabIndex = 13
        Me.lb_bo_PodmienKonta1.Text = "Konto Stare:"
        '
        'tx_bo_PodmienKonta1
        '
        Me.tx_bo_PodmienKonta1.Enabled = False
        Me.tx_bo_PodmienKonta1.Location = New System.Drawing.Point(198, 104)
        Me.tx_bo_PodmienKonta1.Name = "tx_bo_PodmienKonta1"
        Me.tx_bo_PodmienKonta1.Size = New System.Drawing.Size(134, 20)
        Me.tx_bo_PodmienKonta1.TabIndex = 14
        '
        'ch_bo_PodmienKonta
        '
        Me.ch_bo_PodmienKonta.AutoSize = True
        Me.ch_bo_PodmienKonta.Location = New System.Drawing.Point(29, 106)
        Me.ch_bo_PodmienKonta.Name = "ch_bo_PodmienKonta"
        Me.ch_bo_PodmienKonta.Size = New System.Drawing.Size(91, 17)
        Me.ch_bo_PodmienKonta.TabIndex = 12
        Me.ch_bo_PodmienKonta.Text = "Zamień konta"
        Me.ch_bo_PodmienKonta.UseVisualStyleBackColor = True
        '
        'bt_bo_kontoDo
        '
        Me.bt_bo_kontoDo.Location = New System.Drawing.Point(519, 75)
        Me.bt_bo_kontoDo.Name = "bt_bo_kontoDo"
        Me.bt_bo_kontoDo.Size = New System.Drawing.Size(92, 23)
        Me.bt_bo_kontoDo.TabIndex = 11
        Me.bt_bo_kontoDo.Text = "Wybierz Konto"
        Me.bt_bo_kontoDo.UseVisualStyleBackColor = True
        '
        'tx_bo_kontoDo
        '
        Me.tx_bo_kontoDo.Location = New System.Drawing.Point(398, 77)
        Me.tx_bo_kontoDo.Name = "tx_bo_kontoDo"
        Me.tx_bo_kontoDo.Size = New System.Drawing.Size(108, 20)
        Me.tx_bo_kontoDo.TabIndex = 10
        '
        'lb_bo_KontoDo
        '
        Me.lb_bo_KontoDo.AutoSize = True
        Me.lb_bo_KontoDo.Location = New System.Drawing.Point(335, 80)
        Me.lb_bo_KontoDo.Name = "lb_bo_KontoDo"
        Me.lb_bo_KontoDo.Size = New System.Drawing.Size(57, 13)
        Me.lb_bo_KontoDo.TabIndex = 9
        Me.lb_bo_KontoDo.Text = "Konto DO:"
        '
        'bt_bo_kontoOd
        '
        Me.bt_bo_kontoOd.Location = New System.Drawing.Point(190, 75)
        Me.bt_bo_kontoOd.Name = "bt_bo_kontoOd"
        Me.bt_bo_kontoOd.Size = New System.Drawing.Size(92, 23)
        Me.bt_bo_kontoOd.TabIndex = 8
        Me.bt_bo_kontoOd.Text = "Wybierz Konto"
        Me.bt_bo_kontoOd.UseVisualStyleBackColor = True
        '
        'tx_bo_kontoOd
        '
        Me.tx_bo_kontoOd.Location = New System.Drawing.Point(69, 77)
        Me.tx_bo_kontoOd.Name = "tx_bo_kontoOd"
        Me.tx_bo_kontoOd.Size = New System.Drawing.Size(108, 20)
        Me.tx_bo_kontoOd.TabIndex = 7
        '
        'lb_bo_KontoOd
        '
        Me.lb_bo_KontoOd.AutoSize = True
        Me.lb_bo_KontoOd.Location = New System.Drawing.Point(6, 80)
        Me.lb_bo_KontoOd.Name = "lb_bo_KontoOd"
        Me.lb_bo_KontoOd.Size = New System.Drawing.Size(57, 13)
        Me.lb_bo_KontoOd.TabIndex = 6
        Me.lb_bo_KontoOd.Text = "Konto OD:"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(6, 49)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(140, 13)
        Me.Label38.TabIndex = 3
        Me.Label38.Text = "Uzgadnianie kontrahentów: "
        '
        'ReconcileAccountsComboBox
        '
        Me.ReconcileAccountsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReconcileAccountsComboBox.FormattingEnabled = True
        Me.ReconcileAccountsComboBox.Items.AddRange(New Object() {"w.g. symbolu kontrahenta", "w.g. NIPu kontrahenta"})
        Me.ReconcileAccountsComboBox.Location = New System.Drawing.Point(152, 46)
        Me.ReconcileAccountsComboBox.Name = "ReconcileAccountsComboBox"
        Me.ReconcileAccountsComboBox.Size = New System.Drawing.Size(354, 21)
        Me.ReconcileAccountsComboBox.TabIndex = 4
        '
        'ch_bo_KontrahentBrak
        '
        Me.ch_bo_KontrahentBrak.AutoSize = True
        Me.ch_bo_KontrahentBrak.Checked = True
        Me.ch_bo_KontrahentBrak.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_bo_KontrahentBrak.Location = New System.Drawing.Point(519, 48)
        Me.ch_bo_KontrahentBrak.Name = "ch_bo_KontrahentBrak"
        Me.ch_bo_KontrahentBrak.Size = New System.Drawing.Size(183, 17)
        Me.ch_bo_KontrahentBrak.TabIndex = 5
        Me.ch_bo_KontrahentBrak.Text = "Dodaj brakujących kontrahentów"
        Me.ch_bo_KontrahentBrak.UseVisualStyleBackColor = True
        '
        'bt_bo_PK_konto
        '
        Me.bt_bo_PK_konto.Location = New System.Drawing.Point(362, 172)
        Me.bt_bo_PK_konto.Name = "bt_bo_PK_konto"
        Me.bt_bo_PK_konto.Size = New System.Drawing.Size(92, 23)
        Me.bt_bo_PK_konto.TabIndex = 26
        Me.bt_bo_PK_konto.Text = "Wybierz Konto"
        Me.bt_bo_PK_konto.UseVisualStyleBackColor = True
        Me.bt_bo_PK_konto.Visible = False
        '
        'tx_bo_PK_konto
        '
        Me.tx_bo_PK_konto.Location = New System.Drawing.Point(234, 174)
        Me.tx_bo_PK_konto.Name = "tx_bo_PK_konto"
        Me.tx_bo_PK_konto.Size = New System.Drawing.Size(108, 20)
        Me.tx_bo_PK_konto.TabIndex = 25
        Me.tx_bo_PK_konto.Visible = False
        '
        'lb_bo_PK_konto
        '
        Me.lb_bo_PK_konto.AutoSize = True
        Me.lb_bo_PK_konto.Location = New System.Drawing.Point(66, 177)
        Me.lb_bo_PK_konto.Name = "lb_bo_PK_konto"
        Me.lb_bo_PK_konto.Size = New System.Drawing.Size(162, 13)
        Me.lb_bo_PK_konto.TabIndex = 24
        Me.lb_bo_PK_konto.Text = "Konto księgowe przeciwstawne: "
        Me.lb_bo_PK_konto.Visible = False
        '
        'ch_bo_PK_RozliczRozrachunki
        '
        Me.ch_bo_PK_RozliczRozrachunki.AutoSize = True
        Me.ch_bo_PK_RozliczRozrachunki.Location = New System.Drawing.Point(643, 176)
        Me.ch_bo_PK_RozliczRozrachunki.Name = "ch_bo_PK_RozliczRozrachunki"
        Me.ch_bo_PK_RozliczRozrachunki.Size = New System.Drawing.Size(176, 17)
        Me.ch_bo_PK_RozliczRozrachunki.TabIndex = 27
        Me.ch_bo_PK_RozliczRozrachunki.Text = "Rozlicz stornowane rozrachunki"
        Me.ch_bo_PK_RozliczRozrachunki.UseVisualStyleBackColor = True
        Me.ch_bo_PK_RozliczRozrachunki.Visible = False
        '
        'lb_bo_PK_Rodzaj
        '
        Me.lb_bo_PK_Rodzaj.AutoSize = True
        Me.lb_bo_PK_Rodzaj.Location = New System.Drawing.Point(508, 149)
        Me.lb_bo_PK_Rodzaj.Name = "lb_bo_PK_Rodzaj"
        Me.lb_bo_PK_Rodzaj.Size = New System.Drawing.Size(110, 13)
        Me.lb_bo_PK_Rodzaj.TabIndex = 22
        Me.lb_bo_PK_Rodzaj.Text = "Sposób przeniesienia:"
        Me.lb_bo_PK_Rodzaj.Visible = False
        '
        'PostingTypeComboBox
        '
        Me.PostingTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PostingTypeComboBox.FormattingEnabled = True
        Me.PostingTypeComboBox.Items.AddRange(New Object() {"Normalnie 1:1", "Storno czarne (po przeciwnej stronie)", "Storno czerwone (ujemnie po tej samej stronie)"})
        Me.PostingTypeComboBox.Location = New System.Drawing.Point(624, 146)
        Me.PostingTypeComboBox.Name = "PostingTypeComboBox"
        Me.PostingTypeComboBox.Size = New System.Drawing.Size(205, 21)
        Me.PostingTypeComboBox.TabIndex = 23
        Me.PostingTypeComboBox.Visible = False
        '
        'lb_dt_bo_pk
        '
        Me.lb_dt_bo_pk.AutoSize = True
        Me.lb_dt_bo_pk.Location = New System.Drawing.Point(359, 149)
        Me.lb_dt_bo_pk.Name = "lb_dt_bo_pk"
        Me.lb_dt_bo_pk.Size = New System.Drawing.Size(50, 13)
        Me.lb_dt_bo_pk.TabIndex = 20
        Me.lb_dt_bo_pk.Text = "Data PK:"
        Me.lb_dt_bo_pk.Visible = False
        '
        'PostingDatePicker
        '
        Me.PostingDatePicker.CustomFormat = "yyyy-MM-dd"
        Me.PostingDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.PostingDatePicker.Location = New System.Drawing.Point(415, 146)
        Me.PostingDatePicker.Name = "PostingDatePicker"
        Me.PostingDatePicker.Size = New System.Drawing.Size(91, 20)
        Me.PostingDatePicker.TabIndex = 21
        Me.PostingDatePicker.Visible = False
        '
        'lb_bo_PK_Rejestr
        '
        Me.lb_bo_PK_Rejestr.AutoSize = True
        Me.lb_bo_PK_Rejestr.Location = New System.Drawing.Point(6, 149)
        Me.lb_bo_PK_Rejestr.Name = "lb_bo_PK_Rejestr"
        Me.lb_bo_PK_Rejestr.Size = New System.Drawing.Size(124, 13)
        Me.lb_bo_PK_Rejestr.TabIndex = 18
        Me.lb_bo_PK_Rejestr.Text = "Rejestr księgowy dla PK:"
        Me.lb_bo_PK_Rejestr.Visible = False
        '
        'cmb_bo_PK_Rejestr
        '
        Me.cmb_bo_PK_Rejestr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_bo_PK_Rejestr.FormattingEnabled = True
        Me.cmb_bo_PK_Rejestr.Location = New System.Drawing.Point(136, 146)
        Me.cmb_bo_PK_Rejestr.Name = "cmb_bo_PK_Rejestr"
        Me.cmb_bo_PK_Rejestr.Size = New System.Drawing.Size(217, 21)
        Me.cmb_bo_PK_Rejestr.TabIndex = 19
        Me.cmb_bo_PK_Rejestr.Visible = False
        '
        'OpeningBalanceRadioButton
        '
        Me.OpeningBalanceRadioButton.AutoSize = True
        Me.OpeningBalanceRadioButton.Checked = True
        Me.OpeningBalanceRadioButton.Location = New System.Drawing.Point(9, 19)
        Me.OpeningBalanceRadioButton.Name = "OpeningBalanceRadioButton"
        Me.OpeningBalanceRadioButton.Size = New System.Drawing.Size(164, 17)
        Me.OpeningBalanceRadioButton.TabIndex = 0
        Me.OpeningBalanceRadioButton.TabStop = True
        Me.OpeningBalanceRadioButton.Text = "Jako BO w nowym podmiocie"
        Me.OpeningBalanceRadioButton.UseVisualStyleBackColor = True
        '
        'PostingRadioButton
        '
        Me.PostingRadioButton.AutoSize = True
        Me.PostingRadioButton.Location = New System.Drawing.Point(211, 19)
        Me.PostingRadioButton.Name = "PostingRadioButton"
        Me.PostingRadioButton.Size = New System.Drawing.Size(163, 17)
        Me.PostingRadioButton.TabIndex = 1
        Me.PostingRadioButton.Text = "Jako PK w nowym podmiocie"
        Me.PostingRadioButton.UseVisualStyleBackColor = True
        '
        'bo_gr1
        '
        Me.bo_gr1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.bo_gr1.Controls.Add(Me.Label39)
        Me.bo_gr1.Controls.Add(Me.lb_bo_dst)
        Me.bo_gr1.Controls.Add(Me.lb_bo_src)
        Me.bo_gr1.Controls.Add(Me.cmb_bo_RewDst)
        Me.bo_gr1.Controls.Add(Me.cmb_bo_RewSrc)
        Me.bo_gr1.Controls.Add(Me.Label15)
        Me.bo_gr1.Controls.Add(Me.Label13)
        Me.bo_gr1.Controls.Add(Me.cmb_bo_RewDstRok)
        Me.bo_gr1.Controls.Add(Me.cmb_bo_RewSrcRok)
        Me.bo_gr1.Location = New System.Drawing.Point(31, 55)
        Me.bo_gr1.Name = "bo_gr1"
        Me.bo_gr1.Size = New System.Drawing.Size(838, 113)
        Me.bo_gr1.TabIndex = 1
        Me.bo_gr1.TabStop = False
        Me.bo_gr1.Text = "Rewizor GT"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label39.ForeColor = System.Drawing.Color.Red
        Me.Label39.Location = New System.Drawing.Point(208, 90)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(423, 13)
        Me.Label39.TabIndex = 8
        Me.Label39.Text = "Podmiot źródłowy i docelowy muszą posiadać licencję Sfery dla Rewizora"
        '
        'lb_bo_dst
        '
        Me.lb_bo_dst.AutoSize = True
        Me.lb_bo_dst.Location = New System.Drawing.Point(6, 63)
        Me.lb_bo_dst.Name = "lb_bo_dst"
        Me.lb_bo_dst.Size = New System.Drawing.Size(57, 13)
        Me.lb_bo_dst.TabIndex = 4
        Me.lb_bo_dst.Text = "Docelowy:"
        '
        'lb_bo_src
        '
        Me.lb_bo_src.AutoSize = True
        Me.lb_bo_src.Location = New System.Drawing.Point(6, 20)
        Me.lb_bo_src.Name = "lb_bo_src"
        Me.lb_bo_src.Size = New System.Drawing.Size(55, 13)
        Me.lb_bo_src.TabIndex = 0
        Me.lb_bo_src.Text = "Źródłowy:"
        '
        'cmb_bo_RewDst
        '
        Me.cmb_bo_RewDst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_bo_RewDst.FormattingEnabled = True
        Me.cmb_bo_RewDst.Location = New System.Drawing.Point(69, 60)
        Me.cmb_bo_RewDst.Name = "cmb_bo_RewDst"
        Me.cmb_bo_RewDst.Size = New System.Drawing.Size(437, 21)
        Me.cmb_bo_RewDst.TabIndex = 5
        '
        'cmb_bo_RewSrc
        '
        Me.cmb_bo_RewSrc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_bo_RewSrc.FormattingEnabled = True
        Me.cmb_bo_RewSrc.Location = New System.Drawing.Point(69, 17)
        Me.cmb_bo_RewSrc.Name = "cmb_bo_RewSrc"
        Me.cmb_bo_RewSrc.Size = New System.Drawing.Size(437, 21)
        Me.cmb_bo_RewSrc.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(523, 63)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(76, 13)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Rob obrotowy:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(523, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Rob obrotowy:"
        '
        'cmb_bo_RewDstRok
        '
        Me.cmb_bo_RewDstRok.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_bo_RewDstRok.FormattingEnabled = True
        Me.cmb_bo_RewDstRok.Location = New System.Drawing.Point(605, 60)
        Me.cmb_bo_RewDstRok.Name = "cmb_bo_RewDstRok"
        Me.cmb_bo_RewDstRok.Size = New System.Drawing.Size(227, 21)
        Me.cmb_bo_RewDstRok.TabIndex = 7
        '
        'cmb_bo_RewSrcRok
        '
        Me.cmb_bo_RewSrcRok.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_bo_RewSrcRok.FormattingEnabled = True
        Me.cmb_bo_RewSrcRok.Location = New System.Drawing.Point(605, 17)
        Me.cmb_bo_RewSrcRok.Name = "cmb_bo_RewSrcRok"
        Me.cmb_bo_RewSrcRok.Size = New System.Drawing.Size(227, 21)
        Me.cmb_bo_RewSrcRok.TabIndex = 3
        '
        'lb_bo_info
        '
        Me.lb_bo_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_bo_info.AutoSize = True
        Me.lb_bo_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_bo_info.Location = New System.Drawing.Point(248, 17)
        Me.lb_bo_info.Margin = New System.Windows.Forms.Padding(3, 17, 3, 0)
        Me.lb_bo_info.Name = "lb_bo_info"
        Me.lb_bo_info.Size = New System.Drawing.Size(432, 20)
        Me.lb_bo_info.TabIndex = 0
        Me.lb_bo_info.Text = "Przenoszenie BO pomiedzy podmiotami Rewizora GT"
        '
        'TabKopiowanieDanychRew
        '
        Me.TabKopiowanieDanychRew.BackColor = System.Drawing.Color.Thistle
        Me.TabKopiowanieDanychRew.Controls.Add(Me.lk_cpy_Kategorie)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.lb_cpy_info)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.pic_cpy_info)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.chl_cpy_pdm_dst)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.ch_cpy_Kategorie)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.lb_cpy_pdm_dst_wybr)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.lb_cpy_pdm_dst)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.tx_cpy_pdm_dst)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.lb_cpy_pdm_src)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.cmb_cpy_pdm_src)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.gr_cpy_Grat)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.gr_cpy_RewizorGT)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.gr_cpy_SrodkiTrwale)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.Label4)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.ch_cpy_Kategorie_Dopisz)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.CopyButton)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.pb_cpy_pdm_dst)
        Me.TabKopiowanieDanychRew.Controls.Add(Me.plus_kopiowanie_ksg)
        Me.TabKopiowanieDanychRew.Location = New System.Drawing.Point(4, 22)
        Me.TabKopiowanieDanychRew.Name = "TabKopiowanieDanychRew"
        Me.TabKopiowanieDanychRew.Size = New System.Drawing.Size(896, 438)
        Me.TabKopiowanieDanychRew.TabIndex = 2
        Me.TabKopiowanieDanychRew.Text = "Kopiowanie danych"
        '
        'lk_cpy_Kategorie
        '
        Me.lk_cpy_Kategorie.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lk_cpy_Kategorie.AutoSize = True
        Me.lk_cpy_Kategorie.Enabled = False
        Me.lk_cpy_Kategorie.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_Kategorie.Location = New System.Drawing.Point(133, 126)
        Me.lk_cpy_Kategorie.MaximumSize = New System.Drawing.Size(100, 0)
        Me.lk_cpy_Kategorie.Name = "lk_cpy_Kategorie"
        Me.lk_cpy_Kategorie.Size = New System.Drawing.Size(93, 13)
        Me.lk_cpy_Kategorie.TabIndex = 9
        Me.lk_cpy_Kategorie.TabStop = True
        Me.lk_cpy_Kategorie.Text = "Wybierz Kategorie"
        '
        'lb_cpy_info
        '
        Me.lb_cpy_info.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lb_cpy_info.AutoSize = True
        Me.lb_cpy_info.Location = New System.Drawing.Point(723, 117)
        Me.lb_cpy_info.Name = "lb_cpy_info"
        Me.lb_cpy_info.Size = New System.Drawing.Size(112, 13)
        Me.lb_cpy_info.TabIndex = 11
        Me.lb_cpy_info.Text = "Informacja jak używać"
        '
        'pic_cpy_info
        '
        Me.pic_cpy_info.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pic_cpy_info.Image = Global.CynoZa.My.Resources.Resources.info_przezroczyste
        Me.pic_cpy_info.InitialImage = Global.CynoZa.My.Resources.Resources.info_przezroczyste
        Me.pic_cpy_info.Location = New System.Drawing.Point(689, 112)
        Me.pic_cpy_info.Name = "pic_cpy_info"
        Me.pic_cpy_info.Size = New System.Drawing.Size(28, 21)
        Me.pic_cpy_info.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pic_cpy_info.TabIndex = 70
        Me.pic_cpy_info.TabStop = False
        '
        'chl_cpy_pdm_dst
        '
        Me.chl_cpy_pdm_dst.ContextMenuStrip = Me.chl_cpy_pdm_dst_ContextMenuStrip
        Me.chl_cpy_pdm_dst.FormattingEnabled = True
        Me.chl_cpy_pdm_dst.HorizontalScrollbar = True
        Me.chl_cpy_pdm_dst.Location = New System.Drawing.Point(487, 28)
        Me.chl_cpy_pdm_dst.Name = "chl_cpy_pdm_dst"
        Me.chl_cpy_pdm_dst.Size = New System.Drawing.Size(359, 19)
        Me.chl_cpy_pdm_dst.TabIndex = 5
        Me.chl_cpy_pdm_dst.Visible = False
        '
        'chl_cpy_pdm_dst_ContextMenuStrip
        '
        Me.chl_cpy_pdm_dst_ContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopySelectAllMenuItem, Me.CopyDeselectAllMenuItem})
        Me.chl_cpy_pdm_dst_ContextMenuStrip.Name = "cmb_pdm2_ContextMenuStrip"
        Me.chl_cpy_pdm_dst_ContextMenuStrip.Size = New System.Drawing.Size(170, 48)
        '
        'CopySelectAllMenuItem
        '
        Me.CopySelectAllMenuItem.Name = "CopySelectAllMenuItem"
        Me.CopySelectAllMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.CopySelectAllMenuItem.Text = "&Zaznacz wszystko"
        '
        'CopyDeselectAllMenuItem
        '
        Me.CopyDeselectAllMenuItem.Name = "CopyDeselectAllMenuItem"
        Me.CopyDeselectAllMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.CopyDeselectAllMenuItem.Text = "&Odznacz wszystko"
        '
        'ch_cpy_Kategorie
        '
        Me.ch_cpy_Kategorie.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ch_cpy_Kategorie.AutoSize = True
        Me.ch_cpy_Kategorie.Location = New System.Drawing.Point(24, 125)
        Me.ch_cpy_Kategorie.Name = "ch_cpy_Kategorie"
        Me.ch_cpy_Kategorie.Size = New System.Drawing.Size(103, 17)
        Me.ch_cpy_Kategorie.TabIndex = 8
        Me.ch_cpy_Kategorie.Text = "Kopiuj Kategorie"
        Me.ch_cpy_Kategorie.UseVisualStyleBackColor = True
        '
        'lb_cpy_pdm_dst_wybr
        '
        Me.lb_cpy_pdm_dst_wybr.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lb_cpy_pdm_dst_wybr.AutoSize = True
        Me.lb_cpy_pdm_dst_wybr.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_cpy_pdm_dst_wybr.Location = New System.Drawing.Point(261, 100)
        Me.lb_cpy_pdm_dst_wybr.Name = "lb_cpy_pdm_dst_wybr"
        Me.lb_cpy_pdm_dst_wybr.Size = New System.Drawing.Size(52, 12)
        Me.lb_cpy_pdm_dst_wybr.TabIndex = 7
        Me.lb_cpy_pdm_dst_wybr.Text = "Wybrano: 0"
        '
        'lb_cpy_pdm_dst
        '
        Me.lb_cpy_pdm_dst.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lb_cpy_pdm_dst.AutoSize = True
        Me.lb_cpy_pdm_dst.Location = New System.Drawing.Point(42, 76)
        Me.lb_cpy_pdm_dst.Name = "lb_cpy_pdm_dst"
        Me.lb_cpy_pdm_dst.Size = New System.Drawing.Size(108, 13)
        Me.lb_cpy_pdm_dst.TabIndex = 3
        Me.lb_cpy_pdm_dst.Text = "Podmiot(y) docelowe:"
        '
        'tx_cpy_pdm_dst
        '
        Me.tx_cpy_pdm_dst.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tx_cpy_pdm_dst.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tx_cpy_pdm_dst.CausesValidation = False
        Me.tx_cpy_pdm_dst.Cursor = System.Windows.Forms.Cursors.Default
        Me.tx_cpy_pdm_dst.ImeMode = System.Windows.Forms.ImeMode.AlphaFull
        Me.tx_cpy_pdm_dst.Location = New System.Drawing.Point(156, 74)
        Me.tx_cpy_pdm_dst.Name = "tx_cpy_pdm_dst"
        Me.tx_cpy_pdm_dst.ReadOnly = True
        Me.tx_cpy_pdm_dst.Size = New System.Drawing.Size(342, 20)
        Me.tx_cpy_pdm_dst.TabIndex = 4
        Me.tx_cpy_pdm_dst.WordWrap = False
        '
        'lb_cpy_pdm_src
        '
        Me.lb_cpy_pdm_src.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lb_cpy_pdm_src.AutoSize = True
        Me.lb_cpy_pdm_src.Location = New System.Drawing.Point(42, 50)
        Me.lb_cpy_pdm_src.Name = "lb_cpy_pdm_src"
        Me.lb_cpy_pdm_src.Size = New System.Drawing.Size(94, 13)
        Me.lb_cpy_pdm_src.TabIndex = 1
        Me.lb_cpy_pdm_src.Text = "Podmiot źródłowy:"
        '
        'cmb_cpy_pdm_src
        '
        Me.cmb_cpy_pdm_src.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmb_cpy_pdm_src.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_cpy_pdm_src.FormattingEnabled = True
        Me.cmb_cpy_pdm_src.Location = New System.Drawing.Point(156, 47)
        Me.cmb_cpy_pdm_src.Name = "cmb_cpy_pdm_src"
        Me.cmb_cpy_pdm_src.Size = New System.Drawing.Size(359, 21)
        Me.cmb_cpy_pdm_src.TabIndex = 2
        '
        'gr_cpy_Grat
        '
        Me.gr_cpy_Grat.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gr_cpy_Grat.Controls.Add(Me.lk_cpy_Grat_SkladPlac)
        Me.gr_cpy_Grat.Controls.Add(Me.lk_cpy_Grat_Tresci)
        Me.gr_cpy_Grat.Controls.Add(Me.lk_cpy_Grat_Tresci_Poz)
        Me.gr_cpy_Grat.Controls.Add(Me.lk_cpy_Grat_SkladPlac2)
        Me.gr_cpy_Grat.Controls.Add(Me.ch_cpy_Grat_ZestPlac)
        Me.gr_cpy_Grat.Controls.Add(Me.ch_cpy_Grat_SkladPlac)
        Me.gr_cpy_Grat.Controls.Add(Me.ch_cpy_Grat_Tresci)
        Me.gr_cpy_Grat.Location = New System.Drawing.Point(24, 377)
        Me.gr_cpy_Grat.Name = "gr_cpy_Grat"
        Me.gr_cpy_Grat.Size = New System.Drawing.Size(848, 48)
        Me.gr_cpy_Grat.TabIndex = 14
        Me.gr_cpy_Grat.TabStop = False
        Me.gr_cpy_Grat.Text = "Dane Gratyfikant GT"
        '
        'lk_cpy_Grat_SkladPlac
        '
        Me.lk_cpy_Grat_SkladPlac.AutoSize = True
        Me.lk_cpy_Grat_SkladPlac.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_Grat_SkladPlac.Location = New System.Drawing.Point(291, 20)
        Me.lk_cpy_Grat_SkladPlac.MaximumSize = New System.Drawing.Size(149, 0)
        Me.lk_cpy_Grat_SkladPlac.Name = "lk_cpy_Grat_SkladPlac"
        Me.lk_cpy_Grat_SkladPlac.Size = New System.Drawing.Size(130, 13)
        Me.lk_cpy_Grat_SkladPlac.TabIndex = 4
        Me.lk_cpy_Grat_SkladPlac.TabStop = True
        Me.lk_cpy_Grat_SkladPlac.Text = "Kopiuj Składniki Płacowe"
        '
        'lk_cpy_Grat_Tresci
        '
        Me.lk_cpy_Grat_Tresci.AutoSize = True
        Me.lk_cpy_Grat_Tresci.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_Grat_Tresci.Location = New System.Drawing.Point(31, 20)
        Me.lk_cpy_Grat_Tresci.MaximumSize = New System.Drawing.Size(150, 0)
        Me.lk_cpy_Grat_Tresci.Name = "lk_cpy_Grat_Tresci"
        Me.lk_cpy_Grat_Tresci.Size = New System.Drawing.Size(134, 13)
        Me.lk_cpy_Grat_Tresci.TabIndex = 1
        Me.lk_cpy_Grat_Tresci.TabStop = True
        Me.lk_cpy_Grat_Tresci.Text = "Kopiuj Treści Dokumentów"
        '
        'lk_cpy_Grat_Tresci_Poz
        '
        Me.lk_cpy_Grat_Tresci_Poz.AutoSize = True
        Me.lk_cpy_Grat_Tresci_Poz.Enabled = False
        Me.lk_cpy_Grat_Tresci_Poz.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_Grat_Tresci_Poz.Location = New System.Drawing.Point(181, 20)
        Me.lk_cpy_Grat_Tresci_Poz.MaximumSize = New System.Drawing.Size(85, 0)
        Me.lk_cpy_Grat_Tresci_Poz.Name = "lk_cpy_Grat_Tresci_Poz"
        Me.lk_cpy_Grat_Tresci_Poz.Size = New System.Drawing.Size(77, 13)
        Me.lk_cpy_Grat_Tresci_Poz.TabIndex = 2
        Me.lk_cpy_Grat_Tresci_Poz.TabStop = True
        Me.lk_cpy_Grat_Tresci_Poz.Text = "Wybierz Treści"
        '
        'lk_cpy_Grat_SkladPlac2
        '
        Me.lk_cpy_Grat_SkladPlac2.AutoSize = True
        Me.lk_cpy_Grat_SkladPlac2.Enabled = False
        Me.lk_cpy_Grat_SkladPlac2.LinkColor = System.Drawing.Color.Black
        Me.lk_cpy_Grat_SkladPlac2.Location = New System.Drawing.Point(439, 20)
        Me.lk_cpy_Grat_SkladPlac2.MaximumSize = New System.Drawing.Size(93, 0)
        Me.lk_cpy_Grat_SkladPlac2.Name = "lk_cpy_Grat_SkladPlac2"
        Me.lk_cpy_Grat_SkladPlac2.Size = New System.Drawing.Size(93, 13)
        Me.lk_cpy_Grat_SkladPlac2.TabIndex = 5
        Me.lk_cpy_Grat_SkladPlac2.TabStop = True
        Me.lk_cpy_Grat_SkladPlac2.Text = "Wybierz Składniki"
        '
        'ch_cpy_Grat_ZestPlac
        '
        Me.ch_cpy_Grat_ZestPlac.AutoSize = True
        Me.ch_cpy_Grat_ZestPlac.Location = New System.Drawing.Point(538, 19)
        Me.ch_cpy_Grat_ZestPlac.Name = "ch_cpy_Grat_ZestPlac"
        Me.ch_cpy_Grat_ZestPlac.Size = New System.Drawing.Size(306, 17)
        Me.ch_cpy_Grat_ZestPlac.TabIndex = 6
        Me.ch_cpy_Grat_ZestPlac.Text = "Kopiuj Zestawy Płacowe/Def. List Płac/Formaty Numeracji"
        Me.ch_cpy_Grat_ZestPlac.UseVisualStyleBackColor = True
        '
        'ch_cpy_Grat_SkladPlac
        '
        Me.ch_cpy_Grat_SkladPlac.AutoSize = True
        Me.ch_cpy_Grat_SkladPlac.Location = New System.Drawing.Point(274, 19)
    End Sub

End Class
