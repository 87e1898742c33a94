' Shows one fiscal year's chart of accounts in a grid and lets the user pick one account or, in
' multi-select mode, several. InitKonta must run before the form is shown: it loads the rows into
' DTPlanKont and stores the option flags, which the Shown handler turns into the starting choices
' of three dropdown menus. Each menu change, F8 search or panel close rebuilds a DataView filter
' string in UstawFiltrStr and applies it to the binding source behind the grid. Typing in the grid
' jumps to the first matching row. Confirming copies the chosen rows into WybraneKonta and sets
' KontaWynik, which the caller reads after the form closes.
Imports System.Data.SqlClient

Public Class GT_WyborKontaRewizor
    ' Wybór kont rewizor
    Friend WybraneKonta As New DataTable
    ''' <summary>
    ''' True after a confirm (Enter, double-click or the close button), False after Cancel or
    ''' Escape. It can be True while WybraneKonta is empty, when the filtered grid had no current
    ''' row.
    ''' </summary>
    Friend KontaWynik As Boolean = False
    Friend CzyTylkoLisc As Boolean = False
    Friend CzyKartotekowe As Boolean = False
    Friend CzySyntetyczne As Boolean = False
    Friend CzyWynikowe As Boolean = False
    Friend CzyBilansowe As Boolean = False
    Friend CzyMultiwybor As Boolean = False
    ''' <summary>
    ''' Tick count of the last edit to the incremental search text. After 30 seconds without an
    ''' edit, the text is discarded.
    ''' </summary>
    Private TM As Long
    ''' <summary>
    ''' Set just before the incremental search moves the current row, so the RowLeave that follows
    ''' keeps the search text instead of clearing it.
    ''' </summary>
    Private bNewRow As Boolean
    ''' <summary>
    ''' Binding source position captured on KeyDown of Enter, before the grid moves down a row.
    ''' KeyPress compares against it.
    ''' </summary>
    Private iPozycjaEnter As Integer = -1

    ''' <summary>
    ''' Grid row index at the moment of confirming, or -1 after initialisation or Escape.
    ''' </summary>
    Friend iRow As Integer
    Friend DTPlanKont As New DataTable
    Friend _bindingSource As BindingSource
    Private ReadOnly cmbMRodzaj As New ComboMenuBox()
    Private ReadOnly cmbMkartotekowe As New ComboMenuBox()
    Private ReadOnly cmbMAnalityka As New ComboMenuBox()


    Private Sub cmb_rodzaj_SelectedIndexChanged(sender As Object, e As EventArgs)
        UstawFiltr()
    End Sub

    Private Sub cmb_poziom_SelectedIndexChanged(sender As Object, e As EventArgs)
        UstawFiltr()
    End Sub

    Private Sub cmb_kartotekowe_SelectedIndexChanged(sender As Object, e As EventArgs)
        UstawFiltr()
    End Sub

    ''' <summary>
    ''' Loads the plan rows for idRokObrotowy with an extra Wybrane bit column, all False, to act as
    ''' the checkbox column. sFiltrKonta goes in as a LIKE pattern with nothing added, so callers
    ''' supply any wildcards themselves. With a Nothing connection no query runs, DTPlanKont keeps
    ''' whatever it held and the result stays True.
    ''' </summary>
    Friend Function InitKonta(lSQLConnection As SqlConnection,
                                  idRokObrotowy As Integer, Optional ByVal sFiltrKonta As String = "", Optional ByVal MultiWybor As Boolean = False, Optional ByVal KontoTylkoLisc As Boolean = False, Optional ByVal KontoBilansowe As Boolean = True, Optional KontoWynikowe As Boolean = True, Optional KontaSyntetyczneTylko As Boolean = False, Optional KontaKartotekoweWidoczne As Boolean = True) As Boolean
        Dim lWynik As Boolean = True
        If lSQLConnection IsNot Nothing Then
            lWynik = sql_Select(lSQLConnection, True, DTPlanKont, "SELECT cast (0 as bit) as Wybrane, ko_id, ko_Nr, ko_Nazwa, ko_Poziom, ko_JestLisciem, ko_Bilansowe, ko_Wynikowe, ko_Pozabilansowe, ko_Kartotekowe FROM " &
                         "dbo.pk_PlanKont " &
                "WHERE ko_IdRokuObrotowego=" & idRokObrotowy.ToString &
                If(String.IsNullOrEmpty(sFiltrKonta), "", " AND ko_Nr LIKE " & str2sqlQuot(sFiltrKonta, False)), "Błąd odczytu planu kont", Nothing, 1500, Nothing)
        End If
        ' The flags are only stored here. They take effect in the Shown handler, so they must be
        ' set before the form is displayed.
        CzyTylkoLisc = KontoTylkoLisc
        CzyKartotekowe = KontaKartotekoweWidoczne
        CzySyntetyczne = KontaSyntetyczneTylko
        CzyWynikowe = KontoWynikowe
        CzyBilansowe = KontoBilansowe
        CzyMultiwybor = MultiWybor
        Return lWynik
    End Function

    Private Sub GT_WyborKontaRewizor_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' An empty table means InitKonta was not called or found no accounts. The form reports it
        ' and closes without building the grid.
        If DTPlanKont.Rows.Count = 0 Then
            blad("Nie zainicjowany plan kont", Nothing, Nothing, Nothing)
            Close()
            Exit Sub
        End If
        ' Clears checkmarks left from an earlier use of the same table, so a reopened form starts
        ' with nothing selected.
        For Each dr As DataRow In DTPlanKont.Rows
            dr("Wybrane") = False
        Next
        _bindingSource = New BindingSource With {
              .DataSource = DTPlanKont
                }

        ' Clone copies columns only, so the result table starts empty with the same column names
        ' that Zamknij_OK fills.
        WybraneKonta = DTPlanKont.Clone

        Dim lWynik As Boolean = cmbMAnalityka.Init(lk_PoziomAnalSynt, True, "(wszystkie)", False, "", False)
        If lWynik Then lWynik = cmbMAnalityka.Dodaj(New String() {"syntetyczne", "analityczne"}, 1, If(CzySyntetyczne, 1, 2)) 'wartosc domyślna (pierwsza) jest wybierana jako poprawna przy inicjacji
        If lWynik Then lWynik = cmbMRodzaj.Init(lk_RodzajKont, True, "(wszystkie)", False, "", False)
        If lWynik Then lWynik = cmbMRodzaj.Dodaj(New String() {"bilansowe", "wynikowe", "bilansowo-wynikowe", "pozabilansowe"}, 1, -2)
        If lWynik Then lWynik = cmbMkartotekowe.Init(lk_KontaKartotekowe, False, "(wszystkie)", False, "", False)
        If lWynik Then lWynik = cmbMkartotekowe.Dodaj(New String() {"widocznymi", "niewidocznymi"}, 1, If(CzyKartotekowe, 1, 2)) 'wartosc domyślna (pierwsza) jest wybierana jako poprawna przy inicjacji
        ' Leaf-only mode forces option 2 (the ko_JestLisciem=1 filter) and disables the control so
        ' the user cannot widen it.
        If CzyTylkoLisc Then
            cmbMAnalityka.WybierzOpcjeID(2)
            lk_PoziomAnalSynt.Enabled = False
        End If

        ' Maps the two flags to a starting account kind. Bilansowe only gives option 1, both give
        ' option 3 (accounts that are both), wynikowe only gives option 2. With both False, no
        ' option is chosen here.
        If lWynik AndAlso CzyBilansowe AndAlso Not CzyWynikowe Then
            cmbMRodzaj.WybierzOpcjeID(1)
        End If
        If lWynik AndAlso CzyBilansowe And CzyWynikowe Then
            cmbMRodzaj.WybierzOpcjeID(3)
        End If

        If lWynik AndAlso Not CzyBilansowe And CzyWynikowe Then
            cmbMRodzaj.WybierzOpcjeID(2)
        End If

        ' Builds the filter once from the final combination of starting choices.
        UstawFiltr()

        If lWynik Then
            ' Callbacks are registered only after the programmatic selections above, so those
            ' selections do not rerun the filter on their way.
            cmbMAnalityka.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf UstawFiltr)
            cmbMRodzaj.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf UstawFiltr)
            cmbMkartotekowe.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf UstawFiltr)
        End If

        dgv_dok.DataSource = _bindingSource

        ' wyłaczenie wszystkich kolumn
        For Each clm As DataColumn In DTPlanKont.Columns
            dgv_dok.Columns(clm.ColumnName).Visible = False
            dgv_dok.Columns(clm.ColumnName).ReadOnly = True
        Next

        ' The checkbox column is shown and made editable only in multi-select mode. In single mode
        ' the current row is the whole answer.
        If CzyMultiwybor Then
            dgv_dok.Columns("Wybrane").Visible = True
            dgv_dok.Columns("Wybrane").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dgv_dok.Columns("Wybrane").ReadOnly = False
            dgv_dok.Columns("Wybrane").HeaderText = "Zaznacz"
            dgv_dok.Columns("Wybrane").DisplayIndex = 0
            dgv_dok.Columns("Wybrane").Width = 70
            dgv_dok.Columns("Wybrane").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        End If


        dgv_dok.Columns("ko_Nr").Visible = True
        dgv_dok.Columns("ko_Nr").HeaderText = "Numer"
        dgv_dok.Columns("ko_Nr").FillWeight = 100
        dgv_dok.Columns("ko_Nr").DisplayIndex = 1
        dgv_dok.Columns("ko_Nr").Visible = True

        dgv_dok.Columns("ko_Nazwa").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgv_dok.Columns("ko_Nazwa").HeaderText = "Nazwa"
        dgv_dok.Columns("ko_Nazwa").DisplayIndex = 2
        dgv_dok.Columns("ko_Nazwa").FillWeight = 200
        dgv_dok.Columns("ko_Nazwa").Visible = True

        dgv_dok.Columns("ko_Bilansowe").Visible = True
        dgv_dok.Columns("ko_Bilansowe").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_dok.Columns("ko_Bilansowe").HeaderText = "Bilansowe"
        dgv_dok.Columns("ko_Bilansowe").DisplayIndex = 3
        dgv_dok.Columns("ko_Bilansowe").Width = 90
        dgv_dok.Columns("ko_Bilansowe").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv_dok.Columns("ko_Bilansowe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgv_dok.Columns("ko_Wynikowe").Visible = True
        dgv_dok.Columns("ko_Wynikowe").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_dok.Columns("ko_Wynikowe").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv_dok.Columns("ko_Wynikowe").HeaderText = "Wynikowe"
        dgv_dok.Columns("ko_Wynikowe").DisplayIndex = 4
        dgv_dok.Columns("ko_Wynikowe").Width = 90
        dgv_dok.Columns("ko_Wynikowe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgv_dok.Columns("ko_Pozabilansowe").Visible = True
        dgv_dok.Columns("ko_Pozabilansowe").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgv_dok.Columns("ko_Pozabilansowe").HeaderText = "Pozabilansowe"
        dgv_dok.Columns("ko_Pozabilansowe").DisplayIndex = 5
        dgv_dok.Columns("ko_Pozabilansowe").Width = 90
        dgv_dok.Columns("ko_Pozabilansowe").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv_dok.Columns("ko_Pozabilansowe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgv_dok.EnableHeadersVisualStyles = True
        ' The starting sort on the number column also turns on the incremental search in the
        ' KeyPress handler, which works only when sorted by ko_Nr or ko_Nazwa.
        dgv_dok.Sort(dgv_dok.Columns("ko_nr"), System.ComponentModel.ListSortDirection.Ascending)
        iRow = -1

    End Sub

    Private Sub UstawFiltr()
        ' The search text belonged to the previous row set, so it is cleared whenever the filter
        ' changes.
        tx_find.Text = ""
        _bindingSource.Filter = UstawFiltrStr()
        dgv_dok.Focus()
    End Sub
    ''' <summary>
    ''' Joins the active conditions with AND into DataView filter syntax. Ids outside the listed
    ''' cases add nothing. Example: kartotekowe id 2, analityka id 2, rodzaj id 3 and F8 text 201
    ''' give: ko_Kartotekowe=0 AND ko_JestLisciem=1 AND ko_Bilansowe=1 AND ko_Wynikowe=1 AND (ko_NR
    ''' LIKE '%201%' OR ko_Nazwa LIKE '%201%' ).
    ''' </summary>
    Private Function UstawFiltrStr() As String

        Dim Filtr As String = ""

        If cmbMkartotekowe.WybraneId = 2 Then
            Filtr = "ko_Kartotekowe=0"
        End If

        Select Case cmbMAnalityka.WybraneId
            Case 1
                Filtr += If(Filtr.Length > 0, " AND ", "") & "ko_Poziom=0"
            Case 2
                Filtr += If(Filtr.Length > 0, " AND ", "") & "ko_JestLisciem=1"
        End Select

        Select Case cmbMRodzaj.WybraneId
            Case 1
                Filtr += If(Filtr.Length > 0, " AND ", "") & "ko_Bilansowe=1"
            Case 2
                Filtr += If(Filtr.Length > 0, " AND ", "") & "ko_Wynikowe=1"
            Case 3
                Filtr += If(Filtr.Length > 0, " AND ", "") & "ko_Bilansowe=1 AND ko_Wynikowe=1"
            Case 4
                Filtr += If(Filtr.Length > 0, " AND ", "") & "ko_Pozabilansowe=1"
        End Select

        ' The F8 text counts only while its panel is visible, so hiding the panel drops this
        ' condition even before the text box is cleared.
        If PanelF8.Visible AndAlso Not String.IsNullOrEmpty(tx_F8.Text.Trim) Then
            Filtr += If(Filtr.Length > 0, " AND (", "(") & "ko_NR LIKE '%" & str2sql(tx_F8.Text.Trim) & "%'" &
                     " OR ko_Nazwa LIKE '%" & str2sql(tx_F8.Text.Trim) & "%' )"
        End If

        Return Filtr
    End Function

    Private Sub bt_Zamknij_Click(sender As Object, e As EventArgs) Handles bt_Zamknij.Click

        Zamknij_OK()

    End Sub

    Private Sub Zamknij_OK()
        KontaWynik = True

        ' Walks dgv_dok.Rows, which holds only the rows that pass the current filter. A checked
        ' account hidden by the filter is not returned. If no visible row is checked, the current
        ' row is returned alone, as in single mode.
        If CzyMultiwybor Then
            Dim Wybrano As Boolean = False

            For Each r As DataGridViewRow In dgv_dok.Rows
                If r.Cells.Item("Wybrane").Value Then
                    Dim NewRec As DataRow = WybraneKonta.NewRow
                    NewRec("ko_id") = r.Cells.Item("ko_id").Value
                    NewRec("ko_nr") = r.Cells.Item("ko_nr").Value
                    ' A DBNull name is skipped, so the new row keeps its default value for that
                    ' column.
                    If Not IsDBNull(r.Cells.Item("ko_nazwa").Value) Then
                        NewRec("ko_nazwa") = r.Cells.Item("ko_nazwa").Value
                    End If

                    NewRec("ko_Poziom") = r.Cells.Item("ko_Poziom").Value
                    NewRec("ko_JestLisciem") = r.Cells.Item("ko_JestLisciem").Value

                    NewRec("ko_Bilansowe") = r.Cells.Item("ko_Bilansowe").Value
                    NewRec("ko_Wynikowe") = r.Cells.Item("ko_Wynikowe").Value
                    NewRec("ko_Pozabilansowe") = r.Cells.Item("ko_Pozabilansowe").Value

                    NewRec("ko_Kartotekowe") = r.Cells.Item("ko_Kartotekowe").Value

                    WybraneKonta.Rows.Add(NewRec)
                    Wybrano = True
                End If
            Next

            If Not Wybrano AndAlso _bindingSource.Current IsNot Nothing Then
                Dim NewRec As DataRow = WybraneKonta.NewRow
                Dim drv As DataRowView = _bindingSource.Current
                NewRec("ko_id") = drv("ko_id")
                NewRec("ko_nr") = drv("ko_nr")
                If Not IsDBNull(drv("ko_nazwa")) Then
                    NewRec("ko_nazwa") = drv("ko_nazwa")
                End If

                NewRec("ko_Poziom") = drv("ko_Poziom")
                NewRec("ko_JestLisciem") = drv("ko_JestLisciem")

                NewRec("ko_Bilansowe") = drv("ko_Bilansowe")
                NewRec("ko_Wynikowe") = drv("ko_Wynikowe")
                NewRec("ko_Pozabilansowe") = drv("ko_Pozabilansowe")

                NewRec("ko_Kartotekowe") = drv("ko_Kartotekowe")

                WybraneKonta.Rows.Add(NewRec)
            End If
        ElseIf _bindingSource.Current IsNot Nothing Then
            Dim NewRec As DataRow = WybraneKonta.NewRow
            Dim drv As DataRowView = _bindingSource.Current
            NewRec("ko_id") = drv("ko_id")
            NewRec("ko_nr") = drv("ko_nr")
            If Not IsDBNull(drv("ko_nazwa")) Then
                NewRec("ko_nazwa") = drv("ko_nazwa")
            End If

            NewRec("ko_Poziom") = drv("ko_Poziom")
            NewRec("ko_JestLisciem") = drv("ko_JestLisciem")

            NewRec("ko_Bilansowe") = drv("ko_Bilansowe")
            NewRec("ko_Wynikowe") = drv("ko_Wynikowe")
            NewRec("ko_Pozabilansowe") = drv("ko_Pozabilansowe")

            NewRec("ko_Kartotekowe") = drv("ko_Kartotekowe")

            WybraneKonta.Rows.Add(NewRec)
        End If


        Close()
    End Sub

    Private Sub bt_anuluj_Click(sender As Object, e As EventArgs) Handles bt_anuluj.Click
        ' Clearing matters because WybraneKonta is read by the caller even after a cancel.
        WybraneKonta.Clear()
        KontaWynik = False
        Close()
    End Sub

    Private Sub f2_MouseMove(sender As Object, e As MouseEventArgs) Handles dgv_dok.MouseMove
        Dim lDelta As System.TimeSpan
        ' Moving the mouse over the grid also ends an old search. Text untouched for more than 30
        ' seconds is cleared.
        If tx_find.Text.Length > 0 Then
            lDelta = New TimeSpan(DateTime.Now.Ticks - TM)
            If lDelta.TotalSeconds > 30 Then tx_find.Text = ""
        End If
    End Sub
    Private Sub f2_dane_keydown(sender As Object, e As KeyEventArgs) Handles dgv_dok.KeyDown
        If e.KeyCode = Keys.Enter Then iPozycjaEnter = _bindingSource.Position
    End Sub
    Private Sub f2_dane_key(sender As Object, e As KeyPressEventArgs) Handles dgv_dok.KeyPress

        Dim lDelta As System.TimeSpan
        Dim key As Integer
        Dim s, f As String

        ' A fresh view over the whole unfiltered table. The grid filter is rebuilt into its
        ' RowFilter below, so the search finds only rows the user can see.
        Dim dv As New DataView(_bindingSource.DataSource)
        If dgv_dok.SortedColumn.Name = "ko_Nr" Or dgv_dok.SortedColumn.Name = "ko_Nazwa" Then
            'szukanie inkrementalne pracuje tylko wtedy gdy sortowane od pierwszej ustawionej kolumny
            lDelta = New TimeSpan(DateTime.Now.Ticks - TM)
            If lDelta.TotalSeconds > 30 Then tx_find.Text = ""

            ' Keys as codes: 13 confirms, 27 cancels, 8 removes the last search character, 32
            ' clears the search, and 33 to 254 extend it.
            key = Asc(e.KeyChar)

            ' zatwierdzenie numeru
            s = tx_find.Text.Trim
            If key = 13 Then
                ' Enter in the grid moves the current row down before KeyPress arrives, except on
                ' the last row. Stepping back picks the row that was current when Enter was pressed.
                If _bindingSource.Position <> iPozycjaEnter Then _bindingSource.MovePrevious()
                iRow = dgv_dok.CurrentCell.RowIndex
                Zamknij_OK()
            End If
            'wyjście bez zmian
            If key = 27 Then
                iRow = -1
                WybraneKonta.Clear()
                KontaWynik = False
                Close()
            End If
            'kasowanie znaku
            If key = 8 And s.Length > 0 Then
                tx_find.Text = s.Substring(0, s.Length - 1)
                TM = DateTime.Now.Ticks
            End If
            'dodawania znaków do wzorca wyszukiwania
            If key > 32 And key < 255 And s.Length < 20 And Not (key = 91 Or key = 93 Or key = 34 Or key = 39) Then
                tx_find.Text = s & e.KeyChar.ToString.ToUpper
                TM = DateTime.Now.Ticks
            End If
            ' kasownie całego szukanego wyrażenia spacją
            If key = 32 Then tx_find.Text = ""
            ' wyszukanie pierwszej wartosci pozycji dla zadanej wartości kolumny sortującej inkrementalnie

            If tx_find.Text.Length > 0 And s <> tx_find.Text Then

                ' Wyznaczenie pozycji w zestawie danych

                Try
                    f = UstawFiltrStr()
                    If f.Length > 0 Then
                        f += " AND "
                    End If
                    dv.RowFilter = f & dgv_dok.SortedColumn.Name & " LIKE '" & tx_find.Text & "%'"
                    dv.Sort = dgv_dok.SortedColumn.Name
                Catch ex As Exception
                    tx_find.Text = ""
                    dv.RowFilter = ""
                End Try

                If dv.Count > 0 Then

                    ' Find locates that account's ko_id in the filtered, sorted binding source, so
                    ' the grid jumps to it. bNewRow keeps the RowLeave it causes from wiping the
                    ' search text.
                    Dim idx As Integer = _bindingSource.Find("ko_id", dv(0).Item("ko_id"))
                    If _bindingSource.Position <> idx Then
                        bNewRow = True
                        _bindingSource.Position = idx
                    End If

                End If

            End If

        End If
        ' The view was built over the table only to locate the first match and is released here.
        dv.Dispose()

    End Sub

    Private Sub f2_dane_sort(sender As Object, e As EventArgs) Handles dgv_dok.Sorted
        ' Changing the sort column changes which column the search text applies to, so the old
        ' text is dropped.
        tx_find.Text = ""
    End Sub

    Private Sub f2_dane_dclick2(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_dok.CellMouseDoubleClick
        ' RowIndex -1 is the header row. Double-clicking it should only sort, not confirm.
        If e.RowIndex >= 0 Then
            iRow = dgv_dok.CurrentCell.RowIndex
            Zamknij_OK()
        End If
    End Sub

    Private Sub f2_dane_move(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_dok.RowLeave
        ' Any row change not made by the incremental search clears the search text. A
        ' search-driven change only consumes the flag.
        If bNewRow Then
            bNewRow = False
        Else
            tx_find.Text = ""
        End If
    End Sub

    Private Sub GT_WyborKontaRewizor_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F8 Then
            If PanelF8.Visible Then
                bt_F8_Zamknij_Click(Nothing, Nothing)
            Else
                PanelF8.Visible = True
                tx_F8.Focus()
                tx_F8.SelectAll()
                ' While the F8 panel is open, the form has no cancel button, so Escape in the
                ' search box closes the panel instead of the whole form. bt_F8_Zamknij_Click
                ' restores it.
                CancelButton = Nothing
            End If
        End If
    End Sub

    Private Sub bt_F8_Czysc_Click(sender As Object, e As EventArgs) Handles bt_F8_Czysc.Click
        tx_F8.Text = ""
        UstawFiltr()

    End Sub

    Private Sub tx_F8_KeyDown(sender As Object, e As KeyEventArgs) Handles tx_F8.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key keeps Enter from being handled further after the search has been
            ' applied.
            e.SuppressKeyPress = True
            bt_F8_OK_Click(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            If PanelF8.Visible Then
                bt_F8_Zamknij_Click(Nothing, Nothing)
            End If
        End If

    End Sub

    Private Sub bt_F8_OK_Click(sender As Object, e As EventArgs) Handles bt_F8_OK.Click
        UstawFiltr()
    End Sub

    Private Sub bt_F8_Zamknij_Click(sender As Object, e As EventArgs) Handles bt_F8_Zamknij.Click
        ' Hiding the panel comes before UstawFiltr, so the rebuilt filter no longer includes the
        ' F8 condition.
        PanelF8.Visible = False
        tx_F8.Text = ""
        CancelButton = bt_anuluj
        UstawFiltr()
    End Sub

End Class
