' Turns rows of an external DataTable into stock-level records or contractor records for Subiekt
' GT, then hands the collected list either to the Sfera routines or to an EPP file writer. Both
' functions follow the same path. First they decide whether the WybierzRekord selection column
' applies. Then they walk the rows, pumping the message loop and polling _cancelState, and
' translate each row through the shared DtIktMapowania table, where PoleDB names the source column
' and IdPolaGT the target field. Progress moves from 3 to 50 percent while reading, and row errors
' are logged and flagged rather than stopping the loop. The write step runs only if the loop was
' not cancelled and, when any row failed, the user agreed to continue.
Imports System.diagnostics
Imports InsERT
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Nowy Import"


#Region "Stany Remanentow"

    ''' <summary>
    ''' Returns False only when reading is cancelled or the user declines to continue after errors,
    ''' and True otherwise; the write call does not change the result. Sfera picks between sending
    ''' to Subiekt (oSGT, oNav, CzyNavireo, DataPw) and writing PlikEPP with MyConn, and
    ''' PominZeroweStany drops records whose quantity is not positive.
    ''' </summary>
    Private Function IKT_ZapiszStanyTow(PlikEPP As String, Sfera As Boolean, DTLocal As DataTable, Wybrane As Boolean, MyConn As SqlConnection,
                                            oSGT As Subiekt, oNav As Navireo, CzyNavireo As Boolean, DataPw As DateTime, PominZeroweStany As Boolean) As Boolean
        '************************************************************************************************************

        Dim Ret As Boolean = True
        Dim row As DataRow
        Dim ListaDanych As New List(Of CImportStany)
        Dim Dane As CImportStany
        Dim proc As Integer
        Dim ilePozycji As Integer
        Dim idPola As Integer
        Dim PoleDB As String
        Dim cPole As String
        ' Err records any row failure for the prompt after the loop; it never stops the loop
        ' itself.
        Dim Err As Boolean = False
        Dim wDec As Decimal
        ' Przerwij is set only by the cancel check and makes the function skip the write step
        ' entirely.
        Dim Przerwij As Boolean = False
        Dim wDat As Date
        Dim i As Integer
        Dim EofRows As Integer

        ProgressBar.Visible = True
        ProgressBar.Value = 0
        LogProcent(0)
        LogResult("Wczytanie danych stanów towarów z zewnętrznego źródła" + NewLine(1))
        Refresh()
        Application.DoEvents()

        ' Selection is honoured only when the table really has a WybierzRekord column; otherwise
        ' every row is imported, which also keeps row("WybierzRekord") in the loop from throwing.
        If Wybrane = True Then
            ' jest pole Wybierz 
            If IKT_CzyJestPoleDT(DTLocal, "WybierzRekord") = False Then Wybrane = False
        End If

        ProgressBar.Value = 3
        LogProcent(3)
        MainStatusStrip.Refresh()
        Application.DoEvents()

        EofRows = DTLocal.Rows.Count
        ' A single row bumps EofRows to 2 so the progress divisor EofRows - 1 is never zero; with
        ' zero rows the loop body never runs.
        If EofRows = 1 Then EofRows = EofRows + 1

        For i = 0 To DTLocal.Rows.Count - 1
            ' The message pump runs on rows 0, 5, 10 and so on, so a cancel click can reach
            ' _cancelState without pumping on every row.
            If (i / 5) = Int(i / 5) Then Application.DoEvents()
            ' Cancelling leaves the loop at once, and nothing collected so far is written.
            If _cancelState.Przerwij = True Then
                LogResult(NewLine(1) + NewLine(1) + "!!! PRZERWANO !!!")
                Przerwij = True
                Exit For
            End If
            Try
                row = DTLocal.Rows(i)
                ' A row is taken when selection is off, or when its WybierzRekord value is
                ' non-null and converts to True.
                If (Wybrane = True AndAlso Not IsDBNull(row("WybierzRekord")) AndAlso CBool(row("WybierzRekord")) = True) OrElse Wybrane = False Then
                    Dane = New CImportStany
                    ' Mapping rows are applied in table order, so when two mappings target the
                    ' same field the later one wins.
                    For Each tRow As DataRow In DtIktMapowania.Rows
                        PoleDB = tRow.Item("PoleDB")
                        idPola = tRow.Item("IdPolaGT")
                        cPole = ""
                        ' Ids of 1000 and above have no source column, so cPole stays empty for
                        ' them; for lower ids a null or empty cell also gives an empty string.
                        If idPola < 1000 Then
                            If Not IsDBNull(row(PoleDB)) AndAlso String.IsNullOrEmpty(row(PoleDB).ToString) = False Then
                                cPole = row(PoleDB).ToString
                            End If
                        End If
                        Select Case idPola
                            Case 1
                                ' The symbol is trimmed, upper-cased and cut to 20 characters,
                                ' e.g. " ab-1 " becomes "AB-1".
                                Dane.stSymbol = Left(cPole.Trim.ToUpper, 20)
                            Case 2
                                wDec = 0
                                ' Numeric fields accept only positive values; zero, negative or
                                ' non-numeric cells leave the field as it was.
                                If IsDBNull(row(PoleDB)) = False AndAlso IKT_DBIsnumeric(row(PoleDB), wDec) = True AndAlso wDec > 0 Then
                                    Dane.stIlosc = wDec
                                End If
                            Case 3
                                wDec = 0
                                If IsDBNull(row(PoleDB)) = False AndAlso IKT_DBIsnumeric(row(PoleDB), wDec) = True AndAlso wDec > 0 Then
                                    Dane.stCenaNetto = wDec
                                End If
                            Case 4
                                wDec = 0
                                If IsDBNull(row(PoleDB)) = False AndAlso IKT_DBIsnumeric(row(PoleDB), wDec) = True AndAlso wDec > 0 Then
                                    Dane.stCenaBrutto = wDec
                                End If
                            Case 5
                                wDec = 0
                                If IsDBNull(row(PoleDB)) = False AndAlso IKT_DBIsnumeric(row(PoleDB), wDec) = True AndAlso wDec > 0 Then
                                    Dane.stWartNetto = wDec
                                End If
                            Case 6
                                wDec = 0
                                If IsDBNull(row(PoleDB)) = False AndAlso IKT_DBIsnumeric(row(PoleDB), wDec) = True AndAlso wDec > 0 Then
                                    Dane.stWartBrutto = wDec
                                End If
                            Case 7
                                ' The lot text is cut to 40 characters but, unlike the symbol, not
                                ' trimmed.
                                Dane.stSeria = Left(cPole, 40)
                            Case 8
                                If IsDBNull(row(PoleDB)) = False Then
                                    ' Typed date cells are taken as they are; anything else is
                                    ' parsed from its text, and the field is set only when parsing
                                    ' succeeds.
                                    If TypeOf row(PoleDB) Is System.DateTime Or TypeOf row(PoleDB) Is Date Then
                                        Dane.stTermin = row(PoleDB)
                                    Else
                                        wDat = New Date(1900, 1, 1)
                                        If DateTime.TryParse(cPole, wDat) Then Dane.stTermin = wDat
                                    End If
                                End If
                        End Select
                    Next

                    'wyliczenia
                    If Dane.stCenaNetto = 0 AndAlso Dane.stWartNetto > 0 AndAlso Dane.stIlosc > 0 Then
                        ' With no net price but a net value and a quantity, the unit net price is
                        ' derived: value 100 and quantity 3 give 33.33. Math.Round on Decimal
                        ' rounds midpoints to even. Only the derived net price is kept.
                        Dane.stCenaNetto = Math.Round((Dane.stWartNetto / Dane.stIlosc), 2)
                        Dane.stWartNetto = 0
                        Dane.stWartBrutto = 0
                        Dane.stCenaBrutto = 0
                    ElseIf Dane.stCenaNetto = 0 AndAlso Dane.stCenaBrutto = 0 AndAlso Dane.stWartBrutto > 0 AndAlso Dane.stIlosc > 0 Then
                        ' A gross price is derived the same way only when neither price was given,
                        ' so the net branch takes precedence.
                        Dane.stCenaBrutto = Math.Round((Dane.stWartBrutto / Dane.stIlosc), 2)
                        Dane.stWartNetto = 0
                        Dane.stWartBrutto = 0
                        Dane.stCenaNetto = 0
                    End If
                    ' Values are cleared for every record, whether or not a price was derived from
                    ' them.
                    Dane.stWartBrutto = 0
                    Dane.stWartNetto = 0

                    ' A symbol is required. Rows without one are logged and flag the import as
                    ' failed, while zero-stock rows skipped below are only logged.
                    If String.IsNullOrEmpty(Dane.stSymbol) = False Then
                        ' Because case 2 stores only positive quantities, any stock of 0 or below
                        ' counts as zero here when PominZeroweStany is set.
                        If PominZeroweStany = False OrElse Dane.stIlosc > 0 Then
                            ListaDanych.Add(Dane)
                        Else
                            LogResult("Pominięto wpis, stan zerowy: " + Dane.stSymbol + NewLine(1))
                        End If
                    Else
                        LogResult("Błąd importu stanów towarów: " + Dane.stSymbol + " brak symbolu towaru" + NewLine(1))
                        Err = True
                    End If
                End If
            Catch ex As Exception
                ' Any exception in a row, such as a PoleDB naming a column missing from DTLocal,
                ' is logged and flagged, and the loop goes on with the next row.
                LogResult("Bład importu stanów towarów. Opis Błędu: " + ex.Message + NewLine(1))
                Err = True
            End Try
            ' Reading covers 0 to 50 percent: with 101 rows, i = 50 gives Int(50 / 100 * 50) = 25,
            ' and a single row jumps straight to 50.
            If DTLocal.Rows.Count = 1 Then proc = 50 Else proc = Int(CDbl(i) / CDbl(EofRows - 1) * 50)
            If proc > 50 Then proc = 50
            ProgressBar.Value = proc
            LogProcent(proc)
        Next

        If Przerwij = True Then
            Ret = False
        Else
            ilePozycji = ListaDanych.Count

            LogResult("Wczytano pozycji remanentu: " + ilePozycji.ToString("### ### ##0") + NewLine(1))

            If Err = True Then
                ' After errors the user decides; the default button is No, so pressing Enter
                ' abandons the write.
                If MsgBox("Wystąpiły błędy przy wczytywaniu danych. Kontynuować " + If(Sfera = True, "przesłanie stanów towarów do Subiekta", "toworzenie pliku EPP") + " ?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, MsgBoxStyle), "Pytanie co dalej") = MsgBoxResult.No Then Ret = False
            End If

            If Ret = True Then
                ' Sfera sends the list to Subiekt with DataPw; otherwise it goes to PlikEPP, with
                ' MyConn passed to the EPP writer.
                If Sfera = True Then
                    LogResult("Przesyłam stany towarów do Subiekta GT" + NewLine(1))
                    IKT_Zapisz_StanySfera(oSGT, oNav, CzyNavireo, ListaDanych, DataPw)
                Else
                    LogResult("Zapisuję listę stanów towarów do pliku EPP: " + PlikEPP + NewLine(1))
                    IKT_Zapisz_StanyEPP(PlikEPP, ListaDanych, MyConn, DataPw)
                End If
            End If
        End If

        ' The result reflects only cancellation and the user's answer, not how the write went.
        Return Ret

    End Function

#End Region

#Region "Kontrahenci"

    ''' <summary>
    ''' Same read-map-write flow as the stock import, for contractors. DefDni supplies default
    ''' credit days, and a negative DefDni turns unmapped payment into cash. TylkoPoprawaSfera skips
    ''' filling defaults and reduces validation to a symbol; it is passed to the Sfera writer but
    ''' not to the EPP writer.
    ''' </summary>
    Private Function IKT_ZapiszFirmy(PlikEPP As String, Sfera As Boolean, DTLocal As DataTable, Wybrane As Boolean, MyConn As SqlConnection,
                                     oSGT As Subiekt, oNav As Navireo, CzyNavireo As Boolean, DefDni As Integer, TylkoPoprawaSfera As Boolean) As Boolean
        '************************************************************************************************************

        Dim Ret As Boolean = True
        Dim row As DataRow
        Dim ListaDanych As New List(Of CImportKH)
        Dim Dane As CImportKH
        Dim proc As Integer
        Dim ilePozycji As Integer
        Dim idPola As Integer
        Dim PoleDB As String
        Dim cPole As String
        Dim Err As Boolean = False
        Dim wDec As Decimal
        Dim Przerwij As Boolean = False
        Dim cNr As Integer
        Dim i As Integer
        Dim EofRows As Integer

        ProgressBar.Visible = True
        ProgressBar.Value = 0
        ' cNr numbers generated symbols from 1 and advances once for each selected row that goes
        ' through a 1001 mapping, including rows later rejected.
        cNr = 1
        LogProcent(0)
        LogResult("Wczytanie danych kontrahentów z zewnętrznego źródła" + NewLine(1))
        Refresh()
        Application.DoEvents()

        If Wybrane = True Then
            ' jest pole Wybierz 
            If IKT_CzyJestPoleDT(DTLocal, "WybierzRekord") = False Then Wybrane = False
        End If

        ProgressBar.Value = 3
        LogProcent(3)
        MainStatusStrip.Refresh()
        Application.DoEvents()

        EofRows = DTLocal.Rows.Count
        If EofRows = 1 Then EofRows = EofRows + 1

        For i = 0 To DTLocal.Rows.Count - 1
            If (i / 5) = Int(i / 5) Then Application.DoEvents()
            If _cancelState.Przerwij = True Then
                LogResult(NewLine(1) + NewLine(1) + "!!! PRZERWANO !!!")
                Przerwij = True
                Exit For
            End If
            Try
                row = DTLocal.Rows(i)
                If (Wybrane = True AndAlso Not IsDBNull(row("WybierzRekord")) AndAlso CBool(row("WybierzRekord")) = True) OrElse Wybrane = False Then
                    Dane = New CImportKH

                    ' Mapping order matters here. A 1001 symbol is replaced by a later non-empty
                    ' id 1, and ids 41, 42 and 44 build on whatever earlier mappings left in the
                    ' name or remarks.
                    For Each tRow As DataRow In DtIktMapowania.Rows
                        PoleDB = tRow.Item("PoleDB")
                        idPola = tRow.Item("IdPolaGT")
                        cPole = ""
                        If idPola < 1000 Then
                            If Not IsDBNull(row(PoleDB)) AndAlso String.IsNullOrEmpty(row(PoleDB).ToString) = False Then
                                cPole = row(PoleDB).ToString
                            End If
                        End If
                        Select Case idPola
                            Case 1001
                                ' For 1001, PoleDB is a prefix, not a column: prefix "kh" with cNr
                                ' 7 gives "KH00007", which also becomes khSymbolOrg.
                                Dane.khSymbol = PoleDB + cNr.ToString("00000")
                                Dane.khSymbol = Dane.khSymbol.ToUpper
                                Dane.khSymbolOrg = Dane.khSymbol
                                cNr = cNr + 1
                            Case 2002
                                ' Ids 2002 to 2004 combine on khRodzaj. Starting from -1, 2002
                                ' alone gives 2 and 2003 alone gives 1. Both together give 0 in
                                ' either order (-1, 2, 0 or -1, 1, 0), and 2004 forces 0.
                                If IKT_SprawdzParametr(DTLocal, row, PoleDB) = True Then
                                    If Dane.khRodzaj < 0 Then Dane.khRodzaj = 2
                                    If Dane.khRodzaj < 2 Then Dane.khRodzaj = 0
                                End If
                            Case 2003
                                If IKT_SprawdzParametr(DTLocal, row, PoleDB) = True Then
                                    If Dane.khRodzaj < 0 Then Dane.khRodzaj = 1
                                    If Dane.khRodzaj = 2 Then Dane.khRodzaj = 0
                                End If
                            Case 2004
                                If IKT_SprawdzParametr(DTLocal, row, PoleDB) = True Then
                                    Dane.khRodzaj = 0
                                End If
                            Case 1
                                ' A non-empty id 1 keeps the upper-cased source symbol in
                                ' khSymbolOrg, while khSymbol takes what UnikatowySymbolKhDlugi
                                ' returns for it given the contractors already collected.
                                If String.IsNullOrEmpty(cPole) = False Then
                                    Dane.khSymbolOrg = cPole.Trim.ToUpper
                                    Dane.khSymbol = UnikatowySymbolKhDlugi(ListaDanych, Dane.khSymbolOrg)
                                End If
                            Case 2
                                ' Text fields are trimmed and cut to fixed lengths, e.g. name 50,
                                ' city 40 and postal code 8.
                                Dane.khNazwa = Left(cPole.Trim, 50)
                            Case 3
                                Dane.khNazwaPelna = Left(cPole.Trim, 255)
                            Case 4
                                Dane.khMiasto = Left(cPole.Trim, 40)
                            Case 5
                                Dane.khKodP = Left(cPole.Trim, 8)
                            Case 6
                                Dane.khAdres = Left(cPole.Trim, 50)
                            Case 7
                                Dane.khNIP = Left(cPole.Trim, 20)
                            Case 8
                                Dane.khRegon = Left(cPole.Trim, 20)
                            Case 9
                                Dane.khTelefon = Left(cPole.Trim, 35)
                            Case 10
                                If String.IsNullOrEmpty(cPole) = False Then
                                    ' Ids 10, 13 and 19 add to lists and skip empty values, so
                                    ' several mappings can supply extra phones, e-mails or
                                    ' features.
                                    Dane.khTelefonDodatk.Add(Left(cPole.Trim, 35))
                                End If
                            Case 11
                                Dane.khFaks = Left(cPole.Trim, 35)
                            Case 12
                                Dane.khEmail = Left(cPole.Trim, 100)
                            Case 13
                                If String.IsNullOrEmpty(cPole) = False Then
                                    Dane.khEmailDodatk.Add(Left(cPole.Trim, 100))
                                End If
                            Case 14
                                Dane.khWWW = Left(cPole.Trim, 255)
                            Case 15
                                Dane.khAnalitykaD = Left(cPole.Trim, 5)
                            Case 16
                                Dane.khAnalitykaO = Left(cPole.Trim, 5)
                            Case 17
                                Dane.khPanstwo = Left(cPole.Trim, 50)
                            Case 18
                                Dane.khGrupa = Left(cPole.Trim, 50)
                            Case 19
                                If String.IsNullOrEmpty(cPole) = False Then
                                    Dane.khCecha.Add(Left(cPole.Trim, 50))
                                End If
                            Case 20
                                'Forma płatności
                                Dane.khFormaPlatnosci = Left(cPole.Trim, 50)
                                ' Payment text containing GOTÓWKA or GOTOWKA, in any letter case,
                                ' means cash. Any other text, including empty, means credit, and a
                                ' DefDni of -1 or more fills khKredytDni only while it is still
                                ' negative.
                                If Dane.khFormaPlatnosci.ToUpper.Contains("GOTÓWKA") = True OrElse Dane.khFormaPlatnosci.ToUpper.Contains("GOTOWKA") = True Then
                                    Dane.khGotowka = True
                                    Dane.khKredyt = False
                                Else
                                    Dane.khGotowka = False
                                    Dane.khKredyt = True
                                    If DefDni >= -1 Then
                                        If Dane.khKredytDni < 0 Then
                                            Dane.khKredytDni = DefDni
                                        End If
                                    End If
                                End If
                            Case 1002
                                Dane.khFormaPlatnosci = "gotówka"
                                Dane.khGotowka = True
                                Dane.khKredyt = False
                            Case 1006
                                Dane.khFormaPlatnosci = "przelew"
                                Dane.khGotowka = False
                                Dane.khKredyt = True
                                If DefDni >= -1 Then
                                    ' The fixed transfer id 1006 replaces credit days of 0 as well
                                    ' as negative ones, whereas ids 20 and 2006 replace only
                                    ' negative values.
                                    If Dane.khKredytDni <= 0 Then
                                        Dane.khKredytDni = DefDni
                                    End If
                                End If
                            Case 2005
                                ' Ids 2005 and 2006 set cash or transfer only when
                                ' IKT_SprawdzParametr returns True for the row and PoleDB.
                                If IKT_SprawdzParametr(DTLocal, row, PoleDB) = True Then
                                    Dane.khFormaPlatnosci = "gotówka"
                                    Dane.khGotowka = True
                                    Dane.khKredyt = False
                                End If
                            Case 2006
                                If IKT_SprawdzParametr(DTLocal, row, PoleDB) = True Then
                                    Dane.khFormaPlatnosci = "przelew"
                                    Dane.khGotowka = False
                                    Dane.khKredyt = True
                                    If DefDni >= -1 Then
                                        If Dane.khKredytDni < 0 Then
                                            Dane.khKredytDni = DefDni
                                        End If
                                    End If
                                End If
                            Case 21
                                wDec = 0
                                ' Credit days accept only whole non-negative numbers: 14 is taken,
                                ' while 14.5 or -3 are ignored.
                                If IsDBNull(row(PoleDB)) = False AndAlso IKT_DBIsnumeric(row(PoleDB), wDec) = True AndAlso wDec = Int(wDec) AndAlso wDec >= 0 Then
                                    Dane.khKredytDni = Convert.ToInt32(Int(wDec))
                                End If
                            Case 22
                                ' A Boolean cell is used directly. Otherwise T, Y, +, TRUE or TAK
                                ' in any letter case mean True and any other text means False,
                                ' with no trimming, so " T" gives False. A null cell leaves the
                                ' flag unchanged.
                                cPole = cPole.ToUpper
                                If IsDBNull(row(PoleDB)) = False Then
                                    If TypeOf row(PoleDB) Is Boolean Then
                                        Dane.khFirmaUE = CBool(row(PoleDB))
                                    ElseIf cPole = "T" OrElse cPole = "Y" OrElse cPole = "+" OrElse cPole = "TRUE" OrElse cPole = "TAK" Then
                                        Dane.khFirmaUE = True
                                    Else
                                        Dane.khFirmaUE = False
                                    End If
                                End If
                            Case 23
                                Dane.khKontoNr = Left(cPole.Trim, 50)
                            Case 24
                                Dane.khKontoBank = Left(cPole.Trim, 255)
                            Case 25
                                Dane.khWojewodztwo = Left(cPole.Trim, 50)
                            Case 26
                                Dane.khPESEL = Left(cPole.Trim, 11)
                            Case 27
                                Dane.khKorNazwa = Left(cPole.Trim, 50)
                            Case 28
                                Dane.khKorMiasto = Left(cPole.Trim, 40)
                            Case 29
                                Dane.khKorKodP = Left(cPole.Trim, 8)
                            Case 30
                                Dane.khKorAdres = Left(cPole.Trim, 50)
                            Case 31
                                Dane.khDstNazwa = Left(cPole.Trim, 50)
                            Case 32
                                Dane.khDstMiasto = Left(cPole.Trim, 40)
                            Case 33
                                Dane.khDstKodP = Left(cPole.Trim, 8)
                            Case 34
                                Dane.khDstAdres = Left(cPole.Trim, 50)
                            Case 35
                                Dane.khCenaSp = Left(cPole.Trim, 50)
                            Case 36
                                Dane.khRabat = Left(cPole.Trim, 50)
                            Case 37
                                Dane.khOpiekunKh = Left(cPole.Trim, 50)
                            Case 38
                                Dane.khUwagi = Left(cPole.Trim, 255)
                            Case 39
                                Dane.khOpisDokum = Left(cPole.Trim, 255)
                            Case 40
                                ' Unlike ids 10, 13 and 19, each id 40 mapping adds an entry even
                                ' when the value is empty.
                                Dane.khKontoNrDod.Add(Left(cPole.Trim, 50))
                            Case 41
                                ' Id 41 appends to the name built so far after a space, still
                                ' capped at 50 characters, so its result depends on coming after
                                ' the name mapping.
                                Dane.khNazwa = Left(Dane.khNazwa + " " + cPole.Trim, 50)
                            Case 42
                                ' Id 42 builds the full name from the short name plus this value,
                                ' not from an earlier full name.
                                Dane.khNazwaPelna = Left(Dane.khNazwa + " " + cPole.Trim, 255)
                            Case 43
                                wDec = 0

                                ' The credit limit accepts any non-negative decimal, including
                                ' zero and fractions, unlike the whole-number day fields.
                                If IsDBNull(row(PoleDB)) = False AndAlso IKT_DBIsnumeric(row(PoleDB), wDec) = True AndAlso wDec >= 0 Then
                                    Dane.khMaxKredytKwota = wDec
                                End If
                            Case 44
                                Dane.khUwagi = Left(Dane.khUwagi + " " + cPole.Trim, 255)
                            Case 45
                                wDec = 0
                                If IsDBNull(row(PoleDB)) = False AndAlso IKT_DBIsnumeric(row(PoleDB), wDec) = True AndAlso wDec = Int(wDec) AndAlso wDec >= 0 Then
                                    Dane.khMaxKredytDniSpoznienia = Convert.ToInt32(Int(wDec))
                                End If
                            Case 46
                                Dane.khAdresNumerDomu = Left(cPole.Trim, 10)
                            Case 47
                                Dane.khAdresNumerLokalu = Left(cPole.Trim, 10)
                            Case 48
                                Dane.khTelefonNazwa = Left(cPole.Trim, 35)
                            Case 201
                                Dane.khPole1 = Left(cPole.Trim, 50)
                            Case 202
                                Dane.khPole2 = Left(cPole.Trim, 50)
                            Case 203
                                Dane.khPole3 = Left(cPole.Trim, 50)
                            Case 204
                                Dane.khPole4 = Left(cPole.Trim, 50)
                            Case 205
                                Dane.khPole5 = Left(cPole.Trim, 50)
                            Case 206
                                Dane.khPole6 = Left(cPole.Trim, 50)
                            Case 207
                                Dane.khPole7 = Left(cPole.Trim, 50)
                            Case 208
                                Dane.khPole8 = Left(cPole.Trim, 50)
                        End Select
                    Next

                    ' Defaults are filled only for a full import; in correction mode, unmapped
                    ' fields stay as they were created.
                    If TylkoPoprawaSfera = False Then
                        If String.IsNullOrEmpty(Dane.khNazwaPelna) = True Then
                            Dane.khNazwaPelna = Dane.khNazwa
                        End If
                        ' With no payment form mapped, a DefDni of 0 or more gives credit with
                        ' DefDni days, and a negative DefDni gives cash with 0 days.
                        If Dane.khKredyt = False AndAlso Dane.khGotowka = False Then
                            If DefDni >= 0 Then
                                Dane.khGotowka = False
                                Dane.khKredyt = True
                                Dane.khKredytDni = DefDni
                            Else
                                Dane.khGotowka = True
                                Dane.khKredyt = False
                                Dane.khKredytDni = 0
                            End If
                        End If
                        If Dane.khRodzaj = -1 Then Dane.khRodzaj = 0
                        ' Credit days that are still negative become DefDni, or 0 when DefDni is
                        ' negative. For example, with DefDni = -1 and id 20 set to "przelew", the
                        ' mapping stage sets still-negative days to -1, and this step turns them
                        ' into 0.
                        If Dane.khKredyt = True AndAlso Dane.khKredytDni < 0 Then
                            If DefDni >= 0 Then
                                Dane.khKredytDni = DefDni
                            Else
                                Dane.khKredytDni = 0
                            End If
                        End If
                    End If

                    ' Correction mode needs only a symbol. A full import also needs a name and a
                    ' khRodzaj above -1, and the step above already turned -1 into 0.
                    If (TylkoPoprawaSfera = True AndAlso String.IsNullOrEmpty(Dane.khSymbol) = False) OrElse (Dane.khRodzaj > -1 AndAlso String.IsNullOrEmpty(Dane.khSymbol) = False AndAlso String.IsNullOrEmpty(Dane.khNazwa) = False) Then
                        ListaDanych.Add(Dane)
                    Else
                        LogResult("Bład importu kontrahenta: " + Dane.khSymbol + " / " + Dane.khNazwa + " brak wymaganych danych" + NewLine(1))
                        Err = True
                    End If

                    ' The EU check needs both country and NIP, and it runs after validation, so it
                    ' also processes rejected records.
                    If String.IsNullOrEmpty(Dane.khPanstwo) = False AndAlso String.IsNullOrEmpty(Dane.khNIP) = False Then
                        Dim rez As Wspolne_RALSAZA.SlownikRezultat = Wspolne_RALSAZA.PodajGTSlownik(Dane.khPanstwo, Wspolne_RALSAZA.EnumSlownikGT.Panstwo, MyConn)
                        ' A country found in the GT dictionary with AtribBool set, whose AtribStr
                        ' prefix starts the NIP, marks the firm as EU and splits the prefix off:
                        ' prefix "DE" and NIP "DE123456789" give "DE 123456789". The match is
                        ' case-sensitive. An exception here is caught below after the record has
                        ' already been added to ListaDanych.
                        If rez.ID > 0 AndAlso rez.AtribBool = True AndAlso Dane.khNIP.Length > 3 AndAlso String.Compare(rez.AtribStr.Trim, Dane.khNIP.Substring(0, rez.AtribStr.Trim.Length)) = 0 Then
                            Dane.khFirmaUE = True
                            Dane.khPrefixUE = rez.AtribStr.Trim
                            Dane.khNIP = rez.AtribStr.Trim + " " + Dane.khNIP.Substring(rez.AtribStr.Trim.Length).Trim
                        End If
                    End If

                End If
            Catch ex As Exception
                LogResult("Błąd importu kontrahenta. Opis Błędu: " + ex.Message + NewLine(1))
                Err = True
            End Try
            ' Progress is computed as in the stock import and stays within 0 to 50 percent.
            If DTLocal.Rows.Count = 1 Then proc = 50 Else proc = Int(CDbl(i) / CDbl(EofRows - 1) * 50)
            If proc > 50 Then proc = 50
            ProgressBar.Value = proc
            LogProcent(proc)
        Next

        If Przerwij = True Then
            Ret = False
        Else
            ilePozycji = ListaDanych.Count

            LogResult("Wczytano kontrahentów: " + ilePozycji.ToString("### ### ##0") + NewLine(1))

            If Err = True Then
                ' As with stock, a No answer, which is the default button, cancels the write after
                ' any row error.
                If MsgBox("Wystąpiły błędy przy wczytywaniu danych. Kontynuować " + If(Sfera = True, "przesłanie kontrahentów do Subiekta", "toworzenie pliku EPP") + " ?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, MsgBoxStyle), "Pytanie co dalej") = MsgBoxResult.No Then Ret = False
            End If

            If Ret = True Then
                ' The Sfera writer also gets MyConn and TylkoPoprawaSfera, while the EPP writer
                ' receives only the file name and the list.
                If Sfera = True Then
                    LogResult("Przesyłam kontrahentów do Subiekta GT" + NewLine(1))
                    IKT_Zapisz_KontrahenciSfera(oSGT, oNav, CzyNavireo, ListaDanych, MyConn, TylkoPoprawaSfera)
                Else
                    LogResult("Zapisuję listę kontrahentów do pliku EPP: " + PlikEPP + NewLine(1))
                    IKT_Zapisz_KontrahenciEPP(PlikEPP, ListaDanych)
                End If
            End If
        End If


        ' As with stock, the result shows only cancellation or the user's refusal, not the outcome
        ' of the write.
        Return Ret

    End Function

#End Region

#End Region

End Class
