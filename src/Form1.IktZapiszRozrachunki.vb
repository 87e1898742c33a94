' Imports entries from an external table in two phases, then writes them either to an EPP file or
' to the database. The first phase walks the source rows and fills one CImportRozrachunki per
' selected row through the DtIktMapowania field map. It then validates the entry, resolves the
' counterparty by symbol or NIP in adr__Ewid and normalises sign, dates and currency, moving the
' progress bar from 0 to 50. The second phase either builds rows shaped like the nz__Finanse join
' plus a table of distinct counterparties for IKT_Zapisz_RozrachunkiEPP, or hands the list to
' IKT_Zapisz_RozrachunkiSfera, which moves progress from 50 to 100. Both loops check
' _cancelState.Przerwij and pump the message loop every fifth item so a cancel click is seen.
Imports System.Data.SqlClient
Imports CynoZa.Wspolne_RALSAZA

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the selected source rows through the column mapping and checks each entry. It then
    ''' finds the counterparty and writes the accepted entries either to an EPP file or to the
    ''' database. Returns False when cancelled, when the user declines to go on after errors, or
    ''' when the layout queries fail and nothing is written.
    ''' </summary>
    Private Function IKT_ZapiszRozrachunki(PlikEPP As String, Sfera As Boolean, DTLocal As DataTable, Wybrane As Boolean, MyConn As SqlConnection, LWersjaGT As Integer, SposobSynchronizacji As Byte) As Boolean

        ' The result starts as True and is set to False only on cancellation, on the user's No
        ' after errors, or when either layout query fails. The outcome of the EPP or database
        ' write at the end does not change it.
        IKT_ZapiszRozrachunki = True
        Dim rzRoz As DataRow
        Dim ListaRozrachunków As New List(Of Form1.CImportRozrachunki)
        Dim rzImportRozrachunki As CImportRozrachunki
        Dim rzLiczbaRozr As Integer
        Dim rzProcent As Integer
        Dim rzPoleBD As String
        Dim rzIdPolaGT As Integer
        Dim rzPoleWartoscBD As String
        ' Set by any rejected or failed row. After the loop it triggers the question whether to
        ' continue; the rows that passed are still written if the user agrees.
        Dim rzObslugaBledu As Boolean = False
        ' Set when the cancel flag is seen, so the code after the loop returns False without
        ' writing anything.
        Dim rzPrzerwanko As Boolean = False
        Dim rzSQL As String
        Dim rzKH_Roz As New DataTable
        Dim dtNewKH As New DataTable
        Dim CzyJestKontrahent As Boolean
        Dim rzDateTemp As Date
        Dim rzDecimalTemp As Decimal
        ' Reused for every counterparty lookup in the loop.
        Dim dtRzCheck As New DataTable

        ProgressBar.Visible = True
        ProgressBar.Value = 0
        LogProcent(0)

        LogResult("Wczytanie danych rozrachunków z zewnętrznego źródła" & NewLine(1))
        Me.Refresh()
        Application.DoEvents()

        ' When the source has no WybierzRekord column, selection is ignored and every row is
        ' imported.
        If Wybrane AndAlso Not IKT_CzyJestPoleDT(DTLocal, "WybierzRekord") Then Wybrane = False

        ProgressBar.Value = 3
        LogProcent(3)
        MainStatusStrip.Refresh()
        Application.DoEvents()
        rzLiczbaRozr = DTLocal.Rows.Count
        ' A single row is counted as two, so the divisor at the progress step is never zero.
        If rzLiczbaRozr = 1 Then rzLiczbaRozr = rzLiczbaRozr + 1

        For xx = 0 To DTLocal.Rows.Count - 1
            ' True only when xx is a multiple of 5 (0, 5, 10 ...), so the message loop is pumped
            ' every fifth row; this keeps the form responsive and lets a cancel click set the flag
            ' checked next.
            If xx / 5 = Int(xx / 5) Then
                Application.DoEvents()
            End If
            If _cancelState.Przerwij Then
                LogResult(NewLine(1) & NewLine(1) & "!!! PRZERWANO !!!")
                rzPrzerwanko = True
                Exit For
            End If
            Try
                rzRoz = DTLocal.Rows(xx)
                ' A row is taken when selection is off, or when its WybierzRekord value is
                ' non-null and True; a DBNull flag skips the row.
                If Not Wybrane OrElse (Not IsDBNull(rzRoz("WybierzRekord")) AndAlso CBool(rzRoz("WybierzRekord"))) Then
                    rzImportRozrachunki = New CImportRozrachunki
                    ' Each mapping row pairs a source column name (PoleDB) with a target field
                    ' code (IdPolaGT). The Select below routes the value by that code, and a code
                    ' not listed is ignored.
                    For Each dr As DataRow In DtIktMapowania.Rows
                        rzPoleBD = dr("PoleDB")
                        rzIdPolaGT = dr("IdPolaGT")
                        rzPoleWartoscBD = ""
                        ' Codes below 1000 read the column as text, leaving an empty string for
                        ' DBNull or empty values. Codes of 1000 and above are evaluated through
                        ' IKT_SprawdzParametr and do not use this text.
                        If rzIdPolaGT < 1000 Then
                            If Not IsDBNull(rzRoz.Item(rzPoleBD)) AndAlso Not String.IsNullOrEmpty(rzRoz.Item(rzPoleBD).ToString) Then rzPoleWartoscBD = rzRoz.Item(rzPoleBD).ToString
                        End If
                        Select Case rzIdPolaGT
                            Case 1
                                If Not String.IsNullOrEmpty(rzPoleWartoscBD) Then
                                    ' Text codes map to settlement type 39 (N/NAL), 40 (Z/ZOB), 41
                                    ' (SN) or 42 (SZ). Any other text leaves the type unset, which
                                    ' later rejects the row unless a 2007–2012 parameter sets it.
                                    Select Case rzPoleWartoscBD.Trim.ToUpper
                                        Case "N", "NAL"
                                            rzImportRozrachunki.SettlementType = 39
                                        Case "Z", "ZOB"
                                            rzImportRozrachunki.SettlementType = 40
                                        Case "SN"
                                            rzImportRozrachunki.SettlementType = 41
                                        Case "SZ"
                                            rzImportRozrachunki.SettlementType = 42
                                    End Select
                                End If
                            Case 2
                                If Not IsDBNull(rzRoz.Item(rzPoleBD)) Then
                                    ' Dates on or before 1950-01-01 are dropped. The same date
                                    ' serves throughout as the "no date" threshold, so an unset
                                    ' Date fails every later check against it.
                                    If IKT_DBIsDate(rzRoz.Item(rzPoleBD), rzDateTemp) Then
                                        If rzDateTemp > New Date(1950, 1, 1) Then rzImportRozrachunki.rzDataRozrachunku = rzDateTemp
                                    End If
                                End If
                            Case 3
                                If Not IsDBNull(rzRoz.Item(rzPoleBD)) Then
                                    ' A zero amount is treated as absent. The field keeps its
                                    ' default, so the row fails the non-zero amount check below.
                                    If IKT_DBIsnumeric(rzRoz.Item(rzPoleBD), rzDecimalTemp) Then
                                        If Not rzDecimalTemp = 0 Then rzImportRozrachunki.rzKwotaRozrachunkuWaluta = rzDecimalTemp
                                    End If
                                End If
                            Case 4
                                ' Text is trimmed and cut to 30 characters. The other text fields
                                ' are cut the same way: currency to 3 (uppercased), symbol and NIP
                                ' to 20, and name to 50.
                                If Not String.IsNullOrEmpty(rzPoleWartoscBD) Then rzImportRozrachunki.SourceDocumentNumber = Strings.Left(rzPoleWartoscBD.Trim, 30)
                            Case 5
                                If Not IsDBNull(rzRoz.Item(rzPoleBD)) Then
                                    If IKT_DBIsDate(rzRoz.Item(rzPoleBD), rzDateTemp) Then
                                        If rzDateTemp > New Date(1950, 1, 1) Then rzImportRozrachunki.rzTerminPlatnosci = rzDateTemp
                                    End If
                                End If
                            Case 6
                                If Not String.IsNullOrEmpty(rzPoleWartoscBD) Then rzImportRozrachunki.rzWalutaSymbol = Strings.Left(rzPoleWartoscBD.Trim, 3).ToUpper
                            Case 7
                                If Not IsDBNull(rzRoz.Item(rzPoleBD)) Then
                                    If IKT_DBIsDate(rzRoz.Item(rzPoleBD), rzDateTemp) Then
                                        If rzDateTemp > New Date(1950, 1, 1) Then rzImportRozrachunki.rzWalutaKursData = rzDateTemp
                                    End If
                                End If
                            Case 8
                                If Not IsDBNull(rzRoz.Item(rzPoleBD)) Then
                                    If IKT_DBIsnumeric(rzRoz.Item(rzPoleBD), rzDecimalTemp) Then
                                        ' A zero rate is skipped here; for a foreign currency it
                                        ' becomes 1 further down.
                                        If Not rzDecimalTemp = 0 Then rzImportRozrachunki.rzWalutaKurs = rzDecimalTemp
                                    End If
                                End If
                            Case 9
                                rzPoleWartoscBD = rzPoleWartoscBD.ToUpper
                                If Not IsDBNull(rzRoz.Item(rzPoleBD)) Then
                                    ' A Boolean column is converted directly with CByte. A text
                                    ' column counts as true only for T, Y, +, TRUE or TAK after
                                    ' uppercasing, which stores 255; any other text stores 0. A
                                    ' DBNull value leaves the flag untouched.
                                    If TypeOf rzRoz.Item(rzPoleBD) Is Boolean Then
                                        rzImportRozrachunki.SplitPaymentFlag = CByte(rzRoz.Item(rzPoleBD))
                                    Else
                                        If rzPoleWartoscBD = "T" OrElse rzPoleWartoscBD = "Y" OrElse rzPoleWartoscBD = "+" OrElse rzPoleWartoscBD = "TRUE" OrElse rzPoleWartoscBD = "TAK" Then
                                            rzImportRozrachunki.SplitPaymentFlag = 255
                                        Else
                                            rzImportRozrachunki.SplitPaymentFlag = 0
                                        End If
                                    End If
                                End If
                            Case 10
                                If Not String.IsNullOrEmpty(rzPoleWartoscBD) Then rzImportRozrachunki.CounterpartySymbol = Strings.Left(rzPoleWartoscBD.Trim, 20)
                            Case 11
                                ' Name and NIP are assigned even when the source is empty. After a
                                ' successful lookup, the database replaces the name in both modes
                                ' and the NIP in symbol mode.
                                rzImportRozrachunki.CounterpartyName = Strings.Left(rzPoleWartoscBD.Trim, 50)
                            Case 12
                                rzImportRozrachunki.CounterpartyTaxId = Strings.Left(rzPoleWartoscBD.Trim, 20)
                            ' Code 13 is accepted but stores nothing.
                            Case 13
                            Case 2007
                                ' Codes 2007–2012 set the type when IKT_SprawdzParametr returns
                                ' True for the row. Mapping rows are applied in order, so the last
                                ' matching one overrides a type set earlier, including one set by
                                ' code 1.
                                If IKT_SprawdzParametr(DTLocal, rzRoz, rzPoleBD) Then
                                    rzImportRozrachunki.SettlementType = 39
                                End If
                            Case 2008
                                If IKT_SprawdzParametr(DTLocal, rzRoz, rzPoleBD) Then
                                    rzImportRozrachunki.SettlementType = 40
                                End If
                            Case 2009
                                If IKT_SprawdzParametr(DTLocal, rzRoz, rzPoleBD) Then
                                    rzImportRozrachunki.SettlementType = 41
                                End If
                            Case 2010
                                If IKT_SprawdzParametr(DTLocal, rzRoz, rzPoleBD) Then
                                    rzImportRozrachunki.SettlementType = 42
                                End If
                            Case 2011
                                If IKT_SprawdzParametr(DTLocal, rzRoz, rzPoleBD) Then
                                    ' Codes 2011 and 2012 also set TypRozrachunkuJakoZnak. A
                                    ' negative amount then keeps type 39 or 40 and only loses its
                                    ' sign.
                                    rzImportRozrachunki.TypRozrachunkuJakoZnak = True
                                    rzImportRozrachunki.SettlementType = 39
                                End If
                            Case 2012
                                If IKT_SprawdzParametr(DTLocal, rzRoz, rzPoleBD) Then
                                    rzImportRozrachunki.SettlementType = 40
                                    rzImportRozrachunki.TypRozrachunkuJakoZnak = True
                                End If
                            Case 14
                                If Not IsDBNull(rzRoz.Item(rzPoleBD)) Then
                                    If IKT_DBIsnumeric(rzRoz.Item(rzPoleBD), rzDecimalTemp) Then
                                        If Not rzDecimalTemp = 0 Then rzImportRozrachunki.rzKwotaVATMPP = rzDecimalTemp
                                    End If
                                End If
                        End Select
                    Next
                    ' A row is accepted only when three checks pass: its type is 39–42, it has the
                    ' identifier required by SposobSynchronizacji (1 = symbol, 2 = NIP), and it
                    ' has a non-zero amount with a date after 1950-01-01. Each failing branch logs
                    ' the row and sets the error flag.
                    If rzImportRozrachunki.SettlementType = 39 OrElse rzImportRozrachunki.SettlementType = 40 OrElse rzImportRozrachunki.SettlementType = 41 OrElse rzImportRozrachunki.SettlementType = 42 Then
                        If (SposobSynchronizacji = 1 AndAlso Not String.IsNullOrEmpty(rzImportRozrachunki.CounterpartySymbol)) OrElse (SposobSynchronizacji = 2 AndAlso Not String.IsNullOrEmpty(rzImportRozrachunki.CounterpartyTaxId)) Then
                            If Not rzImportRozrachunki.rzKwotaRozrachunkuWaluta = 0 AndAlso rzImportRozrachunki.rzDataRozrachunku > New Date(1950, 1, 1) Then
                                ' Only addresses with adr_TypAdresu=1 are searched, and TOP 1
                                ' takes a single match. A duplicate symbol or NIP therefore
                                ' resolves to whichever row the server returns first.
                                rzSQL = "SELECT TOP 1 adr_IdObiektu, adr_Nazwa, adr_NIP, adr_Symbol FROM dbo.adr__Ewid WHERE adr_TypAdresu=1 AND "
                                If SposobSynchronizacji = 1 AndAlso Not String.IsNullOrEmpty(rzImportRozrachunki.CounterpartySymbol) Then
                                    rzSQL &= "adr_Symbol=" & str2sqlQuot(rzImportRozrachunki.CounterpartySymbol.Trim, False)
                                End If
                                If SposobSynchronizacji = 2 AndAlso Not String.IsNullOrEmpty(rzImportRozrachunki.CounterpartyTaxId) Then
                                    ' Both sides drop spaces, dashes and "PL" before comparing, so
                                    ' "PL 123-456-78-90" in the source matches "1234567890" in the
                                    ' database.
                                    rzSQL &= "REPLACE (REPLACE (REPLACE (adr_NIP,' ',''),'-',''),'PL','')=" & str2sqlQuot(rzImportRozrachunki.CounterpartyTaxId.Replace("PL", "").Replace("-", "").Replace(" ", ""), False)
                                End If
                                ' If the lookup query itself fails, the entry is not added; it is
                                ' logged and the error flag is set.
                                If sql_Select(MyConn, True, dtRzCheck, rzSQL, Nothing, Nothing, 1500, Nothing) Then
                                    If dtRzCheck.Rows.Count > 0 Then
                                        ' Symbol mode takes name and NIP from the database; NIP
                                        ' mode takes name and symbol. Either way the entry carries
                                        ' the found record's data.
                                        If SposobSynchronizacji = 1 Then
                                            rzImportRozrachunki.CounterpartyName = dtRzCheck.Rows(0).Item("adr_Nazwa").ToString.Trim
                                            rzImportRozrachunki.CounterpartyTaxId = dtRzCheck.Rows(0).Item("adr_NIP").ToString.Trim
                                        Else
                                            rzImportRozrachunki.CounterpartyName = dtRzCheck.Rows(0).Item("adr_Nazwa").ToString.Trim
                                            rzImportRozrachunki.CounterpartySymbol = dtRzCheck.Rows(0).Item("adr_Symbol").ToString.Trim
                                        End If
                                        ' CounterpartyId is what the second phase uses to collect
                                        ' distinct counterparties, and what the database writer
                                        ' queries kh__Kontrahent by.
                                        rzImportRozrachunki.CounterpartyId = CInt(dtRzCheck.Rows(0).Item("adr_IdObiektu").ToString.Trim)
                                        ' -1 marks "not read". For a symbol other than PLN,
                                        ' sql_Select_Value may overwrite it with
                                        ' wl_LiczbaJednostek, and any value still negative becomes
                                        ' 1. The PLN default for an empty symbol is applied only
                                        ' further down, so an empty symbol also goes through this
                                        ' lookup.
                                        rzImportRozrachunki.rzWalutaLiczbaJednostek = -1
                                        If rzImportRozrachunki.rzWalutaSymbol <> "PLN" Then sql_Select_Value(MyConn, True, rzImportRozrachunki.rzWalutaLiczbaJednostek, "SELECT wl_LiczbaJednostek FROM dbo.sl_Waluta WHERE wl_symbol=" & str2sqlQuot(rzImportRozrachunki.rzWalutaSymbol, False), "wl_LiczbaJednostek", "Błąd odczytu jednostek waluty", Nothing, 1500, Nothing)
                                        If rzImportRozrachunki.rzWalutaLiczbaJednostek < 0 Then rzImportRozrachunki.rzWalutaLiczbaJednostek = 1
                                        ' Rejected rows still pass through the normalisation below
                                        ' but are never added to this list.
                                        ListaRozrachunków.Add(rzImportRozrachunki)
                                    Else
                                        LogResult("Bład importu rozrachunku: " & rzImportRozrachunki.CounterpartySymbol & " / " & rzImportRozrachunki.CounterpartyName & " / NIP: " & rzImportRozrachunki.CounterpartyTaxId & " Data: " & rzImportRozrachunki.rzDataRozrachunku.ToString("yyyy/MM/dd") & " Kwota: " & rzImportRozrachunki.rzKwotaRozrachunkuWaluta.ToString("### ### ### ##0.00") & " -  nie znaleziono kontrahenta w bazie" & NewLine(1))
                                        rzObslugaBledu = True
                                    End If
                                Else
                                    LogResult("Bład importu rozrachunku: " & rzImportRozrachunki.CounterpartySymbol & " / " & rzImportRozrachunki.CounterpartyName & " / NIP: " & rzImportRozrachunki.CounterpartyTaxId & " Data: " & rzImportRozrachunki.rzDataRozrachunku.ToString("yyyy/MM/dd") & " Kwota: " & rzImportRozrachunki.rzKwotaRozrachunkuWaluta.ToString("### ### ### ##0.00") & " -  błąd wyszukiwania kontrahenta w bazie" & NewLine(1))
                                    rzObslugaBledu = True
                                End If
                            Else
                                LogResult("Bład importu rozrachunku: " & rzImportRozrachunki.CounterpartySymbol & " / " & rzImportRozrachunki.CounterpartyName & " / NIP: " & rzImportRozrachunki.CounterpartyTaxId & " Data: " & rzImportRozrachunki.rzDataRozrachunku.ToString("yyyy/MM/dd") & " Kwota: " & rzImportRozrachunki.rzKwotaRozrachunkuWaluta.ToString("### ### ### ##0.00") & " -  brak wymaganych danych" & NewLine(1))
                                rzObslugaBledu = True
                            End If
                        Else
                            LogResult("Bład importu rozrachunku: " & rzImportRozrachunki.CounterpartySymbol & " / " & rzImportRozrachunki.CounterpartyName & " / NIP: " & rzImportRozrachunki.CounterpartyTaxId & " Data: " & rzImportRozrachunki.rzDataRozrachunku.ToString("yyyy/MM/dd") & " Kwota: " & rzImportRozrachunki.rzKwotaRozrachunkuWaluta.ToString("### ### ### ##0.00") & " -  brak wymaganych danych" & NewLine(1))
                            rzObslugaBledu = True
                        End If
                    Else
                        LogResult("Bład importu rozrachunku: " & rzImportRozrachunki.CounterpartySymbol & " / " & rzImportRozrachunki.CounterpartyName & " / NIP: " & rzImportRozrachunki.CounterpartyTaxId & " Data: " & rzImportRozrachunki.rzDataRozrachunku.ToString("yyyy/MM/dd") & " Kwota: " & rzImportRozrachunki.rzKwotaRozrachunkuWaluta.ToString("### ### ### ##0.00") & " -  brak wymaganych danych" & NewLine(1))
                        rzObslugaBledu = True
                    End If
                    ' A negative amount is stored as positive with the opposite type; for example,
                    ' -150.00 as type 39 becomes 150.00 as type 40. Types 41 and 42 always swap.
                    ' Types 39 and 40 keep their type when it was set by code 2011 or 2012.
                    If rzImportRozrachunki.rzKwotaRozrachunkuWaluta < 0 Then
                        Select Case rzImportRozrachunki.SettlementType
                            Case 39
                                If Not rzImportRozrachunki.TypRozrachunkuJakoZnak Then rzImportRozrachunki.SettlementType = 40
                                rzImportRozrachunki.rzKwotaRozrachunkuWaluta = Math.Abs(rzImportRozrachunki.rzKwotaRozrachunkuWaluta)
                            Case 40
                                If Not rzImportRozrachunki.TypRozrachunkuJakoZnak Then rzImportRozrachunki.SettlementType = 39
                                rzImportRozrachunki.rzKwotaRozrachunkuWaluta = Math.Abs(rzImportRozrachunki.rzKwotaRozrachunkuWaluta)
                            Case 41
                                rzImportRozrachunki.SettlementType = 42
                                rzImportRozrachunki.rzKwotaRozrachunkuWaluta = Math.Abs(rzImportRozrachunki.rzKwotaRozrachunkuWaluta)
                            Case 42
                                rzImportRozrachunki.SettlementType = 41
                                rzImportRozrachunki.rzKwotaRozrachunkuWaluta = Math.Abs(rzImportRozrachunki.rzKwotaRozrachunkuWaluta)
                        End Select
                    End If
                    If rzImportRozrachunki.SettlementType = 39 OrElse rzImportRozrachunki.SettlementType = 40 Then
                        ' Types 39 and 40 without a due date after 1950-01-01 fall due on the
                        ' settlement date; types 41 and 42 are left as they are.
                        If rzImportRozrachunki.rzTerminPlatnosci < New Date(1950, 1, 1) Then
                            rzImportRozrachunki.rzTerminPlatnosci = rzImportRozrachunki.rzDataRozrachunku
                        End If
                    End If
                    ' An empty currency means PLN at rate 1, overriding any rate read from the
                    ' source.
                    If String.IsNullOrEmpty(rzImportRozrachunki.rzWalutaSymbol) Then
                        rzImportRozrachunki.rzWalutaSymbol = "PLN"
                        rzImportRozrachunki.rzWalutaKurs = 1
                    End If
                    ' A foreign-currency entry takes the settlement date as its rate date when
                    ' none was read, and rate 1 when none was read.
                    If String.Compare(rzImportRozrachunki.rzWalutaSymbol, "PLN") <> 0 Then
                        If rzImportRozrachunki.rzWalutaKursData < New Date(1950, 1, 1) Then rzImportRozrachunki.rzWalutaKursData = rzImportRozrachunki.rzDataRozrachunku
                        If rzImportRozrachunki.rzWalutaKurs = 0 Then rzImportRozrachunki.rzWalutaKurs = 1
                    End If
                    If String.IsNullOrEmpty(rzImportRozrachunki.SourceDocumentNumber) Then rzImportRozrachunki.SourceDocumentNumber = "Rozrachunek"
                End If
            Catch ex As Exception
                ' A failure in one row is logged and flagged but does not stop the import.
                ' Continue For skips the progress update for that row.
                LogResult("Bład importu rozrachunku. Opis Błędu: " & ex.Message & NewLine(1))
                rzObslugaBledu = True
                Continue For
            End Try
            ' This phase covers 0–50. For example, with 11 rows, xx = 5 gives Int(5 / 10 * 50) =
            ' 25, and the last row (xx = 10) gives 50. A single row is set directly to 50.
            If DTLocal.Rows.Count = 1 Then
                rzProcent = 50
            Else
                rzProcent = Int(xx / (rzLiczbaRozr - 1) * 50)
            End If
            If rzProcent > 50 Then rzProcent = 50
            ProgressBar.Value = rzProcent
            LogProcent(rzProcent)
        Next

        If rzPrzerwanko Then
            IKT_ZapiszRozrachunki = False
        Else
            LogResult("Wczytano rozrachunków: " & ListaRozrachunków.Count.ToString("### ### ##0") & NewLine(1))
            If rzObslugaBledu Then
                ' Errors alone do not block the write. The default button is No, and only Yes
                ' continues with the rows that passed.
                If MsgBox("Wystąpiły błędy przy wczytywaniu danych. Kontynuować " & If(Sfera = False, "toworzenie pliku EPP", "przesłanie rozrachunków do Subiekta") & " ?", vbQuestion + vbYesNo + vbDefaultButton2, "Pytanie co dalej") = MsgBoxResult.No Then
                    IKT_ZapiszRozrachunki = False
                    Exit Function
                End If
            End If

            ' WHERE 1=0 returns no rows but gives rzKH_Roz the column layout of the joined
            ' finance, counterparty, address, category and flag tables. The rows built below fill
            ' that layout for the EPP writer.
            rzSQL = "SELECT K.kh_id, K.kh_symbol, A.adr_NIP, N.*, A.adr_Nazwa, A.adr_NazwaPelna, A.adr_Adres, A.adr_Miejscowosc, A.adr_Kod, A.adr_Telefon, K.kh_Jednorazowy, G.kat_Nazwa, FL.flg_Text FROM dbo.nz__Finanse N " & NewLine(1)
            rzSQL &= "LEFT JOIN dbo.kh__Kontrahent K ON nzf_IdObiektu=kh_id LEFT JOIN dbo.adr__Ewid A ON A.adr_TypAdresu=1 And K.kh_id=A.adr_IdObiektu " & NewLine(1)
            rzSQL &= "LEFT JOIN dbo.sl_Kategoria G ON G.kat_id=N.nzf_IdKategorii LEFT JOIN dbo.fl_Wartosc FW ON (FW.flw_IdObiektu=N.nzf_id AND FW.flw_IdGrupyFlag=1) LEFT JOIN dbo.fl__Flagi FL ON FW.flw_IdFlagi=FL.flg_Id " & NewLine(1)
            rzSQL &= "WHERE 1=0"
            ' dtNewKH gets only kh_id and kh_symbol the same way. If either query fails, nothing
            ' is written and False is returned.
            If Not sql_Select(MyConn, True, rzKH_Roz, rzSQL, "Błąd inicjalizacji tablicy rozrachunków", Nothing, 1500, Nothing) OrElse Not sql_Select(MyConn, True, dtNewKH, "SELECT kh_id, kh_symbol FROM dbo.kh__Kontrahent WHERE 1=0", "Błąd inicjalizacji tablicy kontrahentów", Nothing, 1500, Nothing) Then
                IKT_ZapiszRozrachunki = False
                Exit Function
            End If

            ' Each listed entry becomes one row. The original and remaining currency values are
            ' both the full amount with zero paid, and the original and remaining VAT are both the
            ' split-payment VAT amount. Address, category and flag fields are left empty, and
            ' nzf_IdWaluty receives the currency symbol.
            For Each rzImportRozrachunki In ListaRozrachunków
                rzRoz = rzKH_Roz.NewRow
                rzRoz("nzf_Typ") = rzImportRozrachunki.SettlementType
                rzRoz("kh_symbol") = rzImportRozrachunki.CounterpartySymbol
                rzRoz("nzf_Data") = rzImportRozrachunki.rzDataRozrachunku
                rzRoz("nzf_TerminPlatnosci") = rzImportRozrachunki.rzTerminPlatnosci
                rzRoz("nzf_NumerPelny") = rzImportRozrachunki.SourceDocumentNumber
                rzRoz("nzf_IdWaluty") = rzImportRozrachunki.rzWalutaSymbol
                rzRoz("nzf_WartoscPierwotnaWaluta") = rzImportRozrachunki.rzKwotaRozrachunkuWaluta
                rzRoz("nzf_WartoscWaluta") = rzImportRozrachunki.rzKwotaRozrachunkuWaluta
                rzRoz("nzf_SplataWaluta") = 0
                rzRoz("nzf_Status") = 1
                rzRoz("nzf_TypOdsetek") = 1
                rzRoz("nzf_StopaOdsetek") = 0
                rzRoz("nzf_Korekta") = 0
                rzRoz("nzf_DataKursu") = rzImportRozrachunki.rzWalutaKursData
                rzRoz("nzf_RodzajKursu") = 1
                rzRoz("nzf_Kurs") = rzImportRozrachunki.rzWalutaKurs
                rzRoz("adr_NIP") = rzImportRozrachunki.CounterpartyTaxId
                rzRoz("adr_Nazwa") = rzImportRozrachunki.CounterpartyName
                rzRoz("nzf_LiczbaJednostek") = rzImportRozrachunki.rzWalutaLiczbaJednostek
                rzRoz("adr_NazwaPelna") = rzImportRozrachunki.CounterpartyName
                rzRoz("adr_Miejscowosc") = ""
                rzRoz("adr_Kod") = ""
                rzRoz("adr_Adres") = ""
                rzRoz("adr_Telefon") = ""
                rzRoz("nzf_VATPierwotnyWaluta") = rzImportRozrachunki.rzKwotaVATMPP
                rzRoz("nzf_VATPozostaloWaluta") = rzImportRozrachunki.rzKwotaVATMPP
                rzRoz("nzf_MechanizmPodzielonejPlatnosci") = rzImportRozrachunki.SplitPaymentFlag
                rzRoz("nzf_IdKategorii") = 0
                rzRoz("kat_nazwa") = ""
                rzRoz("flg_Text") = ""
                rzKH_Roz.Rows.Add(rzRoz)

                ' dtNewKH collects each CounterpartyId once, by a linear scan of the rows added so
                ' far. Reusing rzRoz as the loop variable does not affect the settlement row,
                ' which is already in rzKH_Roz.
                CzyJestKontrahent = False
                For Each rzRoz In dtNewKH.Rows
                    If rzRoz.Item("kh_id") = rzImportRozrachunki.CounterpartyId Then
                        CzyJestKontrahent = True
                        Exit For
                    End If
                Next
                If Not CzyJestKontrahent Then
                    rzRoz = dtNewKH.NewRow
                    rzRoz.Item("kh_id") = rzImportRozrachunki.CounterpartyId
                    rzRoz.Item("kh_symbol") = rzImportRozrachunki.CounterpartySymbol
                    dtNewKH.Rows.Add(rzRoz)
                End If
            Next
            ' Sfera selects the target: False writes the EPP file from the two tables, and True
            ' sends the entry list to the database writer. Neither call's result is checked.
            If Sfera = False Then
                LogResult("Zapisuję listę kontrahentów do pliku EPP: " & PlikEPP & NewLine(1))
                IKT_Zapisz_RozrachunkiEPP(PlikEPP, rzKH_Roz, dtNewKH, MyConn)
            Else
                LogResult("Przesyłam rozrachunki do Subiekta GT" & NewLine(1))
                IKT_Zapisz_RozrachunkiSfera(MyConn, ListaRozrachunków, LWersjaGT)
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes each entry through DodajWpisRozrachunkiBezSfery and moves progress from 50 to 100. It
    ''' returns True when it was cancelled or any entry raised an exception. It returns False when
    ''' every entry went through or when a setup query failed, so False alone does not mean entries
    ''' were written.
    ''' </summary>
    Private Function IKT_Zapisz_RozrachunkiSfera(myConnSQL As SqlConnection, Rozrachunki As List(Of CImportRozrachunki), WersjaGT As Integer) As Boolean
        Dim DtLokalFlagi As New DataTable
        Dim dtKategorie As New DataTable
        Dim dtUrzytkownik As New DataTable
        Dim dtNewKH As New DataTable
        Dim rzProcent As Integer
        Dim rzLiczbaWierszy As Integer
        Dim rzLiczbaPozycji As Integer
        Dim rzLogin As String
        Dim rzIDUser As Integer
        Dim rzTekst As String
        Dim rzTekst_1 As String
        Dim rzPrzerwijNowyRoz As Boolean = False
        Dim rzSposobZapisuKorekt As Byte

        ' The program version selects the mode passed to the writer: below 5302 gives 0, 5302–5899
        ' gives 1, and 5900 or above gives 2. For example, 5500 yields 1.
        If WersjaGT >= 5302 Then
            If WersjaGT >= 5900 Then
                rzSposobZapisuKorekt = 2
            Else
                rzSposobZapisuKorekt = 1
            End If
        Else
            rzSposobZapisuKorekt = 0
        End If

        ' Categories and group-1 flags are loaded once and passed to every write. A failed load
        ' ends the method before anything is written.
        If Not sql_Select(myConnSQL, True, dtKategorie, "SELECT kat_id, kat_nazwa FROM dbo.sl_Kategoria", "Błąd wczytania kategorii dokumentów", Nothing, 1500, Nothing) Then Return False

        If Not sql_Select(myConnSQL, True, DtLokalFlagi, "SELECT flg_Id, flg_Numer, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=1", "Błąd wczytania flag rozrachunków", Nothing, 1500, Nothing) Then Return False

        ' Writes are attributed to the active user (uz_Status=1) with the lowest uz_Id. The login
        ' is the surname and first name joined by a space and trimmed. Without such a user,
        ' nothing is written.
        If sql_Select(myConnSQL, True, dtUrzytkownik, "SELECT TOP 1 uz_Id, LTRIM (RTRIM (LTRIM(RTRIM (uz_Nazwisko))+' '+LTRIM (RTRIM (uz_Imie)))) as uz_Login, uz_Haslo FROM dbo.pd_Uzytkownik WHERE uz_Status=1 ORDER BY uz_Id", "Błąd sprawdzania użytkownika do dodania rozrachunków", Nothing, 1500, Nothing) AndAlso dtUrzytkownik.Rows.Count = 1 Then
            rzIDUser = dtUrzytkownik.Rows(0).Item("uz_Id")
            rzLogin = dtUrzytkownik.Rows(0).Item("uz_Login")
        Else
            Return False
        End If

        'Zapis rozrachunków
        rzLiczbaPozycji = 1
        ' rzLiczbaPozycji starts at 1, so the first entry already advances progress and the last
        ' reaches exactly 100.
        rzLiczbaWierszy = Rozrachunki.Count
        For Each rzImportROZ As CImportRozrachunki In Rozrachunki
            rzTekst = ""
            rzTekst_1 = ""
            Try
                ' Pumps the message loop at positions 5, 10, 15 ..., which lets a cancel request
                ' set the flag checked next.
                If rzLiczbaPozycji / 5 = Int(rzLiczbaPozycji / 5) Then
                    Application.DoEvents()
                End If
                If _cancelState.Przerwij Then
                    LogResult(NewLine(1) & NewLine(1) & "!!! PRZERWANO !!!")
                    rzPrzerwijNowyRoz = True
                    Exit For
                End If
                ' rzTekst becomes a label made of the type abbreviation, the currency and the
                ' trimmed amount, passed on to the writer. An unknown type yields "TYP ??".
                rzTekst = " "
                Select Case rzImportROZ.SettlementType
                    Case 39
                        rzTekst &= "Nal"
                    Case 40
                        rzTekst &= "Zob"
                    Case 41
                        rzTekst &= "SpNal"
                    Case 42
                        rzTekst &= "SpZob"
                    Case Else
                        rzTekst &= "TYP ??"
                End Select
                ' dtNewKH is refreshed to hold this entry's counterparty row. If the query fails,
                ' the table is emptied so no earlier row is passed on.
                If Not sql_Select(myConnSQL, True, dtNewKH, "SELECT kh_id FROM dbo.kh__Kontrahent WHERE kh_id=" & rzImportROZ.CounterpartyId, "Błąd wyszukania danych kontrahenta", Nothing, 1500, Nothing) Then
                    dtNewKH.Rows.Clear()
                End If

                rzTekst &= ": " & rzImportROZ.rzWalutaSymbol & " " & rzImportROZ.rzKwotaRozrachunkuWaluta.ToString("### ### ### ### ##0.00").Trim

                ' rzTekst_1 is used only in the error log, to identify the counterparty of a
                ' failing entry.
                rzTekst_1 = "Kontrahent: " & rzImportROZ.CounterpartySymbol & "/ " & rzImportROZ.CounterpartyName & " NIP: " & rzImportROZ.CounterpartyTaxId & " " & rzTekst

                ' Passes the entry's fields together with the correction mode, the label, the flag
                ' and category tables, the user and the counterparty table prepared above.
                DodajWpisRozrachunkiBezSfery(myConnSQL, rzImportROZ.SettlementType, rzImportROZ.CounterpartySymbol, rzImportROZ.rzDataRozrachunku, rzImportROZ.rzTerminPlatnosci, rzImportROZ.SourceDocumentNumber, rzImportROZ.rzWalutaSymbol, rzImportROZ.rzKwotaRozrachunkuWaluta, rzImportROZ.rzKwotaRozrachunkuWaluta, 1, 0, 1, 0, rzImportROZ.rzWalutaKursData, 1, rzImportROZ.rzWalutaKurs, rzImportROZ.CounterpartyTaxId, rzImportROZ.CounterpartyName, 0, rzImportROZ.CounterpartyName, "", "", "", "", rzImportROZ.rzWalutaLiczbaJednostek, rzImportROZ.rzKwotaVATMPP, rzImportROZ.rzKwotaVATMPP, rzImportROZ.SplitPaymentFlag, "", "", rzSposobZapisuKorekt, 2, rzTekst, DtLokalFlagi, dtKategorie, rzIDUser, rzLogin, dtNewKH)

                ' For example, the 2nd of 4 entries gives Int(2 / 4 * 50) = 25, shown as 75. An
                ' entry that throws skips this update and the counter increment, so later entries
                ' are computed from a lower position.
                rzProcent = Int(rzLiczbaPozycji / rzLiczbaWierszy * 50)
                If rzProcent > 50 Then rzProcent = 50
                ProgressBar.Value = 50 + rzProcent
                LogProcent(50 + rzProcent)
                rzLiczbaPozycji += 1

            Catch ex As Exception
                ' The error is logged and kept in the return value, but the loop goes on with the
                ' next entry.
                LogResult("BŁĄD: " & rzTekst_1 & " Opis błędu:  " & ex.Message & NewLine(1))
                rzPrzerwijNowyRoz = True
            End Try
        Next
        Return rzPrzerwijNowyRoz
    End Function

End Class
