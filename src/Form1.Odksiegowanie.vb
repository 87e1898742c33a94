' Provides the form's tools for one subject and fiscal year: resetting the year's documents from
' status 3 back to 1, and removing the approval of the year's BO record. Choosing a subject fills
' the shared lataobr table and cmb_RokObrotowy with its fiscal years, and the combo's item
' positions match lataobr row positions. Choosing a year sets labels and enables the action
' buttons from that row. Both action handlers check login, selections and confirmations, then run
' their SQL in one transaction on a new connection. Afterwards they reload lataobr and reselect
' the year, so the year handler refreshes the buttons and labels.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets every document of the selected fiscal year from status 3 to 1 and resets the matching
    ''' status columns in the source tables, all in one transaction, so either every statement
    ''' applies or none does. It also reopens a closed year. It deletes dkr_SladRewizyjny rows with
    ''' operation 3 for every year, which is why the confirmation mentions all fiscal years.
    ''' </summary>
    Private Sub bt_odksieguj_dokumenty_Click(sender As Object, e As EventArgs) Handles bt_odksieguj_dokumenty.Click
        Dim sqlconn As SqlClient.SqlConnection
        Dim bezBledu As Boolean = True
        ' Stays -1 when the year row has no id, and that value is then concatenated into every
        ' WHERE clause below.
        Dim rokobrId As Integer = -1
        Dim sqltran As SqlClient.SqlTransaction = Nothing

        If bZalogowano = False Then
            tipshowtbc3(bt_odksieguj_dokumenty, "Nie zalogowano do SQLa", True)
            Exit Sub
        End If

        If Me.cmb_pdm_odksiegowanie.SelectedIndex = -1 Then
            tipshowtbc3(bt_odksieguj_dokumenty, "Nie jest wybrany podmiot", True)
            Exit Sub
        End If

        If Me.cmb_RokObrotowy.SelectedIndex = -1 Then
            tipshowtbc3(bt_odksieguj_dokumenty, "Nie wybrano roku obrotowego", True)
            Exit Sub
        End If

        ' robr_Zamkniety comes from ISNULL(...,0) in the year query, so it is never DBNull and can
        ' be tested directly as a flag.
        If lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_Zamkniety") Then
            If MsgBox("Rok obrotowy jest już zamknięty. Odksięgowywanie dokumentów spowoduje" & NewLine(1) & "anulowanie zamknięcia roku obrotowego. Czy kontynuować ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' Each confirmation defaults to No (DefaultButton2), so pressing Enter on any of the three
        ' prompts cancels the run.
        If MsgBox("Czy NA PEWNO odksięgować wszystkie dokumenty z roku obrotowego: " & NewLine(1) & Me.cmb_RokObrotowy.Text & "?" & NewLine(1) & vbCrLf & "UWAGA! Odksięgowanie usunie informacje w dziennikach księgowań!" & NewLine(1) & "UWAGA! Odksięgowanie usunie informację o wszystkich księgowaniach" & NewLine(1) & "                ze śladu rewizyjnego (dotyczy ze wszystkich lat obrotowych).", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        If MsgBox("Czy wykonano archiwizację ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        If IsDBNull(lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_id")) = False Then
            rokobrId = lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_id")
        End If

        ' The connection is chosen by the subject row's pd_licEmail value. It is opened later
        ' inside the Try, so a failure to open is caught and reported there.
        sqlconn = NewSqlConn(podmioty.Rows(cmb_pdm_odksiegowanie.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)

        'tablice komend SQL
        Dim sqlcmd(26) As String
        'odksięgowanie
        sqlcmd(0) = "UPDATE dkr_Pozycja SET dko_Status = 1, dko_NrWdzienniku = NULL WHERE dko_Status = 3 AND dko_IdRoku=" & rokobrId.ToString
        ' Together with statement 0, this resets the year's dkr_Pozycja and dkr__Dokument rows
        ' from status 3 to 1 and clears their journal numbers. The 27 statements (indexes 0 to 26)
        ' run in index order.
        sqlcmd(1) = "UPDATE dkr__Dokument SET dkr_Status = 1, dkr_NrWdzienniku = NULL, dkr_Ksiegowal = NULL WHERE dkr_Status = 3 AND dkr_IdRoku=" & rokobrId.ToString
        ' vat__EwidVAT rows joined to the year's documents go from object type 12 back to 11.
        sqlcmd(2) = "UPDATE vat__EwidVAT SET ev_TypObiektu=11 FROM dkr__Dokument INNER JOIN vat__EwidVAT ON dkr_Id=ev_IdObiektu WHERE ev_TypObiektu=12 AND dkr_IdRoku=" & rokobrId.ToString
        ' Restarts dkpd_NumerLp and dkpd_NumerPozycji at 1 for the year.
        sqlcmd(3) = "UPDATE dkr_ParametrDziennika SET dkpd_NumerLp = 1, dkpd_NumerPozycji = 1 WHERE dkpd_IdRoku=" & rokobrId.ToString
        ' Has no year filter, so operation-3 rows are deleted from dkr_SladRewizyjny for every
        ' fiscal year, not only the selected one.
        sqlcmd(4) = "DELETE dkr_SladRewizyjny WHERE srw_Operacja = 3"
        ' The excluded type codes are exactly those handled by statements 20 and 24, so those
        ' documents are reset in their own tables rather than in dok__Dokument.
        sqlcmd(5) = "UPDATE dok__Dokument SET dok_StatusKsieg = 1 FROM dkr__Dokument INNER JOIN dok__Dokument ON dkr_IdDokImport=dok_id WHERE dok_StatusKsieg = 3 AND dkr_ImportPochodzenie IN (1) AND dkr_TypDokImport NOT IN (3670016,3670017,3735552,3735553,3801088,3866624,3538945,3538946) AND dkr_IdRoku=" & rokobrId.ToString
        ' Types 424 and 425 are excluded because statements 21 and 22 reset them in
        ' nz_WyciagBankowy and nz_RaportKasowy.
        sqlcmd(6) = "UPDATE nz__Finanse SET nzf_Import=1 FROM dkr__Dokument INNER JOIN nz__Finanse ON dkr_IdDokImport=nzf_id WHERE nzf_Import = 3 AND dkr_ImportPochodzenie IN (3,4) AND dkr_TypDokImport NOT IN (424,425) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(7) = "UPDATE st_Operacja SET sto_Import=1 FROM dkr__Dokument INNER JOIN st_Operacja ON dkr_IdDokImport=sto_id WHERE sto_Import = 3 AND dkr_ImportPochodzenie IN (2) AND dkr_IdRoku=" & rokobrId.ToString
        ' Second route to st_Operacja rows, linked through dkr_DokImportowany instead of
        ' dkr_IdDokImport. The if exists guard runs the UPDATE only when that table exists, so the
        ' batch does not fail on databases without it.
        sqlcmd(8) = "if exists (select * from sysobjects where id = object_id('[dbo].[dkr_DokImportowany]') and xtype = 'U') UPDATE dbo.st_Operacja SET sto_Import=1 FROM dbo.dkr__Dokument INNER JOIN dbo.dkr_DokImportowany ON di_idDekretu=dkr_Id INNER JOIN dbo.st_Operacja ON sto_Id=di_idDokumentu WHERE sto_Import=3 AND dkr_ImportPochodzenie IN (2) AND dkr_IdRoku=" & rokobrId.ToString
        ' Statements 9 to 18 repeat one pattern for the pl_ and plb_ tables: each resets one
        ' status column from 3 to 1 for year documents with import origin 5. These tables carry
        ' several separate status columns, so each column gets its own statement.
        sqlcmd(9) = "UPDATE pl_ListaPlac SET lp_StatusImportu=1 FROM dkr__Dokument INNER JOIN pl_ListaPlac ON dkr_IdDokImport=lp_id WHERE lp_StatusImportu = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(10) = "UPDATE pl_ListaPlac SET lp_StatusImportuSkladek=1 FROM dkr__Dokument INNER JOIN pl_ListaPlac ON dkr_IdDokImport=lp_id WHERE lp_StatusImportuSkladek = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(11) = "UPDATE pl_RachunekDoUmowyCP SET ru_StatusImportu=1 FROM dkr__Dokument INNER JOIN pl_RachunekDoUmowyCP ON dkr_IdDokImport=ru_id WHERE ru_StatusImportu = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(12) = "UPDATE pl_RachunekDoUmowyCP SET ru_StatusImportuSkladek=1 FROM dkr__Dokument INNER JOIN pl_RachunekDoUmowyCP ON dkr_IdDokImport=ru_id WHERE ru_StatusImportuSkladek = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(13) = "UPDATE plb_ListaPlac SET lp_StatusKsiegowyLP=1 FROM dkr__Dokument INNER JOIN plb_ListaPlac ON dkr_IdDokImport=lp_id WHERE lp_StatusKsiegowyLP = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(14) = "UPDATE plb_ListaPlac SET lp_StatusKsiegowyZaliczki=1 FROM dkr__Dokument INNER JOIN plb_ListaPlac ON dkr_IdDokImport=lp_id WHERE lp_StatusKsiegowyZaliczki = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(15) = "UPDATE plb_ListaPlac SET lp_StatusKsiegowySkladki=1 FROM dkr__Dokument INNER JOIN plb_ListaPlac ON dkr_IdDokImport=lp_id WHERE lp_StatusKsiegowySkladki = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(16) = "UPDATE plb_RachunekDoUmowyCP SET ru_StatusImportuRachunku=1 FROM dkr__Dokument INNER JOIN plb_RachunekDoUmowyCP ON dkr_IdDokImport=ru_id WHERE ru_StatusImportuRachunku = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(17) = "UPDATE plb_RachunekDoUmowyCP SET ru_StatusImportuZaliczek=1 FROM dkr__Dokument INNER JOIN plb_RachunekDoUmowyCP ON dkr_IdDokImport=ru_id WHERE ru_StatusImportuZaliczek = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(18) = "UPDATE plb_RachunekDoUmowyCP SET ru_StatusImportuSkladek=1 FROM dkr__Dokument INNER JOIN plb_RachunekDoUmowyCP ON dkr_IdDokImport=ru_id WHERE ru_StatusImportuSkladek = 3 AND dkr_ImportPochodzenie IN (5) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(19) = "UPDATE dbo.nz_Kompensata SET nzk_Import=1 FROM dbo.dkr__Dokument INNER JOIN dbo.nz_Kompensata ON dkr_IdDokImport=nzk_id WHERE nzk_Import = 3 AND dkr_ImportPochodzenie IN (7) AND dkr_IdRoku=" & rokobrId.ToString

        ' From here on, each statement is wrapped in the same existence check on its target table.
        sqlcmd(20) = "if exists (select * from sysobjects where id = object_id('[dbo].[dfw__FakturyWewnetrzne]') and xtype = 'U') UPDATE dbo.dfw__FakturyWewnetrzne SET fwn_StatusKsieg = 1 FROM dbo.dkr__Dokument INNER JOIN dbo.dfw__FakturyWewnetrzne ON dkr_IdDokImport=fwn_Id WHERE fwn_StatusKsieg = 3 AND dkr_ImportPochodzenie IN (1) AND dkr_TypDokImport IN (3670016,3670017,3735552,3735553,3801088,3866624) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(21) = "if exists (select * from sysobjects where id = object_id('[dbo].[nz_WyciagBankowy]') and xtype = 'U') UPDATE dbo.nz_WyciagBankowy SET wb_StatusKsiegowy=1 FROM dbo.dkr__Dokument INNER JOIN dbo.nz_WyciagBankowy ON dkr_IdDokImport=wb_Id WHERE wb_StatusKsiegowy = 3 AND dkr_ImportPochodzenie IN (4) AND dkr_TypDokImport=424 AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(22) = "if exists (select * from sysobjects where id = object_id('[dbo].[nz_RaportKasowy]') and xtype = 'U') UPDATE dbo.nz_RaportKasowy SET rk_StatusKsiegowy=1 FROM dbo.dkr__Dokument INNER JOIN dbo.nz_RaportKasowy ON dkr_IdDokImport=rk_Id WHERE rk_StatusKsiegowy = 3 AND dkr_ImportPochodzenie IN (3) AND dkr_TypDokImport=425 AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(23) = "if exists (select * from sysobjects where id = object_id('[dbo].[nz_FinanseNota]') and xtype = 'U') UPDATE dbo.nz_FinanseNota SET no_StatusKsiegowy=1 FROM dbo.dkr__Dokument INNER JOIN dbo.nz_FinanseNota ON dkr_IdDokImport=no_Id WHERE no_StatusKsiegowy = 3 AND dkr_ImportPochodzenie IN (0) AND dkr_TypDokImport=427 AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(24) = "if exists (select * from sysobjects where id = object_id('[dbo].[kor__KorektaKosztow]') and xtype = 'U') UPDATE dbo.kor__KorektaKosztow SET kkn_StatusKsieg = 1 FROM dbo.dkr__Dokument INNER JOIN dbo.kor__KorektaKosztow ON dkr_IdDokImport=kkn_Id WHERE kkn_StatusKsieg = 3 AND dkr_ImportPochodzenie IN (1) AND dkr_TypDokImport IN (3538945,3538946) AND dkr_IdRoku=" & rokobrId.ToString
        sqlcmd(25) = "if exists (select * from sysobjects where id = object_id('[dbo].[rf__RaportyFiskalne]') and xtype = 'U') UPDATE dbo.rf__RaportyFiskalne SET rfd_StatusKsieg = 1 FROM dbo.dkr__Dokument INNER JOIN dbo.rf__RaportyFiskalne ON dkr_IdDokImport=rfd_Id WHERE rfd_StatusKsieg = 3 AND dkr_ImportPochodzenie IN (12) AND dkr_TypDokImport IN (4456448,4521984,4915200) AND dkr_IdRoku=" & rokobrId.ToString

        sqlcmd(26) = "if exists (select * from sysobjects where id = object_id('[dbo].[nz_Cesja]') and xtype = 'U') UPDATE dbo.nz_Cesja SET nzc_StatusKsieg=1 FROM dbo.dkr__Dokument INNER JOIN dbo.nz_Cesja ON dkr_IdDokImport=nzc_Id WHERE nzc_StatusKsieg = 3 AND dkr_ImportPochodzenie IN (11) AND dkr_TypDokImport=27721728 AND dkr_IdRoku=" & rokobrId.ToString


        ' Action controls are disabled for the run. Only the two combo boxes are re-enabled
        ' directly afterwards, and the buttons come back through the year reselect at the end.
        cmb_pdm_odksiegowanie.Enabled = False
        cmb_RokObrotowy.Enabled = False
        bt_odksieguj_dokumenty.Enabled = False
        bt_bo_odtwierdz.Enabled = False
        bt_rok_odtwierdz.Enabled = False
        bt_bo_historia_usun.Enabled = False
        Try

            ProgressBar.Visible = True
            ProgressBar.Value = 0
            Me.Refresh()

            Dim cmd As String
            Dim i As Integer = 0
            ' maxrec is 27 + 1 = 28: one step for the year reopening plus one per statement.
            Dim maxrec As Integer = sqlcmd.Length + 1

            If sqlconn.State <> ConnectionState.Open Then sqlconn.Open()

            ' Every change, including reopening the year, goes through this transaction.
            sqltran = sqlconn.BeginTransaction()

            'anulowanie zamknęcia roku
            If lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_Zamkniety") Then
                ' Because reopening the year is in the same transaction, a later failure undoes it
                ' too.
                If sql_Exec(sqlconn, True, "UPDATE dbo.pd_RokObrotowy SET robr_Zamkniety=0 WHERE robr_id=" & rokobrId.ToString, "Błąd anulowania zamknięcia roku obrotowego", sqltran, Nothing, 1500) = False Then
                    bezBledu = False
                End If
            End If

            ' Int(1 / 28 * 100) gives 3.
            ProgressBar.Value = Int(1 / maxrec * 100)
            Me.Refresh()

            For i = 0 To sqlcmd.Length - 1
                cmd = sqlcmd(i)

                ' After the first failure the remaining statements are skipped. The loop still
                ' runs to the end to advance the progress bar before the rollback.
                If bezBledu = True Then
                    If sql_Exec(sqlconn, bezBledu, cmd, "Błąd odksięgowywania dokumentów", sqltran, Nothing, 1500) = False Then
                        bezBledu = False
                    End If
                End If
                ' Progress runs from Int(1/28*100) = 3 at i = 0 to Int(27/28*100) = 96 at i = 26.
                ' The bar is set to 100 after the reload.
                ProgressBar.Value = Int((1 + i) / maxrec * 100)
                ' The status strip is repainted and messages are pumped only when the percentage
                ' is a multiple of 5; for example, i = 13 gives 14/28*100 = 50.
                If Int((1 + i) / maxrec * 100) Mod 5 = 0 Then
                    MainStatusStrip.Refresh()
                    Application.DoEvents()
                End If
            Next

            ' sql_Exec reports failure through its Boolean result, so commit or rollback is
            ' decided by bezBledu rather than by an exception.
            If bezBledu = True Then
                sqltran.Commit()
            Else
                sqltran.Rollback()
            End If
        Catch ex As Exception
            ' sqltran is still Nothing when opening the connection or starting the transaction
            ' throws, so rollback is attempted only if a transaction exists.
            If sqltran Is Nothing = False Then sqltran.Rollback()
            blad("Błąd odksięgowywania dokumentów", ex, Nothing, Nothing)
            bezBledu = False
        End Try

        cmb_pdm_odksiegowanie.Enabled = True
        cmb_RokObrotowy.Enabled = True

        ' Reloads lataobr outside the transaction, after commit or rollback, so the flags shown
        ' afterwards reflect the database either way.
        If sql_Select(sqlconn, bezBledu, lataobr, "SELECT robr_Id, robr_Symbol, robr_DataOd, robr_DataDo, ISNULL (robr_Zamkniety,0) as robr_Zamkniety, ISNULL (bo_id,-1) as bo_id, ISNULL (bo_Zatwierdzony,0) as bo_Zatwierdzony, ISNULL (bo_Korygowany,0) as bo_Korygowany, bo_Data FROM dbo.pd_RokObrotowy LEFT JOIN dbo.dkr_BilansOtwarcia ON bo_idRoku=robr_Id", "Błąd odczytu danych lat obrotowych", Nothing, 1500, Nothing) = False Then
            bezBledu = False
        End If

        ProgressBar.Value = 100
        Me.Refresh()

        Try
            sqlconn.Close()
            sqlconn.Dispose()
            ' ClearAllPools empties every connection pool in the process, not only the pool of
            ' this connection.
            SqlClient.SqlConnection.ClearAllPools()
        Catch ex As Exception

        End Try
        System.Threading.Thread.Sleep(250)
        ' rokobrId is reused to hold the combo index. Setting the index to -1 and then restoring
        ' it fires cmb_RokObrotowy_SelectedIndexChanged twice, which re-enables the buttons and
        ' rereads the flags from the reloaded lataobr.
        rokobrId = cmb_RokObrotowy.SelectedIndex
        cmb_RokObrotowy.SelectedIndex = -1
        Me.Refresh()
        cmb_RokObrotowy.SelectedIndex = rokobrId
        ProgressBar.Visible = False
        Me.Refresh()

        If bezBledu = True Then
            tipshowtbc3(bt_odksieguj_dokumenty, "Odksięgowano....", True)
        End If
    End Sub

    ''' <summary>
    ''' Resets the year controls, then loads the chosen subject's fiscal years into lataobr and
    ''' lists them in cmb_RokObrotowy in the same row order. The other handlers rely on this order
    ''' when they index lataobr by the combo's SelectedIndex.
    ''' </summary>
    Private Sub cmb_pdm_odksiegowanie_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_pdm_odksiegowanie.SelectedIndexChanged
        Me.cmb_RokObrotowy.Items.Clear()
        lb_bo_status.Visible = False
        lb_bo_txt.Visible = False
        lb_zamkniety.Visible = False
        cmb_RokObrotowy.Enabled = False
        bt_odksieguj_dokumenty.Enabled = False
        bt_bo_odtwierdz.Enabled = False
        bt_bo_historia_usun.Enabled = False
        lb_historia_bo_elementy.Enabled = False
        lk_historia_bo_elementy.Enabled = False
        lb_brak_rewgt.Visible = True

        If bZalogowano = True Then
            Dim sqlconn As SqlClient.SqlConnection = NewSqlConn(podmioty.Rows(cmb_pdm_odksiegowanie.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)           'połączenie do bazy SQL

            Try
                ' If the connection cannot be opened, the error is reported and the year controls
                ' stay disabled from the reset above.
                If sqlconn.State <> ConnectionState.Open Then sqlconn.Open()
            Catch ex As Exception
                blad("Błąd otwarcia połączenia SQL", Nothing, Nothing, Nothing)
                Exit Sub
            End Try

            ' VB And does not short-circuit, so the year query runs and refills lataobr even when
            ' pd_TypKsiegowosci is not 3. The combo is filled only when both conditions hold;
            ' otherwise lb_brak_rewgt stays visible.
            If podmioty.Rows(cmb_pdm_odksiegowanie.SelectedIndex).Item("pd_TypKsiegowosci") = 3 And sql_Select(sqlconn, True, lataobr, "SELECT robr_Id, robr_Symbol, robr_DataOd, robr_DataDo, ISNULL (robr_Zamkniety,0) as robr_Zamkniety, ISNULL (bo_id,-1) as bo_id, ISNULL (bo_Zatwierdzony,0) as bo_Zatwierdzony, ISNULL (bo_Korygowany,0) as bo_Korygowany, bo_Data FROM dbo.pd_RokObrotowy LEFT JOIN dbo.dkr_BilansOtwarcia ON bo_idRoku=robr_Id", "Błąd odczytu danych lat obrotowych", Nothing, 1500, Nothing) = True Then
                Dim i As Integer
                Dim dataod As Date
                Dim datado As Date
                lb_brak_rewgt.Visible = False
                lb_bo_status.Visible = True
                lb_zamkniety.Visible = True
                lb_zamkniety.Text = ""
                lb_bo_status.Text = ""
                cmb_RokObrotowy.Enabled = True
                For i = 0 To lataobr.Rows.Count - 1
                    dataod = lataobr.Rows(i).Item("robr_DataOd")
                    datado = lataobr.Rows(i).Item("robr_DataDo")
                    ' Each entry shows the year symbol followed by its start and end dates in
                    ' yyyy/MM/dd form, in parentheses.
                    Me.cmb_RokObrotowy.Items.Add(lataobr.Rows(i).Item("robr_Symbol") + " (od " + dataod.ToString("yyyy/MM/dd") + " do " + datado.ToString("yyyy/MM/dd") + ")")
                Next
            End If

            sqlconn.Close()
            sqlconn.Dispose()
            SqlClient.SqlConnection.ClearAllPools()
        End If
    End Sub

    ''' <summary>
    ''' Clears the approved and corrected flags of the selected year's dkr_BilansOtwarcia record and
    ''' reopens the year if it was closed, both in one transaction.
    ''' </summary>
    Private Sub bt_bo_odtwierdz_Click(sender As Object, e As EventArgs) Handles bt_bo_odtwierdz.Click
        Dim sqlconn As SqlClient.SqlConnection
        Dim bezBledu As Boolean = True
        Dim rokobrId As Integer
        Dim sqltran As SqlClient.SqlTransaction = Nothing

        If bZalogowano = False Then
            tipshowtbc3(bt_bo_odtwierdz, "Nie zalogowano do SQLa", True)
            Exit Sub
        End If

        If Me.cmb_pdm_odksiegowanie.SelectedIndex = -1 Then
            tipshowtbc3(bt_bo_odtwierdz, "Nie jest wybrany podmiot", True)
            Exit Sub
        End If

        If Me.cmb_RokObrotowy.SelectedIndex = -1 Then
            tipshowtbc3(bt_bo_odtwierdz, "Nie wybrano roku obrotowego", True)
            Exit Sub
        End If

        If lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_Zamkniety") Then
            If MsgBox("Rok obrotowy jest już zamknięty. Odtwierdzenie BO spowoduje anulowanie" & NewLine(1) & "zamknięcia roku obrotowego. Czy kontynuować ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        If MsgBox("Czy NA PEWNO usunąć zatwierdzenie BO dla roku obrotowego: " & NewLine(1) & Me.cmb_RokObrotowy.Text & " ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        If MsgBox("Czy wykonano archiwizację ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        rokobrId = -1
        If IsDBNull(lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_Id")) = False Then
            rokobrId = lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_Id")
        End If
        ' When the year id is missing or not positive, no connection is made and nothing is
        ' changed.
        If rokobrId > 0 Then
            sqlconn = NewSqlConn(podmioty.Rows(cmb_pdm_odksiegowanie.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)

            Try
                ' Unlike the document reset handler, this one opens the connection inside the Try,
                ' so a failure to open is caught here.
                If sqlconn.State <> ConnectionState.Open Then sqlconn.Open()
                sqltran = sqlconn.BeginTransaction()
                ' Both bo_Zatwierdzony and bo_Korygowany are cleared, so the row afterwards shows
                ' as neither approved nor corrected.
                If sql_Exec(sqlconn, True, "UPDATE dbo.dkr_BilansOtwarcia SET bo_Zatwierdzony=0, bo_Korygowany=0 WHERE bo_IdRoku=" & rokobrId.ToString, "Błąd odtwierdzania BO", sqltran, Nothing, 1500) = False Then bezBledu = False

                If lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_Zamkniety") Then
                    If sql_Exec(sqlconn, True, "UPDATE dbo.pd_RokObrotowy SET robr_Zamkniety=0 WHERE robr_Id=" & rokobrId.ToString, "Błąd anulowania zamknięcia roku obrotowego", sqltran, Nothing, 1500) = False Then
                        bezBledu = False
                    End If
                End If

                If bezBledu = True Then
                    sqltran.Commit()
                Else
                    sqltran.Rollback()
                End If
            Catch ex As Exception
                If sqltran Is Nothing = False Then sqltran.Rollback()
                blad("Błąd odtwierdzania BO", ex, Nothing, Nothing)
                bezBledu = False
            End Try

            ' The reload runs whether or not the transaction committed, keeping lataobr in step
            ' with the database.
            If sql_Select(sqlconn, bezBledu, lataobr, "SELECT robr_Id, robr_Symbol, robr_DataOd, robr_DataDo, ISNULL (robr_Zamkniety,0) as robr_Zamkniety, ISNULL (bo_id,-1) as bo_id, ISNULL (bo_Zatwierdzony,0) as bo_Zatwierdzony, ISNULL (bo_Korygowany,0) as bo_Korygowany, bo_Data FROM dbo.pd_RokObrotowy LEFT JOIN dbo.dkr_BilansOtwarcia ON bo_idRoku=robr_Id", "Błąd odczytu danych lat obrotowych", Nothing, 1500, Nothing) = False Then
                bezBledu = False
            End If

            Try
                sqlconn.Close()
                sqlconn.Dispose()
                SqlClient.SqlConnection.ClearAllPools()
            Catch ex As Exception

            End Try

            ' Same reselect as after the document reset: toggling the index reruns the year
            ' handler against the refreshed lataobr.
            rokobrId = cmb_RokObrotowy.SelectedIndex
            cmb_RokObrotowy.SelectedIndex = -1
            Me.Refresh()
            cmb_RokObrotowy.SelectedIndex = rokobrId
            Me.Refresh()
        End If

        If bezBledu = True Then
            tipshowtbc3(bt_bo_odtwierdz, "Odtwierdzono....", True)
        End If
    End Sub

    ''' <summary>
    ''' Shows whether the selected year is closed and the state of its BO record, and enables only
    ''' the actions that apply to that row.
    ''' </summary>
    Private Sub cmb_RokObrotowy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_RokObrotowy.SelectedIndexChanged
        Dim boz_txt As String = "niezatwierdzony"

        ' Index -1 is also reached on purpose when the action handlers clear the selection before
        ' restoring it.
        If Me.cmb_RokObrotowy.SelectedIndex = -1 Then
            lb_bo_txt.Visible = False
            lb_bo_status.Text = ""
            lb_zamkniety.Text = ""
            bt_odksieguj_dokumenty.Enabled = False
            bt_bo_odtwierdz.Enabled = False
            bt_rok_odtwierdz.Enabled = False
            bt_bo_historia_usun.Enabled = False
            lb_historia_bo_elementy.Enabled = False
            lk_historia_bo_elementy.Enabled = False
            Exit Sub
        End If

        lb_bo_txt.Visible = True
        bt_odksieguj_dokumenty.Enabled = True
        ' bt_bo_odtwierdz and bt_rok_odtwierdz start disabled and are enabled below only when
        ' their row flag is set. The document reset and history controls are available for any
        ' selected year.
        bt_bo_odtwierdz.Enabled = False
        bt_rok_odtwierdz.Enabled = False
        bt_bo_historia_usun.Enabled = True
        lb_historia_bo_elementy.Enabled = True
        lk_historia_bo_elementy.Enabled = True
        If lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("robr_Zamkniety") Then
            lb_zamkniety.Text = "Rok obrotowy ZAMKNIĘTY"
            bt_rok_odtwierdz.Enabled = True
        Else
            lb_zamkniety.Text = "Rok obrotowy nie zakmnięty"
        End If

        ' When both flags are set, the status text becomes "ZATWIERDZONY, KORYGOWANY". The
        ' corrected flag is shown only for an approved BO.
        If lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("bo_Zatwierdzony") Then
            bt_bo_odtwierdz.Enabled = True
            boz_txt = "ZATWIERDZONY"
            If lataobr.Rows(Me.cmb_RokObrotowy.SelectedIndex).Item("bo_Korygowany") Then
                boz_txt = boz_txt & ", KORYGOWANY"
            End If
        End If
        lb_bo_status.Text = boz_txt
    End Sub

End Class
