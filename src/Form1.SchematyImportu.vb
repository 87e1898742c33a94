' Copies import schemes (im_SchematImportu) and their child rows from one database to another by
' building a single T-SQL batch and running it once. An outer cursor walks the chosen source
' schemes. For each one, the batch gets a new identifier from spIdentyfikator in the destination,
' inserts the header, and then loops over each child table in turn, attaching the copies to the
' new header id. ExtTbl decides which optional child tables are added. The
' ch_cpy_Rew_SchemImpSynch checkbox adds UPDATEs that re-point category, label, warehouse,
' cash-desk and bank-account references to destination rows with matching names or symbols.
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds and executes the whole copy batch and returns a status line of three spaces,
    ''' operacja, "....OK" and NewLine(1). The batch runs through sqlda1, so the caller must hand in
    ''' a command whose connection and transaction are already set. Here only CommandText is
    ''' assigned. If ExecuteNonQuery throws, no status line is returned and the exception reaches
    ''' the caller. ExtTbl is compared only with 0, 1 and 2, so any value of 3 or more behaves like
    ''' 3.
    ''' </summary>
    Private Function DopiszSchematyImportu(ByVal mySQLConn As SqlClient.SqlConnection, ByRef sqlda1 As SqlClient.SqlCommand, ByVal PodmiotSrc As String _
                                , ByVal PodmiotDst As String, ByVal operacja As String, ByVal ExtTbl As Byte, ByVal trans As SqlClient.SqlTransaction) As String
        Dim sql_SchematImportu As String, sql_SchematImportuKwotyUzytkownika As String, sql_SchematImportuPozDekretu As String, sql_SchematImportuAnalitykiKP As String, sql_SchematImportuZPiK As String, sql_SchematImportuPozycjaRach As String, sql_SchematImportuTypTransakcji As String
        Dim sql_SchematImportuOpisy As String, sql_SchematImportuEtykiety As String, sql_SchematImportuOznaczeniaJpkVat As String, sql_SchematImportuKategoria As String, sql_SchematImportuRodzajFaktury As String
        Dim sqlstr As String

        ' Database names go inside square brackets in the generated SQL, so each closing bracket
        ' is doubled to keep it part of the name. For example, a]b becomes [a]]b].
        PodmiotSrc = Replace(PodmiotSrc, "]", "]]")
        PodmiotDst = Replace(PodmiotDst, "]", "]]")

        ' The column lists are read before any SQL is assembled and are used twice: once as the
        ' INSERT target list and once, with the key columns cut out, as the SELECT list. Both come
        ' from the same string, so the column order lines up position by position.
        sql_SchematImportu = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportu", trans)
        sql_SchematImportuKwotyUzytkownika = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuKwotyUzytkownika", trans)
        sql_SchematImportuPozDekretu = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuPozDekretu", trans)
        sql_SchematImportuAnalitykiKP = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuAnalitykiKP", trans)
        sql_SchematImportuZPiK = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuZPiK", trans)
        sql_SchematImportuPozycjaRach = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuPozycjaRach", trans)
        ' ExtTbl works as a level. At 1 it adds TypTransakcji and Opisy. At 2 it also adds
        ' Kategoria, OznaczeniaJpkVat and RodzajFaktury. At 3 it also adds Etykiety. Tables below
        ' the chosen level get an empty list, and the IsNullOrEmpty checks further down then skip
        ' them.
        If ExtTbl > 1 Then
            '------------ dla wybranych 
            sql_SchematImportuKategoria = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuKategoria", trans)
            sql_SchematImportuOznaczeniaJpkVat = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuOznaczeniaJpkVat", trans)
            sql_SchematImportuRodzajFaktury = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuRodzajFaktury", trans)
        Else : sql_SchematImportuKategoria = "" : sql_SchematImportuOznaczeniaJpkVat = "" : sql_SchematImportuRodzajFaktury = ""
        End If
        If ExtTbl > 0 Then
            sql_SchematImportuTypTransakcji = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuTypTransakcji", trans)
            '------------ dla wybranych 
            sql_SchematImportuOpisy = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuOpisy", trans)
        Else : sql_SchematImportuTypTransakcji = "" : sql_SchematImportuOpisy = ""
        End If
        'oddzielne - też wybiórczo
        If ExtTbl > 2 Then
            sql_SchematImportuEtykiety = sql_ListaPolDoSQLa(mySQLConn, "im_SchematImportuEtykiety", trans)
        Else : sql_SchematImportuEtykiety = ""
        End If

        ' @P1 holds the source scheme id and @PN the new destination id. @PP1/@PPN hold the same
        ' pair for first-level child rows, and @SPA1/@SPAN hold it for analytics rows under a
        ' decree position. The @PN > 0 guard on each level works because each new id is reset to
        ' NULL before spIdentyfikator fills it.
        sqlstr = "DECLARE @P1 int, @PN Int, @PP1 Int, @PPN Int, @SPA1 Int, @SPAN Int;" & NewLine(1)
        ' The STATIC cursor reads its id list from a snapshot taken when it opens. Rows inserted
        ' later in the batch therefore never join the walk, even when source and destination are
        ' the same database.
        sqlstr = sqlstr & "DECLARE cur_Schem CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT si_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportu "
        ' The selection filter applies only when IsDowolneChecked() is false and ZaznaczoneID is
        ' non-empty. In every other case, all source schemes are copied.
        If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
            sqlstr = sqlstr & " WHERE si_Id IN (" & opc_cpy_SchIm.ZaznaczoneIdSQLStr & ")"
        End If
        sqlstr = sqlstr & NewLine(1)
        sqlstr = sqlstr & "OPEN cur_Schem " & NewLine(1)
        sqlstr = sqlstr & "FETCH NEXT FROM cur_Schem INTO @P1 " & NewLine(1)
        sqlstr = sqlstr & "WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        sqlstr = sqlstr & "BEGIN " & NewLine(1)
        ' When spIdentyfikator does not return a positive id, the whole scheme is skipped, with no
        ' header, no children and no sync. The BEGIN opened here is closed by the END appended at
        ' the end of the method, so everything appended in between runs once per copied scheme.
        sqlstr = sqlstr & "  SET @PN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportu', 1, @PN output " & NewLine(1)
        sqlstr = sqlstr & "  IF (@PN>0) " & NewLine(1)
        sqlstr = sqlstr & "  BEGIN" & NewLine(1)
        ' The source si_Id is swapped for the new one by turning "si_Id," into ",". For example,
        ' "si_Id,si_Nazwa,si_Typ" becomes ",si_Nazwa,si_Typ", giving "SELECT @PN as
        ' si_Id,si_Nazwa,si_Typ". This only works if si_Id is the first column of the list.
        sqlstr = sqlstr & "   INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportu (" & sql_SchematImportu & ") SELECT @PN as si_Id" & sql_SchematImportu.Replace("si_Id,", ",") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportu WHERE si_Id=@P1 " & NewLine(1)

        ' Decree positions of the current scheme are copied one by one because each needs its own
        ' new id (@PPN). That id is needed later for the UPDATE and for the analytics rows that
        ' hang under the position.
        sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sid_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuPozDekretu WHERE sid_IdSchematImportu=@P1 " & NewLine(1)
        sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
        sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
        sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        sqlstr = sqlstr & "   BEGIN " & NewLine(1)
        sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuPozDekretu', 1, @PPN output " & NewLine(1)
        sqlstr = sqlstr & "     IF (@PPN>0)" & NewLine(1)
        sqlstr = sqlstr & "     BEGIN" & NewLine(1)
        ' Here both leading key columns are removed without their trailing comma. For example,
        ' "sid_Id,sid_IdSchematImportu,sid_Konto" leaves ",sid_Konto", and the new position id and
        ' new parent id are put in their place. The two keys must come first, in this order. The
        ' same pattern is used for every child table below.
        sqlstr = sqlstr & "        INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuPozDekretu (" & sql_SchematImportuPozDekretu & ") SELECT @PPN as sid_Id,@PN as sid_IdSchematImportu" & sql_SchematImportuPozDekretu.Replace("sid_Id,sid_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuPozDekretu WHERE sid_Id=@PP1 " & NewLine(1)


        ' This UPDATE must come after the INSERT because it joins on SD.sid_Id=@PPN. Category
        ' names are compared after removing spaces, hyphens and dots and converting to upper case.
        ' For example, "Usługi - obce." and "USLUGI OBCE" differ only by the accented letter. When
        ' no destination name matches, the LEFT JOIN gives NULL and the column is set to NULL.
        ' When several names match, the row written is not determined.
        If ch_cpy_Rew_SchemImpSynch.Checked Then
            'nie mam kategorii od Słowników - robię to ręcznie 
            sqlstr = sqlstr & "   UPDATE SD SET sid_IdKategoriiPozycji=KD.kat_id" & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportuPozDekretu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportuPozDekretu SS ON (SS.sid_Id=@PP1 AND SD.sid_Id=@PPN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.sid_IdKategoriiPozycji=KS.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.sid_IdKategoriiPozycji IS NOT NULL " & NewLine(1)
        End If

        ' Analytics rows belong to a decree position, not directly to the scheme. Their cursor is
        ' therefore nested inside the position's IF block and fed @PP1, and each copy gets @PPN as
        ' its parent.
        sqlstr = sqlstr & "        DECLARE cur_AA CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT akp_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuAnalitykiKP WHERE akp_IdPozycjiSI=@PP1 " & NewLine(1)
        sqlstr = sqlstr & "        OPEN cur_AA " & NewLine(1)
        sqlstr = sqlstr & "        FETCH NEXT FROM cur_AA INTO @SPA1 " & NewLine(1)
        sqlstr = sqlstr & "        WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        sqlstr = sqlstr & "        BEGIN " & NewLine(1)
        sqlstr = sqlstr & "          SET @SPAN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuAnalitykiKP', 1, @SPAN output " & NewLine(1)
        sqlstr = sqlstr & "          IF (@SPAN>0) " & NewLine(1)
        sqlstr = sqlstr & "          BEGIN " & NewLine(1)
        sqlstr = sqlstr & "           INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuAnalitykiKP (" & sql_SchematImportuAnalitykiKP & ") SELECT @SPAN as akp_Id,@PPN as akp_IdPozycjiSI" & sql_SchematImportuAnalitykiKP.Replace("akp_Id,akp_IdPozycjiSI", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuAnalitykiKP WHERE akp_Id=@SPA1 " & NewLine(1)
        sqlstr = sqlstr & "          END " & NewLine(1)
        sqlstr = sqlstr & "          FETCH NEXT FROM cur_AA INTO @SPA1 " & NewLine(1)
        sqlstr = sqlstr & "        END" & NewLine(1)
        ' The analytics cursor is closed and deallocated inside each position iteration. The next
        ' position then declares cur_AA again under the same name, which would fail if the old
        ' cursor still existed.
        sqlstr = sqlstr & "        CLOSE cur_AA ; DEALLOCATE cur_AA" & NewLine(1)

        sqlstr = sqlstr & "     END" & NewLine(1)
        sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
        sqlstr = sqlstr & "   END " & NewLine(1)
        ' Freeing cur_Poz here is required because the next child table declares a cursor with the
        ' same name.
        sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)

        'KpwUzyt
        sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT kus_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuKwotyUzytkownika WHERE kus_IdSchematImportu=@P1 " & NewLine(1)
        sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
        sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
        sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        sqlstr = sqlstr & "   BEGIN " & NewLine(1)
        sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuKwotyUzytkownika', 1, @PPN output " & NewLine(1)
        sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
        sqlstr = sqlstr & "     BEGIN " & NewLine(1)
        sqlstr = sqlstr & "       INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuKwotyUzytkownika (" & sql_SchematImportuKwotyUzytkownika & ") SELECT @PPN as kus_Id,@PN as kus_IdSchematImportu" & sql_SchematImportuKwotyUzytkownika.Replace("kus_Id,kus_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuKwotyUzytkownika WHERE kus_Id=@PP1 " & NewLine(1)
        sqlstr = sqlstr & "     END " & NewLine(1)
        sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
        sqlstr = sqlstr & "   END " & NewLine(1)
        sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)


        ' An empty column list makes the whole ZPiK loop drop out of the batch, so no SQL refers
        ' to that table.
        If Not String.IsNullOrEmpty(sql_SchematImportuZPiK) Then

            sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sipk_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuZPiK WHERE sipk_IdSchematImportu=@P1 " & NewLine(1)
            sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
            sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
            sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
            sqlstr = sqlstr & "   BEGIN " & NewLine(1)
            sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuZPiK', 1, @PPN output " & NewLine(1)
            sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
            sqlstr = sqlstr & "     BEGIN " & NewLine(1)
            sqlstr = sqlstr & "       INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuZPiK (" & sql_SchematImportuZPiK & ") SELECT @PPN as sipk_Id,@PN as sipk_IdSchematImportu" & sql_SchematImportuZPiK.Replace("sipk_Id,sipk_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuZPiK WHERE sipk_Id=@PP1 " & NewLine(1)
            sqlstr = sqlstr & "     END " & NewLine(1)
            sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
            sqlstr = sqlstr & "   END " & NewLine(1)

            sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)

        End If

        ' Bank-account position rows follow the same guarded pattern, so an empty column list
        ' leaves the table out.
        If Not String.IsNullOrEmpty(sql_SchematImportuPozycjaRach) Then

            sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sir_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuPozycjaRach WHERE sir_IdSchematImportu=@P1 " & NewLine(1)
            sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
            sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
            sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
            sqlstr = sqlstr & "   BEGIN " & NewLine(1)
            sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuPozycjaRach', 1, @PPN output " & NewLine(1)
            sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
            sqlstr = sqlstr & "     BEGIN " & NewLine(1)
            sqlstr = sqlstr & "      INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuPozycjaRach (" & sql_SchematImportuPozycjaRach & ") SELECT @PPN as sir_Id,@PN as sir_IdSchematImportu" & sql_SchematImportuPozycjaRach.Replace("sir_Id,sir_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuPozycjaRach WHERE sir_Id=@PP1 " & NewLine(1)
            sqlstr = sqlstr & "     END " & NewLine(1)
            sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
            sqlstr = sqlstr & "   END " & NewLine(1)

            sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)

        End If


        ' The inner IsNullOrEmpty checks still matter at this level, because a table whose column
        ' list comes back empty is left out on its own.
        If ExtTbl > 0 Then
            If Not String.IsNullOrEmpty(sql_SchematImportuTypTransakcji) Then
                sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sit_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuTypTransakcji WHERE sit_IdSchematImportu=@P1 " & NewLine(1)
                sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
                sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                sqlstr = sqlstr & "   BEGIN " & NewLine(1)
                sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuTypTransakcji', 1, @PPN output " & NewLine(1)
                sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
                sqlstr = sqlstr & "     BEGIN " & NewLine(1)
                sqlstr = sqlstr & "      INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuTypTransakcji (" & sql_SchematImportuTypTransakcji & ") SELECT @PPN as sit_Id,@PN as sit_IdSchematImportu" & sql_SchematImportuTypTransakcji.Replace("sit_Id,sit_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuTypTransakcji WHERE sit_Id=@PP1 " & NewLine(1)
                sqlstr = sqlstr & "     END " & NewLine(1)
                sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   END " & NewLine(1)
                sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)
            End If

            If Not String.IsNullOrEmpty(sql_SchematImportuOpisy) Then
                sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sio_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuOpisy WHERE sio_IdSchematu=@P1 " & NewLine(1)
                sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
                sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                sqlstr = sqlstr & "   BEGIN " & NewLine(1)
                sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuOpisy', 1, @PPN output " & NewLine(1)
                sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
                sqlstr = sqlstr & "     BEGIN " & NewLine(1)
                sqlstr = sqlstr & "      INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuOpisy (" & sql_SchematImportuOpisy & ") SELECT @PPN as sio_Id,@PN as sio_IdSchematu" & sql_SchematImportuOpisy.Replace("sio_Id,sio_IdSchematu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuOpisy WHERE sio_Id=@PP1 " & NewLine(1)
                sqlstr = sqlstr & "     END " & NewLine(1)
                sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   END " & NewLine(1)
                sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)
            End If

        End If

        ' Level 2 adds three more child tables. It also ends with a whole-table UPDATE on the
        ' destination scheme table.
        If ExtTbl > 1 Then
            If Not String.IsNullOrEmpty(sql_SchematImportuOznaczeniaJpkVat) Then
                sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sijv_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuOznaczeniaJpkVat WHERE sijv_IdSchematImportu=@P1 " & NewLine(1)
                sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
                sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                sqlstr = sqlstr & "   BEGIN " & NewLine(1)
                sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuOznaczeniaJpkVat', 1, @PPN output " & NewLine(1)
                sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
                sqlstr = sqlstr & "     BEGIN " & NewLine(1)
                sqlstr = sqlstr & "      INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuOznaczeniaJpkVat (" & sql_SchematImportuOznaczeniaJpkVat & ") SELECT @PPN as sijv_Id,@PN as sijv_IdSchematImportu" & sql_SchematImportuOznaczeniaJpkVat.Replace("sijv_Id,sijv_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuOznaczeniaJpkVat WHERE sijv_Id=@PP1 " & NewLine(1)
                sqlstr = sqlstr & "     END " & NewLine(1)
                sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   END " & NewLine(1)
                sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)
            End If

            If Not String.IsNullOrEmpty(sql_SchematImportuKategoria) Then
                sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sik_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuKategoria WHERE sik_IdSchematImportu=@P1 " & NewLine(1)
                sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
                sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                sqlstr = sqlstr & "   BEGIN " & NewLine(1)
                sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuKategoria', 1, @PPN output " & NewLine(1)
                sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
                sqlstr = sqlstr & "     BEGIN " & NewLine(1)
                sqlstr = sqlstr & "      INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuKategoria (" & sql_SchematImportuKategoria & ") SELECT @PPN as sik_Id,@PN as sik_IdSchematImportu" & sql_SchematImportuKategoria.Replace("sik_Id,sik_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuKategoria WHERE sik_Id=@PP1 " & NewLine(1)
                ' This UPDATE sits inside the IF @PPN>0 block, right after the INSERT it corrects.
                ' It re-points sik_IdKategorii by the same normalized-name match used for decree
                ' positions.
                If ch_cpy_Rew_SchemImpSynch.Checked Then
                    'nie mam kategorii od Słowników - robię to ręcznie 
                    sqlstr = sqlstr & "UPDATE SD SET sik_IdKategorii=KD.kat_id " & NewLine(1)
                    sqlstr = sqlstr & "FROM [" & PodmiotDst & "].dbo.im_SchematImportuKategoria SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportuKategoria SS ON (SS.sik_Id=@PP1 AND SD.sik_Id=@PPN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.sik_IdKategorii=KS.kat_id " & NewLine(1)
                    sqlstr = sqlstr & "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.sik_IdKategorii IS NOT NULL " & NewLine(1)
                End If
                sqlstr = sqlstr & "     END " & NewLine(1)
                sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   END " & NewLine(1)
                sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)
            End If

            If Not String.IsNullOrEmpty(sql_SchematImportuRodzajFaktury) Then
                sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sirf_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuRodzajFaktury WHERE sirf_IdSchematImportu=@P1 " & NewLine(1)
                sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
                sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                sqlstr = sqlstr & "   BEGIN " & NewLine(1)
                sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuRodzajFaktury', 1, @PPN output " & NewLine(1)
                sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
                sqlstr = sqlstr & "     BEGIN " & NewLine(1)
                sqlstr = sqlstr & "      INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuRodzajFaktury (" & sql_SchematImportuRodzajFaktury & ") SELECT @PPN as sirf_Id,@PN as sirf_IdSchematImportu" & sql_SchematImportuRodzajFaktury.Replace("sirf_Id,sirf_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuRodzajFaktury WHERE sirf_Id=@PP1 " & NewLine(1)
                sqlstr = sqlstr & "     END " & NewLine(1)
                sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   END " & NewLine(1)
                sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)
            End If
            ' This UPDATE has no si_Id condition, so it touches every destination scheme row that
            ' has si_KryteriumDodatkowe=1 and si_RodzajKryteriumDodatkowego=0. It runs again for
            ' each copied scheme, which gives the same result as running it once.
            sqlstr = sqlstr & "UPDATE [" & PodmiotDst & "].dbo.im_SchematImportu SET si_KryteriumDodatkowe=0 WHERE (si_KryteriumDodatkowe=1 AND si_RodzajKryteriumDodatkowego=0)" & NewLine(1)

        End If


        ' oddzielne - też wybiórczo
        If ExtTbl > 2 Then
            ' Labels are copied only at level 3 and above. When the sync option is on, each copy
            ' is re-pointed to a destination label.
            If Not String.IsNullOrEmpty(sql_SchematImportuEtykiety) Then
                sqlstr = sqlstr & "   DECLARE cur_Poz CURSOR LOCAL FORWARD_ONLY Static READ_ONLY FOR SELECT sie_Id FROM [" & PodmiotSrc & "].dbo.im_SchematImportuEtykiety WHERE sie_IdSchematImportu=@P1 " & NewLine(1)
                sqlstr = sqlstr & "   OPEN cur_Poz " & NewLine(1)
                sqlstr = sqlstr & "   FETCH NEXT FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
                sqlstr = sqlstr & "   BEGIN " & NewLine(1)
                sqlstr = sqlstr & "     SET @PPN=NULL ; EXEC [" & PodmiotDst & "].dbo.spIdentyfikator 'im_SchematImportuEtykiety', 1, @PPN output " & NewLine(1)
                sqlstr = sqlstr & "     IF (@PPN>0) " & NewLine(1)
                sqlstr = sqlstr & "     BEGIN " & NewLine(1)
                sqlstr = sqlstr & "      INSERT INTO [" & PodmiotDst & "].dbo.im_SchematImportuEtykiety (" & sql_SchematImportuEtykiety & ") SELECT @PPN as sie_Id,@PN as sie_IdSchematImportu" & sql_SchematImportuEtykiety.Replace("sie_Id,sie_IdSchematImportu", "") & " FROM [" & PodmiotSrc & "].dbo.im_SchematImportuEtykiety WHERE sie_Id=@PP1 " & NewLine(1)
                ' The label id is matched by et_Nazwa, after removing spaces, hyphens and dots and
                ' converting to upper case. When there is no match, the LEFT JOIN sets
                ' sie_IdEtykiety to NULL.
                If ch_cpy_Rew_SchemImpSynch.Checked Then
                    'nie mam kategorii od Słowników - robię to ręcznie 
                    sqlstr = sqlstr & "   UPDATE SD SET sie_IdEtykiety=ED.et_Id" & NewLine(1)
                    sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportuEtykiety SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportuEtykiety SS ON (SS.sie_Id=@PP1 AND SD.sie_Id=@PPN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Etykieta ES ON SS.sie_IdEtykiety=ES.et_Id " & NewLine(1)
                    sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Etykieta ED ON UPPER(REPLACE (REPLACE (REPLACE (ES.et_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (ED.et_Nazwa,' ',''),'-',''),'.','')) WHERE SS.sie_IdEtykiety IS NOT NULL " & NewLine(1)
                End If
                sqlstr = sqlstr & "     END " & NewLine(1)
                sqlstr = sqlstr & "     FETCH Next FROM cur_Poz INTO @PP1 " & NewLine(1)
                sqlstr = sqlstr & "   END " & NewLine(1)
                sqlstr = sqlstr & "   CLOSE cur_Poz ; DEALLOCATE cur_Poz" & NewLine(1)
            End If
        End If
        ' The header-level re-mapping runs after all child tables and is still inside the
        ' per-scheme block, so it can use the @P1/@PN pair. The source-document category is
        ' re-mapped only when SS.si_DowolnaKategoria=0. When that flag is non-zero, the copied
        ' value is left unchanged.
        If ch_cpy_Rew_SchemImpSynch.Checked Then
            'przywracam wartości Kategorii/Magazynu/Kasy/Rach bankowego jesli są takie same (po NAZWIE Symbolu!)
            sqlstr = sqlstr & "   UPDATE SD SET si_idKatDokZrodlowego=KD.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKatDokZrodlowego=KS.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.si_IdKatDokZrodlowego IS NOT NULL AND SS.si_DowolnaKategoria=0 " & NewLine(1)
            ' This appends the same id filter as the outer cursor. Because @P1 already came from
            ' that filtered cursor, the condition holds for the current row. Each following UPDATE
            ' carries the same filter.
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If


            ' The VAT, KPIR, EP, KH, ZPiK and DW category columns each get their own UPDATE with
            ' the same normalized-name match. Each statement is independent, so a missing match
            ' clears only its own column.
            sqlstr = sqlstr & "   UPDATE SD SET si_IdKategoriiVAT=KD.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiVAT=KS.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.si_IdKategoriiVAT IS NOT NULL" & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If

            sqlstr = sqlstr & "   UPDATE SD SET si_IdKategoriiKPIR=KD.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiKPIR=KS.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.si_IdKategoriiKPIR IS NOT NULL" & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If

            sqlstr = sqlstr & "   UPDATE SD SET si_IdKategoriiEP=KD.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiEP=KS.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.si_IdKategoriiEP IS NOT NULL" & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If

            sqlstr = sqlstr & "   UPDATE SD SET si_IdKategoriiKH=KD.kat_id" & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiKH=KS.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.si_IdKategoriiKH IS NOT NULL " & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If

            sqlstr = sqlstr & "   UPDATE SD SET si_IdKategoriiZPiK=KD.kat_id" & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiZPiK=KS.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.si_IdKategoriiZPiK IS NOT NULL " & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If

            sqlstr = sqlstr & "   UPDATE SD SET si_IdKategoriiDW=KD.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiDW=KS.kat_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.si_IdKategoriiDW IS NOT NULL " & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If


            ' Warehouses are matched by symbol, not by name. Only surrounding spaces are trimmed,
            ' and case is ignored. For example, " mag1 " matches "MAG1", but "MAG 1" does not.
            sqlstr = sqlstr & "   UPDATE SD SET si_IdMagazynu=MD.mag_id " & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Magazyn MS ON SS.si_IdMagazynu=MS.mag_id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.sl_Magazyn MD ON UPPER(LTRIM (RTRIM (MS.mag_Symbol)))=UPPER(LTRIM (RTRIM (MD.mag_Symbol))) WHERE SS.si_IdMagazynu IS NOT NULL " & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If

            ' Cash desks use the same symbol rule as warehouses: trimmed, upper-cased ks_Symbol on
            ' both sides.
            sqlstr = sqlstr & "   UPDATE SD SET si_IdKasy=MD.ks_Id " & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.dks_Kasa MS ON SS.si_IdKasy=MS.ks_Id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.dks_Kasa MD ON UPPER(LTRIM (RTRIM (MS.ks_Symbol)))=UPPER(LTRIM (RTRIM (MD.ks_Symbol))) WHERE SS.si_IdKasy IS NOT NULL " & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If

            ' Bank accounts are matched by number after removing every "PL" and every space. For
            ' example, "PL12 3456" and "123456" both become "123456". Only destination accounts
            ' with rb_TypObiektu=0 can be chosen.
            sqlstr = sqlstr & "   UPDATE SD SET si_IdRachunku=MD.rb_Id " & NewLine(1)
            sqlstr = sqlstr & "   FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.rb__RachBankowy MS ON SS.si_IdRachunku=MS.rb_Id " & NewLine(1)
            sqlstr = sqlstr & "   LEFT JOIN [" & PodmiotDst & "].dbo.rb__RachBankowy MD ON (MD.rb_TypObiektu=0 AND UPPER(LTRIM (RTRIM (REPLACE (REPLACE (MS.rb_Numer,'PL',''),' ',''))))=UPPER(LTRIM (RTRIM (REPLACE (REPLACE (MD.rb_Numer,'PL',''),' ',''))))) WHERE SS.si_IdRachunku IS NOT NULL " & NewLine(1)
            If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                sqlstr = sqlstr & " AND SS.si_Id IN ("
                sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                sqlstr = sqlstr + ")" & NewLine(1)
            End If
            ' The OSS VAT category is re-mapped only from level 1 upward.
            If ExtTbl > 0 Then

                sqlstr = sqlstr & "UPDATE SD SET si_IdKategoriiVATOSS=KD.kat_id " & NewLine(1)
                sqlstr = sqlstr & "FROM [" & PodmiotDst & "].dbo.im_SchematImportu SD INNER JOIN [" & PodmiotSrc & "].dbo.im_SchematImportu SS ON (SS.si_id=@P1 AND SD.si_id=@PN) LEFT JOIN [" & PodmiotSrc & "].dbo.sl_Kategoria KS ON SS.si_IdKategoriiVATOSS=KS.kat_id " & NewLine(1)
                sqlstr = sqlstr & "LEFT JOIN [" & PodmiotDst & "].dbo.sl_Kategoria KD ON UPPER(REPLACE (REPLACE (REPLACE (KS.kat_Nazwa,' ',''),'-',''),'.',''))=UPPER(REPLACE (REPLACE (REPLACE (KD.kat_Nazwa,' ',''),'-',''),'.','')) WHERE SS.si_IdKategoriiVATOSS IS NOT NULL " & NewLine(1)
                If Not opc_cpy_SchIm.IsDowolneChecked() AndAlso opc_cpy_SchIm.ZaznaczoneID.Length > 0 Then
                    sqlstr = sqlstr & " AND SS.si_Id IN ("
                    sqlstr = sqlstr + opc_cpy_SchIm.ZaznaczoneIdSQLStr
                    sqlstr = sqlstr + ")" & NewLine(1)
                End If

            End If
            ' operacja is passed ByVal, so this suffix changes only the returned status text.
            operacja = operacja + " oraz Synchronizacja Kategorii/Magazynów/Kas/Rachunków bankowych"
        End If

        ' This END closes the IF (@PN>0) block. The outer FETCH must be the last fetch before the
        ' outer WHILE test, because the inner loops leave @@FETCH_STATUS non-zero. Any cursor code
        ' appended after it would end the outer loop early.
        sqlstr = sqlstr & "  END"
        sqlstr = sqlstr & "  FETCH NEXT FROM cur_Schem INTO @P1 " & NewLine(1)
        sqlstr = sqlstr & "END " & NewLine(1)
        sqlstr = sqlstr & "CLOSE cur_Schem ; DEALLOCATE cur_Schem" & NewLine(1)

        ' The whole batch, with every scheme and its children, goes to the server in one
        ' ExecuteNonQuery. Whether a failure midway keeps or undoes earlier inserts depends on the
        ' transaction the caller attached to sqlda1.
        sqlda1.CommandText = sqlstr
        sqlda1.ExecuteNonQuery()
        ' The return value is built only after the batch completes without an exception.
        DopiszSchematyImportu = "   " + operacja + "....OK" & NewLine(1)
    End Function

End Class
