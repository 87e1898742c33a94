' Disables and later restores the triggers and the check and foreign-key constraints of a set of
' tables, and recomputes the next-identifier values kept in ins_ident from each table's current
' highest primary key. DBConstTrigOnOff is meant to be called twice with the same two DataTables:
' first with Wlaczyc False, which records each object's prior state and disables it, then with
' True, which replays those rows. A Boolean Wynik threads through both routines, so each step runs
' only while every earlier step succeeded. TermDt supplies a timestamp prefix.
Imports System.Data.SqlClient
Imports System.Math
Imports CynoZa.Wspolne_RALSAZA

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DtTrigger and DtConst are owned by the caller and must survive between the disabling and the
    ''' enabling call, because enabling works only from the rows stored during disabling.
    ''' </summary>
    Private Function DBConstTrigOnOff(ByVal myconn As SqlClient.SqlConnection, _
                                        ByRef DtTrigger As DataTable, ByRef DtConst As DataTable, ByVal SqlTables() As String, ByVal Wlaczyc As Boolean) As Boolean
        Dim Wynik As Boolean = True
        Dim Rw As DataRow
        Dim SqlTabelWhere As String = ""
        For Each kk As String In SqlTables
            ' Joins the table names into a comma-separated list for the IN clauses, e.g. {"A","B"}
            ' becomes str2sqlQuot("A") & ", " & str2sqlQuot("B").
            SqlTabelWhere &= If(SqlTabelWhere.Length > 0, ", ", "") & Wspolne_RALSAZA.str2sqlQuot(kk)
        Next

        ' Enabled holds each object's state from before disabling, so objects that were already
        ' disabled stay disabled after restoring.
        If Wlaczyc = True Then
            'sqlexec aktualizuje parametr Wynik - ten od nowa odczytania
            For Each Rw In DtTrigger.Rows
                ' Once one statement fails, Wynik turns False and the remaining rows are skipped;
                ' constraints are restored only if every trigger succeeded.
                If Wynik = True AndAlso CBool(Rw("ENABLED")) = True Then
                    Wynik = Wspolne_RALSAZA.sql_Exec(myconn, Wynik, "ALTER TABLE [" + Rw("schem") + "].[" + Rw("parent") + "] ENABLE TRIGGER [" + Rw("name") + "] ", "Błąd ponownego włączania triggera: " + Rw("name"))
                End If
            Next
            If Wynik = True Then
                For Each Rw In DtConst.Rows
                    If Wynik = True AndAlso CBool(Rw("ENABLED")) = True Then
                        Wynik = Wspolne_RALSAZA.sql_Exec(myconn, Wynik, "ALTER TABLE [" + Rw("schem") + "].[" + Rw("parent") + "] CHECK CONSTRAINT [" + Rw("name") + "] ", "Błąd ponownego włączania constraita: " + Rw("name"))
                    End If
                Next
            End If
        Else
            'tu należy skasować wszystkie tabele przy wyłączaniu
            DtTrigger.Clear()
            ' Columns are cleared too, so the following selects build a fresh schema instead of
            ' merging with a previous call's columns.
            DtTrigger.Rows.Clear()
            DtTrigger.Columns.Clear()
            DtConst.Clear()
            DtConst.Rows.Clear()
            DtConst.Columns.Clear()
            ' Both queries return Enabled as a constant 1, xtype TR for triggers and C or F for
            ' check and foreign-key constraints; the status loop below lowers Enabled to 0 for
            ' objects already disabled.
            Dim MyRD As SqlClient.SqlDataReader
            Dim MyCmd As SqlClient.SqlCommand

            'OK wychodzić tylko dla:
            '			TR, FT/FR - trigger
            'F,D,C    CONSTRAINS
            'AS, TF, TR - function
            '		IT, T - tabela
            'IF, TF - function zwraca tabelke
            'FN - skalarne
            Wynik = Wspolne_RALSAZA.sql_Select(myconn, Wynik, DtTrigger, "SELECT CAST (0 as bit) as zaznacz, S.name, S.id, s.xtype, d.name as schem, b.name as parent, CAST (1 as bit) as Enabled, '' as Polecenie FROM sysobjects S " _
            & "LEFT JOIN sysobjects B ON B.id=S.parent_obj " _
            & "LEFT JOIN sys.tables T ON B.id=T.object_id " _
            & "LEFT JOIN sys.schemas d ON t.schema_id=d.schema_id " _
            & "WHERE S.XTYPE IN ('TR') AND b.name IN (" & SqlTabelWhere & ") ORDER BY parent, S.name", _
            "Błąd odczytu triggerów na tabeli" & SqlTabelWhere)
            If Wynik = True Then
                Wynik = Wspolne_RALSAZA.sql_Select(myconn, Wynik, DtConst, "SELECT CAST (0 as bit) as zaznacz, S.name, S.id, s.xtype, d.name as schem, b.name as parent, CAST (1 as bit) as Enabled, '' as Polecenie FROM sysobjects S " _
            & "LEFT JOIN sysobjects B ON B.id=S.parent_obj " _
            & "LEFT JOIN sys.tables T ON B.id=T.object_id " _
            & "LEFT JOIN sys.schemas d ON t.schema_id=d.schema_id " _
            & "WHERE S.XTYPE IN ('C', 'F') AND b.name IN (" & SqlTabelWhere & ") ORDER BY parent, S.name", _
            "Błąd odczytu constraintow na tabeli " & SqlTabelWhere)
            End If
            If Wynik = True Then
                Dim SqlTrig As String = ""
                Try
                    ' One command is reused for every status lookup; the NVarChar parameter holds
                    ' the bracketed schema-qualified name.
                    MyCmd = New SqlClient.SqlCommand With {.Connection = myconn, .CommandTimeout = 1500, .CommandType = CommandType.Text}
                    MyCmd.Parameters.Add("@nazwa", SqlDbType.NVarChar, 776)
                    If myconn.State <> ConnectionState.Open Then myconn.Open()

                    For Each Rw In DtTrigger.Rows
                        ' Each lookup has its own empty handler, so a failing row keeps Enabled =
                        ' 1 and the loop moves on.
                        Try
                            SqlTrig = CStr(Rw("name"))
                            MyCmd.CommandText = "select objectproperty(object_id(@nazwa), 'ExecIsTriggerDisabled') as wyn"
                            ' Doubling "]" keeps the bracketed name parseable by object_id, e.g.
                            ' schema dbo and name tr]x give [dbo].[tr]]x].
                            MyCmd.Parameters("@nazwa").Value = "[" & Rw("schem").ToString.Replace("]", "]]") & "].[" & SqlTrig.Replace("]", "]]") & "]"
                            MyRD = MyCmd.ExecuteReader
                            If MyRD.Read = True Then
                                ' objectproperty gives NULL when the schema-qualified name does not resolve,
                                ' and such a row keeps Enabled = 1.
                                If Not IsDBNull(MyRD("wyn")) AndAlso MyRD("wyn") = 1 Then
                                    ' A row set to 0 is neither disabled now nor re-enabled later.
                                    Rw("Enabled") = 0
                                End If
                            End If
                            MyRD.Close()
                        Catch errTr As Exception
                        End Try
                    Next
                    For Each Rw In DtConst.Rows
                        Try
                            SqlTrig = CStr(Rw("name"))
                            MyCmd.CommandText = "select objectproperty(object_id(@nazwa), 'CnstIsDisabled') as wyn"
                            MyCmd.Parameters("@nazwa").Value = "[" & Rw("schem").ToString.Replace("]", "]]") & "].[" & SqlTrig.Replace("]", "]]") & "]"
                            MyRD = MyCmd.ExecuteReader
                            If MyRD.Read = True Then
                                If Not IsDBNull(MyRD("wyn")) AndAlso MyRD("wyn") = 1 Then
                                    Rw("Enabled") = 0
                                End If
                            End If
                            MyRD.Close()
                        Catch errCt As Exception
                        End Try
                    Next
                Catch err As Exception
                    ' This handler reports the last object name but leaves Wynik unchanged, so the
                    ' disabling steps below still run.
                    Wspolne_RALSAZA.blad("Błąd odczytania statusu obiektu TR/CK " & SqlTrig, err)
                End Try
            End If
            If Wynik = True Then
                For Each Rw In DtTrigger.Rows
                    ' Only objects recorded as enabled are disabled, which is what lets the
                    ' enabling call restore exactly this set.
                    If Wynik = True AndAlso Not IsDBNull(Rw("Enabled")) AndAlso CBool(Rw("Enabled")) = True Then
                        Wynik = Wspolne_RALSAZA.sql_Exec(myconn, Wynik, "ALTER TABLE [" + Rw("schem") + "].[" + Rw("parent") + "] DISABLE TRIGGER [" + Rw("name") + "]", "Błąd wyłączania triggera: " + Rw("name"))
                    End If
                Next
            End If
            If Wynik = True Then
                For Each Rw In DtConst.Rows
                    If Wynik = True AndAlso Not IsDBNull(Rw("Enabled")) AndAlso CBool(Rw("Enabled")) = True Then
                        Wynik = Wspolne_RALSAZA.sql_Exec(myconn, Wynik, "ALTER TABLE [" + Rw("schem") + "].[" + Rw("parent") + "] NOCHECK CONSTRAINT [" + Rw("name") + "]", "Błąd wyłączania constraita: " + Rw("name"))
                    End If
                Next
            End If

        End If
        Return Wynik
    End Function

    ''' <summary>
    ''' DBName defaults to the connection's database, trans is passed to every query, and a Nothing
    ''' list means every ins_ident row is processed.
    ''' </summary>
    Private Function AktualizacjaInsIdent(ByVal myconn As SqlClient.SqlConnection, Optional trans As SqlTransaction = Nothing, Optional DBName As String = "", _
                                          Optional ByVal NazwaTabelDoOptymalizacji As List(Of String) = Nothing) As Boolean
        Dim DtWyn As New DataTable
        Dim DtPK As New DataTable
        Dim dtTmp As New DataTable
        Dim Wynik As Boolean = True
        If String.IsNullOrEmpty(DBName) = True Then DBName = myconn.Database
        'pobieramy liste tabel, dla których jest pole ido_nazwa w ins_ident
        If Wynik = True Then Wynik = sql_Select(myconn, Wynik, DtWyn, "SELECT ido_wartosc, ido_nazwa, ido_minIdValue FROM [" & DBName & "].dbo.ins_ident", "Błąd odczytu tabeli ins_ident", trans)
        ' A composite key produces several rows for the same table here, one per key column.
        If Wynik = True Then Wynik = sql_Select(myconn, Wynik, DtPK, "SELECT tc.TABLE_NAME, ccu.COLUMN_NAME FROM [" & DBName & "].INFORMATION_SCHEMA.TABLE_CONSTRAINTS tc " _
                                                & "JOIN [" & DBName & "].INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE ccu ON tc.CONSTRAINT_NAME = ccu.Constraint_name WHERE tc.CONSTRAINT_TYPE = 'Primary Key' ORDER BY tc.TABLE_NAME", "Błąd odczytu kluczy Primary Keys dla tabel", trans)
        Dim PKfield As String
        If Wynik = True Then
            Dim Ivalue As Int32
            Dim TbName As String
            Dim PkFound As String
            Dim PkFoundCnt As Integer
            Dim ssql As String
            Dim licznik As Integer = 1
            Dim IleRazy As Integer = DtWyn.Rows.Count
            For Each Rw As DataRow In DtWyn.Rows
                TbName = Rw("ido_nazwa").ToString.Trim
                If NazwaTabelDoOptymalizacji Is Nothing OrElse NazwaTabelDoOptymalizacji.Contains(TbName) = True Then
                    PkFound = ""
                    PkFoundCnt = 0
                    For Each Rw2 As DataRow In DtPK.Rows
                        ' Exit For stops at the first matching row, so PkFoundCnt ends as 0 or 1.
                        If StrComp(Rw2("TABLE_NAME").ToString.Trim, TbName, CompareMethod.Binary) = 0 Then
                            PkFound = Rw2("COLUMN_NAME").ToString.Trim
                            PkFoundCnt += 1
                            Exit For
                        End If
                    Next
                    'sprawdzamy czy ino zawiera tylko 1 pk i czy jego nazwa jest zgodna ze wzorcem
                    If PkFoundCnt = 1 AndAlso PkFound.Length > 0 Then
                        ' WHERE 1=0 returns only the column schema with no rows; the exists guard
                        ' limits it to user tables.
                        ssql = "if exists (select * from [" & DBName & "].[dbo].[sysobjects] where id = object_id('[" & DBName & "].[dbo].[" & TbName & "]') and xtype = 'U')" & Wspolne_RALSAZA.NewLine(1) & "   SELECT * FROM [" & DBName & "].[dbo].[" & TbName & "] WHERE 1=0"
                        If Wynik = True Then Wynik = sql_Select(myconn, Wynik, dtTmp, ssql, "Sprawdzenie pól w tabeli: " & TbName, trans)
                        ' The first column must be longer than 3 characters, end in "_ID" ignoring
                        ' case, and equal the key column case-sensitively; e.g. "Kli_Id" becomes
                        ' "KLI_ID", passes the suffix test, and must match PkFound exactly.
                        If Wynik = True AndAlso dtTmp.Rows.Count = 0 AndAlso dtTmp.Columns.Count > 0 AndAlso dtTmp.Columns(0).ColumnName.Trim.Length > 3 AndAlso Strings.Right(dtTmp.Columns(0).ColumnName.Trim.ToUpper, 3) = "_ID" AndAlso StrComp(dtTmp.Columns(0).ColumnName.Trim, PkFound, CompareMethod.Binary) = 0 Then
                            PKfield = dtTmp.Columns(0).ColumnName.Trim
                            ' dtTmp is reused for the maximum, so the schema check above must
                            ' already have been evaluated.
                            Wynik = Wspolne_RALSAZA.sql_Select(myconn, Wynik, dtTmp, "SELECT MAX (" & PKfield & ") as MaxID FROM [" & DBName & "].[dbo].[" & TbName & "]", "Błąd sprawdzenia max ID w tabeli: " & TbName, trans)
                            If Wynik = True Then
                                If dtTmp.Rows.Count = 1 AndAlso IsDBNull(dtTmp.Rows(0)("MaxID")) = False Then
                                    Ivalue = CInt(dtTmp.Rows(0)("MaxID"))
                                Else
                                    ' MAX over an empty table gives NULL, which counts as 0 here.
                                    Ivalue = 0
                                End If
                                Ivalue += 1 'zawsze dodajemy - pełni funkcje kodowania
                                ' Worked example: a maximum of 41 gives 42; with ido_minIdValue
                                ' 100 the value becomes 101, and with a minimum of 10 it stays 42.
                                If Ivalue < Rw("ido_minIdValue") Then Ivalue = Rw("ido_minIdValue") + 1
                                ' The row is written only when the value changes, avoiding
                                ' needless updates.
                                If Ivalue <> Rw("ido_wartosc") Then
                                    ' TbName has been trimmed, so the WHERE clause compares
                                    ' against the trimmed name.
                                    ssql = "UPDATE [" & DBName & "].[dbo].[ins_Ident] SET ido_wartosc=" & Ivalue.ToString & " WHERE ido_nazwa=" & str2sqlQuot(TbName)
                                    Wynik = Wspolne_RALSAZA.sql_Exec(myconn, Wynik, ssql, "Błąd aktualizacji ins_ident dla tabeli: " & TbName, trans)
                                End If
                            End If
                        End If
                    End If
                End If
                ' licznik starts at 1 and is incremented before display, so with 10 rows the bar
                ' shows 20% after the first and would reach 110% at the end, hence the clamp to
                ' 100.
                licznik += 1
                If ProgressBar.Visible = True Then
                    ProgressBar.Value = CInt(If(Int(licznik / IleRazy * 100) > 100, 100, Int(licznik / IleRazy * 100)))
                End If
                ' Every 30 rows the status strip is repainted and pending window messages are
                ' processed so the form stays responsive during long runs.
                If licznik Mod 30 = 0 Then
                    MainStatusStrip.Refresh()
                    Application.DoEvents()
                End If
            Next
        End If
        ' True only if every query and update that ran succeeded.
        Return Wynik
    End Function

    Private Function TermDt() As String
        ' The "/" in the custom format is replaced by the current culture's date separator; the
        ' trailing space separates the stamp from text appended after it.
        Return Date.Now.ToString("yyyy/MM/dd HH:mm:ss") & " "
    End Function

End Class
