' Imports or updates a list of product records through the InsERT COM object model, using SQL only
' to find which existing record each import row matches. For each row the method builds a lookup
' query from the chosen matching key and classifies the result as not found, exactly one match or
' ambiguous. It then either creates a new product of the requested kind or loads the existing one,
' copies the import fields onto it, and saves, closes and releases it. Per-row failures are logged
' and the loop moves on. Only user cancellation makes the method return False.
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when the user cancels; failures on single rows just set BylBlad1, which
    ''' changes the closing log message but not the result. The form's "fix existing records"
    ''' checkbox, the TylkoPoprawaSfera flag, the numbered field mappings tested through
    ''' CzyJestMapowanie and the GT version number together decide which fields are written or
    ''' cleared.
    ''' </summary>
    Private Function IKT_Zapisz_TowarySfera(oSGT As InsERT.Subiekt,
                                            oNav As InsERT.Navireo,
                                            CzyNavireo As Boolean,
                                            Towary As List(Of CImportTowary),
                                            myConn As SqlConnection,
                                            TylkoPoprawaSfera As Boolean,
                                            LWersjaGT As Integer,
                                            IdRodzajUzgodnienia As Integer) As Boolean

        ' Default result; the only place it is changed is the cancellation branch after the loop.
        IKT_Zapisz_TowarySfera = True

        ' Set only when the user cancels; it stops the loop and makes the method return False.
        Dim BladKrytyczny As Boolean = False

        ' Any skipped, ambiguous or failed row sets this; it only selects the final summary
        ' message.
        Dim BylBlad1 As Boolean = False

        Dim CzyPoprawiacIstniejace As Boolean

        ' True only when an existing, editable product is being updated; it turns on the duplicate
        ' check for additional barcodes further down.
        Dim CzyDodac As Boolean

        Dim CzyDodacKod As Boolean

        ' Marks a freshly created product so that Symbol and Nazwa are always written, even when
        ' the target already has a value.
        Dim CzyNowy As Boolean

        Dim oTowarSferaT As InsERT.Towar = Nothing

        ' Holds the product's original Aktywny state. New products keep True, so the final step
        ' only switches a product back to inactive when it was inactive before.
        Dim OstrzezenieDodano As Boolean

        Dim pInt As Integer

        Dim wInt As Integer

        Dim txtZapytanie As String

        Dim oKontrahentSferaT As InsERT.Kontrahent

        Dim nTowIndexs As Integer

        Dim RozmiaryTowarow As Integer

        Dim licznik As Integer

        Dim nCenaID As InsERT.TwCena

        Dim IntSlownik As Wspolne_RALSAZA.SlownikRezultat

        Dim KodKreskTow As InsERT.TwKodKreskowy

        Dim CzyIstnieje As Boolean

        Dim txtIdent As String

        Dim opis As String

        ' One DataTable reused for every lookup query in the loop.
        Dim dxm As New DataTable

        licznik = 1

        ' The checkbox is read once, so changing it while the import runs has no effect on this
        ' run.
        CzyPoprawiacIstniejace = ch_ikt_PoprawIstniejaceRekordy.Checked

        RozmiaryTowarow = Towary.Count

        For Each nTow As CImportTowary In Towary

            CzyDodac = False
            ' Pumps the message queue on every fifth counter value (for example 10 / 5 = 2 =
            ' Int(2)). This keeps the form responsive and lets the cancel flag below be set while
            ' the loop runs.
            If licznik / 5 = Int(licznik / 5) Then Application.DoEvents()
            ' Cancellation stops at the start of a row. Rows already written by Zapisz in earlier
            ' iterations stay saved; nothing here undoes them.
            If _cancelState.Przerwij Then
                Call LogResult(Wspolne_RALSAZA.NewLine(1) & Wspolne_RALSAZA.NewLine(1) & "!!! PRZERWANO !!!")
                BladKrytyczny = True
                Exit For
            End If

            opis = ""
            txtIdent = ""

            Try

                ' Per-row state reset. nTowIndexs uses -1 for "no match", -2 for "ambiguous or
                ' lookup failed", and a positive value for the matched tw_id.
                CzyIstnieje = False
                CzyNowy = False
                OstrzezenieDodano = True
                nTowIndexs = -1

                ' The WHERE condition is appended by the matching mode: 1 matches on symbol, 2 on
                ' the supplier's symbol, 3 on the main EAN.
                txtZapytanie = "SELECT tw_id, tw_Symbol, tw_Nazwa, tw_DostSymbol, tw_PodstKodKresk FROM dbo.tw__Towar WHERE "

                Select Case IdRodzajUzgodnienia

                    Case 1 ' symbol towaru

                        ' If the row's key field is empty, the query is cleared. The row then
                        ' skips the database call and goes to the lookup-error branch with
                        ' nTowIndexs = -2.
                        If Not String.IsNullOrEmpty(nTow.twSymbol) Then
                            txtZapytanie = txtZapytanie & "tw_symbol=" & Wspolne_RALSAZA.str2sqlQuot(nTow.twSymbol, False)
                            txtIdent = "towar o symbolu: " & nTow.twSymbol
                        Else
                            txtIdent = "towar o symbolu: BRAK SYMBOLU "
                            txtZapytanie = ""
                        End If
                        ' opis collects the row's other identifying fields for log messages,
                        ' joined with " \ ". For example, name Klej, no EAN and supplier code K-1
                        ' give "Nazwa: Klej \ Kod u Dostawcy: K-1".
                        opis = If(String.IsNullOrEmpty(nTow.twNazwa), "", "Nazwa: " & nTow.twNazwa)
                        opis = opis & If(String.IsNullOrEmpty(nTow.twKodKreskPodst), "", If(String.IsNullOrEmpty(opis), "", " \ ") & "EAN: " & nTow.twKodKreskPodst)
                        opis = opis & If(String.IsNullOrEmpty(nTow.twSymboltwUDostawcy), "", If(String.IsNullOrEmpty(opis), "", " \ ") & "Kod u Dostawcy: " & nTow.twSymboltwUDostawcy)

                    Case 2 ' symbol u dostawcy
                        If Not String.IsNullOrEmpty(nTow.twSymboltwUDostawcy) Then
                            txtZapytanie = txtZapytanie & "tw_DostSymbol=" & Wspolne_RALSAZA.str2sqlQuot(nTow.twSymboltwUDostawcy, False)
                            txtIdent = "towar o symbolu u dostawcy: " & nTow.twSymboltwUDostawcy
                        Else
                            txtIdent = "towar o symbolu u dostawcy: BRAK SYMBOLU"
                            txtZapytanie = ""
                        End If
                        opis = If(String.IsNullOrEmpty(nTow.twSymbol), "", "Symbol: " & nTow.twSymbol)
                        opis = opis & If(String.IsNullOrEmpty(nTow.twNazwa), "", If(String.IsNullOrEmpty(opis), "", " \ ") & "Nazwa: " & nTow.twNazwa)
                        opis = opis & If(String.IsNullOrEmpty(nTow.twKodKreskPodst), "", If(String.IsNullOrEmpty(opis), "", " \ ") & "EAN: " & nTow.twKodKreskPodst)

                    Case 3 ' ean towaru
                        If Not String.IsNullOrEmpty(nTow.twKodKreskPodst) Then
                            txtZapytanie = txtZapytanie & "tw_PodstKodKresk=" & Wspolne_RALSAZA.str2sqlQuot(nTow.twKodKreskPodst, False)
                            txtIdent = "towar o EAN: " & nTow.twKodKreskPodst
                        Else
                            txtIdent = "towar o EAN: BRAK KODU KRESKOWEGO"
                            txtZapytanie = ""
                        End If
                        opis = If(String.IsNullOrEmpty(nTow.twSymbol), "", "Symbol: " & nTow.twSymbol)
                        opis = opis & If(String.IsNullOrEmpty(nTow.twNazwa), "", If(String.IsNullOrEmpty(opis), "", " \ ") & "Nazwa: " & nTow.twNazwa)
                        opis = opis & If(String.IsNullOrEmpty(nTow.twSymboltwUDostawcy), "", If(String.IsNullOrEmpty(opis), "", " \ ") & "Kod u Dostawcy: " & nTow.twSymboltwUDostawcy)

                End Select

                ' Wraps the description in parentheses with a leading space, e.g. " (Nazwa:
                ' Klej)". An empty description stays empty so log lines get no stray "()".
                If Not String.IsNullOrEmpty(opis) Then opis = " (" & opis & ")"

                ' AndAlso keeps an empty query from reaching the database. A False return from
                ' sql_Select is treated the same as a missing key.
                If Not String.IsNullOrEmpty(txtZapytanie) AndAlso Wspolne_RALSAZA.sql_Select(myConn, True, dxm, txtZapytanie, Nothing, Nothing, 1500, Nothing) Then

                    ' Zero rows leave nTowIndexs at -1, so the row counts as a new product.
                    If dxm.Rows.Count = 1 Then
                        nTowIndexs = CInt(dxm.Rows(0)("tw_id"))

                    ElseIf dxm.Rows.Count > 1 Then
                        ' With several matches, none is picked: every candidate is logged and the
                        ' row is skipped as an error.
                        Call LogResult("BŁĄD: Znaleziono wiele towarów spełaniających warunek dla " & txtIdent & opis & Wspolne_RALSAZA.NewLine(1))
                        For Each wiersz As DataRow In dxm.Rows
                            ' txtZapytanie is reused here as a log-line buffer. The optional EAN
                            ' and supplier-code columns are tested for DBNull before
                            ' String.IsNullOrEmpty so that missing values just drop that part of
                            ' the line.
                            txtZapytanie = "          Symbol: " & wiersz("tw_symbol") & " / Nazwa: " & wiersz("tw_nazwa") & If(IsDBNull(wiersz("tw_PodstKodKresk")) OrElse String.IsNullOrEmpty(wiersz("tw_PodstKodKresk")), "", " / EAN: " & wiersz("tw_PodstKodKresk")) & If(IsDBNull(wiersz("tw_DostSymbol")) OrElse String.IsNullOrEmpty(wiersz("tw_DostSymbol")), "", " / Kod u Dostawcy: " & wiersz("tw_DostSymbol"))
                            Call LogResult(txtZapytanie & Wspolne_RALSAZA.NewLine(1))
                        Next
                        nTowIndexs = -2             ' towar o takim symbolowi istnieje już!
                        BylBlad1 = True
                    End If

                Else
                    Call LogResult("BŁĄD sprawdzania istnienia towaru " & txtIdent & opis & Wspolne_RALSAZA.NewLine(1))
                    nTowIndexs = -2
                    BylBlad1 = True
                End If

                ' Existing products are only touched when the "fix existing" checkbox is on;
                ' otherwise the row is logged as skipped and counted as an error.
                If nTowIndexs > 0 Then                      'Towar istnieje  ----------------------------------------------------------------------------------------------------
                    If CzyPoprawiacIstniejace Then
                        CzyIstnieje = True
                        ' The product is loaded by the tw_id found in SQL, so later changes apply
                        ' to exactly the matched record.
                        oTowarSferaT = SferaTwManager(oNav, oSGT, CzyNavireo).WczytajTowarWg(nTowIndexs, InsERT.TowarParamWyszukEnum.gtaTowarWgIdentyfikatora)
                        OstrzezenieDodano = CBool(oTowarSferaT.Aktywny)
                        ' An editable product goes on to the field copy with CzyDodac set. A
                        ' non-editable one is only handled if it is inactive, by trying to
                        ' activate it first.
                        If oTowarSferaT.MoznaEdytowac Then
                            Call LogResult("Uwaga " & txtIdent & " już istnieje, POPRAWIAM " & opis & Wspolne_RALSAZA.NewLine(1))
                            CzyDodac = True
                        Else
                            ' After a successful activation, CzyIstnieje stays True and the row
                            ' continues to the field copy. CzyDodac stays False, so the barcode
                            ' duplicate check is not run. OstrzezenieDodano still holds False, so
                            ' the final step sets Aktywny back to False before the last save.
                            If Not OstrzezenieDodano Then
                                Try
                                    oTowarSferaT.Aktywny = True
                                    oTowarSferaT.Zapisz()
                                    Call LogResult("Uwaga " & txtIdent & " już istnieje, POPRAWIAM (jest nieaktywny). " & opis & Wspolne_RALSAZA.NewLine(1))
                                Catch ex As Exception
                                    ' If activation fails, the object is closed and CzyIstnieje is
                                    ' cleared, so the field-copy block is skipped for this row.
                                    oTowarSferaT.Zamknij()
                                    oTowarSferaT = Nothing
                                    CzyIstnieje = False
                                    BylBlad1 = True
                                    Call LogResult("BŁĄD " & txtIdent & " już istnieje, NIE MOŻNA EDYTOWAĆ. Nieaktywny. " & opis & " Opis błedu aktywacji: " & ex.Message & Wspolne_RALSAZA.NewLine(1))
                                End Try

                            Else
                                ' An active product that cannot be edited is closed and skipped.
                                Call LogResult("BŁĄD " & txtIdent & " już istnieje, NIE MOŻNA EDYTOWAĆ " & opis & Wspolne_RALSAZA.NewLine(1))
                                oTowarSferaT.Zamknij()
                                oTowarSferaT = Nothing
                                BylBlad1 = True
                                CzyIstnieje = False
                            End If
                        End If
                    Else
                        Call LogResult("Błąd " & txtIdent & " już istnieje, pominięto " & opis & Wspolne_RALSAZA.NewLine(1))
                        BylBlad1 = True
                    End If
                ElseIf nTowIndexs = -1 Then ' Nie ma takiego towaru

                    ' In fix-only mode a missing product is only logged. BylBlad1 is not set, so
                    ' this alone does not change the final message to the error variant.
                    If TylkoPoprawaSfera Then
                        CzyIstnieje = False
                        Call LogResult("Nie istnieje " & txtIdent & " Brak wszystkich wymaganych pól aby dodać nowy towar." & opis & Wspolne_RALSAZA.NewLine(1))
                    Else
                        CzyIstnieje = True

                        ' twRodzaj selects the creation method: 1 product, 2 service, 4 packaging,
                        ' 8 set. Any other value, such as 3, is rejected and nothing is created.
                        Select Case nTow.twRodzaj                           'Enum TowarRodzaj Tow=1,Usl=2,Opak=4,Kompl=8

                            Case 1 ' Towar

                                oTowarSferaT = SferaTwManager(oNav, oSGT, CzyNavireo).DodajTowar

                                CzyNowy = True

                            Case 2 ' usługa

                                oTowarSferaT = SferaTwManager(oNav, oSGT, CzyNavireo).DodajUsluge

                                CzyNowy = True

                            Case 4 ' opakowanie

                                oTowarSferaT = SferaTwManager(oNav, oSGT, CzyNavireo).DodajOpakowanie

                                CzyNowy = True

                            Case 8 ' Komplet

                                oTowarSferaT = SferaTwManager(oNav, oSGT, CzyNavireo).DodajKomplet

                                CzyNowy = True

                            Case Else

                                ' 3 Usunięty
                                CzyIstnieje = False
                                Call LogResult("Błąd " & txtIdent & " nieznany typ towaru" & opis & Wspolne_RALSAZA.NewLine(1))
                                BylBlad1 = True

                        End Select

                    End If

                End If

                ' Field copy. For most text fields a non-empty import value is always written. An
                ' empty one is written, clearing the field, only when updating existing records
                ' with that field's mapping number enabled.
                If CzyIstnieje Then                    'wpisanie danych nowego rekordu do Sfery

                    If Not oTowarSferaT Is Nothing Then

                        ' Symbol and name are never cleared. A non-empty import value replaces
                        ' them on new products, on empty targets, or when updating with the
                        ' mapping enabled (1 for symbol, 2 for name).
                        If Not String.IsNullOrEmpty(nTow.twSymbol) Then

                            ' czyszczenie lub ustalenie wartosci
                            If (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(1)) OrElse IsDBNull(oTowarSferaT.Symbol) OrElse String.IsNullOrEmpty(oTowarSferaT.Symbol) OrElse CzyNowy Then oTowarSferaT.Symbol = nTow.twSymbol
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twNazwa) Then
                            If (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(2)) OrElse IsDBNull(oTowarSferaT.Nazwa) OrElse String.IsNullOrEmpty(oTowarSferaT.Nazwa) OrElse CzyNowy Then oTowarSferaT.Nazwa = nTow.twNazwa
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twNazwaUF) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(9)) Then oTowarSferaT.NazwaDlaUF = nTow.twNazwaUF

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twOpis) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(3)) Then oTowarSferaT.Opis = nTow.twOpis

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twUwagi) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(21)) Then oTowarSferaT.Uwagi = nTow.twUwagi

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twJM) Then oTowarSferaT.Miary.Podstawowa = nTow.twJM

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twStVatSymbol) Then
                            ' One VAT symbol sets both the sales and purchase rates. Like the unit
                            ' of measure above, it is never cleared when the import value is
                            ' empty.
                            oTowarSferaT.SprzedazVatId = nTow.twStVatSymbol
                            oTowarSferaT.ZakupVatId = nTow.twStVatSymbol
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twSymbolSWW) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(14)) Then oTowarSferaT.SWW = nTow.twSymbolSWW

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twSymbolPKWiU) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(15)) Then oTowarSferaT.PKWiU = nTow.twSymbolPKWiU

                        ' The group name is resolved to an ID. If it resolves to 0 or less, the
                        ' current group is left unchanged; the group is only cleared through
                        ' mapping 19 when the import value is empty.
                        If Not String.IsNullOrEmpty(nTow.twGrupa) Then
                            ' czyszczenie lub ustalenie wartosci
                            wInt = GTIdGrupy(nTow.twGrupa, myConn)
                            If wInt > 0 Then oTowarSferaT.GrupaId = wInt
                        ElseIf CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(19) Then
                            ' czyszczenie lub ustalenie wartosci
                            oTowarSferaT.GrupaId = Nothing
                        End If

                        ' Extra fields 1 to 8 use mapping numbers 201 to 208 for clearing.
                        If Not String.IsNullOrEmpty(nTow.twPole1) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(201)) Then oTowarSferaT.Pole1 = nTow.twPole1

                        If Not String.IsNullOrEmpty(nTow.twPole2) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(202)) Then oTowarSferaT.Pole2 = nTow.twPole2

                        If Not String.IsNullOrEmpty(nTow.twPole3) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(203)) Then oTowarSferaT.Pole3 = nTow.twPole3

                        If Not String.IsNullOrEmpty(nTow.twPole4) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(204)) Then oTowarSferaT.Pole4 = nTow.twPole4
                        If Not String.IsNullOrEmpty(nTow.twPole5) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(205)) Then oTowarSferaT.Pole5 = nTow.twPole5
                        If Not String.IsNullOrEmpty(nTow.twPole6) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(206)) Then oTowarSferaT.Pole6 = nTow.twPole6
                        If Not String.IsNullOrEmpty(nTow.twPole7) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(207)) Then oTowarSferaT.Pole7 = nTow.twPole7
                        If Not String.IsNullOrEmpty(nTow.twPole8) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(208)) Then oTowarSferaT.Pole8 = nTow.twPole8

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twSymboltwUDostawcy) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(11)) Then oTowarSferaT.SymbolUDostawcy = nTow.twSymboltwUDostawcy

                        ' Features are only added, by resolved ID; features already on the product
                        ' are never removed here, and names that resolve to 0 or less are ignored.
                        If nTow.twCecha.Count > 0 Then
                            For Each xc As String In nTow.twCecha
                                If Not String.IsNullOrEmpty(xc) Then
                                    wInt = GTIdCechy(xc, myConn)
                                    If wInt > 0 Then oTowarSferaT.Cechy.Dodaj(wInt)
                                End If
                            Next
                        End If

                        ' A failure to set the main barcode is logged and the rest of the row
                        ' still proceeds.
                        If Not String.IsNullOrEmpty(nTow.twKodKreskPodst) Then
                            Try
                                oTowarSferaT.KodyKreskowe.Podstawowy = nTow.twKodKreskPodst
                            Catch ex As Exception
                                Call LogResult("   Bład dodania kodu kreskowego podstawowego " & txtIdent & opis & " Opis błędu: " & ex.Message)
                            End Try
                        ElseIf CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(7) Then
                            oTowarSferaT.KodyKreskowe.Podstawowy = ""
                        End If

                        ' Each additional code is trimmed first. For an updated editable product
                        ' it is compared, case-sensitively, against the main code and every
                        ' existing additional code. A match is not added and is logged as already
                        ' present. An empty code also goes to that log branch.
                        If nTow.twKodKreskDodatk.Count > 0 Then
                            For Each xc As String In nTow.twKodKreskDodatk
                                xc = xc.Trim
                                Try
                                    CzyDodacKod = True

                                    If CzyDodac Then    ' porównanie kodu kreskowego na karcie produktu z kodami kreskowymi dodatkowymi-> jeżeli nie ma na nich tego kodu kreskowego to dodajemy

                                        ' The DBNull test comes before the comparison because the
                                        ' main barcode may be unset on an existing record.
                                        If Not IsDBNull(oTowarSferaT.KodyKreskowe.Podstawowy) AndAlso (String.Compare(oTowarSferaT.KodyKreskowe.Podstawowy, xc) = 0) Then CzyDodacKod = False

                                        For Each nKod As Object In oTowarSferaT.KodyKreskowe
                                            KodKreskTow = CType(nKod, InsERT.TwKodKreskowy)
                                            If Not IsDBNull(KodKreskTow) AndAlso Not KodKreskTow Is Nothing Then
                                                If String.Compare(KodKreskTow.Kod, xc) = 0 Then CzyDodacKod = False
                                            End If
                                        Next

                                    End If

                                    If CzyDodacKod AndAlso Not String.IsNullOrEmpty(xc) Then
                                        oTowarSferaT.KodyKreskowe.Dodaj(xc)
                                    Else
                                        Call LogResult("   Kod kreskowy: " & xc & " występuje na towarze" & Wspolne_RALSAZA.NewLine(1))
                                    End If

                                Catch ex As Exception
                                    Call LogResult("   Bład dodania kodu kreskowego dodatkowego " & txtIdent & " Kod kreskowy: " & xc & opis & " Opis błędu: " & ex.Message & Wspolne_RALSAZA.NewLine(1))
                                End Try
                            Next
                        End If

                        ' The producer is set only when a contractor with that symbol exists. A
                        ' symbol that is given but not found leaves the current producer
                        ' unchanged; only an empty symbol with mapping 13 clears it.
                        If Not String.IsNullOrEmpty(nTow.twSymbolProducenta) AndAlso SferaKhManager(oNav, oSGT, CzyNavireo).Istnieje(nTow.twSymbolProducenta) Then
                            oKontrahentSferaT = SferaKhManager(oNav, oSGT, CzyNavireo).WczytajKontrahenta(nTow.twSymbolProducenta)            ' dla Symbol String
                            oTowarSferaT.ProducentId = oKontrahentSferaT.Identyfikator
                            ' The contractor object is closed right after its ID is copied; only
                            ' the ID is kept on the product.
                            oKontrahentSferaT.Zamknij()
                        Else
                            ' czyszczenie lub ustalenie wartosci
                            If String.IsNullOrEmpty(nTow.twSymbolProducenta) Then
                                If CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(13) Then oTowarSferaT.ProducentId = Nothing
                            End If
                        End If

                        ' The supplier follows the same rules as the producer, with mapping 12 for
                        ' clearing.
                        If Not String.IsNullOrEmpty(nTow.twSymbolDostawcy) AndAlso SferaKhManager(oNav, oSGT, CzyNavireo).Istnieje(nTow.twSymbolDostawcy) Then
                            oKontrahentSferaT = SferaKhManager(oNav, oSGT, CzyNavireo).WczytajKontrahenta(nTow.twSymbolDostawcy)            ' dla Symbol String
                            oTowarSferaT.DostawcaId = oKontrahentSferaT.Identyfikator
                            oKontrahentSferaT.Zamknij()
                        Else
                            ' czyszczenie lub ustalenie wartosci
                            If String.IsNullOrEmpty(nTow.twSymbolDostawcy) Then
                                If CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(12) Then oTowarSferaT.DostawcaId = Nothing
                            End If
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If nTow.twStanMin >= 0 Then
                            oTowarSferaT.StanMin = nTow.twStanMin
                        Else
                            If CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(16) Then oTowarSferaT.StanMin = Nothing
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If nTow.twObjetosc >= 0 Then
                            oTowarSferaT.Objetosc = nTow.twObjetosc
                        Else
                            If CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(18) Then oTowarSferaT.Objetosc = Nothing
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If nTow.twMasa >= 0 Then
                            oTowarSferaT.Masa = nTow.twMasa
                        Else
                            If CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(17) Then oTowarSferaT.Masa = Nothing
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If nTow.twPLU >= 0 Then
                            oTowarSferaT.PLU = nTow.twPLU
                        Else
                            If CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(10) Then oTowarSferaT.PLU = Nothing
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twKodCN) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(23)) Then oTowarSferaT.IntrastatKodWgCN = nTow.twKodCN

                        ' The origin country code is resolved through a dictionary lookup, and
                        ' only IDs above 0 are applied.
                        If Not String.IsNullOrEmpty(nTow.twKodKrajuPochodzenia) Then
                            ' czyszczenie lub ustalenie wartosci
                            IntSlownik = Wspolne_RALSAZA.PodajGTSlownik(nTow.twKodKrajuPochodzenia, Wspolne_RALSAZA.EnumSlownikGT.KodKrajuPochodzeniaIntrastat, myConn)
                            If IntSlownik.ID > 0 Then oTowarSferaT.IntrastatKrajPochodzeniaId = IntSlownik.ID
                        Else
                            If CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(24) Then oTowarSferaT.IntrastatKrajPochodzeniaId = Nothing
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If Not String.IsNullOrEmpty(nTow.twWWW) OrElse (CzyPoprawiacIstniejace AndAlso CzyJestMapowanie(25)) Then oTowarSferaT.WWW = nTow.twWWW

                        ' A missing photo file is thrown into the local Catch, so it is logged and
                        ' the row continues. The main photo is flagged Glowne after it is added.
                        If Not String.IsNullOrEmpty(nTow.twZdjeciePodstFl) Then                     '  ----   zdjęcia!!!
                            Try
                                If IO.File.Exists(nTow.twZdjeciePodstFl) Then
                                    Dim NoweZdjecie1 As InsERT.TwZdjecie
                                    NoweZdjecie1 = CType(oTowarSferaT.Zdjecia.Dodaj(nTow.twZdjeciePodstFl), InsERT.TwZdjecie)
                                    NoweZdjecie1.Glowne = True
                                Else
                                    Throw New Exception("Brak pliku zdjęcia" & Wspolne_RALSAZA.NewLine(1))
                                End If
                            Catch ex As Exception
                                Call LogResult("   Bład dodania zdjęcia Podstawowego " & txtIdent & opis & " Zdjęcie: " & nTow.twZdjeciePodstFl & " Opis błędu: " & ex.Message & Wspolne_RALSAZA.NewLine(1))
                            End Try
                        End If

                        ' Additional photos are added without the main flag; each missing or
                        ' failing file is logged separately.
                        For Each xc As String In nTow.twZdjeciaDodFl
                            If Not String.IsNullOrEmpty(xc) Then                     '  ----   zdjęcia!!!
                                Try
                                    If IO.File.Exists(xc) Then
                                        oTowarSferaT.Zdjecia.Dodaj(xc)
                                    Else
                                        Throw New Exception("Brak pliku zdjęcia" & Wspolne_RALSAZA.NewLine(1))
                                    End If
                                Catch ex As Exception
                                    Call LogResult("   Bład dodania zdjęcia dodatkowego " & txtIdent & opis & " Zdjęcie: " & xc & " Opis błędu: " & ex.Message & Wspolne_RALSAZA.NewLine(1))
                                End Try
                            End If
                        Next

                        ' czyszczenie lub ustalenie wartosci - Nie wyzerowujemy
                        If nTow.twCenaKart >= 0 AndAlso CzyJestMapowanie(22) Then                   ' -1 - cena kartotekowa nie przesłana
                            ' The catalogue price needs both mapping 22 and a value of 0 or more.
                            ' Per the comment above, it is never reset when the value is missing.
                            oTowarSferaT.CenaKartotekowa = nTow.twCenaKart
                        End If

                        ' czyszczenie lub ustalenie wartosci  GT >= 6300
                        If LWersjaGT >= 6300 AndAlso CzyJestMapowanie(26) Then oTowarSferaT.TowarObjetyPodzielonaPlatnoscia = nTow.twMPP
                        ' Both JPK-related settings are only written when LWersjaGT is at least
                        ' 6300. The JPK group must also be within 0 to 13 before it is cast to the
                        ' enum; for example, 14 is ignored.
                        If LWersjaGT >= 6300 AndAlso nTow.twGrJPK >= 0 AndAlso nTow.twGrJPK < 14 AndAlso CzyJestMapowanie(27) Then oTowarSferaT.OznaczenieJpkVat = CType(nTow.twGrJPK, InsERT.OznaczenieTowJpkVatEnum)

                        ' czyszczenie lub ustalenie wartosci
                        If CzyJestMapowanie(28) Then oTowarSferaT.DoSklepuInternetowego = nTow.twSpInternetowa
                        If CzyJestMapowanie(29) Then oTowarSferaT.DoSerwisuAukcyjnego = nTow.twSpAukcyjna
                        If CzyJestMapowanie(30) Then oTowarSferaT.DoSprzedazyMobilnej = nTow.twSpMobilny

                        ' czyszczenie lub ustalenie wartosci
                        If CzyJestMapowanie(31) Then
                            ' Unlike the other numeric fields, the dimensions are cleared on a
                            ' negative value only in fix-only mode (TylkoPoprawaSfera), not based
                            ' on the "fix existing" checkbox.
                            If nTow.twVenWys >= 0 Then
                                oTowarSferaT.Wysokosc = nTow.twVenWys
                            ElseIf TylkoPoprawaSfera Then
                                oTowarSferaT.Wysokosc = Nothing
                            End If
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If CzyJestMapowanie(32) Then
                            If nTow.twVenSze >= 0 Then
                                oTowarSferaT.Szerokosc = nTow.twVenSze
                            ElseIf TylkoPoprawaSfera Then
                                oTowarSferaT.Szerokosc = Nothing
                            End If
                        End If

                        ' czyszczenie lub ustalenie wartosci
                        If CzyJestMapowanie(33) Then
                            If nTow.twVenGle >= 0 Then
                                oTowarSferaT.Glebokosc = nTow.twVenGle
                            ElseIf TylkoPoprawaSfera Then
                                oTowarSferaT.Glebokosc = Nothing
                            End If
                        End If

                        ' Each imported price is matched to a price level by name,
                        ' case-insensitively through ToUpper. Names that match no level are
                        ' silently ignored.
                        If nTow.twCeny.Count > 0 Then

                            For Each xc As CImportTowaryCeny In nTow.twCeny

                                ' The price collection is indexed from 1 to Liczba, and the loop
                                ' stops at the first level whose name matches.
                                For pInt1 As Integer = 1 To oTowarSferaT.Ceny.Liczba
                                    nCenaID = CType(oTowarSferaT.Ceny(pInt1), InsERT.TwCena)
                                    If StrComp(nCenaID.Nazwa.ToString.ToUpper, xc.NazwaCeny.ToUpper) = 0 Then
                                        ' Negative net or gross means "not given". When both are
                                        ' given, Brutto is assigned after Netto.
                                        If xc.CenaNetto >= 0 Then nCenaID.Netto = xc.CenaNetto
                                        If xc.CenaBrutto < 0 Then
                                            Exit For
                                        Else
                                            nCenaID.Brutto = xc.CenaBrutto
                                        End If
                                        Exit For
                                    End If
                                Next

                            Next

                        End If

                        ' Restores the inactive state of a product that was inactive when it was
                        ' loaded, before the save.
                        If Not OstrzezenieDodano Then oTowarSferaT.Aktywny = False
                        oTowarSferaT.Zapisz()
                        oTowarSferaT.Zamknij()
                        ' The COM reference is released explicitly, and the variable is set to
                        ' Nothing so the Catch below does not close an already closed object.
                        Marshal.ReleaseComObject(oTowarSferaT)
                        oTowarSferaT = Nothing

                    End If

                End If

                ' Progress fills the second half of the bar, from 50 to 100. For example, counter
                ' 3 of 12 items gives Int(0.25 * 50) = 12, so the value is 62. The clamp keeps the
                ' value from exceeding 100.
                pInt = Int(licznik / RozmiaryTowarow * 50)
                If pInt > 50 Then pInt = 50
                ProgressBar.Value = 50 + pInt
                Call LogProcent(50 + pInt)

                licznik = licznik + 1

            Catch ex As Exception
                ' txtIdent is changed from "towar o" to the genitive "towaru o" so it fits after
                ' "Błąd zapisu".
                Call LogResult("Błąd zapisu " & txtIdent.Replace("towar o ", "towaru o ") & opis & " Opis błędu:  " & ex.Message & Wspolne_RALSAZA.NewLine(1))
                BylBlad1 = True
                ' Cleanup of a product left open by the failure. Errors from closing or releasing
                ' it are swallowed so the loop continues with the next row.
                If Not oTowarSferaT Is Nothing Then
                    Try
                        oTowarSferaT.Zamknij()
                        Marshal.ReleaseComObject(oTowarSferaT)
                        oTowarSferaT = Nothing
                    Catch ex2 As Exception
                    End Try
                End If
            End Try

        Next

        ' Only cancellation reaches the False result; otherwise one summary line reports whether
        ' any row had a problem.
        If BladKrytyczny Then                       ' Anulowanie zapisu
            IKT_Zapisz_TowarySfera = False
        Else
            If BylBlad1 Then
                Call LogResult(Wspolne_RALSAZA.NewLine(1) & "Zakończono wczytywanie towarów. UWAGA ! Wystąpiły błędy." & Wspolne_RALSAZA.NewLine(1))
            Else
                Call LogResult(Wspolne_RALSAZA.NewLine(1) & "Towary Wczytano poprawnie" & Wspolne_RALSAZA.NewLine(1))
            End If
        End If

    End Function

End Class
