Imports System.IO
Imports System.Reflection
Imports CynoZa

Public Class EppTests

    ''' <summary>
    ''' Runs the writer action against an in-memory stream and returns its non-empty lines. The
    ''' bytes are read after the Using block, so the writer has flushed. MemoryStream.ToArray still
    ''' works after the stream is closed. Splitting on all three line-break forms keeps assertions
    ''' independent of the writer's newline.
    ''' </summary>
    Private Shared Function Zapis(akcja As Action(Of StreamWriter)) As String()
        Dim ms As New MemoryStream
        Using sw As New StreamWriter(ms)
            akcja(sw)
        End Using
        Return Text.Encoding.UTF8.GetString(ms.ToArray).Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Sub Naglowek_ZPodmiotuIMagazynu_BezNichDomyslny()
        Using f As New Form1
            Dim p As New DataTable, m As New DataTable
            For Each c In {"adr_Nazwa", "adr_NazwaPelna", "adr_Miejscowosc", "adr_Kod", "adr_Adres", "adr_nip"} : p.Columns.Add(c) : Next
            For Each c In {"mag_symbol", "mag_nazwa", "mag_opis", "mag_analityka"} : m.Columns.Add(c) : Next
            p.Rows.Add("Firma", "Firma ""X"" sp. z o.o.", "Kraków", "30-001", "Długa 5", "123-456-78-90")
            m.Rows.Add("MAG2", "Główny", "", "01")
            Dim l = Zapis(Sub(sw) Assert.True(f.Zapisz_Naglowek_Epp(sw, p.Rows(0), m.Rows(0), Today, Today, "Prog", "1.05", "1250", 2)))
            Assert.Equal("[INFO]", l(0))
            ' INFO fields are separated by a comma and a space. The header must hold exactly 24 of
            ' them, with text quoted and the inner quotes of the full name doubled.
            Dim i = l(1).Split({", "}, StringSplitOptions.None)
            Assert.Equal(24, i.Length)
            Assert.Equal({"""1.05""", "2", "1250", """Prog""", """PLIK""", """Firma""", """Firma """"X"""" sp. z o.o.""", """Kraków""", """30-001"""}, i.Take(9))
            ' Fields 11 to 15 come from the warehouse row: symbol, name, empty description,
            ' analytic code, then a literal 1.
            Assert.Equal({"""MAG2""", """Główny""", "", """01""", "1"}, i.Skip(11).Take(5))
            Assert.Equal("""Prog""", i(18))
            ' With no company or warehouse row, fields 5, 6 and 12 fall back to the default name,
            ' the address fields 7 to 10 stay empty, and field 11 becomes "MAG".
            l = Zapis(Sub(sw) f.Zapisz_Naglowek_Epp(sw, Nothing, Nothing, Today, Today, "Prog", "1.05.2", "1250", 3))
            i = l(1).Split({", "}, StringSplitOptions.None)
            Assert.Equal({"""CynoZa Import Danych""", """CynoZa Import Danych""", "", "", "", "", """MAG""", """CynoZa Import Danych"""}, i.Skip(5).Take(8))
        End Using
    End Sub

    <Fact>
    Sub TowaryEpp_KazdyTowarRaz_42Pola()
        Using f As New Form1
            Dim t As New DataTable
            For Each c In {"tw_id", "tw_Rodzaj", "tw_symbol", "tw_nazwa", "tw_JednMiary", "vat_Symbol"} : t.Columns.Add(c) : Next
            t.Columns.Add("vat_Stawka", GetType(Decimal)) : t.Columns.Add("cena", GetType(Decimal))
            t.Rows.Add(1, 1, "T1", "Towar", "szt.", "23", 23D, 10D)
            ' Same tw_id as the row above with a different price. Only one line per item is
            ' expected, and its price field is NFormat(10D), so the first occurrence wins.
            t.Rows.Add(1, 1, "T1", "Towar", "szt.", "23", 23D, 11D)
            ' A null VAT rate on the exempt service must not stop the export; the expected output
            ' is still two lines of 42 comma-split fields.
            t.Rows.Add(2, 2, "U1", "Usługa", "godz.", "zw", DBNull.Value, 5D)
            Dim pb As New ToolStripProgressBar
            Dim l = Zapis(Sub(sw) Assert.True(f.Zapisz_Towary_Epp(sw, t, Nothing, 60, pb)))
            Assert.Equal({"[NAGLOWEK]", """TOWARY""", "[ZAWARTOSC]"}, l.Take(3))
            Dim r = l.Skip(3).Select(Function(s) s.Split(","c)).ToArray
            Assert.Equal(2, r.Length)
            Assert.All(r, Sub(p) Assert.Equal(42, p.Length))
            Assert.Equal({"1", """T1""", "", "", """Towar"""}, r(0).Take(5))
            Assert.Equal({"""szt.""", """23""", Wspolne_RALSAZA.NFormat(23D), """23""", Wspolne_RALSAZA.NFormat(23D), Wspolne_RALSAZA.NFormat(10D)}, r(0).Skip(9).Take(6))
            Assert.Equal({"2", """U1"""}, r(1).Take(2))
            ' The progress bar passed in must end at 100.
            Assert.Equal(100, pb.Value)
        End Using
    End Sub

    <Fact>
    Sub UnikatowySymbol_Do20Znakow_KolejnyNumer()
        Using f As New Form1
            Dim kh As New List(Of Form1.CImportKH), tw As New List(Of Form1.CImportTowary)
            ' "abc" clashes with "ABC", so symbols compare without case. The expected results are
            ' "abc1", and then "ABC2" for the third, since "abc1" is already taken.
            For Each s In {"ABC", "abc", "ABC"}
                kh.Add(New Form1.CImportKH With {.khSymbol = f.UnikatowySymbolKhDlugi(kh, s)})
            Next
            Assert.Equal({"ABC", "abc1", "ABC2"}, kh.Select(Function(k) k.khSymbol))
            ' Symbols are cut to 20 characters. The second symbol shares the same first 20, so its
            ' last character is replaced by the number 1, keeping the length at 20.
            For Each s In {"12345678901234567890XYZ", "12345678901234567890QQ"}
                tw.Add(New Form1.CImportTowary With {.twSymbol = f.UnikatowySymbolTowaruDlugi(tw, s)})
            Next
            Assert.Equal({"12345678901234567890", "12345678901234567891"}, tw.Select(Function(t) t.twSymbol))
        End Using
    End Sub

    ''' <summary>
    ''' Reaches the private SprawdzMapowania by reflection. Invoke writes ByRef arguments back into
    ''' the array, so the message is read from a(1) afterwards; returns "OK" on success.
    ''' </summary>
    Private Shared Function Sprawdz(f As Form1, rodzaj As Byte, Optional id As Integer = -1) As String
        Dim a As Object() = {rodzaj, "", id}
        Dim ok = CBool(GetType(Form1).GetMethod("SprawdzMapowania", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, a))
        Return If(ok, "OK", CStr(a(1)))
    End Function

    <Fact>
    Sub DefinicjePol_WgRodzajuImportu_IRegulyMapowan()
        ' R(a, n) yields a..a+n-1, so R(101, 10) is 101..110; ids holds the expected IdPolaGT
        ' order for import kinds 0 to 3.
        Dim R = Function(a As Integer, n As Integer) Enumerable.Range(a, n)
        Dim ids = {R(1, 35).Concat(R(101, 10)).Concat(R(151, 10)).Concat(R(201, 8)).Concat({1001, 1004, 1005}).Concat(R(2002, 4)).Concat({3001, 3002}),
                   R(1, 8), R(1, 48).Concat(R(201, 8)).Concat({1001, 1002, 1006}).Concat(R(2002, 5)), R(1, 14).Concat(R(2007, 6))}
        Using f As New Form1
            For rodzaj As Int16 = 0 To 3
                f.IKT_LadujDefinicjePol(rodzaj)
                Assert.Equal(ids(rodzaj), f.IKT_StDefPola.Select(Function(d) d.IdPolaGT))
                ' The field combo must list PoleGT in the same order as the loaded definitions.
                Assert.Equal(f.IKT_StDefPola.Select(Function(d) d.PoleGT), f.cmb_ikt_PoleGT.Items.Cast(Of String))
            Next
            f.IKT_LadujDefinicjePol(1)
            f.DtIktMapowania.Rows.Add(1, "(!)Symbol", 1, "kol", "")
            ' Only field 1 is mapped under kind 1, so the check must name the unmapped "(!)Ilość".
            Assert.Contains("(!)Ilość", Sprawdz(f, 1))
            f.IKT_LadujDefinicjePol(0)
            ' Loading a different kind drops the existing mappings.
            Assert.Equal(0, f.DtIktMapowania.Rows.Count)
            f.DtIktMapowania.Rows.Add(1, "Symbol", 1, "kol", "")
            ' Id 1001 makes the check fail on "Symbol", while id 2 passes. Reloading the same kind
            ' afterwards keeps the mapping row.
            Assert.Contains("Symbol", Sprawdz(f, 0, 1001))
            Assert.Equal("OK", Sprawdz(f, 0, 2))
            f.IKT_LadujDefinicjePol(0)
            Assert.Equal(1, f.DtIktMapowania.Rows.Count)
        End Using
    End Sub


    ' Import Kartotek do EPP: nieudany zapis (bez wybranej firmy, plik w miejscu katalogu) zwraca False
    <Fact>
    Sub ZapisEpp_BladZapisuZwracaFalse()
        Using f As New Form1, r As New result
            r.Show()
            ' The writers log progress to the result window, so a shown instance is injected into
            ' the private _cancelState before invoking them.
            GetType(Form1).GetField("_cancelState", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, r)
            Dim rozrachunki = GetType(Form1).GetMethod("IKT_Zapisz_RozrachunkiEPP", BindingFlags.NonPublic Or BindingFlags.Instance)
            Assert.False(CBool(rozrachunki.Invoke(f, {Path.Combine(Path.GetTempPath, "rozrachunki.epp"), New DataTable, New DataTable, Nothing})))
            Dim kontrahenci = GetType(Form1).GetMethod("IKT_Zapisz_KontrahenciEPP", BindingFlags.NonPublic Or BindingFlags.Instance)
            Assert.False(CBool(kontrahenci.Invoke(f, {Path.GetTempPath, New List(Of Form1.CImportKH)})))
        End Using
    End Sub
End Class
