' Finds or creates entries in four SQL dictionary tables (product groups, contractor groups,
' payment forms, countries) and returns their ids, or -1 on failure. Builds EPP export files for
' products, contractors and stock levels. Maps a VAT rate or symbol to an entry of DTIKTVat. Every
' step reports problems through LogResult, and the file writers return a Boolean instead of
' throwing.
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Imports Microsoft
Imports System.Security.AccessControl
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the id of the product group with this name, creating it when none exists. It returns
    ''' -1 when the lookup fails, when tbl_insIdent_max_id gives an id of zero or less, or when the
    ''' insert fails.
    ''' </summary>
    Public Function GTIdGrupy(ByVal TwGrupa As String, ByVal MyConnSQL As SqlConnection) As Integer
        Dim Result As Boolean
        GTIdGrupy = -1
        Dim MyTable As New DataTable
        ' Truncation to 50 characters runs before line breaks are removed and before trimming, so
        ' leading spaces and CR/LF count toward the 50.
        TwGrupa = Strings.Left(TwGrupa, 50).Replace(vbLf, "").Replace(vbCr, "")
        ' Both sides are trimmed and uppercased, so "  napoje " matches a stored "NAPOJE".
        Result = sql_Select(MyConnSQL, True, MyTable, "SELECT * FROM dbo.sl_GrupaTw WHERE UPPER (LTRIM (RTRIM (grt_nazwa)))=" & str2sqlQuot(TwGrupa.Trim.ToUpper, False), "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing)
        If Result = True Then
            ' When several groups share the name, the first row returned is used; only when none
            ' exists is a new group inserted.
            If MyTable.Rows.Count >= 1 Then
                GTIdGrupy = MyTable.Rows(0).Item("grt_id")
            Else
                Dim newId As Integer = tbl_insIdent_max_id(MyConnSQL, "sl_GrupaTw", 1, Nothing)
                ' Result is reset here so that a non-positive id is treated like a failed insert
                ' and ends with -1 and a log entry.
                Result = False
                If newId > 0 Then
                    ' The name is stored trimmed but in its original case, and grt_NrAnalityka is
                    ' left NULL.
                    Result = sql_Exec(MyConnSQL, True, "INSERT INTO dbo.sl_GrupaTw (grt_id, grt_Nazwa, grt_NrAnalityka) VALUES (" & newId.ToString & "," & str2sqlQuot(TwGrupa.Trim, False) & ",NULL)", "Błąd wykonania skryptu SQL.", Nothing, Nothing, 1500)
                End If
                If Result = True Then
                    GTIdGrupy = newId
                Else
                    LogResult("Błąd dodawania grupy SQL: " & TwGrupa & NewLine(1))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Same find-or-create pattern as GTIdGrupy, applied to contractor groups in sl_GrupaKh.
    ''' </summary>
    Private Function GKIdGrupy(ByVal KhGrupa As String, ByVal MyConnSQL As SqlConnection) As Integer
        Dim Result As Boolean
        GKIdGrupy = -1
        Dim MyTable As New DataTable
        KhGrupa = Strings.Left(KhGrupa, 50).Replace(vbLf, "").Replace(vbCr, "")
        Result = sql_Select(MyConnSQL, True, MyTable, "SELECT * FROM dbo.sl_GrupaKh WHERE UPPER (LTRIM (RTRIM (grk_nazwa)))=" & str2sqlQuot(KhGrupa.Trim.ToUpper, False), "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing)
        If Result = True Then
            ' When several groups share the name, the first row returned is used; only when none
            ' exists is a new group inserted.
            If MyTable.Rows.Count >= 1 Then
                GKIdGrupy = MyTable.Rows(0).Item("grk_id")
            Else
                Dim newId As Integer = tbl_insIdent_max_id(MyConnSQL, "sl_GrupaKh", 1, Nothing)
                Result = False
                If newId > 0 Then
                    Result = sql_Exec(MyConnSQL, True, "INSERT INTO dbo.sl_GrupaKh (grk_id, grk_Nazwa ) VALUES (" & newId.ToString & "," & str2sqlQuot(KhGrupa.Trim, False) & ")", "Błąd wykonania skryptu SQL.", Nothing, Nothing, 1500)
                End If
                If Result = True Then
                    GKIdGrupy = newId
                Else
                    LogResult("Błąd dodawania grupy SQL: " & KhGrupa & NewLine(1))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks a payment form up only by its term in days, so the name is ignored when a row already
    ''' exists. For example, with IlDni = 14 and an existing 14-day form, that form's id comes back
    ''' whatever NazwaFormyPlatnosci holds.
    ''' </summary>
    Public Function GKIdPlatnosci(ByVal IlDni As Integer, ByVal MyConnSQL As SqlConnection, ByVal NazwaFormyPlatnosci As String) As Integer
        Dim Result As Boolean
        GKIdPlatnosci = -1
        Dim MyTable As New DataTable
        ' Unlike the other lookups, this name is not trimmed before it is inserted.
        NazwaFormyPlatnosci = Strings.Left(NazwaFormyPlatnosci, 50).Replace(vbLf, "").Replace(vbCr, "")
        Result = sql_Select(MyConnSQL, True, MyTable, "SELECT fp_id, fp_Termin, fp_nazwa FROM dbo.sl_FormaPlatnosci WHERE fp_Termin=" & IlDni.ToString, "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing)
        If Result = True Then
            If MyTable.Rows.Count >= 1 Then
                GKIdPlatnosci = MyTable.Rows(0).Item("fp_id")
            Else
                Dim newId As Integer = tbl_insIdent_max_id(MyConnSQL, "sl_FormaPlatnosci", 1, Nothing)
                Result = False
                If newId > 0 Then
                    ' A new form gets fp_Typ 0 and fp_Glowna 0, with NULL bank account, centre and
                    ' credit institution ids.
                    Result = sql_Exec(MyConnSQL, True, "INSERT INTO dbo.sl_FormaPlatnosci (fp_id, fp_Nazwa, fp_Termin, fp_Typ, fp_RachBankId, " & _
                                    "fp_CentId, fp_InstKredytId, fp_Glowna) VALUES (" & newId.ToString & "," & str2sqlQuot(NazwaFormyPlatnosci, False) & "," & IlDni.ToString & ", " & _
                                    "0, NULL, NULL, NULL, 0)", "Błąd wykonania skryptu SQL.", Nothing, Nothing, 1500)
                End If
                If Result = True Then
                    GKIdPlatnosci = newId
                Else
                    ' The log shows the number of days, not the name.
                    LogResult("Błąd dodawania płatności SQL: " & IlDni.ToString & NewLine(1))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Same find-or-create pattern for countries; a new country gets an empty EU code and
    ''' pa_CzlonekUE = 0.
    ''' </summary>
    Public Function GKIdPanstwa(ByVal KhPanstwo As String, ByVal MyConnSQL As SqlConnection) As Integer
        Dim Result As Boolean
        GKIdPanstwa = -1
        Dim MyTable As New DataTable
        KhPanstwo = Strings.Left(KhPanstwo, 50).Replace(vbLf, "").Replace(vbCr, "")
        Result = sql_Select(MyConnSQL, True, MyTable, "SELECT * FROM dbo.sl_Panstwo WHERE UPPER (LTRIM (RTRIM (pa_nazwa)))=" & str2sqlQuot(KhPanstwo.Trim.ToUpper, False), "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing)
        If Result = True Then
            ' When several countries share the name, the first row returned is used; only when none
            ' exists is a new country inserted.
            If MyTable.Rows.Count >= 1 Then
                GKIdPanstwa = MyTable.Rows(0).Item("pa_id")
            Else
                Dim newId As Integer = tbl_insIdent_max_id(MyConnSQL, "sl_Panstwo", 1, Nothing)
                Result = False
                If newId > 0 Then
                    Result = sql_Exec(MyConnSQL, True, "INSERT INTO dbo.sl_Panstwo (pa_id, pa_Nazwa, pa_KodPanstwaUE, pa_CzlonekUE) VALUES (" & newId.ToString & "," & str2sqlQuot(KhPanstwo.Trim, False) & ",'',0)", "Błąd wykonania skryptu SQL.", Nothing, Nothing, 1500)
                End If
                If Result = True Then
                    GKIdPanstwa = newId
                Else
                    LogResult("Błąd dodawania Państawa SQL: " & KhPanstwo & NewLine(1))
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Overwrites PlikEPP with an EPP header followed by product positions. It returns False if
    ''' either step fails or anything throws.
    ''' </summary>
    Private Function IKT_Zapisz_TowaryEPP(ByVal PlikEPP As String, ByVal Towary As List(Of CImportTowary)) As Boolean
        IKT_Zapisz_TowaryEPP = True
        Try
            ' The file is overwritten, not appended, and is written in Windows-1250, which matches
            ' the "1250" passed to the header.
            ' The writer is closed even when the header or the positions fail or throw, so the file
            ' is released either way.
            Using WriterEPP As StreamWriter = New StreamWriter(PlikEPP, False, System.Text.Encoding.GetEncoding(1250))
                ' Both header dates are today, and the positions are written only after the header
                ' has succeeded.
                IKT_Zapisz_TowaryEPP = IKT_EPPZapisz_Naglowek(WriterEPP, System.DateTime.Today, System.DateTime.Today, "1.05", "1250", "3")
                If IKT_Zapisz_TowaryEPP = True Then
                    IKT_Zapisz_TowaryEPP = IKT_EPPZapisz_TowaryPozycje(WriterEPP, Towary)
                End If
            End Using
            If IKT_Zapisz_TowaryEPP = True Then
                LogResult("Zapisano plik poprawnie" & NewLine(1))
            End If
        Catch ex As Exception
            LogResult("Wystąpił bład zapisu pliku EPP. Opis błędu: " & ex.Message & NewLine(1))
            IKT_Zapisz_TowaryEPP = False
        End Try
        Return IKT_Zapisz_TowaryEPP
    End Function
    ''' <summary>
    ''' Builds an in-memory stock table, one row per import item whose symbol resolves to a product,
    ''' and hands it to genepp_remanent, which writes the file.
    ''' </summary>
    Private Function IKT_Zapisz_StanyEPP(ByVal PlikEPP As String, ByVal Stany As List(Of CImportStany), ByVal MyConn As SqlConnection, ByVal DataPW As DateTime) As Boolean
        IKT_Zapisz_StanyEPP = True
        Try
            Dim sqlT, SQLsk As String, MyTableMagazyn As New DataTable, MyTableSk As New DataTable
            sqlT = "SET LANGUAGE ENGLISH " & NewLine(1)
            ' The aliases cena, wartosc, Seria and Termin define the columns that the loop fills.
            ' Renaming one here requires renaming the matching DRkom assignment below.
            sqlT = sqlT & "SELECT t.tw_id, t.tw_symbol, t.tw_nazwa, t.tw_JednMiary, t.tw_IdGrupa, " & _
                " cast (0 as money) as ilosc, " & _
                 "W.mw_cena as cena, " & _
                " W.mw_cena as wartosc, " & _
                " t.tw_IdVatSp, t.tw_Rodzaj, a.mr_id, a.mr_data, v.vat_Stawka, v.vat_Symbol, t.tw_symbol as Seria, a.mr_data as Termin " & NewLine(1)
            sqlT = sqlT & "FROM dok_MagRuch as A inner join dbo.tw__towar as T" & _
                " on A.mr_TowId = T.tw_Id" & _
                " inner join dbo.dok_magwart W" & _
                " on A.mr_SeriaId = W.mw_SeriaId" & NewLine(1)
            sqlT = sqlT & "LEFT JOIN dbo.sl_StawkaVAT V ON t.tw_IdVatSp=V.vat_id " & _
                 "WHERE 1=0 "  '1 = 0 powoduje uchwycenie struktury dla tabeli
            ' The query ends in "tw_symbol=", and each item's quoted symbol is appended to it in
            ' the loop.
            SQLsk = "SELECT t.tw_id, t.tw_symbol, t.tw_nazwa, t.tw_JednMiary, t.tw_IdGrupa, " & _
                " cast (0 as money) as ilosc, " & _
                 "t.tw_IdVatSp, t.tw_Rodzaj, v.vat_Stawka, v.vat_Symbol " & NewLine(1) & _
                "FROM dbo.tw__towar T LEFT JOIN dbo.sl_StawkaVAT V On t.tw_IdVatSp=V.vat_id " & _
                "WHERE T.tw_symbol="
            ' The flag set here is passed as the second argument of the first per-item select.
            ' Later items receive whatever the previous item left in it.
            IKT_Zapisz_StanyEPP = sql_Select(MyConn, True, MyTableMagazyn, sqlT, "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing)
            ' Records that at least one item failed or was skipped, so the closing message can
            ' warn even though the file is still written.
            Dim wystapily_bledy As Boolean = False
            For Each stan As CImportStany In Stany
                If sql_Select(MyConn, IKT_Zapisz_StanyEPP, MyTableSk, SQLsk & str2sqlQuot(stan.stSymbol, False), Nothing, Nothing, 1500, Nothing) Then
                    IKT_Zapisz_StanyEPP = True
                Else
                    LogResult("Błąd odczytu danych towarów dla symbolu: " & stan.stSymbol)
                    IKT_Zapisz_StanyEPP = False
                    wystapily_bledy = True
                End If
                If IKT_Zapisz_StanyEPP = True Then
                    ' A symbol must match exactly one product with a VAT rate. Zero matches,
                    ' several matches or a missing rate skip the item and log it.
                    If MyTableSk.Rows.Count = 1 AndAlso Not IsDBNull(MyTableSk.Rows(0)("vat_Stawka")) Then
                        Dim DRkom As DataRow = MyTableMagazyn.NewRow
                        Dim DRs As DataRow = MyTableSk.Rows(0)
                        Dim vTwVat As Decimal = DRs("vat_Stawka")
                        Dim vTwCena As Decimal
                        If stan.stCenaBrutto <> 0 Then
                            ' A gross price takes precedence and is converted to net: gross 123
                            ' with VAT 23 gives 123 / 123 * 100 = 100.00. The net price is used
                            ' only when the gross price is 0.
                            vTwCena = Math.Round((stan.stCenaBrutto / (100 + vTwVat)) * 100, 2)
                        Else
                            vTwCena = stan.stCenaNetto
                        End If
                        DRkom("tw_id") = DRs("tw_id")
                        DRkom("tw_symbol") = DRs("tw_symbol")
                        DRkom("tw_nazwa") = DRs("tw_nazwa")
                        DRkom("tw_JednMiary") = DRs("tw_JednMiary")
                        DRkom("tw_IdGrupa") = DRs("tw_IdGrupa")
                        DRkom("ilosc") = stan.stIlosc
                        DRkom("cena") = vTwCena
                        ' Value is the rounded net price times quantity, e.g. 100.00 × 3 = 300.00.
                        DRkom("wartosc") = Math.Round(vTwCena * stan.stIlosc, 2)
                        DRkom("tw_IdVatSp") = DRs("tw_IdVatSp")
                        DRkom("tw_Rodzaj") = DRs("tw_Rodzaj")
                        DRkom("vat_Stawka") = vTwVat
                        DRkom("vat_Symbol") = DRs("vat_Symbol")
                        ' Seria and Termin come from the import item, not from the product row.
                        DRkom("Seria") = stan.stSeria
                        DRkom("Termin") = stan.stTermin
                        MyTableMagazyn.Rows.Add(DRkom)
                    Else
                        LogResult("Błąd: Nie znaleziono towaru o symbolu: " & stan.stSymbol & " Eksport towaru pominięty" & NewLine(1))
                        wystapily_bledy = True
                    End If
                End If
            Next
            ' The return value depends only on genepp_remanent, so skipped items do not make the
            ' function return False. The entity and warehouse rows are taken from the current
            ' selections of cmb_ikt_pdm and cmb_ikt_Magazyn.
            IKT_Zapisz_StanyEPP = genepp_remanent(podmioty.Rows(cmb_ikt_pdm.SelectedIndex), DtIktMagazyn.Rows(cmb_ikt_Magazyn.SelectedIndex), PlikEPP, True, DataPW, True, 0, False, MyTableMagazyn, MyConn)
            ' When items were skipped, the success message carries a warning suffix instead of "
            ' poprawnie.".
            If IKT_Zapisz_StanyEPP Then LogResult("Zapisano plik" & IIf(wystapily_bledy, ". Uwaga !!! Wystąpiły błędy", " poprawnie.") & NewLine(1))
        Catch ex As Exception
            LogResult("Wystąpił bład zapisu pliku EPP. Opis błędu: " & ex.Message & NewLine(1))
            IKT_Zapisz_StanyEPP = False
        End Try
        Return IKT_Zapisz_StanyEPP
    End Function

    ''' <summary>
    ''' Same layout as the product export, with contractor positions written after the header.
    ''' </summary>
    Private Function IKT_Zapisz_KontrahenciEPP(ByVal PlikEPP As String, ByVal Firmy As List(Of CImportKH)) As Boolean
        IKT_Zapisz_KontrahenciEPP = True
        Try
            Using WriterEPP As StreamWriter = New StreamWriter(PlikEPP, False, System.Text.Encoding.GetEncoding(1250))
                IKT_Zapisz_KontrahenciEPP = IKT_EPPZapisz_Naglowek(WriterEPP, System.DateTime.Today, System.DateTime.Today, "1.05", "1250", "3")
                If IKT_Zapisz_KontrahenciEPP = True Then
                    IKT_Zapisz_KontrahenciEPP = IKT_EPPZapisz_FirmyPozycje(WriterEPP, Firmy)
                End If
            End Using
            If IKT_Zapisz_KontrahenciEPP = True Then
                LogResult("Zapisano plik poprawnie" & NewLine(1))
            End If
        Catch ex As Exception
            LogResult("Wystąpił bład zapisu pliku EPP. Opis błędu: " & ex.Message & NewLine(1))
            IKT_Zapisz_KontrahenciEPP = False
        End Try
        Return IKT_Zapisz_KontrahenciEPP
    End Function

    ''' <summary>
    ''' Searches DTIKTVat for a rate or a symbol and returns both through the ByRef parameters. A
    ''' negative requested rate searches by exact symbol, and any other rate searches by value. If
    ''' nothing matches, the outputs stay at -200 and "".
    ''' </summary>
    Private Sub ZnajdzStawkeVAT(ByVal SzukanaStawkaVAT As Decimal, ByVal SzukanySymbolVAT As String, ByRef ZnalezionaStawkaVAT As Decimal, ByRef ZnalezionySymbolVAT As String)
        ' -200 stays in place as the "not found" result whenever no row matches.
        ZnalezionaStawkaVAT = -200
        ZnalezionySymbolVAT = ""
        If SzukanaStawkaVAT < 0 Then 'nie Polski VAT  szukamy symbolu
            If Not String.IsNullOrEmpty(SzukanySymbolVAT) Then ' To na pewno nie jest Polski VAT więc symbolu VATu upewniamy się szukając go 
                For Each VDR As DataRow In DTIKTVat.Rows
                    If StrComp(VDR("vat_symbol"), SzukanySymbolVAT, CompareMethod.Binary) = 0 Then 'Use this to force a binary comparison.
                        ZnalezionySymbolVAT = SzukanySymbolVAT
                        ZnalezionaStawkaVAT = VDR("vat_stawka")
                        Exit For
                    End If
                Next
            End If
        Else
            For Each VDR As DataRow In DTIKTVat.Rows
                ' The first row with an equal rate wins, so for rate 0 the row order of DTIKTVat
                ' decides which symbol is returned.
                If VDR("vat_Stawka") = SzukanaStawkaVAT Then
                    ZnalezionySymbolVAT = VDR("vat_symbol")
                    ZnalezionaStawkaVAT = SzukanaStawkaVAT
                    Exit For
                End If
            Next
        End If
        ' A zero rate whose symbol is one of oo, zw, ex, ue or npo is replaced by a negative code,
        ' -5, -1, -2, -3 or -4 respectively. For example, a row with rate 0 and symbol "zw" yields
        ' -1.
        If ZnalezionaStawkaVAT = 0 And ZnalezionySymbolVAT = "oo" Then ZnalezionaStawkaVAT = -5
        If ZnalezionaStawkaVAT = 0 And ZnalezionySymbolVAT = "zw" Then ZnalezionaStawkaVAT = -1
        If ZnalezionaStawkaVAT = 0 And ZnalezionySymbolVAT = "ex" Then ZnalezionaStawkaVAT = -2
        If ZnalezionaStawkaVAT = 0 And ZnalezionySymbolVAT = "ue" Then ZnalezionaStawkaVAT = -3
        If ZnalezionaStawkaVAT = 0 And ZnalezionySymbolVAT = "npo" Then ZnalezionaStawkaVAT = -4
    End Sub

End Class
