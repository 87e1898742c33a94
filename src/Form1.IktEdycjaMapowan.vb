' Lets the user build and edit the mapping list in DtIktMapowania and then send the data through
' IKTWyslijDane. Each mapping row ties a target field definition from IKT_StDefPola, by IdPolaGT,
' to a source column, to a constant typed into tx_ikt_warunek, or to a column plus a parameter.
' Choosing a target field in cmb_ikt_PoleGT reshapes the condition controls according to the
' IdPolaGT range. Double-clicking a grid row loads it back into those controls and sets
' IKT_IDPoleEdit, and bt_ikt_Zatwierdz then appends a new row or replaces the edited one.
' IKT_IDPoleEdit = -1 means add mode, and bt_ikt_nowy_Click restores it after each change. Editing
' is blocked unless IKT_ZrodloPoloczono is set, and IKT_ZrodloDanychPolaczono keeps that flag in
' step with the enabled controls.
Imports CynoZa.JR.Utils.GUI.Forms
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Deklaracja kontrolek generowanych programowo"
#End Region

#Region "Kontrolki"
#End Region

#Region "Flagi"
#End Region

#Region "Tablice definiujące"
#End Region

#Region "Deklaracje procedur"
#Region "Procedury formy"
#Region "Ustalenie sposobu kolorowania wiersza w gridzie"

#End Region
#Region "Ustalenie struktury innych kontrolek"
    ''' <summary>
    ''' Reconfigures the condition label, text box and source-column combo by the IdPolaGT range of
    ''' the chosen definition. It also runs when other code assigns SelectedIndex, so callers that
    ''' set the text box afterwards (see the double-click handler) must do so after this has run.
    ''' </summary>
    Private Sub cmb_ikt_PoleGT_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_ikt_PoleGT.SelectedIndexChanged
        'struktura cmb_ikt_PoleGT
        'Rozneaj importu, pozostale identyfikatory powinny ustalać warunek

        If cmb_ikt_PoleGT.Items.Count = 0 Then
            ' An empty list means no import type has been chosen yet, so the hint points at the
            ' import type link rather than at this combo.
            TipShowUni(lk_ikt_RodzajImportu, ToolTip1, "Wybierz rodzaj importu", True, 1.5D)
            Exit Sub
        End If
        ' With no selection, or with an ordinary field (IdPolaGT up to 999), the value always
        ' comes from a source column, so the condition controls are hidden and the column combo is
        ' re-enabled.
        If cmb_ikt_PoleGT.SelectedIndex < 0 OrElse IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT <= 999 Then 'nawet dla wartosci stałych powinien być dodawany warunek
            'Rodzaj importu widoczne normalnie
            bt_ikt_warunek.Visible = False
            lb_ikt_warunek.Visible = False
            tx_ikt_warunek.Visible = False
            lk_ikt_PrzykladWarunku.Visible = False
            lk_ikt_SprawdzWarunek.Visible = False
            cmb_ikt_PoleDB.Enabled = True
            Exit Sub
        End If
        ' Only ids above 999 reach this point, so any column picked for a previous field is
        ' dropped before the branches below decide whether a column is needed.
        cmb_ikt_PoleDB.SelectedIndex = -1
        ' Ids of 2000 and above need a text condition next to the column. 3001 and 3002 take a
        ' photo directory of up to 250 characters with the browse button. Others take a condition
        ' of up to 100 characters with the example and check links. The text is emptied each time.
        If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 1999 Then
            'Te identyfikatory powinny mieć określony warunek

            'Zdjecia mają inny opis
            If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 3001 OrElse IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 3002 Then
                lb_ikt_warunek.Text = "Katalog zdjęć: "
                bt_ikt_warunek.Visible = True
                lk_ikt_PrzykladWarunku.Visible = False
                lk_ikt_SprawdzWarunek.Visible = False
                tx_ikt_warunek.MaxLength = 250
            Else
                lb_ikt_warunek.Text = "Warunek wybor parametru:"
                bt_ikt_warunek.Visible = False
                lk_ikt_PrzykladWarunku.Visible = True
                lk_ikt_SprawdzWarunek.Visible = True
                tx_ikt_warunek.MaxLength = 100
            End If
            lb_ikt_warunek.Visible = True
            tx_ikt_warunek.Visible = True
            cmb_ikt_PoleDB.Enabled = True
            tx_ikt_warunek.Text = ""

        ElseIf IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 1000 And IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT < 1999 Then
            'te identyfikatory mogą mieć  tylko stałą wartość z wyjątkami

            bt_ikt_warunek.Visible = False
            ' Constant values are short, so input is capped at 15 characters. The value typed here
            ' is stored in PoleDB instead of a column name.
            tx_ikt_warunek.MaxLength = 15

            lb_ikt_warunek.Visible = True
            tx_ikt_warunek.Visible = True
            ' Prefilled prefix example: import type 3 gives "FIRMA", any other type gives "TOWAR".
            If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 1001 Then 'synchro po indeksach wymaga prefixu
                lb_ikt_warunek.Text = "Prefix symbolu:"
                ' WybraneId is read from the import type box, so changing the import type alone
                ' does not refresh this default until a field is selected again.
                tx_ikt_warunek.Text = If(_importTypeBox.WybraneId = 3, "FIRMA", "TOWAR")
            ElseIf _importTypeBox.WybraneId = 3 AndAlso (IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 1002 Or IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 1006) Then 'te identyfikatory nie mogą być użyte przy rodzaju importu "Kontrahenci"
                ' Both the label and the text box are hidden and the text is emptied, so nothing
                ' is saved as the value. Saving does not demand a value for 1002 or 1006 either.
                lb_ikt_warunek.Visible = False
                tx_ikt_warunek.Visible = False
                tx_ikt_warunek.Text = ""
            Else 'te identyfikatory mogą mieć jedynie stałą wartość z wyjątkami

                ' Only 1004 and 1005 get a default. Other constant ids keep whatever text was left
                ' in the box.
                lb_ikt_warunek.Text = "Parametr:" 'ogólny opis

                If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 1004 Then 'jednostka miary
                    tx_ikt_warunek.Text = "szt."
                End If

                If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 1005 Then 'stawka vat
                    tx_ikt_warunek.Text = "23"
                End If
            End If
            lk_ikt_PrzykladWarunku.Visible = False
            lk_ikt_SprawdzWarunek.Visible = False
            ' The value comes only from the text box, so the column combo is disabled. Saving also
            ' skips the column requirement for ids 1000 to 3000.
            cmb_ikt_PoleDB.Enabled = False
        Else

            ' Reached only for ids exactly 1000 or 1999. They get neither a condition nor a column
            ' choice.
            lb_ikt_warunek.Visible = False
            tx_ikt_warunek.Visible = False
            lk_ikt_PrzykladWarunku.Visible = False
            lk_ikt_SprawdzWarunek.Visible = False
            cmb_ikt_PoleDB.Enabled = False
        End If

    End Sub
#End Region
#Region "Filtrowanie CMB"

#End Region

#End Region
#End Region

#Region "Deklaracja zachowań"
    ''' <summary>
    ''' Shared by the name, login and password boxes. Any change to the connection details drops the
    ''' login flag and switches the form to its disconnected state.
    ''' </summary>
    Private Sub tx_ikt_nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tx_ikt_nazwa.TextChanged, tx_ikt_login.TextChanged, tx_ikt_pass.TextChanged
        IKT_SqlZalogowano = False 'wyzerowałem
        IKT_ZrodloDanychPolaczono(False)
    End Sub

    ''' <summary>
    ''' Both states throw away any earlier selection and the table's columns. The emptied table then
    ''' has a different row count from DtIktDane, so the next selection dialog starts from the full
    ''' data.
    ''' </summary>
    Private Sub ch_ikt_WybierzRekordy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch_ikt_WybierzRekordy.CheckedChanged
        If Not IKT_ZrodloPoloczono Then
            TipShowUni(bt_ikt_polacz, ToolTip1, "Nie połączono ze źródłem danych", True, 1.5D)
            Exit Sub
        End If
        If ch_ikt_WybierzRekordy.Checked Then
            DtIktDaneWybr.Clear()
            DtIktDaneWybr.Rows.Clear()
            DtIktDaneWybr.Columns.Clear()
            ' Checked means only the rows picked in the dialog will be used. The link opens that
            ' dialog and starts at zero selected.
            lk_ikt_WybierzRekordy.Text = "Wybrano 0 rekodów"
            lk_ikt_WybierzRekordy.Enabled = True
        Else
            lk_ikt_WybierzRekordy.Text = "Wybrano wszystkie rekordy"
            lk_ikt_WybierzRekordy.Enabled = False
            DtIktDaneWybr.Clear()
            DtIktDaneWybr.Rows.Clear()
            DtIktDaneWybr.Columns.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Opens the row picker on a copy and takes the result only on WynikOK, so cancelling leaves
    ''' DtIktDaneWybr untouched.
    ''' </summary>
    Private Sub lk_ikt_WybierzRekordy_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lk_ikt_WybierzRekordy.LinkClicked
        'Przekazać wszystkie rekordy i zwrócić zaznaczone
        Dim FmTemp As fm_WyborRekordow = New fm_WyborRekordow
        Dim vVal As Integer = 0
        ' Row counts decide what the dialog starts from. Example: DtIktDane has 120 rows and
        ' DtIktDaneWybr, cleared by the checkbox, has 0, so the dialog gets all 120 rows. After a
        ' confirmed pick DtIktDaneWybr also has 120 rows, so reopening shows the previous ticks.
        If DtIktDaneWybr.Rows.Count <> DtIktDane.Rows.Count Then
            FmTemp.DLocal = DtIktDane.Copy
        Else
            FmTemp.DLocal = DtIktDaneWybr.Copy
        End If
        FmTemp.ShowDialog(Me)
        If FmTemp.WynikOK Then
            DtIktDaneWybr = FmTemp.DLocal.Copy
            'Recordowanie ilosci wybranych rekordów
            For Each MRow As DataRow In DtIktDaneWybr.Rows
                ' Counts only rows whose WybierzRekord is not null and true. Example: 3 ticked, 2
                ' unticked and 1 null give "Wybrano 3 rekodów".
                If Not IsDBNull(MRow.Item("WybierzRekord")) AndAlso MRow.Item("WybierzRekord") Then
                    vVal += 1
                End If
            Next
            lk_ikt_WybierzRekordy.Text = "Wybrano " & vVal.ToString & " rekodów"
        End If
        ' The dialog is shown modally, so it has to be closed and disposed here.
        FmTemp.Close()
        FmTemp.Dispose()
    End Sub
#Region "Wysyłanie danych"
    Private Sub bt_ikt_WyslijEPP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendEppButton.Click
        ' The warning appears only for import type 1 combined with a synchronisation mode above 1.
        ' Choosing No, which is the default button, cancels the send.
        If _importTypeBox.WybraneId = 1 AndAlso cmbM_ikt_SynchKhTw.WybraneId > 1 Then
            If FlexibleMessageBox.Show("<c>Przy eksporcie danych do EPP zaleca się ustawienie<cr>sposobu synchronizacji towarów<cr>wg symbolu. Nie będą wtedy wymagane dodatkowe kolumny jak:<cr>Podstawowy kod kreskowy<cr>Symbol towaru u dostawcy<cr><cr><b>Czy chcesz kontynuować ?</b>", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Exit Sub 'nie kont
            End If
        End If
        ' Ends any half-finished edit, reselecting nothing and leaving add mode, before the data
        ' is sent. When disconnected it only shows a hint, and the send still runs.
        bt_ikt_nowy_Click(Nothing, Nothing)
        ' This path and the Sfera button share IKTWyslijDane. They differ only by the first
        ' argument and by the button passed in.
        IKTWyslijDane(False, SendEppButton)

    End Sub

    Private Sub bt_ikt_WyslijSfera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ikt_WyslijSfera.Click
        bt_ikt_nowy_Click(Nothing, Nothing)

        IKTWyslijDane(True, bt_ikt_WyslijSfera)

    End Sub
#End Region
#Region "Obsługa mapowań"

    ''' <summary>
    ''' Removes every mapping row after a confirmation whose default button is No, then resets the
    ''' editor so IKT_IDPoleEdit cannot point at a removed row.
    ''' </summary>
    Private Sub bt_ikt_czysc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearMappingsButton.Click
        If Not IKT_ZrodloPoloczono Then
            TipShowUni(bt_ikt_polacz, ToolTip1, "Nie połączono ze źródłem danych", True, 1.5D)
            Exit Sub
        End If
        If MsgBox("Czy na pewno wyczyścić wszystkie mapowania ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.Yes Then
            DtIktMapowania.Rows.Clear()
            bt_ikt_nowy_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub bt_ikt_usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ikt_usun.Click
        If Not IKT_ZrodloPoloczono Then
            TipShowUni(bt_ikt_polacz, ToolTip1, "Nie połączono ze źródłem danych", True, 1.5D)
            Exit Sub
        End If
        ' Exactly one selected row is required, because its ID identifies the mapping row to
        ' delete.
        If MappingGrid.SelectedRows.Count <> 1 Then
            TipShowUni(MappingGrid, ToolTip1, "Wybierz rekord", True, 1.5D)
            Exit Sub
        End If
        Dim vIDPolaEdit As Integer = MappingGrid.SelectedRows(0).Cells.Item("ID").Value
        ' The grid is detached before the table changes and is set up again through
        ' IKT_MapowaniaDGV afterwards.
        MappingGrid.DataSource = Nothing
        For Each MRow As DataRow In DtIktMapowania.Rows
            If MRow.Item("ID") = vIDPolaEdit Then
                ' Delete on a row that was added since the last AcceptChanges removes it from the
                ' collection at once. Leaving the loop straight away keeps the enumeration from
                ' running over a changed collection. IDs are unique, so at most one row matches.
                MRow.Delete()
                Exit For
            End If
        Next
        IKT_MapowaniaDGV()
        bt_ikt_nowy_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns the editor to add mode. The editing lock is lifted, both combos are cleared, and
    ''' IKT_IDPoleEdit becomes -1 so the next save adds a new row. Nothing is reset when
    ''' disconnected or when no import type is chosen.
    ''' </summary>
    Private Sub bt_ikt_nowy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ikt_nowy.Click
        If Not IKT_ZrodloPoloczono Then
            TipShowUni(bt_ikt_polacz, ToolTip1, "Nie połączono ze źródłem danych", True, 1.5D)
            Exit Sub
        End If
        If cmb_ikt_PoleGT.Items.Count = 0 Then
            TipShowUni(lk_ikt_RodzajImportu, ToolTip1, "Wybierz rodzaj importu", True, 1.5D)
            Exit Sub
        End If
        IKT_EdytujPole(False)
        bt_ikt_nowy.Text = "&Nowy"
        cmb_ikt_PoleDB.SelectedIndex = -1
        ' Setting -1 fires the selection handler, which hides the condition controls and
        ' re-enables the column combo.
        cmb_ikt_PoleGT.SelectedIndex = -1
        IKT_IDPoleEdit = -1
        cmb_ikt_PoleGT.Focus()
        MappingGrid.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Validates the current inputs, then either appends a mapping row (IKT_IDPoleEdit &lt; 0) or
    ''' replaces the row with that ID. In both cases the value goes to PoleDB, and also Parametr,
    ''' according to the IdPolaGT range.
    ''' </summary>
    Private Sub bt_ikt_Zatwierdz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ikt_Zatwierdz.Click
        Dim mThisId As Integer = 0
        Dim mDtRowPom As DataRow
        Dim mDefPole As IKT_DefStructPola
        Dim vFound As Boolean
        Dim vKom As String = ""

        If Not IKT_ZrodloPoloczono Then
            TipShowUni(bt_ikt_polacz, ToolTip1, "Nie połączono ze źródłem danych", True, 1.5D)
            Exit Sub
        End If
        If cmb_ikt_PoleGT.Items.Count = 0 Then
            TipShowUni(lk_ikt_RodzajImportu, ToolTip1, "Wybierz rodzaj importu", True, 1.5D)
            Exit Sub
        End If
        If cmb_ikt_PoleGT.SelectedIndex < 0 Then
            TipShowUni(cmb_ikt_PoleGT, ToolTip1, "Wybierz pole", True, 1.5D)
            Exit Sub
        End If
        ' A source column is required only outside 1000 to 3000. Constant ids and 2000-range ids
        ' carry their value in the text box instead.
        If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT < 1000 OrElse IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 3000 Then
            If cmb_ikt_PoleDB.SelectedIndex < 0 Then
                TipShowUni(cmb_ikt_PoleDB, ToolTip1, "Wybierz pole", True, 1.5D)
                Exit Sub
            End If
        End If
        ' Photo fields 3001 and 3002 need both a column and a non-empty directory.
        If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 3001 OrElse IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT = 3002 Then
            If String.IsNullOrEmpty(tx_ikt_warunek.Text.Trim) Then
                TipShowUni(tx_ikt_warunek, ToolTip1, "Musi być podany katalog ze zdjęciami", True, 1.5D)
                Exit Sub
            End If
        End If

        ' Every id above 1002 except 1006 needs non-blank text. Example: 1005 passes with its
        ' default "23", while 1002 and 1006 may stay empty because they can be hidden for import
        ' type 3.
        If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 1002 AndAlso IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT <> 1006 AndAlso String.IsNullOrEmpty(tx_ikt_warunek.Text.Trim) Then
            TipShowUni(tx_ikt_warunek, ToolTip1, "Musi być podany warunek/parametr", True, 1.5D)
            Exit Sub
        End If
        If IKT_IDPoleEdit < 0 Then
            'Dodawanie / Tylko raz może wystąpić pole (Nazwa, Cena i td.)
            mDefPole = IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex)
            vFound = False 'Domyślnie takie pole nie występuje
            'ustalenie ID nizi z mapowaniu + sprawdzenie czy takie pole już nie występuje
            For Each mDtRowPom In DtIktMapowania.Rows
                If mDtRowPom.Item("ID") > mThisId Then mThisId = mDtRowPom.Item("ID")
                If mDtRowPom.Item("IdPolaGT") = mDefPole.IdPolaGT Then vFound = True
            Next

            ' A repeated field is refused only when its definition has MozeSiePowtarzac set to
            ' false.
            If vFound AndAlso Not mDefPole.MozeSiePowtarzac Then
                blad("Pole Insert GT: " & mDefPole.PoleGT & " jest już dodane do mapowania i nie może wystąpic ponownie...", Nothing, Nothing, Nothing)
                Exit Sub '' pole już wykorzystane ani fałszywe ani takie samo jak wybrane
            End If
        End If

        'sprawdzenie czy nie zostało już dodane podczas edycji
        If IKT_IDPoleEdit < 0 Then
            ' A True result from SprawdzMapowania is treated as no conflict with rows already in
            ' the table. Any other result leads to the error below.
            If SprawdzMapowania(0, vKom, IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT) Then
                'Dodawanie noweo pola (brak konfliktu)
                mDtRowPom = DtIktMapowania.NewRow
                mThisId += 1
                mDtRowPom.Item("ID") = mThisId
                mDtRowPom.Item("PoleGT") = IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).PoleGT
                mDtRowPom.Item("IdPolaGT") = IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT
                ' Above 3000, the column name goes to PoleDB and the text to Parametr. Between
                ' 1001 and 3000, the typed value goes to PoleDB. At 1000 and below, only the
                ' column name is stored.
                If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 3000 Then
                    mDtRowPom.Item("PoleDB") = cmb_ikt_PoleDB.Text
                    mDtRowPom.Item("Parametr") = tx_ikt_warunek.Text
                ElseIf IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 1000 Then
                    mDtRowPom.Item("PoleDB") = tx_ikt_warunek.Text
                Else
                    mDtRowPom.Item("PoleDB") = cmb_ikt_PoleDB.Text
                End If
                DtIktMapowania.Rows.Add(mDtRowPom)
                ' The new row is appended at the end, so a re-sort is needed to restore the
                ' defined field order.
                IKT_ResortMapowania() 'sortowanie zgodne z kolejnoscią GT Trade
            Else
                blad("Dodawane pole: " & IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).PoleGT & " jest w konflikcie z już dodanym wcześniej polem w mapowaniu. Może być tylko jedno pole tego typu.", Nothing, Nothing, Nothing)
                Exit Sub
            End If
        Else
            'Edycja istniejacego
            For Each mDtRowPom In DtIktMapowania.Rows
                If mDtRowPom.Item("ID") = IKT_IDPoleEdit Then
                    ' The grid is detached before the edited row is removed from the table. A copy
                    ' of the row's values is kept so the row can be put back if the change is
                    ' refused.
                    MappingGrid.DataSource = Nothing
                    Dim mRowPomZapas As DataRow = DtIktMapowania.NewRow
                    mRowPomZapas.ItemArray = mDtRowPom.ItemArray
                    DtIktMapowania.Rows.Remove(mDtRowPom)
                    ' The conflict check runs after the original row has been removed, so the row
                    ' cannot conflict with itself. Keeping the same field type skips the check
                    ' altogether. The rebuilt row keeps its old ID.
                    If (mRowPomZapas.Item("IdPolaGT") = IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT) OrElse SprawdzMapowania(0, vKom, IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT) Then
                        'brak konfliktu lub taki sam typ
                        mDtRowPom = DtIktMapowania.NewRow
                        mDtRowPom.Item("ID") = mRowPomZapas.Item("ID")
                        mDtRowPom.Item("PoleGT") = IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).PoleGT
                        mDtRowPom.Item("IdPolaGT") = IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT
                        If IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 3000 Then
                            mDtRowPom.Item("PoleDB") = cmb_ikt_PoleDB.Text
                            mDtRowPom.Item("Parametr") = tx_ikt_warunek.Text
                        ElseIf IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 1000 Then
                            mDtRowPom.Item("PoleDB") = tx_ikt_warunek.Text
                        Else
                            mDtRowPom.Item("PoleDB") = cmb_ikt_PoleDB.Text
                        End If
                        DtIktMapowania.Rows.Add(mDtRowPom)
                        IKT_MapowaniaDGV()
                    Else
                        'aktualizacja / istniejacy wiersz z inna wartością
                        DtIktMapowania.Rows.Add(mRowPomZapas)
                        IKT_MapowaniaDGV()
                        blad("Poprawiane pole: " & IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).PoleGT & " jest w konflikcie z już dodanym wcześniej polem w mapowaniu. Może być tylko jedno pole tego typu.", Nothing, Nothing, Nothing)
                        Exit Sub
                    End If
                    ' Rows were removed from and added to the table inside this For Each, so the
                    ' loop must stop at once. Continuing would enumerate a modified collection.
                    Exit For 'Bez tego jest błąd

                End If
            Next
        End If
        ' Leaving edit mode, recolouring the grid and resetting the editor run only after a
        ' successful add or edit. The error branches exit earlier and keep the user's input.
        IKT_EdytujPole(False)
        bt_ikt_nowy.Text = "&Nowy"
        IKT_GridZrobKolory()
        bt_ikt_nowy_Click(Nothing, Nothing)
    End Sub
#End Region
#Region "Grid"
    ''' <summary>
    ''' True locks the grid and the delete button while a row is being edited, so another row cannot
    ''' be loaded or deleted mid-edit, and the new button then acts as cancel. False undoes all
    ''' three.
    ''' </summary>
    Private Sub IKT_EdytujPole(ByVal ROnly As Boolean)
        MappingGrid.Enabled = (Not ROnly)
        bt_ikt_nowy.Text = If(ROnly, "&Nowy / Anuluj", "&Nowy")
        bt_ikt_usun.Enabled = Not ROnly
    End Sub

    ''' <summary>
    ''' Loads the double-clicked mapping into the editor and enters edit mode. Header rows (RowIndex
    ''' &lt; 0) are ignored.
    ''' </summary>
    Private Sub ikt_dgv_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MappingGrid.CellDoubleClick
        Dim mIdcmbPoleGT As Integer = -1
        Dim mIdcmbPoleDB As Integer = -1
        Dim mIdPola As Integer = -1
        Dim mPara As String = ""
        If e.RowIndex < 0 Then Exit Sub
        ' Finds the definition whose IdPolaGT equals the row's. If none matches, the field combo
        ' gets -1.
        For LoopX As Integer = 0 To IKT_StDefPola.Length - 1 'określenie czy jest to pole stałe (Domyślnie jest pole)

            If IKT_StDefPola(LoopX).IdPolaGT = MappingGrid.Rows(e.RowIndex).Cells("IdPolaGT").Value Then
                mIdPola = IKT_StDefPola(LoopX).IdPolaGT
                mIdcmbPoleGT = LoopX
                Exit For
            End If
        Next

        ' For ids 1001 to 2999 the stored PoleDB is the typed value, so it goes back into the text
        ' box and no column is selected.
        If mIdPola > 1000 AndAlso mIdPola < 3000 Then 'pole stałe
            mPara = MappingGrid.Rows(e.RowIndex).Cells("PoleDB").Value
        Else 'pole faktyczne
            If Not String.IsNullOrEmpty(MappingGrid.Rows(e.RowIndex).Cells("PoleDB").Value.ToString.Trim) Then
                For LoopX As Integer = 0 To cmb_ikt_PoleDB.Items.Count - 1
                    ' Selects the first combo item equal to the stored column name. If the column
                    ' is no longer listed, nothing is selected.
                    If StrComp(cmb_ikt_PoleDB.Items(LoopX), MappingGrid.Rows(e.RowIndex).Cells("PoleDB").Value.ToString) = 0 Then
                        mIdcmbPoleDB = LoopX
                        Exit For
                    End If
                Next
            End If
            If mIdPola > 3000 Then mPara = MappingGrid.Rows(e.RowIndex).Cells("Parametr").Value
        End If
        ' The field must be set first, because its selection handler clears the column combo and
        ' overwrites the text box. The stored column and text are applied after it so they win
        ' over those defaults.
        cmb_ikt_PoleGT.SelectedIndex = mIdcmbPoleGT
        Application.DoEvents()
        cmb_ikt_PoleDB.SelectedIndex = mIdcmbPoleDB
        tx_ikt_warunek.Text = mPara
        ' From here the next save replaces the row with this ID instead of adding one.
        IKT_IDPoleEdit = MappingGrid.Rows(e.RowIndex).Cells("ID").Value
        IKT_EdytujPole(True)
        IKT_GridZrobKolory()
    End Sub

    ''' <summary>
    ''' Recolours the grid each time a data row becomes current. Header rows are ignored.
    ''' </summary>
    Private Sub ikt_dgv_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MappingGrid.RowEnter
        If e.RowIndex < 0 Then Exit Sub
        IKT_GridZrobKolory()
    End Sub
#End Region
    ''' <summary>
    ''' When no import type has been chosen the list is empty, so the user is pointed to the import
    ''' type link.
    ''' </summary>
    Private Sub cmb_ikt_PoleGT_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_ikt_PoleGT.DropDown
        If cmb_ikt_PoleGT.Items.Count = 0 Then TipShowUni(lk_ikt_RodzajImportu, ToolTip1, "Wybierz rodzaj importu", True, 1.5D)
    End Sub
#End Region
#Region "Deklaracja procedur rozwiązujących ewentuale nieintuicyjności"
    ''' <summary>
    ''' Switches the form between its connected and disconnected states. It does nothing when the
    ''' state is unchanged, so repeated calls with the same value leave the controls alone.
    ''' </summary>
    Private Sub IKT_ZrodloDanychPolaczono(ByVal poloczono As Boolean)
        If IKT_ZrodloPoloczono = poloczono Then Exit Sub 'Brak zmiany
        IKT_ZrodloPoloczono = poloczono
        lb_ikt_co.Enabled = poloczono
        lk_ikt_RodzajImportu.Enabled = poloczono
        lb_ikt_Magazyn.Enabled = poloczono
        lb_ikt_DataPw.Enabled = poloczono
        ' The warehouse list is cleared only on disconnect, so it is not reused for a different
        ' connection.
        If Not poloczono Then cmb_ikt_Magazyn.Items.Clear()
        cmb_ikt_Magazyn.Enabled = poloczono
        dt_ikt_DataPw.Enabled = poloczono
        SendEppButton.Enabled = poloczono
        bt_ikt_WyslijSfera.Enabled = poloczono
        ch_ikt_WybierzRekordy.Enabled = poloczono
        ' The record-selection link follows the checkbox, not the connection, so it stays enabled
        ' only while selection is switched on.
        lk_ikt_WybierzRekordy.Enabled = ch_ikt_WybierzRekordy.Checked
        bt_ikt_nowy.Enabled = poloczono
        bt_ikt_Zatwierdz.Enabled = poloczono
        lb_ikt_PoleDB.Enabled = poloczono
        lb_ikt_PoleGT.Enabled = poloczono
        ' The column combo and condition controls are enabled here regardless of the selected
        ' field. The per-field layout is decided by the field combo's selection handler.
        cmb_ikt_PoleDB.Enabled = poloczono
        cmb_ikt_PoleGT.Enabled = poloczono

        lb_ikt_warunek.Enabled = poloczono
        tx_ikt_warunek.Enabled = poloczono
        lk_ikt_PrzykladWarunku.Enabled = poloczono
        lk_ikt_SprawdzWarunek.Enabled = poloczono

        bt_ikt_usun.Enabled = poloczono
        ClearMappingsButton.Enabled = poloczono
        bt_ikt_ZapiszMapowania.Enabled = poloczono
        bt_ikt_WczytajMapowania.Enabled = poloczono
        MappingGrid.Enabled = poloczono
        ch_ikt_PoprawIstniejaceRekordy.Enabled = poloczono
    End Sub

#End Region
End Class
