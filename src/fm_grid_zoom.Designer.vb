<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_grid_zoom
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
        Me.grid_log_zoom = New System.Windows.Forms.DataGridView()
        CType(Me.grid_log_zoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid_log_zoom
        '
        Me.grid_log_zoom.AllowUserToAddRows = False
        Me.grid_log_zoom.AllowUserToDeleteRows = False
        Me.grid_log_zoom.AllowUserToResizeRows = False
        Me.grid_log_zoom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid_log_zoom.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_log_zoom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_log_zoom.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grid_log_zoom.Location = New System.Drawing.Point(0, 0)
        Me.grid_log_zoom.ReadOnly = True
        Me.grid_log_zoom.RowHeadersVisible = False
        Me.grid_log_zoom.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grid_log_zoom.Size = New System.Drawing.Size(984, 561)
        Me.grid_log_zoom.Name = "grid_log_zoom"
        Me.grid_log_zoom.TabIndex = 0
        '
        'fm_grid_zoom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.grid_log_zoom)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Podgląd"
        CType(Me.grid_log_zoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid_log_zoom As System.Windows.Forms.DataGridView
End Class
