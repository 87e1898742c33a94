' Two button handlers reverse and then re-apply the warehouse effect of the documents listed in
' DTSMPoz, through the Sfera document manager returned by SferaDokManager. Both follow the same
' frame: SM_StartSfera opens the session, a pass over the rows finds the earliest document date
' and any row with the Ksie flag set, and the user is warned about those rows and about the
' Subiekt GT period lock. Then SM_UstawParametryKh runs with True before processing and with False
' afterwards, and SM_StopSfera closes the session. Each row's "Skutek" column records the result,
' and the reversal sets "MMTylko", which re-application reads later, so DTSMPoz must survive
' between the two runs. Both loops poll _cancelState.Przerwij, and both log progress through
' LogResult and LogProcent.
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Skutki Magazynowe"
#Region "Skutki Magazynowe odłóż"
    ''' <summary>
    ''' Reverses the warehouse effect level by level, from the highest Poziom down. Within a row the
    ''' FS document is handled before the warehouse (Mag) document.
    ''' </summary>
    Private Sub bt_sm_odloz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_sm_odloz.Click

        Dim ss As InsERT.Subiekt = Nothing, gg As InsERT.GT = Nothing, EE As InsERT.Navireo = Nothing
        Dim is2000 As Boolean = False
        Dim myCon As SqlConnection = Nothing


        ' Button2 is the default, so pressing Enter cancels before any session is opened.
        If CynoZa.JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c><b>Uwaga !!!!</b><cr>Wykonanie funkcji odłóż spowoduje skasowanie wprowadzonych<cr>numerów serii na dokumentach wydań magazynowych<cr><cr>Pamiętaj o wykonaniu kopii zapasowej przed odkładaniem skutków !!!<cr><cr>Czy kontynuować ?", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If


        ' If the session cannot be started, the handler returns before any further prompt or
        ' document change.
        If Not SM_StartSfera(bt_sm_odloz, myCon, gg, ss, EE, is2000) Then
            Exit Sub
        End If

        LogResult("Odkładanie skutku magazynowego dla dokumentów: " & NewLine(1))

        ' DT starts at a far-future sentinel and drops to the earliest FSData or MagData found,
        ' skipping DBNull values. With no dates at all, the lock check below compares against the
        ' sentinel.
        Dim PM As Integer = -1, DT As Date = New Date(2099, 12, 31)
        Dim SaZaksiegowane As Boolean = False

        For Each r As DataRow In DTSMPoz.Rows
            If PM < r("Poziom") Then
                PM = r("Poziom")
            End If

            If Not IsDBNull(r("FSData")) Then
                If DT > (r("FSData")) Then
                    DT = r("FSData")
                End If
            End If

            If Not IsDBNull(r("MagData")) Then
                If DT > (r("MagData")) Then
                    DT = r("MagData")
                End If
            End If

            ' AndAlso keeps CBool from being evaluated on a DBNull Ksie value.
            If Not IsDBNull(r("Ksie")) AndAlso CBool(r("Ksie")) Then
                SaZaksiegowane = True
            End If
        Next

        If SaZaksiegowane Then
            MeTopMost(Me)
            If MsgBox("Istnieją dokumenty zaksięgowane. Modyfikacja skutku magazynowego może nie być możliwa." & NewLine(1) & NewLine(1) & "Czy kontynuować ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Dokumenty zaksięgowane") = MsgBoxResult.No Then
                LogResult(NewLine(1) & "Przerwano...." & NewLine(1))
                SM_StopSfera(myCon, ss, EE, is2000)
                Exit Sub
            End If
        End If
        ' Both warnings are advisory: answering Yes continues with the same list. Example: the
        ' lock runs to day 31 and the earliest document is dated day 5 of that month, so BD >= DT
        ' and the prompt appears.
        Dim BD As Date = DataBlokadySGT(myCon)

        If BD >= DT Then
            MeTopMost(Me)
            If MsgBox("Uwaga !!!" & NewLine(1) & "Jest ustawiona w Subiekcie GT blokada okresu do dnia:  " & dt2str(BD, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrPolska) & NewLine(1) & "Modyfikacja skutku magazynowego może nie być możliwa." & NewLine(1) & NewLine(1) & "Czy kontynuować ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Blokada Subiekta") = MsgBoxResult.No Then
                LogResult(NewLine(1) & "Przerwano...." & NewLine(1))
                SM_StopSfera(myCon, ss, EE, is2000)
                Exit Sub
            End If
        End If
        ' Wypełnianie listy poziomów
        Dim L As New List(Of Integer)
        ' Collects each distinct Poziom once, then sorts ascending. Levels 2, 0, 1 give L = [0, 1,
        ' 2], and the loop at 87 then walks indexes 2, 1, 0, so level 2 is reversed first.
        For Each r As DataRow In DTSMPoz.Rows
            If L.Contains(CInt(r("Poziom"))) = False Then
                L.Add(CInt(r("Poziom")))
            End If
        Next
        L.Sort()

        ' TMZ counts every row, but NMZ grows only for rows that have a Mag document. The
        ' percentage can therefore stay below 100, and the If caps it at 100.
        Dim TMZ As Integer = DTSMPoz.Rows.Count, NMZ As Integer = 1
        Dim DTKh As New DataTable, _BB As Boolean = False

        ' If the customer-parameter step fails, the session is stopped and no document is touched.
        If SM_UstawParametryKh(myCon, DTKh, True) = False Then
            SM_StopSfera(myCon, ss, EE, is2000)
            Exit Sub
        End If

        For mp As Integer = (L.Count - 1) To 0 Step -1
            Dim poz = L(mp)

            ' One Try covers a whole level. An exception in any row sets _BB, which ends the level
            ' loop at 169, so lower levels are left as they are.
            Try
                For Each r As DataRow In DTSMPoz.Rows
                    If r("Poziom") = poz Then
                        If Not IsDBNull(r("FSId")) AndAlso Not IsDBNull(r("FSNr")) Then
                            Dim IDM As Integer = r("FSId")
                            LogResult(r("FSNr") & "....")
                            ' Errors from SkutekMagazynowyOdloz are ignored. The document is
                            ' reloaded below, and its status decides whether the reversal is
                            ' forced.
                            Try
                                SferaDokManager(EE, ss, is2000).SkutekMagazynowyOdloz(IDM)
                            Catch ex As Exception

                            End Try


                            Dim Dok As InsERT.SuDokument = SferaDokManager(EE, ss, is2000).WczytajDokument(IDM)
                            ' A document still marked Wywolany is switched to Odlozony and saved.
                            ' Both branches log OK and set Skutek to False, so Skutek reflects the
                            ' attempt rather than a verified state.
                            If Dok.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany Then
                                Dok.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusOdlozony
                                Dok.Zapisz()

                                LogResult("OK" & NewLine(1))
                                r("Skutek") = False
                            Else
                                LogResult("OK" & NewLine(1))
                                r("Skutek") = False
                            End If

                            Dok.Zamknij()
                        End If

                        If Not IsDBNull(r("MagId")) AndAlso Not IsDBNull(r("MagNr")) Then
                            Dim IDM As Integer = r("MagId")
                            LogResult(r("MagNr") & "....")

                            ' The status is read before the reversal, because afterwards it no
                            ' longer shows WywolanyNa. A type 9 document in that state sets
                            ' MMTylko, so re-application can restore WywolanyNa rather than
                            ' Wywolany.
                            Dim DokSpr As InsERT.SuDokument = SferaDokManager(EE, ss, is2000).WczytajDokument(IDM)

                            If DokSpr.Typ = 9 AndAlso DokSpr.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolanyNa Then
                                r("MMTylko") = True
                            End If

                            DokSpr.Zamknij()

                            Try
                                SferaDokManager(EE, ss, is2000).SkutekMagazynowyOdloz(IDM)
                            Catch ex As Exception

                            End Try


                            Dim Dok As InsERT.SuDokument = SferaDokManager(EE, ss, is2000).WczytajDokument(IDM)
                            ' Same forcing as for the FS document, extended to type 9 documents
                            ' left in WywolanyNa. PomijanieRezerwacji is set before Zapisz.
                            If Dok.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany Or (Dok.Typ = 9 AndAlso Dok.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolanyNa) Then
                                Dok.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusOdlozony
                                Dok.PozycjeBrakujace.PomijanieRezerwacji = True
                                Dok.Zapisz()

                                LogResult("OK" & NewLine(1))
                                r("Skutek") = False
                            Else
                                LogResult("OK" & NewLine(1))
                                r("Skutek") = False
                            End If

                            Dok.Zamknij()

                            ' Example: with 4 rows, after the second Mag document NMZ / TMZ = 0.5
                            ' and the bar shows 50.
                            LogProcent(CInt(If((NMZ / TMZ) > 1, 100, Int(NMZ / TMZ * 100))))
                            NMZ += 1
                        End If

                    End If

                    If _cancelState.Przerwij Then
                        LogResult(NewLine(1) & NewLine(1) & "!!! PRZERWANO !!!")
                        _BB = True
                        Exit For
                    End If

                Next
            Catch ex As Exception
                ' Documents already reversed in earlier rows or levels stay reversed.
                LogResult("BŁĄD Sfera: " & ex.Message.ToString & NewLine(1) & "UWAGA !!! Częściowo odłożone skutki magazynowe POZOSTAŁY !!!!" & NewLine(1))
                _BB = True
            End Try
            If _BB Then Exit For
        Next

        ' Restoring the parameters runs after completion, cancellation and errors alike. A failure
        ' is only logged.
        If SM_UstawParametryKh(myCon, DTKh, False) = False Then
            LogResult(NewLine(1) & "!!!! UWAGA !!!! Wystąpił błąd podczas przywracania parametrów kontrahentów, ograniczeń/blokad kredytowych. Proszę ustawić ręcznie !!!!" & NewLine(1))
        End If

        ' The closing instruction is printed only when no cancel or error occurred. The list has
        ' to stay loaded because the re-application handler works from the same DTSMPoz rows and
        ' their MMTylko flags.
        If _BB = False Then
            LogResult(NewLine(1) & NewLine(1) & "UWAGA !!!!!" & NewLine(1) & "Proszę poprawić dokument przychodowy i wywołać skutki magazynowe." & NewLine(1) & "NIE WOLNO ZAMYKAĆ PROGRAMU CYNOZA, ANI PRZECHODZIĆ DO INNEJ FUNKCJI, bo zniknie lista dokumentów !!!!" & NewLine(1))
        End If

        SM_StopSfera(myCon, ss, EE, is2000)
    End Sub

#End Region
#Region "Skutki Magazynowe Wywołaj"
    ''' <summary>
    ''' Re-applies the warehouse effect in the table's row order, not by level, and has no opening
    ''' confirmation. Collective FS documents are held back until all their Mag rows are done.
    ''' </summary>
    Private Sub bt_sm_wywolaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_sm_wywolaj.Click
        Dim ss As InsERT.Subiekt = Nothing, gg As InsERT.GT = Nothing, EE As InsERT.Navireo = Nothing
        Dim is2000 As Boolean = False

        Dim myCon As SqlConnection = Nothing
        Dim DokS As InsERT.SuDokument = Nothing
        ' _BB stops the loop. _kontynuuj records that at least one error was skipped because
        ' ch_sm_wywolaj_kontynuuj was checked.
        Dim _BB As Boolean = False, _kontynuuj As Boolean = False

        If Not SM_StartSfera(bt_sm_wywolaj, myCon, gg, ss, EE, is2000) Then
            Exit Sub
        End If

        LogResult("Wykonanie skutku magazynowego dla dokumentów: " & NewLine(1))

        ' Same scan and warnings as in the reversal; here PM is computed but the row loop does not
        ' use levels.
        Dim PM As Integer = -1, DT As Date = New Date(2099, 12, 31)
        Dim SaZaksiegowane As Boolean = False

        For Each r As DataRow In DTSMPoz.Rows
            If PM < r("Poziom") Then
                PM = r("Poziom")
            End If

            If Not IsDBNull(r("FSData")) Then
                If DT > (r("FSData")) Then
                    DT = r("FSData")
                End If
            End If

            If Not IsDBNull(r("MagData")) Then
                If DT > (r("MagData")) Then
                    DT = r("MagData")
                End If
            End If

            If Not IsDBNull(r("Ksie")) AndAlso CBool(r("Ksie")) Then
                SaZaksiegowane = True
            End If
        Next

        If SaZaksiegowane Then
            If MsgBox("Istnieją dokumenty zaksięgowane. Modyfikacja skutku magazynowego może nie być możliwa." & NewLine(1) & "Czy kontynuować ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Dokumenty zaksięgowane") = MsgBoxResult.No Then
                LogResult(NewLine(1) & "Przerwano...." & NewLine(1))
                SM_StopSfera(myCon, ss, EE, is2000)
                Exit Sub
            End If
        End If

        Dim BD As Date = DataBlokadySGT(myCon)

        If BD >= DT Then
            If MsgBox("Uwaga !!! Jest ustawiona w Subiekcie GT blokada okresu do dnia:  " & dt2str(BD, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrPolska) & NewLine(1) & "Modyfikacja skutku magazynowego może nie być możliwa." & NewLine(1) & "Czy kontynuować ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Blokada Subiekta") = MsgBoxResult.No Then
                LogResult(NewLine(1) & "Przerwano...." & NewLine(1))
                SM_StopSfera(myCon, ss, EE, is2000)
                Exit Sub
            End If
        End If
        Dim DTKh As New DataTable


        If SM_UstawParametryKh(myCon, DTKh, True) = False Then
            SM_StopSfera(myCon, ss, EE, is2000)
            Exit Sub
        End If

        ' TMZ and NMZ work as in the reversal: only rows with a Mag document advance the counter.
        Dim TMZ As Integer = DTSMPoz.Rows.Count, NMZ As Integer = 1

        For Each r As DataRow In DTSMPoz.Rows
            Try
                ' The FS part needs all four columns non-null. A row with FSTyp = 2 and FSPTyp = 2
                ' is skipped here and handled at 311, after its Mag document.
                If Not IsDBNull(r("FSId")) AndAlso Not IsDBNull(r("FSNr")) AndAlso Not IsDBNull(r("FSTyp")) AndAlso Not IsDBNull(r("FSPTyp")) Then
                    Dim IDM As Integer = r("FSId")
                    If Not (r("FSTyp") = 2 AndAlso r("FSPTyp") = 2) Then
                        LogResult(r("FSNr") & "....")
                        Try
                            ' Errors are ignored. The reloaded status decides whether Wywolany is
                            ' forced.
                            SferaDokManager(EE, ss, is2000).SkutekMagazynowyWywolaj(IDM)
                        Catch ex As Exception

                        End Try


                        DokS = SferaDokManager(EE, ss, is2000).WczytajDokument(IDM)
                        ' A document already in Wywolany is left unsaved. Either way Skutek
                        ' becomes True.
                        If Not DokS.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany Then
                            DokS.PozycjeBrakujace.PomijanieRezerwacji = True
                            DokS.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany
                            DokS.Zapisz()

                            LogResult("OK" & NewLine(1))
                            r("Skutek") = True
                        Else
                            LogResult("OK" & NewLine(1))
                            r("Skutek") = True
                        End If

                        DokS.Zamknij()
                    End If
                End If

                If Not IsDBNull(r("MagId")) AndAlso Not IsDBNull(r("MagNr")) Then
                    Dim IDM As Integer = r("MagId")
                    LogResult(r("MagNr") & "....")
                    Try
                        SferaDokManager(EE, ss, is2000).SkutekMagazynowyWywolaj(IDM)
                    Catch ex As Exception

                    End Try


                    DokS = SferaDokManager(EE, ss, is2000).WczytajDokument(IDM)
                    ' A document already in Wywolany, or a type 9 in WywolanyNa, is left as it is.
                    ' Otherwise a type 9 whose row got MMTylko during the reversal goes back to
                    ' WywolanyNa, and any other document goes to Wywolany.
                    If Not (DokS.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany Or (DokS.Typ = 9 AndAlso DokS.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolanyNa)) Then
                        If DokS.Typ = 9 AndAlso r("MMTylko") = True Then
                            DokS.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolanyNa
                        Else
                            DokS.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany
                        End If
                        DokS.PozycjeBrakujace.PomijanieRezerwacji = True

                        DokS.Zapisz()

                        LogResult("OK" & NewLine(1))
                        r("Skutek") = True
                    Else
                        LogResult("OK" & NewLine(1))
                        r("Skutek") = True
                    End If

                    DokS.Zamknij()

                    ' For a collective FS, every DTSMPoz row with the same FSId and a Mag document
                    ' must already have Skutek True. Example: FS 7 has three Mag rows. After the
                    ' first two the third is still False, so the log shows NIE. After the third
                    ' the log shows TAK, and FS 7 is applied.
                    If Not IsDBNull(r("FSTyp")) AndAlso Not IsDBNull(r("FSPTyp")) Then
                        If r("FSTyp") = 2 AndAlso r("FSPTyp") = 2 Then
                            Dim Ok As Boolean = True
                            IDM = r("FSId")
                            LogResult(r("FSNr") & " Zbiorcza" & " Sprawdzenie czy wszystkie dokumenty WZ są wynkonane....")
                            For Each row As DataRow In DTSMPoz.Rows
                                ' Rows whose FSId is DBNull are excluded before the comparison
                                ' with IDM.
                                If Not IsDBNull(row("FSId")) AndAlso row("FSId") = IDM AndAlso Not IsDBNull(row("MagId")) AndAlso Not IsDBNull(row("MagNr")) AndAlso (Not row("Skutek")) Then
                                    Ok = False
                                    Exit For
                                End If
                            Next
                            LogResult(If(Ok, "TAK", "NIE") & NewLine(1))
                            If Ok Then
                                IDM = r("FSId")
                                LogResult(r("FSNr") & " Zbiorcza....")
                                Try
                                    SferaDokManager(EE, ss, is2000).SkutekMagazynowyWywolaj(IDM)
                                Catch ex As Exception

                                End Try


                                ' Same forcing as for an ordinary FS. Skutek is set on the current
                                ' row, the one that completed the set.
                                DokS = SferaDokManager(EE, ss, is2000).WczytajDokument(IDM)
                                If Not DokS.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany Then
                                    DokS.PozycjeBrakujace.PomijanieRezerwacji = True
                                    DokS.StatusDokumentu = InsERT.SubiektDokumentStatusEnum.gtaSubiektDokumentStatusWywolany
                                    DokS.Zapisz()

                                    LogResult("OK" & NewLine(1))
                                    r("Skutek") = True
                                Else
                                    LogResult("OK" & NewLine(1))
                                    r("Skutek") = True
                                End If

                                DokS.Zamknij()
                            End If
                        End If
                    End If


                    ' Progress moves only for rows with a Mag document.
                    LogProcent(CInt(If((NMZ / TMZ) > 1, 100, Int(NMZ / TMZ * 100))))
                    NMZ += 1
                End If
            Catch ex As Exception
                LogResult("BŁĄD Sfera: " & ex.Message.ToString & NewLine(1))
                ' DokS is reused across rows and never cleared, so it may hold an earlier, already
                ' closed document. Zamknij is wrapped so that a second close cannot escape the
                ' handler.
                If DokS IsNot Nothing Then
                    Try
                        DokS.Zamknij()
                    Catch ex2 As Exception

                    End Try
                End If
                ' With the checkbox ticked the error is logged and the loop moves to the next row.
                ' Otherwise processing stops and the message points back to the reversal function.
                If ch_sm_wywolaj_kontynuuj.Checked Then
                    _kontynuuj = True
                Else
                    LogResult("UWAGA !!! Częściowo odłożone skutki magazynowe POZOSTAŁY !!!!. Można ponownie wywołać funkcję odłożenia skutków magazynowych (bez zamykania CynoZa), aby przywrócić stan" & NewLine(1))
                    _BB = True
                    Exit For
                End If
            End Try

            ' Cancellation is checked after each row. Unlike the reversal, a single Exit For at
            ' 378 ends the whole run.
            If _cancelState.Przerwij Then
                LogResult(NewLine(1) & NewLine(1) & "!!! PRZERWANO !!!")
                _BB = True
            End If

            If _BB Then Exit For
        Next

        ' Parameter restoration runs whatever happened in the loop.
        If SM_UstawParametryKh(myCon, DTKh, False) = False Then
            LogResult(NewLine(1) & "!!!! UWAGA !!!! Wystąpił błąd podczas przywracania parametrów kontrahentów, ograniczeń/blokad kredytowych. Proszę ustawić ręcznie !!!!" & NewLine(1))
        End If

        ' No closing summary is logged after a cancel or a stopping error. A run that skipped
        ' errors is reported differently from a clean one.
        If _BB = False Then
            If _kontynuuj Then
                LogResult(NewLine(1) & NewLine(1) & "Zakończono. UWAGA Wystąpiły błędy wykonania skutków magazynowych !!!" & NewLine(1))
            Else
                LogResult(NewLine(1) & NewLine(1) & "Gotowe" & NewLine(1))
            End If
        End If
        ' The session is closed on every path that got past SM_StartSfera.
        SM_StopSfera(myCon, ss, EE, is2000)
    End Sub
#End Region
#End Region

End Class
