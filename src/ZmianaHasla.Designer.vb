<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZmianaHasla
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZmianaHasla))
        Me.bt_zapisz = New System.Windows.Forms.Button
        Me.bt_anuluj = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tx_pass_login = New System.Windows.Forms.TextBox
        Me.tx_master_pass = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tx_new_login = New System.Windows.Forms.TextBox
        Me.tx_new_login2 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.dt1 = New System.Windows.Forms.DateTimePicker
        Me.Label5 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'bt_zapisz
        '
        Me.bt_zapisz.Location = New System.Drawing.Point(277, 175)
        Me.bt_zapisz.Name = "bt_zapisz"
        Me.bt_zapisz.Size = New System.Drawing.Size(75, 23)
        Me.bt_zapisz.TabIndex = 10
        Me.bt_zapisz.Text = "&Zapisz"
        Me.bt_zapisz.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_anuluj.Location = New System.Drawing.Point(380, 175)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_anuluj.TabIndex = 11
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Aktualne hasło logowania: "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(204, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Główne hasło zabezpieczające - Master: "
        '
        'tx_pass_login
        '
        Me.tx_pass_login.Location = New System.Drawing.Point(222, 33)
        Me.tx_pass_login.MaxLength = 50
        Me.tx_pass_login.Name = "tx_pass_login"
        Me.tx_pass_login.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_pass_login.Size = New System.Drawing.Size(233, 20)
        Me.tx_pass_login.TabIndex = 1
        '
        'tx_master_pass
        '
        Me.tx_master_pass.Location = New System.Drawing.Point(222, 59)
        Me.tx_master_pass.MaxLength = 50
        Me.tx_master_pass.Name = "tx_master_pass"
        Me.tx_master_pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(35)
        Me.tx_master_pass.Size = New System.Drawing.Size(233, 20)
        Me.tx_master_pass.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Nowe hasło do logowania:"
        '
        'tx_new_login
        '
        Me.tx_new_login.Location = New System.Drawing.Point(222, 85)
        Me.tx_new_login.MaxLength = 50
        Me.tx_new_login.Name = "tx_new_login"
        Me.tx_new_login.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_new_login.Size = New System.Drawing.Size(233, 20)
        Me.tx_new_login.TabIndex = 5
        '
        'tx_new_login2
        '
        Me.tx_new_login2.Location = New System.Drawing.Point(222, 111)
        Me.tx_new_login2.MaxLength = 50
        Me.tx_new_login2.Name = "tx_new_login2"
        Me.tx_new_login2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_new_login2.Size = New System.Drawing.Size(233, 20)
        Me.tx_new_login2.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(205, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Powtórzenie nowego hasła do logowania:"
        '
        'dt1
        '
        Me.dt1.CustomFormat = "yyyy-MM-dd"
        Me.dt1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dt1.Location = New System.Drawing.Point(222, 138)
        Me.dt1.Name = "dt1"
        Me.dt1.Size = New System.Drawing.Size(91, 20)
        Me.dt1.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Data ważności hasła: "
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'ZmianaHasla
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_anuluj
        Me.ClientSize = New System.Drawing.Size(467, 215)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.dt1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tx_new_login2)
        Me.Controls.Add(Me.tx_new_login)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tx_master_pass)
        Me.Controls.Add(Me.tx_pass_login)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.bt_zapisz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ZmianaHasla"
        Me.Text = "Zmiana Hasła Logowania"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bt_zapisz As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tx_pass_login As System.Windows.Forms.TextBox
    Friend WithEvents tx_master_pass As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tx_new_login As System.Windows.Forms.TextBox
    Friend WithEvents tx_new_login2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dt1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
