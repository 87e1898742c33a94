<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dodajSqlUsr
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
        Me.lb_login = New System.Windows.Forms.Label()
        Me.tx_login = New System.Windows.Forms.TextBox()
        Me.rb_sql = New System.Windows.Forms.RadioButton()
        Me.rb_windows = New System.Windows.Forms.RadioButton()
        Me.lb_haslo = New System.Windows.Forms.Label()
        Me.tx_haslo = New System.Windows.Forms.TextBox()
        Me.lb_haslo2 = New System.Windows.Forms.Label()
        Me.tx_haslo2 = New System.Windows.Forms.TextBox()
        Me.ch_EnforcePasswordPolicy = New System.Windows.Forms.CheckBox()
        Me.ch_PasswordExpiration = New System.Windows.Forms.CheckBox()
        Me.ch_password_next_login = New System.Windows.Forms.CheckBox()
        Me.lb_def_db = New System.Windows.Forms.Label()
        Me.cmb_def_db = New System.Windows.Forms.ComboBox()
        Me.gr_stan = New System.Windows.Forms.GroupBox()
        Me.rb_stat_Enabled = New System.Windows.Forms.RadioButton()
        Me.rb_stat_disabled = New System.Windows.Forms.RadioButton()
        Me.gr_role = New System.Windows.Forms.GroupBox()
        Me.lb_role = New System.Windows.Forms.Label()
        Me.bt_ok = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gr_stan.SuspendLayout()
        Me.gr_role.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb_login
        '
        Me.lb_login.AutoSize = True
        Me.lb_login.Location = New System.Drawing.Point(12, 15)
        Me.lb_login.Text = "Login:"
        Me.lb_login.Name = "lb_login"
        Me.lb_login.TabIndex = 0
        '
        'tx_login
        '
        Me.tx_login.Location = New System.Drawing.Point(150, 12)
        Me.tx_login.MaxLength = 128
        Me.tx_login.Size = New System.Drawing.Size(250, 20)
        Me.tx_login.Name = "tx_login"
        Me.tx_login.TabIndex = 1
        '
        'rb_sql
        '
        Me.rb_sql.AutoSize = True
        Me.rb_sql.Checked = True
        Me.rb_sql.Location = New System.Drawing.Point(150, 40)
        Me.rb_sql.Text = "Uwierzytelnianie SQL"
        Me.rb_sql.UseVisualStyleBackColor = True
        Me.rb_sql.Name = "rb_sql"
        Me.rb_sql.TabIndex = 2
        '
        'rb_windows
        '
        Me.rb_windows.AutoSize = True
        Me.rb_windows.Location = New System.Drawing.Point(150, 62)
        Me.rb_windows.Text = "Uwierzytelnianie Windows"
        Me.rb_windows.UseVisualStyleBackColor = True
        Me.rb_windows.Name = "rb_windows"
        Me.rb_windows.TabIndex = 3
        '
        'lb_haslo
        '
        Me.lb_haslo.AutoSize = True
        Me.lb_haslo.Location = New System.Drawing.Point(12, 91)
        Me.lb_haslo.Text = "Hasło:"
        Me.lb_haslo.Name = "lb_haslo"
        Me.lb_haslo.TabIndex = 4
        '
        'tx_haslo
        '
        Me.tx_haslo.Location = New System.Drawing.Point(150, 88)
        Me.tx_haslo.MaxLength = 128
        Me.tx_haslo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_haslo.Size = New System.Drawing.Size(250, 20)
        Me.tx_haslo.Name = "tx_haslo"
        Me.tx_haslo.TabIndex = 5
        '
        'lb_haslo2
        '
        Me.lb_haslo2.AutoSize = True
        Me.lb_haslo2.Location = New System.Drawing.Point(12, 117)
        Me.lb_haslo2.Text = "Powtórz hasło:"
        Me.lb_haslo2.Name = "lb_haslo2"
        Me.lb_haslo2.TabIndex = 6
        '
        'tx_haslo2
        '
        Me.tx_haslo2.Location = New System.Drawing.Point(150, 114)
        Me.tx_haslo2.MaxLength = 128
        Me.tx_haslo2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_haslo2.Size = New System.Drawing.Size(250, 20)
        Me.tx_haslo2.Name = "tx_haslo2"
        Me.tx_haslo2.TabIndex = 7
        '
        'ch_EnforcePasswordPolicy
        '
        Me.ch_EnforcePasswordPolicy.AutoSize = True
        Me.ch_EnforcePasswordPolicy.Checked = True
        Me.ch_EnforcePasswordPolicy.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ch_EnforcePasswordPolicy.Location = New System.Drawing.Point(150, 140)
        Me.ch_EnforcePasswordPolicy.Text = "Wymuszaj zasady haseł"
        Me.ch_EnforcePasswordPolicy.UseVisualStyleBackColor = True
        Me.ch_EnforcePasswordPolicy.Name = "ch_EnforcePasswordPolicy"
        Me.ch_EnforcePasswordPolicy.TabIndex = 8
        '
        'ch_PasswordExpiration
        '
        Me.ch_PasswordExpiration.AutoSize = True
        Me.ch_PasswordExpiration.Location = New System.Drawing.Point(150, 163)
        Me.ch_PasswordExpiration.Text = "Wymuszaj wygasanie haseł"
        Me.ch_PasswordExpiration.UseVisualStyleBackColor = True
        Me.ch_PasswordExpiration.Name = "ch_PasswordExpiration"
        Me.ch_PasswordExpiration.TabIndex = 9
        '
        'ch_password_next_login
        '
        Me.ch_password_next_login.AutoSize = True
        Me.ch_password_next_login.Location = New System.Drawing.Point(150, 186)
        Me.ch_password_next_login.Text = "Zmiana hasła przy następnym logowaniu"
        Me.ch_password_next_login.UseVisualStyleBackColor = True
        Me.ch_password_next_login.Name = "ch_password_next_login"
        Me.ch_password_next_login.TabIndex = 10
        '
        'lb_def_db
        '
        Me.lb_def_db.AutoSize = True
        Me.lb_def_db.Location = New System.Drawing.Point(12, 215)
        Me.lb_def_db.Text = "Domyślna baza:"
        Me.lb_def_db.Name = "lb_def_db"
        Me.lb_def_db.TabIndex = 11
        '
        'cmb_def_db
        '
        Me.cmb_def_db.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_def_db.FormattingEnabled = True
        Me.cmb_def_db.Location = New System.Drawing.Point(150, 212)
        Me.cmb_def_db.Size = New System.Drawing.Size(250, 21)
        Me.cmb_def_db.Name = "cmb_def_db"
        Me.cmb_def_db.TabIndex = 12
        '
        'gr_stan
        '
        Me.gr_stan.Controls.Add(Me.rb_stat_Enabled)
        Me.gr_stan.Controls.Add(Me.rb_stat_disabled)
        Me.gr_stan.Location = New System.Drawing.Point(12, 242)
        Me.gr_stan.Size = New System.Drawing.Size(190, 45)
        Me.gr_stan.Text = "Stan loginu"
        Me.gr_stan.Name = "gr_stan"
        Me.gr_stan.TabIndex = 13
        '
        'rb_stat_Enabled
        '
        Me.rb_stat_Enabled.AutoSize = True
        Me.rb_stat_Enabled.Checked = True
        Me.rb_stat_Enabled.Location = New System.Drawing.Point(10, 19)
        Me.rb_stat_Enabled.Text = "Włączony"
        Me.rb_stat_Enabled.UseVisualStyleBackColor = True
        Me.rb_stat_Enabled.Name = "rb_stat_Enabled"
        Me.rb_stat_Enabled.TabIndex = 14
        '
        'rb_stat_disabled
        '
        Me.rb_stat_disabled.AutoSize = True
        Me.rb_stat_disabled.Location = New System.Drawing.Point(95, 19)
        Me.rb_stat_disabled.Text = "Wyłączony"
        Me.rb_stat_disabled.UseVisualStyleBackColor = True
        Me.rb_stat_disabled.Name = "rb_stat_disabled"
        Me.rb_stat_disabled.TabIndex = 15
        '
        'gr_role
        '
        Me.gr_role.Controls.Add(Me.lb_role)
        Me.gr_role.Location = New System.Drawing.Point(210, 242)
        Me.gr_role.Size = New System.Drawing.Size(190, 45)
        Me.gr_role.Text = "Role serwera"
        Me.gr_role.Visible = False
        Me.gr_role.Name = "gr_role"
        Me.gr_role.TabIndex = 16
        '
        'lb_role
        '
        Me.lb_role.Location = New System.Drawing.Point(8, 16)
        Me.lb_role.Size = New System.Drawing.Size(176, 26)
        Me.lb_role.Name = "lb_role"
        Me.lb_role.TabIndex = 17
        '
        'bt_ok
        '
        Me.bt_ok.Location = New System.Drawing.Point(244, 297)
        Me.bt_ok.Size = New System.Drawing.Size(75, 23)
        Me.bt_ok.Text = "&OK"
        Me.bt_ok.UseVisualStyleBackColor = True
        Me.bt_ok.Name = "bt_ok"
        Me.bt_ok.TabIndex = 18
        '
        'bt_anuluj
        '
        Me.bt_anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_anuluj.Location = New System.Drawing.Point(325, 297)
        Me.bt_anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.TabIndex = 19
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'dodajSqlUsr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.bt_ok
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.bt_anuluj
        Me.ClientSize = New System.Drawing.Size(412, 332)
        Me.ControlBox = False
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.bt_ok)
        Me.Controls.Add(Me.gr_role)
        Me.Controls.Add(Me.gr_stan)
        Me.Controls.Add(Me.cmb_def_db)
        Me.Controls.Add(Me.lb_def_db)
        Me.Controls.Add(Me.ch_password_next_login)
        Me.Controls.Add(Me.ch_PasswordExpiration)
        Me.Controls.Add(Me.ch_EnforcePasswordPolicy)
        Me.Controls.Add(Me.tx_haslo2)
        Me.Controls.Add(Me.lb_haslo2)
        Me.Controls.Add(Me.tx_haslo)
        Me.Controls.Add(Me.lb_haslo)
        Me.Controls.Add(Me.rb_windows)
        Me.Controls.Add(Me.rb_sql)
        Me.Controls.Add(Me.tx_login)
        Me.Controls.Add(Me.lb_login)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login SQL"
        Me.gr_stan.ResumeLayout(False)
        Me.gr_stan.PerformLayout()
        Me.gr_role.ResumeLayout(False)
        Me.gr_role.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_login As System.Windows.Forms.Label
    Friend WithEvents tx_login As System.Windows.Forms.TextBox
    Friend WithEvents rb_sql As System.Windows.Forms.RadioButton
    Friend WithEvents rb_windows As System.Windows.Forms.RadioButton
    Friend WithEvents lb_haslo As System.Windows.Forms.Label
    Friend WithEvents tx_haslo As System.Windows.Forms.TextBox
    Friend WithEvents lb_haslo2 As System.Windows.Forms.Label
    Friend WithEvents tx_haslo2 As System.Windows.Forms.TextBox
    Friend WithEvents ch_EnforcePasswordPolicy As System.Windows.Forms.CheckBox
    Friend WithEvents ch_PasswordExpiration As System.Windows.Forms.CheckBox
    Friend WithEvents ch_password_next_login As System.Windows.Forms.CheckBox
    Friend WithEvents lb_def_db As System.Windows.Forms.Label
    Friend WithEvents cmb_def_db As System.Windows.Forms.ComboBox
    Friend WithEvents gr_stan As System.Windows.Forms.GroupBox
    Friend WithEvents rb_stat_Enabled As System.Windows.Forms.RadioButton
    Friend WithEvents rb_stat_disabled As System.Windows.Forms.RadioButton
    Friend WithEvents gr_role As System.Windows.Forms.GroupBox
    Friend WithEvents lb_role As System.Windows.Forms.Label
    Friend WithEvents bt_ok As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
