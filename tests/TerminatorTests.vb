''' <summary>
''' Checks rules of the Terminator tab on a fresh Form1: checkboxes that enable their links, options
''' that untick themselves, and a guard that stops execution before any SQL result. It also checks
''' that group or feature choices reload only their own list.
''' </summary>
Public Class TerminatorTests
    ' Pola Terminatora włączają swoje linki, opcje PLUS bez PLUS wracają; bez logowania Wykonaj kończy się na straży
    <Fact>
    Public Sub PolaLinkiIStraznikWykonaj()
        Using f As New Form1
            f.ch_term_NumStart.Checked = True
            Assert.True(f.lk_term_NumStart.Enabled)
            f.ch_term_NumStart.Checked = False
            Assert.False(f.lk_term_NumStart.Enabled)
            ' Ticking this option must undo itself and leave its link disabled.
            f.ch_term_DeklaracjeKsg.Checked = True
            Assert.False(f.ch_term_DeklaracjeKsg.Checked)
            Assert.False(f.lk_term_DeklaracjeKsg.Enabled)
            f.ch_term_ZK.Checked = True
            Assert.False(f.dt_term_DataZK.Enabled)
            GetType(Form1).GetMethod("bt_terminator_wykonaj_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.bt_terminator_wykonaj, EventArgs.Empty})
            ' Without a login the execute handler stops early, so the result table never gets
            ' columns.
            Assert.Equal(0, f.wynikSql.Columns.Count)
        End Using
    End Sub

    ' Wybór "grupy/cechą" kontrahentów przeładowuje tylko ich listę, a towarów tylko swoją, więc druga zachowuje zaznaczenia
    <Fact>
    Public Sub GrupyCechy_KazdyWyborSwojaLista()
        Using f As New Form1
            Dim flagi = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            GetType(Form1).GetMethod("TerminatorInit", flagi).Invoke(f, Nothing)
            Dim lista = Function(n As String) GetType(Form1).GetField(n, flagi).GetValue(f)
            ' Each entry names a combo, the list it owns and the other list. Clicking Items(1)
            ' must replace the owned list object and keep the other list as the same reference.
            For Each p In {({"cmbM_TermKhPozostawGrupCech", "opc_TermKhPozostawGC", "opc_TermTwPozostawGC"}), ({"cmbM_TermTwPozostawGrupCech", "opc_TermTwPozostawGC", "opc_TermKhPozostawGC"})}
                Dim wlasna As Object = lista(p(1)), druga As Object = lista(p(2))
                CType(lista(p(0)), ComboMenuBox).menu.Items(1).PerformClick()
                Assert.NotSame(wlasna, lista(p(1)))
                Assert.Same(druga, lista(p(2)))
            Next
        End Using
    End Sub
End Class
