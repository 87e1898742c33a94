Imports System.Data.SqlClient
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Import kartotek - definicje pól i mapowania"

    ''' <summary>
    ''' Creates the mapping columns on first use and binds the grid to the mapping table.
    ''' </summary>
    Friend Sub IKT_MapowaniaDGV()
        If DtIktMapowania.Columns.Count = 0 Then
            DtIktMapowania.Columns.Add("ID", GetType(Int32))
            DtIktMapowania.Columns.Add("PoleGT", GetType(String))
            DtIktMapowania.Columns.Add("IdPolaGT", GetType(Int32))
            DtIktMapowania.Columns.Add("PoleDB", GetType(String))
            DtIktMapowania.Columns.Add("Parametr", GetType(String))
        End If
        MappingGrid.DataSource = DtIktMapowania
    End Sub

    ''' <summary>
    ''' Field definitions of import type Rodzaj (0 towary, 1 stany, 2 kontrahenci, 3 rozrachunki).
    ''' An entry is "id|name|flags": W required (shown with "(!)"), P may repeat, S not carried by
    ''' the EPP file. A group is "no|W when one member is required|description|ids"; its members
    ''' exclude each other. Loading another type clears the mappings; reloading the same type
    ''' (on reconnect) keeps them and applies the sync mode again.
    ''' </summary>
    Friend Sub IKT_LadujDefinicjePol(Rodzaj As Int16)
        Static Zaladowany As Int16 = -1
        Dim Pola As New List(Of String), Grupy As New List(Of String)
        ' Wlasne appends eight user-defined fields with ids 201 to 208, named from the first row
        ' of the given table. A missing row, a missing column or a blank value falls back to "Pole
        ' własne n". For example, a table with three columns whose second column holds "Kolor"
        ' gives "202|Kolor", while 204 has no column and becomes "Pole własne 4".
        Dim Wlasne = Sub(Dt As DataTable)
                         For n As Integer = 1 To 8
                             ' AndAlso stops before Rows(0) is read, so an empty table or a short
                             ' row never throws and yields an empty name.
                             Dim s As String = If(Dt.Rows.Count > 0 AndAlso Dt.Columns.Count >= n, Dt.Rows(0)(n - 1).ToString.Trim, "")
                             Pola.Add((200 + n).ToString & "|" & If(s = "", "Pole własne " & n.ToString, s))
                         Next
                     End Sub
        ' A Rodzaj other than 0 to 3 leaves both lists empty, so the field combo ends up with no
        ' items and the edit handlers show the "Wybierz rodzaj importu" tip.
        Select Case Rodzaj
            Case 0
                Pola.AddRange({"1|Symbol", "2|Nazwa|W", "3|Opis", "4|Jednostka miary", "5|Symbol stawki VAT", "6|Stawka VAT %", "7|Podst.Kod Paskowy", "8|Dodatkowy kod paskowy|PS",
                               "9|Nazwa dla urządzeń fiskalnych", "10|PLU|S", "11|Symbol Towaru u Dostawcy", "12|Symbol dostawcy", "13|Symbol producenta|S", "14|SWW", "15|PKWiU",
                               "16|Stan minimalny", "17|Masa|S", "18|Objętość", "19|Grupa", "20|Cecha|P", "21|Uwagi", "22|Cena kartotekowa", "23|Kod CN", "24|Kraj pochodzenia|S",
                               "25|Strona WWW|S", "26|Mechanizm podzielonej płatności|S", "27|Grupa JPK VAT|S", "28|Sprzedaż internetowa|S", "29|Sprzedaż aukcyjna|S",
                               "30|Sprzedaż mobilna|S", "31|Wysokość|S", "32|Szerokość|S", "33|Głębokość|S", "34|Nazwa - dopisz|P", "35|Opis - dopisz|P"})
                ' Net prices take ids 101 to 110 and gross prices take 151 to 160. Both use the
                ' same level names from IKT_NazwaCeny.
                For n As Integer = 1 To 10
                    Pola.Add((100 + n).ToString & "|Cena netto: " & IKT_NazwaCeny(n))
                Next
                For n As Integer = 1 To 10
                    Pola.Add((150 + n).ToString & "|Cena brutto: " & IKT_NazwaCeny(n))
                Next
                Wlasne(DtIktTwPola)
                Pola.AddRange({"1001|Symbol automatyczny (prefiks)", "1004|Jednostka miary - stała", "1005|Stawka VAT - stała", "2002|Rodzaj: towar|P", "2003|Rodzaj: komplet|P",
                               "2004|Rodzaj: usługa|P", "2005|Rodzaj: opakowanie zwrotne|P", "3001|Zdjęcie podstawowe|S", "3002|Zdjęcie dodatkowe|PS"})
                ' Here "1|W|Symbol|1,1001" makes Symbol and the symbol prefix exclude each other,
                ' and one of them must be mapped. The empty second part of groups 2 and 3 makes
                ' them optional.
                Grupy.AddRange({"1|W|Symbol|1,1001", "2||Jednostka miary|4,1004", "3||Symbol stawki VAT|5,1005"})
            Case 1
                ' Stock levels define neither own fields nor groups, so only the per-field flags
                ' constrain them.
                Pola.AddRange({"1|Symbol|W", "2|Ilość|W", "3|Cena netto", "4|Cena brutto", "5|Wartość netto", "6|Wartość brutto", "7|Seria", "8|Termin ważności"})
            Case 2
                Pola.AddRange({"1|Symbol", "2|Nazwa|W", "3|Nazwa pełna", "4|Miejscowość", "5|Kod pocztowy", "6|Ulica", "7|NIP", "8|REGON", "9|Telefon", "10|Telefon dodatkowy|PS",
                               "11|Faks", "12|E-mail", "13|E-mail dodatkowy|PS", "14|Strona WWW", "15|Analityka dostawcy", "16|Analityka odbiorcy", "17|Państwo", "18|Grupa", "19|Cecha|P",
                               "20|Forma płatności|S", "21|Termin płatności (dni)|S", "22|Podmiot UE", "23|Numer konta", "24|Bank", "25|Województwo|S", "26|PESEL|S",
                               "27|Adres korespondencyjny: nazwa|S", "28|Adres korespondencyjny: miejscowość|S", "29|Adres korespondencyjny: kod pocztowy|S", "30|Adres korespondencyjny: ulica|S",
                               "31|Adres dostawy: nazwa|S", "32|Adres dostawy: miejscowość|S", "33|Adres dostawy: kod pocztowy|S", "34|Adres dostawy: ulica|S", "35|Cena sprzedaży|S", "36|Rabat|S",
                               "37|Opiekun|S", "38|Uwagi|S", "39|Opis do dokumentów|S", "40|Konto dodatkowe|PS", "41|Nazwa - dopisz|P", "42|Nazwa pełna - nazwa i dopisz",
                               "43|Maksymalna kwota kredytu|S", "44|Uwagi - dopisz|PS", "45|Dni spóźnienia kredytu|S", "46|Numer domu", "47|Numer lokalu", "48|Telefon - nazwa|S"})
                Wlasne(DtIktKhPola)
                Pola.AddRange({"1001|Symbol automatyczny (prefiks)", "1002|Forma płatności: gotówka|S", "1006|Forma płatności: przelew|S", "2002|Rodzaj: odbiorca|P",
                               "2003|Rodzaj: dostawca|P", "2004|Rodzaj: dostawca i odbiorca|P", "2005|Forma płatności: gotówka|PS", "2006|Forma płatności: przelew|PS"})
                Grupy.AddRange({"1|W|Symbol|1,1001", "2||Forma płatności|20,1002,1006"})
            Case 3
                Pola.AddRange({"1|Typ rozrachunku (N, Z, SN, SZ)", "2|Data rozrachunku|W", "3|Kwota|W", "4|Numer dokumentu", "5|Termin płatności", "6|Waluta", "7|Data kursu",
                               "8|Kurs waluty", "9|Mechanizm podzielonej płatności", "10|Symbol kontrahenta", "11|Nazwa kontrahenta", "12|NIP kontrahenta", "13|Opis",
                               "14|Kwota VAT (MPP)", "2007|Typ: należność|P", "2008|Typ: zobowiązanie|P", "2009|Typ: spłata należności|P", "2010|Typ: spłata zobowiązania|P",
                               "2011|Typ: należność, znak kwoty bez zmiany typu|P", "2012|Typ: zobowiązanie, znak kwoty bez zmiany typu|P"})
                Grupy.Add("1|W|Typ rozrachunku|1,2007,2008,2009,2010,2011,2012")
        End Select
        Dim Def As New List(Of IKT_DefStructPola), Konf As New List(Of IKT_DefStructKonfliktyPola)
        For Each s As String In Pola
            ' Appending "||" ensures p has at least three parts, so a flagless entry such as
            ' "3|Opis" gets p(2) = "" and all three flags False. "8|Dodatkowy kod paskowy|PS" may
            ' repeat and needs Sfera, but it is not required.
            Dim p As String() = (s & "||").Split("|"c)
            Def.Add(New IKT_DefStructPola With {.IdPolaGT = CInt(p(0)), .PoleGT = If(p(2).Contains("W"), "(!)", "") & p(1), .PoleWymagane = p(2).Contains("W"),
                                                .MozeSiePowtarzac = p(2).Contains("P"), .WymagaSfera = p(2).Contains("S")})
        Next
        For Each s As String In Grupy
            Dim g As String() = s.Split("|"c)
            ' Each id of a group becomes its own conflict row sharing IdGrupy. For example, the
            ' payment group of type 2 yields three rows, for 20, 1002 and 1006.
            For Each id As String In g(3).Split(","c)
                Konf.Add(New IKT_DefStructKonfliktyPola With {.IdGrupy = CInt(g(0)), .GrupaWymagana = g(1) = "W", .OpisGrupy = g(2), .IdPolaGT = CInt(id)})
            Next
        Next
        ' Combo items are added in the same order as the array, so a combo index equals an index
        ' into IKT_StDefPola. The edit handlers rely on this when they read
        ' IKT_StDefPola(cmb_ikt_PoleGT.SelectedIndex).
        IKT_StDefPola = Def.ToArray
        IKT_StDefPolaKonflikty = Konf.ToArray
        cmb_ikt_PoleGT.Items.Clear()
        For Each d As IKT_DefStructPola In IKT_StDefPola
            cmb_ikt_PoleGT.Items.Add(d.PoleGT)
        Next
        ' The table's columns must exist before its rows are cleared or kept, so the grid is bound
        ' first.
        IKT_MapowaniaDGV()
        If Rodzaj = Zaladowany Then ikt_rodzajSynchronizacji_Zmiana() Else DtIktMapowania.Rows.Clear()
        ' Zaladowany is updated only after the comparison, so the next call compares against this
        ' load.
        Zaladowany = Rodzaj
    End Sub

    ''' <summary>
    ''' Name of price level Id from DtIktCeny, or "Cena Id" when the company has no such level.
    ''' </summary>
    Friend Function IKT_NazwaCeny(Id As Integer) As String
        ' The levels are searched in row order, so the first row with a matching ID supplies the
        ' name, trimmed.
        For Each r As DataRow In DtIktCeny.Rows
            If CInt(r("ID")) = Id Then Return r("NAZWA").ToString.Trim
        Next
        Return "Cena " & Id.ToString
    End Function

    ''' <summary>
    ''' Symbols already gathered in the list are the ones the new symbol must not repeat.
    ''' </summary>
    Friend Function UnikatowySymbolKhDlugi(Lista As List(Of CImportKH), Symbol As String) As String
        Return UnikatowySymbol20(Lista.ConvertAll(Function(k) k.khSymbol), Symbol)
    End Function

    Friend Function UnikatowySymbolTowaruDlugi(Lista As List(Of CImportTowary), Symbol As String) As String
        Return UnikatowySymbol20(Lista.ConvertAll(Function(t) t.twSymbol), Symbol)
    End Function

    ''' <summary>
    ''' The symbol cut to 20 characters; when the list already holds it (case ignored), the end is
    ''' replaced by the lowest number that makes it unique, e.g. "ABC" gives "ABC1", "ABC2".
    ''' </summary>
    Private Function UnikatowySymbol20(Symbole As List(Of String), Symbol As String) As String
        ' Trace: for a 25-character symbol whose first 20 characters are taken, n = 1 gives the
        ' first 19 characters plus "1", and n = 10 gives the first 18 plus "10". The result never
        ' exceeds 20 characters, and every loop pass tries a new suffix.
        Dim Wynik As String = Strings.Left(Symbol, 20), n As Integer = 0
        While Symbole.Exists(Function(s) String.Equals(s, Wynik, StringComparison.OrdinalIgnoreCase))
            n += 1
            Wynik = Strings.Left(Symbol, 20 - n.ToString.Length) & n.ToString
        End While
        Return Wynik
    End Function

#End Region

#Region "EPP - sekcje towarów i kontrahentów"

    ''' <summary>
    ''' Writes the TOWARY section (record layout of IKT_EPPZapisz_TowaryPozycje) with each tw_id of
    ''' Tbl once, from its columns tw_id, tw_Rodzaj, tw_symbol, tw_nazwa, tw_JednMiary, vat_Symbol,
    ''' vat_Stawka and cena (the purchase price). Pb, when given, moves from PgStart to 100.
    ''' </summary>
    Friend Function Zapisz_Towary_Epp(SW As StreamWriter, Tbl As DataTable, Cn As SqlConnection, PgStart As Integer, Pb As ToolStripProgressBar) As Boolean
        ' Zapisane holds the tw_id values already written. Z is the formatted zero reused for
        ' every zero-valued field of the record.
        Dim Zapisane As New HashSet(Of String), Z As String = NFormat(0D)
        SW.WriteLine("[NAGLOWEK]")
        SW.WriteLine(lewo2("TOWARY", 20) & NewLine(1))
        SW.WriteLine("[ZAWARTOSC]")
        For i As Integer = 0 To Tbl.Rows.Count - 1
            Dim R As DataRow = Tbl.Rows(i)
            ' Trace: with PgStart 40 and 200 rows, i = 99 gives 40 + Int(100 / 200 * 60) = 70, and
            ' the last row gives 100. The bar moves before the duplicate check, so skipped rows
            ' still advance it. An empty table never enters the loop, so no division by zero
            ' occurs.
            If Pb IsNot Nothing Then Pb.Value = PgStart + CInt(Int((i + 1) / Tbl.Rows.Count * (100 - PgStart)))
            ' HashSet.Add returns False for a value already present, so only the first row of each
            ' tw_id is written. Ids are compared as strings.
            If Not Zapisane.Add(R("tw_id").ToString) Then Continue For
            Dim JM As String = lewo2(R("tw_JednMiary").ToString, 10), VatSym As String = lewo2(R("vat_Symbol").ToString, 6), Vat As String = NFormat(Wart(R("vat_Stawka")))
            ' Each value's meaning is its position in the record, so columns may not be added,
            ' removed or reordered here. The unit and the VAT symbol and rate appear more than
            ' once because several record positions take them.
            SW.WriteLine(String.Join(",", {R("tw_Rodzaj").ToString, lewo2(R("tw_symbol").ToString, 20), "", "", lewo2(R("tw_nazwa").ToString, 50), "", "", "", "", JM, VatSym, Vat, VatSym, Vat,
                                           NFormat(Wart(R("cena"))), Z, JM, "0", lewo2("PLN", 3), "", JM, Z, "0", "", dt2str(New Date(1900, 1, 1), Daty2StrEnum.Dt2StrEPP), "0", JM, Z, Z,
                                           "", "0", "", "0", "0", "", "", "", "", "", "", "", ""}))
        Next
        ' The empty line separates this section from whatever is written to SW next.
        SW.WriteLine()
        Return True
    End Function

    ''' <summary>
    ''' Writes the KONTRAHENCI section (record layout of IKT_EPPZapisz_FirmyPozycje) for each kh_id
    ''' of Tbl, read through Cn with its main address and country. False when a read fails.
    ''' </summary>
    Friend Function Zapisz_kontrahenci_epp(SW As StreamWriter, Tbl As DataTable, Cn As SqlConnection, PgStart As Integer, Pb As ToolStripProgressBar) As Boolean
        ' Kh is refilled by sql_Select for each source row, and then every row it returns is
        ' written.
        Dim Kh As New DataTable
        SW.WriteLine("[NAGLOWEK]")
        SW.WriteLine(lewo2("KONTRAHENCI", 20) & NewLine(1))
        SW.WriteLine("[ZAWARTOSC]")
        For i As Integer = 0 To Tbl.Rows.Count - 1
            ' The bar is set before the query, so a failed read leaves it at that row's position.
            If Pb IsNot Nothing Then Pb.Value = PgStart + CInt(Int((i + 1) / Tbl.Rows.Count * (100 - PgStart)))
            ' On the first failed read the function returns False at once. Records written so far
            ' stay in SW, and the section gets no closing empty line.
            If Not sql_Select(Cn, True, Kh, "SELECT K.kh_Rodzaj, K.kh_Symbol, A.adr_Nazwa, A.adr_NazwaPelna, A.adr_Miejscowosc, A.adr_Kod, A.adr_Adres, A.adr_NIP, A.adr_Telefon, " &
                              "K.kh_NrAnalitykaD, K.kh_NrAnalitykaO, P.pa_Nazwa, P.pa_KodPanstwaUE, P.pa_CzlonekUE FROM dbo.kh__Kontrahent K " &
                              "LEFT JOIN dbo.adr__Ewid A ON A.adr_IdObiektu=K.kh_Id AND A.adr_TypAdresu=1 LEFT JOIN dbo.sl_Panstwo P ON P.pa_Id=A.adr_IdPanstwo WHERE K.kh_Id=@kh_Id",
                              "Błąd odczytu danych kontrahenta", Nothing, 1500, {New SqlParameter("@kh_Id", Tbl.Rows(i)("kh_id"))}) Then Return False
            For Each R As DataRow In Kh.Rows
                ' T trims a column's text before passing it on with the record width n.
                Dim T = Function(k As String, n As Integer) lewo2(R(k).ToString.Trim, n)
                ' Trace: a member with code "DE" gives UE True, so "DE" and "1" are written. Code
                ' "PL", or a non-member, writes an empty code and "0".
                Dim UE As Boolean = Wart0(R("pa_CzlonekUE")) <> 0 AndAlso R("pa_KodPanstwaUE").ToString.Trim <> "PL"
                SW.WriteLine(String.Join(",", {Wart0(R("kh_Rodzaj")).ToString, T("kh_Symbol", 20), T("adr_Nazwa", 40), T("adr_NazwaPelna", 80), T("adr_Miejscowosc", 30), T("adr_Kod", 6),
                                               T("adr_Adres", 50), T("adr_NIP", 20), "", T("adr_Telefon", 50), "", "", "", "", "", T("kh_NrAnalitykaD", 5), T("kh_NrAnalitykaO", 5),
                                               "", "", "", "", "", "", "", "", "", "", T("pa_Nazwa", 50), If(UE, T("pa_KodPanstwaUE", 50), ""), If(UE, "1", "0")}))
            Next
        Next
        SW.WriteLine()
        ' An empty Tbl still yields True with a header-only section.
        Return True
    End Function

#End Region

End Class
