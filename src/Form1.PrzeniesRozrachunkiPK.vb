' Looks up dictionary entries by name and carries open settlements from a source year's account
' into a target decree, alongside several form event handlers. PrzeniesRozrachunkiPK reads the
' settlements linked to decree lines on one account and side. For each one it adds a position on
' the destination account with a signed balance-day value, and in clearing mode it may switch the
' settlement type. It also appends records to the caller's ByRef arrays RozrachunkiDkr and
' RozrachunkiRozlicz, sums the transferred amounts and checks the sum against the expected amount.
' The remaining handlers fill account text boxes from a picker dialog, enable dependent copy
' options, and show or hide a checked-list popup placed under its text box.
Option Explicit On
Imports System.Data.SqlClient
Imports InsERT


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the table from CoSzukac and matches names with every space removed on both sides, so
    ''' an input of "Bank  Polski " matches a stored "Bank Polski". Only the first matching row is
    ''' used. The result keeps ID -1 and an empty Nazwa when nothing matches, when the query fails,
    ''' or when the kind is not handled.
    ''' </summary>
    Private Function PodajKatCh(ByVal Nazwa As String, ByVal CoSzukac As EnumKatCecha, ByVal SqlDstCon As SqlClient.SqlConnection) As KatResp
        Dim odp As New KatResp
        Dim sSQL As String
        Dim tb1 As New DataTable
        ' These defaults are the "not found" answer, and every early return hands them back
        ' unchanged.
        odp.ID = -1
        odp.Nazwa = ""

        ' Each branch ends its WHERE clause with "=", so the literal appended after the Select
        ' completes the condition.
        Select Case CoSzukac
            Case EnumKatCecha.CechaKh
                sSQL = "SELECT ckh_Id as ID, ckh_nazwa as Nazwa FROM dbo.sl_CechaKh " & _
                       "WHERE REPLACE (LTRIM (RTRIM (ckh_nazwa)),' ','')="
            Case EnumKatCecha.CechaTw
                sSQL = "SELECT ctw_Id as ID, ctw_nazwa as Nazwa FROM dbo.sl_CechaTw " & _
                       "WHERE REPLACE (LTRIM (RTRIM (ctw_nazwa)),' ','')="
            Case EnumKatCecha.GrupaKh
                sSQL = "SELECT grk_Id as ID, grk_nazwa as Nazwa FROM dbo.sl_GrupaKh " & _
                       "WHERE REPLACE (LTRIM (RTRIM (grk_nazwa)),' ','')="
            Case EnumKatCecha.GrupaTw
                sSQL = "SELECT grt_Id as ID, grt_nazwa as Nazwa FROM dbo.sl_GrupaTw " & _
                       "WHERE REPLACE (LTRIM (RTRIM (grt_nazwa)),' ','')="
            Case EnumKatCecha.Kategoria
                sSQL = "SELECT kat_Id as ID, kat_nazwa as Nazwa FROM dbo.sl_Kategoria " & _
                       "WHERE REPLACE (LTRIM (RTRIM (kat_nazwa)),' ','')="
            Case EnumKatCecha.FormaPlatnosci
                sSQL = "SELECT fp_Id as ID, fp_nazwa as Nazwa FROM dbo.sl_FormaPlatnosci " & _
                       "WHERE REPLACE (LTRIM (RTRIM (fp_nazwa)),' ','')="
            Case EnumKatCecha.Rabat
                sSQL = "SELECT rt_Id as ID, rt_nazwa as Nazwa FROM dbo.sl_Rabat " & _
                       "WHERE REPLACE (LTRIM (RTRIM (rt_nazwa)),' ','')="
            Case EnumKatCecha.Personel
                ' The stored surname and first name are joined with no separator before spaces are
                ' stripped, so an input of "Kowalski Jan" (stripped to "KowalskiJan") matches, but
                ' "Jan Kowalski" does not. Nazwa comes back as surname, a space, then first name.
                sSQL = "SELECT uz_Id as ID, LTRIM (RTRIM (uz_Nazwisko+' '+uz_Imie)) as Nazwa FROM dbo.pd_uzytkownik " & _
                       "WHERE REPLACE (uz_Nazwisko+uz_Imie,' ','')="
            Case EnumKatCecha.Panstwo
                sSQL = "SELECT pa_Id as ID, pa_nazwa as Nazwa FROM dbo.sl_Panstwo " & _
                       "WHERE REPLACE (LTRIM (RTRIM (pa_nazwa)),' ','')="
            Case EnumKatCecha.Region
                sSQL = "SELECT reg_id as ID, reg_Nazwa as Nazwa FROM dbo.sl_CrmRegion " & _
                       "WHERE REPLACE (LTRIM (RTRIM (reg_nazwa)),' ','')="
            Case EnumKatCecha.Branza
                sSQL = "SELECT bra_id as ID, bra_Nazwa as Nazwa FROM dbo.sl_CrmBranza " & _
                       "WHERE REPLACE (LTRIM (RTRIM (bra_nazwa)),' ','')="
            Case EnumKatCecha.CechaPr
                sSQL = "SELECT cpr_Id as ID, cpr_nazwa as Nazwa FROM dbo.sl_CechaPr  " & _
                       " WHERE REPLACE (LTRIM (RTRIM (cpr_nazwa)),' ','')="
            Case EnumKatCecha.GrupaPr
                sSQL = "SELECT grp_Id as ID, grp_nazwa as Nazwa FROM dbo.sl_GrupaPrac " & _
                       "WHERE REPLACE (LTRIM (RTRIM (grp_nazwa)),' ','')="
            Case EnumKatCecha.Wojewodztwo
                sSQL = "SELECT woj_Id as ID, woj_nazwa as Nazwa FROM dbo.sl_Wojewodztwo " & _
                       "WHERE REPLACE (LTRIM (RTRIM (woj_nazwa)),' ','')="
            Case EnumKatCecha.Gimna
                sSQL = "SELECT gm_Id as ID, gm_nazwa as Nazwa FROM dbo.sl_Gmina " & _
                       "WHERE REPLACE (LTRIM (RTRIM (gm_nazwa)),' ','')="
            Case EnumKatCecha.UrzadSkarbowy
                ' Here ID comes from adr_IdObiektu of the matching address record, not from the
                ' address row itself, and only rows of the one address type in the filter are
                ' searched.
                sSQL = "SELECT adr_IdObiektu as ID, adr_Nazwa as Nazwa FROM dbo.adr__Ewid " & _
                       "WHERE adr_TypAdresu=5 AND REPLACE (LTRIM (RTRIM (adr_nazwa)),' ','')="
            Case Else
                ' This query has no FROM, so it can return at most the single row (-1, ''), and
                ' that only when the stripped name is empty. Either way the answer equals the
                ' defaults.
                sSQL = "SELECT -1 as ID, '' as Nazwa WHERE ''="
        End Select

        ' The name is trimmed and all its spaces removed to mirror the REPLACE applied to the
        ' column, then str2sqlQuot turns it into the SQL literal.
        sSQL = sSQL & str2sqlQuot(Nazwa.Trim.Replace(" ", ""), False)
        ' A failed query returns the default answer; the message text is handed to sql_Select for
        ' its own error reporting.
        If Not sql_Select(SqlDstCon, True, tb1, sSQL, "Błąd sprawdzania danych", Nothing, 1500, Nothing) Then Return odp

        If tb1.Rows.Count > 0 Then
            odp.ID = CInt(tb1.Rows(0).Item("ID"))
            odp.Nazwa = CStr(tb1.Rows(0).Item("Nazwa"))
        End If

        Return odp
    End Function


    ''' <summary>
    ''' Returns False only when the settlement query fails. Per-row errors and a total mismatch are
    ''' logged, but the result stays True. iPrzeniesStornujac selects the mode: 0 is a plain
    ''' transfer, 1 posts on the opposite side, and 2 keeps the source side but negates the amount.
    ''' Any value above 0 also turns on clearing behaviour: text prefixes, type mapping and
    ''' RozrachunkiRozlicz entries. Both arrays are grown by reading .Length, so the caller must
    ''' pass initialised arrays.
    ''' </summary>
    Private Function PrzeniesRozrachunkiPK(ByVal sqlSrcCon As SqlClient.SqlConnection, ByVal iSrcIdRoku As Integer, ByVal sKontoSrc As String, ByVal sKontoDst As String, ByRef oBoPoz As BOPozycja, ByVal StronaKontaSrc As DekretStronaKontaEnum, ByVal dKwota As Decimal, ByRef oDkrDst As Dekret, ByVal iPrzeniesStornujac As Integer, ByVal iKontoZrodloKart As Integer, ByRef RozrachunkiRozlicz() As StrRozrachRozl, ByRef RozrachunkiDkr() As StrRozrachRozl, ByRef dKwotaPrzeniesiona As Decimal, ByVal bGTWersjaPP As Boolean) As Boolean
        Dim sSQL As String
        Dim bRozrachProces As Boolean
        Dim tbRoz As New DataTable
        Dim dTemp As Decimal
        Dim dkwotaOP As Decimal
        Dim dkwotaOPbuf As Decimal
        Dim dStronaKonta As DekretStronaKontaEnum
        Dim dKursPrzel As Decimal
        Dim sRodzajStrony As String
        Dim sWaluta As String
        Dim sNumDok As String
        Dim sTransakcja As String
        Dim LpRozDkr As Decimal
        Dim LpRoz As Decimal
        Dim TypRozr_dkr_inv As DokFinTypEnum
        Dim sRodzajRozr_inv As String
        Dim dwartoscBils_RNDB As Decimal               'Wartość bilansowa 
        Dim bPomniejsza As Boolean             'Wartość PLUS czy Minus
        Dim bKorekta As Boolean
        Dim dtDataWyst As Date
        Dim dtTerminPlat As Date
        Dim dtDataRozr As Date
        Dim oDekretPozycja As DkrPozycja
        Dim iTempINT As Integer
        Dim Typ_new As DokFinTypEnum
        Dim bDokFin As Boolean
        Dim bZmianaTypu As Boolean


        ' dTemp holds the running total of signed amounts actually transferred; it becomes
        ' dKwotaPrzeniesiona.
        dTemp = 0
        ' Joins settlements to their decree links and decree lines of the source year, limited to
        ' sKontoSrc and to lines with a nonzero amount on the requested side. WartoscBilansowa is
        ' computed by a database function for that year, and strona is 2 when the Wn amount is
        ' NULL and 1 otherwise.
        sSQL = "SELECT P.dko_Konto, P.dko_Id, strona = CASE WHEN P.dko_KwotaWn IS NULL THEN 2 ELSE 1 END, " & _
                "WartoscBilansowa = dbo.fnFinanse_WartoscRozNaDzienBilansowy(nzf_Id, " & iSrcIdRoku.ToString & "), " & _
                "D.nzd_Pomniejsza, N.* " & _
            "FROM nz__Finanse N INNER JOIN nz_RozDekret D ON N.nzf_Id = D.nzd_IdRozrachunku INNER JOIN dkr_Pozycja P ON D.nzd_IdDekretu = P.dko_Id " & _
            " WHERE dko_IdRoku = " & iSrcIdRoku.ToString & " AND nzd_IdRoku = " & iSrcIdRoku.ToString & _
            " AND nzd_Status = 5 And dko_Konto=" & str2sqlQuot(sKontoSrc, False) & _
                       " AND " & If(StronaKontaSrc = DekretStronaKontaEnum.gtaStronaMa, "dko_KwotaMa<>0", "dko_KwotaWn<>0")
        bRozrachProces = sql_Select(sqlSrcCon, True, tbRoz, sSQL, "Bład odczytu rozrachunków BO dla konta: " & sKontoSrc, Nothing, 1500, Nothing)
        ' When the query succeeds but returns no rows, the loop is skipped, dTemp stays 0, and a
        ' mismatch is logged if dKwota is nonzero.
        If Not bRozrachProces Then Return bRozrachProces

        'Dla każdego rozrachunku tworzę pozycję dekretu
        sRodzajStrony = Strings.Left(If(iPrzeniesStornujac > 0, "Rozliczenie Konta. ", "") & "Przeniesienie salda " & sKontoSrc, 144)
        ' For example, a Ma source gives Wn in mode 1 and stays Ma in modes 0 and 2; the sign flip
        ' for mode 2 is applied later to the amount, not to the side.
        dStronaKonta = If(iPrzeniesStornujac = 1, If(StronaKontaSrc = DekretStronaKontaEnum.gtaStronaMa, DekretStronaKontaEnum.gtaStronaWn, DekretStronaKontaEnum.gtaStronaMa), If(iPrzeniesStornujac = 2, StronaKontaSrc, StronaKontaSrc))

        For Each oRowRoz As DataRow In tbRoz.Rows
            Try
                ' These per-row values are reset so one row cannot inherit another's data. The
                ' 1900-01-01 dates mean "no date", which the 1910 test further down relies on.
                sRodzajRozr_inv = ""
                sNumDok = ""
                sWaluta = "PLN"
                TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypNal
                iTempINT = -1
                sTransakcja = ""
                bKorekta = False
                dwartoscBils_RNDB = -1
                dKursPrzel = 1
                dtDataWyst = New Date(1900, 1, 1)
                dtTerminPlat = New Date(1900, 1, 1)

                If Not IsDBNull(oRowRoz.Item("nzf_NumerPelny")) Then sNumDok = oRowRoz.Item("nzf_NumerPelny").ToString
                If Not IsDBNull(oRowRoz.Item("nzf_IdWaluty")) Then sWaluta = oRowRoz.Item("nzf_IdWaluty").ToString
                If Not IsDBNull(oRowRoz.Item("nzf_Kurs")) Then dKursPrzel = CDec(oRowRoz.Item("nzf_Kurs"))
                If Not IsDBNull(oRowRoz.Item("nzf_NumerPelny")) Then sNumDok = oRowRoz.Item("nzf_NumerPelny").ToString
                If Not IsDBNull(oRowRoz.Item("nzf_Transakcja")) Then sTransakcja = oRowRoz.Item("nzf_Transakcja").ToString
                ' A NULL balance value leaves -1, which fails the "> 0" test below, so such a row
                ' is only logged as skipped.
                If Not IsDBNull(oRowRoz.Item("WartoscBilansowa")) Then dwartoscBils_RNDB = CDec(oRowRoz.Item("WartoscBilansowa"))                  'z roku bilansowego
                If Not IsDBNull(oRowRoz.Item("nzd_Pomniejsza")) Then bPomniejsza = CBool(oRowRoz.Item("nzd_Pomniejsza"))
                If Not IsDBNull(oRowRoz.Item("nzf_Korekta")) Then bKorekta = CBool(oRowRoz.Item("nzf_Korekta"))
                If Not IsDBNull(oRowRoz.Item("nzf_Data")) Then dtDataWyst = CDate(oRowRoz.Item("nzf_Data"))
                If Not IsDBNull(oRowRoz.Item("nzf_TerminPlatnosci")) Then dtTerminPlat = CDate(oRowRoz.Item("nzf_TerminPlatnosci"))
                ' A NULL type leaves -1, which casts to no handled enum member and lands in Case
                ' Else.
                If Not IsDBNull(oRowRoz.Item("nzf_Typ")) Then iTempINT = CInt(oRowRoz.Item("nzf_Typ"))
                TypRozr_dkr_inv = CType(iTempINT, DokFinTypEnum)
                ' This is assigned on the whole decree for every row, so after the loop it holds
                ' the number of the last row processed. It is truncated to 30 characters.
                oDkrDst.DokumentZrodlowy = Strings.Left(If(iPrzeniesStornujac > 0, "Rozl: ", "") & sNumDok, 30)

                ' The position is added and its amount set before the value test, so it exists for
                ' every row that gets this far, including rows later logged as skipped.
                oDekretPozycja = CType(oDkrDst.Pozycje.Dodaj(), DkrPozycja)
                oDekretPozycja.Konto = sKontoDst
                oDekretPozycja.Tresc = sRodzajStrony
                oDekretPozycja.Waluta = sWaluta
                oDekretPozycja.WalutaKurs = dKursPrzel
                ' The sign comes from nzd_Pomniejsza. For example, a balance value of 1200 with
                ' Pomniejsza True gives dkwotaOP = -1200.
                dkwotaOP = dwartoscBils_RNDB * If(bPomniejsza, -1, 1)
                dkwotaOPbuf = dkwotaOP

                ' Modes 0 and 1 post the signed amount on dStronaKonta; any other value posts it
                ' negated. Mode 1 therefore reverses by changing side, and mode 2 reverses by
                ' changing sign.
                If iPrzeniesStornujac = 1 Then
                    oDekretPozycja.PoprawKwote(dkwotaOP, dStronaKonta)
                ElseIf iPrzeniesStornujac = 0 Then
                    oDekretPozycja.PoprawKwote(dkwotaOP, dStronaKonta)
                Else
                    oDekretPozycja.PoprawKwote(dkwotaOP * -1, dStronaKonta)
                End If

                oDekretPozycja.Rozrachunek.NumerPelny = Strings.Left(If(iPrzeniesStornujac > 0, "Rozliczenie: ", "") & sNumDok, 144)
                oDekretPozycja.Rozrachunek.Data = oDkrDst.DataDekretacji
                ' The test uses the unsigned balance value, so reducing entries with a positive
                ' value still go on, carrying their negative dkwotaOP.
                If dwartoscBils_RNDB > 0 Then
                    bDokFin = False
                    ' In clearing mode, payments (KP, BP, SplNal) become receivable NAL, NAL
                    ' becomes SplNal, and the exchange-difference types RD and RU swap. In plain
                    ' mode, payments become SplNal and the other handled types keep their kind.
                    ' For example, KW becomes ZOB in clearing mode and SZOB in plain mode.
                    Select Case TypRozr_dkr_inv
                        Case DokFinTypEnum.gtaDokFinTypKP, DokFinTypEnum.gtaDokFinTypBP, DokFinTypEnum.gtaDokFinTypSplNal
                            bDokFin = True
                            If iPrzeniesStornujac > 0 Then
                                Typ_new = DokFinTypEnum.gtaDokFinTypNal
                                sRodzajRozr_inv = "NAL"
                            Else
                                Typ_new = DokFinTypEnum.gtaDokFinTypSplNal
                                sRodzajRozr_inv = "SNAL"
                            End If
                        Case DokFinTypEnum.gtaDokFinTypKW, DokFinTypEnum.gtaDokFinTypBW, DokFinTypEnum.gtaDokFinTypSplZob
                            bDokFin = True
                            If iPrzeniesStornujac > 0 Then
                                Typ_new = DokFinTypEnum.gtaDokFinTypZob
                                sRodzajRozr_inv = "ZOB"
                            Else
                                Typ_new = DokFinTypEnum.gtaDokFinTypSplZob
                                sRodzajRozr_inv = "SZOB"
                            End If
                        Case DokFinTypEnum.gtaDokFinTypNal
                            bDokFin = True
                            If iPrzeniesStornujac > 0 Then
                                Typ_new = DokFinTypEnum.gtaDokFinTypSplNal
                                sRodzajRozr_inv = "SNAL"
                            Else
                                Typ_new = DokFinTypEnum.gtaDokFinTypNal
                                sRodzajRozr_inv = "NAL"
                            End If
                        Case DokFinTypEnum.gtaDokFinTypZob
                            bDokFin = True
                            If iPrzeniesStornujac > 0 Then
                                Typ_new = DokFinTypEnum.gtaDokFinTypSplZob
                                sRodzajRozr_inv = "SZOB"
                            Else
                                Typ_new = DokFinTypEnum.gtaDokFinTypZob
                                sRodzajRozr_inv = "ZOB"
                            End If
                        Case DokFinTypEnum.gtaDokFinTypRozKursDodat
                            bDokFin = True
                            If iPrzeniesStornujac > 0 Then
                                Typ_new = DokFinTypEnum.gtaDokFinTypRozKursUjemn
                                sRodzajRozr_inv = "RU"
                            Else
                                Typ_new = DokFinTypEnum.gtaDokFinTypRozKursDodat
                                sRodzajRozr_inv = "RD"
                            End If
                        Case DokFinTypEnum.gtaDokFinTypRozKursUjemn
                            bDokFin = True
                            If iPrzeniesStornujac > 0 Then
                                Typ_new = DokFinTypEnum.gtaDokFinTypRozKursDodat
                                sRodzajRozr_inv = "RD"
                            Else
                                Typ_new = DokFinTypEnum.gtaDokFinTypRozKursUjemn
                                sRodzajRozr_inv = "RU"
                            End If

                            'Pozostałe typy rozrachunków, nigdy nie powstają za pomocą startowego, nie przeksięgowujemy ich
                        Case Else
                            bDokFin = False
                    End Select

                    If bDokFin Then
                        ' Compares against the type the position's settlement has after Dodaj and
                        ' PoprawKwote; RozrachunekZmienTyp is called only when the types differ.
                        bZmianaTypu = (Typ_new <> oDekretPozycja.Rozrachunek.Typ)
                        If bZmianaTypu Then
                            oDekretPozycja.RozrachunekZmienTyp(Typ_new)
                        End If

                        'Rejestruje rozrachunki przepięte, może to posłuzyć do jakiegoś logu
                        If bZmianaTypu Then
                            ' Only type changes that end in NAL or ZOB are recorded. The current
                            ' Length is used as the new index, so each record grows the array by
                            ' exactly one, and Kwota holds the unsigned balance value.
                            If Typ_new = DokFinTypEnum.gtaDokFinTypNal Or Typ_new = DokFinTypEnum.gtaDokFinTypZob Then
                                LpRozDkr = RozrachunkiDkr.Length
                                ReDim Preserve RozrachunkiDkr(CInt(LpRozDkr))
                                RozrachunkiDkr(CInt(LpRozDkr)).TypRozr = Typ_new
                                RozrachunkiDkr(CInt(LpRozDkr)).PozLP = oDekretPozycja.Lp
                                RozrachunkiDkr(CInt(LpRozDkr)).Konto = CStr(oDekretPozycja.Konto)
                                RozrachunkiDkr(CInt(LpRozDkr)).Kwota = dwartoscBils_RNDB
                                RozrachunkiDkr(CInt(LpRozDkr)).Waluta = sWaluta
                                ' Payment term and correction flag are filled only when the
                                ' original type was also NAL or ZOB; in clearing mode the term is
                                ' the decree date, otherwise the original term.
                                If TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypNal Or TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypZob Then
                                    If iPrzeniesStornujac > 0 Then
                                        dtDataRozr = oDkrDst.DataDekretacji
                                        RozrachunkiDkr(CInt(LpRozDkr)).TerminPla = dtDataRozr
                                        If Not IsDBNull(bKorekta) Then
                                            RozrachunkiDkr(CInt(LpRozDkr)).Korekta = bKorekta
                                        Else
                                            RozrachunkiDkr(CInt(LpRozDkr)).Korekta = False
                                        End If
                                    Else
                                        If Not IsDBNull(dtTerminPlat) Then
                                            RozrachunkiDkr(CInt(LpRozDkr)).TerminPla = dtTerminPlat
                                        Else
                                            RozrachunkiDkr(CInt(LpRozDkr)).TerminPla = New Date(1900, 1, 1)
                                        End If
                                        If Not IsDBNull(bKorekta) Then
                                            RozrachunkiDkr(CInt(LpRozDkr)).Korekta = bKorekta
                                        Else
                                            RozrachunkiDkr(CInt(LpRozDkr)).Korekta = False
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Clearing mode moves the settlement date to the decree date. The payment
                        ' term is moved too, but only when the current, original and new types are
                        ' all NAL or ZOB.
                        If iPrzeniesStornujac > 0 Then
                            dtDataRozr = oDkrDst.DataDekretacji
                            If oDekretPozycja.Rozrachunek.Data <> dtDataRozr Then oDekretPozycja.Rozrachunek.Data = dtDataRozr   'tylko przy storno rozliczenia, domyślnie data rozrachunku = data dekretacji

                            If (oDekretPozycja.Rozrachunek.Typ = DokFinTypEnum.gtaDokFinTypNal Or oDekretPozycja.Rozrachunek.Typ = DokFinTypEnum.gtaDokFinTypZob) AndAlso _
                                (TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypNal Or TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypZob) AndAlso _
                                (Typ_new = DokFinTypEnum.gtaDokFinTypNal Or Typ_new = DokFinTypEnum.gtaDokFinTypZob) Then

                                oDekretPozycja.Rozrachunek.TerminPlatnosci = dtDataRozr
                            End If

                        Else
                            ' Exchange-difference settlements keep their date. Every other type
                            ' goes back to its original issue date, as the comment on that line
                            ' explains.
                            If oDekretPozycja.Rozrachunek.Typ = DokFinTypEnum.gtaDokFinTypRozKursUjemn Or oDekretPozycja.Rozrachunek.Typ = DokFinTypEnum.gtaDokFinTypRozKursDodat Or _
                                TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypRozKursUjemn Or TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypRozKursDodat Then
                            Else
                                oDekretPozycja.Rozrachunek.Data = dtDataWyst                              'przywracam datę rozrachunku wystąpienia, bo zmienniłem typ (nowy dekret rozliczający inne rozrzachunki, moze być innej daty niż rozliczany rozrachunek
                            End If

                            If (oDekretPozycja.Rozrachunek.Typ = DokFinTypEnum.gtaDokFinTypNal Or oDekretPozycja.Rozrachunek.Typ = DokFinTypEnum.gtaDokFinTypZob) AndAlso _
                                (TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypNal Or TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypZob) Then

                                ' 1910 separates real terms from the 1900-01-01 "no date" default,
                                ' so a missing term is never copied.
                                If dtTerminPlat > #1/1/1910# Then
                                    oDekretPozycja.Rozrachunek.TerminPlatnosci = dtTerminPlat
                                End If
                            End If

                        End If

                        ' Exchange differences are left out of RozrachunkiRozlicz. Each other row
                        ' stores the old settlement id, the signed dkwotaOP, the position's Lp and
                        ' the new type, with IdNew starting at -1. StronaMa is True when the
                        ' position's Ma currency amount is positive.
                        If iPrzeniesStornujac > 0 Then
                            If TypRozr_dkr_inv <> DokFinTypEnum.gtaDokFinTypRozKursDodat And TypRozr_dkr_inv <> DokFinTypEnum.gtaDokFinTypRozKursUjemn Then
                                LpRoz = RozrachunkiRozlicz.Length
                                ReDim Preserve RozrachunkiRozlicz(CInt(LpRoz))

                                RozrachunkiRozlicz(CInt(LpRoz)).IdNew = -1
                                RozrachunkiRozlicz(CInt(LpRoz)).PozLP = oDekretPozycja.Lp
                                RozrachunkiRozlicz(CInt(LpRoz)).IdOld = CInt(oRowRoz.Item("nzf_id"))
                                RozrachunkiRozlicz(CInt(LpRoz)).Kwota = dkwotaOP
                                RozrachunkiRozlicz(CInt(LpRoz)).Konto = CStr(oDekretPozycja.Konto)
                                RozrachunkiRozlicz(CInt(LpRoz)).StronaMa = CBool(Not IsDBNull(oDekretPozycja.KwotaMaWaluta) AndAlso oDekretPozycja.KwotaMaWaluta > 0)
                                RozrachunkiRozlicz(CInt(LpRoz)).Waluta = oDekretPozycja.Waluta
                                RozrachunkiRozlicz(CInt(LpRoz)).Numer = sNumDok
                                RozrachunkiRozlicz(CInt(LpRoz)).TypRozr = Typ_new
                            End If
                        Else
                            ' In plain mode the correction flag is copied only when a NAL or ZOB
                            ' settlement kept its original type.
                            If (TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypNal Or TypRozr_dkr_inv = DokFinTypEnum.gtaDokFinTypZob) AndAlso _
                                (oDekretPozycja.Rozrachunek.Typ = TypRozr_dkr_inv) Then
                                If bKorekta Then
                                    oDekretPozycja.Rozrachunek.Korekta = True
                                End If
                            End If
                        End If
                        ' The total counts the settlement's starting value with the sign of
                        ' dkwotaOP. For example, WartoscPoczatkowa 500 with dkwotaOP -500 adds
                        ' -500 to dTemp. Rows whose type falls into Case Else add nothing.
                        dkwotaOPbuf = oDekretPozycja.Rozrachunek.WartoscPoczatkowa * If(dkwotaOP >= 0, 1, -1)
                        dTemp = dTemp + dkwotaOPbuf
                        ' The amount format groups digits with spaces, and the Replace then strips
                        ' them, so the log shows plain numbers such as 1234.56 (the decimal mark
                        ' follows the current culture).
                        LogResult("   Rozrachunek " & sRodzajRozr_inv & " nr " & sNumDok.Trim & " Kwota: " & dwartoscBils_RNDB.ToString("### ### ### ### ##0.00").Trim.Replace(" ", "") & " " & sWaluta & " Kwota Bilansowa: " & dkwotaOPbuf.ToString("### ### ### ### ##0.00").Trim.Replace(" ", "") & " PLN " & If(dStronaKonta = DekretStronaKontaEnum.gtaStronaMa, "Ma", "Wn") & " Kwota Narastająco: " & dTemp.ToString("### ### ### ### ##0.00").Trim.Replace(" ", "") & " PLN" & NewLine(1))
                    End If
                Else
                    ' sRodzajRozr_inv is still empty at this point, because the type mapping runs
                    ' only for positive values.
                    LogResult("   Pominięto rozrachunek " & sRodzajRozr_inv & " o wartości 0: " & sNumDok & " " & sTransakcja & " Wartość początkowa: " & oRowRoz.Item("nzf_WartoscPierwotnaWaluta").ToString & " " & sWaluta & " Pozostało:  " & dwartoscBils_RNDB.ToString("### ### ### ### ##0.00").Trim.Replace(" ", "") & " PLN" & NewLine(1))
                End If
            Catch ex As Exception
                ' A failure on one settlement is reported and logged, and the loop continues with
                ' the next row. This code does not remove a position already added for the failing
                ' row.
                blad("Błąd zapisu rozrachunku", ex, Nothing, Nothing)
                LogResult("   " & "BŁĄD !!!! " & "Zapisu rozrachunku" & NewLine(1))
            End Try
        Next

        'Weryfikacja Różnicy na kontach Rozrachunkowych
        If dKwota <> dTemp Then
            ' A mismatch is only logged; the function still returns True and hands back the amount
            ' actually summed.
            LogResult("   " & "!!!! Błąd rozrachunków !!! Błędna kwota w wyniku przeniesiena rozrachunków: Kwota oczekiwana: " & dKwota.ToString & " Przeniesiona: " & dTemp.ToString & NewLine(1))
        End If

        dKwotaPrzeniesiona = dTemp

        Return bRozrachProces
    End Function


    ''' <summary>
    ''' Opens the account picker on DtBoKontaDst, limited to balance accounts and allowing non-leaf
    ''' accounts. The text box changes only when the picker reports a result with exactly one
    ''' account selected.
    ''' </summary>
    Private Sub bt_bo_kontoOd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_bo_kontoOd.Click
        Dim oWyb As New GT_WyborKontaRewizor
        oWyb.DTPlanKont = DtBoKontaDst
        oWyb.CzyTylkoLisc = False
        oWyb.CzyBilansowe = True
        oWyb.ShowDialog()
        If oWyb.KontaWynik AndAlso oWyb.WybraneKonta.Rows.Count = 1 Then tx_bo_kontoOd.Text = CStr(oWyb.WybraneKonta.Rows(0).Item("ko_nr"))
        oWyb.Close()
        oWyb.Dispose()
    End Sub


    ''' <summary>
    ''' Works the same way as the lower-bound picker but fills the upper-bound text box.
    ''' </summary>
    Private Sub bt_bo_kontoDo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_bo_kontoDo.Click
        Dim oWyb As New GT_WyborKontaRewizor
        oWyb.DTPlanKont = DtBoKontaDst
        oWyb.CzyTylkoLisc = False
        oWyb.CzyBilansowe = True
        oWyb.ShowDialog()
        If oWyb.KontaWynik AndAlso oWyb.WybraneKonta.Rows.Count = 1 Then tx_bo_kontoDo.Text = CStr(oWyb.WybraneKonta.Rows(0).Item("ko_nr"))
        oWyb.Close()
        oWyb.Dispose()
    End Sub


    ''' <summary>
    ''' Only shows an informational tip on the control; no copy action runs from this click.
    ''' </summary>
    Private Sub plus_importKart_Click(sender As Object, e As EventArgs) Handles plus_importKart.Click
        tipshowtbc(plus_importKart, "Opcja wymaga CynoZa PLUS", True)
    End Sub

    ''' <summary>
    ''' Like the handler above, but uses tipshowtbc3 for this control.
    ''' </summary>
    Private Sub plus_kopiowanie_ksg_Click(sender As Object, e As EventArgs) Handles plus_kopiowanie_ksg.Click
        tipshowtbc3(plus_kopiowanie_ksg, "Opcja wymaga CynoZa PLUS", True)
    End Sub

    ''' <summary>
    ''' Enabling the combo also selects its first entry when nothing is selected, so an enabled
    ''' combo always has a choice.
    ''' </summary>
    Private Sub ch_cpy_Rew_AnalKh_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_Rew_AnalKh.CheckedChanged
        If ch_cpy_Rew_AnalKh.Checked Then
            cmb_cpy_Rew_AnalKh.Enabled = True
            If cmb_cpy_Rew_AnalKh.SelectedIndex = -1 Then
                cmb_cpy_Rew_AnalKh.SelectedIndex = 0
            End If
            Return
        End If
        cmb_cpy_Rew_AnalKh.Enabled = False
    End Sub

    ''' <summary>
    ''' Checking forces its prerequisite copy options on (VAT records, registers, categories, own
    ''' cards) and enables and checks the two sub-options. Unchecking disables and clears only the
    ''' sub-options and their labels, leaving the prerequisites checked. ZaznaczID(-1, True) is
    ''' called only when opc_cpy_Kat exists and reports itself initialised.
    ''' </summary>
    Private Sub ch_cpy_Rew_SchemImp_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_Rew_SchemImp.CheckedChanged
        If ch_cpy_Rew_SchemImp.Checked Then
            ch_cpy_Rew_EwidVat.Checked = True
            ch_cpy_Rew_RejKsg.Checked = True
            ch_cpy_Kategorie.Checked = True
            If opc_cpy_Kat Is Nothing = False AndAlso opc_cpy_Kat.Zainicjowany Then
                opc_cpy_Kat.ZaznaczID(-1, True)
            End If
            ch_cpy_Rew_KartWlasne.Checked = True
            ch_cpy_Rew_SchemImpSynch.Enabled = True
            ch_cpy_Rew_SchemImpSynch.Checked = True
            ch_cpy_Rew_SchemImpOff.Enabled = True
            ch_cpy_Rew_SchemImpOff.Checked = True
            lb_cpy_Rew_SchemImpSynch1.Enabled = True
            lb_cpy_Rew_SchemImpSynch2.Enabled = True
            lk_cpy_sch_im.Enabled = True
            Return
        End If
        ch_cpy_Rew_SchemImpSynch.Enabled = False
        ch_cpy_Rew_SchemImpSynch.Checked = False
        lb_cpy_Rew_SchemImpSynch1.Enabled = False
        lb_cpy_Rew_SchemImpSynch2.Enabled = False
        ch_cpy_Rew_SchemImpOff.Enabled = False
        ch_cpy_Rew_SchemImpOff.Checked = False
        lk_cpy_sch_im.Enabled = False
    End Sub

    ''' <summary>
    ''' Copying registers requires VAT records, so checking it also checks those. Unchecking it
    ''' changes nothing else.
    ''' </summary>
    Private Sub ch_cpy_Rew_RejKsg_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_Rew_RejKsg.CheckedChanged
        If ch_cpy_Rew_RejKsg.Checked Then
            ch_cpy_Rew_EwidVat.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Both stamp links follow the checkbox state directly.
    ''' </summary>
    Private Sub ch_cpy_Rew_PieczecieKsg_CheckedChanged(sender As Object, e As EventArgs) Handles ch_cpy_Rew_PieczecieKsg.CheckedChanged
        lk_cpy_piecz.Enabled = ch_cpy_Rew_PieczecieKsg.Checked
        lk_cpy_piecz_wyb.Enabled = ch_cpy_Rew_PieczecieKsg.Checked
    End Sub

    ''' <summary>
    ''' Works as a toggle. The count label is refreshed first; a visible list is then closed through
    ''' chl_cpy_wybrano, and a hidden list is placed, shown and focused while the label is hidden.
    ''' </summary>
    Private Sub pb_cpy_pdm_dst_Click(sender As Object, e As EventArgs) Handles pb_cpy_pdm_dst.Click

        lb_cpy_pdm_dst_wybr.Text = "Wybrano: " & chl_cpy_pdm_dst.CheckedItems.Count.ToString()
        chl_cpy_Location()
        If chl_cpy_pdm_dst.Visible Then
            chl_cpy_wybrano()
        Else
            chl_cpy_pdm_dst.Visible = True
            lb_cpy_pdm_dst_wybr.Visible = False
            chl_cpy_pdm_dst.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Checks items from index 0 to Count - 4, leaving the last three items as they are.
    ''' </summary>
    Private Sub mnu_cpy_chl_zaznacz_Click(sender As Object, e As EventArgs) Handles CopySelectAllMenuItem.Click
        Dim i As Integer
        For i = 0 To chl_cpy_pdm_dst.Items.Count - 4
            chl_cpy_pdm_dst.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Unlike the select-all handler, this one clears every item.
    ''' </summary>
    Private Sub mnu_cpy_chl_Odznacz_Click(sender As Object, e As EventArgs) Handles CopyDeselectAllMenuItem.Click
        Dim i As Integer
        For i = 0 To chl_cpy_pdm_dst.Items.Count - 1
            chl_cpy_pdm_dst.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Leaving the list closes it through chl_cpy_wybrano unless focus moved to its own text box,
    ''' so clicking that box does not close it first.
    ''' </summary>
    Private Sub chl_cpy_pdm_dst_lostfocus(sender As Object, e As EventArgs) Handles chl_cpy_pdm_dst.LostFocus
        If tx_cpy_pdm_dst.Focused = False Then chl_cpy_wybrano()
    End Sub

    ''' <summary>
    ''' Puts the list directly below the text box at the same X, and BringToFront makes it draw over
    ''' neighbouring controls.
    ''' </summary>
    Private Sub chl_cpy_Location()
        chl_cpy_pdm_dst.Location = New Point(tx_cpy_pdm_dst.Location.X, tx_cpy_pdm_dst.Location.Y + tx_cpy_pdm_dst.Size.Height)
        chl_cpy_pdm_dst.BringToFront()

    End Sub

End Class
