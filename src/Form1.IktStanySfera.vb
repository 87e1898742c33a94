' Builds one PW (goods-received) document through either the Navireo or the Subiekt object, chosen
' by the CzyNavireo flag, from a list of imported stock rows. Each row becomes a position with
' quantity, price, batch code and expiry date. The document is saved only if the user did not
' cancel. The warehouse picked in the combo box is set on the object before the document is
' created, and the previous warehouse is restored afterwards. A separate helper checks whether an
' id appears in the mappings table.
Imports System.Data.SqlClient
Imports Wspolne_RALSAZA
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when no row was skipped or failed, nothing was cancelled, and the save
    ''' succeeded.
    ''' </summary>
    Private Function IKT_Zapisz_StanySfera(ByVal oSGT As InsERT.Subiekt, ByVal oNav As InsERT.Navireo, ByVal CzyNavireo As Boolean, ByVal Stany As List(Of CImportStany), ByVal DataPw As DateTime) As Boolean
        Dim CzyBlad As Boolean = False
        Dim Towar As InsERT.Towar
        Dim oSDok As InsERT.SuDokument
        Dim Pozycja As InsERT.SuPozycja
        Dim CzyAnulowano As Boolean = False

        Dim Procent As Integer
        Dim L As Integer = 1
        Dim M As Integer = Stany.Count

        Dim MagazynID As Integer
        Try
            If CzyNavireo = True Then
                ' The current warehouse is remembered here so it can be put back after the
                ' document is closed.
                MagazynID = oNav.MagazynId
                oNav.MagazynId = DtIktMagazyn.Rows(cmb_ikt_Magazyn.SelectedIndex)("mag_id")
                oSDok = oNav.SuDokumentyManager.DodajPW()
            Else
                MagazynID = oSGT.MagazynId
                oSGT.MagazynId = DtIktMagazyn.Rows(cmb_ikt_Magazyn.SelectedIndex)("mag_id")
                oSDok = oSGT.SuDokumentyManager.DodajPW()
            End If

            ' Recalculation stays off while positions are added. It is switched back on, and
            ' Przelicz is called, just before Zapisz.
            oSDok.AutoPrzeliczanie = False
            oSDok.DataWystawienia = DataPw

            For Each StanItem As CImportStany In Stany
                Try
                    ' Because / is floating division, this holds only when L is a multiple of 5.
                    ' The UI is pumped every fifth row, so the cancel flag can change during the
                    ' loop.
                    If L / 5 = Int(L / 5) Then
                        Application.DoEvents()
                    End If

                    If _cancelState.Przerwij = True Then
                        LogResult(NewLine(1) + NewLine(1) + "!!! PRZERWANO !!!")
                        CzyAnulowano = True
                        Exit For
                    End If

                    ' A row with an empty or unknown symbol is logged and skipped. The remaining
                    ' rows are still imported.
                    If Not String.IsNullOrEmpty(StanItem.stSymbol) AndAlso SferaTwManager(oNav, oSGT, CzyNavireo).Istnieje(StanItem.stSymbol) Then
                        Towar = SferaTwManager(oNav, oSGT, CzyNavireo).WczytajTowar(StanItem.stSymbol)
                        Pozycja = oSDok.Pozycje.Dodaj(Towar.Identyfikator)
                        Pozycja.IloscJm = StanItem.stIlosc

                        ' Gross price wins. Net is used only when gross is not positive. If both
                        ' are zero, the position keeps its default price.
                        If StanItem.stCenaBrutto > 0 Then
                            Pozycja.CenaBruttoPrzedRabatem = StanItem.stCenaBrutto
                        ElseIf StanItem.stCenaNetto > 0 Then
                            Pozycja.CenaNettoPrzedRabatem = StanItem.stCenaNetto
                        End If

                        ' Batch and expiry errors are caught separately, so the position stays on
                        ' the document and only the error flag is set.
                        Try
                            'ustawienie kodu serii 
                            If Not String.IsNullOrEmpty(StanItem.stSeria) Then
                                Pozycja.KodDostawy = StanItem.stSeria
                            End If
                        Catch ex As Exception
                            LogResult("Bład ustawienia kodu serii dla towaru: " + StanItem.stSymbol + " Kod serii: " + StanItem.stSeria)
                            CzyBlad = True
                        End Try

                        Try
                            'ustawienie terminu
                            If StanItem.stTermin > New DateTime(1980, 1, 1) Then
                                Pozycja.Termin = StanItem.stTermin
                            End If
                        Catch ex As Exception
                            LogResult("Bład ustawienia terminu ważności dla towaru: " + StanItem.stSymbol + " Termin ważności: " + dt2str(StanItem.stTermin, Daty2StrEnum.Dt2StrPolska))
                            CzyBlad = True
                        End Try
                    Else
                        LogResult("Błąd nie znaleziono towaru: " + StanItem.stSymbol + " Import pozycji pominięty." + NewLine(1))
                        CzyBlad = True
                    End If

                    ' Rows fill the second half of the bar. For example, L=3 and M=12 gives
                    ' Int(0.25*50)=12, so the bar shows 62. L is not advanced for a row that
                    ' throws, so the count can lag behind.
                    Procent = Int(L / M * 50)
                    If Procent > 50 Then Procent = 50
                    ProgressBar.Value = 50 + Procent
                    LogProcent(50 + Procent)
                    L = L + 1

                Catch exstr As Exception
                    LogResult("Błąd zapisu pozycji towaru: Symbol: " + StanItem.stSymbol + " Opis błędu:  " + exstr.Message + NewLine(1))
                    CzyBlad = True
                    Continue For
                End Try
            Next

            ' A cancelled import is reported as failed, and its document is closed without saving.
            If CzyAnulowano = True Then
                CzyBlad = True
            Else
                Try
                    oSDok.AutoPrzeliczanie = True
                    oSDok.Przelicz()
                    oSDok.Zapisz()
                Catch ex As Exception
                    LogResult("Błąd zapisu dokumentu PW. Opis błędu:  " + ex.Message + NewLine(1))
                    CzyBlad = True
                End Try

                If CzyBlad = True Then
                    LogResult("Zakończono wczytywanie stanów towarów. UWAGA ! Wystąpiły błędy." + NewLine(1))
                Else
                    LogResult("Stany towarów wczytano poprawnie" + NewLine(1))
                End If
            End If

            ' Closed whether it was saved or not.
            oSDok.Zamknij()

            If CzyNavireo = True Then
                oNav.MagazynId = MagazynID
            Else
                oSGT.MagazynId = MagazynID
            End If

        Catch ex As Exception
            LogResult("Błąd zapisu dokumentu PW. Opis błędu:  " + ex.Message + NewLine(1))
            CzyBlad = True
        End Try
        Return Not CzyBlad
    End Function

    'sprawdz czy jest pozycja w mapowaniach
    Private Function CzyJestMapowanie(ByVal IdMapowania As Integer) As Boolean
        Dim ret As Boolean = False
        For Each R As DataRow In DtIktMapowania.Rows
            ' Returns True at the first row whose IdPolaGT matches, and False when the table is
            ' empty or has no match.
            If R("IdPolaGT") = IdMapowania Then
                ret = True
                Exit For
            End If
        Next
        Return ret
    End Function

End Class
