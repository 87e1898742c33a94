' Copies selected dictionaries and settings from one company database (PodmiotSrc) into another
' (PodmiotDst) over the same SQL Server connection, with the form's check boxes and combo boxes
' choosing what is copied. cpy_kopiuj_dane builds T-SQL batches that use three-part names
' ([database].dbo.table) and runs them all through one SqlCommand bound to one transaction, so
' each section sees the rows written by the sections before it. The sections run in a fixed order.
' Categories come first because later sections map category ids by name against the destination
' sl_Kategoria. Assets, import schemes, registers, stamps, analytics and payroll data follow, and
' the last step is the ins_ident update for the tables gathered in ListaTabel. Each section adds a
' line to the returned log through LogResult, and any exception rolls back the whole company.
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the log text gathered for one source/destination pair. The caller owns myConn and
    ''' has to pass it open, because BeginTransaction is called on it here. JestRew turns on the
    ''' refusals based on pk_PlanKont. WersjaGTSrc and WersjaGTDst are compared with fixed
    ''' thresholds (6710/6711, 6800, 7700, 8100, 8400) to decide which optional tables take part.
    ''' For most of them both sides must reach the threshold, while st_ParametryCzasowe needs only
    ''' one side to reach 8400.
    ''' </summary>
    Private Function cpy_kopiuj_dane(ByVal myConn As SqlConnection, ByVal PodmiotDst As String, ByVal PodmiotSrc As String, ByVal JestRew As Boolean, ByVal JestGrat As Boolean, WersjaGTSrc As Integer, WersjaGTDst As Integer) As String
        ' Holds every log line of this run and becomes the return value, so lines written before a
        ' failure are kept and the error text from the Catch is added after them.
        Dim bLog As String = ""

        Dim cmd As String
        Dim myTrans As SqlTransaction = Nothing
        Dim mycmd As SqlCommand
        Dim OK As Boolean

        ' One DataTable is reused by every sql_Select call below. It serves both as a column probe
        ' (WHERE 1=0) and as a row source. Each check reads cDane right after its own sql_Select,
        ' so a check has to stay next to the call that fills it.
        Dim cDane As New DataTable
        ' Gathers the destination tables the sections wrote to and passes them to
        ' AktualizacjaInsIdent at the end. Names are added only after a section has passed its
        ' table check, so a skipped section leaves ins_ident alone for its tables.
        Dim ListaTabel As New List(Of String)

        mycmd = New SqlCommand()

        ' TypOper names the section in progress. The Catch reads it, so the error message names
        ' the last section that set it. TypOpBd collects per-row delete errors and is filled only
        ' by the category section.
        Dim TypOper As String = "", TypOpBd As String = ""
        Dim StrPoleSql As String, StrPoleSqlMPK As String, StrPoleSqlKat As String
        Dim TmpSql As String, TmpLog As String

        Try
            ' Every section shares this one transaction. All changes stay uncommitted until the
            ' Commit at the end, and an exception anywhere rolls back every section of this
            ' company, including sections already logged as OK.
            myTrans = myConn.BeginTransaction()
            mycmd.Connection = myConn
            ' The timeout is in seconds, so this is one hour. It applies to each ExecuteNonQuery
            ' separately, and the large INSERT…SELECT batches over whole tables below each get the
            ' full limit.
            mycmd.CommandTimeout = 3600
            mycmd.CommandType = CommandType.Text
            mycmd.Transaction = myTrans
            OK = True


            ' The session settings run first as their own batch, so every later batch on this
            ' connection runs with them. With ANSI_NULLS ON, a comparison with NULL is unknown,
            ' and that governs how the NOT IN subqueries and the equality joins below treat NULL
            ' keys and names.
            cmd = "SET QUOTED_IDENTIFIER ON" & NewLine(1)
            cmd += "SET ANSI_NULLS ON"
            mycmd.CommandText = cmd
            mycmd.ExecuteNonQuery()

            cmd = ""


            ' Category section. It comes first because the asset, scheme and pay-template sections
            ' later map source category ids to destination ids by name, and that mapping can only
            ' find categories already present in the destination.
            If ch_cpy_Kategorie.Checked = True Then

                ' Each section is gated on SprawdzBazyTabele for its own tables. When it returns
                ' False the section writes only a 'different tables' line, and the run continues
                ' with the next section without throwing.
                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"sl_Kategoria"}, myTrans) = True Then

                    ListaTabel.Add("sl_Kategoria")

                    ' Append mode keeps every destination category and adds source categories
                    ' whose normalized names are new, each under a fresh id. The Else branch
                    ' mirrors the source by kat_Id instead: update, insert missing, delete extra.
                    If ch_cpy_Kategorie_Dopisz.Checked = True Then

                        TypOper = "Kopiowanie Kategorii (dopisywanie)"
                        ' Gets the sl_Kategoria column list. It is used as the insert target list
                        ' and, with kat_Id swapped out, as the select list, so both lists keep the
                        ' same order.
                        StrPoleSql = sql_ListaPolDoSQLa(myConn, "sl_Kategoria", myTrans)
                        cmd = "DECLARE @P1 int, @katId Int" & NewLine(1)
                        cmd += "DECLARE cur_Inserted CURSOR LOCAL FORWARD_ONLY Static READ_ONLY " & NewLine(1)
                        ' Names are compared after removing spaces, hyphens and dots,
                        ' upper-casing, and turning NULL into an empty string. Example: the source
                        ' name 'Koszty - biuro.' becomes 'KOSZTYBIURO' and is skipped when the
                        ' destination holds 'kosztybiuro'. A source category with a NULL name is
                        ' skipped as soon as any destination name normalizes to ''.
                        cmd += "		FOR SELECT kat_Id FROM [" & PodmiotSrc & "].dbo.sl_Kategoria KD WHERE ISNULL (UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')),'') NOT IN (SELECT ISNULL (UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.','')),'') FROM [" & PodmiotDst & "].dbo.sl_Kategoria KS) " & NewLine(1)

                        ' The id filter is added only when 'any' is unchecked and at least one id
                        ' is selected, so an empty selection leaves every source row as a
                        ' candidate. All the opc_cpy_* pickers below follow the same rule.
                        If opc_cpy_Kat.IsDowolneChecked = False AndAlso opc_cpy_Kat.ZaznaczoneID.Length > 0 Then
                            cmd += "              AND KD.kat_Id IN (" & opc_cpy_Kat.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                        End If


                        cmd += "OPEN cur_Inserted " & NewLine(1)
                        cmd += "FETCH NEXT FROM cur_Inserted INTO @katId " & NewLine(1)
                        cmd += "WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                        cmd += "BEGIN " & NewLine(1)
                        ' spIdentyfikator is asked for one new sl_Kategoria id per source row. The
                        ' insert runs only when the returned value is positive, so a row whose
                        ' request yields NULL or 0 is passed over without any message.
                        cmd += "  SET @P1=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'sl_Kategoria', 1, @P1 output " & NewLine(1)
                        cmd += "  IF (@P1>0) " & NewLine(1)
                        cmd += "    BEGIN" & NewLine(1)
                        ' Replace turns the list 'kat_Id,a,b' into ',a,b', so the select reads
                        ' '@P1 as kat_Id,a,b' and lines up with the target list. This needs kat_Id
                        ' to appear in the list exactly as 'kat_Id,'. If the text differs, the
                        ' select keeps both @P1 and the original column.
                        cmd += "       INSERT INTO [" & PodmiotDst & "].dbo.sl_Kategoria (" & StrPoleSql & ") SELECT @P1 as kat_Id" & StrPoleSql.Replace("kat_Id,", ",") & " FROM [" & PodmiotSrc & "].dbo.sl_Kategoria WHERE kat_Id=@katId " & NewLine(1)
                        cmd += "      END" & NewLine(1)
                        cmd += "  FETCH NEXT FROM cur_Inserted INTO @katId" & NewLine(1)
                        cmd += "END " & NewLine(1)
                        cmd += "CLOSE cur_Inserted ; DEALLOCATE cur_Inserted" & NewLine(1)

                        mycmd.CommandText = cmd
                        mycmd.ExecuteNonQuery()

                    Else

                        TypOper = "Kopiowanie Kategorii"
                        ' Mirror mode, step 1, overwrites the name, type and subtitle of
                        ' destination categories that share a kat_id with the source. The optional
                        ' id filter is appended to the INNER JOIN's ON clause, which here works
                        ' the same as a WHERE.
                        cmd = "UPDATE [" & PodmiotDst & "].dbo.sl_Kategoria SET kat_nazwa=S.kat_nazwa, kat_Typ=S.kat_Typ, kat_Podtytul=S.kat_Podtytul FROM [" & PodmiotDst & "].dbo.sl_Kategoria D INNER JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria S ON D.kat_id=S.kat_id "
                        If opc_cpy_Kat.IsDowolneChecked = False AndAlso opc_cpy_Kat.ZaznaczoneID.Length > 0 Then
                            cmd += " And S.kat_ID IN (" & opc_cpy_Kat.ZaznaczoneIdSQLStr & ")"
                        End If

                        cmd += NewLine(1)
                        ' Step 2 copies source categories whose kat_id is absent from the
                        ' destination and keeps their ids. SELECT * into a table without a column
                        ' list needs both tables to have the same columns in the same order.
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.sl_Kategoria SELECT * FROM [" & PodmiotSrc & "].dbo.sl_Kategoria SK WHERE SK.kat_id Not IN (SELECT kat_id FROM [" & PodmiotDst & "].dbo.sl_Kategoria)"
                        If opc_cpy_Kat.IsDowolneChecked = False AndAlso opc_cpy_Kat.ZaznaczoneID.Length > 0 Then
                            cmd += " And SK.kat_ID IN (" & opc_cpy_Kat.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                        End If

                        mycmd.CommandText = cmd
                        mycmd.ExecuteNonQuery()


                        ' Step 3 finds destination categories whose kat_id does not exist in the
                        ' source. The id selection does not limit this query, so destination-only
                        ' categories are removed even when only some categories were chosen for
                        ' copying.
                        cmd = "SELECT SK.kat_id, SK.kat_Nazwa FROM [" & PodmiotDst & "].dbo.sl_Kategoria SK WHERE SK.kat_id Not IN (SELECT kat_id FROM [" & PodmiotSrc & "].dbo.sl_Kategoria)" & NewLine(1)
                        If sql_Select(myConn, True, cDane, cmd, "Błąd odczytu zbędnych kategorii", myTrans) = True Then
                            For Each row As DataRow In cDane.Rows
                                Try
                                    ' Each extra category is deleted by its own command, so one
                                    ' failing delete does not stop the others. The failure text
                                    ' goes into TypOpBd and later turns the section status into
                                    ' '....Błąd'.
                                    cmd = "DELETE FROM [" & PodmiotDst & "].dbo.sl_Kategoria WHERE kat_id=" & row("kat_id").ToString
                                    mycmd.CommandText = cmd
                                    mycmd.ExecuteNonQuery()
                                Catch ex As Exception
                                    TypOpBd += "     !!! BŁĄD !!! kasowania nadmiarowej kategorii w bazie docelowej: " & row("kat_nazwa").ToString & NewLine(1)
                                End Try
                            Next
                        End If

                    End If

                    ' The section status is '....OK' when TypOpBd is empty. Otherwise it is
                    ' '....Błąd' followed by the gathered delete errors on the next lines.
                    TmpLog = "   " & TypOper & IIf(String.IsNullOrEmpty(TypOpBd) = True, "....OK", "....Błąd") & NewLine(1)
                    If String.IsNullOrEmpty(TypOpBd) = False Then TmpLog += TypOpBd
                    bLog += TmpLog
                    LogResult(TmpLog)

                Else

                    ' A failed table check logs a fixed message and skips both category modes. The
                    ' rest of the run still goes on in the same transaction.
                    TmpLog = "   Kopiowanie kategorii....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                End If
            End If

            cmd = ""

            If CopyStatusCheckBox.Checked = True Then

                ' Fixed-asset section. It replaces the destination's asset tables with the
                ' source's. Three checks come first, and each can set OK to False, which skips the
                ' copy without failing the transaction.
                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"st_Operacja", "st_PlanAMRozbicie", "st_PlanAMRok", "st_Wyposazenie", "st_SrodekTrwalyPlanAM", "st_SrodekTrwalyDane", "st_SrodekTrwaly", "st_MPK", "st_KST", "st_KST2016", "st_ParametryCzasowe"}, myTrans) = True Then
                    cmd = ""
                    TypOper = "Kopiowanie Środków Trwałych"
                    OK = True


                    '11.04.2023 Sprawdzenie czy nie star się kopiować kart środków trwałych kiedy kartoteki są podpięte do Rewizora
                    If JestRew = True AndAlso sql_Select(myConn, True, cDane, "Select TOP 10 ko_id FROM [" & PodmiotDst & "].dbo.pk_PlanKont WHERE ko_IdKartoteki01 In (Select kw_id FROM dbo.pk_Kartoteka WHERE kw_IdZrodla=7)", "Błąd sprawdzania obecności kartotek środków trwałych w planie kont Rewizora", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                        ' Refusal when JestRew is set and the destination pk_PlanKont has accounts
                        ' whose ko_IdKartoteki01 points at a pk_Kartoteka with source code 7. The
                        ' pk_Kartoteka subquery names no database, so it reads the connection's
                        ' current one. TOP 10 is enough because only Rows.Count > 0 is tested.
                        TmpLog = "  Środki Trwałe -- Błąd kopiowania" & NewLine(1) &
                            "    Kartoteki środków trwałych są podłączone pod plan kont Rewizora." & NewLine(1) &
                            "  W takiej sytuacji skopiowanie środków trwałych nie jest możliwe." & NewLine(1) &
                            "  Przed kopiowaniem środków trwałych należy odpiąć od" & NewLine(1) &
                            "  planu kont kartoteki środków trwałych/WNiP we wszystkich latach obrotowych" & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)
                        OK = False
                    End If
                    ' Same refusal for kartoteki with source code 99. When JestRew is set both
                    ' checks run, so both messages can appear in one log.
                    If JestRew = True AndAlso sql_Select(myConn, True, cDane, "Select TOP 10 ko_id FROM [" & PodmiotDst & "].dbo.pk_PlanKont WHERE ko_IdKartoteki01 In (Select kw_id FROM dbo.pk_Kartoteka WHERE kw_IdZrodla=99)", "Błąd sprawdzania obecności kartotek MPK Środków trwałych w planie kont Rewizora", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                        TmpLog = "  Środki Trwałe -- Błąd kopiowania" & NewLine(1) &
                            "    Kartoteki MPK Środków trwałych są podłączone pod plan kont Rewizora." & NewLine(1) &
                            "  W takiej sytuacji skopiowanie środków trwałych nie jest możliwe." & NewLine(1) &
                            "  Przed kopiowaniem środków trwałych należy odpiąć od" & NewLine(1) &
                            "  planu kont kartoteki MPK Środków trwałych we wszystkich latach obrotowych" & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)
                        OK = False
                    End If


                    'sprawdzenie czy jest sensowne kopiowanie, wyklucz sytuację kiedy pod jednym numerurm widnieje kilka kategorii (mogą być w innych podmiotach te same w którą stronę by nie kopiować
                    cmd = "SELECT COUNT (*) FROM [" & PodmiotSrc & "].dbo.st_SrodekTrwaly LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS On st_IdKategoriiDok=KS.kat_id LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " GROUP by st_id HAVING count (*)>1"
                    If sql_Select(myConn, True, cDane, cmd, "Błąd sprawdzania obecności kategorii środków trwałych", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                        TmpLog = "  Środki Trwałe -- Błąd kopiowania" & NewLine(1) &
                        "    W bazie danych istnieją 2 lub więcej kategorii o tej samej nazwie, które są przypisane do środka trwałego." & NewLine(1) &
                        "    Nie jest możliwe jednoznaczne ustalenie koniecznej kategorii. W takiej sytuacji skopiowanie środków trwałych nie jest możliwe. Proszę skasować/zmienić nazwę jedną z kategorii." & NewLine(1)
                        ' ListaPowtorzonychKategorii receives the same query text and the source
                        ' name column, and the list it returns is appended to the refusal message.
                        TmpLog += ListaPowtorzonychKategorii(myConn, cmd, "KS.kat_nazwa", myTrans)
                        bLog += TmpLog
                        LogResult(TmpLog)
                        OK = False
                    End If


                    ' From here on, the destination asset tables are emptied and refilled in one
                    ' batch. OK False leaves them untouched, and the logged refusal is the only
                    ' result.
                    If OK = True Then

                        ListaTabel.AddRange({"st_Operacja", "st_PlanAMRozbicie", "st_PlanAMRok", "st_Wyposazenie", "st_SrodekTrwalyPlanAM", "st_SrodekTrwalyDane", "st_SrodekTrwaly", "st_MPK", "st_KST", "st_KST2016"})
                        ' st_ParametryCzasowe takes part when either side is at 8400 or above.
                        ' Example: source 8300 with destination 8450 includes it, and 8300 with
                        ' 8350 leaves it out of both the deletes and the inserts.
                        If WersjaGTSrc >= 8400 OrElse WersjaGTDst >= 8400 Then ListaTabel.Add("st_ParametryCzasowe")

                        ' The deletes run in the written order. st_SrodekTrwaly comes after the
                        ' tables whose rows the filters below tie to asset ids (std_idSrodka,
                        ' sta_IdSrodka, stp_IdSrodka, stcz_IdSrodkaTrwalego, sto_IdSrodka). The
                        ' whole script, inserts included, goes out in one ExecuteNonQuery at the
                        ' end.
                        cmd = "DELETE FROM [" & PodmiotDst & "].dbo.st_Operacja" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_PlanAMRozbicie" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_PlanAMRok" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_Wyposazenie" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_SrodekTrwalyPlanAM" & NewLine(1)
                        If WersjaGTSrc >= 8400 OrElse WersjaGTDst >= 8400 Then cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_ParametryCzasowe" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_SrodekTrwalyDane" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_SrodekTrwaly" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_MPK" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_KST" & NewLine(1)
                        ' st_KST, st_KST2016 and st_MPK are replaced in full in every mode,
                        ' including the filtered one, and before any asset rows are inserted.
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_KST Select * FROM [" & PodmiotSrc & "].dbo.st_KST" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.st_KST2016" & NewLine(1)
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_KST2016 Select * FROM [" & PodmiotSrc & "].dbo.st_KST2016" & NewLine(1)
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_MPK Select * FROM [" & PodmiotSrc & "].dbo.st_MPK" & NewLine(1)


                        ' The column lists are read from the destination database, so the INSERTs
                        ' name only columns the destination has. They are used where an id has to
                        ' be remapped (st_SrodekTrwaly, st_Operacja) or an identity column filled
                        ' (st_PlanAMRozbicie).
                        StrPoleSqlMPK = sql_ListaPolDoSQLaDB(myConn, "st_PlanAMRozbicie", PodmiotDst, "dbo", myTrans, False)
                        StrPoleSql = sql_ListaPolDoSQLaDB(myConn, "st_SrodekTrwaly", PodmiotDst, "dbo", myTrans, False)
                        StrPoleSqlKat = sql_ListaPolDoSQLaDB(myConn, "st_Operacja", PodmiotDst, "dbo", myTrans, False)
                        ' ch_cpy_st_all copies every asset and every dependent row. The Else
                        ' branch builds a WHERE from the filter controls and copies only the
                        ' dependent rows of the assets that pass it.
                        If ch_cpy_st_all.Checked = True Then

                            ' The asset's category id is replaced by the destination id found by
                            ' name. When no destination category matches, the LEFT JOIN yields
                            ' NULL and the asset is stored without a category. The Replace is a
                            ' plain substring swap over the whole column list.
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_SrodekTrwaly (" & StrPoleSql & ") Select " & StrPoleSql.Replace("st_IdKategoriiDok", "KD.kat_Id") & " FROM [" & PodmiotSrc & "].dbo.st_SrodekTrwaly LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS On st_IdKategoriiDok=KS.kat_id LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " " & NewLine(1)
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_SrodekTrwalyDane Select * FROM [" & PodmiotSrc & "].dbo.st_SrodekTrwalyDane" & NewLine(1)
                            If WersjaGTSrc >= 8400 OrElse WersjaGTDst >= 8400 Then
                                cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_ParametryCzasowe Select * FROM [" & PodmiotSrc & "].dbo.st_ParametryCzasowe" & NewLine(1)
                            End If
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_SrodekTrwalyPlanAM Select * FROM [" & PodmiotSrc & "].dbo.st_SrodekTrwalyPlanAM" & NewLine(1)
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_Wyposazenie Select * FROM [" & PodmiotSrc & "].dbo.st_Wyposazenie" & NewLine(1)
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_PlanAMRok Select * FROM [" & PodmiotSrc & "].dbo.st_PlanAMRok" & NewLine(1)
                            ' IDENTITY_INSERT lets the source identity values be written into
                            ' st_PlanAMRozbicie, and SQL Server then requires the explicit column
                            ' list used on the next line. It is switched OFF in the same batch
                            ' because only one table per session can have it ON.
                            cmd += "SET IDENTITY_INSERT [" & PodmiotDst & "].dbo.st_PlanAMRozbicie ON" & NewLine(1)
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_PlanAMRozbicie (" & StrPoleSqlMPK & ") Select " & StrPoleSqlMPK & " FROM [" & PodmiotSrc & "].dbo.st_PlanAMRozbicie" & NewLine(1)
                            cmd += "SET IDENTITY_INSERT [" & PodmiotDst & "].dbo.st_PlanAMRozbicie OFF" & NewLine(1)

                        Else

                            ' The filter is built from AND-joined terms: asset types, then the
                            ' optional status, the optional category, and the optional free SQL.
                            TmpSql = ""
                            ' Builds the st_typ list from two boxes. Both ticked gives "0,1", only
                            ' CopyStatusStateCheckBox gives "0", and only ch_cpy_st_wnip gives
                            ' "1". With neither ticked no type is chosen, and the condition 1=0
                            ' copies no asset.
                            TmpSql += IIf(CopyStatusStateCheckBox.Checked = True, "0", "") + IIf(ch_cpy_st_wnip.Checked = True, IIf(CopyStatusStateCheckBox.Checked = True, ",", "") + "1", "")
                            TmpSql = If(String.IsNullOrEmpty(TmpSql), "1=0", "st_typ IN (" & TmpSql & ")")

                            ' Index 1 of the status combo adds st_Status=1, and any other index
                            ' adds no status term. TmpSql already holds the type term here, so the
                            ' ' AND ' prefix is always taken.
                            If cmb_cpy_st_status.SelectedIndex = 1 Then

                                TmpSql += IIf(String.IsNullOrEmpty(TmpSql) = True, "", " AND ") + "st_Status=1"

                            End If

                            If CopyStatusCategoryCheckBox.Checked = True Then

                                ' Combo index 0 gives IN and any other index gives NOT IN over the
                                ' ids of opc_cpy_ST_kat. ISNULL(...,0) makes assets without a
                                ' category compare as id 0. Example: both type boxes, status index
                                ' 1 and category index 0, with ZaznaczoneIdSQLStr returning '3,5',
                                ' give 'st_typ IN (0,1) AND st_Status=1 AND  ISNULL
                                ' (st_IdKategoriiDok,0) IN (3,5)'.
                                TmpSql += IIf(String.IsNullOrEmpty(TmpSql) = True, "", " AND ") + " ISNULL (st_IdKategoriiDok,0) " & IIf(CopyStatusCategoryNameComboBox.SelectedIndex = 0, "IN", "NOT IN") & " (" & opc_cpy_ST_kat.ZaznaczoneIdSQLStr & ")"

                            End If


                            ' Text from tx_cpy_st_sql is appended verbatim as the last AND term
                            ' and is evaluated against the FROM below, where the aliases KS and KD
                            ' are in scope. AND binds tighter than OR, so text containing OR mixes
                            ' with the earlier terms unless it brings its own parentheses.
                            If ch_cpy_st_sql.Checked = True AndAlso String.IsNullOrEmpty(tx_cpy_st_sql.Text.Trim()) = False Then TmpSql += IIf(String.IsNullOrEmpty(TmpSql) = True, "", " AND ") + tx_cpy_st_sql.Text.Trim()

                            ' Uses the same name-based category remapping as the full copy, with
                            ' the WHERE built above. Because the destination st_SrodekTrwaly was
                            ' emptied earlier in this batch, afterwards it holds exactly the
                            ' assets that passed the filter.
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_SrodekTrwaly (" & StrPoleSql & ") SELECT " & StrPoleSql.Replace("st_IdKategoriiDok", "KD.kat_Id") & " FROM [" & PodmiotSrc & "].dbo.st_SrodekTrwaly LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON st_IdKategoriiDok=KS.kat_id LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " " & IIf(String.IsNullOrEmpty(TmpSql.Trim) = True, "", " WHERE " & TmpSql.Trim) & NewLine(1)


                            ' Dependent rows are limited to the assets now in the destination. The
                            ' filter compares source foreign keys with destination st_id values,
                            ' so it relies on st_id being carried over unchanged by the asset
                            ' insert.
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_SrodekTrwalyDane SELECT * FROM [" & PodmiotSrc & "].dbo.st_SrodekTrwalyDane WHERE std_idSrodka IN (SELECT st_id FROM [" & PodmiotDst & "].dbo.st_SrodekTrwaly)" & NewLine(1)
                            If WersjaGTSrc >= 8400 OrElse WersjaGTDst >= 8400 Then
                                cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_ParametryCzasowe SELECT * FROM [" & PodmiotSrc & "].dbo.st_ParametryCzasowe WHERE stcz_IdSrodkaTrwalego IN (SELECT st_id FROM [" & PodmiotDst & "].dbo.st_SrodekTrwaly)" & NewLine(1)
                            End If
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_SrodekTrwalyPlanAM SELECT * FROM [" & PodmiotSrc & "].dbo.st_SrodekTrwalyPlanAM WHERE sta_IdSrodka IN (SELECT st_id FROM [" & PodmiotDst & "].dbo.st_SrodekTrwaly)" & NewLine(1)
                            ' st_Wyposazenie is copied without any asset filter, unlike the tables
                            ' around it.
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_Wyposazenie SELECT * FROM [" & PodmiotSrc & "].dbo.st_Wyposazenie" & NewLine(1)
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_PlanAMRok SELECT * FROM [" & PodmiotSrc & "].dbo.st_PlanAMRok WHERE stp_IdSrodka IN (SELECT st_id FROM [" & PodmiotDst & "].dbo.st_SrodekTrwaly)" & NewLine(1)

                            cmd += "SET IDENTITY_INSERT [" & PodmiotDst & "].dbo.st_PlanAMRozbicie ON" & NewLine(1)
                            ' Plan splits are filtered through the plan years just copied
                            ' (stps_IdPlanuAM against stp_Id), so the st_PlanAMRok insert has to
                            ' stay before this line.
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.st_PlanAMRozbicie (" & StrPoleSqlMPK & ") SELECT " & StrPoleSqlMPK & " FROM [" & PodmiotSrc & "].dbo.st_PlanAMRozbicie WHERE stps_IdPlanuAM In (Select stp_Id FROM [" & PodmiotDst & "].dbo.st_PlanAMRok)" & NewLine(1)
                            cmd += "SET IDENTITY_INSERT [" & PodmiotDst & "].dbo.st_PlanAMRozbicie OFF" & NewLine(1)
                        End If

                        mycmd.CommandText = cmd
                        mycmd.ExecuteNonQuery()

                        cmd = ""

                        ' The OK line is written only after the batch returns. A failure inside
                        ' the batch skips it and goes straight to the Catch.
                        TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)


                        TypOper = "Kopiowanie Operacji na Środkach trwałych"
                        ' CopyStatusFromComboBox picks how operations are handled. Index 0 copies
                        ' all operations of the copied assets. Index 1 copies only type-1
                        ' operations and rebuilds them from the asset data. Index 2 copies none
                        ' and resets the assets to a starting state.
                        Select Case CopyStatusFromComboBox.SelectedIndex

                            Case 0

                                cmd = "INSERT INTO [" & PodmiotDst & "].dbo.st_Operacja (" & StrPoleSqlKat & ") " & NewLine(1)
                                ' Operation category ids are remapped by name, as for assets, and
                                ' sto_Import is set to 0 in every copied row. Both Replace calls
                                ' act on substrings of the destination column list.
                                cmd += "SELECT " & StrPoleSqlKat.Replace("sto_IdKategorii", "KD.kat_Id").Replace("sto_Import", "0") & NewLine(1)
                                cmd += " FROM [" & PodmiotSrc & "].dbo.st_Operacja O LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON O.sto_IdKategorii=KS.kat_id LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE sto_IdSrodka IN (SELECT st_id FROM [" & PodmiotDst & "].dbo.st_SrodekTrwaly)" & NewLine(1)
                            Case 1

                                cmd = "INSERT INTO [" & PodmiotDst & "].dbo.st_Operacja (" & StrPoleSqlKat & ") " & NewLine(1)
                                cmd += "SELECT " & StrPoleSqlKat.Replace("sto_IdKategorii", "KD.kat_Id").Replace("sto_Import", "0") & NewLine(1)
                                ' Only sto_TypOper=1 rows of assets present in the destination are
                                ' copied. Their values are overwritten by the UPDATE that follows.
                                cmd += " FROM [" & PodmiotSrc & "].dbo.st_Operacja O LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON O.sto_IdKategorii=KS.kat_id LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE sto_TypOper=1 AND sto_IdSrodka IN (SELECT st_id FROM [" & PodmiotDst & "].dbo.st_SrodekTrwaly)" & NewLine(1)
                                ' Every destination type-1 operation gets the date from
                                ' CopyStatusDatePicker and the value, user, method, rate,
                                ' coefficient and depreciation fields of its asset's
                                ' st_SrodekTrwalyDane row. The start flags are set to 1. After the
                                ' earlier delete, these are only the rows just copied.
                                cmd += "UPDATE [" & PodmiotDst & "].dbo.st_Operacja Set sto_Data=" & dt2str(CopyStatusDatePicker.Value, Daty2StrEnum.Dt2StrSQLCast) & ", sto_Wartosc=std_WartoscPocz, sto_WartoscBil=std_WartoscPoczBil, sto_IdMPK=std_IdMPK, " & NewLine(1)
                                cmd += "sto_Uzytkownik=std_Uzytkownik, sto_Metoda=std_Metoda, sto_MetodaBil=std_MetodaBil, sto_Stopa=std_Stopa, sto_StopaBil=std_StopaBil, sto_WspolczynnikDegr=std_WspolczynnikDegr, " & NewLine(1)
                                cmd += "sto_WspolczynnikDegrBil=std_WspolczynnikDegrBil, sto_RozpoczecieAM=1, sto_RozpoczecieAMBil=1, sto_CzyPDUW=1, sto_UmorzPocz=std_UmorzDotych," & NewLine(1)
                                cmd += "sto_UmorzPoczBil=std_UmorzDotychBil FROM [" & PodmiotDst & "].dbo.st_Operacja O INNER JOIN [" & PodmiotDst & "].dbo.st_SrodekTrwalyDane D ON O.sto_IdSrodka=D.std_IdSrodka WHERE O.sto_TypOper=1" & NewLine(1)

                                ' The cursor adds one type-2 operation for each asset with earlier
                                ' depreciation, and numbers both of that asset's documents with
                                ' the same counter @NR.
                                cmd += "DECLARE @ID INT, @IDO INT, @NR INT, @UP MONEY, @UB MONEY, @NRP VARCHAR (50)" & NewLine(1)
                                cmd += "SET @NR=1" & NewLine(1)
                                ' @IDO starts at the current highest sto_Id plus one. On an empty
                                ' table MAX returns NULL and ISNULL yields 1. Example: a highest
                                ' sto_Id of 40 makes the added rows 41, 42, 43 and so on.
                                cmd += "SET @IDO=ISNULL ((SELECT ISNULL (MAX (sto_Id)+1,1) FROM [" & PodmiotDst & "].[dbo].[st_Operacja]),1)"
                                cmd += "DECLARE cur_Inserted CURSOR LOCAL FORWARD_ONLY Static READ_ONLY" & NewLine(1)
                                ' The candidates are assets in st_SrodekTrwalyDane that have no
                                ' type-2 operation yet, taken in std_idSrodka order, with NULL
                                ' amounts read as 0.
                                cmd += "FOR SELECT std_IdSrodka, ISNULL (std_UmorzDotych,0), ISNULL (std_UmorzDotychBil,0) FROM [" & PodmiotDst & "].dbo.st_SrodekTrwalyDane WHERE std_IdSrodka NOT IN (SELECT sto_IdSrodka FROM [" & PodmiotDst & "].dbo.st_Operacja WHERE sto_TypOper=2) ORDER BY std_idSrodka " & NewLine(1)
                                cmd += "OPEN cur_Inserted FETCH Next FROM cur_Inserted INTO @ID, @UP, @UB" & NewLine(1)
                                cmd += "WHILE @@FETCH_STATUS = 0" & NewLine(1)
                                cmd += "BEGIN" & NewLine(1)
                                ' Rows where both amounts are 0 or lower are skipped and use up no
                                ' number. Example: assets 5 (0/0), 7 (100/0) and 9 (0/50) give
                                ' numbers only to 7 and 9, which get 1 and 2.
                                cmd += " IF (@IDO>0 AND (@UP>0 OR @UB>0))" & NewLine(1)
                                cmd += " BEGIN" & NewLine(1)
                                ' The document number is 'OT ' followed by the picker's year and
                                ' month as yyyy/MM, a slash and the counter. The type-2 row below
                                ' uses the 'HA ' prefix with the same counter.
                                cmd += "  SELECT @NRP='OT " & CopyStatusDatePicker.Value.ToString("yyyy'/'MM") & "/'+CAST (@NR as varchar)" & NewLine(1)
                                cmd += "  UPDATE [" & PodmiotDst & "].dbo.st_Operacja SET sto_NrDok=@NRP WHERE sto_IdSrodka=@ID AND sto_TypOper=1" & NewLine(1)
                                cmd += "  SELECT @NRP='HA " & CopyStatusDatePicker.Value.ToString("yyyy'/'MM") & "/'+CAST (@NR as varchar)" & NewLine(1)
                                ' The new operation gets an explicit sto_id from @IDO, not one
                                ' from spIdentyfikator. Its values are the two earlier
                                ' depreciation amounts, and sto_CzyPodwyzszonaStopa is set to 0.
                                cmd += "  INSERT INTO [" & PodmiotDst & "].dbo.st_Operacja (sto_id,sto_IdSrodka,sto_data,sto_NrDok,sto_TypOper,sto_Wartosc,sto_WartoscBil,sto_CzyPodwyzszonaStopa) VALUES (@IDO,@ID," & dt2str(CopyStatusDatePicker.Value, Daty2StrEnum.Dt2StrSQLCast) & ",@NRP,2,@UP,@UB,0)" & NewLine(1)
                                cmd += "  SET @NR=@NR+1" & NewLine(1)
                                cmd += "  SET @IDO=@IDO+1" & NewLine(1)
                                cmd += " END" & NewLine(1)
                                cmd += "FETCH NEXT FROM cur_Inserted INTO @ID, @UP, @UB" & NewLine(1)
                                cmd += "END" & NewLine(1)

                            Case 2
                                ' Mode 2 copies no operations. Every destination asset gets status
                                ' 0, its accumulated depreciation is set to 0, and its net value
                                ' is set to the initial value, in both the plain and the Bil
                                ' columns.
                                cmd = "UPDATE [" & PodmiotDst & "].dbo.st_SrodekTrwaly Set st_Status=0" & NewLine(1)
                                cmd += "UPDATE [" & PodmiotDst & "].dbo.st_SrodekTrwalyDane Set std_UmorzDotych=0,std_UmorzDotychBil=0,std_WartoscNetto=std_WartoscPocz,std_WartoscNettoBil=std_WartoscPoczBil" & NewLine(1)

                        End Select

                        ' One ExecuteNonQuery runs whichever script the combo selected.
                        mycmd.CommandText = cmd
                        mycmd.ExecuteNonQuery()

                        TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)
                    End If


                Else
                    TmpLog = "   Kopiowanie Środków Trwałych....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                End If


            End If


            cmd = ""


            ' In replace mode the scheme tables are emptied here, ahead of the later copy block.
            ' That block can still refuse to copy because of the version pair, missing tables or
            ' duplicate category names. If it does, the whole run for this company is rolled back.
            If ch_cpy_Rew_SchemImp.Checked = True AndAlso cmbM_cpy_schim_wyb.WybraneId = 1 Then
                ' TypOper is narrowed as the version checks go deeper, so the log line and any
                ' Catch message name the most specific step reached.
                TypOper = "Kasowanie schematów importu"
                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"im_SchematImportuPozDekretu", "im_SchematImportuAnalitykiKP", "im_SchematImportuKwotyUzytkownika", "im_SchematImportu", "im_SchematImportuZPiK", "im_SchematImportuPozycjaRach"}, myTrans) = True Then

                    ' The extended scheme tables exist above 6710. When only one side is above it,
                    ' the pair is logged as a version mismatch and the extended deletes are
                    ' skipped. The base deletes further down still run.
                    If WersjaGTSrc > 6710 OrElse WersjaGTDst > 6710 Then
                        TypOper = "Kasowanie schematów importu rozszerzone tabele"

                        ' Example: source 6800 with destination 6700 passes the outer test but
                        ' fails this one, so only the mismatch line is written.
                        If WersjaGTSrc > 6710 AndAlso WersjaGTDst > 6710 Then
                            If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"im_SchematImportuTypTransakcji", "im_SchematImportuOpisy"}, myTrans) = True Then

                                ' Each delete sits behind an existence test on the destination
                                ' sysobjects, where xtype 'U' marks a user table. A missing table
                                ' is skipped instead of failing the batch.
                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuTypTransakcji]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuTypTransakcji]" & NewLine(1)
                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuOpisy]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuOpisy]" & NewLine(1)

                                mycmd.CommandText = cmd
                                mycmd.ExecuteNonQuery()
                                TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                                bLog += TmpLog
                                LogResult(TmpLog)
                            Else
                                TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                                bLog += TmpLog
                                LogResult(TmpLog)
                            End If
                        Else
                            TmpLog = "   " & TypOper + "....Błąd..Bazy są w różnych wersjach. Jedna zawiera rozszerzone schematy importu druga nie.." & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                        End If

                        ' The 7700 tables are emptied only when both sides are at 7700 or above.
                        ' The ElseIf logs a mismatch when exactly one side is, and nothing is
                        ' logged when both are below.
                        If WersjaGTSrc >= 7700 AndAlso WersjaGTDst >= 7700 Then
                            If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"im_SchematImportuCechaKontrahenta", "im_SchematImportuGrupaKontrahenta", "im_SchematImportuKategoria", "im_SchematImportuKontrahent", "im_SchematImportuOznaczeniaJpkVat", "im_SchematImportuRodzajFaktury"}, myTrans) = True Then

                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuCechaKontrahenta]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuCechaKontrahenta]" & NewLine(1)
                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuGrupaKontrahenta]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuGrupaKontrahenta]" & NewLine(1)
                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuKategoria]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuKategoria]" & NewLine(1)
                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuKontrahent]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuKontrahent]" & NewLine(1)
                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuOznaczeniaJpkVat]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuOznaczeniaJpkVat]" & NewLine(1)
                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuRodzajFaktury]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuRodzajFaktury]" & NewLine(1)

                                mycmd.CommandText = cmd
                                mycmd.ExecuteNonQuery()

                                TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                                bLog += TmpLog
                                LogResult(TmpLog)
                            Else
                                TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                                bLog += TmpLog
                                LogResult(TmpLog)
                            End If
                        ElseIf (WersjaGTSrc >= 7700 AndAlso WersjaGTDst < 7700) OrElse (WersjaGTSrc < 7700 AndAlso WersjaGTDst >= 7700) Then
                            TmpLog = "   " & TypOper + "....Błąd..Bazy są w różnych wersjach. Jedna zawiera rozszerzone schematy importu KSEF/PB druga nie.." & "Baza źródłowa: " & WersjaGTSrc.ToString & " Baza docelowa: " & WersjaGTDst.ToString & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                        End If

                        ' The 8100 label table follows the same rule, with its own mismatch line
                        ' that gives both version numbers.
                        If WersjaGTSrc >= 8100 AndAlso WersjaGTDst >= 8100 Then
                            If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"im_SchematImportuEtykiety"}, myTrans) = True Then

                                cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuEtykiety]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].[dbo].[im_SchematImportuEtykiety]" & NewLine(1)

                                mycmd.CommandText = cmd
                                mycmd.ExecuteNonQuery()

                                TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                                bLog += TmpLog
                                LogResult(TmpLog)
                            Else
                                TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                                bLog += TmpLog
                                LogResult(TmpLog)
                            End If
                        ElseIf (WersjaGTSrc >= 8100 AndAlso WersjaGTDst < 8100) OrElse (WersjaGTSrc < 8100 AndAlso WersjaGTDst >= 8100) Then
                            TmpLog = "   " & TypOper + "....Błąd..Bazy są w różnych wersjach. Jedna zawiera rozszerzone schematy importu etykiety druga nie.." & "Baza źródłowa: " & WersjaGTSrc.ToString & " Baza docelowa: " & WersjaGTDst.ToString & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                        End If

                    End If

                    ' The base scheme tables are emptied with im_SchematImportu after the
                    ' position, analytics and amount tables, which the copy block filters by
                    ' scheme id. The two optional tables are guarded by existence tests.
                    cmd = "DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuPozDekretu" & NewLine(1)
                    cmd += "DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuAnalitykiKP" & NewLine(1)
                    cmd += "DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuKwotyUzytkownika" & NewLine(1)
                    cmd += "DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportu" & NewLine(1)
                    cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuZPiK]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuZPiK" & NewLine(1)
                    cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuPozycjaRach]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuPozycjaRach" & NewLine(1)
                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                Else
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                End If

            End If


            cmd = ""


            ' VAT register section. It synchronizes sl_TypEwidVAT by te_Id in three steps: it
            ' updates ids both sides share, inserts missing ids, and deletes ids found only in the
            ' destination.
            If ch_cpy_Rew_EwidVat.Checked = True Then

                TypOper = "Kopiowanie Ewidencji VAT"

                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"sl_TypEwidVAT"}, myTrans) = True Then

                    ListaTabel.AddRange({"sl_TypEwidVAT"})


                    ' WHERE 1=0 returns no rows but fills cDane's columns, which gives the
                    ' destination column names without reading any data.
                    If sql_Select(myConn, True, cDane, "SELECT * FROM [" & PodmiotDst & "].dbo.sl_TypEwidVAT WHERE 1=0", "Błąd odczytu danych Rejestrów VAT", myTrans) = True Then
                        cmd = "UPDATE [" & PodmiotDst & "].dbo.sl_TypEwidVAT SET "
                        TmpSql = ""

                        ' Builds 'col=SR.col' for every destination column, te_Id included, which
                        ' only rewrites the key with its own value. Example: columns a and b give
                        ' 'a=SR.a,b=SR.b'.
                        For Each row As DataColumn In cDane.Columns
                            TmpSql += IIf(String.IsNullOrEmpty(TmpSql) = True, "", ",") & row.ColumnName & "=SR." & row.ColumnName
                        Next

                        ' The SET list is built from destination columns, so each of them must
                        ' also exist in the source table for SR.col to resolve.
                        cmd += TmpSql & " " & NewLine(1) & "  FROM [" & PodmiotDst & "].dbo.sl_TypEwidVAT DR INNER JOIN [" & PodmiotSrc & "].dbo.sl_TypEwidVAT SR ON DR.te_Id=SR.te_Id"
                        mycmd.CommandText = cmd : mycmd.ExecuteNonQuery()

                    End If

                    ' The insert uses SELECT * with no column list, so both tables need the same
                    ' column order.
                    cmd = "INSERT INTO [" & PodmiotDst & "].dbo.sl_TypEwidVAT " &
                    "SELECT * FROM [" & PodmiotSrc & "].dbo.sl_TypEwidVAT WHERE te_id NOT IN (SELECT te_id FROM [" & PodmiotDst & "].dbo.sl_TypEwidVAT)"
                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()


                    ' Destination-only registers are deleted one at a time. A failing delete is
                    ' caught and dropped without a log entry, so that row stays and the section
                    ' still reports OK.
                    cmd = "SELECT SR.te_id FROM [" & PodmiotDst & "].dbo.sl_TypEwidVAT SR WHERE SR.te_id NOT IN (SELECT te_id FROM [" & PodmiotSrc & "].dbo.sl_TypEwidVAT)" & NewLine(1)
                    If sql_Select(myConn, True, cDane, cmd, "Błąd odczytu zbędnych Rejestrów VAT", myTrans) = True Then
                        For Each row As DataRow In cDane.Rows
                            Try
                                cmd = "DELETE FROM [" & PodmiotDst & "].dbo.sl_TypEwidVAT WHERE te_id=" & row("te_id").ToString

                                mycmd.CommandText = cmd
                                mycmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                Else
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                End If

                ' OSS registers are attempted when either side is above 6710. Both sides must be
                ' for the copy to run; otherwise only the mismatch line is written.
                If WersjaGTSrc > 6710 OrElse WersjaGTDst > 6710 Then
                    If WersjaGTSrc > 6710 AndAlso WersjaGTDst > 6710 Then


                        TypOper = "Kopiowanie Ewidencji VAT OSS"

                        If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"sl_EwidVatOss"}, myTrans) = True Then

                            ListaTabel.AddRange({"sl_EwidVatOss"})


                            ' Uses the same three-step synchronization as the VAT registers, on
                            ' sl_EwidVatOss keyed by evo_Id.
                            If sql_Select(myConn, True, cDane, "SELECT * FROM [" & PodmiotDst & "].dbo.sl_EwidVatOss WHERE 1=0", "Błąd odczytu danych Rejestrów VAT OSS", myTrans) = True Then
                                cmd = "UPDATE [" & PodmiotDst & "].dbo.sl_EwidVatOss SET "
                                TmpSql = ""

                                For Each row As DataColumn In cDane.Columns
                                    TmpSql += IIf(String.IsNullOrEmpty(TmpSql) = True, "", ",") & row.ColumnName & "=SR." & row.ColumnName
                                Next

                                cmd += TmpSql & " " & NewLine(1) & "  FROM [" & PodmiotDst & "].dbo.sl_EwidVatOss DR INNER JOIN [" & PodmiotSrc & "].dbo.sl_EwidVatOss SR ON DR.evo_Id=SR.evo_Id"
                                mycmd.CommandText = cmd : mycmd.ExecuteNonQuery()

                            End If


                            cmd = "INSERT INTO [" & PodmiotDst & "].dbo.sl_EwidVatOss " &
                            "SELECT * FROM [" & PodmiotSrc & "].dbo.sl_EwidVatOss WHERE evo_Id NOT IN (SELECT evo_Id FROM [" & PodmiotDst & "].dbo.sl_EwidVatOss)"
                            mycmd.CommandText = cmd
                            mycmd.ExecuteNonQuery()


                            cmd = "SELECT SR.evo_Id FROM [" & PodmiotDst & "].dbo.sl_EwidVatOss SR WHERE SR.evo_Id NOT IN (SELECT evo_Id FROM [" & PodmiotSrc & "].dbo.sl_EwidVatOss)" & NewLine(1)
                            If sql_Select(myConn, True, cDane, cmd, "Błąd odczytu zbędnych Rejestrów VAT OSS", myTrans) = True Then
                                For Each row As DataRow In cDane.Rows
                                    Try
                                        cmd = "DELETE FROM [" & PodmiotDst & "].dbo.sl_EwidVatOss WHERE evo_Id=" & row("evo_Id").ToString

                                        mycmd.CommandText = cmd
                                        mycmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If

                            TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)

                        Else
                            TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)

                        End If


                    Else
                        TmpLog = "   " & TypOper + "....Błąd..Bazy są w różnych wersjach. Jedna zawiera obsługę VAT OSS druga nie.." & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)

                    End If
                End If

            End If


            If ch_cpy_Rew_RejKsg.Checked = True Then

                TypOper = "Kopiowanie Rejestrów Księgowych"

                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"sl_RejestrKsiegowy"}, myTrans) = True Then

                    ListaTabel.AddRange({"sl_RejestrKsiegowy"})

                    ' Accounting registers are replaced in full: everything is deleted, then
                    ' everything is inserted, with no id selection.
                    cmd = "DELETE FROM [" & PodmiotDst & "].dbo.sl_RejestrKsiegowy" & NewLine(1)
                    cmd += "INSERT INTO [" & PodmiotDst & "].dbo.sl_RejestrKsiegowy " &
                    "SELECT * FROM [" & PodmiotSrc & "].dbo.sl_RejestrKsiegowy"
                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                Else
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                End If

            End If


            If ch_cpy_Rew_PieczecieKsg.Checked = True Then

                TypOper = "Kopiowanie Pieczęci Księgowych"

                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"dkr_PieczecKsiegowa", "dkr_PieczecKsiegowaPozycja"}, myTrans) = True Then

                    ListaTabel.AddRange({"dkr_PieczecKsiegowa", "dkr_PieczecKsiegowaPozycja"})

                    ' WybraneId 1 replaces the destination stamps with the selected source stamps
                    ' and keeps their ids. Any other value appends copies under new ids from
                    ' spIdentyfikator and leaves existing stamps alone.
                    If cmbM_cpy_piecz_wyb.WybraneId = 1 Then

                        ' Positions are deleted before their stamps, and stamps are inserted
                        ' before positions.
                        cmd = "DELETE FROM [" & PodmiotDst & "].dbo.dkr_PieczecKsiegowaPozycja" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.dkr_PieczecKsiegowa" & NewLine(1)
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.dkr_PieczecKsiegowa " & "SELECT * FROM [" & PodmiotSrc & "].dbo.dkr_PieczecKsiegowa PS " & IIf(opc_cpy_Piecz.IsDowolneChecked = False AndAlso opc_cpy_Piecz.ZaznaczoneID.Length > 0, " WHERE PS.dkpk_Id IN (" & opc_cpy_Piecz.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                        ' Positions are filtered by dkpp_IdPieczeci against the same selected
                        ' stamp ids, so only positions of the copied stamps come over.
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.dkr_PieczecKsiegowaPozycja " & "SELECT * FROM [" & PodmiotSrc & "].dbo.dkr_PieczecKsiegowaPozycja PPS " & IIf(opc_cpy_Piecz.IsDowolneChecked = False AndAlso opc_cpy_Piecz.ZaznaczoneID.Length > 0, " WHERE PPS.dkpp_IdPieczeci IN (" & opc_cpy_Piecz.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)

                    Else

                        ' Column lists of both stamp tables. The append script swaps their leading
                        ' id columns for the newly issued ids.
                        StrPoleSql = sql_ListaPolDoSQLa(myConn, "dkr_PieczecKsiegowaPozycja", myTrans)
                        StrPoleSqlKat = sql_ListaPolDoSQLa(myConn, "dkr_PieczecKsiegowa", myTrans)

                        ' @P1 and @PN hold the source and new stamp ids, and @PP1 and @PPN hold
                        ' the source and new position ids.
                        cmd = "DECLARE @P1 int, @PN Int, @PP1 Int, @PPN Int;" & NewLine(1)
                        cmd += "DECLARE cur_Piecz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY" &
                            " FOR SELECT dkpk_id FROM [" & PodmiotSrc & "].dbo.dkr_PieczecKsiegowa "
                        If opc_cpy_Piecz.IsDowolneChecked = False AndAlso opc_cpy_Piecz.ZaznaczoneID.Length > 0 Then
                            cmd += " WHERE dkpk_id IN (" & opc_cpy_Piecz.ZaznaczoneIdSQLStr & ")"
                        End If
                        cmd += NewLine(1)

                        cmd += "OPEN cur_Piecz " & NewLine(1)
                        cmd += "FETCH NEXT FROM cur_Piecz INTO @P1 " & NewLine(1)
                        cmd += "WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                        cmd += "BEGIN " & NewLine(1)
                        ' Each source stamp gets a new id. When the id is not positive, the stamp
                        ' and all of its positions are skipped.
                        cmd += "  SET @PN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'dkr_PieczecKsiegowa', 1, @PN output " & NewLine(1)
                        cmd += "  IF (@PN>0) " & NewLine(1)
                        cmd += "  BEGIN" & NewLine(1)
                        ' Removing 'dkpk_id' from the list leaves a leading comma, so '@PN as
                        ' dkpk_id' followed by ',a,b' keeps the target order. This needs dkpk_id
                        ' to be the first column and spelled the same way in the list.
                        cmd += "   INSERT INTO [" & PodmiotDst & "].dbo.dkr_PieczecKsiegowa (" & StrPoleSqlKat & ") SELECT @PN as dkpk_id" & StrPoleSqlKat.Replace("dkpk_id", "") & " FROM [" & PodmiotSrc & "].dbo.dkr_PieczecKsiegowa WHERE dkpk_id=@P1 " & NewLine(1)
                        ' The inner cursor over this stamp's positions is declared, opened and
                        ' deallocated once per stamp, so the same cursor name can be declared
                        ' again on the next outer pass.
                        cmd += "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY" &
                            " FOR SELECT dkpp_Id FROM [" & PodmiotSrc & "].dbo.dkr_PieczecKsiegowaPozycja WHERE dkpp_IdPieczeci=@P1 " & NewLine(1)
                        cmd += "   OPEN cur_Poz " & NewLine(1)
                        cmd += "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
                        cmd += "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                        cmd += "   BEGIN " & NewLine(1)
                        cmd += "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'dkr_PieczecKsiegowaPozycja', 1, @PPN output " & NewLine(1)
                        ' Each position gets its own new id and points to the new stamp id @PN.
                        ' The Replace removes the first two columns, so the list must start with
                        ' 'dkpp_Id,dkpp_IdPieczeci' in that order for the select to line up.
                        cmd += "     IF (@PPN>0) INSERT INTO [" & PodmiotDst & "].dbo.dkr_PieczecKsiegowaPozycja (" & StrPoleSql & ") SELECT @PPN as dkpp_Id,@PN as dkpp_IdPieczeci" & StrPoleSql.Replace("dkpp_Id,dkpp_IdPieczeci", "") & " FROM [" & PodmiotSrc & "].dbo.dkr_PieczecKsiegowaPozycja WHERE dkpp_Id=@PP1 " & NewLine(1)
                        cmd += "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
                        cmd += "   END " & NewLine(1)
                        cmd += "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)
                        cmd += "  END"
                        cmd += "  FETCH NEXT FROM cur_Piecz INTO @P1 " & NewLine(1)
                        cmd += "END " & NewLine(1)
                        cmd += "CLOSE cur_Piecz ; DEALLOCATE cur_Piecz" & NewLine(1)

                    End If


                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                Else
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                End If

            End If

            cmd = ""


            If ch_cpy_Rew_KartWlasne.Checked = True Then

                TypOper = "Kopiowanie Kartotek Własnych"

                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"pk_Kartoteka", "pk_KartotekaPozycja"}, myTrans) = True Then
                    ListaTabel.AddRange({"pk_Kartoteka", "pk_KartotekaPozycja"})
                    ' Own kartoteki are synchronized by kw_Id. The listed columns are updated,
                    ' missing headers are inserted, and destination-only headers are kept.
                    cmd = "UPDATE [" & PodmiotDst & "].dbo.pk_Kartoteka Set kw_Typ=S.kw_Typ, kw_IdZrodla = S.kw_IdZrodla, kw_Nazwa=S.kw_Nazwa, kw_Zablokowana=S.kw_Zablokowana, kw_DlugoscAnalityki=S.kw_DlugoscAnalityki, " & NewLine(1)
                    cmd += "kw_Wbudowana=S.kw_Wbudowana, kw_Filtruj1=S.kw_Filtruj1, kw_Filtruj2=S.kw_Filtruj2, kw_Filtruj3=S.kw_Filtruj3, kw_Filtr1=S.kw_Filtr1, kw_Filtr2=S.kw_Filtr2, kw_Filtr3=S.kw_Filtr3, kw_FiltrujSql=S.kw_FiltrujSql, kw_FiltrSql=S.kw_FiltrSql " & NewLine(1)
                    cmd += " FROM [" & PodmiotDst & "].dbo.pk_Kartoteka D INNER JOIN [" & PodmiotSrc & "].dbo.pk_Kartoteka S On D.kw_Id=S.kw_Id " & NewLine(1)

                    cmd += "INSERT INTO [" & PodmiotDst & "].dbo.pk_Kartoteka Select * FROM [" & PodmiotSrc & "].dbo.pk_Kartoteka SK WHERE SK.kw_Id Not In (Select kw_Id FROM [" & PodmiotDst & "].dbo.pk_Kartoteka)" & NewLine(1)

                    ' All destination positions are removed, including those under headers that
                    ' exist only in the destination, and then the source positions are copied in
                    ' full.
                    cmd += "DELETE FROM [" & PodmiotDst & "].dbo.pk_KartotekaPozycja" & NewLine(1)
                    cmd += "INSERT INTO [" & PodmiotDst & "].dbo.pk_KartotekaPozycja Select * FROM [" & PodmiotSrc & "].dbo.pk_KartotekaPozycja" & NewLine(1)

                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                Else
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                End If

            End If

            cmd = ""

            If ch_cpy_Rew_SchemImp.Checked = True Then

                TypOper = "Kopiowanie Schematów Importu Rewizora"
                ' OK is reset here, so a refusal in an earlier section does not carry over into
                ' this one.
                OK = True


                ' AndAlso binds tighter than OrElse, so the pair is accepted when both versions
                ' are at most 6710, both lie in 6711–7699, or both are at least 7700, and the 8100
                ' term is already covered by that last case. Example: source 7800 with destination
                ' 7600 is refused, while 8200 with 7800 is accepted.
                If (WersjaGTDst > 6710 AndAlso WersjaGTSrc > 6710) AndAlso (WersjaGTDst < 7700 AndAlso WersjaGTSrc < 7700) OrElse (WersjaGTDst < 6711 AndAlso WersjaGTSrc < 6711) OrElse (WersjaGTDst >= 7700 AndAlso WersjaGTSrc >= 7700) OrElse (WersjaGTDst >= 8100 AndAlso WersjaGTSrc >= 8100) Then
                    If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"im_SchematImportuPozDekretu", "im_SchematImportuAnalitykiKP", "im_SchematImportuKwotyUzytkownika", "im_SchematImportu", "im_SchematImportuZPiK", "im_SchematImportuPozycjaRach"}, myTrans) = True Then
                        ' From 7700 on the source side, eight more tables must pass the check.
                        ' Below 7700 the check is skipped by short-circuit.
                        If WersjaGTSrc < 7700 OrElse SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"im_SchematImportuKategoria", "im_SchematImportuOznaczeniaJpkVat", "im_SchematImportuRodzajFaktury", "im_SchematImportuCechaKontrahenta", "im_SchematImportuGrupaKontrahenta", "im_SchematImportuKontrahent", "im_SchematImportuOpisy", "im_SchematImportuTypTransakcji"}, myTrans) = True Then
                            ' Likewise, im_SchematImportuEtykiety is checked only when the source
                            ' is at 8100 or above.
                            If WersjaGTSrc < 8100 OrElse SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"im_SchematImportuEtykiety"}, myTrans) = True Then

                                'sprawdzenie czy jest sensowne kopiowanie, wyklucz sytuację kiedy pod jednym numerurm widnieje kilka kategorii (mogą być w innych podmiotach te same w którą stronę by nie kopiować
                                cmd = "SELECT COUNT (*) FROM [" & PodmiotSrc & "].dbo.im_SchematImportu SS LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS On SS.si_IdKatDokZrodlowego=KS.kat_id " & NewLine(1)
                                ' This is the same ambiguity test as for assets, grouped by scheme
                                ' id on the source-document category. The normalization (spaces,
                                ' hyphens and dots removed, upper case) is written out inline
                                ' instead of going through StrTurUpITrim.
                                cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD On UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) GROUP by si_Id HAVING count (*)>1" & NewLine(1)
                                If sql_Select(myConn, True, cDane, cmd, "Błąd sprawdzania obecności kategorii schematów importu", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                                    TmpLog = "  " & TypOper & " -- Błąd kopiowania" & NewLine(1) &
                                        "    W bazie danych istnieją 2 lub więcej kategorie o tej samej nazwie, które są przypisane do schematu importu." & NewLine(1) &
                                        "    Nie jest możliwe jednoznaczne ustalenie koniecznej kategorii. W takiej sytuacji skopiowanie Schematów Importu Rewizora nie jest możliwe. Proszę skasować/zmienić nazwę jednej z kategorii." & NewLine(1)
                                    TmpLog += ListaPowtorzonychKategorii(myConn, cmd, "KS.kat_nazwa", myTrans)
                                    bLog += TmpLog
                                    LogResult(TmpLog)
                                    OK = False
                                    ' In replace mode the refusal is thrown, so the Catch rolls
                                    ' back the whole run. In append mode it only logs and sets OK
                                    ' False.
                                    If cmbM_cpy_schim_wyb.WybraneId = 1 Then Throw New Exception(TmpLog.Trim)
                                End If

                                ' All fifteen scheme tables are registered for ins_ident, whatever
                                ' the versions are.
                                ListaTabel.AddRange({"im_SchematImportuPozDekretu", "im_SchematImportuAnalitykiKP", "im_SchematImportuKwotyUzytkownika", "im_SchematImportu", "im_SchematImportuZPiK", "im_SchematImportuPozycjaRach", "im_SchematImportuTypTransakcji", "im_SchematImportuOpisy", "im_SchematImportuCechaKontrahenta", "im_SchematImportuGrupaKontrahenta", "im_SchematImportuKategoria", "im_SchematImportuKontrahent", "im_SchematImportuOznaczeniaJpkVat", "im_SchematImportuRodzajFaktury", "im_SchematImportuEtykiety"})


                                If OK = True Then

                                    ' Foreign keys of every destination table whose name starts
                                    ' with im_Schemat are switched off one by one with dynamic
                                    ' ALTER TABLE … NOCHECK, so the deletes and inserts below can
                                    ' run in any table order. Both the replace branch and the
                                    ' append branch are followed by the re-enable step.
                                    cmd = "DECLARE	@NazwaFK varchar(255), @NazwaTBL varchar(255)" & NewLine(1)
                                    cmd += "DECLARE cur_Inserted CURSOR LOCAL FORWARD_ONLY Static READ_ONLY" & NewLine(1)
                                    cmd += "		FOR SELECT S.name, b.name As parent FROM [" & PodmiotDst & "].dbo.sysobjects S LEFT JOIN [" & PodmiotDst & "].dbo.sysobjects B On B.id=S.parent_obj WHERE S.XTYPE In ('F') AND b.name LIKE 'im_Schemat%' ORDER BY parent, S.name" & NewLine(1)
                                    cmd += "OPEN cur_Inserted" & NewLine(1)
                                    cmd += "FETCH NEXT FROM cur_Inserted INTO @nazwaFK, @nazwaTBL" & NewLine(1)
                                    cmd += "WHILE @@FETCH_STATUS = 0" & NewLine(1)
                                    cmd += "BEGIN" & NewLine(1)
                                    ' The table and constraint names come from sysobjects and are
                                    ' spliced into the EXEC text. Only the table name is
                                    ' bracketed.
                                    cmd += "  EXEC ('ALTER TABLE [" & PodmiotDst & "].[dbo].['+@NazwaTBL+'] NOCHECK CONSTRAINT '+@NazwaFK)" & NewLine(1)
                                    cmd += "  FETCH NEXT FROM cur_Inserted INTO @nazwaFK, @nazwaTBL" & NewLine(1)
                                    cmd += "END ; CLOSE cur_Inserted ; DEALLOCATE cur_Inserted" & NewLine(1) 'NocheckFK SchemImp
                                    mycmd.CommandText = cmd
                                    mycmd.ExecuteNonQuery()

                                    ' Replace mode empties the destination scheme tables, copies
                                    ' the selected source schemes with their ids, and can then
                                    ' remap the ids they reference.
                                    If cmbM_cpy_schim_wyb.WybraneId = 1 Then


                                        cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuTypTransakcji]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuTypTransakcji" & NewLine(1)
                                        cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuOpisy]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuOpisy" & NewLine(1)


                                        ' The 7700 and 8100 tables are emptied according to the
                                        ' destination version alone, while the inserts further
                                        ' down need both sides to reach the threshold.
                                        If WersjaGTDst >= 7700 Then
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuKategoria]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuKategoria" & NewLine(1)
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuOznaczeniaJpkVat]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuOznaczeniaJpkVat" & NewLine(1)
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuRodzajFaktury]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuRodzajFaktury" & NewLine(1)
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuCechaKontrahenta]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuCechaKontrahenta" & NewLine(1)
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuGrupaKontrahenta]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuGrupaKontrahenta" & NewLine(1)
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuKontrahent]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuKontrahent" & NewLine(1)
                                        End If

                                        If WersjaGTDst >= 8100 Then
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuEtykiety]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuEtykiety" & NewLine(1)
                                        End If


                                        ' The base tables are emptied last. With the constraints
                                        ' switched off above, their order has no effect on the
                                        ' foreign keys.
                                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuPozDekretu" & NewLine(1)
                                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuAnalitykiKP" & NewLine(1)
                                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuKwotyUzytkownika" & NewLine(1)
                                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportu" & NewLine(1)
                                        cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuZPiK]') and xtype = 'U') " & " DELETE FROM [" & PodmiotDst & "].dbo.im_SchematImportuZPiK" & NewLine(1)


                                        ' Each table is filtered by its own scheme-id column
                                        ' against the same selection. With no selection, every row
                                        ' is copied.
                                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportu " &
                                            "Select * FROM [" & PodmiotSrc & "].dbo.im_SchematImportu SI " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SI.si_Id In (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                        ' Analytics rows reach their scheme only through
                                        ' positions, so the filter goes through
                                        ' im_SchematImportuPozDekretu. That subquery names no
                                        ' database, so it reads the connection's current one.
                                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuAnalitykiKP " &
                                            "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuAnalitykiKP SIKP " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIKP.akp_IdPozycjiSI IN (SELECT sid_Id FROM dbo.im_SchematImportuPozDekretu SIPD2 WHERE SIPD2.sid_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & "))", "") & NewLine(1)
                                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuKwotyUzytkownika " &
                                            "Select * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuKwotyUzytkownika SIKU " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIKU.kus_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuPozDekretu " &
                                            "Select * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuPozDekretu SIPD " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIPD.sid_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                        ' Optional tables are inserted only when they exist on
                                        ' both sides. Otherwise the statement does nothing inside
                                        ' the batch and the batch goes on.
                                        cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuZPiK]') and xtype = 'U') " &
                                            " AND exists (select * from [" & PodmiotSrc & "].dbo.sysobjects where id = object_id('[" & PodmiotSrc & "].[dbo].[im_SchematImportuZPiK]') and xtype = 'U') " & " INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuZPiK " &
                                            "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuZPiK SIZP " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIZP.sipk_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                        cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuPozycjaRach]') and xtype = 'U') " &
                                            " AND exists (select * from [" & PodmiotSrc & "].dbo.sysobjects where id = object_id('[" & PodmiotSrc & "].[dbo].[im_SchematImportuPozycjaRach]') and xtype = 'U') " & " INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuPozycjaRach " &
                                            "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuPozycjaRach SIPR " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIPR.sir_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)

                                        cmd += "If exists (Select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuTypTransakcji]') and xtype = 'U') " &
                                            " AND exists (select * from [" & PodmiotSrc & "].dbo.sysobjects where id = object_id('[" & PodmiotSrc & "].[dbo].[im_SchematImportuTypTransakcji]') and xtype = 'U') " & " INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuTypTransakcji " &
                                            "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuTypTransakcji SITR " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SITR.sit_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                        cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuOpisy]') and xtype = 'U') " &
                                            " AND exists (select * from [" & PodmiotSrc & "].dbo.sysobjects where id = object_id('[" & PodmiotSrc & "].[dbo].[im_SchematImportuOpisy]') and xtype = 'U') " & " INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuOpisy " &
                                            "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuOpisy SIOP " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIOP.sio_IdSchematu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)

                                        ' The 7700 tables are copied only when both sides reach
                                        ' 7700. The extra UPDATE afterwards clears
                                        ' si_KryteriumDodatkowe on schemes where it is 1 while
                                        ' si_RodzajKryteriumDodatkowego is 0.
                                        If WersjaGTSrc >= 7700 AndAlso WersjaGTDst >= 7700 Then
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuOznaczeniaJpkVat]') and xtype = 'U') " &
                                                " AND exists (select * from [" & PodmiotSrc & "].dbo.sysobjects where id = object_id('[" & PodmiotSrc & "].[dbo].[im_SchematImportuOznaczeniaJpkVat]') and xtype = 'U') " & " INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuOznaczeniaJpkVat " &
                                                "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuOznaczeniaJpkVat SIJPK " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIJPK.sijv_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuRodzajFaktury]') and xtype = 'U') " &
                                                " AND exists (select * from [" & PodmiotSrc & "].dbo.sysobjects where id = object_id('[" & PodmiotSrc & "].[dbo].[im_SchematImportuRodzajFaktury]') and xtype = 'U') " & " INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuRodzajFaktury " &
                                                "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuRodzajFaktury SIRF " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIRF.sirf_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuKategoria]') and xtype = 'U') " &
                                                " AND exists (select * from [" & PodmiotSrc & "].dbo.sysobjects where id = object_id('[" & PodmiotSrc & "].[dbo].[im_SchematImportuKategoria]') and xtype = 'U') " & " INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuKategoria " &
                                                "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuKategoria SIOK " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIOK.sik_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                            'ksef/pb 7.7 tabele
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_KryteriumDodatkowe=0 WHERE (si_KryteriumDodatkowe=1 AND si_RodzajKryteriumDodatkowego=0)" & NewLine(1)
                                        End If

                                        If WersjaGTSrc >= 8100 AndAlso WersjaGTDst >= 8100 Then
                                            cmd += "if exists (select * from [" & PodmiotDst & "].dbo.sysobjects where id = object_id('[" & PodmiotDst & "].[dbo].[im_SchematImportuEtykiety]') and xtype = 'U') " &
                                                " AND exists (select * from [" & PodmiotSrc & "].dbo.sysobjects where id = object_id('[" & PodmiotSrc & "].[dbo].[im_SchematImportuEtykiety]') and xtype = 'U') " & " INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuEtykiety " &
                                                "SELECT * FROM [" & PodmiotSrc & "].dbo.im_SchematImportuEtykiety SIE " & IIf(opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0, " WHERE SIE.sie_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)
                                        End If

                                        ' Sets si_Zablokowany=1 on every destination scheme. The
                                        ' table was emptied above, so these are exactly the copied
                                        ' schemes.
                                        If ch_cpy_Rew_SchemImpOff.Checked = True Then cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_Zablokowany=1 " & NewLine(1)


                                        mycmd.CommandText = cmd
                                        mycmd.ExecuteNonQuery()

                                        TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                                        bLog += TmpLog
                                        LogResult(TmpLog)

                                        ' Synchronization rewrites the copied schemes' references,
                                        ' which still hold source ids after the id-preserving
                                        ' copy, so that they point to matching destination
                                        ' categories, warehouses, cash desks, bank accounts and
                                        ' labels.
                                        If ch_cpy_Rew_SchemImpSynch.Checked = True Then

                                            TypOper = "Kopiowanie Schematów Importu Rewizora - Synchronizacja Kategorii/Magazynów/Kas/Rachunków bankowych"

                                            'update sl_kategoria
                                            cmd = "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_idKatDokZrodlowego=KD.kat_id " & NewLine(1)
                                            ' Each UPDATE joins the destination scheme to the
                                            ' source scheme with the same si_id, follows the
                                            ' source reference, and looks for the destination row
                                            ' with the same StrTurUpITrim name. When nothing
                                            ' matches, the LEFT JOIN sets the reference to NULL.
                                            ' Rows whose source reference is NULL are left
                                            ' unchanged.
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKatDokZrodlowego=KS.kat_id " & NewLine(1)
                                            ' si_DowolnaKategoria=0 limits the document-category
                                            ' remap to schemes tied to one specific category. The
                                            ' other category columns below have no such condition.
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.si_IdKatDokZrodlowego IS NOT NULL AND SS.si_DowolnaKategoria=0 " & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdKategoriiVAT=KD.kat_id " & NewLine(1)

                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiVAT=KS.kat_id " & NewLine(1)
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.si_IdKategoriiVAT IS NOT NULL" & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdKategoriiKPIR=KD.kat_id " & NewLine(1)
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiKPIR=KS.kat_id " & NewLine(1)
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.si_IdKategoriiKPIR IS NOT NULL" & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdKategoriiEP=KD.kat_id " & NewLine(1)
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiEP=KS.kat_id " & NewLine(1)
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.si_IdKategoriiEP IS NOT NULL" & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdKategoriiKH=KD.kat_id" & NewLine(1)
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiKH=KS.kat_id " & NewLine(1)
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.si_IdKategoriiKH IS NOT NULL " & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdKategoriiDW=KD.kat_id " & NewLine(1)
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiDW=KS.kat_id " & NewLine(1)
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.si_IdKategoriiDW IS NOT NULL " & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdKategoriiZPiK=KD.kat_id " & NewLine(1)
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiZPiK=KS.kat_id " & NewLine(1)
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.si_IdKategoriiZPiK IS NOT NULL " & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If

                                            'update sl_magazynów
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdMagazynu=MD.mag_id " & NewLine(1)
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Magazyn MS ON SS.si_IdMagazynu=MS.mag_id " & NewLine(1)
                                            ' Warehouses are matched by mag_Symbol and cash desks
                                            ' by ks_Symbol, each through the same StrTurUpITrim
                                            ' comparison.
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Magazyn MD ON " & StrTurUpITrim("MS.mag_Symbol") & "=" & StrTurUpITrim("MD.mag_Symbol") & " WHERE SS.si_IdMagazynu IS NOT NULL " & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If

                                            'update dks_kasy
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdKasy=MD.ks_Id " & NewLine(1)

                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.dks_Kasa MS ON SS.si_IdKasy=MS.ks_Id " & NewLine(1)
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.dks_Kasa MD ON " & StrTurUpITrim("MS.ks_Symbol") & "=" & StrTurUpITrim("MD.ks_Symbol") & " WHERE SS.si_IdKasy IS NOT NULL " & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If

                                            'update rb_rachunków
                                            cmd += "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_IdRachunku=MD.rb_Id " & NewLine(1)
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.rb__RachBankowy MS ON SS.si_IdRachunku=MS.rb_Id " & NewLine(1)
                                            ' Bank accounts are matched by number after removing
                                            ' 'PL' and spaces, and only against destination
                                            ' accounts with rb_TypObiektu=0. Example: source 'PL
                                            ' 12 3456' matches destination '123456'. When several
                                            ' destination rows match, UPDATE…FROM takes one of
                                            ' them without raising an error.
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.rb__RachBankowy MD ON (MD.rb_TypObiektu=0 AND " & StrTurUpITrim("REPLACE (REPLACE (MS.rb_Numer,'PL',''),' ','')") & "=" & StrTurUpITrim("REPLACE (REPLACE (MD.rb_Numer,'PL',''),' ','')") & ") WHERE SS.si_IdRachunku IS NOT NULL " & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If

                                            'update kategorii pozycji dekretu
                                            cmd += "UPDATE SD SET sid_IdKategoriiPozycji=KD.kat_id " & NewLine(1)
                                            ' Position categories are remapped per position by
                                            ' sid_Id. The selection filter uses the position's
                                            ' scheme-id column instead of si_Id.
                                            cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportuPozDekretu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportuPozDekretu SS ON SS.sid_Id=SD.sid_Id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.sid_IdKategoriiPozycji=KS.kat_id " & NewLine(1)
                                            cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.sid_IdKategoriiPozycji IS NOT NULL " & NewLine(1)
                                            If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                cmd += " AND SS.sid_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                            End If


                                            'od 6800 VAT OSS
                                            If WersjaGTSrc >= 6800 AndAlso WersjaGTDst >= 6800 Then
                                                ' The VAT OSS category is remapped only when both
                                                ' sides are at 6800 or above.
                                                cmd += "UPDATE SD SET si_IdKategoriiVATOSS=KD.kat_id " & NewLine(1)
                                                cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON SS.si_id=SD.si_id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiVATOSS=KS.kat_id " & NewLine(1)
                                                cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.si_IdKategoriiVATOSS IS NOT NULL " & NewLine(1)
                                                If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                    cmd += " AND SS.si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                                End If
                                            End If

                                            'od 7700 KSEF/PB
                                            If WersjaGTSrc >= 7700 AndAlso WersjaGTDst >= 7700 Then
                                                ' The category link table is remapped only when both
                                                ' sides are at 7700 or above, and labels, matched by
                                                ' et_Nazwa, only when both are at 8100 or above.
                                                cmd += "UPDATE SD SET sik_IdKategorii=KD.kat_id " & NewLine(1)
                                                cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportuKategoria SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportuKategoria SS ON SS.sik_Id=SD.sik_Id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.sik_IdKategorii=KS.kat_id " & NewLine(1)
                                                cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " WHERE SS.sik_IdKategorii IS NOT NULL " & NewLine(1)
                                                If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                    cmd += " AND SS.sik_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                                End If
                                            End If

                                            'od 8100 etykiety
                                            If WersjaGTSrc >= 8100 AndAlso WersjaGTDst >= 8100 Then
                                                cmd += "UPDATE SD SET sie_IdEtykiety=ED.et_Id " & NewLine(1)
                                                cmd += "FROM [" & PodmiotDst & "].dbo.im_SchematImportuEtykiety SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportuEtykiety SS ON SS.sie_Id=SD.sie_Id LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Etykieta ES ON SS.sie_IdEtykiety=ES.et_Id " & NewLine(1)
                                                cmd += "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Etykieta ED ON " & StrTurUpITrim("ES.et_Nazwa") & "=" & StrTurUpITrim("ED.et_Nazwa") & " WHERE SS.sie_IdEtykiety IS NOT NULL " & NewLine(1)
                                                If opc_cpy_SchIm.IsDowolneChecked = False AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                                                    cmd += " AND SS.sie_IdSchematImportu IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")" & NewLine(1)
                                                End If
                                            End If

                                            mycmd.CommandText = cmd
                                            mycmd.ExecuteNonQuery()

                                            TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                                            bLog += TmpLog
                                            LogResult(TmpLog)

                                        End If

                                    Else

                                        ' Append mode hands DopiszSchematyImportu a level taken
                                        ' from the destination version alone: 1 below 7700, 2 from
                                        ' 7700 to 8099, and 3 from 8100 up. Example: 7750 gives 2.
                                        ' The first test covers every value below 7700, so the
                                        ' initial 0 is never passed on.
                                        Dim wGTDst As Byte = 0
                                        If WersjaGTDst > 6710 AndAlso WersjaGTDst < 7700 OrElse WersjaGTDst < 6711 Then wGTDst = 1
                                        If WersjaGTDst >= 7700 Then wGTDst = 2
                                        If WersjaGTDst >= 8100 Then wGTDst = 3

                                        ' It runs on the same command and transaction and returns
                                        ' the log text for this step.
                                        TmpLog = DopiszSchematyImportu(myConn, mycmd, PodmiotSrc, PodmiotDst, TypOper, wGTDst, myTrans)

                                        bLog += TmpLog
                                        LogResult(TmpLog)
                                    End If

                                    TypOper = "Kopiowanie Schematów Importu Rewizora, przywrócenie FK"

                                    ' The foreign keys are switched back on with CHECK CONSTRAINT,
                                    ' which does not recheck rows already stored. If anything
                                    ' between NOCHECK and here throws, the rollback in the Catch
                                    ' also undoes the ALTER TABLE statements.
                                    cmd = "DECLARE	@NazwaFK varchar(255), @NazwaTBL varchar(255)" & NewLine(1)
                                    cmd += "DECLARE cur_Inserted CURSOR LOCAL FORWARD_ONLY STATIC READ_ONLY" & NewLine(1)
                                    cmd += "		FOR SELECT S.name, b.name as parent FROM [" & PodmiotDst & "].dbo.sysobjects S LEFT JOIN [" & PodmiotDst & "].dbo.sysobjects B ON B.id=S.parent_obj WHERE S.XTYPE IN ('F') AND b.name LIKE 'im_Schemat%' ORDER BY parent, S.name" & NewLine(1)
                                    cmd += "OPEN cur_Inserted" & NewLine(1)
                                    cmd += "FETCH NEXT FROM cur_Inserted INTO @nazwaFK, @nazwaTBL" & NewLine(1)
                                    cmd += "WHILE @@FETCH_STATUS = 0" & NewLine(1)
                                    cmd += "BEGIN" & NewLine(1)
                                    cmd += "  EXEC ('ALTER TABLE [" & PodmiotDst & "].[dbo].['+@NazwaTBL+'] CHECK CONSTRAINT '+@NazwaFK)" & NewLine(1)
                                    cmd += "  FETCH NEXT FROM cur_Inserted INTO @nazwaFK, @nazwaTBL" & NewLine(1)
                                    cmd += "END ; CLOSE cur_Inserted ; DEALLOCATE cur_Inserted" & NewLine(1)
                                    mycmd.CommandText = cmd
                                    mycmd.ExecuteNonQuery()

                                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                                    bLog += TmpLog
                                    LogResult(TmpLog)

                                End If   'od sprawdzenia czy są wszystki tabele, błąd Kategorii

                            Else

                                TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                                bLog += TmpLog
                                LogResult(TmpLog)
                                ' In replace mode each refusal below is thrown as well, so the
                                ' Catch rolls back the emptying of the scheme tables together with
                                ' everything else.
                                If cmbM_cpy_schim_wyb.WybraneId = 1 Then Throw New Exception(TmpLog.Trim)

                            End If

                        Else

                            TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                            If cmbM_cpy_schim_wyb.WybraneId = 1 Then Throw New Exception(TmpLog.Trim)

                        End If

                    Else

                        TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)
                        If cmbM_cpy_schim_wyb.WybraneId = 1 Then Throw New Exception(TmpLog.Trim)

                    End If

                Else
                    ' Version pairs outside the accepted combinations end up here, with the same
                    ' throw in replace mode.
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele. Rózne wersje GT" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                    If cmbM_cpy_schim_wyb.WybraneId = 1 Then Throw New Exception(TmpLog.Trim)

                End If

            End If

            cmd = ""

            ' opc_cpy_anal_wyb is indexed 1 to 4 for employees, warehouses, cash desks and company
            ' bank accounts. Each copies an analytic number onto destination rows matched by
            ' natural keys, after a pk_PlanKont refusal like the one for assets.
            If opc_cpy_anal_wyb(1) = True Then
                TypOper = "Kopiowanie Analityk Pracowników (Synchronizacja po PESEL+Imię+Nazwisko)"
                OK = True

                If JestRew = True AndAlso sql_Select(myConn, True, cDane, "SELECT TOP 10 ko_id FROM [" & PodmiotDst & "].dbo.pk_PlanKont WHERE ko_IdKartoteki01 In (SELECT kw_id FROM dbo.pk_Kartoteka WHERE kw_IdZrodla=3)", "Błąd sprawdzania obecności kartotek pracowników w planie kont Rewizora", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                    TmpLog = "  Analityki pracowników -- Błąd kopiowania" & NewLine(1) &
                        "  Kartoteki pracowników są podłączone pod plan kont Rewizora." & NewLine(1) &
                        "  W takiej sytuacji skopiowanie analityk nie jest możliwe." & NewLine(1) &
                        "  Przed kopiowaniem analityk należy odpiąć od" & NewLine(1) &
                        "  planu kont kartoteki pracowników we wszystkich latach obrotowych" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                    OK = False
                End If

                If OK = True Then
                    ' Employees match on pr_PESEL, pr_Imie and pr_Nazwisko together, so a NULL in
                    ' any of them never matches. Unmatched destination employees keep their
                    ' numbers.
                    cmd = "UPDATE K SET pr_NrAnalityki=KO.pr_NrAnalityki FROM [" & PodmiotDst & "].dbo.pr_Pracownik K INNER JOIN [" & PodmiotSrc & "].dbo.pr_Pracownik KO ON (K.pr_PESEL=KO.pr_PESEL AND K.pr_Imie=KO.pr_Imie AND K.pr_Nazwisko=KO.pr_Nazwisko)"
                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                End If
            End If


            cmd = ""
            If opc_cpy_anal_wyb(2) = True Then
                TypOper = "Kopiowanie Analityk Magazynów (Synchronizacja po symbolu Magazynu)"
                OK = True

                If JestRew = True AndAlso sql_Select(myConn, True, cDane, "Select TOP 10 ko_id FROM [" & PodmiotDst & "].dbo.pk_PlanKont WHERE ko_IdKartoteki01 In (Select kw_id FROM dbo.pk_Kartoteka WHERE kw_IdZrodla=98)", "Błąd sprawdzania obecności kartotek magazynów w planie kont Rewizora", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                    TmpLog = "  Analityki magazynów -- Błąd kopiowania" & NewLine(1) &
                        "  Kartoteki magazynów są podłączone pod plan kont Rewizora." & NewLine(1) &
                        "  W takiej sytuacji skopiowanie analityk nie jest możliwe." & NewLine(1) &
                        "  Przed kopiowaniem analityk należy odpiąć od" & NewLine(1) &
                        "  planu kont kartoteki magazynów we wszystkich latach obrotowych" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                    OK = False
                End If

                If OK = True Then
                    ' Warehouses match on mag_Symbol alone, compared exactly without
                    ' normalization.
                    cmd = "UPDATE K SET mag_Analityka=KO.mag_Analityka FROM [" & PodmiotDst & "].dbo.sl_Magazyn K INNER JOIN [" & PodmiotSrc & "].dbo.sl_Magazyn KO ON (K.mag_Symbol=KO.mag_Symbol)"
                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                End If
            End If


            cmd = ""
            If opc_cpy_anal_wyb(3) = True Then
                TypOper = "Kopiowanie Analityk Kas Gotówkowych (Synchronizacja po symbolu Kasy)"
                OK = True

                If JestRew = True AndAlso sql_Select(myConn, True, cDane, "Select TOP 10 ko_id FROM [" & PodmiotDst & "].dbo.pk_PlanKont WHERE ko_IdKartoteki01 In (Select kw_id FROM dbo.pk_Kartoteka WHERE kw_IdZrodla=97)", "Błąd sprawdzania obecności kartotek kas gotówkowych w planie kont Rewizora", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                    TmpLog = "  Analityki kas gotówkowych -- Błąd kopiowania" & NewLine(1) &
                        "  Kartoteki kas gotówkowych są podłączone pod plan kont Rewizora." & NewLine(1) &
                        "  W takiej sytuacji skopiowanie analityk nie jest możliwe." & NewLine(1) &
                        "  Przed kopiowaniem analityk należy odpiąć od" & NewLine(1) &
                        "  planu kont kartoteki kas gotówkowych we wszystkich latach obrotowych" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                    OK = False
                End If

                If OK = True Then
                    ' Cash desks match on ks_Symbol alone, compared exactly.
                    cmd = "UPDATE K SET ks_Analityka=KO.ks_Analityka FROM [" & PodmiotDst & "].dbo.dks_Kasa K INNER JOIN [" & PodmiotSrc & "].dbo.dks_Kasa KO ON (K.ks_Symbol=KO.ks_Symbol)"
                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                End If
            End If


            cmd = ""
            If opc_cpy_anal_wyb(4) = True Then
                TypOper = "Kopiowanie Analityk Rachunków Bankowych Podmiotu (Synchronizacja po numerze rachunku i identyfikatorze bazy danych rb_id)"
                OK = True

                If JestRew = True AndAlso sql_Select(myConn, True, cDane, "Select TOP 10 ko_id FROM [" & PodmiotDst & "].dbo.pk_PlanKont WHERE ko_IdKartoteki01 In (Select kw_id FROM dbo.pk_Kartoteka WHERE kw_IdZrodla=96)", "Błąd sprawdzania obecności kartotek rachunków bankowych podmiotu w planie kont Rewizora", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                    TmpLog = "  Analityki Rachunków Bankowych Podmiotu -- Błąd kopiowania" & NewLine(1) &
                        "  Kartoteki Rachunków Bankowych Podmiotu są podłączone pod plan kont Rewizora." & NewLine(1) &
                        "  W takiej sytuacji skopiowanie analityk nie jest możliwe." & NewLine(1) &
                        "  Przed kopiowaniem analityk należy odpiąć od" & NewLine(1) &
                        "  planu kont kartoteki rachunków bankowych podmiotu we wszystkich latach obrotowych" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                    OK = False
                End If

                If OK = True Then
                    ' A bank account must share rb_Id and have the same number once spaces and
                    ' hyphens are removed. Only destination rows with rb_TypObiektu=0 are updated.
                    cmd = "UPDATE K SET rb_Analityka=KO.rb_Analityka FROM [" & PodmiotDst & "].dbo.rb__RachBankowy K INNER JOIN [" & PodmiotSrc & "].dbo.rb__RachBankowy KO ON (K.rb_Id=KO.rb_Id AND REPLACE (REPLACE (K.rb_Numer,' ',''),'-','')=REPLACE (REPLACE (KO.rb_Numer,' ',''),'-','')) WHERE K.rb_TypObiektu=0"
                    mycmd.CommandText = cmd
                    mycmd.ExecuteNonQuery()

                    TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                End If
            End If

            cmd = ""
            If ch_cpy_Rew_AnalKh.Checked = True Then
                TypOper = "Kopiowanie Analityk Dostawców/Odbiorców (Kontrahentów)"
                OK = True


                ' Contractor analytics are refused when JestRew is set and pk_PlanKont uses
                ' kartoteki with source code 1 or 2.
                If JestRew = True AndAlso sql_Select(myConn, True, cDane, "SELECT TOP 10 ko_id FROM [" & PodmiotDst & "].dbo.pk_PlanKont WHERE ko_IdKartoteki01 In (Select kw_id FROM dbo.pk_Kartoteka WHERE kw_IdZrodla In (1,2))", "Błąd sprawdzania obecności kartotek Dostawców/Odbiorców (Kontrahentów) w planie kont Rewizora", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                    TmpLog = "  Analityki Dostawców/Odbiorców (Kontrahentów) -- Błąd kopiowania" & NewLine(1) &
                        "  Kartoteki Dostawców/Odbiorców (Kontrahentów) są podłączone pod plan kont Rewizora." & NewLine(1) &
                        "  W takiej sytuacji skopiowanie analityk nie jest możliwe." & NewLine(1) &
                        "  Przed kopiowaniem analityk należy odpiąć od" & NewLine(1) &
                        "  planu kont kartoteki Dostawców/Odbiorców (Kontrahentów) we wszystkich latach obrotowych" & NewLine(1)

                    bLog += TmpLog
                    LogResult(TmpLog)
                    OK = False
                End If

                If OK = True Then
                    ' Index 0 matches by kh_symbol and copies the two analytic numbers in two
                    ' UPDATEs. Any other index matches by the normalized adr_NIP of the address
                    ' with adr_TypAdresu=1.
                    If cmb_cpy_Rew_AnalKh.SelectedIndex = 0 Then
                        cmd = "UPDATE [" & PodmiotDst & "].dbo.kh__kontrahent SET kh_NrAnalitykaO=KO.kh_NrAnalitykaO FROM [" & PodmiotDst & "].dbo.kh__kontrahent K INNER JOIN [" & PodmiotSrc & "].dbo.kh__Kontrahent KO ON (K.kh_symbol=KO.kh_symbol)"
                        cmd += "UPDATE [" & PodmiotDst & "].dbo.kh__kontrahent SET kh_NrAnalitykaD=KO.kh_NrAnalitykaD FROM [" & PodmiotDst & "].dbo.kh__kontrahent K INNER JOIN [" & PodmiotSrc & "].dbo.kh__Kontrahent KO ON (K.kh_symbol=KO.kh_symbol)"
                    Else

                        'sprawdzam czy na docelowej bazie nie ma powielonych NIPów 
                        cmd = "SELECT " & StrTurUpITrim("REPLACE (REPLACE (ISNULL (AD.adr_NIP,''),'-',''),' ','')", False) & ", count (*) FROM [" & PodmiotDst & "].dbo.kh__kontrahent KD LEFT JOIN [" & PodmiotDst & "].dbo.adr__Ewid AD ON (AD.adr_idObiektu=KD.kh_id and AD.adr_TypAdresu=1) WHERE KD.kh_Jednorazowy=0 AND " & StrTurUpITrim("REPLACE (REPLACE (ISNULL (AD.adr_NIP,''),'-',''),' ','')", False) & "!='' "
                        ' This is the check for adr_NIP mode. It counts destination contractors
                        ' with kh_Jednorazowy=0 per normalized adr_NIP, limited to values that
                        ' some source contractor with an analytic number also has. Any group
                        ' larger than 1 would give several contractors the same number, so OK is
                        ' set to False.
                        cmd += " AND " & StrTurUpITrim("REPLACE (REPLACE (ISNULL (AD.adr_NIP,''),'-',''),' ','')", False) & " IN ( "
                        cmd += "   SELECT " & StrTurUpITrim("REPLACE (REPLACE (ISNULL (ASS.adr_NIP,''),'-',''),' ','')") & " FROM [" & PodmiotSrc & "].dbo.kh__kontrahent KS LEFT JOIN [" & PodmiotSrc & "].dbo.adr__Ewid ASS ON (ASS.adr_idObiektu=KS.kh_id and ASS.adr_TypAdresu=1) WHERE KS.kh_Jednorazowy=0 AND " & StrTurUpITrim("REPLACE (REPLACE (ISNULL (ASS.adr_NIP,''),'-',''),' ','')", False) & "!='' AND (LEN (ISNULL (KS.kh_NrAnalitykaD,''))>0 OR LEN (ISNULL (KS.kh_NrAnalitykaO,''))>0) ) " & NewLine(1)
                        cmd += "GROUP BY " & StrTurUpITrim("REPLACE (REPLACE (ISNULL (AD.adr_NIP,''),'-',''),' ','')") & " HAVING count (*)>1"

                        If sql_Select(myConn, True, cDane, cmd, "Błąd sprawdzania obecności kartotek kontrahentów z powielonym NIPem", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                            TmpLog = "  Analityki Dostawców/Odbiorców (Kontrahentów) -- Błąd kopiowania" & NewLine(1) &
                            "  W kartotekach Dostawców/Odbiorców (Kontrahentów) w bazie docelowej jest kilku kontrahentów z typ samym NIPem." & NewLine(1) &
                            "  W takiej sytuacji skopiowanie analityk nie jest możliwe. Kilku kontrahentów dostałoby tę samą analitykę." & NewLine(1) &
                            "Lista kontrahentów: " & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                            OK = False
                        Else 'nie ma powielonych NIPów 

                            ' Source contractors are grouped by adr_NIP with spaces and hyphens
                            ' removed, and each group yields the MAX of each analytic number, so
                            ' the two numbers can come from different source contractors with the
                            ' same adr_NIP. Destination contractors without a match keep their
                            ' numbers.
                            cmd = "UPDATE [" & PodmiotDst & "].dbo.kh__kontrahent SET kh_NrAnalitykaO=BB.OKkh_NrAnalitykaO, kh_NrAnalitykaD=BB.OKkh_NrAnalitykaD " & NewLine(1)
                            cmd += "FROM [" & PodmiotDst & "].dbo.kh__kontrahent K INNER JOIN [" & PodmiotDst & "].dbo.adr__Ewid A ON (K.kh_id=A.adr_idObiektu AND A.adr_TypAdresu=1 AND LEN(LTRIM (RTRIM (ISNULL (A.adr_NIP,''))))>0) " & NewLine(1)
                            cmd += "INNER JOIN (SELECT max (kh_id) as kh_id, replace (replace (adr_Nip,' ',''),'-','') as NIP, max (kh_NrAnalitykaO) as OKkh_NrAnalitykaO, max (kh_NrAnalitykaD) as OKkh_NrAnalitykaD " & NewLine(1)
                            cmd += "FROM [" & PodmiotSrc & "].dbo.kh__Kontrahent INNER JOIN [" & PodmiotSrc & "].dbo.adr__Ewid ON (kh_id=adr_idObiektu AND adr_TypAdresu=1 AND LEN(LTRIM (RTRIM (ISNULL (adr_NIP,''))))>0) " & NewLine(1)
                            cmd += "GROUP BY replace (replace (adr_Nip,' ',''),'-','')) as BB ON replace (replace (A.adr_Nip,' ',''),'-','')=BB.NIP" & NewLine(1)
                        End If
                    End If

                    ' The shared execute runs whichever script the mode built. When OK is False,
                    ' cmd holds the check query and nothing is executed.
                    If OK = True Then
                        mycmd.CommandText = cmd
                        mycmd.ExecuteNonQuery()

                        TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)
                    End If
                End If

            End If


            cmd = ""
            If ch_cpy_Grat_Tresci.Checked = True Then

                ' Document-text section for sl_GratTrescDok.
                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"sl_GratTrescDok"}, myTrans) = True Then

                    OK = True
                    ' Replace mode first checks whether destination employment contracts, CP
                    ' contracts, CP schedules or CP bills reference a text. Each hit adds its own
                    ' message, so several can appear, and any hit skips both the delete and the
                    ' copy.
                    If cmbM_cpy_GratTr_wyb.WybraneId = 1 Then

                        TypOper = "Kasowanie treści dokumentów Gratyfikanta"

                        If sql_Select(myConn, True, cDane, "SELECT TOP 10 up_Id FROM [" & PodmiotDst & "].dbo.plb_Umowa WHERE up_IdSzablonu IS NOT NULL", "Błąd sprawdzania obecności treści dokumentów w umowach o pracę", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                            TmpLog = "  Gratyfikant -- Treści dokumentów" & NewLine(1) &
                                "  W bazie danych są istniejące umowy o pracę, zawierające przypisane treści dokumentów." & NewLine(1) &
                                "  W takiej sytuacji skopiowanie treści dokumentów nie jest możliwe. Rozwarz opcję dopisywania." & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                            OK = False
                        End If

                        If sql_Select(myConn, True, cDane, "SELECT TOP 10 ucp_Id FROM [" & PodmiotDst & "].dbo.plb_UmowaCP WHERE ucp_IdSzablonuUmowy IS NOT NULL", "Błąd sprawdzania obecności treści dokumentów w umowach CP", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                            TmpLog = "  Gratyfikant -- Treści dokumentów" & NewLine(1) &
                                "  W bazie danych są istniejące umowy CP, zawierające przypisane treści dokumentów." & NewLine(1) &
                                "  W takiej sytuacji skopiowanie treści dokumentów nie jest możliwe. Rozwarz opcję dopisywania." & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                            OK = False
                        End If
                        If sql_Select(myConn, True, cDane, "SELECT TOP 10 uch_Id FROM [" & PodmiotDst & "].dbo.plb_UmowaCPHarmonogram WHERE uch_IdSzablonuWydruku IS NOT NULL", "Błąd sprawdzania obecności treści dokumentów w Harmonogramach umów CP", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                            TmpLog = "  Gratyfikant -- Treści dokumentów" & NewLine(1) &
                                "  W bazie danych są istniejące Harmonogramy umów CP, zawierające przypisane treści dokumentów." & NewLine(1) &
                                "  W takiej sytuacji skopiowanie treści dokumentów nie jest możliwe. Rozwarz opcję dopisywania." & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                            OK = False
                        End If

                        If sql_Select(myConn, True, cDane, "SELECT TOP 10 ru_Id FROM [" & PodmiotDst & "].dbo.plb_RachunekDoUmowyCP WHERE ru_IdTresciRachunku IS NOT NULL", "Błąd sprawdzania obecności treści dokumentów w Rachunkach do Umów CP", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                            TmpLog = "  Gratyfikant -- Treści dokumentów" & NewLine(1) &
                                "  W bazie danych są istniejące Rachunki do Umów CP, zawierające przypisane treści dokumentów." & NewLine(1) &
                                "  W takiej sytuacji skopiowanie treści dokumentów nie jest możliwe. Rozwarz opcję dopisywania." & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                            OK = False
                        End If

                        If OK = True Then
                            ' The constraints of plb_UmowaCP_Parametry_Zestaw are switched off
                            ' around the delete and back on in the same batch, without rechecking
                            ' stored rows.
                            cmd = "ALTER TABLE [" & PodmiotDst & "].dbo.plb_UmowaCP_Parametry_Zestaw NOCHECK CONSTRAINT ALL; DELETE FROM [" & PodmiotDst & "].dbo.sl_GratTrescDok; ALTER TABLE [" & PodmiotDst & "].dbo.plb_UmowaCP_Parametry_Zestaw CHECK CONSTRAINT ALL" & NewLine(1)
                            mycmd.CommandText = cmd
                            mycmd.ExecuteNonQuery()

                            TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                        End If
                    End If

                    TypOper = "Kopiowanie treści dokumentów Gratyfikanta"

                    ' In append mode OK stays True, because the reference checks above apply only
                    ' to replace mode.
                    If OK = True Then
                        ListaTabel.Add("sl_GratTrescDok")

                        If cmbM_cpy_GratTr_wyb.WybraneId = 1 Then
                            ' Replace mode copies the selected texts and keeps their td_id values.
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.sl_GratTrescDok SELECT * FROM [" & PodmiotSrc & "].dbo.sl_GratTrescDok " & IIf(opc_cpy_GratTr.IsDowolneChecked = False AndAlso opc_cpy_GratTr.ZaznaczoneID.Length > 0, " WHERE td_id IN (" & opc_cpy_GratTr.ZaznaczoneIdSQLStr & ")", "") & NewLine(1)

                            mycmd.CommandText = cmd
                            mycmd.ExecuteNonQuery()

                            TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                        Else
                            ' Append mode hands the work to DopiszTresciDokumentow, which returns
                            ' the log text for this step.
                            TmpLog = DopiszTresciDokumentow(myConn, mycmd, PodmiotSrc, PodmiotDst, TypOper, myTrans)
                        End If
                        bLog += TmpLog
                        LogResult(TmpLog)

                    End If
                Else
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                    OK = False
                End If
            End If


            cmd = ""
            If ch_cpy_Grat_SkladPlac.Checked = True Then
                OK = True

                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"plb_SzablonZPSkladnik", "plb_SkladnikAbsencja", "plb_SkladnikDefinicjaKlocek", "plb_SkladnikDefinicja", "plb_Skladnik"}, myTrans) = True Then

                    ' Replace mode first checks that no employment contract, contract set or
                    ' payment uses components. Any hit sets OK False and skips both the delete and
                    ' the copy.
                    If cmbM_cpt_GratSkl_wyp.WybraneId = 1 Then
                        TypOper = "Kasowanie Składników Płacowych Gratyfikanta"
                        If sql_Select(myConn, True, cDane, "SELECT TOP 10 ups_id FROM [" & PodmiotDst & "].dbo.plb_UmowaSkladnik", "Błąd sprawdzania obecności składników płacowych w umowach o pracę", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                            TmpLog = "  Gratyfikant -- Składniki płacowe" & NewLine(1) &
                                "  W bazie danych są istniejące umowy o pracę, zawierające składniki płacowe." & NewLine(1) &
                                "  W takiej sytuacji skopiowanie składników płacowych nie jest możliwe. Rozwarz opcję dopisywania." & NewLine(1)

                            bLog += TmpLog
                            LogResult(TmpLog)
                            OK = False
                        End If

                        If sql_Select(myConn, True, cDane, "SELECT TOP 10 upzs_Id FROM [" & PodmiotDst & "].dbo.plb_UmowaZestawSkladnik", "Błąd sprawdzania obecności składników płacowych w zestawach umów o pracę", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                            TmpLog = "  Gratyfikant -- Składniki płacowe" & NewLine(1) &
                                "  W bazie danych są istniejące umowy o pracę, zawierające składniki płacowe." & NewLine(1) &
                                "  W takiej sytuacji skopiowanie składników płacowych nie jest możliwe. Rozwarz opcję dopisywania." & NewLine(1)

                            bLog += TmpLog
                            LogResult(TmpLog)
                            OK = False
                        End If

                        If sql_Select(myConn, True, cDane, "SELECT TOP 10 wyps_Id FROM [" & PodmiotDst & "].dbo.plb_WyplataSkladnik", "Błąd sprawdzania obecności składników płacowych w wypłatach", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                            TmpLog = "  Gratyfikant -- Składniki płacowe" & NewLine(1) &
                                "  W bazie danych są istniejące wypłaty, zawierające składniki płacowe." & NewLine(1) &
                                "  W takiej sytuacji skopiowanie składników płacowych nie jest możliwe. Rozwarz opcję dopisywania." & NewLine(1)

                            bLog += TmpLog
                            LogResult(TmpLog)
                            OK = False
                        End If

                        If OK = True Then
                            ' plb_SzablonZPSkladnik is emptied together with the components, but
                            ' only the four component tables are refilled below. That table is
                            ' refilled by the pay-set section when that section is also selected.
                            cmd = "DELETE [" & PodmiotDst & "].dbo.plb_SzablonZPSkladnik" & NewLine(1)
                            cmd += "DELETE [" & PodmiotDst & "].dbo.plb_SkladnikAbsencja" & NewLine(1)
                            cmd += "DELETE [" & PodmiotDst & "].dbo.plb_SkladnikDefinicjaKlocek" & NewLine(1)
                            cmd += "DELETE [" & PodmiotDst & "].dbo.plb_SkladnikDefinicja" & NewLine(1)
                            cmd += "DELETE [" & PodmiotDst & "].dbo.plb_Skladnik" & NewLine(1)

                            mycmd.CommandText = cmd
                            mycmd.ExecuteNonQuery()

                            TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                            bLog += TmpLog
                            LogResult(TmpLog)
                        End If

                    End If

                    If OK = True Then
                        TypOper = "Kopiowanie Składników Płacowych Gratyfikanta"
                        ' Only the four component tables are registered for ins_ident here.
                        ListaTabel.AddRange({"plb_Skladnik", "plb_SkladnikAbsencja", "plb_SkladnikDefinicja", "plb_SkladnikDefinicjaKlocek"})


                        If cmbM_cpt_GratSkl_wyp.WybraneId = 1 Then
                            ' The inserts run in the order plb_Skladnik, plb_SkladnikAbsencja,
                            ' plb_SkladnikDefinicja, plb_SkladnikDefinicjaKlocek. Each uses SELECT
                            ' * and keeps the source ids.
                            cmd = "INSERT INTO [" & PodmiotDst & "].dbo.plb_Skladnik SELECT * FROM [" & PodmiotSrc & "].dbo.plb_Skladnik" & NewLine(1)
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.plb_SkladnikAbsencja SELECT * FROM [" & PodmiotSrc & "].dbo.plb_SkladnikAbsencja" & NewLine(1)
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.plb_SkladnikDefinicja SELECT * FROM [" & PodmiotSrc & "].dbo.plb_SkladnikDefinicja" & NewLine(1)
                            cmd += "INSERT INTO [" & PodmiotDst & "].dbo.plb_SkladnikDefinicjaKlocek SELECT * FROM [" & PodmiotSrc & "].dbo.plb_SkladnikDefinicjaKlocek" & NewLine(1)

                            mycmd.CommandText = cmd
                            mycmd.ExecuteNonQuery()

                            TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                        Else
                            ' Append mode hands the work to DopiszSkladnikiPlacowe, which returns
                            ' the log text.
                            TmpLog = DopiszSkladnikiPlacowe(myConn, mycmd, PodmiotSrc, PodmiotDst, TypOper, myTrans)
                        End If

                        bLog += TmpLog
                        LogResult(TmpLog)
                    End If

                Else
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)
                End If
            End If

            cmd = ""
            If ch_cpy_Grat_ZestPlac.Checked = True Then

                ' Pay sets and numbering formats have a replace mode only. Every refusal below
                ' sets OK False and skips the whole section.
                TypOper = "Kopiowanie Zestawów Płacowych/Formatów Numeracji Gratyfikanta"
                OK = True
                If SprawdzBazyTabele(myConn, PodmiotDst, PodmiotSrc, {"plb_SzablonZPSkladnik", "plb_SzablonZP", "plb_SzablonLP", "sl_FormatNumeracjiElement"}, myTrans) = True Then

                    ' This uses the same plb_Umowa template check as the document-text section,
                    ' but here it blocks the whole section whatever mode is chosen.
                    If sql_Select(myConn, True, cDane, "SELECT TOP 10 up_Id FROM [" & PodmiotDst & "].dbo.plb_Umowa WHERE up_IdSzablonu IS NOT NULL", "Błąd sprawdzania obecności treści dokumentów w umowach o pracę", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                        TmpLog = "  Gratyfikant -- Treści dokumentów" & NewLine(1) &
                            "  W bazie danych są istniejące umowy o pracę, zawierające przypisane treści dokumentów." & NewLine(1) &
                            "  W takiej sytuacji skopiowanie treści dokumentów nie jest możliwe." & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)
                        OK = False
                    End If

                    ' Ambiguity check on pay-list templates, grouped by slp_Id, built the same way
                    ' as for assets.
                    cmd = "SELECT COUNT (*) FROM [" & PodmiotSrc & "].dbo.plb_SzablonLP LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON slp_IdKategorii=KS.kat_id LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " GROUP by slp_Id HAVING count (*)>1"
                    If sql_Select(myConn, True, cDane, cmd, "Błąd sprawdzania obecności kategorii szablonów list płac", myTrans) = True AndAlso cDane.Rows.Count > 0 Then
                        TmpLog = "  Szablony List Płac -- Błąd kopiowania" & NewLine(1) &
                        "    W bazie danych istnieją 2 lub więcej kategorii o tej samej nazwie, które są przypisane do szablonu listy płac." & NewLine(1) &
                        "    Nie jest możliwe jednoznaczne ustalenie koniecznej kategorii. W takiej sytuacji skopiowanie szablonów list płac nie jest możliwe. Proszę skasować/zmienić nazwę jedną z kategorii." & NewLine(1)
                        TmpLog += ListaPowtorzonychKategorii(myConn, cmd, "KS.kat_nazwa", myTrans)
                        bLog += TmpLog
                        LogResult(TmpLog)
                        OK = False
                    End If

                    If OK = True Then
                        ListaTabel.AddRange({"plb_SzablonZPSkladnik", "plb_SzablonZP", "plb_SzablonLP", "sl_FormatNumeracjiElement"})
                        ' The four tables are emptied before sl_FormatNumeracji is synchronized,
                        ' so no element rows are left pointing at formats that the synchronization
                        ' may delete.
                        cmd = "DELETE FROM [" & PodmiotDst & "].dbo.plb_SzablonZPSkladnik" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.plb_SzablonZP" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.plb_SzablonLP" & NewLine(1)
                        cmd += "DELETE FROM [" & PodmiotDst & "].dbo.sl_FormatNumeracjiElement" & NewLine(1)

                        mycmd.CommandText = cmd
                        mycmd.ExecuteNonQuery()


                        ' sl_FormatNumeracji is synchronized like the VAT registers. All columns
                        ' are updated for shared fn_Id values, missing ones are inserted, and
                        ' destination-only ones are deleted with errors ignored.
                        If sql_Select(myConn, True, cDane, "SELECT * FROM [" & PodmiotDst & "].dbo.sl_FormatNumeracji WHERE 1=0", "Błąd odczytu Formatów Numeracji", myTrans) = True Then
                            cmd = "UPDATE [" & PodmiotDst & "].dbo.sl_FormatNumeracji SET "
                            TmpSql = ""

                            For Each row As DataColumn In cDane.Columns
                                TmpSql += IIf(String.IsNullOrEmpty(TmpSql) = True, "", ",") & row.ColumnName & "=SR." & row.ColumnName
                            Next

                            cmd += TmpSql & " " & NewLine(1) & "  FROM [" & PodmiotDst & "].dbo.sl_FormatNumeracji DR INNER JOIN [" & PodmiotSrc & "].dbo.sl_FormatNumeracji SR ON DR.fn_Id=SR.fn_Id"
                            mycmd.CommandText = cmd : mycmd.ExecuteNonQuery()
                        End If

                        cmd = "INSERT INTO [" & PodmiotDst & "].dbo.sl_FormatNumeracji " &
                            "SELECT * FROM [" & PodmiotSrc & "].dbo.sl_FormatNumeracji WHERE fn_Id NOT IN (SELECT fn_Id FROM [" & PodmiotDst & "].dbo.sl_FormatNumeracji)"
                        mycmd.CommandText = cmd
                        mycmd.ExecuteNonQuery()

                        cmd = "SELECT SR.fn_Id FROM [" & PodmiotDst & "].dbo.sl_FormatNumeracji SR WHERE SR.fn_Id NOT IN (SELECT fn_Id FROM [" & PodmiotSrc & "].dbo.sl_FormatNumeracji)" & NewLine(1)
                        If sql_Select(myConn, True, cDane, cmd, "Błąd odczytu zbędnych Rejestrów VAT", myTrans) = True Then
                            For Each row As DataRow In cDane.Rows
                                Try
                                    cmd = "DELETE FROM [" & PodmiotDst & "].dbo.sl_FormatNumeracji WHERE fn_Id=" & row("fn_Id").ToString

                                    mycmd.CommandText = cmd
                                    mycmd.ExecuteNonQuery()
                                Catch ex As Exception
                                End Try
                            Next
                        End If

                        ' Column list read from the destination, so that slp_IdKategorii can be
                        ' swapped for the category id matched by name.
                        StrPoleSql = sql_ListaPolDoSQLaDB(myConn, "plb_SzablonLP", PodmiotDst, "dbo", myTrans, False)
                        ' Format elements are copied only for formats that exist in the
                        ' destination after the synchronization.
                        cmd = "INSERT INTO [" & PodmiotDst & "].dbo.sl_FormatNumeracjiElement " &
                            "SELECT * FROM [" & PodmiotSrc & "].dbo.sl_FormatNumeracjiElement WHERE fne_IdFormatu IN (SELECT fn_id FROM [" & PodmiotDst & "].dbo.sl_FormatNumeracji)" & NewLine(1)
                        ' Pay-list templates keep their ids and receive destination category ids
                        ' by name. Unmatched categories become NULL.
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.plb_SzablonLP (" & StrPoleSql & ") SELECT " & StrPoleSql.Replace("slp_IdKategorii", "KD.kat_Id") & " FROM [" & PodmiotSrc & "].dbo.plb_SzablonLP LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON slp_IdKategorii=KS.kat_id LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON " & StrTurUpITrim("KS.kat_Nazwa") & "=" & StrTurUpITrim("KD.kat_Nazwa") & " " & NewLine(1)

                        ' plb_SzablonZP and plb_SzablonZPSkladnik are copied in full with SELECT
                        ' *.
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.plb_SzablonZP SELECT * FROM [" & PodmiotSrc & "].dbo.plb_SzablonZP" & NewLine(1)
                        cmd += "INSERT INTO [" & PodmiotDst & "].dbo.plb_SzablonZPSkladnik SELECT * FROM [" & PodmiotSrc & "].dbo.plb_SzablonZPSkladnik" & NewLine(1)

                        mycmd.CommandText = cmd
                        mycmd.ExecuteNonQuery()

                        TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                        bLog += TmpLog
                        LogResult(TmpLog)
                    End If

                Else
                    TmpLog = "   " & TypOper + "....Błąd..Bazy mają różne tabele" & NewLine(1)
                    bLog += TmpLog
                    LogResult(TmpLog)

                End If


            End If

            cmd = ""

            ' vbNewLine puts an empty line before this step in the log.
            TypOper = vbNewLine + "Aktualizacji tabeli ins_ident"

            ' AktualizacjaInsIdent receives every table name collected in ListaTabel. A False
            ' result is logged as BŁĄD but does not stop the Commit.
            If AktualizacjaInsIdent(myConn, myTrans, PodmiotDst, ListaTabel) = True Then
                TmpLog = "   " & TypOper + "....OK" & NewLine(1)
                bLog += TmpLog
                LogResult(TmpLog)
            Else
                TmpLog = "   " & TypOper + "....BŁĄD" & NewLine(1)
                bLog += TmpLog
                LogResult(TmpLog)

            End If


            ' The Commit is reached only if no section threw. Sections that only set OK to False
            ' or logged errors still commit whatever the other sections did.
            myTrans.Commit()

        Catch ex As Exception
            ' The message includes TypOper, so it names the last section name that was set before
            ' the failure.
            TmpLog = NewLine(1) + "Błąd kopiowania danych !!!!" & NewLine(1) &
                TypOper & " Opis błędu: " & ex.Message & NewLine(1) & NewLine(1) &
                " Przerwano dalsze operacje kopiowania dla tego podmiotu. Wszystkie zmiany zostaną cofnięte" & NewLine(1)
            bLog += TmpLog
            LogResult(TmpLog)

            ' myTrans is Nothing only when BeginTransaction itself failed. In every other case all
            ' work for this company is rolled back.
            If Not myTrans Is Nothing Then myTrans.Rollback()
        End Try
        ' The command is disposed on both paths. The connection stays open for the caller.
        mycmd.Dispose()

        ' Returns the full log, with the error block appended when the run was rolled back.
        cpy_kopiuj_dane = bLog

    End Function

End Class
