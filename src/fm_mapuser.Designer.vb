<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_mapuser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_mapuser))
        Me.cmb_sqlusr = New System.Windows.Forms.ComboBox()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.bt_ok = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.fm_usunuser = New System.Windows.Forms.Button()
        Me.grid_sql_user = New System.Windows.Forms.DataGridView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.grid_sql_user, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmb_sqlusr
        '
        Me.cmb_sqlusr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_sqlusr.FormattingEnabled = True
        Me.cmb_sqlusr.Location = New System.Drawing.Point(83, 61)
        Me.cmb_sqlusr.Name = "cmb_sqlusr"
        Me.cmb_sqlusr.Size = New System.Drawing.Size(240, 21)
        Me.cmb_sqlusr.TabIndex = 2
        '
        'bt_anuluj
        '
        Me.bt_anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_anuluj.Location = New System.Drawing.Point(633, 324)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_anuluj.TabIndex = 6
        Me.bt_anuluj.Text = "&Zamknij"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'bt_ok
        '
        Me.bt_ok.Location = New System.Drawing.Point(348, 51)
        Me.bt_ok.Name = "bt_ok"
        Me.bt_ok.Size = New System.Drawing.Size(139, 38)
        Me.bt_ok.TabIndex = 3
        Me.bt_ok.Text = "Z&mapuj na użytkowników baz danych"
        Me.bt_ok.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Login SQL:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(18, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(690, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Mapowanie użytkowników baz danych SQL bez loginów w SQL Serwerze"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(318, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Bazy SQL i użytkownicy z błędnymi mapowaniami (Orphan Users):"
        '
        'fm_usunuser
        '
        Me.fm_usunuser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.fm_usunuser.Location = New System.Drawing.Point(15, 316)
        Me.fm_usunuser.Name = "fm_usunuser"
        Me.fm_usunuser.Size = New System.Drawing.Size(145, 38)
        Me.fm_usunuser.TabIndex = 7
        Me.fm_usunuser.Text = "&Usuń zaznaczonych błędnych użytkowników"
        Me.fm_usunuser.UseVisualStyleBackColor = True
        '
        'grid_sql_user
        '
        Me.grid_sql_user.AllowUserToAddRows = False
        Me.grid_sql_user.AllowUserToDeleteRows = False
        Me.grid_sql_user.AllowUserToResizeColumns = False
        Me.grid_sql_user.AllowUserToResizeRows = False
        Me.grid_sql_user.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_sql_user.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_sql_user.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grid_sql_user.Location = New System.Drawing.Point(15, 108)
        Me.grid_sql_user.Name = "grid_sql_user"
        Me.grid_sql_user.ReadOnly = True
        Me.grid_sql_user.RowHeadersVisible = False
        Me.grid_sql_user.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_sql_user.ShowCellToolTips = False
        Me.grid_sql_user.Size = New System.Drawing.Size(693, 195)
        Me.grid_sql_user.TabIndex = 10
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'fm_mapuser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(731, 363)
        Me.Controls.Add(Me.grid_sql_user)
        Me.Controls.Add(Me.fm_usunuser)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.bt_ok)
        Me.Controls.Add(Me.cmb_sqlusr)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(747, 402)
        Me.Name = "fm_mapuser"
        Me.Text = "Mapowanie użytkowników z baz SQL do loginów"
        CType(Me.grid_sql_user, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmb_sqlusr As System.Windows.Forms.ComboBox
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents bt_ok As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents fm_usunuser As System.Windows.Forms.Button
    Friend WithEvents grid_sql_user As System.Windows.Forms.DataGridView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
