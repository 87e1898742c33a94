<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class login_check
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(login_check))
        Me.OkButton = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gt_pass = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lb_nazwa_programu = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LicenseBox = New System.Windows.Forms.TextBox()
        Me.gt_login = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(129, 259)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(100, 28)
        Me.OkButton.TabIndex = 8
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.Location = New System.Drawing.Point(275, 259)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(100, 28)
        Me.bt_anuluj.TabIndex = 9
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(55, 182)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Login:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(55, 209)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Hasło :"
        '
        'gt_pass
        '
        Me.gt_pass.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.gt_pass.Location = New System.Drawing.Point(127, 209)
        Me.gt_pass.Name = "gt_pass"
        Me.gt_pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.gt_pass.Size = New System.Drawing.Size(257, 20)
        Me.gt_pass.TabIndex = 7
        Me.gt_pass.UseSystemPasswordChar = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label3.Location = New System.Drawing.Point(148, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(217, 24)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Logowanie do programu"
        '
        'lb_nazwa_programu
        '
        Me.lb_nazwa_programu.AutoSize = True
        Me.lb_nazwa_programu.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_nazwa_programu.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lb_nazwa_programu.Location = New System.Drawing.Point(188, 44)
        Me.lb_nazwa_programu.Name = "lb_nazwa_programu"
        Me.lb_nazwa_programu.Size = New System.Drawing.Size(140, 24)
        Me.lb_nazwa_programu.TabIndex = 1
        Me.lb_nazwa_programu.Text = "SERWIS GT2"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label5.Location = New System.Drawing.Point(149, 73)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(204, 15)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Licencja na używanie programu dla:"
        '
        'LicenseBox
        '
        Me.LicenseBox.BackColor = System.Drawing.Color.LightYellow
        Me.LicenseBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LicenseBox.Enabled = False
        Me.LicenseBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LicenseBox.ForeColor = System.Drawing.Color.Red
        Me.LicenseBox.Location = New System.Drawing.Point(12, 106)
        Me.LicenseBox.Margin = New System.Windows.Forms.Padding(0)
        Me.LicenseBox.Multiline = True
        Me.LicenseBox.Name = "LicenseBox"
        Me.LicenseBox.ReadOnly = True
        Me.LicenseBox.ShortcutsEnabled = False
        Me.LicenseBox.Size = New System.Drawing.Size(464, 26)
        Me.LicenseBox.TabIndex = 10
        Me.LicenseBox.TabStop = False
        Me.LicenseBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gt_login
        '
        Me.gt_login.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.gt_login.Location = New System.Drawing.Point(127, 181)
        Me.gt_login.Name = "gt_login"
        Me.gt_login.Size = New System.Drawing.Size(257, 20)
        Me.gt_login.TabIndex = 5
        '
        'login_check
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightYellow
        Me.ClientSize = New System.Drawing.Size(488, 322)
        Me.Controls.Add(Me.LicenseBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lb_nazwa_programu)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.gt_login)
        Me.Controls.Add(Me.gt_pass)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.OkButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "login_check"
        Me.Text = "Logowanie do programu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gt_pass As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lb_nazwa_programu As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LicenseBox As System.Windows.Forms.TextBox
    Friend WithEvents gt_login As System.Windows.Forms.TextBox
End Class
