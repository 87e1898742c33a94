Partial Class Form1
    Inherits System.Windows.Forms.Form

    'UWAGA: następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Możesz to modyfikować, używając Projektanta formularzy systemu Windows.  
    'Nie należy modyfikować za pomocą edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart8()
        'Kod projektanta Windows Forms 
        '
        'ch_crx_ZrobKopie
        '
        Me.ch_crx_ZrobKopie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_crx_ZrobKopie.AutoSize = True
        Me.ch_crx_ZrobKopie.Location = New System.Drawing.Point(281, 188)
        Me.ch_crx_ZrobKopie.Name = "ch_crx_ZrobKopie"
        Me.ch_crx_ZrobKopie.Size = New System.Drawing.Size(180, 17)
        Me.ch_crx_ZrobKopie.TabIndex = 3
        Me.ch_crx_ZrobKopie.Text = "Zrób kopię wzorców w katalogu:"
        Me.ch_crx_ZrobKopie.UseVisualStyleBackColor = True
        '
        'lk_crx_zaznacz_wzorce
        '
        Me.lk_crx_zaznacz_wzorce.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lk_crx_zaznacz_wzorce.AutoSize = True
        Me.lk_crx_zaznacz_wzorce.LinkColor = System.Drawing.Color.Black
        Me.lk_crx_zaznacz_wzorce.Location = New System.Drawing.Point(3, 189)
        Me.lk_crx_zaznacz_wzorce.Name = "lk_crx_zaznacz_wzorce"
        Me.lk_crx_zaznacz_wzorce.Size = New System.Drawing.Size(85, 13)
        Me.lk_crx_zaznacz_wzorce.TabIndex = 1
        Me.lk_crx_zaznacz_wzorce.TabStop = True
        Me.lk_crx_zaznacz_wzorce.Text = "Zaznacz wzorce"
        '
        'ch_crx_OznaczZewn
        '
        Me.ch_crx_OznaczZewn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_crx_OznaczZewn.AutoSize = True
        Me.ch_crx_OznaczZewn.Location = New System.Drawing.Point(94, 188)
        Me.ch_crx_OznaczZewn.Name = "ch_crx_OznaczZewn"
        Me.ch_crx_OznaczZewn.Size = New System.Drawing.Size(179, 17)
        Me.ch_crx_OznaczZewn.TabIndex = 2
        Me.ch_crx_OznaczZewn.Text = "Oznacz wzorce jako zewnętrzne"
        Me.ToolTip1.SetToolTip(Me.ch_crx_OznaczZewn, "Oznacza przerobione wzorce jako zewnętrzne (jak były własne)")
        Me.ch_crx_OznaczZewn.UseVisualStyleBackColor = True
        '
        'pnl_crx_operacje
        '
        Me.pnl_crx_operacje.BackColor = System.Drawing.Color.DarkSalmon
        Me.pnl_crx_operacje.Controls.Add(Me.tbc_Crx_operacje)
        Me.pnl_crx_operacje.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_crx_operacje.Location = New System.Drawing.Point(3, 281)
        Me.pnl_crx_operacje.Name = "pnl_crx_operacje"
        Me.pnl_crx_operacje.Size = New System.Drawing.Size(890, 160)
        Me.pnl_crx_operacje.TabIndex = 3
        '
        'tbc_Crx_operacje
        '
        Me.tbc_Crx_operacje.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbc_Crx_operacje.Controls.Add(Me.tab_crx_nagl_stopka)
        Me.tbc_Crx_operacje.Controls.Add(Me.tab_crx_mpp)
        Me.tbc_Crx_operacje.Controls.Add(Me.tab_crx_PlatOdb)
        Me.tbc_Crx_operacje.Controls.Add(Me.tab_crx_Kwadraty)
        Me.tbc_Crx_operacje.Controls.Add(Me.tab_crx_JPKVAT)
        Me.tbc_Crx_operacje.Controls.Add(Me.tab_crx_KSefQR)
        Me.tbc_Crx_operacje.Location = New System.Drawing.Point(0, 6)
        Me.tbc_Crx_operacje.Name = "tbc_Crx_operacje"
        Me.tbc_Crx_operacje.SelectedIndex = 0
        Me.tbc_Crx_operacje.Size = New System.Drawing.Size(890, 151)
        Me.tbc_Crx_operacje.TabIndex = 0
        '
        'tab_crx_nagl_stopka
        '
        Me.tab_crx_nagl_stopka.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tab_crx_nagl_stopka.Controls.Add(Me.bt_crx_NagStop_Wgraj)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.num_crx_NagStop_StoNowa)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.lb_crx_NagStop_StoNowa)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.lb_crx_NagStop_StoAkt)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.lb_crx_NagStop_StoMin)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.tx_crx_NagStop_StoAkt)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.tx_crx_NagStop_StoMin)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.num_crx_NagStop_NagNowa)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.lb_crx_NagStop_NagNowa)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.lb_crx_NagStop_NagAkt)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.lb_crx_NagStop_NagMin)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.tx_crx_NagStop_NagAkt)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.tx_crx_NagStop_NagMin)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.ch_crx_NagStop_Stopka)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.ch_crx_NagStop_Naglowek)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.lb_crx_NagStop_info)
        Me.tab_crx_nagl_stopka.Controls.Add(Me.bt_crx_NagStop_Przerob)
        Me.tab_crx_nagl_stopka.Location = New System.Drawing.Point(4, 22)
        Me.tab_crx_nagl_stopka.Name = "tab_crx_nagl_stopka"
        Me.tab_crx_nagl_stopka.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_crx_nagl_stopka.Size = New System.Drawing.Size(882, 125)
        Me.tab_crx_nagl_stopka.TabIndex = 1
        Me.tab_crx_nagl_stopka.Text = "Wysokość Nagłówka/Stopki"
        '
        'bt_crx_NagStop_Wgraj
        '
        Me.bt_crx_NagStop_Wgraj.Image = Global.CynoZa.My.Resources.Resources.Files_icon_12x12
        Me.bt_crx_NagStop_Wgraj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_crx_NagStop_Wgraj.Location = New System.Drawing.Point(291, 95)
        Me.bt_crx_NagStop_Wgraj.Name = "bt_crx_NagStop_Wgraj"
        Me.bt_crx_NagStop_Wgraj.Size = New System.Drawing.Size(278, 25)
        Me.bt_crx_NagStop_Wgraj.TabIndex = 16
        Me.bt_crx_NagStop_Wgraj.Text = "&Wgraj dane z aktualnie podświetlonego wzorca"
        Me.bt_crx_NagStop_Wgraj.UseVisualStyleBackColor = True
        '
        'num_crx_NagStop_StoNowa
        '
        Me.num_crx_NagStop_StoNowa.DecimalPlaces = 2
        Me.num_crx_NagStop_StoNowa.Enabled = False
        Me.num_crx_NagStop_StoNowa.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.num_crx_NagStop_StoNowa.Location = New System.Drawing.Point(678, 60)
        Me.num_crx_NagStop_StoNowa.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.num_crx_NagStop_StoNowa.Name = "num_crx_NagStop_StoNowa"
        Me.num_crx_NagStop_StoNowa.Size = New System.Drawing.Size(68, 20)
        Me.num_crx_NagStop_StoNowa.TabIndex = 14
        '
        'lb_crx_NagStop_StoNowa
        '
        Me.lb_crx_NagStop_StoNowa.AutoSize = True
        Me.lb_crx_NagStop_StoNowa.Enabled = False
        Me.lb_crx_NagStop_StoNowa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_NagStop_StoNowa.Location = New System.Drawing.Point(571, 58)
        Me.lb_crx_NagStop_StoNowa.Name = "lb_crx_NagStop_StoNowa"
        Me.lb_crx_NagStop_StoNowa.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_NagStop_StoNowa.Size = New System.Drawing.Size(101, 19)
        Me.lb_crx_NagStop_StoNowa.TabIndex = 13
        Me.lb_crx_NagStop_StoNowa.Text = "Nowa wartość (cm):"
        '
        'lb_crx_NagStop_StoAkt
        '
        Me.lb_crx_NagStop_StoAkt.AutoSize = True
        Me.lb_crx_NagStop_StoAkt.Enabled = False
        Me.lb_crx_NagStop_StoAkt.Location = New System.Drawing.Point(399, 58)
        Me.lb_crx_NagStop_StoAkt.Name = "lb_crx_NagStop_StoAkt"
        Me.lb_crx_NagStop_StoAkt.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_NagStop_StoAkt.Size = New System.Drawing.Size(75, 19)
        Me.lb_crx_NagStop_StoAkt.TabIndex = 11
        Me.lb_crx_NagStop_StoAkt.Text = "Aktualna (cm):"
        '
        'lb_crx_NagStop_StoMin
        '
        Me.lb_crx_NagStop_StoMin.AutoSize = True
        Me.lb_crx_NagStop_StoMin.Enabled = False
        Me.lb_crx_NagStop_StoMin.Location = New System.Drawing.Point(229, 58)
        Me.lb_crx_NagStop_StoMin.Name = "lb_crx_NagStop_StoMin"
        Me.lb_crx_NagStop_StoMin.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_NagStop_StoMin.Size = New System.Drawing.Size(80, 19)
        Me.lb_crx_NagStop_StoMin.TabIndex = 9
        Me.lb_crx_NagStop_StoMin.Text = "Minimalna (cm):"
        '
        'tx_crx_NagStop_StoAkt
        '
        Me.tx_crx_NagStop_StoAkt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tx_crx_NagStop_StoAkt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_crx_NagStop_StoAkt.Enabled = False
        Me.tx_crx_NagStop_StoAkt.Location = New System.Drawing.Point(480, 64)
        Me.tx_crx_NagStop_StoAkt.Name = "tx_crx_NagStop_StoAkt"
        Me.tx_crx_NagStop_StoAkt.ReadOnly = True
        Me.tx_crx_NagStop_StoAkt.Size = New System.Drawing.Size(61, 13)
        Me.tx_crx_NagStop_StoAkt.TabIndex = 12
        Me.tx_crx_NagStop_StoAkt.Text = "0.00"
        '
        'tx_crx_NagStop_StoMin
        '
        Me.tx_crx_NagStop_StoMin.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tx_crx_NagStop_StoMin.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_crx_NagStop_StoMin.Enabled = False
        Me.tx_crx_NagStop_StoMin.Location = New System.Drawing.Point(315, 64)
        Me.tx_crx_NagStop_StoMin.Name = "tx_crx_NagStop_StoMin"
        Me.tx_crx_NagStop_StoMin.ReadOnly = True
        Me.tx_crx_NagStop_StoMin.Size = New System.Drawing.Size(61, 13)
        Me.tx_crx_NagStop_StoMin.TabIndex = 10
        Me.tx_crx_NagStop_StoMin.Text = "0.00"
        '
        'num_crx_NagStop_NagNowa
        '
        Me.num_crx_NagStop_NagNowa.DecimalPlaces = 2
        Me.num_crx_NagStop_NagNowa.Enabled = False
        Me.num_crx_NagStop_NagNowa.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.num_crx_NagStop_NagNowa.Location = New System.Drawing.Point(678, 34)
        Me.num_crx_NagStop_NagNowa.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.num_crx_NagStop_NagNowa.Name = "num_crx_NagStop_NagNowa"
        Me.num_crx_NagStop_NagNowa.Size = New System.Drawing.Size(68, 20)
        Me.num_crx_NagStop_NagNowa.TabIndex = 7
        '
        'lb_crx_NagStop_NagNowa
        '
        Me.lb_crx_NagStop_NagNowa.AutoSize = True
        Me.lb_crx_NagStop_NagNowa.Enabled = False
        Me.lb_crx_NagStop_NagNowa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_NagStop_NagNowa.Location = New System.Drawing.Point(571, 32)
        Me.lb_crx_NagStop_NagNowa.Name = "lb_crx_NagStop_NagNowa"
        Me.lb_crx_NagStop_NagNowa.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_NagStop_NagNowa.Size = New System.Drawing.Size(101, 19)
        Me.lb_crx_NagStop_NagNowa.TabIndex = 6
        Me.lb_crx_NagStop_NagNowa.Text = "Nowa wartość (cm):"
        '
        'lb_crx_NagStop_NagAkt
        '
        Me.lb_crx_NagStop_NagAkt.AutoSize = True
        Me.lb_crx_NagStop_NagAkt.Enabled = False
        Me.lb_crx_NagStop_NagAkt.Location = New System.Drawing.Point(399, 32)
        Me.lb_crx_NagStop_NagAkt.Name = "lb_crx_NagStop_NagAkt"
        Me.lb_crx_NagStop_NagAkt.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_NagStop_NagAkt.Size = New System.Drawing.Size(75, 19)
        Me.lb_crx_NagStop_NagAkt.TabIndex = 4
        Me.lb_crx_NagStop_NagAkt.Text = "Aktualna (cm):"
        '
        'lb_crx_NagStop_NagMin
        '
        Me.lb_crx_NagStop_NagMin.AutoSize = True
        Me.lb_crx_NagStop_NagMin.Enabled = False
        Me.lb_crx_NagStop_NagMin.Location = New System.Drawing.Point(229, 32)
        Me.lb_crx_NagStop_NagMin.Name = "lb_crx_NagStop_NagMin"
        Me.lb_crx_NagStop_NagMin.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_NagStop_NagMin.Size = New System.Drawing.Size(80, 19)
        Me.lb_crx_NagStop_NagMin.TabIndex = 2
        Me.lb_crx_NagStop_NagMin.Text = "Minimalna (cm):"
        '
        'tx_crx_NagStop_NagAkt
        '
        Me.tx_crx_NagStop_NagAkt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tx_crx_NagStop_NagAkt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_crx_NagStop_NagAkt.Enabled = False
        Me.tx_crx_NagStop_NagAkt.Location = New System.Drawing.Point(480, 38)
        Me.tx_crx_NagStop_NagAkt.Name = "tx_crx_NagStop_NagAkt"
        Me.tx_crx_NagStop_NagAkt.ReadOnly = True
        Me.tx_crx_NagStop_NagAkt.Size = New System.Drawing.Size(61, 13)
        Me.tx_crx_NagStop_NagAkt.TabIndex = 5
        Me.tx_crx_NagStop_NagAkt.Text = "0.00"
        '
        'tx_crx_NagStop_NagMin
        '
        Me.tx_crx_NagStop_NagMin.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tx_crx_NagStop_NagMin.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_crx_NagStop_NagMin.Enabled = False
        Me.tx_crx_NagStop_NagMin.Location = New System.Drawing.Point(315, 38)
        Me.tx_crx_NagStop_NagMin.Name = "tx_crx_NagStop_NagMin"
        Me.tx_crx_NagStop_NagMin.ReadOnly = True
        Me.tx_crx_NagStop_NagMin.Size = New System.Drawing.Size(61, 13)
        Me.tx_crx_NagStop_NagMin.TabIndex = 3
        Me.tx_crx_NagStop_NagMin.Text = "0.00"
        '
        'ch_crx_NagStop_Stopka
        '
        Me.ch_crx_NagStop_Stopka.AutoSize = True
        Me.ch_crx_NagStop_Stopka.Location = New System.Drawing.Point(12, 63)
        Me.ch_crx_NagStop_Stopka.Name = "ch_crx_NagStop_Stopka"
        Me.ch_crx_NagStop_Stopka.Size = New System.Drawing.Size(179, 17)
        Me.ch_crx_NagStop_Stopka.TabIndex = 8
        Me.ch_crx_NagStop_Stopka.Text = "Zmiana wysokości Stopki Strony"
        Me.ch_crx_NagStop_Stopka.UseVisualStyleBackColor = True
        '
        'ch_crx_NagStop_Naglowek
        '
        Me.ch_crx_NagStop_Naglowek.AutoSize = True
        Me.ch_crx_NagStop_Naglowek.Location = New System.Drawing.Point(12, 37)
        Me.ch_crx_NagStop_Naglowek.Name = "ch_crx_NagStop_Naglowek"
        Me.ch_crx_NagStop_Naglowek.Size = New System.Drawing.Size(207, 17)
        Me.ch_crx_NagStop_Naglowek.TabIndex = 1
        Me.ch_crx_NagStop_Naglowek.Text = "Zmiana wysokości Nagłówka Raportu"
        Me.ch_crx_NagStop_Naglowek.UseVisualStyleBackColor = True
        '
        'lb_crx_NagStop_info
        '
        Me.lb_crx_NagStop_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_crx_NagStop_info.AutoSize = True
        Me.lb_crx_NagStop_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_NagStop_info.Location = New System.Drawing.Point(282, 5)
        Me.lb_crx_NagStop_info.Name = "lb_crx_NagStop_info"
        Me.lb_crx_NagStop_info.Size = New System.Drawing.Size(323, 16)
        Me.lb_crx_NagStop_info.TabIndex = 0
        Me.lb_crx_NagStop_info.Text = "Zmiana wysokości Nagłówka/Stopki Wydruku"
        '
        'bt_crx_NagStop_Przerob
        '
        Me.bt_crx_NagStop_Przerob.Image = Global.CynoZa.My.Resources.Resources.Synchronize_16x16
        Me.bt_crx_NagStop_Przerob.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_crx_NagStop_Przerob.Location = New System.Drawing.Point(12, 95)
        Me.bt_crx_NagStop_Przerob.Name = "bt_crx_NagStop_Przerob"
        Me.bt_crx_NagStop_Przerob.Size = New System.Drawing.Size(132, 25)
        Me.bt_crx_NagStop_Przerob.TabIndex = 15
        Me.bt_crx_NagStop_Przerob.Text = "&Przerób wzorce"
        Me.bt_crx_NagStop_Przerob.UseVisualStyleBackColor = True
        '
        'tab_crx_mpp
        '
        Me.tab_crx_mpp.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tab_crx_mpp.Controls.Add(Me.lb_crx_mpp_jezyk)
        Me.tab_crx_mpp.Controls.Add(Me.lk_crx_mpp_jezyk)
        Me.tab_crx_mpp.Controls.Add(Me.lb_crx_mpp_info2)
        Me.tab_crx_mpp.Controls.Add(Me.lb_crx_mpp_info)
        Me.tab_crx_mpp.Controls.Add(Me.bt_crx_mpp_wykonaj)
        Me.tab_crx_mpp.Location = New System.Drawing.Point(4, 22)
        Me.tab_crx_mpp.Name = "tab_crx_mpp"
        Me.tab_crx_mpp.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_crx_mpp.Size = New System.Drawing.Size(882, 125)
        Me.tab_crx_mpp.TabIndex = 0
        Me.tab_crx_mpp.Text = "Napis MPP"
        '
        'lb_crx_mpp_jezyk
        '
        Me.lb_crx_mpp_jezyk.AutoSize = True
        Me.lb_crx_mpp_jezyk.Location = New System.Drawing.Point(217, 103)
        Me.lb_crx_mpp_jezyk.Name = "lb_crx_mpp_jezyk"
        Me.lb_crx_mpp_jezyk.Size = New System.Drawing.Size(544, 13)
        Me.lb_crx_mpp_jezyk.TabIndex = 4
        Me.lb_crx_mpp_jezyk.Text = "Wersja językowa wzorca jest ustalana na podstawie wybranego języka, w jakim generu" & _
    "jest kwota ""słownie"""
        '
        'lk_crx_mpp_jezyk
        '
        Me.lk_crx_mpp_jezyk.AutoSize = True
        Me.lk_crx_mpp_jezyk.LinkColor = System.Drawing.Color.Black
        Me.lk_crx_mpp_jezyk.Location = New System.Drawing.Point(217, 82)
        Me.lk_crx_mpp_jezyk.Name = "lk_crx_mpp_jezyk"
        Me.lk_crx_mpp_jezyk.Size = New System.Drawing.Size(45, 13)
        Me.lk_crx_mpp_jezyk.TabIndex = 3
        Me.lk_crx_mpp_jezyk.TabStop = True
        Me.lk_crx_mpp_jezyk.Text = "Wybierz"
        '
        'lb_crx_mpp_info2
        '
        Me.lb_crx_mpp_info2.AutoSize = True
        Me.lb_crx_mpp_info2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_mpp_info2.Location = New System.Drawing.Point(20, 57)
        Me.lb_crx_mpp_info2.Name = "lb_crx_mpp_info2"
        Me.lb_crx_mpp_info2.Size = New System.Drawing.Size(339, 16)
        Me.lb_crx_mpp_info2.TabIndex = 1
        Me.lb_crx_mpp_info2.Text = "Wzorce już przerobione będą pominięte automatycznie. "
        '
        'lb_crx_mpp_info
        '
        Me.lb_crx_mpp_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_crx_mpp_info.AutoSize = True
        Me.lb_crx_mpp_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_mpp_info.Location = New System.Drawing.Point(66, 18)
        Me.lb_crx_mpp_info.Name = "lb_crx_mpp_info"
        Me.lb_crx_mpp_info.Size = New System.Drawing.Size(765, 16)
        Me.lb_crx_mpp_info.TabIndex = 0
        Me.lb_crx_mpp_info.Text = "Dorabianie obsługi funkcji Metody Podzieloniej Płantości do starych wzorców wydru" & _
    "ku FS/KFS dla GT od 1.58"
        '
        'bt_crx_mpp_wykonaj
        '
        Me.bt_crx_mpp_wykonaj.Image = Global.CynoZa.My.Resources.Resources.Synchronize_16x16
        Me.bt_crx_mpp_wykonaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_crx_mpp_wykonaj.Location = New System.Drawing.Point(23, 76)
        Me.bt_crx_mpp_wykonaj.Name = "bt_crx_mpp_wykonaj"
        Me.bt_crx_mpp_wykonaj.Size = New System.Drawing.Size(132, 25)
        Me.bt_crx_mpp_wykonaj.TabIndex = 2
        Me.bt_crx_mpp_wykonaj.Text = "&Przerób wzorce"
        Me.bt_crx_mpp_wykonaj.UseVisualStyleBackColor = True
        '
        'tab_crx_PlatOdb
        '
        Me.tab_crx_PlatOdb.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tab_crx_PlatOdb.Controls.Add(Me.ch_crx_NrNipOdbiorca)
        Me.tab_crx_PlatOdb.Controls.Add(Me.bt_crx_PlaOdb_Cofnij)
        Me.tab_crx_PlatOdb.Controls.Add(Me.lb_crx_PlaOdb_info)
        Me.tab_crx_PlatOdb.Controls.Add(Me.bt_crx_PlaOdb)
        Me.tab_crx_PlatOdb.Location = New System.Drawing.Point(4, 22)
        Me.tab_crx_PlatOdb.Name = "tab_crx_PlatOdb"
        Me.tab_crx_PlatOdb.Size = New System.Drawing.Size(882, 125)
        Me.tab_crx_PlatOdb.TabIndex = 2
        Me.tab_crx_PlatOdb.Text = "Drukowanie Odbiorcy gdy Inny niż Płatnik"
        '
        'ch_crx_NrNipOdbiorca
        '
        Me.ch_crx_NrNipOdbiorca.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_crx_NrNipOdbiorca.AutoSize = True
        Me.ch_crx_NrNipOdbiorca.Checked = True
        Me.ch_crx_NrNipOdbiorca.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_crx_NrNipOdbiorca.Location = New System.Drawing.Point(338, 47)
        Me.ch_crx_NrNipOdbiorca.Name = "ch_crx_NrNipOdbiorca"
        Me.ch_crx_NrNipOdbiorca.Size = New System.Drawing.Size(193, 17)
        Me.ch_crx_NrNipOdbiorca.TabIndex = 1
        Me.ch_crx_NrNipOdbiorca.Text = "Dodaj drukowanie NIP do Odbiorcy"
        Me.ToolTip1.SetToolTip(Me.ch_crx_NrNipOdbiorca, "Oznacza przerobione wzorce jako zewnętrzne (jak były własne)")
        Me.ch_crx_NrNipOdbiorca.UseVisualStyleBackColor = True
        '
        'bt_crx_PlaOdb_Cofnij
        '
        Me.bt_crx_PlaOdb_Cofnij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_crx_PlaOdb_Cofnij.Image = Global.CynoZa.My.Resources.Resources.Delete_16x16
        Me.bt_crx_PlaOdb_Cofnij.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_crx_PlaOdb_Cofnij.Location = New System.Drawing.Point(608, 66)
        Me.bt_crx_PlaOdb_Cofnij.Name = "bt_crx_PlaOdb_Cofnij"
        Me.bt_crx_PlaOdb_Cofnij.Size = New System.Drawing.Size(196, 46)
        Me.bt_crx_PlaOdb_Cofnij.TabIndex = 3
        Me.bt_crx_PlaOdb_Cofnij.Text = "&Przerób wzorce - COFNIJ Zmiany"
        Me.bt_crx_PlaOdb_Cofnij.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_crx_PlaOdb_Cofnij.UseVisualStyleBackColor = True
        '
        'lb_crx_PlaOdb_info
        '
        Me.lb_crx_PlaOdb_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_crx_PlaOdb_info.AutoSize = True
        Me.lb_crx_PlaOdb_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_PlaOdb_info.Location = New System.Drawing.Point(139, 18)
        Me.lb_crx_PlaOdb_info.Name = "lb_crx_PlaOdb_info"
        Me.lb_crx_PlaOdb_info.Size = New System.Drawing.Size(597, 16)
        Me.lb_crx_PlaOdb_info.TabIndex = 0
        Me.lb_crx_PlaOdb_info.Text = "Dorabianie funkcji Drukowania Odbiorcy TYLKO gdy jest inny niż płatnik (FS/KFS/WZ)"
        '
        'bt_crx_PlaOdb
        '
        Me.bt_crx_PlaOdb.Image = Global.CynoZa.My.Resources.Resources.Synchronize_16x16
        Me.bt_crx_PlaOdb.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_crx_PlaOdb.Location = New System.Drawing.Point(66, 66)
        Me.bt_crx_PlaOdb.Name = "bt_crx_PlaOdb"
        Me.bt_crx_PlaOdb.Size = New System.Drawing.Size(196, 46)
        Me.bt_crx_PlaOdb.TabIndex = 2
        Me.bt_crx_PlaOdb.Text = "&Przerób wzorce - WPROWADŹ Zmiany"
        Me.bt_crx_PlaOdb.UseVisualStyleBackColor = True
        '
        'tab_crx_Kwadraty
        '
        Me.tab_crx_Kwadraty.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tab_crx_Kwadraty.Controls.Add(Me.bt_crx_kwadraty_cofnij)
        Me.tab_crx_Kwadraty.Controls.Add(Me.bt_crx_kwadraty_przerob)
        Me.tab_crx_Kwadraty.Controls.Add(Me.lb_crx_Kwadraty_info)
        Me.tab_crx_Kwadraty.Location = New System.Drawing.Point(4, 22)
        Me.tab_crx_Kwadraty.Name = "tab_crx_Kwadraty"
        Me.tab_crx_Kwadraty.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_crx_Kwadraty.Size = New System.Drawing.Size(882, 125)
        Me.tab_crx_Kwadraty.TabIndex = 3
        Me.tab_crx_Kwadraty.Text = "Usunięcie kwadratów w podpisach"
        '
        'bt_crx_kwadraty_cofnij
        '
        Me.bt_crx_kwadraty_cofnij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_crx_kwadraty_cofnij.Image = Global.CynoZa.My.Resources.Resources.Delete_16x16
        Me.bt_crx_kwadraty_cofnij.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_crx_kwadraty_cofnij.Location = New System.Drawing.Point(608, 66)
        Me.bt_crx_kwadraty_cofnij.Name = "bt_crx_kwadraty_cofnij"
        Me.bt_crx_kwadraty_cofnij.Size = New System.Drawing.Size(196, 46)
        Me.bt_crx_kwadraty_cofnij.TabIndex = 6
        Me.bt_crx_kwadraty_cofnij.Text = "&Przerób wzorce - COFNIJ Zmiany"
        Me.bt_crx_kwadraty_cofnij.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_crx_kwadraty_cofnij.UseVisualStyleBackColor = True
        '
        'bt_crx_kwadraty_przerob
        '
        Me.bt_crx_kwadraty_przerob.Image = Global.CynoZa.My.Resources.Resources.Synchronize_16x16
        Me.bt_crx_kwadraty_przerob.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_crx_kwadraty_przerob.Location = New System.Drawing.Point(66, 66)
        Me.bt_crx_kwadraty_przerob.Name = "bt_crx_kwadraty_przerob"
        Me.bt_crx_kwadraty_przerob.Size = New System.Drawing.Size(196, 46)
        Me.bt_crx_kwadraty_przerob.TabIndex = 5
        Me.bt_crx_kwadraty_przerob.Text = "&Przerób wzorce - WPROWADŹ Zmiany"
        Me.bt_crx_kwadraty_przerob.UseVisualStyleBackColor = True
        '
        'lb_crx_Kwadraty_info
        '
        Me.lb_crx_Kwadraty_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_crx_Kwadraty_info.AutoSize = True
        Me.lb_crx_Kwadraty_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_Kwadraty_info.Location = New System.Drawing.Point(86, 18)
        Me.lb_crx_Kwadraty_info.Name = "lb_crx_Kwadraty_info"
        Me.lb_crx_Kwadraty_info.Size = New System.Drawing.Size(664, 16)
        Me.lb_crx_Kwadraty_info.TabIndex = 3
        Me.lb_crx_Kwadraty_info.Text = "Wykasowanie kwadratów na podpisy Wystawiającego/Odbiorcy i zmniejszenie sekcji pod" & _
    "pisów"
        '
        'tab_crx_JPKVAT
        '
        Me.tab_crx_JPKVAT.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tab_crx_JPKVAT.Controls.Add(Me.lk_CRX_JPKVAT_towary)
        Me.tab_crx_JPKVAT.Controls.Add(Me.ch_CRX_JPKVAT_towary)
        Me.tab_crx_JPKVAT.Controls.Add(Me.ch_CRX_JPKVAT_podsumowanie)
        Me.tab_crx_JPKVAT.Controls.Add(Me.lb_crx_JPKVAT_info)
        Me.tab_crx_JPKVAT.Controls.Add(Me.bt_CRX_JPKVAT_cofnij)
        Me.tab_crx_JPKVAT.Controls.Add(Me.bt_CRX_JPKVAT_przerob)
        Me.tab_crx_JPKVAT.Location = New System.Drawing.Point(4, 22)
        Me.tab_crx_JPKVAT.Name = "tab_crx_JPKVAT"
        Me.tab_crx_JPKVAT.Size = New System.Drawing.Size(882, 125)
        Me.tab_crx_JPKVAT.TabIndex = 4
        Me.tab_crx_JPKVAT.Text = "Znaczniki JPK_VAT"
        '
        'lk_CRX_JPKVAT_towary
        '
        Me.lk_CRX_JPKVAT_towary.AutoSize = True
        Me.lk_CRX_JPKVAT_towary.Enabled = False
        Me.lk_CRX_JPKVAT_towary.LinkColor = System.Drawing.Color.Black
        Me.lk_CRX_JPKVAT_towary.Location = New System.Drawing.Point(424, 54)
        Me.lk_CRX_JPKVAT_towary.Name = "lk_CRX_JPKVAT_towary"
        Me.lk_CRX_JPKVAT_towary.Size = New System.Drawing.Size(45, 13)
        Me.lk_CRX_JPKVAT_towary.TabIndex = 5
        Me.lk_CRX_JPKVAT_towary.TabStop = True
        Me.lk_CRX_JPKVAT_towary.Text = "Wybierz"
        '
        'ch_CRX_JPKVAT_towary
        '
        Me.ch_CRX_JPKVAT_towary.AutoSize = True
        Me.ch_CRX_JPKVAT_towary.Location = New System.Drawing.Point(52, 53)
        Me.ch_CRX_JPKVAT_towary.Name = "ch_CRX_JPKVAT_towary"
        Me.ch_CRX_JPKVAT_towary.Size = New System.Drawing.Size(376, 17)
        Me.ch_CRX_JPKVAT_towary.TabIndex = 4
        Me.ch_CRX_JPKVAT_towary.Text = "Dodaj oznaczenie GTU na pozycji dokumentu, dodaj jako druga linia pod: "
        Me.ch_CRX_JPKVAT_towary.UseVisualStyleBackColor = True
        '
        'ch_CRX_JPKVAT_podsumowanie
        '
        Me.ch_CRX_JPKVAT_podsumowanie.AutoSize = True
        Me.ch_CRX_JPKVAT_podsumowanie.Location = New System.Drawing.Point(52, 30)
        Me.ch_CRX_JPKVAT_podsumowanie.Name = "ch_CRX_JPKVAT_podsumowanie"
        Me.ch_CRX_JPKVAT_podsumowanie.Size = New System.Drawing.Size(409, 17)
        Me.ch_CRX_JPKVAT_podsumowanie.TabIndex = 3
        Me.ch_CRX_JPKVAT_podsumowanie.Text = "Dodaj na dole faktury informację o znacznikach JPK_VAT dla całego dokuemntu"
        Me.ch_CRX_JPKVAT_podsumowanie.UseVisualStyleBackColor = True
        '
        'lb_crx_JPKVAT_info
        '
        Me.lb_crx_JPKVAT_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_crx_JPKVAT_info.AutoSize = True
        Me.lb_crx_JPKVAT_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_JPKVAT_info.Location = New System.Drawing.Point(194, 10)
        Me.lb_crx_JPKVAT_info.Name = "lb_crx_JPKVAT_info"
        Me.lb_crx_JPKVAT_info.Size = New System.Drawing.Size(493, 16)
        Me.lb_crx_JPKVAT_info.TabIndex = 0
        Me.lb_crx_JPKVAT_info.Text = "Dorobienie obsługi drukowania znaczników JPK_VAT na dokumentach"
        '
        'bt_CRX_JPKVAT_cofnij
        '
        Me.bt_CRX_JPKVAT_cofnij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_CRX_JPKVAT_cofnij.Image = Global.CynoZa.My.Resources.Resources.Delete_16x16
        Me.bt_CRX_JPKVAT_cofnij.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_CRX_JPKVAT_cofnij.Location = New System.Drawing.Point(532, 87)
        Me.bt_CRX_JPKVAT_cofnij.Name = "bt_CRX_JPKVAT_cofnij"
        Me.bt_CRX_JPKVAT_cofnij.Size = New System.Drawing.Size(256, 35)
        Me.bt_CRX_JPKVAT_cofnij.TabIndex = 2
        Me.bt_CRX_JPKVAT_cofnij.Text = "&Przerób wzorce - COFNIJ WSZYSTKIE Zmiany"
        Me.bt_CRX_JPKVAT_cofnij.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_CRX_JPKVAT_cofnij.UseVisualStyleBackColor = True
        '
        'bt_CRX_JPKVAT_przerob
        '
        Me.bt_CRX_JPKVAT_przerob.Image = Global.CynoZa.My.Resources.Resources.Synchronize_16x16
        Me.bt_CRX_JPKVAT_przerob.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_CRX_JPKVAT_przerob.Location = New System.Drawing.Point(110, 87)
        Me.bt_CRX_JPKVAT_przerob.Name = "bt_CRX_JPKVAT_przerob"
        Me.bt_CRX_JPKVAT_przerob.Size = New System.Drawing.Size(222, 35)
        Me.bt_CRX_JPKVAT_przerob.TabIndex = 1
        Me.bt_CRX_JPKVAT_przerob.Text = "&Przerób wzorce - WPROWADŹ Zmiany"
        Me.bt_CRX_JPKVAT_przerob.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_CRX_JPKVAT_przerob.UseVisualStyleBackColor = True
        '
        'tab_crx_KSefQR
        '
        Me.tab_crx_KSefQR.Controls.Add(Me.ch_crx_qr_male_importuj_ponownie)
        Me.tab_crx_KSefQR.Controls.Add(Me.lb_crx_qr_info3)
        Me.tab_crx_KSefQR.Controls.Add(Me.ch_crx_usun_kwadraty_podpisy)
        Me.tab_crx_KSefQR.Controls.Add(Me.ch_crx_qr_drukowanie_odbiorcy)
        Me.tab_crx_KSefQR.Controls.Add(Me.ch_crx_qr_NIPOdbiorcy)
        Me.tab_crx_KSefQR.Controls.Add(Me.ch_crx_qr_male)
        Me.tab_crx_KSefQR.Controls.Add(Me.lb_crx_qr_info2)
        Me.tab_crx_KSefQR.Controls.Add(Me.lb_crx_qr_info)
        Me.tab_crx_KSefQR.Controls.Add(Me.bt_crx_qr_wykonaj)
        Me.tab_crx_KSefQR.Location = New System.Drawing.Point(4, 22)
        Me.tab_crx_KSefQR.Name = "tab_crx_KSefQR"
        Me.tab_crx_KSefQR.Size = New System.Drawing.Size(882, 125)
        Me.tab_crx_KSefQR.TabIndex = 5
        Me.tab_crx_KSefQR.Text = "Kody QR KSeF"
        Me.tab_crx_KSefQR.UseVisualStyleBackColor = True
        '
        'ch_crx_qr_male_importuj_ponownie
        '
        Me.ch_crx_qr_male_importuj_ponownie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_crx_qr_male_importuj_ponownie.AutoSize = True
        Me.ch_crx_qr_male_importuj_ponownie.Checked = True
        Me.ch_crx_qr_male_importuj_ponownie.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_crx_qr_male_importuj_ponownie.Location = New System.Drawing.Point(655, 85)
        Me.ch_crx_qr_male_importuj_ponownie.Name = "ch_crx_qr_male_importuj_ponownie"
        Me.ch_crx_qr_male_importuj_ponownie.Size = New System.Drawing.Size(198, 30)
        Me.ch_crx_qr_male_importuj_ponownie.TabIndex = 5
        Me.ch_crx_qr_male_importuj_ponownie.Text = "Zaimportuj małe kody QR ponownie" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dla wzorców posiadających już kody"
        Me.ch_crx_qr_male_importuj_ponownie.UseVisualStyleBackColor = True
        '
        'lb_crx_qr_info3
        '
        Me.lb_crx_qr_info3.AutoSize = True
        Me.lb_crx_qr_info3.Location = New System.Drawing.Point(25, 93)
        Me.lb_crx_qr_info3.Name = "lb_crx_qr_info3"
        Me.lb_crx_qr_info3.Size = New System.Drawing.Size(340, 26)
        Me.lb_crx_qr_info3.TabIndex = 8
        Me.lb_crx_qr_info3.Text = "Wersja językowa wzorca jest ustalana na podstawie wybranego języka" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "w jakim generowana jest kwot" & _
    "a ""słownie"""
        '
        'ch_crx_usun_kwadraty_podpisy
        '
        Me.ch_crx_usun_kwadraty_podpisy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_crx_usun_kwadraty_podpisy.AutoSize = True
        Me.ch_crx_usun_kwadraty_podpisy.Location = New System.Drawing.Point(425, 76)
        Me.ch_crx_usun_kwadraty_podpisy.Name = "ch_crx_usun_kwadraty_podpisy"
        Me.ch_crx_usun_kwadraty_podpisy.Size = New System.Drawing.Size(191, 17)
        Me.ch_crx_usun_kwadraty_podpisy.TabIndex = 3
        Me.ch_crx_usun_kwadraty_podpisy.Text = "Usunięcie kwadratów w podpisach"
        Me.ch_crx_usun_kwadraty_podpisy.UseVisualStyleBackColor = True
        '
        'ch_crx_qr_drukowanie_odbiorcy
        '
        Me.ch_crx_qr_drukowanie_odbiorcy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_crx_qr_drukowanie_odbiorcy.AutoSize = True
        Me.ch_crx_qr_drukowanie_odbiorcy.Location = New System.Drawing.Point(425, 28)
        Me.ch_crx_qr_drukowanie_odbiorcy.Name = "ch_crx_qr_drukowanie_odbiorcy"
        Me.ch_crx_qr_drukowanie_odbiorcy.Size = New System.Drawing.Size(239, 17)
        Me.ch_crx_qr_drukowanie_odbiorcy.TabIndex = 1
        Me.ch_crx_qr_drukowanie_odbiorcy.Text = "Drukowanie odbiorcy gdy jest inny niż płatnik"
        Me.ch_crx_qr_drukowanie_odbiorcy.UseVisualStyleBackColor = True
        '
        'ch_crx_qr_NIPOdbiorcy
        '
        Me.ch_crx_qr_NIPOdbiorcy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_crx_qr_NIPOdbiorcy.AutoSize = True
        Me.ch_crx_qr_NIPOdbiorcy.Enabled = False
        Me.ch_crx_qr_NIPOdbiorcy.Location = New System.Drawing.Point(425, 52)
        Me.ch_crx_qr_NIPOdbiorcy.Name = "ch_crx_qr_NIPOdbiorcy"
        Me.ch_crx_qr_NIPOdbiorcy.Size = New System.Drawing.Size(193, 17)
        Me.ch_crx_qr_NIPOdbiorcy.TabIndex = 2
        Me.ch_crx_qr_NIPOdbiorcy.Text = "Dodaj drukowanie NIP do Odbiorcy"
        Me.ch_crx_qr_NIPOdbiorcy.UseVisualStyleBackColor = True
        '
        'ch_crx_qr_male
        '
        Me.ch_crx_qr_male.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_crx_qr_male.AutoSize = True
        Me.ch_crx_qr_male.Checked = True
        Me.ch_crx_qr_male.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_crx_qr_male.Location = New System.Drawing.Point(425, 100)
        Me.ch_crx_qr_male.Name = "ch_crx_qr_male"
        Me.ch_crx_qr_male.Size = New System.Drawing.Size(183, 17)
        Me.ch_crx_qr_male.TabIndex = 4
        Me.ch_crx_qr_male.Text = "Użyj mniejszych wersji kodów QR"
        Me.ch_crx_qr_male.UseVisualStyleBackColor = True
        '
        'lb_crx_qr_info2
        '
        Me.lb_crx_qr_info2.AutoSize = True
        Me.lb_crx_qr_info2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_qr_info2.Location = New System.Drawing.Point(25, 35)
        Me.lb_crx_qr_info2.Name = "lb_crx_qr_info2"
        Me.lb_crx_qr_info2.Size = New System.Drawing.Size(270, 13)
        Me.lb_crx_qr_info2.TabIndex = 6
        Me.lb_crx_qr_info2.Text = "Wzorce już przerobione będą pominięte automatycznie. "
        '
        'lb_crx_qr_info
        '
        Me.lb_crx_qr_info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_crx_qr_info.AutoSize = True
        Me.lb_crx_qr_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_qr_info.Location = New System.Drawing.Point(82, 5)
        Me.lb_crx_qr_info.Name = "lb_crx_qr_info"
        Me.lb_crx_qr_info.Size = New System.Drawing.Size(683, 16)
        Me.lb_crx_qr_info.TabIndex = 0
        Me.lb_crx_qr_info.Text = "Dorabianie obsługi funkcji kodów QR i numerów KSEF do starych wzorców wydruku dla " & _
    "GT od 1.87"
        '
        'bt_crx_qr_wykonaj
        '
        Me.bt_crx_qr_wykonaj.Image = Global.CynoZa.My.Resources.Resources.Synchronize_16x16
        Me.bt_crx_qr_wykonaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_crx_qr_wykonaj.Location = New System.Drawing.Point(25, 57)
        Me.bt_crx_qr_wykonaj.Name = "bt_crx_qr_wykonaj"
        Me.bt_crx_qr_wykonaj.Size = New System.Drawing.Size(140, 30)
        Me.bt_crx_qr_wykonaj.TabIndex = 7
        Me.bt_crx_qr_wykonaj.Text = "&Przerób wzorce"
        Me.bt_crx_qr_wykonaj.UseVisualStyleBackColor = True
        '
        'pnl_crx_top
        '
        Me.pnl_crx_top.Controls.Add(Me.pic_crx_plus)
        Me.pnl_crx_top.Controls.Add(Me.lb_crx_pdm)
        Me.pnl_crx_top.Controls.Add(Me.cmb_pdm11_crx)
        Me.pnl_crx_top.Controls.Add(Me.lb_crx_ZrodloWzorce)
        Me.pnl_crx_top.Controls.Add(Me.lk_crx_ZrodloWzorce)
        Me.pnl_crx_top.Controls.Add(Me.lb_crx_TypWzorcow)
        Me.pnl_crx_top.Controls.Add(Me.lk_crx_TypWzorcow)
        Me.pnl_crx_top.Controls.Add(Me.lb_crx_StatusWzorcow)
        Me.pnl_crx_top.Controls.Add(Me.lk_crx_StatusWzorcow)
        Me.pnl_crx_top.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_crx_top.Location = New System.Drawing.Point(3, 37)
        Me.pnl_crx_top.Name = "pnl_crx_top"
        Me.pnl_crx_top.Size = New System.Drawing.Size(890, 31)
        Me.pnl_crx_top.TabIndex = 1
        '
        'pic_crx_plus
        '
        Me.pic_crx_plus.Image = Global.CynoZa.My.Resources.Resources.CynoZa_Plus_32x32
        Me.pic_crx_plus.Location = New System.Drawing.Point(3, 3)
        Me.pic_crx_plus.Name = "pic_crx_plus"
        Me.pic_crx_plus.Size = New System.Drawing.Size(25, 25)
        Me.pic_crx_plus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_crx_plus.TabIndex = 6
        Me.pic_crx_plus.TabStop = False
        '
        'lb_crx_pdm
        '
        Me.lb_crx_pdm.AutoSize = True
        Me.lb_crx_pdm.Location = New System.Drawing.Point(34, 0)
        Me.lb_crx_pdm.Name = "lb_crx_pdm"
        Me.lb_crx_pdm.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_pdm.Size = New System.Drawing.Size(66, 19)
        Me.lb_crx_pdm.TabIndex = 0
        Me.lb_crx_pdm.Text = "Podmiot GT:"
        '
        'cmb_pdm11_crx
        '
        Me.cmb_pdm11_crx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm11_crx.FormattingEnabled = True
        Me.cmb_pdm11_crx.Location = New System.Drawing.Point(106, 3)
        Me.cmb_pdm11_crx.Name = "cmb_pdm11_crx"
        Me.cmb_pdm11_crx.Size = New System.Drawing.Size(269, 21)
        Me.cmb_pdm11_crx.TabIndex = 1
        '
        'lb_crx_ZrodloWzorce
        '
        Me.lb_crx_ZrodloWzorce.AutoSize = True
        Me.lb_crx_ZrodloWzorce.Location = New System.Drawing.Point(381, 0)
        Me.lb_crx_ZrodloWzorce.Name = "lb_crx_ZrodloWzorce"
        Me.lb_crx_ZrodloWzorce.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_ZrodloWzorce.Size = New System.Drawing.Size(87, 19)
        Me.lb_crx_ZrodloWzorce.TabIndex = 2
        Me.lb_crx_ZrodloWzorce.Text = "Wzorce o źródle:"
        '
        'lk_crx_ZrodloWzorce
        '
        Me.lk_crx_ZrodloWzorce.AutoSize = True
        Me.lk_crx_ZrodloWzorce.LinkColor = System.Drawing.Color.Black
        Me.lk_crx_ZrodloWzorce.Location = New System.Drawing.Point(474, 0)
        Me.lk_crx_ZrodloWzorce.Name = "lk_crx_ZrodloWzorce"
        Me.lk_crx_ZrodloWzorce.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lk_crx_ZrodloWzorce.Size = New System.Drawing.Size(45, 19)
        Me.lk_crx_ZrodloWzorce.TabIndex = 3
        Me.lk_crx_ZrodloWzorce.TabStop = True
        Me.lk_crx_ZrodloWzorce.Text = "Wybierz"
        '
        'lb_crx_TypWzorcow
        '
        Me.lb_crx_TypWzorcow.AutoSize = True
        Me.lb_crx_TypWzorcow.Location = New System.Drawing.Point(525, 0)
        Me.lb_crx_TypWzorcow.Name = "lb_crx_TypWzorcow"
        Me.lb_crx_TypWzorcow.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_TypWzorcow.Size = New System.Drawing.Size(28, 19)
        Me.lb_crx_TypWzorcow.TabIndex = 4
        Me.lb_crx_TypWzorcow.Text = "Typ:"
        '
        'lk_crx_TypWzorcow
        '
        Me.lk_crx_TypWzorcow.AutoSize = True
        Me.lk_crx_TypWzorcow.LinkColor = System.Drawing.Color.Black
        Me.lk_crx_TypWzorcow.Location = New System.Drawing.Point(559, 0)
        Me.lk_crx_TypWzorcow.MaximumSize = New System.Drawing.Size(150, 0)
        Me.lk_crx_TypWzorcow.Name = "lk_crx_TypWzorcow"
        Me.lk_crx_TypWzorcow.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lk_crx_TypWzorcow.Size = New System.Drawing.Size(45, 19)
        Me.lk_crx_TypWzorcow.TabIndex = 5
        Me.lk_crx_TypWzorcow.TabStop = True
        Me.lk_crx_TypWzorcow.Text = "Wybierz"
        '
        'lb_crx_StatusWzorcow
        '
        Me.lb_crx_StatusWzorcow.AutoSize = True
        Me.lb_crx_StatusWzorcow.Location = New System.Drawing.Point(610, 0)
        Me.lb_crx_StatusWzorcow.Name = "lb_crx_StatusWzorcow"
        Me.lb_crx_StatusWzorcow.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lb_crx_StatusWzorcow.Size = New System.Drawing.Size(40, 19)
        Me.lb_crx_StatusWzorcow.TabIndex = 7
        Me.lb_crx_StatusWzorcow.Text = "Status:"
        '
        'lk_crx_StatusWzorcow
        '
        Me.lk_crx_StatusWzorcow.AutoSize = True
        Me.lk_crx_StatusWzorcow.LinkColor = System.Drawing.Color.Black
        Me.lk_crx_StatusWzorcow.Location = New System.Drawing.Point(656, 0)
        Me.lk_crx_StatusWzorcow.MaximumSize = New System.Drawing.Size(150, 0)
        Me.lk_crx_StatusWzorcow.Name = "lk_crx_StatusWzorcow"
        Me.lk_crx_StatusWzorcow.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lk_crx_StatusWzorcow.Size = New System.Drawing.Size(45, 19)
        Me.lk_crx_StatusWzorcow.TabIndex = 8
        Me.lk_crx_StatusWzorcow.TabStop = True
        Me.lk_crx_StatusWzorcow.Text = "Wybierz"
        '
        'pnl_crx_top_info
        '
        Me.pnl_crx_top_info.Controls.Add(Me.lb_crx_WzorcePoprawa_Info)
        Me.pnl_crx_top_info.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_crx_top_info.Location = New System.Drawing.Point(3, 3)
        Me.pnl_crx_top_info.Name = "pnl_crx_top_info"
        Me.pnl_crx_top_info.Size = New System.Drawing.Size(890, 34)
        Me.pnl_crx_top_info.TabIndex = 0
        '
        'lb_crx_WzorcePoprawa_Info
        '
        Me.lb_crx_WzorcePoprawa_Info.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_crx_WzorcePoprawa_Info.AutoSize = True
        Me.lb_crx_WzorcePoprawa_Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_crx_WzorcePoprawa_Info.Location = New System.Drawing.Point(136, 8)
        Me.lb_crx_WzorcePoprawa_Info.Name = "lb_crx_WzorcePoprawa_Info"
        Me.lb_crx_WzorcePoprawa_Info.Size = New System.Drawing.Size(596, 20)
        Me.lb_crx_WzorcePoprawa_Info.TabIndex = 0
        Me.lb_crx_WzorcePoprawa_Info.Text = "Zbiorcza poprawa graficznych, zewnętrznych i własnych wzorców wydruku"
        '
        'TabWzorceDomyslne
        '
        Me.TabWzorceDomyslne.BackColor = System.Drawing.Color.GhostWhite
        Me.TabWzorceDomyslne.Controls.Add(Me.lb_DomyslneWzorceOpis)
        Me.TabWzorceDomyslne.Controls.Add(Me.grid_WzorceDomyslne)
        Me.TabWzorceDomyslne.Controls.Add(Me.cmb_pdm7)
        Me.TabWzorceDomyslne.Controls.Add(Me.Label54)
        Me.TabWzorceDomyslne.Controls.Add(Me.cb_wzdomyslne)
        Me.TabWzorceDomyslne.Controls.Add(Me.bt_wzpopraw)
        Me.TabWzorceDomyslne.Controls.Add(Me.bt_wzdodaj)
        Me.TabWzorceDomyslne.Controls.Add(Me.bt_wzusun)
        Me.TabWzorceDomyslne.Location = New System.Drawing.Point(4, 22)
        Me.TabWzorceDomyslne.Name = "TabWzorceDomyslne"
        Me.TabWzorceDomyslne.Padding = New System.Windows.Forms.Padding(3)
        Me.TabWzorceDomyslne.Size = New System.Drawing.Size(896, 444)
        Me.TabWzorceDomyslne.TabIndex = 2
        Me.TabWzorceDomyslne.Text = "Domyślne wzorce wydr. dla stanowisk"
        '
        'lb_DomyslneWzorceOpis
        '
        Me.lb_DomyslneWzorceOpis.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lb_DomyslneWzorceOpis.AutoSize = True
        Me.lb_DomyslneWzorceOpis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_DomyslneWzorceOpis.Location = New System.Drawing.Point(236, 10)
        Me.lb_DomyslneWzorceOpis.Name = "lb_DomyslneWzorceOpis"
        Me.lb_DomyslneWzorceOpis.Size = New System.Drawing.Size(343, 20)
        Me.lb_DomyslneWzorceOpis.TabIndex = 7
        Me.lb_DomyslneWzorceOpis.Text = "Domyślne wzorce wydruków dla stanowisk"
        '
        'grid_WzorceDomyslne
        '
        Me.grid_WzorceDomyslne.AllowUserToAddRows = False
        Me.grid_WzorceDomyslne.AllowUserToDeleteRows = False
        Me.grid_WzorceDomyslne.AllowUserToResizeColumns = False
        Me.grid_WzorceDomyslne.AllowUserToResizeRows = False
        Me.grid_WzorceDomyslne.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_WzorceDomyslne.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_WzorceDomyslne.BackgroundColor = System.Drawing.Color.GhostWhite
        Me.grid_WzorceDomyslne.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_WzorceDomyslne.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.grid_WzorceDomyslne.GridColor = System.Drawing.SystemColors.Control
        Me.grid_WzorceDomyslne.Location = New System.Drawing.Point(6, 68)
        Me.grid_WzorceDomyslne.Name = "grid_WzorceDomyslne"
        Me.grid_WzorceDomyslne.RowHeadersVisible = False
        Me.grid_WzorceDomyslne.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_WzorceDomyslne.ShowEditingIcon = False
        Me.grid_WzorceDomyslne.Size = New System.Drawing.Size(884, 319)
        Me.grid_WzorceDomyslne.TabIndex = 3
        '
        'cmb_pdm7
        '
        Me.cmb_pdm7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_pdm7.FormattingEnabled = True
        Me.cmb_pdm7.Location = New System.Drawing.Point(104, 41)
        Me.cmb_pdm7.Name = "cmb_pdm7"
        Me.cmb_pdm7.Size = New System.Drawing.Size(356, 21)
        Me.cmb_pdm7.TabIndex = 1
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(30, 44)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(66, 13)
        Me.Label54.TabIndex = 0
        Me.Label54.Text = "Podmiot GT:"
        '
        'cb_wzdomyslne
        '
        Me.cb_wzdomyslne.AutoSize = True
        Me.cb_wzdomyslne.Checked = True
        Me.cb_wzdomyslne.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_wzdomyslne.Location = New System.Drawing.Point(567, 43)
        Me.cb_wzdomyslne.Name = "cb_wzdomyslne"
        Me.cb_wzdomyslne.Size = New System.Drawing.Size(186, 17)
        Me.cb_wzdomyslne.TabIndex = 2
        Me.cb_wzdomyslne.Text = "Tylko wzorce domyślne stanowisk"
        Me.cb_wzdomyslne.UseVisualStyleBackColor = True
        '
        'bt_wzpopraw
        '
        Me.bt_wzpopraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_wzpopraw.Image = Global.CynoZa.My.Resources.Resources.Edit_16x16
        Me.bt_wzpopraw.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_wzpopraw.Location = New System.Drawing.Point(117, 393)
        Me.bt_wzpopraw.Name = "bt_wzpopraw"
        Me.bt_wzpopraw.Size = New System.Drawing.Size(105, 40)
        Me.bt_wzpopraw.TabIndex = 5
        Me.bt_wzpopraw.Text = "&Popraw wzorzec stanowiska"
        Me.bt_wzpopraw.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_wzpopraw.UseVisualStyleBackColor = True
        '
        'bt_wzdodaj
        '
        Me.bt_wzdodaj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_wzdodaj.Image = Global.CynoZa.My.Resources.Resources.Add_16x16
        Me.bt_wzdodaj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_wzdodaj.Location = New System.Drawing.Point(228, 393)
        Me.bt_wzdodaj.Name = "bt_wzdodaj"
        Me.bt_wzdodaj.Size = New System.Drawing.Size(105, 40)
        Me.bt_wzdodaj.TabIndex = 6
        Me.bt_wzdodaj.Text = "&Dodaj wzorzec stanowiska"
        Me.bt_wzdodaj.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_wzdodaj.UseVisualStyleBackColor = True
        '
        'bt_wzusun
        '
        Me.bt_wzusun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_wzusun.Enabled = False
        Me.bt_wzusun.Image = Global.CynoZa.My.Resources.Resources.Delete_16x16
        Me.bt_wzusun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_wzusun.Location = New System.Drawing.Point(6, 393)
        Me.bt_wzusun.Name = "bt_wzusun"
        Me.bt_wzusun.Size = New System.Drawing.Size(105, 40)
        Me.bt_wzusun.TabIndex = 4
        Me.bt_wzusun.Text = "&Usuń wzorzec stanowiska"
        Me.bt_wzusun.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_wzusun.UseVisualStyleBackColor = True
        '
        'TabWzorceKopiowanie
        '
        Me.TabWzorceKopiowanie.BackColor = System.Drawing.Color.GhostWhite
        Me.TabWzorceKopiowanie.Controls.Add(Me.cmb_CpWz_pdm_dst_list)
        Me.TabWzorceKopiowanie.Controls.Add(Me.cmb_CpWz_pdm_dst_txt)
        Me.TabWzorceKopiowanie.Controls.Add(Me.lb_CpWz_SynchNaglowek)
        Me.TabWzorceKopiowanie.Controls.Add(Me.cmb_CpWz_SynchNaglowek)
        Me.TabWzorceKopiowanie.Controls.Add(Me.lk_CpWz_zaznacz)
        Me.TabWzorceKopiowanie.Controls.Add(Me._externalTemplateCheckBox)
        Me.TabWzorceKopiowanie.Controls.Add(Me.ch_CpWz_wlasne)
        Me.TabWzorceKopiowanie.Controls.Add(Me._standardTemplateCheckBox)
        Me.TabWzorceKopiowanie.Controls.Add(Me.ch_CpWz_tekstowe)
        Me.TabWzorceKopiowanie.Controls.Add(Me.ch_CpWz_graficzne)
        Me.TabWzorceKopiowanie.Controls.Add(Me.grid_wz_cp)
        Me.TabWzorceKopiowanie.Controls.Add(Me._templateSourceComboBox)
        Me.TabWzorceKopiowanie.Controls.Add(Me.lb_kopiuj_wzorce)
        Me.TabWzorceKopiowanie.Controls.Add(Me.lb_CpWz_pdm_dst)
        Me.TabWzorceKopiowanie.Controls.Add(Me.lb_CpWz_pdm_src)
        Me.TabWzorceKopiowanie.Controls.Add(Me.bt_CpWz_kopiuj_wzorce)
        Me.TabWzorceKopiowanie.Controls.Add(Me.cmb_CpWz_pdm_dst_image)
        Me.TabWzorceKopiowanie.Location = New System.Drawing.Point(4, 22)
        Me.TabWzorceKopiowanie.Name = "TabWzorceKopiowanie"
        Me.TabWzorceKopiowanie.Padding = New System.Windows.Forms.Padding(3)
        Me.TabWzorceKopiowanie.Size = New System.Drawing.Size(896, 444)
        Me.TabWzorceKopiowanie.TabIndex = 4
        Me.TabWzorceKopiowanie.Text = "Kopiowanie wzorców wydr."
        '
        'cmb_CpWz_pdm_dst_list
        '
        Me.cmb_CpWz_pdm_dst_list.CheckOnClick = True
        Me.cmb_CpWz_pdm_dst_list.FormattingEnabled = True
        Me.cmb_CpWz_pdm_dst_list.HorizontalScrollbar = True
        Me.cmb_CpWz_pdm_dst_list.Location = New System.Drawing.Point(488, 31)
        Me.cmb_CpWz_pdm_dst_list.Name = "cmb_CpWz_pdm_dst_list"
        Me.cmb_CpWz_pdm_dst_list.Size = New System.Drawing.Size(269, 19)
        Me.cmb_CpWz_pdm_dst_list.TabIndex = 5
        Me.cmb_CpWz_pdm_dst_list.Visible = False
        '
        'cmb_CpWz_pdm_dst_txt
        '
        Me.cmb_CpWz_pdm_dst_txt.CausesValidation = False
        Me.cmb_CpWz_pdm_dst_txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmb_CpWz_pdm_dst_txt.ImeMode = System.Windows.Forms.ImeMode.AlphaFull
        Me.cmb_CpWz_pdm_dst_txt.Location = New System.Drawing.Point(156, 71)
        Me.cmb_CpWz_pdm_dst_txt.Name = "cmb_CpWz_pdm_dst_txt"
        Me.cmb_CpWz_pdm_dst_txt.ReadOnly = True
        Me.cmb_CpWz_pdm_dst_txt.Size = New System.Drawing.Size(252, 20)
        Me.cmb_CpWz_pdm_dst_txt.TabIndex = 4
        Me.cmb_CpWz_pdm_dst_txt.WordWrap = False
        '
        'lb_CpWz_SynchNaglowek
        '
        Me.lb_CpWz_SynchNaglowek.AutoSize = True
        Me.lb_CpWz_SynchNaglowek.Location = New System.Drawing.Point(445, 53)
        Me.lb_CpWz_SynchNaglowek.Name = "lb_CpWz_SynchNaglowek"
        Me.lb_CpWz_SynchNaglowek.Size = New System.Drawing.Size(229, 13)
        Me.lb_CpWz_SynchNaglowek.TabIndex = 16
        Me.lb_CpWz_SynchNaglowek.Text = "Kopiowanie skojarzonych nagłówków i stopek:"
        '
        'cmb_CpWz_SynchNaglowek
        '
        Me.cmb_CpWz_SynchNaglowek.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_CpWz_SynchNaglowek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_CpWz_SynchNaglowek.FormattingEnabled = True
        Me.cmb_CpWz_SynchNaglowek.Items.AddRange(New Object() {"Kopiuj starając się dopasować do istniejących (po nazwie)", "Kopiuj zawsze jako nowe", "Nie kopiuj nagłówków i stopek"})
        Me.cmb_CpWz_SynchNaglowek.Location = New System.Drawing.Point(448, 71)
        Me.cmb_CpWz_SynchNaglowek.Name = "cmb_CpWz_SynchNaglowek"
        Me.cmb_CpWz_SynchNaglowek.Size = New System.Drawing.Size(442, 21)
        Me.cmb_CpWz_SynchNaglowek.TabIndex = 6
        '
        'lk_CpWz_zaznacz
        '
        Me.lk_CpWz_zaznacz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lk_CpWz_zaznacz.AutoSize = True
        Me.lk_CpWz_zaznacz.LinkColor = System.Drawing.Color.Black
        Me.lk_CpWz_zaznacz.Location = New System.Drawing.Point(9, 415)
        Me.lk_CpWz_zaznacz.Name = "lk_CpWz_zaznacz"
        Me.lk_CpWz_zaznacz.Size = New System.Drawing.Size(96, 13)
        Me.lk_CpWz_zaznacz.TabIndex = 13
        Me.lk_CpWz_zaznacz.TabStop = True
        Me.lk_CpWz_zaznacz.Text = "Zaznacz wszystkie"
        '
        '_externalTemplateCheckBox
        '
        Me._externalTemplateCheckBox.AutoSize = True
        Me._externalTemplateCheckBox.Checked = True
        Me._externalTemplateCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._externalTemplateCheckBox.Location = New System.Drawing.Point(498, 102)
        Me._externalTemplateCheckBox.Name = "ch_CpWz_zewnetrzne"
        Me._externalTemplateCheckBox.Size = New System.Drawing.Size(120, 17)
        Me._externalTemplateCheckBox.TabIndex = 11
        Me._externalTemplateCheckBox.Text = "Wzorce zewnętrzne"
        Me._externalTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'ch_CpWz_wlasne
        '
        Me.ch_CpWz_wlasne.AutoSize = True
        Me.ch_CpWz_wlasne.Checked = True
        Me.ch_CpWz_wlasne.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_CpWz_wlasne.Location = New System.Drawing.Point(391, 102)
        Me.ch_CpWz_wlasne.Name = "ch_CpWz_wlasne"
        Me.ch_CpWz_wlasne.Size = New System.Drawing.Size(101, 17)
        Me.ch_CpWz_wlasne.TabIndex = 10
        Me.ch_CpWz_wlasne.Text = "Wzorce własne"
        Me.ch_CpWz_wlasne.UseVisualStyleBackColor = True
        '
        '_standardTemplateCheckBox
        '
        Me._standardTemplateCheckBox.AutoSize = True
        Me._standardTemplateCheckBox.Checked = True
        Me._standardTemplateCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._standardTemplateCheckBox.Location = New System.Drawing.Point(258, 102)
        Me._standardTemplateCheckBox.Name = "ch_CpWz_std"
        Me._standardTemplateCheckBox.Size = New System.Drawing.Size(127, 17)
        Me._standardTemplateCheckBox.TabIndex = 9
        Me._standardTemplateCheckBox.Text = "Wzorce standardowe"
        Me._standardTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'ch_CpWz_tekstowe
        '
        Me.ch_CpWz_tekstowe.AutoSize = True
        Me.ch_CpWz_tekstowe.Checked = True
        Me.ch_CpWz_tekstowe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_CpWz_tekstowe.Location = New System.Drawing.Point(143, 102)
    End Sub

End Class
