''' <summary>
''' Checks single rules of Form1, the account picker and the report worker by calling their private
''' methods through Wywolaj. Each test builds only the state the method reads: a mapping row, a
''' one-row chart of accounts, or an empty report with named sections and tables. Unlike the helper
''' in the handler tests, this Wywolaj searches only non-public instance methods.
''' </summary>
Public Class RegulyTests
    Private Shared Function Wywolaj(obj As Object, nazwa As String, ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(nazwa, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(obj, args)
    End Function

    ' Form1.IktWyslijDane SprawdzCzySaZdjecia: zdjęcia to pola 3001 i 3002 (jak w Form1.IktEdycjaMapowan i Form1.IktZapiszTowary), 3000 nie
    <Fact>
    Public Sub SprawdzCzySaZdjecia_Pola3001i3002()
        Using f As New Form1
            Dim dt As DataTable = f.DtIktMapowania
            If Not dt.Columns.Contains("IdPolaGT") Then dt.Columns.Add("IdPolaGT", GetType(Integer))
            ' Each pair holds a field id and whether it counts as a photo field. The table is
            ' cleared each time, so only that one row is checked.
            For Each p In {New Object() {3000, False}, New Object() {3001, True}, New Object() {3002, True}}
                dt.Rows.Clear()
                Dim r As DataRow = dt.NewRow
                r("IdPolaGT") = p(0)
                dt.Rows.Add(r)
                Assert.Equal(p(1), Wywolaj(f, "SprawdzCzySaZdjecia"))
            Next
        End Using
    End Sub

    Private Shared Function WybierzKonto(multi As Boolean, filtr As String) As GT_WyborKontaRewizor
        Dim f As New GT_WyborKontaRewizor
        For Each c In {"Wybrane", "ko_id", "ko_nr", "ko_nazwa", "ko_Poziom", "ko_JestLisciem", "ko_Bilansowe", "ko_Wynikowe", "ko_Pozabilansowe", "ko_Kartotekowe"}
            f.DTPlanKont.Columns.Add(c)
        Next
        f.DTPlanKont.Rows.Add(False, 1, "201", "Rozrachunki", 0, 1, 1, 0, 0, 0)
        ' Clone copies only the columns, so the chosen accounts start empty with the same schema.
        f.WybraneKonta = f.DTPlanKont.Clone
        f.CzyMultiwybor = multi
        ' The filter on the binding source decides which row, if any, is current when Zamknij_OK
        ' runs.
        f._bindingSource = New BindingSource With {.DataSource = f.DTPlanKont, .Filter = filtr}
        Wywolaj(f, "Zamknij_OK")
        Return f
    End Function

    ' GT_WyborKontaRewizor: Wybierz bierze bieżący wiersz; gdy filtr nie zostawia wierszy, nic nie wybiera i nie rzuca
    <Fact>
    Public Sub WyborKonta_FiltrBezWierszy()
        For Each multi In {False, True}
            Assert.Equal("201", WybierzKonto(multi, "ko_nr='201'").WybraneKonta.Rows(0)("ko_nr"))
            Dim f As GT_WyborKontaRewizor = WybierzKonto(multi, "ko_nr='999'")
            ' A filter that matches no row must still set the result flag and leave the choice
            ' empty, in both single and multi mode.
            Assert.True(f.KontaWynik)
            Assert.Equal(0, f.WybraneKonta.Rows.Count)
        Next
    End Sub

    ' CrxDorobOdbiorceWarunek: wzorzec 107 z już dodaną tabelą adr_HistoriaOdbRALSAZA nie dostaje jej drugi raz
    <Fact>
    Public Sub CrxOdbiorca_HistoriaJuzJestNieDodaje()
        Dim r As CRAXDRT.Report = New CRAXDRT.Application().NewReport()
        For Each n In {"SecFirmyNazwaOdbiorcy", "SecFirmyAdresOdbiorcy"}
            r.Areas("RH").Sections.Add().Name = n
        Next
        r.Database.Tables.Add("adr_Historia", "", "", CRAXDRT.CRDatabaseType.crStandardDatabase, "pdsoledb.dll", "", "OLE DB", "", "", "")
        ' Renaming the added table gives it the alias the method checks for, so it must not add a
        ' second copy.
        r.Database.Tables.Item(1).Name = "adr_HistoriaOdbRALSAZA"
        Assert.Equal("", Wywolaj(New CrystalReportSandWorker, "CrxDorobOdbiorceWarunek", r, False, 107, "db"))
        Assert.Equal(1, r.Database.Tables.Count)
    End Sub

    ' CrxUsunJPK_VAT (od 6400) usuwa sekcję znaczników razem z jej parametrami, więc CrxDorobJPK_VAT dodaje je ponownie
    <Fact>
    Public Sub CrxJpkVat_PoUsunieciuDodajeOdNowa()
        Dim w As New CrystalReportSandWorker, r As CRAXDRT.Report = New CRAXDRT.Application().NewReport()
        ' Two add-and-remove rounds, each returning an empty string, show that the add works again
        ' after a removal.
        For i As Integer = 1 To 2
            Assert.Equal("", Wywolaj(w, "CrxDorobJPK_VAT", r, "", "db", 6400, "", True, False, 0))
            Assert.Equal("", Wywolaj(w, "CrxUsunJPK_VAT", r, 6400))
        Next
    End Sub

    ' CrxZmienNaglowekStopka: wysokość przychodzi w 0,01 cm (Form1.CrxModyfikacje), 250 to 2,5 cm = 1417 twipów
    <Fact>
    Public Sub CrxStopka_WysokoscWSetnychCm()
        Dim r As CRAXDRT.Report = New CRAXDRT.Application().NewReport()
        Dim s As CRAXDRT.Section = r.Areas("PF").Sections.Add()
        s.Name = "PageFooter"
        Assert.Equal("", Wywolaj(New CrystalReportSandWorker, "CrxZmienNaglowekStopka", r, False, True, 0, 250))
        ' 250 hundredths of a centimetre is 2.5 cm. At 1440 twips per inch and 2.54 cm per inch
        ' that is 1417.3, which is stored as 1417.
        Assert.Equal(1417, s.Height)
    End Sub
End Class
