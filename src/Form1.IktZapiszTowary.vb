' Reads product rows from a source DataTable and turns them into a list of product records, then
' either sends the list through the Sfera objects or writes it to an EPP file; a smaller routine
' writes a settlements EPP file. Each source row is read through the shared mapping table
' DtIktMapowania, whose rows pair a source column (PoleDB) with a target field code (IdPolaGT) and
' an optional parameter. Records are defaulted, validated and collected, with progress and cancel
' checks on each row. Saving runs only after the whole table has been read, and only if the read
' was not cancelled and the user agreed to go on after any row errors.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the settlements EPP file for the entity row picked in cmb_ikt_pdm and logs the
    ''' outcome; any exception, including a bad combo index, is logged and turned into a False
    ''' result.
    ''' </summary>
    Private Function IKT_Zapisz_RozrachunkiEPP(ByVal PlikEPP As String, ByVal DtTblEPP As DataTable, ByVal DtTblKh As DataTable, ByVal MyConn As System.Data.SqlClient.SqlConnection) As Boolean

        Dim Sukces As Boolean = True
        Try

            Sukces = ZapiszEPPRozrachunkowe(PlikEPP, DtTblEPP, DtTblKh, 2, podmioty.Rows(Me.cmb_ikt_pdm.SelectedIndex), Nothing, MyConn, Nothing)
            If Sukces Then
                LogResult("Zapisano plik poprawnie" & NewLine(1))
            End If
        Catch ex As Exception

            LogResult("Wystąpił bład zapisu pliku EPP. Opis błędu: " & ex.Message & NewLine(1))
            Sukces = False
        End Try
        IKT_Zapisz_RozrachunkiEPP = Sukces

        Return Sukces

    End Function

    ''' <summary>
    ''' Reads DTLocal into CImportTowary records and saves them through Sfera or to PlikEPP. In
    ''' correction-only mode (TylkoPoprawaSfera) defaults are skipped and a record needs only the
    ''' key field of the chosen sync type. Returns False when cancelled or when the user declines to
    ''' continue after errors.
    ''' </summary>
    Private Function IKT_ZapiszTowary(ByVal PlikEPP As String, ByVal Sfera As Boolean, ByVal DTLocal As DataTable, ByVal Wybrane As Boolean, ByVal MyConn As System.Data.SqlClient.SqlConnection, ByVal oSGT As InsERT.Subiekt, ByVal oNav As InsERT.Navireo, ByVal CzyNavireo As Boolean, ByVal DefTwJm As String, ByVal DefVatSym As String, ByVal DefVatPrc As Decimal, ByVal TylkoPoprawaSfera As Boolean, ByVal LWersjaGT As Integer) As Boolean
        Dim Sukces As Boolean = True

        Dim ListaTowary As New List(Of CImportTowary)

        Dim DtRow As DataRow
        Dim DBpole As String
        Dim Wartosc As String
        Dim Wart_dec As Decimal

        Dim Towar As CImportTowary
        Dim i As Integer

        Dim IloscWierszy As Integer
        Dim wiersze As Integer
        Dim IdPolaGT As Integer
        Dim ParametrPola As String

        Dim CzyBledyImportu As Boolean = False
        Dim MyKodAlt As Integer
        Dim BrakBlednychDanych As String
        Dim CzyPrzerwano As Boolean = False

        ProgressBar.Visible = True
        ProgressBar.Value = 0
        ' Counter for generated symbols (code 1001), shared across all rows so each generated
        ' symbol gets a new number.
        MyKodAlt = 1

        ' The sync type picks the key field for correction mode and the text of error messages,
        ' and is passed on to the Sfera save.
        Dim RodzajSynchro As Integer = cmbM_ikt_SynchKhTw.WybraneId
        If String.IsNullOrEmpty(DefTwJm) Then
            DefTwJm = "szt."
        End If
        ' With no default VAT symbol given, the percentage is forced to 23 as well, so an incoming
        ' DefVatPrc is ignored.
        If String.IsNullOrEmpty(DefVatSym) Then
            DefVatSym = "23"
            DefVatPrc = 23
        End If
        LogProcent(0)

        LogResult("Wczytanie danych towarów z zewnętrznego źródła" & NewLine(1))
        Me.Refresh()
        Application.DoEvents()
        ' Without a WybierzRekord column there is nothing to filter on, so every row is imported.
        If Wybrane Then
            If Not IKT_CzyJestPoleDT(DTLocal, "WybierzRekord") Then Wybrane = False
        End If
        ProgressBar.Value = 3
        LogProcent(3)
        MainStatusStrip.Refresh()
        Application.DoEvents()
        IloscWierszy = DTLocal.Rows.Count
        ' Keeps the divisor IloscWierszy - 1 in the progress formula from being zero for a single
        ' row.
        If IloscWierszy = 1 Then IloscWierszy += 1
        For wiersze = 0 To DTLocal.Rows.Count - 1
            ' True for rows 0, 5, 10, …, so the UI is pumped every fifth row; this is also when a
            ' click that sets the cancel flag gets handled.
            If wiersze / 5 = Int(wiersze / 5) Then
                Application.DoEvents()
            End If
            ' Cancelling stops reading at once; CzyPrzerwano then skips the save step completely.
            If _cancelState.Przerwij = True Then
                LogResult(NewLine(1) & NewLine(1) & "!!! PRZERWANO !!!")
                CzyPrzerwano = True
                Exit For
            End If
            Try
                DtRow = DTLocal.Rows(wiersze)
                ' In selection mode only rows whose WybierzRekord is non-null and True are read;
                ' otherwise every row is.
                If (Wybrane AndAlso Not IsDBNull(DtRow.Item("WybierzRekord")) AndAlso DtRow.Item("WybierzRekord")) OrElse Not Wybrane Then
                    Towar = New CImportTowary
                    ' Mapping rows are applied in table order, so a later mapping for the same
                    ' field overwrites an earlier one, and codes 34/35 append to what earlier
                    ' mappings set.
                    For Each MyDtRow As DataRow In DtIktMapowania.Rows
                        DBpole = CStr(MyDtRow.Item("PoleDB"))
                        IdPolaGT = CInt(MyDtRow.Item("IdPolaGT"))
                        ParametrPola = CStr(If(IsDBNull(MyDtRow.Item("Parametr")), "", MyDtRow.Item("Parametr")))
                        Wartosc = ""

                        ' Codes 1001–3000 do not read the source row: for them DBpole holds a
                        ' literal or a name handed to IKT_SprawdzParametr. For all other codes the
                        ' column must exist, or the row fails with an exception.
                        If IdPolaGT < 1000 OrElse IdPolaGT > 3000 Then
                            If Not IsDBNull(DtRow.Item(DBpole)) AndAlso Not String.IsNullOrEmpty(DtRow.Item(DBpole).ToString) Then
                                Wartosc = DtRow.Item(DBpole).ToString
                            End If
                        End If
                        Select Case IdPolaGT
                            Case 1001
                                ' Generated symbol is the DBpole prefix plus a five-digit counter,
                                ' e.g. prefix "tw" with counter 7 gives "TW00007".
                                Towar.twSymbol = DBpole & MyKodAlt.ToString("00000")
                                Towar.twSymbol = Towar.twSymbol.ToUpper
                                Towar.twSymbolOrg = Towar.twSymbol
                                MyKodAlt += 1
                            Case 2002
                                ' Codes 2002–2005 set the kind to 1, 8, 2 or 4 only when the
                                ' parameter check passes; if several pass, the last mapping wins.
                                If IKT_SprawdzParametr(DTLocal, DtRow, DBpole) Then
                                    Towar.twRodzaj = 1
                                End If
                            Case 2003
                                If IKT_SprawdzParametr(DTLocal, DtRow, DBpole) Then
                                    Towar.twRodzaj = 8
                                End If
                            Case 2004
                                If IKT_SprawdzParametr(DTLocal, DtRow, DBpole) Then
                                    Towar.twRodzaj = 2
                                End If
                            Case 2005
                                If IKT_SprawdzParametr(DTLocal, DtRow, DBpole) Then
                                    Towar.twRodzaj = 4
                                End If
                            Case 1
                                If Not String.IsNullOrEmpty(Wartosc) Then
                                    ' The uppercased source symbol is kept as twSymbolOrg, while
                                    ' twSymbol is made unique against the records already
                                    ' collected. An empty value leaves any symbol from code 1001
                                    ' in place.
                                    Towar.twSymbolOrg = Wartosc.Trim.ToUpper
                                    Towar.twSymbol = UnikatowySymbolTowaruDlugi(ListaTowary, Towar.twSymbolOrg)
                                End If
                            Case 2
                                Towar.twNazwa = Strings.Left(Wartosc.Trim, 50)
                            Case 3
                                Towar.twOpis = Strings.Left(Wartosc.Trim, 255)
                            Case 4
                                Towar.twJM = Strings.Left(Wartosc.Trim, 10)
                            Case 1004
                                ' Codes 1004 and 1005 take the unit or VAT symbol from the mapping
                                ' text itself, not from the row.
                                Towar.twJM = Strings.Left(DBpole.Trim, 10)
                            Case 5
                                ' A percent sign is dropped, so "23%" becomes "23".
                                Towar.twStVatSymbol = Strings.Left(Wartosc.Trim.Replace("%", ""), 10)
                            Case 1005
                                Towar.twStVatSymbol = Strings.Left(DBpole.Trim.Replace("%", ""), 10)
                            Case 6
                                Wart_dec = 0
                                ' Uses the raw cell instead of Wartosc, removing "%" and spaces
                                ' and turning "." into ",", e.g. "8.5 %" becomes "8,5" before the
                                ' numeric check.
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole).ToString.Replace("%", "").Replace(" ", "").Replace(".", ","), Wart_dec) Then
                                    Towar.twStVat = Wart_dec
                                End If
                            Case 7
                                Towar.twKodKreskPodst = Strings.Left(Wartosc.Trim, 20)
                            Case 8
                                If Not String.IsNullOrEmpty(Wartosc) Then
                                    Towar.twKodKreskDodatk.Add(Strings.Left(Wartosc.Trim, 20))
                                End If
                            Case 9
                                Towar.twNazwaUF = Strings.Left(Wartosc.Trim, 50)
                            Case 10
                                ' The -1 start plus the whole-number test mean 12 or 12.0 is
                                ' stored as PLU, while 12.5 or unparsable text leaves twPLU
                                ' unchanged.
                                Wart_dec = -1
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec = Int(Wart_dec) Then
                                    Towar.twPLU = CInt(Int(Wart_dec))
                                End If
                            Case 11
                                Towar.twSymboltwUDostawcy = Strings.Left(Wartosc.Trim, 20)
                            Case 12
                                Towar.twSymbolDostawcy = Strings.Left(Wartosc.Trim, 20)
                            Case 13
                                Towar.twSymbolProducenta = Strings.Left(Wartosc.Trim, 20)
                            Case 14
                                Towar.twSymbolSWW = Strings.Left(Wartosc.Trim, 20)
                            Case 15
                                Towar.twSymbolPKWiU = Strings.Left(Wartosc.Trim, 20)
                            Case 16
                                Wart_dec = -1
                                ' Minimum stock, weight and volume (and codes 31–33) accept only
                                ' values of zero or more; anything else leaves the field as it
                                ' was.
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec >= 0 Then
                                    Towar.twStanMin = Wart_dec
                                End If
                            Case 17
                                Wart_dec = -1
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec >= 0 Then
                                    Towar.twMasa = Wart_dec
                                End If
                            Case 18
                                Wart_dec = -1
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec >= 0 Then
                                    Towar.twObjetosc = Wart_dec
                                End If
                            Case 19
                                Towar.twGrupa = Strings.Left(Wartosc.Trim, 50)
                            Case 20
                                If Not String.IsNullOrEmpty(Wartosc) Then
                                    Towar.twCecha.Add(Strings.Left(Wartosc.Trim, 50))
                                End If
                            Case 21
                                Towar.twUwagi = Strings.Left(Wartosc.Trim, 255)
                            Case 22
                                ' Only a positive price is stored.
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec > 0 Then
                                    Towar.twCenaKart = Wart_dec
                                End If
                            Case 23
                                If Wartosc.Trim.Length > 0 Then
                                    ' Maximum CN code length depends on LWersjaGT: 8 below 6300,
                                    ' 10 from 6300 to 6699, 20 from 6700 up; e.g. 6500 keeps 10
                                    ' characters.
                                    Towar.twKodCN = Strings.Left(Wartosc.Trim, If(LWersjaGT >= 6300, If(LWersjaGT >= 6700, 20, 10), 8))
                                End If
                            Case 24
                                Towar.twKodKrajuPochodzenia = Strings.Left(Wartosc.Trim, 100)
                            Case 25
                                Towar.twWWW = Strings.Left(Wartosc.Trim, 255)
                            Case 26
                                ' Yes/no flag: a Boolean column is used as is; otherwise T, Y, +,
                                ' TRUE or TAK (any case) mean True and any other text, including
                                ' empty, means False. A DBNull cell leaves the field untouched.
                                Wartosc = Wartosc.ToUpper()
                                If Not IsDBNull(DtRow.Item(DBpole)) Then
                                    If TypeOf DtRow.Item(DBpole) Is Boolean Then
                                        Towar.twMPP = CBool(DtRow.Item(DBpole))
                                    ElseIf Wartosc = "T" OrElse Wartosc = "Y" OrElse Wartosc = "+" OrElse Wartosc = "TRUE" OrElse Wartosc = "TAK" Then
                                        Towar.twMPP = True
                                    Else
                                        Towar.twMPP = False
                                    End If
                                End If
                            Case 27
                                Wart_dec = -1
                                ' JPK group must be a number from 0 to 13, otherwise 0 is stored;
                                ' CInt rounds fractions, e.g. 2.6 becomes 3.
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec >= 0 AndAlso Wart_dec <= 13 Then
                                    Towar.twGrJPK = CInt(Wart_dec)
                                Else
                                    Towar.twGrJPK = 0
                                End If
                            Case 28
                                Wartosc = Wartosc.ToUpper()
                                If Not IsDBNull(DtRow.Item(DBpole)) Then
                                    If TypeOf DtRow.Item(DBpole) Is Boolean Then
                                        Towar.twSpInternetowa = CBool(DtRow.Item(DBpole))
                                    ElseIf Wartosc = "T" OrElse Wartosc = "Y" OrElse Wartosc = "+" OrElse Wartosc = "TRUE" OrElse Wartosc = "TAK" Then
                                        Towar.twSpInternetowa = True
                                    Else
                                        Towar.twSpInternetowa = False
                                    End If
                                End If
                            Case 29
                                Wartosc = Wartosc.ToUpper()
                                If Not IsDBNull(DtRow.Item(DBpole)) Then
                                    If TypeOf DtRow.Item(DBpole) Is Boolean Then
                                        Towar.twSpAukcyjna = CBool(DtRow.Item(DBpole))
                                    ElseIf Wartosc = "T" OrElse Wartosc = "Y" OrElse Wartosc = "+" OrElse Wartosc = "TRUE" OrElse Wartosc = "TAK" Then
                                        Towar.twSpAukcyjna = True
                                    Else
                                        Towar.twSpAukcyjna = False
                                    End If
                                End If
                            Case 30
                                Wartosc = Wartosc.ToUpper()
                                If Not IsDBNull(DtRow.Item(DBpole)) Then
                                    If TypeOf DtRow.Item(DBpole) Is Boolean Then
                                        Towar.twSpMobilny = CBool(DtRow.Item(DBpole))
                                    ElseIf Wartosc = "T" OrElse Wartosc = "Y" OrElse Wartosc = "+" OrElse Wartosc = "TRUE" OrElse Wartosc = "TAK" Then
                                        Towar.twSpMobilny = True
                                    Else
                                        Towar.twSpMobilny = False
                                    End If
                                End If
                            Case 31
                                Wart_dec = -1
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec >= 0 Then
                                    Towar.twVenWys = Wart_dec
                                End If
                            Case 32
                                Wart_dec = -1
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec >= 0 Then
                                    Towar.twVenSze = Wart_dec
                                End If
                            Case 33
                                Wart_dec = -1
                                If Not IsDBNull(DtRow.Item(DBpole)) AndAlso IKT_DBIsnumeric(DtRow.Item(DBpole), Wart_dec) AndAlso Wart_dec >= 0 Then
                                    Towar.twVenGle = Wart_dec
                                End If
                            Case 34
                                ' Appends to the name built so far with a space, e.g. "Bolt" plus
                                ' "M6" gives "Bolt M6", cut to 50 characters; with no earlier name
                                ' the result starts with a space.
                                Towar.twNazwa = Strings.Left(Towar.twNazwa & " " & Wartosc.Trim, 50)
                            Case 35
                                Towar.twOpis = Strings.Left(Towar.twOpis & " " & Wartosc.Trim, 255)
                            Case 201
                                Towar.twPole1 = Strings.Left(Wartosc.Trim, 50)
                            Case 202
                                Towar.twPole2 = Strings.Left(Wartosc.Trim, 50)
                            Case 203
                                Towar.twPole3 = Strings.Left(Wartosc.Trim, 50)
                            Case 204
                                Towar.twPole4 = Strings.Left(Wartosc.Trim, 50)
                            Case 205
                                Towar.twPole5 = Strings.Left(Wartosc.Trim, 50)
                            Case 206
                                Towar.twPole6 = Strings.Left(Wartosc.Trim, 50)
                            Case 207
                                Towar.twPole7 = Strings.Left(Wartosc.Trim, 50)
                            Case 208
                                Towar.twPole8 = Strings.Left(Wartosc.Trim, 50)

                            Case 3001
                                ' Parametr is a folder joined with the file name from the row;
                                ' without a folder or a file name the photo path is cleared.
                                If String.IsNullOrEmpty(ParametrPola) OrElse String.IsNullOrEmpty(Wartosc.Trim) Then
                                    Towar.twZdjeciePodstFl = ""
                                Else
                                    Towar.twZdjeciePodstFl = Strings.Left(Path.Combine(ParametrPola, Wartosc.Trim), 250)
                                End If
                            Case 3002
                                If String.IsNullOrEmpty(ParametrPola) OrElse String.IsNullOrEmpty(Wartosc.Trim) Then
                                    ' An empty entry is still added, so the extra-photo list has
                                    ' one entry per 3002 mapping.
                                    Towar.twZdjeciaDodFl.Add("")
                                Else
                                    Towar.twZdjeciaDodFl.Add(Strings.Left(Path.Combine(ParametrPola, Wartosc.Trim), 250))
                                End If
                            Case Else

                                ' Codes 101–110 map to price slots 1–10 with the flag True; codes
                                ' 151–160 map to the same slots with the flag False.
                                If IdPolaGT > 100 AndAlso IdPolaGT <= 110 AndAlso Not IsDBNull(DtRow.Item(DBpole)) Then 'Cena Detaliczna
                                    IKT_DodajCene(Towar, IdPolaGT - 100, DBpole, DtRow, True)
                                End If
                                If IdPolaGT > 150 AndAlso IdPolaGT <= 160 AndAlso Not IsDBNull(DtRow.Item(DBpole)) Then
                                    IKT_DodajCene(Towar, IdPolaGT - 150, DBpole, DtRow, False)
                                End If
                        End Select
                    Next
                    ' Correction mode leaves unit, VAT and kind as read, so values that were not
                    ' supplied are not overwritten by defaults.
                    If Not TylkoPoprawaSfera Then
                        If String.IsNullOrEmpty(Towar.twJM) Then
                            Towar.twJM = DefTwJm
                        End If
                        ' Passes the current rate and symbol in both the input and output
                        ' positions, so the lookup may update them in place.
                        ZnajdzStawkeVAT(Towar.twStVat, Towar.twStVatSymbol, Towar.twStVat, Towar.twStVatSymbol)
                        ' A rate below -10 counts as missing; then the default rate and symbol (23
                        ' when none was given) are used.
                        If String.IsNullOrEmpty(Towar.twStVatSymbol) OrElse Towar.twStVat < -10 Then
                            Towar.twStVat = DefVatPrc
                            Towar.twStVatSymbol = DefVatSym
                        End If
                        If Towar.twRodzaj < 0 Then
                            Towar.twRodzaj = 1
                        End If
                    End If
                    ' AndAlso binds tighter than OrElse: a correction-mode record needs only its
                    ' sync key, while any other record needs a positive kind, symbol, name, unit
                    ' and either a rate above -10 or a VAT symbol.
                    If (TylkoPoprawaSfera AndAlso SprawdzWymaganePolePoprawTwSfera(Towar, RodzajSynchro)) OrElse _
                        Towar.twRodzaj > 0 AndAlso Not String.IsNullOrEmpty(Towar.twSymbol) AndAlso Not String.IsNullOrEmpty(Towar.twNazwa) AndAlso Not String.IsNullOrEmpty(Towar.twJM) AndAlso (Towar.twStVat > -10 OrElse Not String.IsNullOrEmpty(Towar.twStVatSymbol)) Then

                        ListaTowary.Add(Towar)

                    Else
                        ' Correction-mode errors list the key fields of the sync type so the
                        ' rejected row can be found.
                        If TylkoPoprawaSfera Then
                            BrakBlednychDanych = "Bład importu towaru: "
                            Select Case RodzajSynchro
                                Case 1
                                    BrakBlednychDanych = BrakBlednychDanych & Towar.twSymbol
                                Case 2
                                    BrakBlednychDanych = BrakBlednychDanych & "Symbol: " & Towar.twSymbol & " Symbol Dostawcy: " & Towar.twSymboltwUDostawcy
                                Case 3
                                    BrakBlednychDanych = BrakBlednychDanych & "Symbol: " & Towar.twSymbol & " EAN: " & Towar.twKodKreskPodst
                            End Select
                            LogResult(BrakBlednychDanych & " / " & Towar.twNazwa & " brak wymaganych danych" & NewLine(1))
                        Else
                            ' When both symbol and name are blank, the message adds that the
                            ' source row was probably empty.
                            LogResult("Bład importu towaru: " & Towar.twSymbol & " / " & Towar.twNazwa & " brak wymaganych danych" & If(String.IsNullOrEmpty(Towar.twSymbol.Trim) AndAlso String.IsNullOrEmpty(Towar.twNazwa.Trim), " => Prawdopodobnie pusty wiersz źródłowy, a nie błąd.", "") & NewLine(1))
                        End If
                        CzyBledyImportu = True
                    End If
                End If
            Catch ex As Exception
                ' Any failure while mapping a row (missing column, bad conversion) is logged and
                ' that row is skipped; reading goes on with the next row.
                LogResult("Bład importu towaru. Opis Błędu: " & ex.Message & NewLine(1))
                CzyBledyImportu = True

            End Try
            ' Reading fills only the first half of the bar: e.g. 11 rows give IloscWierszy 11, row
            ' 5 gives 5/10*50 = 25 and the last row gives 50.
            If DTLocal.Rows.Count = 1 Then
                i = 50
            Else
                i = CInt(Int(wiersze / (IloscWierszy - 1) * 50))
            End If
            If i > 50 Then
                i = 50
            End If
            ProgressBar.Value = i
            LogProcent(i)
        Next

        ' A cancelled read returns False and saves nothing, not even the rows already collected.
        If CzyPrzerwano Then
            Sukces = False
        Else
            LogResult("Wczytano towarów: " & ListaTowary.Count.ToString("### ### ##0") & NewLine(1))
            If CzyBledyImportu Then

                ' With row errors the user is asked whether to go on, with No as the default
                ' button; No returns False and nothing is saved.
                If MsgBox("Wystąpiły błędy przy wczytywaniu danych. Kontynuować " & If(Sfera, "przesłanie towarów do Subiekta", "toworzenie pliku EPP") & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Pytanie co dalej") = MsgBoxResult.No Then
                    Sukces = False
                End If
            End If
            If Sukces Then

                ' Sfera chooses the target: Sfera objects with the sync type and correction flag,
                ' or an EPP file with the list alone.
                If Sfera Then
                    LogResult("Przesyłam towary do Subiekta GT" & NewLine(1))
                    IKT_Zapisz_TowarySfera(oSGT, oNav, CzyNavireo, ListaTowary, MyConn, TylkoPoprawaSfera, LWersjaGT, RodzajSynchro)
                Else
                    LogResult("Zapisuję listę towarów do pliku EPP: " & PlikEPP & NewLine(1))
                    IKT_Zapisz_TowaryEPP(PlikEPP, ListaTowary)
                End If
            End If
        End If

        IKT_ZapiszTowary = Sukces
    End Function

    ''' <summary>
    ''' True when the key field of the sync type is filled: 1 symbol, 2 supplier's product symbol, 3
    ''' main barcode; any other sync type gives False, because pustepole stays True.
    ''' </summary>
    Private Function SprawdzWymaganePolePoprawTwSfera(ByVal LPoz As CImportTowary, ByVal RodzajSynchronizacji As Integer) As Boolean
        Dim pustepole As Boolean = True
        Select Case RodzajSynchronizacji
            Case 1
                pustepole = String.IsNullOrEmpty(LPoz.twSymbol)
            Case 2
                pustepole = String.IsNullOrEmpty(LPoz.twSymboltwUDostawcy)
            Case 3
                pustepole = String.IsNullOrEmpty(LPoz.twKodKreskPodst)
        End Select
        SprawdzWymaganePolePoprawTwSfera = Not pustepole
    End Function

End Class
