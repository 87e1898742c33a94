' Lists live SQL Server sessions against the database of the company picked in cmb_pdm5_TestDane,
' shows them in grid_test through DTGridTest, and sums the occupied seats per program code into
' LicenseCountLabel. The session query is built in bt_lic_sgt_Click, and SQLQueryGTProgram
' supplies its program-name column. The handler checks bZalogowano and the combo selection before
' it opens any connection. The other handlers copy grids to the clipboard, open a folder picker,
' zoom a grid, show the about form and end the program. nagl_id_podmien turns an old header id
' into SQL literal text for its replacement.
Imports System.Data.SqlClient
Imports CynoZa.Wspolne_RALSAZA

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Properties/Fields"

#End Region

#Region "funkcje"

#Region "funkcje - nagl-podmień/Rozbij"

    ''' <summary>
    ''' Returns the literal "NULL" unless ngl is True and id is not DBNull. Otherwise it scans every
    ''' row of dt for id_nagl = id and returns nowy as digits, but only when nowy is above zero.
    ''' Example: with rows (5→12) and (7→0), id 5 gives "12", id 7 gives "NULL" because 0 fails the
    ''' &gt; 0 test, and id 9 gives "NULL".
    ''' </summary>
    Private Function nagl_id_podmien(ByVal id As Object, ByVal dt As DataTable, ByVal ngl As Boolean) As String
        Dim trt As String = "NULL"
        Dim nowy_grup As Integer

        If ngl And (Not IsDBNull(id)) Then


            nowy_grup = -1
            For Each wir As DataRow In dt.Rows
                ' The loop never exits early, so when several rows match, the last matching row
                ' wins.
                If wir("id_nagl") = id Then nowy_grup = wir("nowy")
            Next


            If nowy_grup > 0 Then trt = nowy_grup.ToString
        End If

        nagl_id_podmien = trt
    End Function

    Private Sub lk_skryp_zaznacz_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_skryp_zaznacz.LinkClicked
        Dim ob As LinkLabel

        ob = CType(sender, LinkLabel)
        ' The offset (0, ob.Height) puts the menu's top-left corner at the link label's
        ' bottom-left corner, so the menu drops down right under the clicked link.
        CMen_Skrypt_Zaznacz.Show(ob, 0, ob.Height)
    End Sub

    Private Sub tx_terminator_przegladaj_Click(sender As Object, e As EventArgs) Handles tx_terminator_przegladaj.Click
        WybierzKatalogTxtBox(tx_term_Folder, "Wybierz katalog do dodania", Environment.SpecialFolder.MyComputer)
    End Sub

    ''' <summary>
    ''' Returns a SQL CASE fragment, including its alias, for the SELECT list of a grouped query;
    ''' that is why ss_apid is wrapped in MAX(ISNULL(..., 0)). A value of 0, which includes sessions
    ''' with no joined pd_Sesja row, falls back to the last three characters of hostname, for
    ''' example a hostname ending "%31". Any other code becomes 'Inna (kod N)'.
    ''' </summary>
    Friend Shared Function SQLQueryGTProgram() As String
        Return "CASE MAX(ISNULL(ss_apid, 0)) " & NewLine(1) &
       vbTab & "WHEN 0 THEN CASE RIGHT (RTRIM (hostname),3) " & NewLine(1) &
       "                  WHEN '%31' THEN 'Sfera dla Subiekta GT' " & NewLine(1) &
       "                  WHEN '%32' THEN 'Sfera dla Gratyfikanta GT' " & NewLine(1) &
       "                  WHEN '%34' THEN 'Sfera dla Rewizora GT' " & NewLine(1) &
       "                  WHEN '%55' THEN 'Sfera dla Gestora GT' " & NewLine(1) &
       "                  ELSE '' END" & NewLine(1) &
       vbTab & "WHEN  8 THEN 'Subiekt GT' " & NewLine(1) &
       vbTab & "WHEN  9 THEN 'Rachmistrz GT' " & NewLine(1) &
       vbTab & "WHEN 10 THEN 'mikroGratyfikant GT' " & NewLine(1) &
       vbTab & "WHEN 12 THEN 'Kasiarz GT' " & NewLine(1) &
       vbTab & "WHEN 19 THEN 'Rewizor GT' " & NewLine(1) &
       vbTab & "WHEN 20 THEN 'Gratyfikant GT' " & NewLine(1) &
       vbTab & "WHEN 50 THEN 'Gestor GT' " & NewLine(1) &
       vbTab & "WHEN 31 THEN 'Sfera dla Subiekta GT' " & NewLine(1) &
       vbTab & "WHEN 32 THEN 'Sfera dla Gratyfikanta GT' " & NewLine(1) &
       vbTab & "WHEN 33 THEN 'Sfera dla Rachmistrza GT' " & NewLine(1) &
       vbTab & "WHEN 36 THEN 'Sfera dla mikroGratyfikanta GT' " & NewLine(1) &
       vbTab & "WHEN 34 THEN 'Sfera dla Rewizora GT' " & NewLine(1) &
       vbTab & "WHEN 55 THEN 'Sfera dla Gestora GT' " & NewLine(1) &
       vbTab & "WHEN 16 THEN 'MDF' " & NewLine(1) &
       vbTab & "WHEN 37 THEN 'oscGT' " & NewLine(1) &
       vbTab & "WHEN 49 THEN 'Pulptit konfiguracyjny' " & NewLine(1) &
       vbTab & "WHEN 2147483647 THEN 'Navireo' " & NewLine(1) &
       vbTab & "ELSE 'Inna (kod ' + CONVERT(varchar(3),MAX(ISNULL(ss_apid, 0))) + ')' " & NewLine(1) &
       "END AS [Program GT] "
    End Function

    ''' <summary>
    ''' Flow: guards, then the database name from podmioty, then the query built on master, then the
    ''' result bound to grid_test, then a count of rows per program code, then the counts summarised
    ''' in the label.
    ''' </summary>
    Private Sub bt_lic_sgt_Click(sender As Object, e As EventArgs) Handles bt_lic_sgt.Click
        Dim QStr As String
        Dim nm_bazy As String
        Dim nm_ident As String
        Dim iil, iil_50, iil_31, iil_55 As Integer
        Dim connX As SqlConnection
        Dim i As Integer

        iil = 0
        iil_50 = 0
        iil_31 = 0
        iil_55 = 0

        If Not bZalogowano Then
            tipshowtbc(bt_lic_sgt, "Nie zalogowano" & NewLine(1) & "do SQLa", True)
            Exit Sub
        End If


        If cmb_pdm5_TestDane.SelectedIndex = -1 Then
            tipshowtbc(bt_lic_sgt, "Nie jest" & NewLine(1) & "wybrany" & NewLine(1) & "podmiot", True)
            Exit Sub
        End If

        LicenseCountLabel.Visible = False

        SqlConnection.ClearAllPools()

        ' A Nothing connection ends the handler with no message of its own.
        connX = NewSqlConn("master", 0)
        If connX Is Nothing Then Exit Sub
        ' podmioty is indexed by the combo's SelectedIndex, so the combo items and the podmioty
        ' rows must be in the same order.
        nm_bazy = podmioty.Rows(cmb_pdm5_TestDane.SelectedIndex).Item("pd_licEmail").ToString.Trim
        ' Doubling ']' lets the name sit inside [ ] identifiers. Where the name also goes inside a
        ' quoted string (object_id), single quotes are doubled as well.
        nm_ident = nm_bazy.Replace("]", "]]")


        ' The IF makes the SELECT run only when the database exists and holds a user table
        ' pd_Sesja; otherwise the batch returns no result set.
        QStr = "IF ((DB_ID (" + str2sqlQuot(nm_bazy, False) + ") IS NOT NULL) AND exists (select * from [" + nm_ident + "].dbo.sysobjects where id = object_id('[" + nm_ident.Replace("'", "''") + "].[dbo].[pd_Sesja]') and xtype = 'U'))" + NewLine(1)
        ' The computer name is ss_hid when present, else the text between '@' and '#' in the
        ' trimmed hostname. Example: "x@PC01#y" has '@' at 2 and '#' at 7, so SUBSTRING(…, 3,
        ' 7-2-1) gives "PC01".
        QStr = QStr & "SELECT RTRIM (ISNULL (ss_hid,SUBSTRING (LTRIM (RTRIM (hostname)), CHARINDEX ('@',LTRIM (RTRIM (hostname)))+1,CHARINDEX ('#',LTRIM (RTRIM (hostname)))-CHARINDEX ('@',LTRIM (RTRIM (hostname)))-1))) as 'Nazwa komputera', " + NewLine(1)
        QStr = QStr & "RTRIM (client_net_address) as 'Adres IP',  RTRIM (program_name) as 'Nazwa procesu', RTRIM (uz_Nazwisko+' '+uz_Imie) as 'Użytkownik GT', " + NewLine(1)
        QStr = QStr & SQLQueryGTProgram() & ", " & NewLine(1)
        QStr = QStr & "min (login_time) as 'Czas zalogowania', max (last_batch) as 'Ostatnia akcja' , RTRIM (loginame) as 'Nazwa logowania NT', count (*) as 'Ilość uruchomionych programów', prgid " & NewLine(1)
        ' The inner join to sys.dm_exec_connections keeps only sessions that have a connection,
        ' filtered to the chosen database. prgid is up to 10 characters after the first '%' in
        ' hostname, so "...%31" yields "31".
        QStr = QStr & "FROM (SELECT spid, login_time, last_batch, LTRIM (RTRIM (hostname)) as hostname, client_net_address, program_name, loginame, SUBSTRING (LTRIM (RTRIM (hostname)), CHARINDEX ('%',LTRIM (RTRIM (hostname)))+1,10) as prgid FROM master.dbo.sysprocesses INNER JOIN sys.dm_exec_connections ON spid=session_id WHERE dbid=db_id(" + str2sqlQuot(nm_bazy, False) + ") ) AS ss " + NewLine(1)
        ' pd_Sesja is joined on spid only for hostnames not ending in the four three-character
        ' codes. AND binds tighter than OR, so the LEN > 40 test applies only to those four codes,
        ' not to '%8' or '%50'.
        QStr = QStr & "LEFT JOIN [" + nm_ident & "].dbo.pd_Sesja ON (spid=ss_spid AND RIGHT (RTRIM (hostname),3) NOT IN ('%31','%55','%32','%34')) LEFT JOIN [" + nm_ident & "].dbo.pd_Uzytkownik ON ss_uid=uz_id WHERE (RIGHT (RTRIM (hostname),2)='%8' OR RIGHT (RTRIM (hostname),3)='%50' OR RIGHT (RTRIM (hostname),3) IN ('%31','%55','%32','%34') AND LEN (LTRIM (RTRIM (hostname)))>40) " + NewLine(1)
        ' Grouping by hostname and prgid means count(*) counts the processes sharing one hostname,
        ' with login and last-batch times aggregated across them.
        QStr = QStr & "GROUP BY RTRIM (ISNULL (ss_hid,SUBSTRING (LTRIM (RTRIM (hostname)), CHARINDEX ('@',LTRIM (RTRIM (hostname)))+1,CHARINDEX ('#',LTRIM (RTRIM (hostname)))-CHARINDEX ('@',LTRIM (RTRIM (hostname)))-1))), hostname, prgid, ss_apid, RTRIM (client_net_address), RTRIM (program_name), RTRIM (loginame), RTRIM (uz_Nazwisko+' '+uz_Imie) " + NewLine(1)
        QStr = QStr & "ORDER BY RTRIM (ISNULL (ss_hid,SUBSTRING (LTRIM (RTRIM (hostname)), CHARINDEX ('@',LTRIM (RTRIM (hostname)))+1,CHARINDEX ('#',LTRIM (RTRIM (hostname)))-CHARINDEX ('@',LTRIM (RTRIM (hostname)))-1)))"


        Me.Cursor = Cursors.WaitCursor


        Try
            SqlConnection.ClearAllPools()
        Catch ex As Exception
        End Try

        grid_test.DataSource = Nothing
        DTGridTest.Clear()
        DTGridTest.Rows.Clear()
        DTGridTest.Columns.Clear()
        grid_test.Columns.Clear()

        ' On a failed read the cursor is restored and the connection is closed before leaving, so
        ' the grid stays empty from the clearing above.
        If Not (sql_Select(connX, True, DTGridTest, QStr, "Błąd wykonania odczytu danych połączeń", Nothing, 1500, Nothing)) Then 'nazwy pod i kodów programów
            Me.Cursor = Cursors.Default
            connX.Close()
            connX.Dispose()
            Exit Sub
        End If
        Me.Cursor = Cursors.Default

        grid_test.DataSource = DTGridTest
        ' prgid must stay in the SELECT. It is hidden here and read by the counting loop below.
        ' A batch that skipped the SELECT returns no columns and no rows.
        If DTGridTest.Columns.Contains("prgid") Then grid_test.Columns("prgid").Visible = False

        connX.Close()
        connX.Dispose()


        lb_il_wpisow.Visible = True
        lb_il_wpisow.Text = "Ilość wpisów: " + DTGridTest.Rows.Count.ToString

        ' Each grouped row counts once, by its prgid with '%' removed. Unparsable values and codes
        ' other than 8, 31, 50 and 55 are skipped, so rows for 32 or 34 are shown in the grid but
        ' not counted.
        For Each ws As DataRow In DTGridTest.Rows


            If Integer.TryParse(ws("prgid").replace("%", ""), i) Then
                Select Case i
                    Case 8
                        iil = iil + 1
                    Case 31
                        iil_31 = iil_31 + 1
                    Case 50
                        iil_50 = iil_50 + 1
                    Case 55
                        iil_55 = iil_55 + 1
                End Select
            End If
        Next



        ' QStr is reused here for the label text. The ",  " separator is added only once something
        ' is already present, so iil = 2 and iil_55 = 1 give two parts joined by one separator.
        QStr = ""
        If iil > 0 Then QStr = "Subiekt GT: " + iil.ToString
        If iil_31 > 0 Then QStr = QStr + (If(QStr.Length > 0, ",  ", "")) + "Sfera Subiekt GT: " + iil_31.ToString
        If iil_50 > 0 Then QStr = QStr + (If(QStr.Length > 0, ",  ", "")) + "Gestor GT: " + iil_50.ToString
        If iil_55 > 0 Then QStr = QStr + (If(QStr.Length > 0, ",  ", "")) + "Sfera Gestor GT: " + iil_55.ToString

        If QStr.Length > 0 Then
            QStr = "Zajęte licencje:  " + QStr
            LicenseCountLabel.Text = QStr
            LicenseCountLabel.Visible = True
        Else
            ' With no counted codes the label stays hidden rather than showing an empty prefix.
            LicenseCountLabel.Visible = False
        End If

        SqlConnection.ClearAllPools()
        tipshowtbc(bt_lic_sgt, "Wykonane....", True)
    End Sub

    Private Sub Testy_gt_kopiuj_Click(sender As Object, e As EventArgs) Handles Testy_gt_kopiuj.Click
        If Not (kopiuj_grid_do_schowka(grid_test, True)) Then
            tipshowtbc(grid_test, "Błąd kopiowania do schowka", True)
        End If
    End Sub

    Private Sub KopiujDaneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KopiujDaneToolStripMenuItem.Click
        If Not (kopiuj_grid_do_schowka(grid_terminator, False)) Then
            tipshowtbc2(grid_terminator, "Błąd kopiowania do schowka", True)
        End If
    End Sub

    Private Sub KopiujWynikToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KopiujWynikToolStripMenuItem.Click, KopiujWynikToolStripMenuItem1.Click
        If Not (kopiuj_grid_do_schowka(DVgrid_log, False)) Then
            tipshowtbc2(DVgrid_log, "Błąd kopiowania do schowka", True)
        End If
    End Sub

    Private Sub bt_terminator_powieksz_Click(sender As Object, e As EventArgs) Handles bt_terminator_powieksz.Click
        grid_zooming(grid_terminator)
    End Sub


    ''' <summary>
    ''' Dispose runs as soon as init returns, so the about form lives only for the duration of that
    ''' call.
    ''' </summary>
    Private Sub OProgramieToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OProgramieToolStripMenuItem1.Click
        Dim fm_a As New fm_about With {
            .SplashScreen = False
        }
        fm_a.init(False, False)
        fm_a.Dispose()
    End Sub


    ''' <summary>
    ''' End stops the process at once; Visual Basic then runs no form closing events and no Dispose
    ''' or Finalize methods.
    ''' </summary>
    Private Sub WyjdźToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles WyjdźToolStripMenuItem1.Click
        End
    End Sub

#End Region

#End Region
End Class
