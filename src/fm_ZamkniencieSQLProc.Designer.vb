<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_ZamkniencieSQLProc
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_ZamkniencieSQLProc))
    Me.lb_DbName = New System.Windows.Forms.Label()
    Me.tx_DbName = New System.Windows.Forms.TextBox()
    Me.lb_lista = New System.Windows.Forms.Label()
    Me.lk_Odswiez = New System.Windows.Forms.LinkLabel()
    Me.dgv = New System.Windows.Forms.DataGridView()
    Me.bt_Zamknij = New System.Windows.Forms.Button()
    Me.pnl1 = New System.Windows.Forms.Panel()
    Me.tx_info = New System.Windows.Forms.TextBox()
    Me.lb_zamykam = New System.Windows.Forms.Label()
    Me.lk_ZakonczProcesy = New System.Windows.Forms.LinkLabel()
    Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
    Me.bt_przerwij = New System.Windows.Forms.Button()
    CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnl1.SuspendLayout()
    Me.SuspendLayout()
    '
    'lb_DbName
    '
    Me.lb_DbName.AutoSize = True
    Me.lb_DbName.Location = New System.Drawing.Point(11, 15)
    Me.lb_DbName.Name = "lb_DbName"
    Me.lb_DbName.Size = New System.Drawing.Size(77, 13)
    Me.lb_DbName.TabIndex = 0
    Me.lb_DbName.Text = "Baza Danych: "
    '
    'tx_DbName
    '
    Me.tx_DbName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tx_DbName.Location = New System.Drawing.Point(94, 12)
    Me.tx_DbName.Name = "tx_DbName"
    Me.tx_DbName.ReadOnly = True
    Me.tx_DbName.Size = New System.Drawing.Size(774, 20)
    Me.tx_DbName.TabIndex = 1
    '
    'lb_lista
    '
    Me.lb_lista.AutoSize = True
    Me.lb_lista.Location = New System.Drawing.Point(3, 110)
    Me.lb_lista.Name = "lb_lista"
    Me.lb_lista.Size = New System.Drawing.Size(207, 13)
    Me.lb_lista.TabIndex = 3
    Me.lb_lista.Text = "Lista aktualnych połączeń z bazą danych:"
    '
    'lk_Odswiez
    '
    Me.lk_Odswiez.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lk_Odswiez.AutoSize = True
    Me.lk_Odswiez.LinkColor = System.Drawing.Color.Black
    Me.lk_Odswiez.Location = New System.Drawing.Point(723, 110)
    Me.lk_Odswiez.Name = "lk_Odswiez"
    Me.lk_Odswiez.Size = New System.Drawing.Size(116, 13)
    Me.lk_Odswiez.TabIndex = 4
    Me.lk_Odswiez.TabStop = True
    Me.lk_Odswiez.Text = "Odśwież listę połączeń"
    '
    'dgv
    '
    Me.dgv.AllowUserToAddRows = False
    Me.dgv.AllowUserToDeleteRows = False
    Me.dgv.AllowUserToResizeColumns = False
    Me.dgv.AllowUserToResizeRows = False
    Me.dgv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dgv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
    Me.dgv.BackgroundColor = System.Drawing.Color.LavenderBlush
    Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgv.Location = New System.Drawing.Point(6, 126)
    Me.dgv.MultiSelect = False
    Me.dgv.Name = "dgv"
    Me.dgv.ReadOnly = True
    Me.dgv.RowHeadersVisible = False
    Me.dgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dgv.Size = New System.Drawing.Size(862, 252)
    Me.dgv.TabIndex = 5
    '
    'bt_Zamknij
    '
    Me.bt_Zamknij.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.bt_Zamknij.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.bt_Zamknij.Image = Global.CynoZa.My.Resources.Resources.Log_Out_16x16
    Me.bt_Zamknij.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.bt_Zamknij.Location = New System.Drawing.Point(766, 413)
    Me.bt_Zamknij.Name = "bt_Zamknij"
    Me.bt_Zamknij.Size = New System.Drawing.Size(102, 25)
    Me.bt_Zamknij.TabIndex = 1
    Me.bt_Zamknij.Text = "&Zamknij"
    Me.bt_Zamknij.UseVisualStyleBackColor = True
    '
    'pnl1
    '
    Me.pnl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pnl1.BackColor = System.Drawing.Color.LavenderBlush
    Me.pnl1.Controls.Add(Me.tx_info)
    Me.pnl1.Controls.Add(Me.lb_zamykam)
    Me.pnl1.Controls.Add(Me.lk_ZakonczProcesy)
    Me.pnl1.Controls.Add(Me.dgv)
    Me.pnl1.Controls.Add(Me.lb_lista)
    Me.pnl1.Controls.Add(Me.lk_Odswiez)
    Me.pnl1.Controls.Add(Me.tx_DbName)
    Me.pnl1.Controls.Add(Me.lb_DbName)
    Me.pnl1.Location = New System.Drawing.Point(0, 0)
    Me.pnl1.Name = "pnl1"
    Me.pnl1.Size = New System.Drawing.Size(875, 407)
    Me.pnl1.TabIndex = 0
    '
    'tx_info
    '
    Me.tx_info.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tx_info.BackColor = System.Drawing.Color.LavenderBlush
    Me.tx_info.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.tx_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
    Me.tx_info.Location = New System.Drawing.Point(6, 59)
    Me.tx_info.Name = "tx_info"
    Me.tx_info.ReadOnly = True
    Me.tx_info.Size = New System.Drawing.Size(862, 22)
    Me.tx_info.TabIndex = 2
    Me.tx_info.Text = "Wczytuję aktywne połączenia"
    Me.tx_info.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'lb_zamykam
    '
    Me.lb_zamykam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lb_zamykam.AutoSize = True
    Me.lb_zamykam.Location = New System.Drawing.Point(3, 386)
    Me.lb_zamykam.Name = "lb_zamykam"
    Me.lb_zamykam.Size = New System.Drawing.Size(109, 13)
    Me.lb_zamykam.TabIndex = 7
    Me.lb_zamykam.Text = "Zamykam połączenia"
    Me.lb_zamykam.Visible = False
    '
    'lk_ZakonczProcesy
    '
    Me.lk_ZakonczProcesy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lk_ZakonczProcesy.AutoSize = True
    Me.lk_ZakonczProcesy.LinkColor = System.Drawing.Color.Black
    Me.lk_ZakonczProcesy.Location = New System.Drawing.Point(691, 386)
    Me.lk_ZakonczProcesy.Name = "lk_ZakonczProcesy"
    Me.lk_ZakonczProcesy.Size = New System.Drawing.Size(177, 13)
    Me.lk_ZakonczProcesy.TabIndex = 6
    Me.lk_ZakonczProcesy.TabStop = True
    Me.lk_ZakonczProcesy.Text = "Zakończ połączenia z bazą danych"
    '
    'Timer1
    '
    Me.Timer1.Interval = 1000
    '
    'bt_przerwij
    '
    Me.bt_przerwij.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.bt_przerwij.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.bt_przerwij.Image = Global.CynoZa.My.Resources.Resources.Delete_16x16
    Me.bt_przerwij.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.bt_przerwij.Location = New System.Drawing.Point(647, 413)
    Me.bt_przerwij.Name = "bt_przerwij"
    Me.bt_przerwij.Size = New System.Drawing.Size(102, 25)
    Me.bt_przerwij.TabIndex = 2
    Me.bt_przerwij.Text = "&Przerwij proces"
    Me.bt_przerwij.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.bt_przerwij.UseVisualStyleBackColor = True
    '
    'fm_ZamkniencieSQLProc
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.bt_Zamknij
    Me.ClientSize = New System.Drawing.Size(875, 448)
    Me.Controls.Add(Me.bt_przerwij)
    Me.Controls.Add(Me.pnl1)
    Me.Controls.Add(Me.bt_Zamknij)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.MinimumSize = New System.Drawing.Size(800, 400)
    Me.Name = "fm_ZamkniencieSQLProc"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Lista procesów połączonych z bazą danych"
    CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnl1.ResumeLayout(False)
    Me.pnl1.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents lb_DbName As System.Windows.Forms.Label
  Friend WithEvents tx_DbName As System.Windows.Forms.TextBox
  Friend WithEvents lb_lista As System.Windows.Forms.Label
  Friend WithEvents lk_Odswiez As System.Windows.Forms.LinkLabel
  Friend WithEvents dgv As System.Windows.Forms.DataGridView
  Friend WithEvents bt_Zamknij As System.Windows.Forms.Button
  Friend WithEvents pnl1 As System.Windows.Forms.Panel
  Friend WithEvents lk_ZakonczProcesy As System.Windows.Forms.LinkLabel
  Friend WithEvents Timer1 As System.Windows.Forms.Timer
  Friend WithEvents lb_zamykam As System.Windows.Forms.Label
  Friend WithEvents tx_info As System.Windows.Forms.TextBox
  Friend WithEvents bt_przerwij As Button
End Class
