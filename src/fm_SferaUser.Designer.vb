<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_SferaUser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_SferaUser))
        Me.lb_ikt_pdm_usr_Sfera = New System.Windows.Forms.Label()
        Me.cmb_ikt_pdm_usr_Sfera = New System.Windows.Forms.ComboBox()
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lb_ikt_pdm_usr_Sfera
        '
        Me.lb_ikt_pdm_usr_Sfera.AutoSize = True
        Me.lb_ikt_pdm_usr_Sfera.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_ikt_pdm_usr_Sfera.Location = New System.Drawing.Point(12, 28)
        Me.lb_ikt_pdm_usr_Sfera.Name = "lb_ikt_pdm_usr_Sfera"
        Me.lb_ikt_pdm_usr_Sfera.Size = New System.Drawing.Size(124, 13)
        Me.lb_ikt_pdm_usr_Sfera.TabIndex = 36
        Me.lb_ikt_pdm_usr_Sfera.Text = "Użytkownik Navireo:"
        '
        'cmb_ikt_pdm_usr_Sfera
        '
        Me.cmb_ikt_pdm_usr_Sfera.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ikt_pdm_usr_Sfera.FormattingEnabled = True
        Me.cmb_ikt_pdm_usr_Sfera.Location = New System.Drawing.Point(142, 25)
        Me.cmb_ikt_pdm_usr_Sfera.Name = "cmb_ikt_pdm_usr_Sfera"
        Me.cmb_ikt_pdm_usr_Sfera.Size = New System.Drawing.Size(314, 21)
        Me.cmb_ikt_pdm_usr_Sfera.TabIndex = 35
        '
        'bt_OK
        '
        Me.bt_OK.Location = New System.Drawing.Point(300, 62)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(75, 23)
        Me.bt_OK.TabIndex = 37
        Me.bt_OK.Text = "&OK"
        Me.bt_OK.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_anuluj.Location = New System.Drawing.Point(381, 62)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(75, 23)
        Me.bt_anuluj.TabIndex = 38
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'fm_SferaUser
        '
        Me.AcceptButton = Me.bt_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.bt_anuluj
        Me.ClientSize = New System.Drawing.Size(482, 93)
        Me.ControlBox = False
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.bt_OK)
        Me.Controls.Add(Me.lb_ikt_pdm_usr_Sfera)
        Me.Controls.Add(Me.cmb_ikt_pdm_usr_Sfera)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fm_SferaUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wybierz użytkownika do zalogowania do Subiekta/Navireo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_ikt_pdm_usr_Sfera As System.Windows.Forms.Label
    Friend WithEvents cmb_ikt_pdm_usr_Sfera As System.Windows.Forms.ComboBox
    Friend WithEvents bt_OK As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
