''' <summary>
''' Drives Form1's event handlers the way the UI would. Tests fill the form's tables and lists,
''' change selections or checks, and assert on what the handlers update. Ustaw and Pole access
''' fields by name, public or private. Klik raises Click through the protected OnClick, which works
''' on a form that is never shown. Zaznaczone renders checked indices as a comma list for compact
''' assertions.
''' </summary>
Public Class Handlers1Tests
    Private Shared Sub Ustaw(f As Form1, pole As String, v As Object)
        GetType(Form1).GetField(pole, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).SetValue(f, v)
    End Sub

    Private Shared Function Pole(f As Form1, nazwa As String) As Object
        Return GetType(Form1).GetField(nazwa, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(f)
    End Function

    ' Kliknięcie przez zdarzenie Click kontrolki, jak je podpina program (formularz nie jest pokazany).
    Private Shared Sub Klik(c As Control)
        ' Button.PerformClick does nothing when the button cannot be selected, as on a hidden
        ' form, so OnClick is invoked directly.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Private Shared Function Zaznaczone(l As CheckedListBox) As String
        Return String.Join(",", l.CheckedIndices.Cast(Of Integer))
    End Function

    ' Resetowanie Licencji: pozycja i to wiersz i podmiotów, po nich 7 poleceń (Form1.Logowanie:215-221)
    <Fact>
    Public Sub Licencje_PoleceniaListyIPodglad()
        Using f As New Form1
            Ustaw(f, "bZalogowano", True)
            For Each c In {"nazwa_podmiotu", "pd_sgt", "pd_TypKsiegowosci", "pd_TypKadr", "pd_crm", "pd_Wersja"}
                ' pd_crm is Boolean; pd_sgt, pd_TypKsiegowosci and pd_TypKadr are Integer; the
                ' rest are strings.
                f.podmioty.Columns.Add(c, If(c = "pd_crm", GetType(Boolean), If(c.StartsWith("pd_T") Or c = "pd_sgt", GetType(Integer), GetType(String))))
            Next
            f.podmioty.Rows.Add("A", 1, 0, 0, False, "1.8700")
            f.podmioty.Rows.Add("B", 0, 3, 2, True, "1.8600")
            f.podmioty.Rows.Add("C", 0, 1, 0, False, "1.8700")
            Dim l As CheckedListBox = f.cmb_pdm2_list
            ' Indices 0 to 2 match the podmioty rows by position, and indices 3 to 9 are command
            ' entries.
            l.Items.AddRange({"A", "B", "C", "(+++Zaznacz wszystko+++)", "(---Odznacz wszystko---)", "(Zaznacz Subiekt)", "(Zaznacz Rachmistrz)", "(Zaznacz Rewizor)", "(Zaznacz Gratyfikant)", "(Zaznacz Gestor)"})
            l.SelectedIndex = 7
            ' "Zaznacz Rewizor" checks only B, whose pd_TypKsiegowosci 3 is shown as Rewizor
            ' further down.
            Assert.Equal("1", Zaznaczone(l))
            l.SelectedIndex = 5
            ' "Zaznacz Subiekt" adds A (pd_sgt 1) and keeps B checked, so these commands add to
            ' the selection.
            Assert.Equal("0,1", Zaznaczone(l))
            l.SetItemChecked(3, True)
            ' Checking a command entry directly does not leave it checked.
            Assert.Equal("0,1", Zaznaczone(l))
            l.SelectedIndex = 4
            Assert.Equal("", Zaznaczone(l))
            l.SelectedIndex = 3
            ' "Zaznacz wszystko" checks the three firm rows only, and the label counts 3.
            Assert.Equal("0,1,2", Zaznaczone(l))
            Assert.Equal("Wybrano: 3", f.cmb_pdm2_lb.Text)
            f.OdznaczWszystkoToolStripMenuItem.PerformClick()
            Assert.Equal("", Zaznaczone(l))
            f.ZaznaczWszystkieToolStripMenuItem.PerformClick()
            Assert.Equal("0,1,2", Zaznaczone(l))

            l.SelectedIndex = 0
            ' Selecting a firm row copies its name into the destination box.
            Assert.Equal("A", f.cmb_pdm2_licDst_txt.Text)
            f.cmb_pdm3_licSrc.Items.AddRange({"A", "B", "C"})
            f.cmb_pdm3_licSrc.SelectedIndex = 1
            ' With A as destination and B as source: A's sgt 1 gives "Tak"; B gives "Nie", Rewizor
            ' for 3, Gratyfikant for 2, and version 1.8600.
            Assert.Equal({"Tak", "Nie", "Rewizor", "Gratyfikant", "1.8600"}, {f.p1_sgt.Text, f.p2_Sgt.Text, f.p2_ksg.Text, f.p2_kdr.Text, f.p2_wer.Text})
            ' 1.8700 against 1.8600 marks the version pink; source C with the same 1.8700 turns it
            ' WhiteSmoke.
            Assert.Equal(Drawing.Color.LightPink, f.p1_wer.BackColor)
            f.cmb_pdm3_licSrc.SelectedIndex = 2
            Assert.Equal(Drawing.Color.WhiteSmoke, f.p2_wer.BackColor)
        End Using
    End Sub

    ' Usuń/Odłącz Bazy: "Zaznacz automatem" zaznacza kopie z podanej wersji; nagłówek i przycisk idą za rb_UK_*
    <Fact>
    Public Sub UsunKopie_ZaznaczINaglowek()
        Using f As New Form1
            Dim dt As New DataTable
            dt.Columns.Add("Nazwa_Podmiotu") : dt.Columns.Add("pd_Wersja") : dt.Columns.Add("Zaznacz", GetType(Boolean))
            dt.Rows.Add("Firma kopia z wersji 1.86", "1.8600", False)
            dt.Rows.Add("Firma", "1.8600", False)
            f.DTGridSQL = dt
            f.tx_UK_kopia_z_wersji.Text = "1.86"
            Klik(f.bt_UKZaznacz)
            ' Only the name containing "kopia z wersji 1.86" is checked; the plain "Firma" with
            ' the same pd_Wersja is not.
            Assert.Equal({True, False}, dt.Rows.Cast(Of DataRow).Select(Function(r) CBool(r("Zaznacz"))))

            Ustaw(f, "bZalogowano", True)
            f.grid_sql.Columns.Add("Zaznacz", "")
            f.rb_UK_odlacz.Checked = True
            ' Each radio button retitles the grid's Zaznacz column and the action button.
            Assert.Equal({"Odłącz", "&Odłącz bazy"}, {f.grid_sql.Columns("Zaznacz").HeaderText, f.bt_UK_UsunOdlacz.Text})
            f.rb_UK_usun.Checked = True
            Assert.Equal({"Usuń", "&Usuń bazy"}, {f.grid_sql.Columns("Zaznacz").HeaderText, f.bt_UK_UsunOdlacz.Text})
        End Using
    End Sub

    ' Zmiana serwera po zalogowaniu wylogowuje, bo NewSqlConn czyta pole przy każdym połączeniu;
    ' tryb zbiorczy i log wracają do stanu jak przy logowaniu
    <Fact>
    Public Sub Logowanie_ZmianaSerweraWylogowuje()
        Using f As New Form1
            Ustaw(f, "bZalogowano", True)
            f.bZalogowanoSQL = True
            f.BatchModeCheckBox.Checked = True
            f.DVgrid_log.DataSource = New DataTable
            f.tx_SqlSrv.Text = "inny"
            ' Or checks that both login flags were cleared by the server change.
            Assert.False(CBool(Pole(f, "bZalogowano")) Or f.bZalogowanoSQL)
            Assert.False(f.BatchModeCheckBox.Checked)
            Assert.Null(f.DVgrid_log.DataSource)
        End Using
    End Sub

    ' Użytkownicy: wybór użytkownika pokazuje jego zakodowane hasło; etykieta nowego hasła idzie za trybem
    <Fact>
    Public Sub Uzytkownicy_DaneWybranego()
        Using f As New Form1
            f.DTUsr.Columns.Add("uz_id", GetType(Integer)) : f.DTUsr.Columns.Add("uz_Haslo")
            f.DTUsr.Rows.Add(1, "AAA") : f.DTUsr.Rows.Add(2, "XYZ")
            f.cmb_usr.Items.AddRange({"Szef", "Nowak"})
            f.cmb_usr.SelectedIndex = 1
            ' Index 1 picks the second DTUsr row by position, so both encoded-password boxes show
            ' XYZ and the name goes to the user box.
            Assert.Equal({"XYZ", "XYZ", "Nowak"}, {f.tx_haslo_zakodowane_wzor.Text, f.tx_haslo_zakodowane.Text, f.tx_grid_user.Text})
            f.cb_haslo_niezakodowane.Checked = True
            ' Checking "not encoded" switches the label to the new-password caption.
            Assert.Equal("Nowe hasło:", f.lbl_haslo.Text)
        End Using
    End Sub

    ' GT Extended Properties: "Wpisz wersję GT" przepisuje wersję wybraną z LGTWer
    <Fact>
    Public Sub ExtProp_WersjaZListy()
        Using f As New Form1
            GetType(Form1).GetMethod("WersjeGT", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
            f.cmb_ExtProp_GTWer.SelectedIndex = 0
            Klik(f.bt_ExtProp_GTWer)
            ' The button copies the first entry's full build number and its display name.
            Assert.Equal({"1.8701.1.6781", "1.87 HF1"}, {f.tx_ExtProp_wer.Text, f.tx_ExtProp_nwer.Text})
            Dim wersje = f.cmb_ExtProp_GTWer.Items.Cast(Of Object).Select(Function(o) f.cmb_ExtProp_GTWer.GetItemText(o)).ToList
            ' No version text may appear twice in the combo.
            Assert.Equal(wersje.Count, wersje.Distinct.Count)
        End Using
    End Sub

    ' Kopiowanie wzorców: dwie ostatnie pozycje listy firm to polecenia i nie zostają zaznaczone
    <Fact>
    Public Sub KopiowanieWzorcow_PoleceniaNieZostajaZaznaczone()
        Using f As New Form1
            Dim l As CheckedListBox = f.cmb_CpWz_pdm_dst_list
            l.Items.AddRange({"A", "(+++Zaznacz wszystko+++)", "(---Odznacz wszystko---)"})
            l.SetItemChecked(1, True)
            l.SetItemChecked(2, True)
            l.SetItemChecked(0, True)
            ' Whatever the command entries do when checked, checking A last must leave only index
            ' 0 checked.
            Assert.Equal("0", Zaznaczone(l))
        End Using
    End Sub

    ' Obsługa aktualizacji: instalacja sieciowa odblokowuje lokalizację i komputer; menu zaznacza wszystkie podmioty
    <Fact>
    Public Sub Aktualizacje_SiecIZaznacz()
        Using f As New Form1
            f.rb_aa_inst_sieciowa.Checked = True
            ' A network install enables the location and station fields; a local install disables
            ' both.
            Assert.True(f.tx_aa_lokalizacja.Enabled And f.cmb_aa_stacja.Enabled)
            f.rb_aa_inst_lokalna.Checked = True
            Assert.False(f.tx_aa_lokalizacja.Enabled Or f.cmb_aa_stacja.Enabled)
            f.pdm_aa.Columns.Add("Zaznacz", GetType(Boolean))
            f.pdm_aa.Rows.Add(False) : f.pdm_aa.Rows.Add(False)
            f.MenuItemAA_Zaznacz.PerformClick()
            ' The menu item must check every row of pdm_aa.
            Assert.True(f.pdm_aa.Rows.Cast(Of DataRow).All(Function(r) CBool(r("Zaznacz"))))
        End Using
    End Sub
End Class
