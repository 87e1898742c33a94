<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_SerwSqlParam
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_SerwSqlParam))
        Me.gr_exit = New System.Windows.Forms.GroupBox()
        Me.bt_ok = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.lb_info = New System.Windows.Forms.Label()
        Me.lb_RamMin = New System.Windows.Forms.Label()
        Me.lb_RamMax = New System.Windows.Forms.Label()
        Me.num_RamMin = New System.Windows.Forms.NumericUpDown()
        Me.num_RamMax = New System.Windows.Forms.NumericUpDown()
        Me.lb_SrvAuth = New System.Windows.Forms.Label()
        Me.rb_WinAuth = New System.Windows.Forms.RadioButton()
        Me.rb_SQLAuth = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gr_exit.SuspendLayout()
        CType(Me.num_RamMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_RamMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gr_exit
        '
        Me.gr_exit.Controls.Add(Me.bt_ok)
        Me.gr_exit.Controls.Add(Me.bt_anuluj)
        Me.gr_exit.Location = New System.Drawing.Point(447, 133)
        Me.gr_exit.Name = "gr_exit"
        Me.gr_exit.Size = New System.Drawing.Size(215, 57)
        Me.gr_exit.TabIndex = 8
        Me.gr_exit.TabStop = False
        '
        'bt_ok
        '
        Me.bt_ok.Image = My.Resources.Resources.Check_16x16
        Me.bt_ok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_ok.Location = New System.Drawing.Point(19, 19)
        Me.bt_ok.Name = "bt_ok"
        Me.bt_ok.Size = New System.Drawing.Size(80, 25)
        Me.bt_ok.TabIndex = 0
        Me.bt_ok.Text = "&OK"
        Me.bt_ok.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_anuluj.Image = My.Resources.Resources.Log_Out_16x16
        Me.bt_anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_anuluj.Location = New System.Drawing.Point(120, 19)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(80, 25)
        Me.bt_anuluj.TabIndex = 1
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'lb_info
        '
        Me.lb_info.AutoSize = True
        Me.lb_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_info.Location = New System.Drawing.Point(155, 19)
        Me.lb_info.Name = "lb_info"
        Me.lb_info.Size = New System.Drawing.Size(405, 31)
        Me.lb_info.TabIndex = 0
        Me.lb_info.Text = "Parametry pracy serwera SQL"
        '
        'lb_RamMin
        '
        Me.lb_RamMin.AutoSize = True
        Me.lb_RamMin.Location = New System.Drawing.Point(13, 66)
        Me.lb_RamMin.Name = "lb_RamMin"
        Me.lb_RamMin.Size = New System.Drawing.Size(158, 13)
        Me.lb_RamMin.TabIndex = 1
        Me.lb_RamMin.Text = "Minimum server memory (w MB):"
        '
        'lb_RamMax
        '
        Me.lb_RamMax.AutoSize = True
        Me.lb_RamMax.Location = New System.Drawing.Point(13, 89)
        Me.lb_RamMax.Name = "lb_RamMax"
        Me.lb_RamMax.Size = New System.Drawing.Size(161, 13)
        Me.lb_RamMax.TabIndex = 3
        Me.lb_RamMax.Text = "Maximum server memory (w MB):"
        '
        'num_RamMin
        '
        Me.num_RamMin.Location = New System.Drawing.Point(188, 64)
        Me.num_RamMin.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.num_RamMin.Name = "num_RamMin"
        Me.num_RamMin.Size = New System.Drawing.Size(120, 20)
        Me.num_RamMin.TabIndex = 2
        '
        'num_RamMax
        '
        Me.num_RamMax.Location = New System.Drawing.Point(188, 87)
        Me.num_RamMax.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.num_RamMax.Name = "num_RamMax"
        Me.num_RamMax.Size = New System.Drawing.Size(120, 20)
        Me.num_RamMax.TabIndex = 4
        '
        'lb_SrvAuth
        '
        Me.lb_SrvAuth.AutoSize = True
        Me.lb_SrvAuth.Location = New System.Drawing.Point(13, 112)
        Me.lb_SrvAuth.Name = "lb_SrvAuth"
        Me.lb_SrvAuth.Size = New System.Drawing.Size(141, 13)
        Me.lb_SrvAuth.TabIndex = 5
        Me.lb_SrvAuth.Text = "Server Authentication mode:"
        '
        'rb_WinAuth
        '
        Me.rb_WinAuth.AutoSize = True
        Me.rb_WinAuth.Location = New System.Drawing.Point(188, 110)
        Me.rb_WinAuth.Name = "rb_WinAuth"
        Me.rb_WinAuth.Size = New System.Drawing.Size(169, 17)
        Me.rb_WinAuth.TabIndex = 6
        Me.rb_WinAuth.TabStop = True
        Me.rb_WinAuth.Text = "Windows Authentication mode"
        Me.rb_WinAuth.UseVisualStyleBackColor = True
        '
        'rb_SQLAuth
        '
        Me.rb_SQLAuth.AutoSize = True
        Me.rb_SQLAuth.Location = New System.Drawing.Point(379, 110)
        Me.rb_SQLAuth.Name = "rb_SQLAuth"
        Me.rb_SQLAuth.Size = New System.Drawing.Size(248, 17)
        Me.rb_SQLAuth.TabIndex = 7
        Me.rb_SQLAuth.TabStop = True
        Me.rb_SQLAuth.Text = "SQL Server and Windows Authentication mode"
        Me.rb_SQLAuth.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'fm_SerwSqlParam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(676, 199)
        Me.Controls.Add(Me.rb_SQLAuth)
        Me.Controls.Add(Me.rb_WinAuth)
        Me.Controls.Add(Me.lb_SrvAuth)
        Me.Controls.Add(Me.num_RamMax)
        Me.Controls.Add(Me.num_RamMin)
        Me.Controls.Add(Me.lb_RamMax)
        Me.Controls.Add(Me.lb_RamMin)
        Me.Controls.Add(Me.lb_info)
        Me.Controls.Add(Me.gr_exit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fm_SerwSqlParam"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parametry pracy Serwera SQL"
        Me.gr_exit.ResumeLayout(False)
        CType(Me.num_RamMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_RamMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gr_exit As System.Windows.Forms.GroupBox
    Friend WithEvents bt_ok As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents lb_info As System.Windows.Forms.Label
    Friend WithEvents lb_RamMin As System.Windows.Forms.Label
    Friend WithEvents lb_RamMax As System.Windows.Forms.Label
    Friend WithEvents num_RamMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_RamMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents lb_SrvAuth As System.Windows.Forms.Label
    Friend WithEvents rb_WinAuth As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SQLAuth As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
