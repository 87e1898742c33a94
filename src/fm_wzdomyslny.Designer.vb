<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_wzdomyslny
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
        Me.lb_NazwaWzorca = New System.Windows.Forms.Label()
        Me.cmb_NazwaWzorca = New System.Windows.Forms.ComboBox()
        Me.lb_nz = New System.Windows.Forms.Label()
        Me.tx_nz = New System.Windows.Forms.TextBox()
        Me.bt_ok = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lb_NazwaWzorca
        '
        Me.lb_NazwaWzorca.AutoSize = True
        Me.lb_NazwaWzorca.Location = New System.Drawing.Point(12, 15)
        Me.lb_NazwaWzorca.Text = "Wzorzec wydruku:"
        Me.lb_NazwaWzorca.Name = "lb_NazwaWzorca"
        Me.lb_NazwaWzorca.TabIndex = 0
        '
        'cmb_NazwaWzorca
        '
        Me.cmb_NazwaWzorca.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_NazwaWzorca.FormattingEnabled = True
        Me.cmb_NazwaWzorca.Location = New System.Drawing.Point(125, 12)
        Me.cmb_NazwaWzorca.Size = New System.Drawing.Size(330, 21)
        Me.cmb_NazwaWzorca.Name = "cmb_NazwaWzorca"
        Me.cmb_NazwaWzorca.TabIndex = 1
        '
        'lb_nz
        '
        Me.lb_nz.AutoSize = True
        Me.lb_nz.Location = New System.Drawing.Point(12, 42)
        Me.lb_nz.Text = "Nazwa komputera:"
        Me.lb_nz.Name = "lb_nz"
        Me.lb_nz.TabIndex = 2
        '
        'tx_nz
        '
        Me.tx_nz.Location = New System.Drawing.Point(125, 39)
        Me.tx_nz.Size = New System.Drawing.Size(330, 20)
        Me.tx_nz.Name = "tx_nz"
        Me.tx_nz.TabIndex = 3
        '
        'bt_ok
        '
        Me.bt_ok.Location = New System.Drawing.Point(299, 70)
        Me.bt_ok.Size = New System.Drawing.Size(75, 23)
        Me.bt_ok.Text = "&OK"
        Me.bt_ok.UseVisualStyleBackColor = True
        Me.bt_ok.Name = "bt_ok"
        Me.bt_ok.TabIndex = 4
        '
        'bt_anuluj
        '
        Me.bt_anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_anuluj.Location = New System.Drawing.Point(380, 70)
        Me.bt_anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.TabIndex = 5
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'fm_wzdomyslny
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.bt_ok
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.bt_anuluj
        Me.ClientSize = New System.Drawing.Size(467, 105)
        Me.ControlBox = False
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.bt_ok)
        Me.Controls.Add(Me.tx_nz)
        Me.Controls.Add(Me.lb_nz)
        Me.Controls.Add(Me.cmb_NazwaWzorca)
        Me.Controls.Add(Me.lb_NazwaWzorca)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wzorzec domyślny stanowiska"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_NazwaWzorca As System.Windows.Forms.Label
    Friend WithEvents cmb_NazwaWzorca As System.Windows.Forms.ComboBox
    Friend WithEvents lb_nz As System.Windows.Forms.Label
    Friend WithEvents tx_nz As System.Windows.Forms.TextBox
    Friend WithEvents bt_ok As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
