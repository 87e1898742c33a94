<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_WlasnySkryptSQL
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_WlasnySkryptSQL))
        Me.tx_Skrypt = New System.Windows.Forms.TextBox()
        Me.bt_zamknij = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ch_trans = New System.Windows.Forms.CheckBox()
        Me.bt_wczytaj_skrypt = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tx_Skrypt
        '
        Me.tx_Skrypt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_Skrypt.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.tx_Skrypt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_Skrypt.HideSelection = False
        Me.tx_Skrypt.Location = New System.Drawing.Point(12, 115)
        Me.tx_Skrypt.MaxLength = 1532767
        Me.tx_Skrypt.Multiline = True
        Me.tx_Skrypt.Name = "tx_Skrypt"
        Me.tx_Skrypt.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tx_Skrypt.Size = New System.Drawing.Size(1009, 414)
        Me.tx_Skrypt.TabIndex = 0
        '
        'bt_zamknij
        '
        Me.bt_zamknij.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.bt_zamknij.Location = New System.Drawing.Point(476, 535)
        Me.bt_zamknij.Name = "bt_zamknij"
        Me.bt_zamknij.Size = New System.Drawing.Size(75, 23)
        Me.bt_zamknij.TabIndex = 1
        Me.bt_zamknij.Text = "&Zamknij"
        Me.bt_zamknij.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(365, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Wprowadzanie własnego skryptu SQL"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(416, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Uwagi:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(416, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(521, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Skrypt może się składać z wielu poleceń. Każda sekcja poleceń musi się kończyć sł" & _
            "owem GO w nowej linice"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(416, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(498, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Słowo GO nie musi być po każdym poleceniu np. Update, a tylko sekcj skryptu która" & _
            " ma tworzyć całość"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(416, 47)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(393, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Program może podmienić w skrypcie nazwę bazy źródłowej w miejscu ?DB_SRC?"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(416, 60)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(398, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Program może podmienić w skrypcie nazwę bazy docelowej w miejscu  ?DB_DST?"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(416, 73)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(599, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Polecenie PRINT '?PYTANIE?Czy..' powoduje, że przed wykoaniem skryptu dla kazdej b" & _
            "azy pojawia się pytanie czy wykonać"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(416, 86)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(544, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Sekcja ?PARAMETR? zostanie podmieniona na parametr podany przez użytkownika. W sk" & _
            "ypcie jako N'wartość' "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(416, 99)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(531, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Sekcja ?PARAMN? zostanie podmieniona na parametr podany przez użytkownika.  Do sk" & _
            "ryptu bez modyfikacji."
        '
        'ch_trans
        '
        Me.ch_trans.AutoSize = True
        Me.ch_trans.Location = New System.Drawing.Point(187, 69)
        Me.ch_trans.Name = "ch_trans"
        Me.ch_trans.Size = New System.Drawing.Size(206, 17)
        Me.ch_trans.TabIndex = 14
        Me.ch_trans.Text = "Wykonaj skrypt objęty transakcją SQL"
        Me.ch_trans.UseVisualStyleBackColor = True
        '
        'bt_wczytaj_skrypt
        '
        Me.bt_wczytaj_skrypt.Location = New System.Drawing.Point(12, 60)
        Me.bt_wczytaj_skrypt.Name = "bt_wczytaj_skrypt"
        Me.bt_wczytaj_skrypt.Size = New System.Drawing.Size(133, 36)
        Me.bt_wczytaj_skrypt.TabIndex = 13
        Me.bt_wczytaj_skrypt.Text = "&Wczytaj własny skrypt SQL"
        Me.bt_wczytaj_skrypt.UseVisualStyleBackColor = True
        '
        'fm_WlasnySkryptSQL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 561)
        Me.Controls.Add(Me.ch_trans)
        Me.Controls.Add(Me.bt_wczytaj_skrypt)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tx_Skrypt)
        Me.Controls.Add(Me.bt_zamknij)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1040, 500)
        Me.Name = "fm_WlasnySkryptSQL"
        Me.Text = "Dane własnego skryptu SQL"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tx_Skrypt As System.Windows.Forms.TextBox
    Friend WithEvents bt_zamknij As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ch_trans As System.Windows.Forms.CheckBox
    Friend WithEvents bt_wczytaj_skrypt As System.Windows.Forms.Button
End Class
