' Handles the button that copies opening balances (BO) for a range of accounts from one accounting
' entity and fiscal year to another, either as opening balances or as a PK posting document
' against a counterpart account. The handler first checks the UI state, the login and the entity
' versions, then opens one SQL connection per entity. It starts a Sfera session for each side,
' source first, through StartSferaRewGTNav and switches each session to its selected fiscal year.
' It then hands everything to PrzeniesBOPK or PrzeniesBOdoBO. Every exit after the connections are
' created closes the sessions that were started, closes both connections and clears the connection
' pools.
Imports System
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Imports InsERT

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '### Rewizor - kopiowanie BO
    Private Sub bt_bo_przenies_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_bo_przenies.Click
        ' Each side needs only one of these handles, chosen by its pd_Navireo flag. They start as
        ' Nothing so the close routine can run even when startup failed partway.
        Dim SferaZrodlo As InsERT.Rewizor = Nothing
        Dim SferaDocelowa As InsERT.Rewizor = Nothing
        Dim NavSferaZrodlo As InsERT.Navireo = Nothing
        Dim NavSferaDocelowa As InsERT.Navireo = Nothing
        Dim gt_SferaZrodlo As InsERT.GT = Nothing
        Dim gt_SferaDocelowa As InsERT.GT = Nothing

        Dim bZrodloNav, bDocelowaNav As Boolean

        ' Stays True until a version check or a Sfera startup fails, and gates every later startup
        ' step.
        Dim bOK As Boolean = True

        Dim sql_src, sql_dst As SqlConnection

        ' -1 means the fiscal year id could not be read. This sentinel is checked before any Sfera
        ' session is started.
        Dim iYearIdZrodlo As Integer = -1
        Dim iYearIdDocelowa As Integer = -1

        Dim iWersjaGTsrc, iWersjaGTdst As Integer
        ' Set only when both entities report version 5302 or higher, and passed unchanged to
        ' whichever transfer routine runs.
        Dim bInsERT_zamknie_rok_bo As Boolean = False

        ' Filled only in posting mode, so in opening-balance mode it stays -1.
        Dim iRejestr As Integer = -1

        ' Refuses to start while the background logging worker is busy, so two long operations
        ' never share the form.
        If bgwLogResult_work = True Then
            tipshowtbc3(bt_bo_przenies, "Trwa inna operacja", True)
            Exit Sub
        End If

        ProgressBar.Value = 0
        ProgressBar.Visible = False


        If bWersjaPlus = False Then
            tipshowtbc3(bt_bo_przenies, "Opcja wymaga CynoZa PLUS", True)
            Exit Sub
        End If

        SferaZrodlo = Nothing
        SferaDocelowa = Nothing

        iYearIdZrodlo = -1
        iYearIdDocelowa = -1
        iRejestr = -1

        If bZalogowano = False Then
            tipshowtbc3(bt_bo_przenies, "Nie zalogowano do SQLa", True)
            Exit Sub
        End If


        ' Each check shows a tooltip on the control at fault and exits before any connection or
        ' session exists, so nothing needs cleanup yet.
        If cmb_bo_RewSrc.SelectedIndex = -1 Then
            tipshowtbc3(cmb_bo_RewSrc, "Nie jest wybrany podmiot", True)
            Exit Sub
        End If

        If cmb_bo_RewDst.SelectedIndex = -1 Then
            tipshowtbc3(cmb_bo_RewDst, "Nie jest wybrany podmiot", True)
            Exit Sub
        End If

        If cmb_bo_RewSrcRok.SelectedIndex = -1 Then
            tipshowtbc3(cmb_bo_RewSrcRok, "Nie wybrano roku obrotowego", True)
            Exit Sub
        End If

        If cmb_bo_RewDstRok.SelectedIndex = -1 Then
            tipshowtbc3(cmb_bo_RewDstRok, "Nie wybrano roku obrotowego", True)
            Exit Sub
        End If

        If ReconcileAccountsComboBox.SelectedIndex = -1 Then
            tipshowtbc3(ReconcileAccountsComboBox, "Nie wybrano opcji", True)
            Exit Sub
        End If

        If String.IsNullOrEmpty(tx_bo_kontoOd.Text.Trim) = True Then
            tipshowtbc3(tx_bo_kontoOd, "Brak konta", True)
            Exit Sub
        End If

        If String.IsNullOrEmpty(tx_bo_kontoDo.Text.Trim) = True Then
            tipshowtbc3(tx_bo_kontoDo, "Brak konta", True)
            Exit Sub
        End If

        If PostingRadioButton.Checked = True Then
            If cmb_bo_PK_Rejestr.SelectedIndex = -1 Then
                tipshowtbc3(cmb_bo_PK_Rejestr, "Nie wybrano rejestru", True)
                Exit Sub
            End If

            ' The register id is read from the DtBoRejDst row at the combo's index, which relies
            ' on the combo listing rows in table order.
            iRejestr = CType(DtBoRejDst.Rows(cmb_bo_PK_Rejestr.SelectedIndex).Item("rks_Id"), Integer)
            If iRejestr < 0 Then
                tipshowtbc3(cmb_bo_PK_Rejestr, "Błędny ID Rejestru", True)
                Exit Sub
            End If

            ' The counterpart account must match exactly one leaf row in the cached destination
            ' chart. An account with sub-accounts (ko_JestLisciem=0) yields zero matches and is
            ' rejected.
            If tx_bo_PK_konto.Text.Trim.Length = 0 OrElse (Not DtBoKontaDst.Select("ko_Nr='" & str2sql(tx_bo_PK_konto.Text.Trim) & "' AND ko_JestLisciem=1").Length = 1) Then
                tipshowtbc3(tx_bo_PK_konto, "Brak/błedne konto", True)
                Exit Sub
            End If

            If PostingTypeComboBox.SelectedIndex = -1 Then
                tipshowtbc3(PostingTypeComboBox, "Nie wybrano sposobu przeniesienia", True)
                Exit Sub
            End If
        End If

        ' Transfers into a closed destination fiscal year are blocked before the user is asked to
        ' confirm.
        If CBool(DTBoDstLata.Rows(cmb_bo_RewDstRok.SelectedIndex).Item("robr_Zamkniety")) = True Then
            tipshowtbc3(cmb_bo_RewDstRok, "Rok obrotowy zamknięty", True)
            Exit Sub
        End If

        ' Both confirmations default to No, so pressing Enter cancels.
        If MsgBox("Czy NA PEWNO przenieść BO z roku obrotowego: " & vbCrLf & cmb_bo_RewSrcRok.Text & vbCrLf & "Z podmiotu: " & cmb_bo_RewSrc.Text & vbCrLf & vbCrLf & "Do roku obrotowego: " & cmb_bo_RewDstRok.Text & vbCrLf & "Do podmiotu: " & cmb_bo_RewDst.Text & " ?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        If MsgBox("Czy wykonano archiwizację ?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
            Exit Sub
        End If

        If ch_bo_PK_RozliczRozrachunki.Checked = True Then

            ' This extra warning appears only when automatic reconciliation on reversal is ticked.
            If MsgBox("Automatyczne rozliczanie rozrachunków przy stornowaniu zakłada, że podmiot źródłowy i docelowy są identyczną kopią bazy danych (aby móc rozliczyć rozrachunki w bazie docelowej)" & NewLine(1) & NewLine(1) & "Czy tak jest i można kontynuować ?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "Pytanie") = MsgBoxResult.No Then
                Exit Sub
            End If

        End If

        ' A DBNull year id leaves the value at -1, which the check below turns into an exit.
        If Not IsDBNull(DTBoSrcLata.Rows(cmb_bo_RewSrcRok.SelectedIndex).Item("robr_id")) Then
            iYearIdZrodlo = CType(DTBoSrcLata.Rows(cmb_bo_RewSrcRok.SelectedIndex).Item("robr_id"), Integer)
        End If

        If Not IsDBNull(DTBoDstLata.Rows(cmb_bo_RewDstRok.SelectedIndex).Item("robr_id")) Then
            iYearIdDocelowa = CType(DTBoDstLata.Rows(cmb_bo_RewDstRok.SelectedIndex).Item("robr_id"), Integer)
        End If

        If iYearIdDocelowa = -1 Or iYearIdZrodlo = -1 Then
            tipshowtbc3(bt_bo_przenies, "Problem z wybranymi latami obotowymi", True)
            Exit Sub
        End If

        ' A version failure only clears bOK. The connections below are still created so that the
        ' failure path closes them the same way.
        iWersjaGTsrc = WersjaGT(CStr(podmioty.Rows(cmb_bo_RewSrc.SelectedIndex).Item("pd_Wersja")))
        iWersjaGTdst = WersjaGT(CStr(podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_Wersja")))

        If iWersjaGTsrc < WersjaMin Then
            blad("Zbyt stara wersja Insert GT/Navireo podmiotu źródłowego. Minimalna wymagana wersja to 1.57", Nothing, Nothing, Nothing)
            bOK = False
        End If

        If iWersjaGTdst < WersjaMin Then
            blad("Zbyt stara wersja Insert GT/Navireo podmiotu docelowego. Minimalna wymagana wersja to 1.57", Nothing, Nothing, Nothing)
            bOK = False
        End If

        ' The connections are built from each entity's pd_licEmail value but are opened only
        ' inside the Try, so an open failure goes to the cleanup.
        sql_src = NewSqlConn(podmioty.Rows(cmb_bo_RewSrc.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)
        sql_dst = NewSqlConn(podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_licEmail").ToString.Trim, -1)

        bZrodloNav = CBool(podmioty.Rows(cmb_bo_RewSrc.SelectedIndex).Item("pd_Navireo"))
        bDocelowaNav = CBool(podmioty.Rows(cmb_bo_RewDst.SelectedIndex).Item("pd_Navireo"))

        If bOK = True Then
            Try

                If sql_src.State <> ConnectionState.Open Then sql_src.Open()
                If sql_dst.State <> ConnectionState.Open Then sql_dst.Open()

                '### podmiot zrodlowy
                bOK = StartSferaRewGTNav(sql_src, gt_SferaZrodlo, SferaZrodlo, NavSferaZrodlo, bZrodloNav, True)

            Catch ex As Exception
                blad("Błąd przygotowania startu Sfery", ex, Nothing, Nothing)
                bOK = False
            End Try
        End If

        ' Here the destination session was never started, so only the source session is closed.
        ' Both connections are still closed.
        If bOK = False Then
            ZamknijSferaRewGTNav(NavSferaZrodlo, SferaZrodlo, bZrodloNav)
            If sql_src IsNot Nothing Then
                Try
                    sql_src.Close()
                    sql_src.Dispose()
                Catch ex As Exception

                End Try
            End If

            If sql_dst IsNot Nothing Then
                Try
                    sql_dst.Close()
                    sql_dst.Dispose()
                Catch ex As Exception

                End Try
            End If
            SqlClient.SqlConnection.ClearAllPools()
            Exit Sub
        End If


        If bOK = True Then
            Try
                ' The destination startup is reached only after the source started successfully.
                bOK = StartSferaRewGTNav(sql_dst, gt_SferaDocelowa, SferaDocelowa, NavSferaDocelowa, bDocelowaNav, False)
            Catch ex As Exception
                blad("Błąd przygotowania startu Sfery", ex, Nothing, Nothing)
                bOK = False
            End Try

        End If


        ' Both sessions are closed here because the source session is already running when the
        ' destination fails.
        If bOK = False Then
            ZamknijSferaRewGTNav(NavSferaZrodlo, SferaZrodlo, bZrodloNav)
            ZamknijSferaRewGTNav(NavSferaDocelowa, SferaDocelowa, bDocelowaNav)
            If sql_src IsNot Nothing Then
                Try
                    sql_src.Close()
                    sql_src.Dispose()
                Catch ex As Exception

                End Try
            End If

            If sql_dst IsNot Nothing Then
                Try
                    sql_dst.Close()
                    sql_dst.Dispose()
                Catch ex As Exception

                End Try
            End If
            SqlClient.SqlConnection.ClearAllPools()
            Exit Sub
        End If

        ' Once set, this flag skips every remaining step, but the final cleanup still runs.
        Dim bDoNotDoIt As Boolean = False

        Try
            If bDocelowaNav = True Then
                ' The destination year is switched first. If that fails, the source switch is
                ' skipped as well.
                NavSferaDocelowa.RokObrotowy.Zmien(iYearIdDocelowa)
            Else
                SferaDocelowa.RokObrotowy.Zmien(iYearIdDocelowa)
            End If
        Catch ex As Exception
            blad("~Błąd zmiany roku obrotowego w podmiocie docelowym", Nothing, Nothing, Nothing)
            bDoNotDoIt = True
        End Try

        If iWersjaGTdst >= 5302 AndAlso iWersjaGTsrc >= 5302 Then bInsERT_zamknie_rok_bo = True

        Try
            If bDoNotDoIt = False Then
                If bZrodloNav = True Then
                    NavSferaZrodlo.RokObrotowy.Zmien(iYearIdZrodlo)
                Else
                    SferaZrodlo.RokObrotowy.Zmien(iYearIdZrodlo)
                End If
            End If
        Catch ex As Exception
            blad("~Błąd zmiany roku obrotowego w podmiocie źródłowym", Nothing, Nothing, Nothing)
            bDoNotDoIt = True
        End Try

        ' Runs whatever the outcome of the year switches, before the transfer starts.
        MeTopMost(Me)

        Try
            If bDoNotDoIt = False Then
                If PostingRadioButton.Checked = True Then
                    ' The counterpart account is checked again through the destination session. If
                    ' the account does not exist, no transfer happens and no message is shown.
                    If SferaPKManager(NavSferaDocelowa, SferaDocelowa, bDocelowaNav).Istnieje(tx_bo_PK_konto.Text.Trim) = True Then
                        Dim tmpKonto As Konto = SferaPKManager(NavSferaDocelowa, SferaDocelowa, bDocelowaNav).WczytajKonto(tx_bo_PK_konto.Text.Trim)
                        bDoNotDoIt = Not tmpKonto.JestLisciem
                        ' The Konto object is closed straight after its leaf flag has been read,
                        ' before any transfer begins.
                        tmpKonto.Zamknij()
                        If bDoNotDoIt = True Then
                            blad("Podane konto przeciwstawne posiada analityki, utwozrenie PK nie jest możliwe", Nothing, Nothing, Nothing)
                        Else
                            ' The routine's result is stored in bDoNotDoIt. The reconcile option
                            ' becomes a Boolean that is True only for the first combo entry (index
                            ' 0).
                            bDoNotDoIt = PrzeniesBOPK(sql_src, sql_dst, SferaZrodlo, SferaDocelowa, NavSferaZrodlo, NavSferaDocelowa, bZrodloNav, bDocelowaNav, tx_bo_kontoOd.Text.Trim, tx_bo_kontoDo.Text.Trim, tx_bo_PK_konto.Text.Trim, iYearIdZrodlo, iYearIdDocelowa, iRejestr, cmb_bo_PK_Rejestr.Text, PostingDatePicker.Value, ReconcileAccountsComboBox.SelectedIndex = 0, PostingTypeComboBox.SelectedIndex, ch_bo_PodmienKonta.Checked, tx_bo_PodmienKonta1.Text.Trim, tx_bo_PodmienKonta2.Text.Trim, bInsERT_zamknie_rok_bo)
                        End If
                    End If
                End If
                ' This is a separate If rather than ElseIf, so the mode is chosen solely by which
                ' radio button is checked.
                If OpeningBalanceRadioButton.Checked = True Then
                    bDoNotDoIt = PrzeniesBOdoBO(sql_src, sql_dst, SferaZrodlo, SferaDocelowa, NavSferaZrodlo, NavSferaDocelowa, bZrodloNav, bDocelowaNav, tx_bo_kontoOd.Text.Trim, tx_bo_kontoDo.Text.Trim, iYearIdZrodlo, iYearIdDocelowa, ReconcileAccountsComboBox.SelectedIndex = 0, ch_bo_KasujRozrachunkiZastane.Checked, ch_bo_PodmienKonta.Checked, tx_bo_PodmienKonta1.Text.Trim, tx_bo_PodmienKonta2.Text.Trim, bInsERT_zamknie_rok_bo)
                End If
            End If
        Catch ex As Exception
            ' Transfer exceptions are only reported, and execution falls through to the cleanup
            ' below.
            blad("Błąd przenoszenia BO", ex, Nothing, Nothing)
        End Try

        ' Errors while closing the sessions are ignored so that both SQL connections are still
        ' closed afterwards.
        Try
            ZamknijSferaRewGTNav(NavSferaZrodlo, SferaZrodlo, bZrodloNav)
            ZamknijSferaRewGTNav(NavSferaDocelowa, SferaDocelowa, bDocelowaNav)
        Catch ex As Exception

        End Try

        If sql_src IsNot Nothing Then
            Try
                sql_src.Close()
                sql_src.Dispose()
            Catch ex As Exception

            End Try
        End If

        If sql_dst IsNot Nothing Then
            Try
                sql_dst.Close()
                sql_dst.Dispose()
            Catch ex As Exception

            End Try
        End If
        ' Clears the pooled connections, the same way every earlier exit path ends.
        SqlClient.SqlConnection.ClearAllPools()

    End Sub

End Class
