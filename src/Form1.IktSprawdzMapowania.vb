' Validates the import mappings in DtIktMapowania against the field definitions IKT_StDefPola, the
' conflict groups IKT_StDefPolaKonflikty and the loaded data DtIktDane, and adjusts the form when
' the import type or the synchronization mode changes. The field id decides what PoleDB holds: ids
' below 1000 name a DtIktDane column, ids from 2000 hold a DataTable.Select filter expression, and
' ids 1000–1999 are accepted without checking PoleDB. IKT_TylkoSprawdzWarunek and
' IKT_CzyJestPoleDT are shared by SprawdzMapowania and the grid colouring.
' ikt_rodzajSynchronizacji_Zmiana rewrites names and required flags in both the definitions and
' the mapping rows, and SprawdzMapowania cases 1 and 4 later read those flags and the same combo.
' The cmb_ikt_PoleGT item order must match IKT_StDefPola, because handlers read definitions by
' combo index.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one of five checks on the mappings in DtIktMapowania, picked by RodzajSprawdzania (0 to
    ''' 4). ListaPol is cleared first, then collects the offending names, each followed by
    ''' Wspolne_RALSAZA.NewLine(1). Any other RodzajSprawdzania returns False with an empty list.
    ''' </summary>
    Private Function SprawdzMapowania(RodzajSprawdzania As Byte, ByRef ListaPol As String, Optional IdGTDodawanegoPola As Int32 = -1) As Boolean
        Dim WynikSprawdzMapowan As Boolean = False
        Dim MaxGrupKonfliktu As Int32, Ilsc_konf As Int32, i As Int32, Czy_min_Jedno As Boolean, Czy_ok As Boolean, NazwaKonfliktu As String = ""
        ListaPol = ""
        Select Case RodzajSprawdzania
            Case 0 'Szukaj lokalnych konfliktów
                MaxGrupKonfliktu = 0
                For i = 0 To IKT_StDefPolaKonflikty.Length - 1
                    If IKT_StDefPolaKonflikty(i).IdGrupy > MaxGrupKonfliktu Then
                        MaxGrupKonfliktu = IKT_StDefPolaKonflikty(i).IdGrupy
                    End If
                    IKT_StDefPolaKonflikty(i).Ilosc = 0
                    For Each rw As DataRow In DtIktMapowania.Rows
                        ' A condition row (id above 1999 with a non-empty PoleDB) is not counted
                        ' here, so several filter rows for one field do not conflict. For example,
                        ' id 2003 with "[Typ] LIKE '%a%'" is skipped, but id 2003 with an empty
                        ' PoleDB counts. The plain And evaluates both sides, and a DBNull PoleDB
                        ' gives "" through ToString.
                        If rw("IdPolaGT") = IKT_StDefPolaKonflikty(i).IdPolaGT And Not (rw("IdPolaGT") > 1999 AndAlso rw("PoleDB").ToString.Length > 0) Then
                            IKT_StDefPolaKonflikty(i).Ilosc += 1
                        End If
                    Next
                    ' The field about to be added counts as one more use of its id, so a conflict
                    ' is found before the row exists. A condition field is not counted when the
                    ' condition box already has text, which matches the row exclusion above.
                    If IKT_StDefPolaKonflikty(i).IdPolaGT = IdGTDodawanegoPola And (IdGTDodawanegoPola <= 1999 OrElse Not tx_ikt_warunek.Text.Trim.Length > 0) Then
                        IKT_StDefPolaKonflikty(i).Ilosc += 1
                    End If
                Next
                WynikSprawdzMapowan = True
                ' Groups are numbered from 1 up to the highest IdGrupy found, so entries with
                ' group 0 or below are never checked. Each group's per-entry counts are summed.
                ' For example, if group 2 holds ids 7 and 11 and each is mapped once, the total is
                ' 2 and the check fails. Exit For reports only the first failing group.
                For i = 1 To MaxGrupKonfliktu
                    Ilsc_konf = 0
                    For Each DefKonf As IKT_DefStructKonfliktyPola In IKT_StDefPolaKonflikty
                        If DefKonf.IdGrupy = i Then
                            Ilsc_konf += DefKonf.Ilosc
                            ' When a group has several entries, the reported name is the OpisGrupy
                            ' of the last entry that matched.
                            NazwaKonfliktu = DefKonf.OpisGrupy
                        End If
                    Next
                    If Ilsc_konf > 1 Then
                        WynikSprawdzMapowan = False
                        ListaPol &= NazwaKonfliktu & Wspolne_RALSAZA.NewLine(1)
                        Exit For
                    End If
                Next
            Case 1 'Sprawdzaj przy zapisie mapowania pola wymagane
                WynikSprawdzMapowan = True
                '-Czy jest wymagane zmapowane pole
                For Each DefPola As IKT_DefStructPola In IKT_StDefPola
                    If DefPola.PoleWymagane Then
                        Ilsc_konf = 0
                        For Each rw As DataRow In DtIktMapowania.Rows
                            If rw("IdPolaGT") = DefPola.IdPolaGT Then
                                Ilsc_konf += 1
                                ' Stopping at the first match keeps Ilsc_konf at 0 or 1, because
                                ' only presence matters here.
                                Exit For
                            End If
                        Next
                        If Ilsc_konf = 0 Then
                            WynikSprawdzMapowan = False
                            ListaPol &= DefPola.PoleGT & Wspolne_RALSAZA.NewLine(1)
                        End If
                    End If
                Next
                ' The group requirement is checked only when every required field is mapped, so at
                ' most one kind of problem is reported per save.
                If WynikSprawdzMapowan Then
                    MaxGrupKonfliktu = 0
                    For i = 0 To IKT_StDefPolaKonflikty.Length - 1
                        If IKT_StDefPolaKonflikty(i).IdGrupy > MaxGrupKonfliktu Then
                            MaxGrupKonfliktu = IKT_StDefPolaKonflikty(i).IdGrupy
                        End If
                        IKT_StDefPolaKonflikty(i).Ilosc = 0
                        For Each rw As DataRow In DtIktMapowania.Rows
                            ' Unlike case 0, every row is counted here, condition rows included,
                            ' because this pass only asks whether a group is used at all.
                            If rw("IdPolaGT") = IKT_StDefPolaKonflikty(i).IdPolaGT Then IKT_StDefPolaKonflikty(i).Ilosc += 1
                        Next
                    Next
                    For i = 1 To MaxGrupKonfliktu
                        Ilsc_konf = 0
                        Czy_min_Jedno = False
                        For Each DefKonf As IKT_DefStructKonfliktyPola In IKT_StDefPolaKonflikty
                            If DefKonf.IdGrupy = i Then
                                Ilsc_konf += DefKonf.Ilosc
                                If DefKonf.GrupaWymagana Then Czy_min_Jedno = True
                                NazwaKonfliktu = DefKonf.OpisGrupy
                            End If
                        Next
                        ' A group with at least one entry flagged GrupaWymagana needs at least one
                        ' mapping among all its entries. Groups without that flag may stay empty.
                        ' Only the first unmet group is listed.
                        If Czy_min_Jedno AndAlso Ilsc_konf = 0 Then
                            WynikSprawdzMapowan = False
                            ListaPol &= NazwaKonfliktu & Wspolne_RALSAZA.NewLine(1)
                            Exit For
                        End If

                    Next
                End If
            Case 2 'czy jest napisane coś co przeszkadza
                WynikSprawdzMapowan = True
                ' The Exit For leaves only the inner loop, so a WymagaSfera field mapped in two
                ' rows is listed twice.
                For Each rw As DataRow In DtIktMapowania.Rows
                    For Each DefPola As IKT_DefStructPola In IKT_StDefPola
                        If rw("IdPolaGT") = DefPola.IdPolaGT AndAlso DefPola.WymagaSfera Then
                            ListaPol &= DefPola.PoleGT & Wspolne_RALSAZA.NewLine(1)
                            WynikSprawdzMapowan = False
                            Exit For
                        End If
                    Next
                Next
            Case 3 'czy jest napisane coś co nie istnieje
                WynikSprawdzMapowan = True
                ' Every mapping row is checked and all failures accumulate in ListaPol.
                ' Czyjestdefinicja is reset per row so that an id with no definition is reported
                ' separately.
                For Each rw As DataRow In DtIktMapowania.Rows
                    Dim Czyjestdefinicja As Boolean = False
                    'Określenie czy jest w definicjach
                    For Each DefPola As IKT_DefStructPola In IKT_StDefPola
                        If rw("IdPolaGT") = DefPola.IdPolaGT Then
                            Czyjestdefinicja = True
                            ' The three id ranges get different checks: a column existence test
                            ' below 1000, a filter parse test above 1999, and no check for
                            ' 1000–1999 (the Exit For on the else branch).
                            If rw("IdPolaGT") < 1000 Then
                                ' Jeżeli nie jest to pole definicyjne to jantylko sprawdzamy czy jest pole w bazie
                                If IKT_CzyJestPoleDT(DtIktDane, rw("PoleDB")) Then
                                    Exit For
                                Else
                                    WynikSprawdzMapowan = False
                                    ListaPol += DefPola.PoleGT & "===> Pole bazy danych: <b>" & rw("PoleDB") & "</b>" & Wspolne_RALSAZA.NewLine(1)
                                    Exit For
                                End If
                            Else
                                If rw("IdPolaGT") > 1999 Then
                                    If IKT_TylkoSprawdzWarunek(rw("PoleDB")) Then
                                        Exit For
                                    Else
                                        WynikSprawdzMapowan = False
                                        ListaPol += DefPola.PoleGT & "===> Warunek: " & rw("PoleDB") & "</b>" & Wspolne_RALSAZA.NewLine(1)
                                        Exit For
                                    End If
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' A row whose IdPolaGT matches no definition is listed with its id and its
                    ' database field, whatever its range.
                    If Not Czyjestdefinicja Then
                        WynikSprawdzMapowan = False
                        ListaPol += "Nie znaleziono pola o GT ID=" & rw("IdPolaGT").ToString & "Pole bazy danych: " & rw("PoleDB") & Wspolne_RALSAZA.NewLine(1)
                    End If
                Next
            Case 4 'Sprawdzanie czy zmapowano pola synchronizacji
                ' The result starts False and becomes True as soon as any row carries the
                ' synchronization id. Outside import type 1, the id stays 1 ("Symbol").
                WynikSprawdzMapowan = False
                Dim IdPolaSync As Int32 = 1, Nzw_psynch As String = "Symbol"
                If _importTypeBox.WybraneId = 1 Then
                    ' The combo's id selects the key field. For example, id 3 requires a mapping
                    ' for field 7 and, on failure, reports "Podst.Kod Paskowy".
                    Select Case cmbM_ikt_SynchKhTw.WybraneId
                        Case 1
                            IdPolaSync = 1 : Nzw_psynch = "Symbol"
                        Case 2
                            IdPolaSync = 11 : Nzw_psynch = "Symbol Towaru u Dostawcy"
                        Case 3
                            IdPolaSync = 7 : Nzw_psynch = "Podst.Kod Paskowy"
                    End Select
                End If
                For Each rw As DataRow In DtIktMapowania.Rows
                    For Each DefPola As IKT_DefStructPola In IKT_StDefPola
                        ' The test depends only on the row, so a single matching row is enough
                        ' whatever the definitions contain.
                        If rw("IdPolaGT") = IdPolaSync Then
                            WynikSprawdzMapowan = True
                            Exit For
                        End If
                    Next
                Next
                ' On failure, ListaPol is set to the single field name, without the trailing
                ' NewLine the other cases append.
                If Not WynikSprawdzMapowan Then ListaPol = Nzw_psynch
        End Select
        Return WynikSprawdzMapowan
    End Function
    ''' <summary>
    ''' Returns True for a blank condition. Otherwise the "1=0 AND " prefix makes the filter select
    ''' no rows, so the call only tests that the expression can be built against DtIktDane's
    ''' columns. Any exception means invalid.
    ''' </summary>
    Private Function IKT_TylkoSprawdzWarunek(Warunek As String) As Boolean
        Dim wynik = True
        If Warunek.Trim.Length > 0 Then
            Try
                DtIktDane.Select("1=0 AND " & Warunek)
            Catch ex As Exception
                wynik = False
            End Try
        End If
        Return wynik
    End Function
    ''' <summary>
    ''' Returns the number of DtIktDane rows the filter selects, 0 for a blank condition and -1 when
    ''' Select throws, so callers can tell an error from an empty result.
    ''' </summary>
    Private Function IKT_SprawdzWarunek(Warunek As String) As Int32
        Dim ilosc = 0
        If Warunek.Trim.Length > 0 Then
            Try
                ilosc = DtIktDane.Select(Warunek).Length
            Catch ex As Exception
                ilosc = -1
            End Try
        End If
        Return ilosc
    End Function
    Private Sub lk_ikt_SprawdzWarunek_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_ikt_SprawdzWarunek.LinkClicked
        Dim ilosc As Int32 = IKT_SprawdzWarunek(tx_ikt_warunek.Text.Trim)
        ' A negative count shows the error tip; a blank condition returns 0 and is therefore
        ' reported as OK with zero rows.
        Wspolne_RALSAZA.TipShowUni(lk_ikt_SprawdzWarunek, Me.ToolTip1, IIf(ilosc < 0, "Bład", "Warunek OK. Wybrano:     " & ilosc.ToString & " Rekordów"), True, 1.5)
    End Sub
    ''' <summary>
    ''' Compares upper-cased names, so "cena" matches a column "CENA". Untrimmed spaces still
    ''' prevent a match, unlike the trimmed comparison in IKT_GridZrobKolory. An empty table yields
    ''' False.
    ''' </summary>
    Friend Shared Function IKT_CzyJestPoleDT(DT As DataTable, NazwaPola As String) As Boolean
        Dim wynik As Boolean = False
        For Each Coll As DataColumn In DT.Columns
            If StrComp(NazwaPola.ToUpper, Coll.ColumnName.ToUpper) = 0 Then
                wynik = True
                Exit For
            End If
        Next
        Return wynik
    End Function
    Private Sub lk_ikt_PrzykladWarunku_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_ikt_PrzykladWarunku.LinkClicked
        Dim TypDanych As String, IdDefPola As Int32 = -1, Pole As String
        Pole = cmb_ikt_PoleDB.Text
        If IKT_CzyJestPoleDT(DtIktDane, Pole) Then
            Pole = cmb_ikt_PoleDB.Text
            ' The definition is read by combo index, which is correct only while cmb_ikt_PoleGT
            ' lists IKT_StDefPola in array order. With no selection, IdDefPola stays -1 and only
            ' the type-based default is written.
            If cmb_ikt_PoleGT.SelectedIndex >= 0 Then IdDefPola = IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT
            TypDanych = DtIktDane.Columns(Pole).DataType.ToString
            ' Square brackets let column names containing spaces or operators appear in a
            ' DataTable filter expression.
            Pole = "[" & Pole & "]"
            ' String columns first get a generic equality example, which import types 1, 3 and 4
            ' may replace for specific definition ids. For example, with type 3 and id 2005,
            ' column Platnosc becomes "[Platnosc] LIKE '%gotówka%' OR [Platnosc] LIKE
            ' '%gotowka%'".
            If TypDanych = "System.String" Then
                tx_ikt_warunek.Text = Pole & "='tekst'"
                If _importTypeBox.WybraneId = 1 Then
                    Select Case IdDefPola
                        Case 2002 : tx_ikt_warunek.Text = Pole & " LIKE '%towar%'"
                        Case 2003 : tx_ikt_warunek.Text = Pole & " LIKE '%komplet%'"
                        Case 2004 : tx_ikt_warunek.Text = Pole & " LIKE '%usługa%'"
                        Case 2005 : tx_ikt_warunek.Text = Pole & " LIKE '%komplet%'"
                        Case Else
                    End Select
                End If
                If _importTypeBox.WybraneId = 3 Then
                    Select Case IdDefPola
                        Case 2002 : tx_ikt_warunek.Text = Pole & " LIKE '%odbiorca%'"
                        Case 2003 : tx_ikt_warunek.Text = Pole & " LIKE '%dostawca%'"
                        Case 2004 : tx_ikt_warunek.Text = Pole & " LIKE '%OdbDost%'"
                        Case 2005 : tx_ikt_warunek.Text = Pole & " LIKE '%gotówka%' OR " & Pole & " LIKE '%gotowka%'"
                        Case 2006 : tx_ikt_warunek.Text = Pole & " LIKE '%przelew%'"
                        Case Else
                    End Select
                End If
                If _importTypeBox.WybraneId = 4 Then
                    Select Case IdDefPola
                        Case 2007 : tx_ikt_warunek.Text = Pole & " LIKE '%N%'"
                        Case 2008 : tx_ikt_warunek.Text = Pole & " LIKE '%Z%'"
                        Case 2009 : tx_ikt_warunek.Text = Pole & " LIKE '%SN%'"
                        Case 2010 : tx_ikt_warunek.Text = Pole & " LIKE '%SZ%'"
                        Case Else
                    End Select
                End If
            ElseIf TypDanych = "System.Byte" Or TypDanych = "System.Int16" Or TypDanych = "System.Int32" Or TypDanych = "System.Decimal" Or TypDanych = "System.Double" Then
                ' Numeric columns get sign tests only for import type 4 with ids 2011 or 2012.
                ' Every other case gets a non-negative test.
                If _importTypeBox.WybraneId = 4 AndAlso (IdDefPola = 2011 Or IdDefPola = 2012) Then
                    Select Case IdDefPola
                        Case 2011 : tx_ikt_warunek.Text = Pole & " > 0"
                        Case 2012 : tx_ikt_warunek.Text = Pole & " < 0"
                        Case Else
                    End Select
                Else
                    tx_ikt_warunek.Text = Pole & ">=0"
                End If
            ElseIf TypDanych = "System.DateTime" Or TypDanych = "System.Date" Then
                ' A DataType string never equals "System.Date", so only DateTime columns reach
                ' this branch.
                tx_ikt_warunek.Text = Pole & ">='2015/01/01'"
            ElseIf TypDanych = "System.Boolean" Then
                tx_ikt_warunek.Text = Pole & "=0"
            Else
                ' Other column types, such as Int64 or Single, leave the condition box unchanged
                ' and only show a tip.
                Wspolne_RALSAZA.TipShowUni(cmb_ikt_PoleDB, Me.ToolTip1, "Dla tego typu danych nie ma przykładu", True, 1.5)
            End If
        Else
            ' A name that fails the case-insensitive column test also leaves the condition
            ' untouched.
            Wspolne_RALSAZA.TipShowUni(cmb_ikt_PoleDB, Me.ToolTip1, "Pola nie ma w bazie danych", True, 1.5)
        End If
    End Sub

    Private Sub cmb_ikt_PoleGT_CzyscWarunek(sender As Object, e As EventArgs) Handles cmb_ikt_PoleGT.SelectedIndexChanged
        ' Only choosing a condition field (id above 1999) clears the box. Other selections keep
        ' the current text.
        If cmb_ikt_PoleGT.SelectedIndex >= 0 AndAlso IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).IdPolaGT > 1999 Then
            tx_ikt_warunek.Text = ""
        End If
    End Sub

    Private Sub IKT_GridZrobKolory()
        Dim TrzebaZrobicKolorzy As Boolean = False, NazwaPola As String = ""
        ' RefreshEdit reloads the current cell from its stored value, discarding any uncommitted
        ' edit, and DoEvents lets the repaint finish before the cells are read.
        Me.MappingGrid.RefreshEdit()
        MappingGrid.Refresh()
        Application.DoEvents()
        For Each rw As DataGridViewRow In MappingGrid.Rows
            TrzebaZrobicKolorzy = False
            NazwaPola = ""
            If Not IsDBNull(rw.Cells("PoleDB").Value) Then NazwaPola = rw.Cells("PoleDB").Value.ToString.Trim
            ' Ids below 1000 or above 3000 are treated as column names here. The column name is
            ' trimmed too, so "Cena" matches a DtIktDane column "CENA ". No match leaves the flag
            ' False and the cell pink.
            If Not String.IsNullOrEmpty(NazwaPola) AndAlso (rw.Cells("IdPolaGT").Value < 1000 OrElse rw.Cells("IdPolaGT").Value > 3000) Then
                'Podświetl niesparowane pola 
                For i As Int32 = 0 To DtIktDane.Columns.Count - 1
                    If NazwaPola.Length > 0 AndAlso StrComp(NazwaPola.ToUpper, DtIktDane.Columns(i).ColumnName.Trim.ToUpper) = 0 Then
                        TrzebaZrobicKolorzy = True
                        Exit For
                    End If
                Next
            ElseIf Not String.IsNullOrEmpty(NazwaPola) AndAlso (rw.Cells("IdPolaGT").Value > 1999) Then
                TrzebaZrobicKolorzy = IKT_TylkoSprawdzWarunek(NazwaPola)
            Else
                ' An empty PoleDB, or an id from 1000 to 1999, is never highlighted.
                TrzebaZrobicKolorzy = True
            End If
            If TrzebaZrobicKolorzy Then
                rw.Cells("PoleDB").Style.BackColor = Color.White
            Else
                rw.Cells("PoleDB").Style.BackColor = Color.LightPink
            End If
        Next
    End Sub
    Private Sub ikt_rodzajSynchronizacji_Zmiana()
        Dim i As Int32
        ' Only import type 1 has the synchronization combo with these three modes. Other types
        ' leave the definitions and the combo untouched.
        If _importTypeBox.WybraneId = 1 Then
            Select Case cmbM_ikt_SynchKhTw.WybraneId
                ' The mode decides which of fields 7 and 11 is required and marked "(!)": neither
                ' in mode 1, field 11 in mode 2 and field 7 in mode 3. SprawdzMapowania case 1
                ' then demands the marked field.
                Case 1
                    For i = 0 To IKT_StDefPola.Length - 1
                        'Zmiana nazwy krytycznego pola
                        If IKT_StDefPola(i).IdPolaGT = 7 Then IKT_StDefPola(i).PoleWymagane = False : IKT_StDefPola(i).PoleGT = "Podst.Kod Paskowy"
                        If IKT_StDefPola(i).IdPolaGT = 11 Then IKT_StDefPola(i).PoleWymagane = False : IKT_StDefPola(i).PoleGT = "Symbol Towaru u Dostawcy"
                    Next
                    ' Existing mapping rows are renamed too, so the grid shows the same labels as
                    ' the definitions.
                    For Each rw As DataRow In DtIktMapowania.Rows
                        If rw("IdPolaGT") = 7 Then rw("PoleGT") = "Podst.Kod Paskowy"
                        If rw("IdPolaGT") = 11 Then rw("PoleGT") = "Symbol Towaru u Dostawcy"
                    Next
                Case 2
                    For i = 0 To IKT_StDefPola.Length - 1
                        'Zmiana nazwy krytycznego pola
                        If IKT_StDefPola(i).IdPolaGT = 7 Then IKT_StDefPola(i).PoleWymagane = False : IKT_StDefPola(i).PoleGT = "Podst.Kod Paskowy"
                        If IKT_StDefPola(i).IdPolaGT = 11 Then IKT_StDefPola(i).PoleWymagane = True : IKT_StDefPola(i).PoleGT = "(!)Symbol Towaru u Dostawcy"
                    Next
                    For Each rw As DataRow In DtIktMapowania.Rows
                        If rw("IdPolaGT") = 7 Then rw("PoleGT") = "Podst.Kod Paskowy"
                        If rw("IdPolaGT") = 11 Then rw("PoleGT") = "(!)Symbol Towaru u Dostawcy"
                    Next
                Case 3
                    For i = 0 To IKT_StDefPola.Length - 1
                        'Zmiana nazwy krytycznego pola
                        If IKT_StDefPola(i).IdPolaGT = 7 Then IKT_StDefPola(i).PoleWymagane = True : IKT_StDefPola(i).PoleGT = "(!)Podst.Kod Paskowy"
                        If IKT_StDefPola(i).IdPolaGT = 11 Then IKT_StDefPola(i).PoleWymagane = False : IKT_StDefPola(i).PoleGT = "Symbol Towaru u Dostawcy"
                    Next
                    For Each rw As DataRow In DtIktMapowania.Rows
                        If rw("IdPolaGT") = 7 Then rw("PoleGT") = "(!)Podst.Kod Paskowy"
                        If rw("IdPolaGT") = 11 Then rw("PoleGT") = "Symbol Towaru u Dostawcy"
                    Next
            End Select
            ' The combo is rebuilt from the array in order, which keeps combo indexes aligned with
            ' IKT_StDefPola for the handlers that read definitions by index.
            cmb_ikt_PoleGT.Items.Clear()
            For i = 0 To IKT_StDefPola.Length - 1
                cmb_ikt_PoleGT.Items.Add(IKT_StDefPola(i).PoleGT)
            Next
        End If
    End Sub
    Private Sub ikt_rodzajImportu_Zmiana()
        ' IKT_rb_Num_Wybrany is the zero-based index of the current import type, while WybraneId
        ' is one-based. Nothing happens when the selection is unchanged or no option is chosen (id
        ' 0 or below).
        If IKT_rb_Num_Wybrany <> _importTypeBox.WybraneId - 1 AndAlso _importTypeBox.WybraneId > 0 Then
            ' The question is asked only when mappings exist. Answering No reselects the stored
            ' option, and if this method runs again the ids then agree and it does nothing.
            If DtIktMapowania.Rows.Count > 0 AndAlso MsgBox("Zmiana rodzaju importu spowoduje wyczyszczenie wpisanych powiązań Do importu. Czy kontunuować ", vbYesNo + vbQuestion + vbDefaultButton2, "Pytanie") = vbNo Then
                _importTypeBox.WybierzOpcjeID(IKT_rb_Num_Wybrany + 1)
            Else
                ' The new index is stored before the definitions are loaded, so
                ' IKT_LadujDefinicjePol and later checks see the same import type.
                IKT_rb_Num_Wybrany = CShort(_importTypeBox.WybraneId - 1)
                IKT_LadujDefinicjePol(IKT_rb_Num_Wybrany)
                ' Each index shows only the controls its import uses. Indexes 0 and 3 refill the
                ' synchronization combo; 0 offers three modes and 3 offers two.
                Select Case IKT_rb_Num_Wybrany
                    Case 0 'Kartoteki '
                        ch_ikt_PominKhNIP.Visible = False
                        lb_ikt_Magazyn.Visible = False : cmb_ikt_Magazyn.Visible = False
                        lb_ikt_DataPw.Visible = False : dt_ikt_DataPw.Visible = False
                        ch_ikt_PoprawIstniejaceRekordy.Checked = False
                        ch_ikt_PoprawIstniejaceRekordy.Visible = True
                        ch_ikt_PoprawIstniejaceRekordy.Text = "Popraw istniejące rekordy (Sfera GT)"
                        lk_ikt_SynchroTwRozKh.Visible = True
                        cmbM_ikt_SynchKhTw.Czysc()
                        cmbM_ikt_SynchKhTw.Dodaj({"Ustal towar wg symbolu", "Ustal towar wg kod dostawcy", "Ustal towar wg PODSTAWOWEGO kodu kreskowego"}, 1, 1)
                        bt_ikt_WyslijSfera.Text = "Wyślij do Subiekta przez &Sferę"
                    Case 1 'Stany magazynowe '
                        ch_ikt_PominKhNIP.Visible = False
                        lb_ikt_Magazyn.Visible = True : cmb_ikt_Magazyn.Visible = True
                        lb_ikt_DataPw.Visible = True : dt_ikt_DataPw.Visible = True
                        ch_ikt_PoprawIstniejaceRekordy.Checked = True
                        ch_ikt_PoprawIstniejaceRekordy.Visible = True
                        ch_ikt_PoprawIstniejaceRekordy.Text = "Pomiń zapisy ze stanem 0"
                        lk_ikt_SynchroTwRozKh.Visible = False
                        bt_ikt_WyslijSfera.Text = "Wyślij do Subiekta przez &Sferę"
                    Case 2 'Kontrahenci
                        ch_ikt_PominKhNIP.Visible = True
                        lb_ikt_Magazyn.Visible = False : cmb_ikt_Magazyn.Visible = False
                        lb_ikt_DataPw.Visible = False : dt_ikt_DataPw.Visible = False
                        ch_ikt_PoprawIstniejaceRekordy.Checked = False
                        ch_ikt_PoprawIstniejaceRekordy.Visible = True
                        ch_ikt_PoprawIstniejaceRekordy.Text = "Popraw istniejące rekordy (Sfera GT)"
                        lk_ikt_SynchroTwRozKh.Visible = False
                        bt_ikt_WyslijSfera.Text = "Wyślij do Subiekta przez &Sferę"
                    Case 3 'Konta banki '
                        ch_ikt_PominKhNIP.Visible = False
                        lb_ikt_Magazyn.Visible = False : cmb_ikt_Magazyn.Visible = False
                        lb_ikt_DataPw.Visible = False : dt_ikt_DataPw.Visible = False
                        ch_ikt_PoprawIstniejaceRekordy.Checked = False
                        ch_ikt_PoprawIstniejaceRekordy.Visible = False
                        lk_ikt_SynchroTwRozKh.Visible = True
                        cmbM_ikt_SynchKhTw.Czysc()
                        cmbM_ikt_SynchKhTw.Dodaj({"Ustal kontrahenta wg symbolu", "Ustal kontrahenta wg NIPu"}, 1, 1)
                        bt_ikt_WyslijSfera.Text = "Wyślij do &Subiekta/Rewizora"
                    ' Indexes above 3 keep whatever control state the previous import type left.
                    Case Else
                        'Kredyty
                End Select
            End If
        End If
    End Sub

End Class
