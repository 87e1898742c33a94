' Handles several option tabs of the main form. insmail_on_off goes through the selected rows of
' pdm_ins and, for each database, runs a batch of UPDATE/INSERT statements inside one transaction,
' choosing the statements by the version number parsed from pd_Wersja. While it runs, a
' BackgroundWorker (bgwLogResult) stays alive to receive LogResult output, and the UI thread pumps
' messages itself. The other handlers enable, show or reset dependent controls to follow the
' checkbox, radio button or combo box they watch. The opening-balance combos load fiscal years,
' registers and the chart of accounts into form-level tables (DTBoSrcLata, DTBoDstLata,
' DtBoRejDst, DtBoKontaDst), and later selections index straight into those tables.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Threading
Imports System.Security.Principal
Imports System.DirectoryServices

Partial Public Class Form1
    Inherits Form

#Region "InsMail"


    ''' <summary>
    ''' Turns the InsMail settings on (wlaczony = True) or off for every ticked row of pdm_ins. Each
    ''' database is handled on its own, so a failure in one is logged and rolled back while the loop
    ''' moves on to the next.
    ''' </summary>
    Private Sub insmail_on_off(wlaczony As Boolean)
        Dim sFilters(-1) As String
        Dim dtSrc As New DataTable
        Dim DRr As DataRow
        Dim ConnDst As SqlClient.SqlConnection
        Dim Licznik, LicznikMax As Integer
        Dim lSrcWer() As String
        Dim SQLwer As Integer
        Dim SQLC As SqlClient.SqlCommand
        Dim SQLtr As SqlClient.SqlTransaction
        Dim Komenda As String

        ' bgwLogResult_work stays True from the start of the log worker until it finishes, so a
        ' second run is refused instead of starting another worker.
        If bgwLogResult_work = True Then
            MsgBox("Trwa inna operacja")
            Exit Sub
        End If
        If wlaczony = True Then
            Komenda = "Czy na pewno WŁĄCZYĆ obsługę InsMail oraz ustawić parametry InsMail" + NewLine(1)
            Komenda += "dla zaznaczonych podmiotów ?"
        Else
            Komenda = "Czy na pewno WYŁĄCZYĆ obsługę InsMail dla zaznaczonych podmiotów ?"
        End If
        If MsgBox(Komenda, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.Yes Then
            ' _cancelState is cleared first so that a state left over from an earlier run cannot
            ' satisfy the wait loop below before the new worker has set itself up.
            _cancelState = Nothing
            bgwLogResult = New BackgroundWorker
            bgwLogResult.WorkerSupportsCancellation = True
            bgwLogResult_work = True
            bgwLogResult.RunWorkerAsync()
            ' Busy-waits in 100 ms steps until a fresh _cancelState exists and reports InitOK.
            ' LogResult and the Przerwij check below both depend on it, so they must not run
            ' before this.
            Do Until _cancelState IsNot Nothing AndAlso _cancelState.InitOK = True
                Thread.Sleep(100)
            Loop
            If wlaczony = True Then
                LogResult("Włączanie obsługi InsMail oraz ustawienie parametrów InsMail: " + NewLine(1) + vbNewLine)
            Else
                LogResult("Wyłączanie obsługi InsMail: " + NewLine(1) + vbNewLine)
            End If
            ' If no rows exist, LicznikMax is 0, but the loop body never runs, so the percentage
            ' division is never reached.
            Licznik = 0 : LicznikMax = pdm_ins.Rows.Count
            ProgressBar.Visible = Me.Enabled : ProgressBar.Value = 0
            Me.Refresh()
            Application.DoEvents()

            For Each DRr In pdm_ins.Rows
                ' Przerwij is polled once per row, so a cancel takes effect between databases. The
                ' database being processed at that moment is still completed or rolled back.
                If _cancelState.Przerwij Then LogResult(vbNewLine + NewLine(1) + "!!! PRZERWANO !!!") : Exit For
                ' The percentage is taken before the counter is incremented and is truncated by
                ' Int. With 8 rows, the third row shows Int(2 / 8 * 100) = 25, and the bar only
                ' reaches 100 after the loop ends.
                ProgressBar.Value = Int(Licznik / LicznikMax * 100)
                LogProcent(Int(Licznik / LicznikMax * 100))
                MainStatusStrip.Refresh()
                Application.DoEvents()
                Licznik = Licznik + 1
                If DRr.Item("Zaznacz") Then
                    ' Only the part after the first dot counts as the version. "1.1750" gives
                    ' SQLwer = 1750. A value with no dot, or with a non-numeric second part,
                    ' leaves SQLwer at 0, and the database is reported as too old.
                    lSrcWer = DRr.Item("pd_Wersja").ToString.Trim.Split(".")
                    SQLwer = 0
                    If lSrcWer.Length > 1 AndAlso IsNumeric(lSrcWer(1)) Then
                        Try
                            SQLwer = Val(lSrcWer(1))
                        Catch ex As Exception
                        End Try
                    End If
                    ' Databases below 1700 are skipped and no connection is opened. The higher
                    ' thresholds below (2800, 3300, 4900) add further statements in the same
                    ' transaction.
                    If SQLwer < 1700 Then
                        LogResult("Baza: " + DRr.Item("nazwa_podmiotu").ToString.Trim + " - zbyt stara wersja GT" + NewLine(1))
                        Continue For
                    End If
                    ' Both are reset for each row so the Catch block can tell whether a
                    ' transaction was begun for this database before it rolls back.
                    SQLtr = Nothing : ConnDst = Nothing
                    If wlaczony = True Then
                        ' When enabling, every notification flag of net_ParametrInd is written
                        ' from its checkbox as 1 or 0 in one statement, and the same batch then
                        ' marks net_Parametr as initialised with auto-update and consent switched
                        ' on.
                        Komenda = "UPDATE dbo.net_ParametrInd SET nep_PowiadomWersjaProgramu=" + If(ch_ins_noweprg.Checked = True, "1", "0") + ", " + NewLine(1)
                        Komenda += "nep_PowiadomWersjaParametrow=" + If(ch_ins_noweparam.Checked = True, "1", "0") + ", " + NewLine(1)
                        Komenda += "nep_PowiadomKursy=" + If(ch_ins_nowewaluty.Checked = True, "1", "0") + ", " + NewLine(1)
                        Komenda += "nep_PowiadomLicWygasanie=" + If(ch_ins_lic_wygasajace.Checked = True, "1", "0") + ", " + NewLine(1)
                        Komenda += "nep_PowiadomLicRozbieznosci=" + If(ch_ins_lic_rozbieznosci.Checked = True, "1", "0") + ", " + NewLine(1)
                        Komenda += "nep_InfoTechniczne=" + If(ch_ins_inf_techn.Checked = True, "1", "0") + ", " + NewLine(1)
                        Komenda += "nep_InfoMerytoryczne=" + If(ch_ins_inf_merytoryczne.Checked = True, "1", "0") + ", " + NewLine(1)
                        Komenda += "nep_InfoMarketingowe=" + If(ch_ins_inf_marketingowe.Checked = True, "1", "0") + ", " + NewLine(1)
                        ' When ch_ins_ukryj is ticked, the day count from ch_ins_dni is written
                        ' truncated to an integer; otherwise -1 is stored.
                        Komenda += "nep_PokazujWiadomosciPrzez=" + If(ch_ins_ukryj.Checked = True, Int(ch_ins_dni.Value).ToString, "-1") + " WHERE nep_Id=1" + NewLine(1)
                        Komenda += "UPDATE dbo.net_Parametr SET nep_Zainicjowane=1, nep_AutoAktualizacja=1, nep_Zgoda=1 WHERE nep_Id=1"
                    Else
                        ' Disabling only clears the auto-update and consent flags. The
                        ' notification settings in net_ParametrInd are left as they were.
                        Komenda = "UPDATE dbo.net_Parametr SET nep_AutoAktualizacja=0, nep_Zgoda=0 WHERE nep_Id=1"
                    End If
                    SQLC = New SqlClient.SqlCommand
                    Try
                        ConnDst = NewSqlConn(DRr.Item("pd_LicEmail").ToString.Trim, -1)
                        If ConnDst.State <> ConnectionState.Open Then ConnDst.Open()
                        SQLC.Connection = ConnDst
                        ' Every statement below goes through the same SQLC and this one
                        ' transaction, so the whole database is either fully updated or left
                        ' untouched.
                        SQLtr = ConnDst.BeginTransaction()
                        SQLC.CommandText = Komenda.Trim
                        SQLC.CommandTimeout = 360
                        SQLC.Transaction = SQLtr
                        SQLC.CommandType = CommandType.Text
                        SQLC.ExecuteNonQuery()

                        ' The per-user step needs the enable mode, ch_eabon_wylacz ticked and
                        ' version 2800 or higher. The user list is read inside the same
                        ' transaction.
                        If wlaczony = True And ch_eabon_wylacz.Checked = True And SQLwer >= 2800 Then
                            If sql_Select(ConnDst, True, dtSrc, "SELECT uz_id FROM dbo.pd_Uzytkownik", "Błąd odczytu danych użytkowników", SQLtr, 1500, Nothing) Then
                                For Each DRw As DataRow In dtSrc.Rows
                                    ' For each user, the IF EXISTS/ELSE pair updates the existing
                                    ' pd_UzytkParam row or inserts one. Either way, all five
                                    ' reminder pairs end up as 4 with the current server date.
                                    Komenda = "IF EXISTS (SELECT uzp_IdUZytkownika FROM pd_UzytkParam WHERE uzp_IdUZytkownika=" + DRw.Item("uz_id").ToString + ")"
                                    Komenda += " UPDATE pd_UzytkParam SET uzp_PrzypSubiekt = 4, uzp_DataSubiekt = getdate (), uzp_PrzypRachmistrz = 4, uzp_DataRachmistrz = getdate (), uzp_PrzypRewizor = 4, uzp_DataRewizor = getdate (), uzp_PrzypGratyfikant = 4, uzp_DataGratyfikant = getdate (), uzp_PrzypGestor = 4, uzp_DataGestor = getdate () WHERE uzp_IdUZytkownika=" + DRw.Item("uz_id").ToString
                                    Komenda += " ELSE INSERT INTO pd_UzytkParam (uzp_IdUZytkownika, uzp_PrzypSubiekt, uzp_DataSubiekt, uzp_PrzypRachmistrz, uzp_DataRachmistrz, uzp_PrzypRewizor, uzp_DataRewizor, uzp_PrzypGratyfikant, uzp_DataGratyfikant, uzp_PrzypGestor, uzp_DataGestor) VALUES (" + DRw.Item("uz_id").ToString + ", 4, getdate (), 4, getdate (), 4, getdate (), 4, getdate (), 4, getdate ())" + NewLine(1)
                                    SQLC.CommandText = Komenda.Trim
                                    SQLC.Transaction = SQLtr
                                    SQLC.CommandType = CommandType.Text
                                    SQLC.ExecuteNonQuery()
                                Next
                            End If
                        End If

                        If SQLwer >= 3300 Then
                            ' Index 0 of each combo means "leave unchanged". Any other index n is
                            ' stored as n - 1, so index 2 writes type 1, and the schedule and
                            ' workstation columns of that group are reset to NULL.
                            If cmb_AB_Kursy.SelectedIndex > 0 Or cmb_AB_Podatkowe.SelectedIndex > 0 Then
                                ' The UPDATE runs only if the ab_AktualizacjeBiznesowe table
                                ' exists, so databases without it still commit normally.
                                Komenda = "if exists (select * from sysobjects where id = object_id('[dbo].[ab_AktualizacjeBiznesowe]') and xtype = 'U') " + NewLine(1)
                                Komenda += "UPDATE dbo.ab_AktualizacjeBiznesowe SET "
                                If cmb_AB_Kursy.SelectedIndex > 0 Then Komenda += "ab_KursyWalutTyp=" + (cmb_AB_Kursy.SelectedIndex - 1).ToString + ", ab_KursyWalutHarmonogram=NULL, ab_KursyWalutStanowisko1=NULL, ab_KursyWalutStanowisko2=NULL, ab_KursyWalutStanowisko3=NULL"
                                ' A comma is added before the tax-parameter columns only when the
                                ' exchange-rate columns were already written; otherwise a space
                                ' follows SET directly.
                                If cmb_AB_Podatkowe.SelectedIndex > 0 Then Komenda += If(cmb_AB_Kursy.SelectedIndex > 0, ", " + NewLine(1), " " + NewLine(1)) + "ab_ParamPodatkTyp=" + (cmb_AB_Podatkowe.SelectedIndex - 1).ToString + ", ab_ParamPodatkHarmonogram=NULL, ab_ParamPodatkStanowisko1=NULL, ab_ParamPodatkStanowisko2=NULL, ab_ParamPodatkStanowisko3=NULL " + NewLine(1)
                                Komenda += " WHERE ab_Id=1"
                                SQLC.CommandText = Komenda.Trim
                                SQLC.Transaction = SQLtr
                                SQLC.CommandType = CommandType.Text
                                SQLC.ExecuteNonQuery()
                            End If
                        End If

                        If SQLwer >= 4900 Then
                            ' The telemetry consent is written only if the pd_TelemetriaZgoda
                            ' column exists, checked through sys.columns. The UPDATE has no WHERE,
                            ' so every pd__Podmiot row receives the value.
                            Komenda = "IF EXISTS(SELECT 1 FROM sys.columns WHERE Name = N'pd_TelemetriaZgoda' AND Object_ID = Object_ID(N'dbo.pd__Podmiot')) " + NewLine(1)
                            Komenda += "UPDATE dbo.pd__Podmiot SET pd_TelemetriaZgoda=" + If(ch_ins_telemetria.Checked = True, "1", "0")
                            SQLC.CommandText = Komenda.Trim
                            SQLC.Transaction = SQLtr
                            SQLC.CommandType = CommandType.Text
                            SQLC.ExecuteNonQuery()
                        End If

                        ' The commit comes only after every applicable statement has succeeded. An
                        ' exception in any of them skips this line and goes to the rollback.
                        SQLtr.Commit()
                        LogResult("Baza: " + DRr.Item("nazwa_podmiotu").ToString.Trim + " - Zrobione" + NewLine(1))
                    Catch ex As Exception
                        LogResult("Baza: " + DRr.Item("nazwa_podmiotu").ToString.Trim + " - Błąd: " + ex.Message + NewLine(1))
                        ' SQLtr is still Nothing if the failure happened while connecting or
                        ' opening, and then there is nothing to roll back.
                        If SQLtr IsNot Nothing Then SQLtr.Rollback()
                    End Try
                    SQLC.Dispose()
                    ConnDst.Close() : ConnDst.Dispose()
                End If
            Next
            ' LogPrzyciski comes after the loop, whether the loop finished or was cancelled.
            ProgressBar.Value = 100 : ProgressBar.Visible = False
            LogPrzyciski()
            Licznik = 0
            ' Waits in 500 ms steps for the log worker to clear bgwLogResult_work. Messages are
            ' pumped every fourth step, about every 2 seconds, so the log window can still be used
            ' and closed.
            Do While bgwLogResult_work = True
                Thread.Sleep(500)
                Licznik = Licznik + 1
                If Licznik = 4 Then Application.DoEvents() : Licznik = 0
            Loop
            Activate()
            grid_insmail.Focus()
            ' Every connection in this run was opened to a different database, so the pools are
            ' cleared instead of keeping those idle connections.
            SqlConnection.ClearAllPools()
            Exit Sub
        End If
    End Sub
#End Region

#Region "Parametryzacja GGT"
    Private Sub ch_ins_ukryj_CheckedChanged(sender As Object, e As EventArgs) Handles ch_ins_ukryj.CheckedChanged
        ' The day count is editable only while messages are limited to a number of days. It feeds
        ' nep_PokazujWiadomosciPrzez in insmail_on_off.
        If ch_ins_ukryj.Checked = True Then ch_ins_dni.Enabled = True Else ch_ins_dni.Enabled = False
    End Sub

    Private Sub ch_Gratyfikant_CheckedChanged(sender As Object, e As EventArgs) Handles ch_term_Gratyf.CheckedChanged
        If ch_term_Gratyf.Checked = True Then
            ' Without bWersjaPlus the option cannot stay ticked. All dependent controls are
            ' cleared and disabled, and a tooltip explains why.
            If bWersjaPlus = False Then
                rb_term_GGT_Kadry.Checked = False
                rb_term_GGT_Kadry.Enabled = False
                rb_term_GGT_Full.Enabled = False
                rb_term_GGT_Full.Checked = False
                ch_term_GGT_Slowniki.Enabled = False
                ch_term_GGT_Slowniki.Checked = False
                TipShowUni(ch_term_Gratyf, ToolTip1, "Wersja dostępna tylko z rozszerzeniem Plus", True, 1.5D)
                ' Unchecking raises CheckedChanged again, and that second call takes the Else
                ' branch, which repeats the clearing for the unticked state.
                ch_term_Gratyf.Checked = False
                Exit Sub
            End If
            ' When neither mode is chosen, Full becomes the default and the dictionaries option
            ' stays disabled. It is enabled only when a mode was already picked.
            If rb_term_GGT_Full.Checked = False AndAlso rb_term_GGT_Kadry.Checked = False Then
                rb_term_GGT_Full.Checked = True
                ch_term_GGT_Slowniki.Enabled = False
            Else
                ch_term_GGT_Slowniki.Enabled = True
            End If
            rb_term_GGT_Full.Enabled = True : rb_term_GGT_Kadry.Enabled = True
        Else
            rb_term_GGT_Kadry.Checked = False
            rb_term_GGT_Kadry.Enabled = False
            rb_term_GGT_Full.Enabled = False
            rb_term_GGT_Full.Checked = False
            ch_term_GGT_Slowniki.Enabled = False
            ch_term_GGT_Slowniki.Checked = False
        End If
    End Sub
    Private Sub ch_term_podziel_CheckedChanged(sender As Object, e As EventArgs) Handles ch_term_podziel.CheckedChanged
        If ch_term_podziel.Checked = True Then
            ' Same rule as the previous handler: without bWersjaPlus the box is unticked and its
            ' dependents are reset to their unticked state, 0 and disabled.
            If bWersjaPlus = False Then
                num_term_podziel.Enabled = False
                tipshowtbc2(ch_term_podziel, "Wersja dostępna tylko z rozszerzeniem Plus", True)
                ch_term_podziel.Checked = False
                ch_term_centrala.Checked = False
                ch_term_centrala.Enabled = False
                num_term_podziel.Value = 0
                Exit Sub
            End If
            ' Ticking the option with a 0 split value starts it at 1000. Unticking resets it to 0,
            ' so 0 always means the option is off.
            If num_term_podziel.Value = 0 Then num_term_podziel.Value = 1000
            num_term_podziel.Enabled = True
            ch_term_centrala.Enabled = True
        Else
            num_term_podziel.Enabled = False
            ch_term_centrala.Checked = False
            ch_term_centrala.Enabled = False
            num_term_podziel.Value = 0
        End If
    End Sub
#End Region

#Region "Bilans otwarcia"
    ''' <summary>
    ''' Neither radio handler reads its Checked state, so each one lays out the panel for its own
    ''' mode whenever its event fires. This one hides the posting-entry controls and shows the
    ''' option for deleting existing settlements.
    ''' </summary>
    Private Sub rb_bo_BO_CheckedChanged(sender As Object, e As EventArgs) Handles OpeningBalanceRadioButton.CheckedChanged
        lb_bo_PK_konto.Visible = False : lb_bo_PK_Rejestr.Visible = False : lb_bo_PK_Rodzaj.Visible = False : lb_dt_bo_pk.Visible = False : ch_bo_PK_RozliczRozrachunki.Visible = False
        bt_bo_PK_konto.Visible = False : cmb_bo_PK_Rejestr.Visible = False : PostingTypeComboBox.Visible = False : PostingDatePicker.Visible = False : tx_bo_PK_konto.Visible = False
        ch_bo_KasujRozrachunkiZastane.Visible = True
        pb_bo_kasuj_rozrachunki.Visible = True
    End Sub

    Private Sub rb_bo_PK_CheckedChanged(sender As Object, e As EventArgs) Handles PostingRadioButton.CheckedChanged
        lb_bo_PK_konto.Visible = True : lb_bo_PK_Rejestr.Visible = True : lb_bo_PK_Rodzaj.Visible = True : lb_dt_bo_pk.Visible = True
        ' Resetting the posting type to index 0 also lets cmb_bo_PK_Rodzaj_SelectedIndexChanged
        ' hide the settlement checkbox if the index actually changes.
        PostingTypeComboBox.SelectedIndex = 0
        ch_bo_PK_RozliczRozrachunki.Visible = False
        bt_bo_PK_konto.Visible = True : cmb_bo_PK_Rejestr.Visible = True : PostingTypeComboBox.Visible = True : PostingDatePicker.Visible = True : tx_bo_PK_konto.Visible = True
        pb_bo_kasuj_rozrachunki.Visible = False
        ch_bo_KasujRozrachunkiZastane.Visible = False
        ch_bo_PK_PokazDekret.Visible = True : ch_bo_PK_PokazDekret.Checked = False
    End Sub

    Private Sub cmb_bo_RewSrc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_bo_RewSrc.SelectedIndexChanged
        ' With no selection, the year list is emptied and the code jumps straight to the
        ' button-enabling check at seltest.
        If cmb_bo_RewSrc.SelectedIndex = -1 Then cmb_bo_RewSrcRok.Items.Clear() : GoTo seltest

        ' The combo index is used directly as a row index into podmioty, so the combo items must
        ' stay in the same order as those rows. Only rows with pd_TypKsiegowosci = 3 get their
        ' years loaded.
        If podmioty.Rows(cmb_bo_RewSrc.SelectedIndex).Item("pd_TypKsiegowosci") <> 3 Then
            cmb_bo_RewSrcRok.Items.Clear()
            tipshowtbc3(cmb_bo_RewSrc, "Podmiot nie zawiera Rewizora GT", True)
        Else
            Dim DrSQL As DataRow
            Dim ConnDst As SqlConnection
            Try
                ConnDst = NewSqlConn(podmioty.Rows(cmb_bo_RewSrc.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)
                If ConnDst.State <> ConnectionState.Open Then ConnDst.Open()
                If sql_Select(ConnDst, True, DTBoSrcLata, "SELECT robr_Id, robr_Symbol, robr_DataOd, robr_DataDo FROM dbo.pd_RokObrotowy ORDER BY robr_Symbol", "Błąd odczytu lat obrotowych źródłowej bazy", Nothing, 1500, Nothing) Then
                    cmb_bo_RewSrcRok.Items.Clear()
                    For Each DrSQL In DTBoSrcLata.Rows
                        cmb_bo_RewSrcRok.Items.Add(DrSQL.Item("robr_Symbol") + " (" + dt2str(DrSQL.Item("robr_DataOd"), Daty2StrEnum.Dt2StrPolska) + " - " + dt2str(DrSQL.Item("robr_DataDo"), Daty2StrEnum.Dt2StrPolska) + ")")
                    Next
                    ' Years are ordered by symbol, so the last one is selected by default. With no
                    ' rows this sets -1, which leaves nothing selected.
                    cmb_bo_RewSrcRok.SelectedIndex = DTBoSrcLata.Rows.Count - 1
                Else
                    cmb_bo_RewSrcRok.Items.Clear()
                End If
                ConnDst.Close() : ConnDst.Dispose()
                SqlConnection.ClearAllPools()
            Catch ex As Exception
                blad("Błąd odczytu lat obrotowych źródłowej bazy", ex, Nothing, Nothing)
            End Try
        End If
seltest:
        ' The transfer group and its button are enabled only when both the source and the
        ' destination point to type 3 rows. The destination handler repeats the same check, so the
        ' result holds whichever combo changed last.
        If cmb_bo_RewSrc.SelectedIndex >= 0 AndAlso podmioty.Rows(cmb_bo_RewSrc.SelectedIndex).Item("pd_TypKsiegowosci") = 3 Then
            If cmb_bo_RewDst.SelectedIndex >= 0 AndAlso podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_TypKsiegowosci") = 3 Then
                bo_gr2.Enabled = True
                bt_bo_przenies.Enabled = True
            Else
                bo_gr2.Enabled = False
                bt_bo_przenies.Enabled = False
            End If
        Else
            bo_gr2.Enabled = False
            bt_bo_przenies.Enabled = False
        End If

    End Sub

    Private Sub cmb_bo_RewDst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_bo_RewDst.SelectedIndexChanged
        ' Clearing the years, registers and account text keeps the posting controls from showing
        ' data from a previously selected destination.
        If cmb_bo_RewDst.SelectedIndex = -1 Then
            cmb_bo_RewDstRok.Items.Clear()
            cmb_bo_PK_Rejestr.Items.Clear() : tx_bo_PK_konto.Text = ""
        ElseIf podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_TypKsiegowosci") <> 3 Then
            cmb_bo_RewDstRok.Items.Clear()
            cmb_bo_PK_Rejestr.Items.Clear() : tx_bo_PK_konto.Text = ""
            tipshowtbc3(cmb_bo_RewDst, "Podmiot nie zawiera Rewizora GT", True)
        Else
            Dim ConnDst As SqlConnection
            Dim DrSQL As DataRow

            Try
                ConnDst = NewSqlConn(podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)
                If ConnDst.State <> ConnectionState.Open Then ConnDst.Open()
                If sql_Select(ConnDst, True, DTBoDstLata, "SELECT robr_Id, robr_Symbol, robr_DataOd, robr_DataDo, robr_Zamkniety FROM dbo.pd_RokObrotowy ORDER BY robr_Symbol", "Błąd odczytu lat obrotowych źródłowej bazy", Nothing, 1500, Nothing) Then
                    cmb_bo_RewDstRok.Items.Clear()
                    For Each DrSQL In DTBoDstLata.Rows
                        cmb_bo_RewDstRok.Items.Add(DrSQL.Item("robr_Symbol") + " (" + dt2str(DrSQL.Item("robr_DataOd"), Daty2StrEnum.Dt2StrPolska) + " - " + dt2str(DrSQL.Item("robr_DataDo"), Daty2StrEnum.Dt2StrPolska) + ")")
                    Next
                    ' Setting the selected year here raises cmb_bo_RewDstRok_SelectedIndexChanged,
                    ' which loads the chart of accounts through its own connection before the
                    ' registers are read below.
                    cmb_bo_RewDstRok.SelectedIndex = DTBoDstLata.Rows.Count - 1
                    If sql_Select(ConnDst, True, DtBoRejDst, "SELECT rks_Id, rks_Symbol+' - '+rks_nazwa as Nazwa, rks_Symbol FROM dbo.sl_RejestrKsiegowy ORDER BY rks_Symbol", "Błąd odczytu rejestrów księgowych", Nothing, 1500, Nothing) Then
                        cmb_bo_PK_Rejestr.Items.Clear()
                        For Each DrSQL In DtBoRejDst.Rows
                            cmb_bo_PK_Rejestr.Items.Add(DrSQL.Item("Nazwa"))
                        Next
                    Else
                        ' If the registers cannot be read, the year list is cleared as well, so
                        ' the destination is left without loaded data.
                        cmb_bo_RewDstRok.Items.Clear()
                        cmb_bo_PK_Rejestr.Items.Clear() : tx_bo_PK_konto.Text = ""
                    End If
                Else
                    cmb_bo_RewDstRok.Items.Clear()
                    cmb_bo_PK_Rejestr.Items.Clear() : tx_bo_PK_konto.Text = ""
                End If
                ConnDst.Close() : ConnDst.Dispose()
                SqlConnection.ClearAllPools()
            Catch ex As Exception
                blad("Błąd odczytu lat obrotowych źródłowej bazy", ex, Nothing, Nothing)
            End Try
        End If

        If cmb_bo_RewSrc.SelectedIndex >= 0 AndAlso podmioty.Rows(cmb_bo_RewSrc.SelectedIndex).Item("pd_TypKsiegowosci") = 3 Then
            If cmb_bo_RewDst.SelectedIndex >= 0 AndAlso podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_TypKsiegowosci") = 3 Then
                bo_gr2.Enabled = True
                bt_bo_przenies.Enabled = True
            Else
                bo_gr2.Enabled = False
                bt_bo_przenies.Enabled = False
            End If
        Else
            bo_gr2.Enabled = False
            bt_bo_przenies.Enabled = False
        End If
    End Sub

    Private Sub cmb_bo_RewDstRok_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_bo_RewDstRok.SelectedIndexChanged
        If cmb_bo_RewDst.SelectedIndex >= 0 Then
            ' The range is widened before Value is set, because DateTimePicker rejects a Value
            ' outside MinDate and MaxDate. MaxDate is then narrowed before MinDate, so the Value
            ' (the year end) stays within range at each step.
            PostingDatePicker.MaxDate = New Date(2099, 12, 31)
            PostingDatePicker.MinDate = New Date(1900, 1, 1)
            PostingDatePicker.Value = DTBoDstLata.Rows.Item(cmb_bo_RewDstRok.SelectedIndex).Item("robr_DataDo")
            PostingDatePicker.MaxDate = DTBoDstLata.Rows.Item(cmb_bo_RewDstRok.SelectedIndex).Item("robr_DataDo")
            PostingDatePicker.MinDate = DTBoDstLata.Rows.Item(cmb_bo_RewDstRok.SelectedIndex).Item("robr_DataoD")

            Dim ConnDst As SqlConnection

            Try
                ConnDst = NewSqlConn(podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)
                If ConnDst.State <> ConnectionState.Open Then ConnDst.Open()
                ' Loads the chart of accounts for the selected fiscal year into DtBoKontaDst. The
                ' constant Wybrane column starts every account unselected so it can later be used
                ' for picking.
                sql_Select(ConnDst, True, DtBoKontaDst, "SELECT cast (0 as bit) as Wybrane, ko_id, ko_Nr, ko_Nazwa, ko_Poziom, ko_JestLisciem, ko_Bilansowe, ko_Wynikowe, ko_Pozabilansowe, ko_Kartotekowe FROM dbo.pk_PlanKont WHERE ko_IdRokuObrotowego=" + DTBoDstLata.Rows.Item(cmb_bo_RewDstRok.SelectedIndex).Item("robr_Id").ToString + " ORDER BY ko_Nr", "Błąd wczytania planu kont", Nothing, 1500, Nothing)
                ConnDst.Close() : ConnDst.Dispose()
                SqlConnection.ClearAllPools()
            Catch ex As Exception
                blad("Błąd wczytania planu kont", ex, Nothing, Nothing)
            End Try

        Else
            ' Without a destination there is no fiscal year to take a date from, so today's date
            ' is used.
            PostingDatePicker.Value = Date.Today
        End If
    End Sub

    Private Sub cmb_bo_PK_Rodzaj_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PostingTypeComboBox.SelectedIndexChanged
        ' Index 0 hides the settlement-reconciliation option. Any other posting type shows it and
        ' ticks it by default.
        If PostingTypeComboBox.SelectedIndex = 0 Then
            ch_bo_PK_RozliczRozrachunki.Visible = False
            Exit Sub
        End If
        ch_bo_PK_RozliczRozrachunki.Visible = True
        ch_bo_PK_RozliczRozrachunki.Checked = True
    End Sub
#End Region

#Region "Plus info"

    ''' <summary>
    ''' The option icons only show the extension-requirement tooltip next to the checkbox they refer
    ''' to.
    ''' </summary>
    Private Sub pb_term_Click(sender As Object, e As EventArgs) Handles plus_pb_term1.Click
        tipshowtbc2(ch_term_Gratyf, "Opcja" + NewLine(1) + "wymaga" + NewLine(1) + "CynoZa" + NewLine(1) + "PLUS", True)
    End Sub

    Private Sub plus_pb_term2_Click(sender As Object, e As EventArgs) Handles plus_pb_term2.Click
        tipshowtbc2(ch_term_podziel, "Opcja" + NewLine(1) + "wymaga" + NewLine(1) + "CynoZa" + NewLine(1) + "PLUS", True)
    End Sub

    ''' <summary>
    ''' Clicking the main extension icon shows a tooltip saying the extension is active.
    ''' </summary>
    Private Sub plus_main_Click(sender As Object, e As EventArgs) Handles plus_main.Click
        TipShowUni(plus_main, ToolTip1, "CynoZa PLUS aktywny", True, 1.5D)
    End Sub

#End Region

End Class
