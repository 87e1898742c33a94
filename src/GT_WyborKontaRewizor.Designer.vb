<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GT_WyborKontaRewizor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GT_WyborKontaRewizor))
        Me.dgv_dok = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tx_find = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.bt_Zamknij = New System.Windows.Forms.Button()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.lk_KontaKartotekowe = New System.Windows.Forms.LinkLabel()
        Me.lk_PoziomAnalSynt = New System.Windows.Forms.LinkLabel()
        Me.lk_RodzajKont = New System.Windows.Forms.LinkLabel()
        Me.PanelData = New System.Windows.Forms.Panel()
        Me.PanelF8 = New System.Windows.Forms.Panel()
        Me.bt_F8_Czysc = New System.Windows.Forms.Button()
        Me.bt_F8_Zamknij = New System.Windows.Forms.Button()
        Me.bt_F8_OK = New System.Windows.Forms.Button()
        Me.tx_F8 = New System.Windows.Forms.TextBox()
        Me.lb_Wybierz = New System.Windows.Forms.Label()
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelData.SuspendLayout()
        Me.PanelF8.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgv_dok
        '
        Me.dgv_dok.AllowUserToAddRows = False
        Me.dgv_dok.AllowUserToDeleteRows = False
        Me.dgv_dok.AllowUserToResizeColumns = False
        Me.dgv_dok.AllowUserToResizeRows = False
        Me.dgv_dok.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_dok.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgv_dok.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv_dok.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgv_dok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_dok.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgv_dok.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.dgv_dok.Location = New System.Drawing.Point(0, 0)
        Me.dgv_dok.MultiSelect = False
        Me.dgv_dok.Name = "dgv_dok"
        Me.dgv_dok.RowHeadersVisible = False
        Me.dgv_dok.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv_dok.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgv_dok.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok.Size = New System.Drawing.Size(1354, 761)
        Me.dgv_dok.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(111, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 15)
        Me.Label3.TabIndex = 2
        '
        'tx_find
        '
        Me.tx_find.CausesValidation = False
        Me.tx_find.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tx_find.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_find.Location = New System.Drawing.Point(131, 12)
        Me.tx_find.MaxLength = 20
        Me.tx_find.Name = "tx_find"
        Me.tx_find.ReadOnly = True
        Me.tx_find.Size = New System.Drawing.Size(275, 21)
        Me.tx_find.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(21, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Wyszukiwanie: "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Typ Kont:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(172, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Poziom:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(329, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Z kontami kartotekowymi: "
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bt_anuluj)
        Me.GroupBox1.Controls.Add(Me.bt_Zamknij)
        Me.GroupBox1.Location = New System.Drawing.Point(1025, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(218, 51)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'bt_anuluj
        '
        Me.bt_anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_anuluj.Location = New System.Drawing.Point(122, 16)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_anuluj.TabIndex = 1
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'bt_Zamknij
        '
        Me.bt_Zamknij.Location = New System.Drawing.Point(16, 16)
        Me.bt_Zamknij.Name = "bt_Zamknij"
        Me.bt_Zamknij.Size = New System.Drawing.Size(75, 23)
        Me.bt_Zamknij.TabIndex = 0
        Me.bt_Zamknij.Text = "&Wybierz"
        Me.bt_Zamknij.UseVisualStyleBackColor = True
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.lk_KontaKartotekowe)
        Me.PanelTop.Controls.Add(Me.lk_PoziomAnalSynt)
        Me.PanelTop.Controls.Add(Me.lk_RodzajKont)
        Me.PanelTop.Controls.Add(Me.GroupBox1)
        Me.PanelTop.Controls.Add(Me.Label5)
        Me.PanelTop.Controls.Add(Me.Label1)
        Me.PanelTop.Controls.Add(Me.Label4)
        Me.PanelTop.Controls.Add(Me.tx_find)
        Me.PanelTop.Controls.Add(Me.Label2)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(1354, 69)
        Me.PanelTop.TabIndex = 0
        '
        'lk_KontaKartotekowe
        '
        Me.lk_KontaKartotekowe.AutoSize = True
        Me.lk_KontaKartotekowe.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lk_KontaKartotekowe.Location = New System.Drawing.Point(466, 40)
        Me.lk_KontaKartotekowe.Name = "lk_KontaKartotekowe"
        Me.lk_KontaKartotekowe.Size = New System.Drawing.Size(45, 13)
        Me.lk_KontaKartotekowe.TabIndex = 7
        Me.lk_KontaKartotekowe.TabStop = True
        Me.lk_KontaKartotekowe.Text = "Wybierz"
        '
        'lk_PoziomAnalSynt
        '
        Me.lk_PoziomAnalSynt.AutoSize = True
        Me.lk_PoziomAnalSynt.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lk_PoziomAnalSynt.Location = New System.Drawing.Point(222, 40)
        Me.lk_PoziomAnalSynt.Name = "lk_PoziomAnalSynt"
        Me.lk_PoziomAnalSynt.Size = New System.Drawing.Size(45, 13)
        Me.lk_PoziomAnalSynt.TabIndex = 5
        Me.lk_PoziomAnalSynt.TabStop = True
        Me.lk_PoziomAnalSynt.Text = "Wybierz"
        '
        'lk_RodzajKont
        '
        Me.lk_RodzajKont.AutoSize = True
        Me.lk_RodzajKont.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lk_RodzajKont.Location = New System.Drawing.Point(80, 40)
        Me.lk_RodzajKont.Name = "lk_RodzajKont"
        Me.lk_RodzajKont.Size = New System.Drawing.Size(45, 13)
        Me.lk_RodzajKont.TabIndex = 3
        Me.lk_RodzajKont.TabStop = True
        Me.lk_RodzajKont.Text = "Wybierz"
        '
        'PanelData
        '
        Me.PanelData.Controls.Add(Me.dgv_dok)
        Me.PanelData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelData.Location = New System.Drawing.Point(0, 108)
        Me.PanelData.Name = "PanelData"
        Me.PanelData.Size = New System.Drawing.Size(1354, 761)
        Me.PanelData.TabIndex = 25
        '
        'PanelF8
        '
        Me.PanelF8.Controls.Add(Me.bt_F8_Czysc)
        Me.PanelF8.Controls.Add(Me.bt_F8_Zamknij)
        Me.PanelF8.Controls.Add(Me.bt_F8_OK)
        Me.PanelF8.Controls.Add(Me.tx_F8)
        Me.PanelF8.Controls.Add(Me.lb_Wybierz)
        Me.PanelF8.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelF8.Location = New System.Drawing.Point(0, 69)
        Me.PanelF8.Name = "PanelF8"
        Me.PanelF8.Size = New System.Drawing.Size(1354, 39)
        Me.PanelF8.TabIndex = 1
        Me.PanelF8.Visible = False
        '
        'bt_F8_Czysc
        '
        Me.bt_F8_Czysc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_Czysc.Location = New System.Drawing.Point(1189, 6)
        Me.bt_F8_Czysc.Name = "bt_F8_Czysc"
        Me.bt_F8_Czysc.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_Czysc.TabIndex = 3
        Me.bt_F8_Czysc.Text = "&Czyść"
        Me.bt_F8_Czysc.UseVisualStyleBackColor = True
        '
        'bt_F8_Zamknij
        '
        Me.bt_F8_Zamknij.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_Zamknij.Location = New System.Drawing.Point(1267, 6)
        Me.bt_F8_Zamknij.Name = "bt_F8_Zamknij"
        Me.bt_F8_Zamknij.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_Zamknij.TabIndex = 4
        Me.bt_F8_Zamknij.Text = "&Zamknij"
        Me.bt_F8_Zamknij.UseVisualStyleBackColor = True
        '
        'bt_F8_OK
        '
        Me.bt_F8_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_F8_OK.Location = New System.Drawing.Point(1108, 6)
        Me.bt_F8_OK.Name = "bt_F8_OK"
        Me.bt_F8_OK.Size = New System.Drawing.Size(75, 23)
        Me.bt_F8_OK.TabIndex = 2
        Me.bt_F8_OK.Text = "&Wybierz"
        Me.bt_F8_OK.UseVisualStyleBackColor = True
        '
        'tx_F8
        '
        Me.tx_F8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_F8.Location = New System.Drawing.Point(37, 8)
        Me.tx_F8.Name = "tx_F8"
        Me.tx_F8.Size = New System.Drawing.Size(1065, 20)
        Me.tx_F8.TabIndex = 1
        '
        'lb_Wybierz
        '
        Me.lb_Wybierz.AutoSize = True
        Me.lb_Wybierz.Location = New System.Drawing.Point(5, 11)
        Me.lb_Wybierz.Name = "lb_Wybierz"
        Me.lb_Wybierz.Size = New System.Drawing.Size(26, 13)
        Me.lb_Wybierz.TabIndex = 0
        Me.lb_Wybierz.Text = "Filtr:"
        '
        'GT_WyborKontaRewizor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_anuluj
        Me.ClientSize = New System.Drawing.Size(1354, 869)
        Me.Controls.Add(Me.PanelData)
        Me.Controls.Add(Me.PanelF8)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "GT_WyborKontaRewizor"
        Me.Text = "Wybór Kont Księgowych"
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelData.ResumeLayout(False)
        Me.PanelF8.ResumeLayout(False)
        Me.PanelF8.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgv_dok As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tx_find As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents bt_Zamknij As System.Windows.Forms.Button
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents lk_KontaKartotekowe As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_PoziomAnalSynt As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_RodzajKont As System.Windows.Forms.LinkLabel
    Friend WithEvents PanelData As Panel
    Friend WithEvents PanelF8 As Panel
    Friend WithEvents bt_F8_Zamknij As Button
    Friend WithEvents bt_F8_OK As Button
    Friend WithEvents tx_F8 As TextBox
    Friend WithEvents lb_Wybierz As Label
    Friend WithEvents bt_F8_Czysc As Button
End Class
