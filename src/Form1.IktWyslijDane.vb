' Runs an import from the mapped data table into the selected target database, either live through
' a Sfera session or as an EPP file chosen by the user. IKTWyslijDane validates the mappings and
' the options for the chosen import type, opens a SQL connection and reads product and contractor
' defaults. It then starts a Sfera session or asks for the EPP path, starts the background log
' worker and numbers a copy of the data rows. It passes everything to one of four writer methods,
' then closes Sfera and the connection and waits until the log worker reports it is done.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Threading
Imports InsERT
Imports CynoZa.JR.Utils.GUI.Forms
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
#Region "Variables"

#End Region


    ''' <summary>
    ''' Returns True when any mapping row has IdPolaGT 3001 or 3002; an empty mapping table gives
    ''' False. The loop does not stop at the first match.
    ''' </summary>
    Private Function SprawdzCzySaZdjecia() As Boolean
        Dim re As Boolean = False
        Dim row As DataRow
        For Each row In DtIktMapowania.Rows
            If row.Item("IdPolaGT") = 3001 Or row.Item("IdPolaGT") = 3002 Then
                re = True
            End If
        Next row

        Return re
    End Function

    ''' <summary>
    ''' Sfera chooses between writing through a Sfera session (True) and producing an EPP file
    ''' (False); btTipShow is the control that error tooltips are anchored to. Every early exit
    ''' before the Try at 130 leaves nothing open, so checks placed above it need no cleanup.
    ''' </summary>
    Private Sub IKTWyslijDane(Sfera As Boolean, btTipShow As Button)
        Dim Subiekt As Subiekt = Nothing
        Dim GT As GT = Nothing
        Dim Nav As Navireo = Nothing
        Dim cn As SqlConnection

        Dim Dtt As DataTable = New DataTable
        Dim tytulimportu As String = ""
        Dim TwStVAT, TwJM As String
        Dim TwSp As Decimal
        Dim stermodp As Integer = 0
        Dim KontynuujImport As Boolean = True
        Dim wersja_GT As Integer
        Dim PlikEPP, blad As String
        PlikEPP = ""
        blad = ""
        Dim dialog_epp As SaveFileDialog
        Dim StanyTowNaDzien As Date
        Dim Nav_ As Boolean = False
        Dim NieDodajeKartotekPrzySynchro As Boolean = False

        ' These fallback defaults are used when the database has no parameter row or returns NULL
        ' for a column. They are 23 as the VAT rate and symbol, and "szt." as the unit.
        TwSp = 23
        TwStVAT = "23"
        TwJM = "szt."
        ' The whole import runs only when SprawdzWarunki returns 1 or more; otherwise the method
        ' ends without any message of its own.
        If SprawdzWarunki(btTipShow) >= 1 Then
            If DtIktMapowania.Rows.Count = 0 Then
                TipShowUni(btTipShow, ToolTip1, "Brak Mapowań", True, 1.5D)
                Exit Sub
            End If
            ' The SprawdzMapowania checks run in a fixed order, and the first failure stops the
            ' import with the list returned in blad. Mode 0 reports mutually exclusive fields, and
            ' mode 3 reports mapped fields absent from the database.
            If Not SprawdzMapowania(0, blad, -1) Then
                FlexibleMessageBox.Show("Istnieją pola które wykluczają się nawzajem.<cr>Lista grup:<cr>" & blad)
                Exit Sub
            End If
            If Not SprawdzMapowania(3, blad, -1) Then
                FlexibleMessageBox.Show("<c><b>UWAGA !</b><cr></c>Są błędy. Występują mapowania do pól bazy danych, których faktycznie nie ma w bazie danych.<cr><cr>Lista pól:<cr>" & blad)
                Exit Sub
            End If
            ' Mode 1 reports fields needed to create records. A failure can still be accepted, but
            ' only with Sfera, "update existing" checked and import type 1 or 3. Mode 4 must then
            ' pass and the user must confirm update-only mode, which sets
            ' NieDodajeKartotekPrzySynchro. In every other case a failure stops the import.
            If Not SprawdzMapowania(1, blad, -1) Then
                If Sfera AndAlso ch_ikt_PoprawIstniejaceRekordy.Checked AndAlso (_importTypeBox.WybraneId = 1 OrElse _importTypeBox.WybraneId = 3) Then
                    Dim blad2 As String = ""
                    If Not SprawdzMapowania(4, blad2, -1) Then
                        FlexibleMessageBox.Show("Brak wymaganych pól aby moc poprawiać kartoteki.<cr>Lista pól:<cr>" & blad2 & "<cr><cr>Lista wynaganych pól aby móc dodawać kartoteki:<cr>" & blad)
                        Exit Sub
                    Else
                        If FlexibleMessageBox.Show("<c>Zaznaczono opcję poprawy kartotek przy wykorzystaniu Sfery.<cr>Do poprawy kartotek pola sa wystarczające, jednak brakuje pól<cr>aby móc dodać nową kartotekę, która nie występuje.<cr><cr><b>Czy kontynuować tylko poprawę kartotek ?</b><cr><cr></c>Lista brakujących pól:<cr>" & blad, "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                            Exit Sub
                        End If
                        ' This flag is passed to the product and contractor writers so that rows
                        ' with no existing record are not added.
                        NieDodajeKartotekPrzySynchro = True
                    End If
                Else
                    FlexibleMessageBox.Show("Brak wszystkich wymaganych pól aby wygenerować eksport.<cr>Lista pól:<cr>" & blad)
                    Exit Sub
                End If
            End If
            ' Settlements (type 4) need a contractor matching method. Method 1 needs mapping 10 to
            ' be present and method 2 needs mapping 12; the error texts call these the contractor
            ' symbol and NIP columns.
            If _importTypeBox.WybraneId = 4 Then
                If cmbM_ikt_SynchKhTw.WybraneId < 0 Then
                    TipShowUni(lk_ikt_SynchroTwRozKh, ToolTip1, "Wybierz sposób synchronizacji kontrahentów", True, 1.5D)
                    Exit Sub
                End If
                If cmbM_ikt_SynchKhTw.WybraneId = 1 Then
                    If Not CzyJestMapowanie(10) Then
                        Wspolne_GETIT.blad("Wybrano sposób synchronizacji kontrahentów wg symbolu, a nie ma wybranej do mapowania kolumny symbolu kontrahenta", Nothing, Nothing, Nothing)
                        Exit Sub
                    End If
                End If
                If cmbM_ikt_SynchKhTw.WybraneId = 2 Then
                    If Not CzyJestMapowanie(12) Then
                        Wspolne_GETIT.blad("Wybrano sposób synchronizacji kontrahentów wg NIPu, a nie ma wybranej do mapowania kolumny NIPu kontrahenta", Nothing, Nothing, Nothing)
                        Exit Sub
                    End If
                End If
            End If
            ' Stock import (type 2) needs a warehouse. In EPP mode the user must also confirm that
            ' the selected target database is the one the file will be loaded into, since the
            ' dialog says product details are read from it.
            If _importTypeBox.WybraneId = 2 Then
                If cmb_ikt_Magazyn.SelectedIndex < 0 Then
                    TipShowUni(cmb_ikt_Magazyn, ToolTip1, "Wybierz Magazyn", True, 1.5D)
                    Exit Sub
                End If
                If Sfera = False Then
                    If FlexibleMessageBox.Show("Stworzenie pliku EPP zawierającego stany magazynowe (dokument PW) <b>wymaga połączenia</b><cr>z bazą danych Subiekta do której będzie plik EPP wczytany. Baza ta musi być wybrana jako <b>Baza docelowa Insert GT</b><cr>Wynika to z konieczności uzupełnienia informacji o towarach koniecznych do wygenerowania pliku EPP<cr><cr>Czy jest wybrana właściwa baza Insert GT ?", "UWAGA !!!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
            End If
            ' Mode 2 runs only in EPP mode, and unlike the earlier checks it only warns. Answering
            ' No, which is the default button, stops the import.
            If Not Sfera AndAlso SprawdzMapowania(2, blad, -1) = False Then
                If MsgBox("Wybrane pola nie są w pełni obsługiwane przez plik EPP. " & NewLine(1) &
                          "Lista pól: " & NewLine(1) & blad & NewLine(1) & "Czy kontynuować ?", (MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2), "Pytanie") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' With updating enabled, mapping ids 3001 or 3002 trigger a warning that these entries
            ' are always added, never checked for existing ones.
            If Sfera AndAlso ch_ikt_PoprawIstniejaceRekordy.Checked Then
                If SprawdzCzySaZdjecia() Then
                    If FlexibleMessageBox.Show("<c><b>UWAGA !!!</b><cr>Wybrano opcję poprawy kartotek i zdefiniowano pola dotyczące zdjęć towarów.<cr>Zdjęcia towarów będą zawsze dopisywane<cr><b>ZDJĘCIA NIE BĘDĄ SPRAWDZANE CZY JUŻ SĄ W BAZIE</b><cr><cr>Czy na pewno chcesz kontynuować ?", "UWAGA !!!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
            End If
            Try
                ' The version and the connection string key both come from the podmioty row at the
                ' selected index of cmb_ikt_pdm. Any exception here, or a False from UstawSQL,
                ' shows the same tooltip and exits.
                wersja_GT = WersjaGT(podmioty.Rows(cmb_ikt_pdm.SelectedIndex).Item("pd_Wersja"))
                cn = NewSqlConn(podmioty.Rows(cmb_ikt_pdm.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)
                If Not UstawSQL(cn) Then
                    TipShowUni(btTipShow, ToolTip1, "Błąd połączenia z SQL GT", True, 1.5D)
                    Exit Sub
                End If
            Catch ex As Exception
                TipShowUni(btTipShow, ToolTip1, "Błąd połączenia z SQL GT", True, 1.5D)
                Exit Sub
            End Try
            ' The query reads one row of defaults: the unit, VAT rate and symbol from the product
            ' parameters, the cash percentage and remaining percentage from the contractor
            ' parameters, and the payment term, with NULL turned into 0. A failed read or an empty
            ' result closes the connection and exits.
            If sql_Select(cn, True, Dtt, "SELECT twp_JednMiary, vat_Stawka, vat_Symbol, khp_ProcGotowka, khp_ProcPozostalo, ISNULL (fp_Termin,0) as fp_Termin FROM dbo.tw_Parametr T LEFT JOIN dbo.sl_StawkaVAT V ON T.twp_StawkaVAT=V.vat_id LEFT JOIN  dbo.kh_Parametr K  ON 1=1 LEFT JOIN [dbo].[sl_FormaPlatnosci] F ON K.khp_IdTermin=F.fp_Id", "Bład odczytu domyślnych wartości towarów", Nothing, 1500, Nothing) AndAlso Dtt.Rows.Count > 0 Then
                If Not IsDBNull(Dtt.Rows(0).Item("vat_Stawka")) Then
                    TwSp = Dtt.Rows(0).Item("vat_Stawka")
                End If
                If Not IsDBNull(Dtt.Rows(0).Item("vat_Symbol")) Then
                    TwStVAT = Dtt.Rows(0).Item("vat_Symbol")
                End If
                If Not IsDBNull(Dtt.Rows(0).Item("twp_JednMiary")) Then
                    TwJM = Dtt.Rows(0).Item("twp_JednMiary")
                End If
                ' stermodp is set only when both percentages are non-NULL. A cash share of 100
                ' gives -1, and any other share takes the term. For example, 100 gives -1, while
                ' 70 with a 14-day term gives 14. If either percentage is NULL, it stays 0.
                If Not IsDBNull(Dtt.Rows(0).Item("khp_ProcGotowka")) AndAlso Not IsDBNull(Dtt.Rows(0).Item("khp_ProcPozostalo")) Then
                    If Dtt.Rows(0).Item("khp_ProcGotowka") = 100 Then
                        stermodp = -1
                    Else
                        If Not IsDBNull(Dtt.Rows(0).Item("fp_Termin")) Then
                            stermodp = Dtt.Rows(0).Item("fp_Termin")
                        End If
                    End If
                End If
            Else
                ' Closing is wrapped in an empty Catch so that a failed close still reaches
                ' ClearAllPools and the exit.
                Try
                    If Not cn Is Nothing Then
                        cn.Close()
                        cn.Dispose()
                    End If
                Catch ex As Exception
                End Try
                SqlConnection.ClearAllPools()
                Exit Sub
            End If
            ' Fills the form-level DTIKTVat table with every VAT rate row. If the read fails, the
            ' same cleanup runs and the method exits.
            If Not sql_Select(cn, True, DTIKTVat, "SELECT * FROM dbo.sl_StawkaVAT", "Bład odczytu stawek VAT", Nothing, 1500, Nothing) Then
                Try
                    If Not cn Is Nothing Then
                        cn.Close()
                        cn.Dispose()
                    End If
                Catch ex As Exception
                End Try
                SqlConnection.ClearAllPools()
                Exit Sub
            End If

            ' The title goes at the top of the log and is also passed to the Sfera login prompt.
            ' An id outside 1–4 leaves it empty.
            Select Case CInt(_importTypeBox.WybraneId)
                Case 1
                    tytulimportu = "Import towarów"
                Case 2
                    tytulimportu = "Import stanów magazynowych"
                Case 3
                    tytulimportu = "Import kontrahentów"
                Case 4
                    tytulimportu = "Import rozrachunków"
            End Select

            ' Settlements never open a Sfera session; that writer receives only the connection and
            ' the version. Other types need wersja_GT of at least 3900, and pd_Navireo on the
            ' selected row picks the Navireo variant of the session.
            If Sfera Then
                If _importTypeBox.WybraneId <> 4 Then
                    If wersja_GT >= 3900 Then
                        Nav_ = CBool(podmioty.Rows(cmb_ikt_pdm.SelectedIndex).Item("pd_Navireo"))
                        ' If the session cannot be started, whatever part of it was opened is
                        ' closed first, with errors ignored, and then the connection is closed.
                        If Not StartSferaSubGTNav(cn, GT, Subiekt, Nav, Nav_, tytulimportu & NewLine(1), "Wybierz użytkownika do zalogowania się do Navireo") Then
                            Try
                                ZamknijSferaSubGTNav(Nav, Subiekt, Nav_)
                            Catch ex As Exception

                            End Try
                            Try
                                If Not cn Is Nothing Then
                                    cn.Close()
                                    cn.Dispose()
                                End If
                            Catch ex As Exception
                            End Try
                            SqlConnection.ClearAllPools()
                            Exit Sub
                        End If
                    Else
                        Wspolne_GETIT.blad("Zybt stara wersja GT <1.39", Nothing, Nothing, Nothing)
                        ' The Finally block clears the pools even when Close or Dispose throws.
                        Try
                            If Not cn Is Nothing Then
                                cn.Close()
                                cn.Dispose()
                            End If
                        Finally
                            SqlConnection.ClearAllPools()
                        End Try
                        Exit Sub
                    End If
                End If
            Else
                ' Overwrite confirmation is on, and RestoreDirectory resets the process working
                ' directory after the dialog closes.
                dialog_epp = New SaveFileDialog
                dialog_epp.InitialDirectory = "C:\"
                dialog_epp.Filter = "Pliki epp (*.epp)|*.epp|Wszystkie pliki (*.*)|*.*"
                dialog_epp.FilterIndex = 1
                dialog_epp.RestoreDirectory = True
                dialog_epp.OverwritePrompt = True
                dialog_epp.Title = "Wybierz plik EDI++ *.epp"
                ' Cancelling the dialog clears KontynuujImport, which skips the import, but the
                ' connection is still closed below.
                If dialog_epp.ShowDialog() = DialogResult.OK Then
                    PlikEPP = dialog_epp.FileName
                Else
                    KontynuujImport = False
                End If
                dialog_epp.Dispose()
            End If
            If KontynuujImport Then
                ' Setting _cancelState to Nothing before starting the worker makes the loop below
                ' wait for a fresh state object. It polls every 100 ms until that object exists
                ' and reports InitOK, so LogResult runs only after the log side is ready.
                _cancelState = Nothing
                bgwLogResult = New BackgroundWorker
                bgwLogResult.WorkerSupportsCancellation = True
                bgwLogResult_work = True
                bgwLogResult.RunWorkerAsync()
                While _cancelState Is Nothing Or (Not _cancelState Is Nothing AndAlso _cancelState.InitOK = False)
                    Thread.Sleep(100)
                End While
                LogResult(tytulimportu & Wspolne_GETIT.NewLine(1) & NewLine(1))
                Dim DtIkt1 As DataTable
                ' The selected-records table or the full table is copied, so the added column and
                ' numbering never change the source tables shown on the form.
                If ch_ikt_WybierzRekordy.Checked Then
                    DtIkt1 = DtIktDaneWybr.Copy
                Else
                    DtIkt1 = DtIktDane.Copy
                End If
                'najpierw upewniamy sie czy tabela zawiera dane do synchro - jak nie to twozrymy i synchro zalatwimy w nastepnyn kroku
                If Not IKT_CzyJestPoleDT(DtIkt1, "IdRALSAZAPlk") = True Then
                    DtIkt1.Columns.Add("IdRALSAZAPlk", Type.GetType("System.Int32"))
                End If
                Dim i As Integer
                ' Each row gets its 1-based position, overwriting any existing value. For example,
                ' three rows receive 1, 2 and 3.
                For i = 1 To DtIkt1.Rows.Count
                    DtIkt1.Rows.Item(i - 1).Item("IdRALSAZAPlk") = i
                Next i


                ' Only one writer runs, chosen by the import type id. The EPP path is empty in
                ' Sfera mode.
                If _importTypeBox.WybraneId = 1 Then ' towary
                    IKT_ZapiszTowary(PlikEPP, Sfera, DtIkt1, ch_ikt_WybierzRekordy.Checked, cn, Subiekt, Nav, Nav_, TwJM, TwStVAT, TwSp, NieDodajeKartotekPrzySynchro, wersja_GT)
                End If
                '
                If _importTypeBox.WybraneId = 3 Then 'kontrahenci
                    IKT_ZapiszFirmy(PlikEPP, Sfera, DtIkt1, ch_ikt_WybierzRekordy.Checked, cn, Subiekt, Nav, Nav_, stermodp, NieDodajeKartotekPrzySynchro)
                End If
                '
                If _importTypeBox.WybraneId = 2 Then ' stany towarow
                    ' A stock date earlier than 1 January 2000 is replaced with the current date
                    ' and time before it is passed to the stock writer.
                    StanyTowNaDzien = dt_ikt_DataPw.Value
                    If StanyTowNaDzien < New DateTime(2000, 1, 1) Then StanyTowNaDzien = DateTime.Now
                    IKT_ZapiszStanyTow(PlikEPP, Sfera, DtIkt1, ch_ikt_WybierzRekordy.Checked, cn, Subiekt, Nav, Nav_, StanyTowNaDzien, ch_ikt_PoprawIstniejaceRekordy.Checked)
                End If
                '
                If _importTypeBox.WybraneId = 4 Then ' rozrachunki
                    ' The matching method is passed as a byte; it was checked above to be at least
                    ' 0.
                    IKT_ZapiszRozrachunki(PlikEPP, Sfera, DtIkt1, ch_ikt_WybierzRekordy.Checked, cn, wersja_GT, CByte(cmbM_ikt_SynchKhTw.WybraneId))
                End If

                LogResult(NewLine(1))
            End If
            '
            If Sfera AndAlso _importTypeBox.WybraneId <> 4 Then
                ZamknijSferaSubGTNav(Nav, Subiekt, Nav_)
            End If
            '
            Try
                ' The connection is closed here whether or not the import ran, including after a
                ' cancelled file dialog.
                If Not cn Is Nothing Then
                    cn.Close()
                    cn.Dispose()
                End If
            Catch ex As Exception
            End Try
            SqlConnection.ClearAllPools()
            ProgressBar.Visible = False
            ' These steps run only if an import ran. The progress is set to 100 and the log
            ' buttons are updated. The method then waits until bgwLogResult_work turns False,
            ' sleeping 500 ms per pass and pumping window messages every fourth pass, which is
            ' about every 2 seconds.
            If KontynuujImport Then
                ProgressBar.Value = 100
                LogProcent(100)
                LogPrzyciski()
                Dim licznik As Integer = 0
                While bgwLogResult_work
                    Thread.Sleep(500)
                    licznik += 1
                    If licznik = 4 Then
                        System.Windows.Forms.Application.DoEvents()
                        licznik = 0
                    End If
                End While
            End If
        End If
    End Sub

End Class
