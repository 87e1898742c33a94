Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents lb_kopiuj_wzorce As System.Windows.Forms.Label
    Friend WithEvents lb_CpWz_pdm_dst As System.Windows.Forms.Label
    Friend WithEvents lb_CpWz_pdm_src As System.Windows.Forms.Label
    Friend WithEvents grid_wz_cp As System.Windows.Forms.DataGridView
    Friend WithEvents bt_CpWz_kopiuj_wzorce As System.Windows.Forms.Button
    Friend WithEvents ch_CpWz_wlasne As System.Windows.Forms.CheckBox
    Friend WithEvents _standardTemplateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ch_CpWz_tekstowe As System.Windows.Forms.CheckBox
    Friend WithEvents ch_CpWz_graficzne As System.Windows.Forms.CheckBox
    Friend WithEvents _externalTemplateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents lk_CpWz_zaznacz As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_skryp_zaznacz As System.Windows.Forms.LinkLabel
    Friend WithEvents cmb_pdm_lic_BiuroRach As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_CpWz_SynchNaglowek As System.Windows.Forms.ComboBox
    Friend WithEvents lb_CpWz_SynchNaglowek As System.Windows.Forms.Label
    Friend WithEvents Testy_GT_Contex As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Testy_gt_kopiuj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Terminator_context As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents KopiujDaneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMnuBazySQL As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents KopiujWynikToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lb_il_wpisow As System.Windows.Forms.Label
    Friend WithEvents cmb_pdm2_licDst_txt As System.Windows.Forms.TextBox
    Friend WithEvents cmb_pdm2_image As System.Windows.Forms.PictureBox
    Friend WithEvents cmb_pdm2_lb As System.Windows.Forms.Label
    Friend WithEvents cmb_pdm2_ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ZaznaczWszystkieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OdznaczWszystkoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FunkcjeToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WyjdźToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OProgramieToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bt_lic_PodmienLic As System.Windows.Forms.Button
    Friend WithEvents st_label As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents cmb_CpWz_pdm_dst_image As System.Windows.Forms.PictureBox
    Friend WithEvents cmb_CpWz_pdm_dst_txt As System.Windows.Forms.TextBox
    Friend WithEvents cmb_CpWz_pdm_dst_list As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmb_pdm2_list As System.Windows.Forms.CheckedListBox
    Friend WithEvents lb_db_AutoClose As System.Windows.Forms.Label
    Friend WithEvents lb_db_Status As System.Windows.Forms.Label
    Friend WithEvents bt_db_suspect As System.Windows.Forms.Button
End Class
