<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class trigger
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(trigger))
        Me.Label29 = New System.Windows.Forms.Label()
        Me.cmb_sqlbaza = New System.Windows.Forms.ComboBox()
        Me.dgvObj = New System.Windows.Forms.DataGridView()
        Me.ch_trigger = New System.Windows.Forms.CheckBox()
        Me.ch_ck_constrait = New System.Windows.Forms.CheckBox()
        Me.ch_fk_constrait = New System.Windows.Forms.CheckBox()
        Me.ch_primary_key = New System.Windows.Forms.CheckBox()
        Me.ch_unique_key = New System.Windows.Forms.CheckBox()
        Me.lk_zaznacz = New System.Windows.Forms.LinkLabel()
        Me.lk_odznacz = New System.Windows.Forms.LinkLabel()
        Me.tx_filename = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bt_przegladaj = New System.Windows.Forms.Button()
        Me.lb_StatusObj = New System.Windows.Forms.Label()
        Me.bt_offobj = New System.Windows.Forms.Button()
        Me.lk_odswiez = New System.Windows.Forms.LinkLabel()
        Me.bt_onobj = New System.Windows.Forms.Button()
        Me.bt_zamknij = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pg1 = New System.Windows.Forms.ProgressBar()
        Me.ch_zapis_rejestr = New System.Windows.Forms.CheckBox()
        Me.lk_StatusObj = New System.Windows.Forms.LinkLabel()
        Me.lb_DefObj = New System.Windows.Forms.Label()
        Me.ch_KolorujObiektyGT = New System.Windows.Forms.CheckBox()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelFiltr = New System.Windows.Forms.FlowLayoutPanel()
        Me.lb_Obiekty = New System.Windows.Forms.Label()
        Me.lk_Obiekty = New System.Windows.Forms.LinkLabel()
        Me.PanelDwn = New System.Windows.Forms.Panel()
        Me.PanelData = New System.Windows.Forms.Panel()
        CType(Me.dgvObj, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTop.SuspendLayout()
        Me.PanelFiltr.SuspendLayout()
        Me.PanelDwn.SuspendLayout()
        Me.PanelData.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(9, 31)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(58, 13)
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "Baza SQL:"
        '
        'cmb_sqlbaza
        '
        Me.cmb_sqlbaza.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_sqlbaza.FormattingEnabled = True
        Me.cmb_sqlbaza.Location = New System.Drawing.Point(73, 28)
        Me.cmb_sqlbaza.Name = "cmb_sqlbaza"
        Me.cmb_sqlbaza.Size = New System.Drawing.Size(407, 21)
        Me.cmb_sqlbaza.TabIndex = 1
        '
        'dgvObj
        '
        Me.dgvObj.AllowUserToAddRows = False
        Me.dgvObj.AllowUserToDeleteRows = False
        Me.dgvObj.AllowUserToOrderColumns = True
        Me.dgvObj.AllowUserToResizeColumns = False
        Me.dgvObj.AllowUserToResizeRows = False
        Me.dgvObj.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvObj.BackgroundColor = System.Drawing.Color.LightCyan
        Me.dgvObj.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvObj.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvObj.GridColor = System.Drawing.SystemColors.Control
        Me.dgvObj.Location = New System.Drawing.Point(0, 0)
        Me.dgvObj.Name = "dgvObj"
        Me.dgvObj.ReadOnly = True
        Me.dgvObj.RowHeadersVisible = False
        Me.dgvObj.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvObj.ShowEditingIcon = False
        Me.dgvObj.Size = New System.Drawing.Size(1008, 356)
        Me.dgvObj.TabIndex = 0
        '
        'ch_trigger
        '
        Me.ch_trigger.AutoSize = True
        Me.ch_trigger.Checked = True
        Me.ch_trigger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_trigger.Location = New System.Drawing.Point(132, 5)
        Me.ch_trigger.Margin = New System.Windows.Forms.Padding(0)
        Me.ch_trigger.Name = "ch_trigger"
        Me.ch_trigger.Size = New System.Drawing.Size(83, 17)
        Me.ch_trigger.TabIndex = 1
        Me.ch_trigger.Text = "&Trigger (TR)"
        Me.ch_trigger.UseVisualStyleBackColor = True
        '
        'ch_ck_constrait
        '
        Me.ch_ck_constrait.AutoSize = True
        Me.ch_ck_constrait.Checked = True
        Me.ch_ck_constrait.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_ck_constrait.Location = New System.Drawing.Point(5, 5)
        Me.ch_ck_constrait.Margin = New System.Windows.Forms.Padding(0)
        Me.ch_ck_constrait.Name = "ch_ck_constrait"
        Me.ch_ck_constrait.Size = New System.Drawing.Size(127, 17)
        Me.ch_ck_constrait.TabIndex = 0
        Me.ch_ck_constrait.Text = "&CHECK constraint (C)"
        Me.ch_ck_constrait.UseVisualStyleBackColor = True
        '
        'ch_fk_constrait
        '
        Me.ch_fk_constrait.AutoSize = True
        Me.ch_fk_constrait.Checked = True
        Me.ch_fk_constrait.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_fk_constrait.Location = New System.Drawing.Point(215, 5)
        Me.ch_fk_constrait.Margin = New System.Windows.Forms.Padding(0)
        Me.ch_fk_constrait.Name = "ch_fk_constrait"
        Me.ch_fk_constrait.Size = New System.Drawing.Size(162, 17)
        Me.ch_fk_constrait.TabIndex = 2
        Me.ch_fk_constrait.Text = "&FOREIGN KEY constraint (F)"
        Me.ch_fk_constrait.UseVisualStyleBackColor = True
        '
        'ch_primary_key
        '
        Me.ch_primary_key.AutoSize = True
        Me.ch_primary_key.Location = New System.Drawing.Point(377, 5)
        Me.ch_primary_key.Margin = New System.Windows.Forms.Padding(0)
        Me.ch_primary_key.Name = "ch_primary_key"
        Me.ch_primary_key.Size = New System.Drawing.Size(171, 17)
        Me.ch_primary_key.TabIndex = 3
        Me.ch_primary_key.Text = "PRIMARY &KEY constraint (PK)"
        Me.ch_primary_key.UseVisualStyleBackColor = True
        '
        'ch_unique_key
        '
        Me.ch_unique_key.AutoSize = True
        Me.ch_unique_key.Location = New System.Drawing.Point(548, 5)
        Me.ch_unique_key.Margin = New System.Windows.Forms.Padding(0)
        Me.ch_unique_key.Name = "ch_unique_key"
        Me.ch_unique_key.Size = New System.Drawing.Size(142, 17)
        Me.ch_unique_key.TabIndex = 4
        Me.ch_unique_key.Text = "&UNIQUE constraint (UQ)"
        Me.ch_unique_key.UseVisualStyleBackColor = True
        '
        'lk_zaznacz
        '
        Me.lk_zaznacz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lk_zaznacz.AutoSize = True
        Me.lk_zaznacz.LinkColor = System.Drawing.Color.Black
        Me.lk_zaznacz.Location = New System.Drawing.Point(906, 9)
        Me.lk_zaznacz.Name = "lk_zaznacz"
        Me.lk_zaznacz.Size = New System.Drawing.Size(97, 13)
        Me.lk_zaznacz.TabIndex = 4
        Me.lk_zaznacz.TabStop = True
        Me.lk_zaznacz.Text = "Zaznacz Wszystko"
        '
        'lk_odznacz
        '
        Me.lk_odznacz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lk_odznacz.AutoSize = True
        Me.lk_odznacz.LinkColor = System.Drawing.Color.Black
        Me.lk_odznacz.Location = New System.Drawing.Point(908, 28)
        Me.lk_odznacz.Name = "lk_odznacz"
        Me.lk_odznacz.Size = New System.Drawing.Size(95, 13)
        Me.lk_odznacz.TabIndex = 5
        Me.lk_odznacz.TabStop = True
        Me.lk_odznacz.Text = "Odznacz wszystko"
        '
        'tx_filename
        '
        Me.tx_filename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tx_filename.Location = New System.Drawing.Point(187, 22)
        Me.tx_filename.Name = "tx_filename"
        Me.tx_filename.Size = New System.Drawing.Size(510, 20)
        Me.tx_filename.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(173, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Plik - rejestr wyłączanych obiektów"
        '
        'bt_przegladaj
        '
        Me.bt_przegladaj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_przegladaj.Location = New System.Drawing.Point(703, 20)
        Me.bt_przegladaj.Name = "bt_przegladaj"
        Me.bt_przegladaj.Size = New System.Drawing.Size(75, 23)
        Me.bt_przegladaj.TabIndex = 2
        Me.bt_przegladaj.Text = "&Przeglądaj"
        Me.bt_przegladaj.UseVisualStyleBackColor = True
        '
        'lb_StatusObj
        '
        Me.lb_StatusObj.AutoSize = True
        Me.lb_StatusObj.Location = New System.Drawing.Point(690, 5)
        Me.lb_StatusObj.Margin = New System.Windows.Forms.Padding(0)
        Me.lb_StatusObj.Name = "lb_StatusObj"
        Me.lb_StatusObj.Size = New System.Drawing.Size(43, 13)
        Me.lb_StatusObj.TabIndex = 5
        Me.lb_StatusObj.Text = "Status: "
        '
        'bt_offobj
        '
        Me.bt_offobj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_offobj.Image = My.Resources.Resources.Delete_16x16
        Me.bt_offobj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_offobj.Location = New System.Drawing.Point(584, 55)
        Me.bt_offobj.Name = "bt_offobj"
        Me.bt_offobj.Size = New System.Drawing.Size(132, 30)
        Me.bt_offobj.TabIndex = 5
        Me.bt_offobj.Text = "W&yłącz obiekty"
        Me.bt_offobj.UseVisualStyleBackColor = True
        '
        'lk_odswiez
        '
        Me.lk_odswiez.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lk_odswiez.AutoSize = True
        Me.lk_odswiez.LinkColor = System.Drawing.Color.Black
        Me.lk_odswiez.Location = New System.Drawing.Point(921, 47)
        Me.lk_odswiez.Name = "lk_odswiez"
        Me.lk_odswiez.Size = New System.Drawing.Size(68, 13)
        Me.lk_odswiez.TabIndex = 6
        Me.lk_odswiez.TabStop = True
        Me.lk_odswiez.Text = "Odśwież (F5)"
        '
        'bt_onobj
        '
        Me.bt_onobj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_onobj.Image = My.Resources.Resources.Check_16x16
        Me.bt_onobj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_onobj.Location = New System.Drawing.Point(722, 54)
        Me.bt_onobj.Name = "bt_onobj"
        Me.bt_onobj.Size = New System.Drawing.Size(132, 30)
        Me.bt_onobj.TabIndex = 6
        Me.bt_onobj.Text = "&Włącz obiekty"
        Me.bt_onobj.UseVisualStyleBackColor = True
        '
        'bt_zamknij
        '
        Me.bt_zamknij.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_zamknij.Image = My.Resources.Resources.Log_Out_16x16
        Me.bt_zamknij.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_zamknij.Location = New System.Drawing.Point(860, 55)
        Me.bt_zamknij.Name = "bt_zamknij"
        Me.bt_zamknij.Size = New System.Drawing.Size(132, 30)
        Me.bt_zamknij.TabIndex = 7
        Me.bt_zamknij.Text = "&Zamknij"
        Me.bt_zamknij.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'pg1
        '
        Me.pg1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pg1.Location = New System.Drawing.Point(11, 71)
        Me.pg1.Name = "pg1"
        Me.pg1.Size = New System.Drawing.Size(427, 13)
        Me.pg1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pg1.TabIndex = 4
        Me.pg1.Visible = False
        '
        'ch_zapis_rejestr
        '
        Me.ch_zapis_rejestr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ch_zapis_rejestr.AutoSize = True
        Me.ch_zapis_rejestr.Location = New System.Drawing.Point(11, 48)
        Me.ch_zapis_rejestr.Name = "ch_zapis_rejestr"
        Me.ch_zapis_rejestr.Size = New System.Drawing.Size(166, 17)
        Me.ch_zapis_rejestr.TabIndex = 3
        Me.ch_zapis_rejestr.Text = "Przy wyłączaniu zapisz rejestr"
        Me.ch_zapis_rejestr.UseVisualStyleBackColor = True
        '
        'lk_StatusObj
        '
        Me.lk_StatusObj.AutoSize = True
        Me.lk_StatusObj.LinkColor = System.Drawing.Color.Black
        Me.lk_StatusObj.Location = New System.Drawing.Point(733, 5)
        Me.lk_StatusObj.Margin = New System.Windows.Forms.Padding(0)
        Me.lk_StatusObj.Name = "lk_StatusObj"
        Me.lk_StatusObj.Size = New System.Drawing.Size(45, 13)
        Me.lk_StatusObj.TabIndex = 6
        Me.lk_StatusObj.TabStop = True
        Me.lk_StatusObj.Text = "Wybierz"
        '
        'lb_DefObj
        '
        Me.lb_DefObj.AutoSize = True
        Me.lb_DefObj.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_DefObj.Location = New System.Drawing.Point(514, 9)
        Me.lb_DefObj.Name = "lb_DefObj"
        Me.lb_DefObj.Size = New System.Drawing.Size(232, 13)
        Me.lb_DefObj.TabIndex = 2
        Me.lb_DefObj.Text = "Fabryczne obiekty Insert GT dla wersji: "
        Me.lb_DefObj.Visible = False
        '
        'ch_KolorujObiektyGT
        '
        Me.ch_KolorujObiektyGT.AutoSize = True
        Me.ch_KolorujObiektyGT.Location = New System.Drawing.Point(517, 25)
        Me.ch_KolorujObiektyGT.Name = "ch_KolorujObiektyGT"
        Me.ch_KolorujObiektyGT.Size = New System.Drawing.Size(215, 17)
        Me.ch_KolorujObiektyGT.TabIndex = 3
        Me.ch_KolorujObiektyGT.Text = "Koloruj obiekty ORYGINALNE Insert GT"
        Me.ch_KolorujObiektyGT.UseVisualStyleBackColor = True
        Me.ch_KolorujObiektyGT.Visible = False
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.cmb_sqlbaza)
        Me.PanelTop.Controls.Add(Me.ch_KolorujObiektyGT)
        Me.PanelTop.Controls.Add(Me.Label29)
        Me.PanelTop.Controls.Add(Me.lb_DefObj)
        Me.PanelTop.Controls.Add(Me.lk_zaznacz)
        Me.PanelTop.Controls.Add(Me.lk_odznacz)
        Me.PanelTop.Controls.Add(Me.lk_odswiez)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(1008, 70)
        Me.PanelTop.TabIndex = 0
        '
        'PanelFiltr
        '
        Me.PanelFiltr.Controls.Add(Me.ch_ck_constrait)
        Me.PanelFiltr.Controls.Add(Me.ch_trigger)
        Me.PanelFiltr.Controls.Add(Me.ch_fk_constrait)
        Me.PanelFiltr.Controls.Add(Me.ch_primary_key)
        Me.PanelFiltr.Controls.Add(Me.ch_unique_key)
        Me.PanelFiltr.Controls.Add(Me.lb_StatusObj)
        Me.PanelFiltr.Controls.Add(Me.lk_StatusObj)
        Me.PanelFiltr.Controls.Add(Me.lb_Obiekty)
        Me.PanelFiltr.Controls.Add(Me.lk_Obiekty)
        Me.PanelFiltr.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelFiltr.Location = New System.Drawing.Point(0, 70)
        Me.PanelFiltr.Margin = New System.Windows.Forms.Padding(5)
        Me.PanelFiltr.Name = "PanelFiltr"
        Me.PanelFiltr.Padding = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.PanelFiltr.Size = New System.Drawing.Size(1008, 35)
        Me.PanelFiltr.TabIndex = 1
        '
        'lb_Obiekty
        '
        Me.lb_Obiekty.AutoSize = True
        Me.lb_Obiekty.Location = New System.Drawing.Point(778, 5)
        Me.lb_Obiekty.Margin = New System.Windows.Forms.Padding(0)
        Me.lb_Obiekty.Name = "lb_Obiekty"
        Me.lb_Obiekty.Size = New System.Drawing.Size(46, 13)
        Me.lb_Obiekty.TabIndex = 7
        Me.lb_Obiekty.Text = "Obiekty:"
        '
        'lk_Obiekty
        '
        Me.lk_Obiekty.AutoSize = True
        Me.lk_Obiekty.LinkColor = System.Drawing.Color.Black
        Me.lk_Obiekty.Location = New System.Drawing.Point(824, 5)
        Me.lk_Obiekty.Margin = New System.Windows.Forms.Padding(0)
        Me.lk_Obiekty.Name = "lk_Obiekty"
        Me.lk_Obiekty.Size = New System.Drawing.Size(45, 13)
        Me.lk_Obiekty.TabIndex = 8
        Me.lk_Obiekty.TabStop = True
        Me.lk_Obiekty.Text = "Wybierz"
        '
        'PanelDwn
        '
        Me.PanelDwn.Controls.Add(Me.bt_przegladaj)
        Me.PanelDwn.Controls.Add(Me.tx_filename)
        Me.PanelDwn.Controls.Add(Me.Label1)
        Me.PanelDwn.Controls.Add(Me.ch_zapis_rejestr)
        Me.PanelDwn.Controls.Add(Me.bt_offobj)
        Me.PanelDwn.Controls.Add(Me.pg1)
        Me.PanelDwn.Controls.Add(Me.bt_onobj)
        Me.PanelDwn.Controls.Add(Me.bt_zamknij)
        Me.PanelDwn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDwn.Location = New System.Drawing.Point(0, 461)
        Me.PanelDwn.Name = "PanelDwn"
        Me.PanelDwn.Size = New System.Drawing.Size(1008, 100)
        Me.PanelDwn.TabIndex = 3
        '
        'PanelData
        '
        Me.PanelData.Controls.Add(Me.dgvObj)
        Me.PanelData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelData.Location = New System.Drawing.Point(0, 105)
        Me.PanelData.Name = "PanelData"
        Me.PanelData.Size = New System.Drawing.Size(1008, 356)
        Me.PanelData.TabIndex = 2
        '
        'trigger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightCyan
        Me.ClientSize = New System.Drawing.Size(1008, 561)
        Me.Controls.Add(Me.PanelData)
        Me.Controls.Add(Me.PanelDwn)
        Me.Controls.Add(Me.PanelFiltr)
        Me.Controls.Add(Me.PanelTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1024, 500)
        Me.Name = "trigger"
        Me.Text = "Włączanie/wyłączanie trigger/constrait"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvObj, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelFiltr.ResumeLayout(False)
        Me.PanelFiltr.PerformLayout()
        Me.PanelDwn.ResumeLayout(False)
        Me.PanelDwn.PerformLayout()
        Me.PanelData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents cmb_sqlbaza As System.Windows.Forms.ComboBox
    Friend WithEvents dgvObj As System.Windows.Forms.DataGridView
    Friend WithEvents ch_ck_constrait As System.Windows.Forms.CheckBox
    Friend WithEvents ch_fk_constrait As System.Windows.Forms.CheckBox
    Friend WithEvents ch_primary_key As System.Windows.Forms.CheckBox
    Friend WithEvents ch_unique_key As System.Windows.Forms.CheckBox
    Friend WithEvents lk_zaznacz As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_odznacz As System.Windows.Forms.LinkLabel
    Friend WithEvents tx_filename As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bt_przegladaj As System.Windows.Forms.Button
    Friend WithEvents lb_StatusObj As System.Windows.Forms.Label
    Friend WithEvents bt_offobj As System.Windows.Forms.Button
    Friend WithEvents lk_odswiez As System.Windows.Forms.LinkLabel
    Friend WithEvents bt_onobj As System.Windows.Forms.Button
    Friend WithEvents bt_zamknij As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pg1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ch_zapis_rejestr As System.Windows.Forms.CheckBox
    Friend WithEvents lk_StatusObj As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_DefObj As System.Windows.Forms.Label
    Friend WithEvents ch_KolorujObiektyGT As System.Windows.Forms.CheckBox
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelFiltr As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lb_Obiekty As System.Windows.Forms.Label
    Friend WithEvents lk_Obiekty As System.Windows.Forms.LinkLabel
    Friend WithEvents PanelDwn As System.Windows.Forms.Panel
    Friend WithEvents PanelData As System.Windows.Forms.Panel
    Friend WithEvents ch_trigger As System.Windows.Forms.CheckBox
End Class
