''' <summary>
''' Exercises three dialogs directly: the SQL-user dialog's generated login script, the template
''' picker's OK gating, and the record picker's added selection column. Each test sets controls or
''' properties, then reads back the SQL text or the result state.
''' </summary>
Public Class DialogiTests

    <Fact>
    Public Sub DodajSqlUsr_ZmianaHasla_PlaceholderNieZmieniaHasla()
        Dim u As New DataTable
        u.Columns.Add("IsDisabled", GetType(Boolean))
        u.Rows.Add(False)
        ' While the password box holds the placeholder, no LOGIN statement is generated. A real
        ' password plus disabled status gives ALTER LOGIN with a quoted password and DISABLE.
        Using d As New dodajSqlUsr With {.ZmianaHasla = True, .RwUser = u.Rows(0)}
            d.tx_haslo.Text = "!Zm@en_"
            d.ch_EnforcePasswordPolicy.Checked = False
            Assert.DoesNotContain("LOGIN", d.SqlLoginu())
            d.tx_haslo.Text = "nowe"
            d.rb_stat_disabled.Checked = True
            Assert.Contains("ALTER LOGIN ' + QUOTENAME(@login) + N' WITH PASSWORD = N' + QUOTENAME(@haslo, '''')", d.SqlLoginu())
            Assert.Contains("N' DISABLE'", d.SqlLoginu())
        End Using
        Using d As New dodajSqlUsr With {.RwUser = u.NewRow}
            d.rb_windows.Checked = True
            Assert.Contains("CREATE LOGIN ' + QUOTENAME(@login) + N' FROM WINDOWS WITH DEFAULT_DATABASE = ' + QUOTENAME(@db)", d.SqlLoginu())
            Assert.DoesNotContain("PASSWORD", d.SqlLoginu())
        End Using
    End Sub

    <Fact>
    Public Sub FmWzdomyslny_OkTylkoZWybranymWzorcem()
        Using t As New fm_wzdomyslny
            t.cmb_NazwaWzorca.Items.Add("Faktura:  wz")
            t.Show()
            ' With nothing selected, OK leaves DialogResult at None so the dialog stays open.
            t.bt_ok.PerformClick()
            Assert.Equal(DialogResult.None, t.DialogResult)
            t.cmb_NazwaWzorca.SelectedIndex = 0
            t.bt_ok.PerformClick()
            Assert.Equal(DialogResult.OK, t.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub FmWyborRekordow_DodajeWybierzRekordIZwracaZaznaczenia()
        Dim t As New DataTable
        t.Columns.Add("Symbol")
        t.Rows.Add("A")
        t.Rows.Add("B")
        Using f As New fm_WyborRekordow With {.DLocal = t.Copy}
            f.Show()
            ' Show adds WybierzRekord to DLocal, False for each row. A tick in the grid cell must
            ' reach the table by OK.
            Assert.Equal(False, f.DLocal.Rows(0)("WybierzRekord"))
            f.grid_rekordy.Rows(1).Cells("WybierzRekord").Value = True
            f.bt_ok.PerformClick()
            Assert.True(f.WynikOK)
            Assert.Equal(True, f.DLocal.Copy.Rows(1)("WybierzRekord"))
        End Using
    End Sub
End Class
