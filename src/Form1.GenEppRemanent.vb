' Writes a stock-count document for one warehouse and date to a text file with a header,
' [NAGLOWEK] and [ZAWARTOSC] sections. The rows come either from a SQL query of stock remaining at
' that date or from a table and connection supplied by the caller. Rows may be split into several
' numbered documents of at most RemanentPodziel lines each. A goods section is appended unless
' EppCentrala is set. The connection is closed, and the progress bar hidden, only when this
' function opened the connection itself.
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Text
Imports System.Data.SqlTypes
Imports CynoZa.JR.Utils.GUI.Forms.FlexibleMessageBox
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports CynoZa.JR.Utils.GUI.Forms


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' pw picks the query shape and the "PW"/"RW" document code. PWZewnetrzne skips the overwrite
    ''' prompt and the query, uses TabelaZewn and MyConnExt, and leaves both to the caller. Returns
    ''' False on a declined overwrite, a failed query, a failed header or a write error.
    ''' </summary>
    Private Function genepp_remanent(ByVal rw_podmiot As DataRow, ByVal rw_magazyn As DataRow, ByVal filename As String, ByVal pw As Boolean, ByVal data_remanentu As Date, Optional ByVal PWZewnetrzne As Boolean = False, Optional ByVal RemanentPodziel As Integer = 0, Optional ByVal EppCentrala As Boolean = False, Optional ByRef TabelaZewn As DataTable = Nothing, Optional ByVal MyConnExt As SqlConnection = Nothing) As Boolean
        ' Still 0 when first copied into p42; each document header later recomputes it as the
        ' gross total of that document's rows.
        Dim PozycjeVat As Decimal
        Dim TblPozycje As New DataTable
        Dim MyConn As SqlClient.SqlConnection
        Dim zapisOK As Boolean = True
        ProgressBar.Visible = True
        ProgressBar.Value = 0
        ' Only interactive calls ask before overwriting; answering No returns before any
        ' connection is opened.
        If PWZewnetrzne = False Then
            If IO.File.Exists(filename) Then
                If FlexibleMessageBox.Show("Podany plik: " & filename & " istnieje.<cr><c><b>Czy go nadpisać ?</b>", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Return False
                End If
            End If
        End If


        If PWZewnetrzne = True Then
            TblPozycje = TabelaZewn
            MyConn = MyConnExt
        Else
            ' The connection is opened here and therefore owned by this call; every later return
            ' in non-external mode closes and disposes it.
            MyConn = NewSqlConn(rw_podmiot.Item("pd_licEmail").ToString.Trim, -1)
            Dim sql As String = "SET LANGUAGE ENGLISH " & NewLine(1)
            ' One row per receipt movement that still has stock at the date. Quantity is the
            ' received amount minus the sum of linked outgoing movements (mr_doId) dated on or
            ' before the date. Example: 10 received, with 4 and 3 issued, gives 3, and wartosc =
            ' fnInsMul(3, cena, 2).
            If pw = True Then
                sql &= "SELECT t.tw_id, tw_Zablokowany, t.tw_symbol, t.tw_nazwa, t.tw_JednMiary, t.tw_IdGrupa, " & _
                       " (A.mr_ilosc-isnull(R.mr_ilosc,0))  as ilosc, " & _
                       " W.mw_cena as cena, " & _
                       " (dbo.fnInsMul( (A.mr_ilosc-isnull(R.mr_ilosc,0))  , W.mw_cena, 2 ))  as wartosc, " & _
                       " t.tw_IdVatSp, t.tw_Rodzaj, a.mr_id, a.mr_data, v.vat_Stawka, v.vat_Symbol, TRP.ob_NumerSeryjny as Seria, TRP.ob_Termin as Termin "
                sql &= "FROM dok_MagRuch as A inner join dbo.tw__towar as T on A.mr_TowId = T.tw_Id inner join dbo.dok_magwart W on A.mr_SeriaId = W.mw_SeriaId" & NewLine(1)
                sql &= "LEFT JOIN ((select isnull( sum( C.mr_ilosc ), 0 ) mr_ilosc, C.mr_doId from dbo.dok_magruch C where C.mr_data<=" & dt2str(data_remanentu, Daty2StrEnum.Dt2StrSQLCast) & " GROUP BY C.mr_doId)) R on R.mr_DoId = A.mr_id  " & NewLine(1)
                ' The lot's source document position supplies the serial number and expiry date,
                ' which the PW branch writes per line.
                sql &= "LEFT JOIN dok_magRuch TR ON a.mr_SeriaId=TR.mr_Id LEFT JOIN dok_pozycja TRP ON TR.mr_PozId=TRP.ob_id " & NewLine(1)
                sql &= "LEFT JOIN dbo.sl_StawkaVAT V ON t.tw_IdVatSp=vat_id" & NewLine(1)
                ' Price is taken from the latest dok_magwart entry for the lot at or before the
                ' date; ties on mw_data are resolved by the highest mw_pozid.
                sql &= "WHERE W.mw_pozid in (SELECT TOP 1 T.mw_pozid " & _
                        " FROM dok_magwart T " & _
                        " WHERE T.mw_SeriaId = W.mw_seriaid and T.mw_data<=" & dt2str(data_remanentu, Daty2StrEnum.Dt2StrSQLCast) & " ORDER BY mw_data DESC, mw_pozid DESC) "
                ' The mr_ilosc > issued condition drops fully used lots, so every returned ilosc
                ' is positive.
                sql &= "      and  A.mr_magid=" & rw_magazyn.Item("mag_id").ToString & " and A.mr_data<=" & dt2str(data_remanentu, Daty2StrEnum.Dt2StrSQL) & " and  A.mr_ilosc > isnull(R.mr_ilosc,0) "
                sql &= "ORDER BY t.tw_symbol, mr_data"
            Else
                ' Aggregated per product: cena is total value over total quantity, rounded to 2
                ' places. Example: 3 units worth 7.50 plus 1 unit worth 3.00 gives 10.50 / 4 =
                ' 2.625, which rounds to about 2.63. The divisor is positive because each
                ' contributing row has remaining stock.
                sql &= "SELECT" & vbTab & "t.tw_id, tw_Zablokowany, t.tw_symbol, t.tw_nazwa, t.tw_JednMiary, t.tw_IdGrupa,  sum(A.mr_ilosc-isnull(R.mr_ilosc,0))  as ilosc, " & _
                       " round (sum(dbo.fnInsMul( (A.mr_ilosc-isnull(R.mr_ilosc,0))  , W.mw_cena, 2 ))/sum(A.mr_ilosc-isnull(R.mr_ilosc,0)),2) as cena, " & _
                       " sum(dbo.fnInsMul( (A.mr_ilosc-isnull(R.mr_ilosc,0))  , W.mw_cena, 2 ))  as wartosc, " & _
                       " t.tw_IdVatSp, t.tw_Rodzaj, max(a.mr_id) mr_id, max(a.mr_data) mr_data, v.vat_Stawka, v.vat_Symbol, NULL as ob_NumerSeryjny, NULL as ob_Termin  " & _
                       NewLine(1)
                sql &= "FROM dok_magruch A " & _
                    " inner join tw__towar T on A.mr_TowId = T.tw_Id " & _
                    " inner join dok_magwart W on A.mr_SeriaId = W.mw_SeriaId " & _
                    " LEFT JOIN ((select isnull( sum( C.mr_ilosc ), 0 ) mr_ilosc, C.mr_doId from dok_magruch C where C.mr_data<=" & dt2str(data_remanentu, Daty2StrEnum.Dt2StrSQLCast) & " group by C.mr_doId)) R on R.mr_DoId = A.mr_id  " & _
                    "LEFT JOIN dbo.sl_StawkaVAT V ON t.tw_IdVatSp=vat_id " & NewLine(1)
                sql &= "WHERE W.mw_pozid in (SELECT TOP 1 T.mw_pozid " & _
                       " FROM dok_magwart T " & _
                       " WHERE T.mw_SeriaId = W.mw_seriaid and T.mw_data<=" & _
                       dt2str(data_remanentu, Daty2StrEnum.Dt2StrSQLCast) & "  ORDER BY mw_data DESC, mw_pozid DESC) "
                sql &= "and  A.mr_magid=" & rw_magazyn.Item("mag_id").ToString & " and A.mr_data<=" & dt2str(data_remanentu, Daty2StrEnum.Dt2StrSQLCast) & " and  A.mr_ilosc > isnull(R.mr_ilosc,0) " & _
                       NewLine(1)
                sql &= "GROUP BY t.tw_id, t.tw_Zablokowany, t.tw_symbol, t.tw_nazwa, t.tw_JednMiary, t.tw_IdGrupa,  t.tw_IdVatSp, t.tw_Rodzaj, v.vat_Stawka, v.vat_Symbol "
                sql &= "ORDER BY t.tw_symbol, mr_data"
            End If
            If zapisOK = True Then
                zapisOK = sql_Select(MyConn, zapisOK, TblPozycje, sql, "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing)
            End If
        End If
        ' On a failed query, only a connection opened here is closed; the external caller keeps
        ' its own.
        If zapisOK = False Then
            If PWZewnetrzne = False Then
                If MyConn IsNot Nothing Then
                    MyConn.Close()
                    MyConn.Dispose()
                End If
                ProgressBar.Visible = False
            End If
            Return False
        End If
        ' A copy of the queried rows is returned through the ByRef table only when the caller
        ' passed one in.
        If PWZewnetrzne = False AndAlso TabelaZewn IsNot Nothing Then
            TabelaZewn = TblPozycje.Copy()
        End If
        Dim PW_RW As String = Lewo(If(pw, "PW", "RW"), 3)
        ' External calls later move the bar from 50 to 80, interactive ones from 10 to 60.
        ProgressBar.Value = If(PWZewnetrzne, 10, 50)

        Try
            ' With no rows and no existing file, returns True without creating a file. If a file
            ' exists, it is rewritten with just the header so stale positions vanish. Exceptions
            ' from this check are ignored.
            If TblPozycje.Rows.Count = 0 AndAlso
                Not IO.File.Exists(filename) Then
                If PWZewnetrzne = False Then
                    MyConn.Close()
                    MyConn.Dispose()
                    ProgressBar.Visible = False
                End If
                Return True
            End If
        Catch ex As Exception
        End Try

        Dim WS As StreamWriter = Nothing
        Try
            ' Code page 1250 matches the "1250" passed to the header writer.
            WS = New StreamWriter(filename, False, System.Text.Encoding.GetEncoding(1250))
            ' The inventory date is passed as both dates of the header. A header failure closes
            ' the file and returns False.
            If Zapisz_Naglowek_Epp(WS, rw_podmiot, rw_magazyn, data_remanentu, data_remanentu, Reg_Proj & " 4.01 15.02.2026 Lic: " & LicencjaOpcje.ToString, "1.05", "1250", If(EppCentrala = True, 2, 3)) = False Then
                WS.Close()
                If PWZewnetrzne = False Then
                    MyConn.Close()
                    MyConn.Dispose()
                    ProgressBar.Visible = False
                End If
                Return False
            End If
            ' The p-variables are the fixed header fields, written in this order for every
            ' document. Only p3 (the document number) and p42 change between documents.
            Dim p1 As Byte = 1
            Dim p2 As Byte = 0
            Dim p3 As Int32
            Dim p36 As Byte
            p3 = 1
            Dim p5, p6, p7, p8, p9, p10, p11, p13, p14 As String
            Dim p4 As Date
            p5 = Lewo("", 20)
            p6 = Lewo("", 10)
            p8 = Lewo("", 30)
            p4 = Nothing
            p9 = Lewo("", 30)
            p10 = Lewo("", 3)
            p11 = Lewo("", 20)
            p13 = Lewo("", 40)
            p14 = Lewo("", 255)
            Dim p16, p17, p19 As String
            Dim p18 As String
            Dim p20, p21, p22 As String
            Dim p23, p24, p25 As Date
            Dim p29 As Byte
            Dim p31, p46 As String
            p16 = Lewo("", 30)
            p17 = Lewo("", 6)
            p19 = Lewo("", 50)
            p18 = Lewo("", 20)
            p31 = Lewo("", 50)
            p46 = Lewo("", 20)
            p36 = 0
            'dane sprzedawcy
            p20 = Lewo("Magazyn", 30)
            p21 = Lewo("", 50)
            p22 = Lewo(rw_podmiot.Item("adr_Miejscowosc"), 30)
            p23 = data_remanentu
            p24 = data_remanentu
            p25 = Nothing
            p29 = 1
            Dim p32, p33, p34, p35, p37, p38, p39, p47, p48, p49, p50, p27, p44 As String
            Dim p40, p41, p42, p43, p45, p51, p52, p53 As Decimal
            Dim p26b As Date
            Dim p54, p55, p56, p57, p58, p59, p60 As Byte
            p32 = Lewo("Cena ostatniej dost.", 20)
            p33 = Lewo("", 30)
            p40 = 0
            p34 = Lewo("", 30)
            p26b = data_remanentu
            p41 = 0
            p42 = PozycjeVat
            p54 = 0
            p55 = 0
            p56 = 0
            p57 = 0
            p35 = Lewo("CYNOZA", 35)
            p37 = Lewo("CYNOZA", 35)
            p38 = Lewo("", 35)
            p51 = 0
            p52 = 0
            p39 = Lewo("PLN", 3)
            p53 = 1
            p47 = Lewo("", 255)
            p48 = Lewo("", 50)
            p49 = Lewo("", 50)
            p50 = Nothing
            p58 = 0
            p59 = 0
            p60 = 0
            p27 = Nothing
            p43 = 0
            p44 = Nothing
            p45 = 0
            Dim p60a As Int32 = 0
            ' iPozostalo counts rows not yet placed in a document and shrinks after each completed
            ' split.
            Dim iMax As Int32 = TblPozycje.Rows.Count - 1
            Dim iPozostalo As Int32 = TblPozycje.Rows.Count
            For i As Integer = 0 To iMax
                Dim RwPoz As DataRow = TblPozycje.Rows(i)
                If PWZewnetrzne Then
                    ' Example: i = 4 and iMax = 9 give 5/10 of the range, so an interactive call
                    ' shows 10 + 25 = 35.
                    ProgressBar.Value = 50 + Int(((i + 1) / (iMax + 1) * 30))
                    LogProcent(50 + Int(((i + 1) / (iMax + 1) * 30)))
                Else
                    ProgressBar.Value = 10 + Int(((i + 1) / (iMax + 1) * 50))
                End If

                ' p60a = 0 marks the start of a new document, so its header is written before the
                ' current row.
                If p60a = 0 Then
                    ' The number looks like "1/<mag_symbol>/<current year>"; the year comes from
                    ' today, not from the inventory date.
                    p7 = Lewo(p3.ToString & "/" & rw_magazyn.Item("mag_symbol").ToString & "/" & Date.Today.Year.ToString, 30)
                    ' Example: 25 rows with RemanentPodziel 10 give documents of 10, 10 and then 5
                    ' lines. With RemanentPodziel 0, every row goes in one document.
                    Dim r0 As Integer = If(iPozostalo > RemanentPodziel And RemanentPodziel > 0, RemanentPodziel, iPozostalo)
                    Dim PozycjeWyswietl As Decimal = 0
                    Dim PozycjeWartosc As Decimal = 0
                    PozycjeVat = 0
                    Dim PozycjeBrutto As Decimal = 0

                    ' Header totals are summed from the rows this document will hold.
                    ' PozycjeWyswietl and PozycjeBrutto are net, PozycjeWartosc is VAT, and
                    ' PozycjeVat is gross. Example: wartosc 10.00 at 23% gives 2.30 VAT and 12.30
                    ' gross.
                    For r = i To i + r0 - 1
                        Dim RwPozDo As DataRow = TblPozycje.Rows(r)
                        PozycjeWyswietl += Math.Round(RwPozDo.Item("wartosc"), 2)
                        PozycjeWartosc += Math.Round(RwPozDo.Item("wartosc") * RwPozDo("vat_Stawka") / 100, 2)
                        PozycjeVat += Math.Round(RwPozDo.Item("wartosc") + Math.Round(RwPozDo.Item("wartosc") * RwPozDo("vat_Stawka") / 100, 2), 2)
                        PozycjeBrutto += Math.Round(RwPozDo.Item("wartosc"), 2)

                    Next


                    p42 = PozycjeVat
                    WS.WriteLine("[NAGLOWEK]")
                    WS.Write(Ch34(PW_RW) & "," & p1.ToString & "," & p2.ToString & "," & p3.ToString & "," & Ch34(p5) & "," & Ch34(p6) & "," & Ch34(p7) & "," & Ch34(p8) & ",")
                    WS.Write(DateConv(p4) & "," & Ch34(p9) & "," & Ch34(p10) & "," & Ch34(p11) & "," & Ch34(p13) & "," & Ch34(p14) & "," & Ch34(p16) & "," & Ch34(p17) & "," & Ch34(p19) & ",")
                    ' r0 is written as the document's line count, so it must equal the number of
                    ' [ZAWARTOSC] lines that follow.
                    WS.Write(Ch34(p18) & "," & Ch34(p20) & "," & Ch34(p21) & "," & Ch34(p22) & "," & DateConv(p23) & "," & DateConv(p24) & "," & DateConv(p25) & "," & r0.ToString & "," & p29.ToString & ",")
                    WS.Write(Ch34(p32) & "," & NFormat(PozycjeWyswietl) & "," & NFormat(PozycjeWartosc) & "," & NFormat(PozycjeVat) & "," & NFormat(PozycjeBrutto) & "," & Ch34(p33) & "," & NFormat(p40) & "," & Ch34(p34) & "," & DateConv(p26b) & ",")
                    WS.Write(NFormat(p41) & "," & NFormat(p42) & "," & p54.ToString & "," & p55.ToString & "," & p56.ToString & "," & p57.ToString & "," & Ch34(p35) & "," & Ch34(p37) & "," & Ch34(p38) & ",")
                    WS.Write(NFormat(p51) & "," & NFormat(p52) & "," & Ch34(p39) & "," & NFormat(p53) & "," & Ch34(p47) & "," & Ch34(p48) & "," & Ch34(p49) & "," & Ch34(p50) & "," & p58.ToString & "," & p59.ToString & "," & p60.ToString & ",")
                    WS.WriteLine(Ch34(p27) & "," & NFormat(p43) & "," & Ch34(p44) & "," & NFormat(p45) & "," & Ch34(p31) & "," & Ch34(p46) & "," & p36.ToString)
                    WS.WriteLine("")
                    WS.WriteLine("[ZAWARTOSC]")
                End If
                ' p60a is the 1-based line number within the current document.
                p60a = p60a + 1
                Dim p52a As Byte = RwPoz("tw_Rodzaj")
                Dim p4a As String = Lewo(RwPoz("tw_Symbol"), 20)
                Dim p5a As Byte = 1
                Dim p6a As Byte = 0
                Dim p7a As Byte = 0
                Dim p8a As Byte = 1
                Dim p9a, p10a As Decimal
                Dim p11a As String = Lewo(RwPoz("tw_JednMiary"), 10)
                Dim p12a, p13a, p14a, p15a, p16a, p17a, p18a, p19a, p20a, p21a As Decimal
                p12a = RwPoz("ilosc")
                p13a = RwPoz("ilosc")
                p14a = Math.Round(RwPoz("cena"), 2)
                p15a = Math.Round(RwPoz("cena"), 2)
                ' Gross unit price is the net price plus the per-unit VAT rounded to 2 places;
                ' line totals are likewise rounded net plus rounded VAT.
                p16a = Math.Round(RwPoz("cena") + Math.Round(RwPoz("cena") * RwPoz("vat_Stawka") / 100, 2), 2)
                p17a = Math.Round(RwPoz("vat_Stawka"), 2)
                p18a = Math.Round(RwPoz("wartosc"), 2)
                p19a = Math.Round(RwPoz("wartosc") * RwPoz("vat_Stawka") / 100, 2)
                p20a = Math.Round(Math.Round(RwPoz("wartosc"), 2) + Math.Round(RwPoz("wartosc") * RwPoz("vat_Stawka") / 100, 2), 2)
                p21a = Math.Round(RwPoz("wartosc"), 2)
                Dim p23a, p49Sn, p50u As String
                p23a = ""
                ' For PW only, the serial number and expiry are packed as "serial||date". Expiry
                ' dates not after 1950-01-01 are left out.
                If pw AndAlso Not IsDBNull(RwPoz("Seria")) AndAlso Not String.IsNullOrEmpty(RwPoz("Seria").ToString) Then p23a = RwPoz("Seria").ToString
                If pw AndAlso Not IsDBNull(RwPoz("Termin")) AndAlso RwPoz("Termin") > New Date(1950, 1, 1) Then p23a &= "||" & dt2str(RwPoz("Termin"), Daty2StrEnum.Dt2StrPolska)
                p49Sn = Lewo(p23a, 250)
                p50u = Lewo("", 50)
                WS.Write(p60a.ToString & "," & p52a.ToString & "," & Ch34(p4a) & "," & p5a.ToString & "," & p6a.ToString & "," & p7a.ToString & "," & p8a.ToString & "," & NFormat(p9a) & "," & NFormat(p10a) & "," & Ch34(p11a) & ",")
                WS.Write(NFormat(p12a) & "," & NFormat(p13a) & "," & NFormat(p14a) & "," & NFormat(p15a) & "," & NFormat(p16a) & "," & NFormat(p17a) & "," & NFormat(p18a) & "," & NFormat(p19a) & "," & NFormat(p20a) & "," & NFormat(p21a) & ",")
                WS.WriteLine(Ch34(p49Sn) & "," & Ch34(p50u))

                ' The row that fills a split closes the document: a blank line, the next number,
                ' fewer remaining rows, and a reset so the next row starts a new header.
                If RemanentPodziel > 0 AndAlso p60a = RemanentPodziel Then
                    WS.WriteLine("")
                    p3 = p3 + 1
                    iPozostalo = iPozostalo - p60a
                    p60a = 0
                End If
            Next
            ' The goods section is written with the same rows and connection, and its result
            ' decides the return value.
            If EppCentrala = False Then
                WS.WriteLine("")
                zapisOK = Zapisz_Towary_Epp(WS, TblPozycje, MyConn, 60, ProgressBar)
            End If
            WS.Close()
        Catch ex As Exception
            ' A failure while closing is ignored so the original error is still reported: logged
            ' in external mode, shown as a dialog otherwise.
            If WS IsNot Nothing Then
                Try
                    WS.Close()
                Catch
                End Try
            End If
            If PWZewnetrzne Then
                LogResult("Wystąpił błąd przy zapisie. Opis błedu: " & ex.Message)
            Else
                blad("Wystąpił błąd przy zapisie", ex, Nothing, Nothing)
            End If
            zapisOK = False
        End Try
        ' Only a connection opened by this call is closed here; in external mode the caller still
        ' owns it.
        If Not PWZewnetrzne Then
            MyConn.Close()
            MyConn.Dispose()
            ProgressBar.Value = 100
            ProgressBar.Visible = False
        End If
        Return zapisOK
    End Function

End Class
