Public Class TerminatorTests
    ' Pola Terminatora włączają swoje linki, opcje PLUS bez PLUS wracają; bez logowania Wykonaj kończy się na straży
    <Fact>
    Public Sub PolaLinkiIStraznikWykonaj()
        Using f As New Form1
            f.ch_term_NumStart.Checked = True
            Assert.True(f.lk_term_NumStart.Enabled)
            f.ch_term_NumStart.Checked = False
            Assert.False(f.lk_term_NumStart.Enabled)
            f.ch_term_DeklaracjeKsg.Checked = True
            Assert.False(f.ch_term_DeklaracjeKsg.Checked)
            Assert.False(f.lk_term_DeklaracjeKsg.Enabled)
            f.ch_term_ZK.Checked = True
            Assert.False(f.dt_term_DataZK.Enabled)
            GetType(Form1).GetMethod("bt_terminator_wykonaj_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.bt_terminator_wykonaj, EventArgs.Empty})
            Assert.Equal(0, f.wynikSql.Columns.Count)
        End Using
    End Sub
End Class
