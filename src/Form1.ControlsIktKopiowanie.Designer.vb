Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents tx_ikt_nazwa As System.Windows.Forms.TextBox
    Friend WithEvents cmb_ikt_baza As System.Windows.Forms.ComboBox
    Friend WithEvents lb_ikt_pass As System.Windows.Forms.Label
    Friend WithEvents lb_ikt_login As System.Windows.Forms.Label
    Friend WithEvents lb_ikt_nazwa As System.Windows.Forms.Label
    Friend WithEvents cmb_ikt_ZrodloDanych As System.Windows.Forms.ComboBox
    Friend WithEvents lb_ikt_sqlSel As System.Windows.Forms.Label
    Friend WithEvents tx_ikt_sqlSel As System.Windows.Forms.TextBox
    Friend WithEvents lb_ikt_tabelaSQL As System.Windows.Forms.Label
    Friend WithEvents cmb_ikt_tabelaSQLWybor As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_ikt_tabela As System.Windows.Forms.ComboBox
    Friend WithEvents bt_ikt_polacz As System.Windows.Forms.Button
    Friend WithEvents lb_ikt_pdm As System.Windows.Forms.Label
    Friend WithEvents cmb_ikt_pdm As System.Windows.Forms.ComboBox
    Friend WithEvents lb_ikt_co As System.Windows.Forms.Label
    Friend WithEvents lb_ikt_Magazyn As System.Windows.Forms.Label
    Friend WithEvents bt_ikt_WyslijSfera As System.Windows.Forms.Button
    Friend WithEvents SendEppButton As System.Windows.Forms.Button
    Friend WithEvents lk_ikt_WybierzRekordy As System.Windows.Forms.LinkLabel
    Friend WithEvents ch_ikt_WybierzRekordy As System.Windows.Forms.CheckBox
    Friend WithEvents TabKopiowanieDanychRew As System.Windows.Forms.TabPage
    Friend WithEvents plus_kopiowanie_ksg As System.Windows.Forms.PictureBox
    Friend WithEvents chl_cpy_pdm_dst As System.Windows.Forms.CheckedListBox
    Friend WithEvents pb_cpy_pdm_dst As System.Windows.Forms.PictureBox
    Friend WithEvents lb_cpy_pdm_dst As System.Windows.Forms.Label
    Friend WithEvents tx_cpy_pdm_dst As System.Windows.Forms.TextBox
    Friend WithEvents lb_cpy_pdm_src As System.Windows.Forms.Label
    Friend WithEvents cmb_cpy_pdm_src As System.Windows.Forms.ComboBox
    Friend WithEvents gr_cpy_Grat As System.Windows.Forms.GroupBox
    Friend WithEvents gr_cpy_RewizorGT As System.Windows.Forms.GroupBox
    Friend WithEvents ch_cpy_Rew_KartWlasne As System.Windows.Forms.CheckBox
    Friend WithEvents ch_cpy_Rew_PieczecieKsg As System.Windows.Forms.CheckBox
    Friend WithEvents ch_cpy_Rew_SchemImp As System.Windows.Forms.CheckBox
    Friend WithEvents ch_cpy_Rew_RejKsg As System.Windows.Forms.CheckBox
    Friend WithEvents ch_cpy_Rew_EwidVat As System.Windows.Forms.CheckBox
    Friend WithEvents gr_cpy_SrodkiTrwale As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ch_cpy_Grat_ZestPlac As System.Windows.Forms.CheckBox
    Friend WithEvents ch_cpy_Grat_SkladPlac As System.Windows.Forms.CheckBox
    Friend WithEvents ch_cpy_Grat_Tresci As System.Windows.Forms.CheckBox
    Friend WithEvents cmb_cpy_Rew_AnalKh As System.Windows.Forms.ComboBox
    Friend WithEvents ch_cpy_Rew_AnalKh As System.Windows.Forms.CheckBox
    Friend WithEvents ch_cpy_Rew_SchemImpSynch As CheckBox
End Class
