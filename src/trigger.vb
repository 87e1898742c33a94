' Lists the triggers and the CHECK, FOREIGN KEY, PRIMARY KEY and UNIQUE constraints of a chosen
' SQL Server database in a grid. The user marks rows, and the marked objects are then disabled or
' re-enabled in one transaction, with an optional XML register of what was disabled. load_data is
' the hub: every type checkbox, the database combo, both ComboMenuBox menus and the refresh link
' rebuild DTDane through it. It queries sysobjects, reads each object's disabled state and flags
' rows that match the default-object list trigger_Load reads from the .trc file in the startup
' folder. The Inited flag is set only in trigger_Shown, so control changes made during
' construction and Load never reach the server. Ctrl+Alt+Shift on the refresh link writes the
' current list out as such a .trc file.
Imports System.Xml
Imports System.IO
Imports System.IO.Compression


Public Class trigger
    ''' <summary>
    ''' One entry of the default-object list. Typ is one of TR, C, FK, PK or UQ, Nazwa is the object
    ''' name and Tabela the schema.table text. load_data compares all three against grid rows,
    ''' ignoring case.
    ''' </summary>
    Public Class cDefObj
        Public Typ As String = ""
        Public Nazwa As String = ""
        Public Tabela As String = ""
        Public Sub New(ByVal lTyp As String, ByVal lNazwa As String, ByVal lTabela As String)
            Typ = lTyp
            Nazwa = lNazwa
            Tabela = lTabela
        End Sub
    End Class
    ''' <summary>
    ''' Only added to by DodajObjToList during trigger_Load; load_data only searches it, so an empty
    ''' list just leaves every IGT value at 0.
    ''' </summary>
    Private ReadOnly lDefobj As New List(Of cDefObj)
    ''' <summary>
    ''' Stays False until trigger_Shown. Every change handler and load_data itself test it, so
    ''' setting checkboxes and menus in the designer and in trigger_Load does not open a connection
    ''' before the form is shown.
    ''' </summary>
    Private Inited As Boolean = False

    ''' <summary>
    ''' Each type checkbox triggers a full reload, because load_data builds the WHERE clause from
    ''' the states of these checkboxes.
    ''' </summary>
    Private Sub ch_trigger_CheckedChanged(sender As Object, e As EventArgs) Handles ch_trigger.CheckedChanged
        If Inited = True Then
            load_data()
        End If
    End Sub
    Private Sub ch_ck_constrait_CheckedChanged(sender As Object, e As EventArgs) Handles ch_ck_constrait.CheckedChanged
        If Inited = True Then
            load_data()
        End If
    End Sub
    Private Sub ch_fk_constrait_CheckedChanged(sender As Object, e As EventArgs) Handles ch_fk_constrait.CheckedChanged
        If Inited = True Then
            load_data()
        End If
    End Sub

    ''' <summary>
    ''' Checking the box asks for confirmation, because on_off_obj drops PK rows instead of
    ''' disabling them. Answering No sets Checked back to False, which re-enters this handler with
    ''' Checked False and reloads once. The Exit Sub then prevents a second reload. Unchecking never
    ''' asks.
    ''' </summary>
    Private Sub ch_primary_key_CheckedChanged(sender As Object, e As EventArgs) Handles ch_primary_key.CheckedChanged
        If Inited = True Then
            If ch_primary_key.Checked = True Then
                If MsgBox("UWAGA ! Constrait PRIMARY KEY nie może zostać wyłączony" & Wspolne_RALSAZA.NewLine(1) & _
                          "Może zostać tylko usunięty !!!" & Wspolne_RALSAZA.NewLine(1) & _
                          "Program NIE WYKONA automatycznego przywrócenia CONSTRAIT'u" & _
                          Wspolne_RALSAZA.NewLine(1) & vbNewLine & "Czy kontynuować ?", vbQuestion + vbYesNo + vbDefaultButton2, "Pytanie") = vbNo Then
                    ch_primary_key.Checked = False
                    Exit Sub
                End If
            End If
            load_data()
        End If
    End Sub
    ''' <summary>
    ''' Same confirmation as the PRIMARY KEY box, for UNIQUE constraints.
    ''' </summary>
    Private Sub ch_unique_key_CheckedChanged(sender As Object, e As EventArgs) Handles ch_unique_key.CheckedChanged
        If Inited = True Then
            If ch_unique_key.Checked = True Then
                If MsgBox("UWAGA ! Constrait UNIQUE KEY nie może zostać wyłączony" & Wspolne_RALSAZA.NewLine(1) & _
                  "Może zostać tylko usunięty !!!" & _
                  Wspolne_RALSAZA.NewLine(1) & _
                  "Program NIE WYKONA automatycznego przywrócenia CONSTRAIT'u" & Wspolne_RALSAZA.NewLine(1) & vbNewLine & "Czy kontynuować ?", vbQuestion + vbYesNo + vbDefaultButton2, "Pytanie") = vbNo Then
                    ch_unique_key.Checked = False
                    Exit Sub
                End If
            End If
            load_data()
        End If
    End Sub
    Private Sub cmb_sqlbaza_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_sqlbaza.SelectedIndexChanged
        If Inited = True Then
            load_data()
        End If
    End Sub

    ''' <summary>
    ''' Filled by sql_Select in load_data and bound to dgvObj. Its columns are zaznacz (mark), IGT,
    ''' name, id, xtype, parent, schem, nazwa, Enabled and Polecenie. Rows removed by the status
    ''' filter are deleted through DataRow.Delete, so every loop over Rows here tests RowState
    ''' first.
    ''' </summary>
    Private DTDane As New DataTable
    ''' <summary>
    ''' Loops over DTDane.Rows, not the DefaultView, so rows hidden by the IGT RowFilter get marked
    ''' too, and on_off_obj will then process them.
    ''' </summary>
    Private Sub lk_zaznacz_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_zaznacz.LinkClicked
        For Each dRow As DataRow In DTDane.Rows
            If dRow.RowState <> DataRowState.Deleted Then
                dRow.Item("zaznacz") = 1
            End If
        Next
    End Sub
    Private Sub lk_odznacz_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_odznacz.LinkClicked
        For Each dRow As DataRow In DTDane.Rows
            If dRow.RowState <> DataRowState.Deleted Then
                dRow.Item("zaznacz") = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' A plain click, or F5 through trigger_KeyDown, reloads the list. With Ctrl, Alt and Shift all
    ''' held down, the click instead exports the loaded list as a default-object .trc file.
    ''' </summary>
    Private Sub lk_odswiez_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_odswiez.LinkClicked
        ' WCISNIETY CONTROL ALT SHIFT (NA NUMERZE KLAWIATURY)
        ' ZAPISYWANIE PARAMETROW DO XML
        If My.Computer.Keyboard.AltKeyDown = True _
            AndAlso My.Computer.Keyboard.CtrlKeyDown = True _
            AndAlso My.Computer.Keyboard.ShiftKeyDown = True Then
            ' The export needs a selected database for the version lookup, and all five type
            ' checkboxes on so that the file covers every kind of object.
            If cmb_sqlbaza.SelectedIndex < 0 Then
                Wspolne_RALSAZA.TipShowUni(lk_odswiez, ToolTip1, "Wybierz baze", True, 1.5D)
                Exit Sub
            End If
            If ch_ck_constrait.Checked = False _
                OrElse ch_trigger.Checked = False _
                OrElse ch_fk_constrait.Checked = False _
                OrElse ch_primary_key.Checked = False _
                OrElse ch_unique_key.Checked = False Then
                Wspolne_RALSAZA.TipShowUni(ch_ck_constrait, ToolTip1, "Zaznacz wszystkie obiekty bazy danych CK, TR, FK, PK, UQ", True, 1.5D)
                Exit Sub
            End If
            Dim dSave As New SaveFileDialog
            ' The dialog starts in the program's folder. The default name and folder match the file
            ' trigger_Load looks for.
            dSave.InitialDirectory = Application.StartupPath
            dSave.Filter = "Pliki Domyślnych obiektów GT (*.trc)|*.trc|Wszystkie pliki (*.*)|*.*"
            dSave.FilterIndex = 1
            dSave.RestoreDirectory = True
            dSave.OverwritePrompt = True
            dSave.Title = "Wybierz plik Domyślnych obiektów GT *.trc"
            dSave.FileName = "CynoZaDef.trc"
            If dSave.ShowDialog = DialogResult.OK Then
                ' Assumes the combo index matches the row order of Form1.bazy. The first
                ' Form1.podmioty row with the same dbid supplies pd_Wersja, which is written into
                ' the file as WersjaGT.
                Dim dbid As Integer = CInt(Form1.bazy.Rows(cmb_sqlbaza.SelectedIndex).Item("dbid"))
                Dim wersja As String = ""
                For Each ndRow As DataRow In Form1.podmioty.Rows
                    If ndRow.Item("dbid") = dbid Then
                        wersja = ndRow.Item("pd_Wersja")
                        Exit For
                    End If
                Next
                ' An empty version aborts the save, because trigger_Load ignores a file whose
                ' WersjaGT element is empty.
                If String.IsNullOrEmpty(wersja) = True Then
                    Wspolne_RALSAZA.blad("Nie udało się ustalić wersji bazy danych Insert GT. Zapis anulowany", Nothing, Nothing, Nothing)
                    Exit Sub
                End If
                Dim spl As String
                Dim wyn_Save_Trc As String

                wyn_Save_Trc = dSave.FileName

                Dim DOM_XML_Drzewo As New XmlDocument
                Dim xRoot As XmlElement = Nothing
                Dim TriggerElem As XmlElement = Nothing
                Dim CheckElem As XmlElement = Nothing
                Dim ForeignElem As XmlElement = Nothing
                Dim PrimaryElem As XmlElement = Nothing
                Dim UniqueElem As XmlElement = Nothing
                Dim UnknownElem As XmlElement = Nothing
                Dim eObj As XmlElement = Nothing

                ' Layout: a root element holding a creation date, the version, one container per
                ' type and an Unknown container. Each Obiekt holds Nazwa (object name) and Tabela
                ' (schema.table). trigger_Load reads back only the five typed containers, so
                ' entries under Unknown are never loaded.
                xRoot = CType(DOM_XML_Drzewo.AppendChild(DOM_XML_Drzewo.CreateElement("CynoZa_Insert_Obiekty_Domyslne")), XmlElement)
                xRoot.AppendChild(DOM_XML_Drzewo.CreateElement("DataUtworzenia")).AppendChild(DOM_XML_Drzewo.CreateTextNode(Wspolne_RALSAZA.dt2str(Date.Now, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrPolska)))
                xRoot.AppendChild(DOM_XML_Drzewo.CreateElement("WersjaGT")).AppendChild(DOM_XML_Drzewo.CreateTextNode(wersja))
                TriggerElem = CType(xRoot.AppendChild(DOM_XML_Drzewo.CreateElement("Trigger")), XmlElement)
                CheckElem = CType(xRoot.AppendChild(DOM_XML_Drzewo.CreateElement("Constraint_Check")), XmlElement)
                ForeignElem = CType(xRoot.AppendChild(DOM_XML_Drzewo.CreateElement("Constraint_Foreign_Key")), XmlElement)
                PrimaryElem = CType(xRoot.AppendChild(DOM_XML_Drzewo.CreateElement("Constraint_Primary_Key")), XmlElement)
                UniqueElem = CType(xRoot.AppendChild(DOM_XML_Drzewo.CreateElement("Constraint_Unique")), XmlElement)
                UnknownElem = CType(xRoot.AppendChild(DOM_XML_Drzewo.CreateElement("Unknown")), XmlElement)

                ' Exports a row only if it is not deleted and name, nazwa and xtype are all
                ' non-null and non-empty. Objects whose parent is not in sys.tables have a NULL
                ' nazwa and are left out. Marks are ignored, and rows hidden by the view filter
                ' are still written.
                For Each ndRow In DTDane.Rows
                    If ndRow.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(ndRow.Item("name")) AndAlso Not IsDBNull(ndRow.Item("nazwa")) AndAlso Not IsDBNull(ndRow.Item("xtype")) _
                    AndAlso Not String.IsNullOrEmpty(ndRow.Item("name")) AndAlso Not String.IsNullOrEmpty(ndRow.Item("nazwa")) AndAlso Not String.IsNullOrEmpty(ndRow.Item("xtype")) Then
                        ' sysobjects reports foreign keys as F. F and FK both go to the
                        ' foreign-key container, which trigger_Load reads back as FK, the same
                        ' code load_data normalises to before matching.
                        spl = ndRow.Item("xtype").ToString.ToUpper.Trim
                        Select Case spl
                            Case "TR"
                                eObj = CType(TriggerElem.AppendChild(DOM_XML_Drzewo.CreateElement("Obiekt")), XmlElement)
                            Case "C"
                                eObj = CType(CheckElem.AppendChild(DOM_XML_Drzewo.CreateElement("Obiekt")), XmlElement)
                            Case "F", "FK"
                                eObj = CType(ForeignElem.AppendChild(DOM_XML_Drzewo.CreateElement("Obiekt")), XmlElement)
                            Case "PK"
                                eObj = CType(PrimaryElem.AppendChild(DOM_XML_Drzewo.CreateElement("Obiekt")), XmlElement)
                            Case "UQ"
                                eObj = CType(UniqueElem.AppendChild(DOM_XML_Drzewo.CreateElement("Obiekt")), XmlElement)
                            Case Else
                                eObj = CType(UnknownElem.AppendChild(DOM_XML_Drzewo.CreateElement("Obiekt")), XmlElement)
                        End Select
                        eObj.AppendChild(DOM_XML_Drzewo.CreateElement("Nazwa")).AppendChild(DOM_XML_Drzewo.CreateTextNode(ndRow.Item("name")))
                        eObj.AppendChild(DOM_XML_Drzewo.CreateElement("Tabela")).AppendChild(DOM_XML_Drzewo.CreateTextNode(ndRow.Item("nazwa")))
                    End If
                Next

                ' The whole document is serialised into memory first. Position is reset to 0 so
                ' that the copy loop below reads from the start and does not get an immediate
                ' zero-byte read.
                Dim MS_OBJ = New IO.MemoryStream

                DOM_XML_Drzewo.Save(MS_OBJ)

                MS_OBJ.Flush()
                MS_OBJ.Position = 0

                ' ************************************************************************************
                ' KOMPRESJA I ZAPIS DANYCH
                ' ************************************************************************************
                Dim DeflateStream As Compression.DeflateStream = Nothing
                Dim fZip As FileStream = Nothing

                ' ch holds the byte count from the last Read, and the loop ends when Read returns
                ' 0 at the end of the memory stream.
                Dim buffer() As Byte = New Byte(4096) {}
                Dim ch As Integer

                Try
                    ' File layout: four raw header bytes, the last being the program number,
                    ' followed by the deflate-compressed XML. trigger_Load passes the same program
                    ' number to Deszyfruj_Szyfruj. CByte throws OverflowException for a number
                    ' above 255, and the Catch below reports it.
                    fZip = System.IO.File.Create(wyn_Save_Trc)
                    fZip.WriteByte(247)
                    fZip.WriteByte(84)
                    fZip.WriteByte(82)
                    fZip.WriteByte(CByte(Form1.ProgramNumer))
                    ' Tworzenie obiektu kompresora 
                    DeflateStream = New Compression.DeflateStream(fZip, CompressionMode.Compress)
                    ' wczytywanie obrazu pliku do bufora
                    ch = MS_OBJ.Read(buffer, 0, buffer.Length)
                    While ch <> 0
                        ' Ładowanie bufora do kompresora 
                        DeflateStream.Write(buffer, 0, ch)
                        ' Wczytuje następny fragment obrazu do bufora 
                        ch = MS_OBJ.Read(buffer, 0, buffer.Length)
                    End While
                    ' The DeflateStream must be closed before the file so that its final
                    ' compressed block is written. By default Close also closes the underlying
                    ' fZip.
                    DeflateStream.Close()                               ' zamykanie po zapisie
                    fZip.Close()                                        ' zamykanie po zapisie
                    MS_OBJ.Close()
                    Wspolne_RALSAZA.TipShowUni(lk_odswiez, ToolTip1, "Zapisane", True, 1.5D)
                Catch ex As Exception
                    ' Closes whatever was opened before the failure; errors raised while closing
                    ' are swallowed so that only the first error is reported.
                    Wspolne_RALSAZA.blad("Wystąpił błąd podczas zapisu pliku.", ex, Nothing, Nothing)
                    Try
                        If DeflateStream IsNot Nothing Then DeflateStream.Close() ' zamykanie po zapisie
                        If fZip IsNot Nothing Then fZip.Close()
                        MS_OBJ.Close()
                    Catch ex2 As Exception

                    End Try
                End Try
            End If
            dSave.Dispose()
            Return
        Else
            ' Ordinary refresh; the Inited test stops F5 from querying before the form has been
            ' shown.
            If Inited = True Then     ' <- zabezpieczenia
                load_data()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Bracket-quotes an identifier and doubles any closing bracket, so a]b becomes [a]]b]. A
    ''' DBNull converts to an empty string and gives []. The result is used both in the ALTER TABLE
    ''' text and in the object_id parameter.
    ''' </summary>
    Private Shared Function NazwaSql(ByVal nazwa As Object) As String
        Return "[" & Convert.ToString(nazwa).Replace("]", "]]") & "]"
    End Function
    ''' <summary>
    ''' Returns False and leaves the grid as it is when the form is not yet shown, no SQL login
    ''' exists or no database is chosen. Otherwise it queries the objects, checks each object's
    ''' state on the same connection, applies the status filter, rebinds dgvObj and sets the IGT
    ''' view filter.
    ''' </summary>
    Private Function load_data() As Boolean
        If Inited = False Then
            Return False
        End If
        Dim bName As String
        Dim bXtype As String
        Dim bNazwa As String

        Dim sbaza = cmb_sqlbaza.Text

        If Form1.bZalogowanoSQL = False Then
            Return False
        End If
        ' And needs both conditions, so text typed into the combo is enough to go on even with no
        ' selected item.
        If cmb_sqlbaza.SelectedIndex = -1 And String.IsNullOrEmpty(sbaza) Then
            Return False
        End If

        ' Builds a comma-separated list of quoted xtype codes. For example, CHECK and FOREIGN KEY
        ' checked give 'C', 'F'.
        Dim filter As String = IIf(ch_ck_constrait.Checked, "'C'", "")
        If ch_trigger.Checked = True Then       ' TRIGGER
            If String.IsNullOrEmpty(filter) = False Then
                filter &= ", "
            End If
            filter &= "'TR'"
        End If
        If ch_fk_constrait.Checked = True Then  ' Forein Klucz
            If String.IsNullOrEmpty(filter) = False Then
                filter &= ", "
            End If
            filter &= "'F'"
        End If
        If ch_primary_key.Checked = True Then   ' Primary
            If String.IsNullOrEmpty(filter) = False Then
                filter &= ", "
            End If
            filter &= "'PK'"
        End If
        If ch_unique_key.Checked = True Then    ' Unique
            If String.IsNullOrEmpty(filter) = False Then
                filter &= ", "
            End If
            filter &= "'UQ'"
        End If

        ' zaznacz and IGT start as bit 0 and Enabled as 1; Enabled is lowered later from the
        ' server's status. nazwa is schema.table of the parent object. The LEFT JOINs keep objects
        ' whose parent is not a user table, leaving parent, schem and nazwa NULL.
        Dim query = "SELECT CAST (0 as bit) as zaznacz, CAST (0 as bit) as IGT, S.name, S.id, s.xtype, b.name as parent, sch.name as schem," _
            & " sch.name+'.'+b.name as nazwa," _
            & " CAST (1 as bit) as Enabled, '' as Polecenie" _
            & " FROM sysobjects S" _
            & " LEFT JOIN sysobjects B ON B.id=S.parent_obj" _
            & " LEFT JOIN sys.tables T ON b.id=T.object_id" _
            & " LEFT JOIN sys.schemas sch ON t.schema_id=sch.schema_id"
        If String.IsNullOrEmpty(filter) = False Then
            query &= " WHERE S.XTYPE IN (" & filter & ")" _
                & " ORDER BY sch.name, b.name, S.name"
        Else
            ' With no type checked, WHERE 1=0 still returns the full column set, so the named
            ' column setup below does not fail on an empty grid.
            query &= " WHERE 1=0"
        End If

        ' The grid is detached and cleared before the reload. Refresh and DoEvents let the wait
        ' cursor and progress bar appear before the blocking query.
        dgvObj.DataSource = Nothing
        dgvObj.Columns.Clear()
        dgvObj.Rows.Clear()
        Cursor = Cursors.WaitCursor
        pg1.Visible = True
        pg1.Value = 0
        Refresh()
        Application.DoEvents()

        ' Built from the login fields on Form1, with each value passed through NameConnStr. When
        ' ch_sqlauth is checked, Windows authentication (SSPI) replaces uid and pwd. ClearAllPools
        ' is called first so that no pooled connection is reused.
        Dim Cnn As New SqlClient.SqlConnection("server=" & Wspolne_RALSAZA.NameConnStr(Form1.tx_SqlSrv.Text.Trim) & ";" + IIf(Form1.ch_sqlauth.Checked = True, "Integrated Security=SSPI", "uid=" & Wspolne_RALSAZA.NameConnStr(Form1.tx_SqlLogin.Text.Trim) & ";pwd=" & Wspolne_RALSAZA.NameConnStr(Form1.tx_SqlPasswd.Text.Trim)) & ";database=" & Wspolne_RALSAZA.NameConnStr(sbaza))

        SqlClient.SqlConnection.ClearAllPools()
        Cnn.Open()

        ' On a failed select, everything is released and the progress bar hidden. The grid stays
        ' empty because it was cleared above.
        If Wspolne_RALSAZA.sql_Select(Cnn, True, DTDane, query, "Błąd wczytywania obiektów bazy", Nothing, 1500, Nothing) = False Then
            Cursor = Cursors.Default
            Cnn.Close()
            Cnn.Dispose()
            SqlClient.SqlConnection.ClearAllPools()
            pg1.Visible = False
            Refresh()
            Application.DoEvents()
            Return False
        End If
        ' Progress runs from 10 to 95 over the rows as Int(lcount / Max(lall,1) * 85) + 10. With
        ' 41 rows, lall is 40 and row 20 shows Int(20/40*85)+10 = 52; Max avoids dividing by zero
        ' when there is one row.
        pg1.Value = 10
        Dim lcount = 0
        Dim lall = DTDane.Rows.Count - 1
        Dim idx As Integer = 0
        bName = ""
        Dim cmd As SqlClient.SqlCommand
        Try
            cmd = New SqlClient.SqlCommand
            cmd.Connection = Cnn
            cmd.CommandTimeout = 1500
            cmd.CommandType = CommandType.Text
            If Cnn.State <> ConnectionState.Open Then
                Cnn.Open()
            End If
            For Each dRow As DataRow In DTDane.Rows
                bName = dRow.Item("name")
                If Not IsDBNull(dRow.Item("nazwa")) Then
                    bNazwa = dRow.Item("nazwa")
                Else
                    bNazwa = ""
                End If
                pg1.Value = Int(lcount / Math.Max(lall, 1) * 85) + 10
                query = ""
                If Not IsDBNull(dRow.Item("xtype")) Then
                    ' A failure on one row is caught below and ignored, so that row keeps Enabled
                    ' 1 and IGT 0 and the loop goes on.
                    Try
                        bXtype = dRow.Item("xtype").ToString.ToUpper.Trim
                        ' Triggers are checked with ExecIsTriggerDisabled and constraints with
                        ' CnstIsDisabled. A result of 1 clears Enabled.
                        If bXtype = "TR" Then
                            query = "select objectproperty(object_id(@obj), 'ExecIsTriggerDisabled') as wyn"
                        End If
                        If bXtype = "C" Or bXtype = "F" Or bXtype = "FK" Or bXtype = "PK" Or bXtype = "UQ" Then
                            query = "select objectproperty(object_id(@obj), 'CnstIsDisabled') as wyn"
                        End If
                        cmd.CommandText = query
                        cmd.Parameters.Clear()
                        ' The parameter is the bracket-quoted schema.name, so object_id resolves
                        ' names that contain dots or spaces. When schem is NULL, object_id and
                        ' objectproperty return NULL and the row stays enabled.
                        cmd.Parameters.AddWithValue("@obj", NazwaSql(dRow.Item("schem")) & "." & NazwaSql(bName))
                        Dim rs As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        If rs.Read Then
                            If Not IsDBNull(rs.Item("wyn")) Then
                                If rs.Item("wyn") = 1 Then
                                    dRow.Item("Enabled") = 0
                                End If
                            End If
                        End If
                        rs.Close()

                        ' Normalised to FK before matching, because trigger_Load stores foreign
                        ' keys in lDefobj under FK.
                        If bXtype = "F" Then
                            bXtype = "FK"
                        End If

                        ' ------------------------------------
                        ' JEZELI JEST FABRYCZNIE WBUDOWANY = ZNACZY ZOSTAL STWORZONY FABRYCZNA FUNKCJONALOSC
                        ' ------------------------------------
                        If Not String.IsNullOrEmpty(bNazwa) AndAlso Not String.IsNullOrEmpty(bName) AndAlso Not String.IsNullOrEmpty(bXtype) Then
                            ' A match needs name, type and schema.table all equal, ignoring case.
                            ' For example, trigger trg_a on dbo.Orders matches an entry TR / TRG_A
                            ' / DBO.ORDERS and sets IGT to 1.
                            If lDefobj.Find(Function(p) p.Nazwa.ToUpper = bName.ToUpper AndAlso p.Typ.ToUpper = bXtype.ToUpper AndAlso p.Tabela.ToUpper = bNazwa.ToUpper) IsNot Nothing Then
                                dRow.Item("IGT") = 1
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                End If
                lcount += 1
            Next
        Catch ex As Exception
            ' bName holds the name of the last row read, so the message names the object being
            ' processed when the failure happened.
            Wspolne_RALSAZA.blad("Błąd odczytania statusu obiektu " & bName, ex, Nothing, Nothing)
            Cursor = Cursors.Default
            Cnn.Close()
            Cnn.Dispose()
            SqlClient.SqlConnection.ClearAllPools()
            pg1.Visible = False
            Refresh()
            Application.DoEvents()
            Return False
        End Try
        cmd.Dispose()
        Cnn.Close()
        Cnn.Dispose()
        SqlClient.SqlConnection.ClearAllPools()

        ' WybraneId 1 removes disabled rows and 2 removes enabled rows. The any option skips this
        ' step, and the removed rows are the reason other loops test RowState.
        If cmbMStatus.WybranaOpcjaDowolny = False Then
            idx = cmbMStatus.WybraneId
            For Each dRow As DataRow In DTDane.Rows
                If idx = 1 Then
                    If Not dRow.Item("enabled") Then
                        dRow.Delete()
                    End If
                Else
                    If idx = 2 And dRow.Item("enabled") Then
                        dRow.Delete()
                    End If
                End If
            Next
        End If

        pg1.Value = 100

        ' Bound only after every row is final. All columns below are looked up by their query
        ' alias, so renaming an alias in the SELECT requires the same change here.
        dgvObj.DataSource = DTDane
        Cursor = Cursors.Default
        dgvObj.Columns.Item("schem").Visible = False
        dgvObj.Columns.Item("parent").Visible = False

        dgvObj.Columns.Item("Zaznacz").Resizable = DataGridViewTriState.NotSet
        dgvObj.Columns.Item("Zaznacz").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgvObj.Columns.Item("Zaznacz").Width = 60
        dgvObj.Columns.Item("Zaznacz").HeaderText = "Zaznacz"
        dgvObj.Columns.Item("id").Visible = False


        dgvObj.Columns.Item("IGT").Resizable = DataGridViewTriState.NotSet
        dgvObj.Columns.Item("IGT").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgvObj.Columns.Item("IGT").Width = 70
        dgvObj.Columns.Item("IGT").HeaderText = "InsertGT"
        ' The IGT column is visible only when Form1.bWersjaPlus is set.
        dgvObj.Columns.Item("IGT").Visible = Form1.bWersjaPlus
        dgvObj.Columns.Item("Polecenie").Visible = False

        dgvObj.Columns.Item("name").HeaderText = "Nazwa"

        dgvObj.Columns.Item("name").FillWeight = 100
        dgvObj.Columns.Item("xtype").HeaderText = "Rodzaj"

        dgvObj.Columns.Item("xtype").Resizable = DataGridViewTriState.NotSet
        dgvObj.Columns.Item("xtype").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgvObj.Columns.Item("xtype").Width = 70
        dgvObj.Columns.Item("nazwa").HeaderText = "Tabela"
        dgvObj.Columns.Item("nazwa").FillWeight = 100


        dgvObj.Columns.Item("Enabled").HeaderText = "Włączony"
        dgvObj.Columns.Item("Enabled").Resizable = DataGridViewTriState.NotSet
        dgvObj.Columns.Item("Enabled").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgvObj.Columns.Item("Enabled").Width = 70
        pg1.Visible = False

        ' --------------------------------------------
        ' FILTROWANIE FABRYCZNYCH OBIEKTOW INSALAJCYCH
        ' --------------------------------------------
        If cmbMObiekty.WybranaOpcjaDowolny = False Then
            ' Filters only the DefaultView: WybraneId 2 gives IGT=1 (matched default objects) and
            ' 1 gives IGT=0. DTDane keeps every row, so the mark links and on_off_obj still see
            ' the hidden rows.
            DTDane.DefaultView.RowFilter = "IGT=" & (cmbMObiekty.WybraneId - 1)
        Else
            DTDane.DefaultView.RowFilter = ""
        End If

        Return True
    End Function

    ''' <summary>
    ''' A double click on any column except the first toggles the marks of the selected rows through
    ''' Form1.dgv_UstawWybrane. The first column, which holds the mark, is toggled by a single click
    ''' in grid_wz_cp_CellClick, so each column has exactly one toggle path.
    ''' </summary>
    Private Sub grid_wz_cp_DblClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvObj.CellMouseDoubleClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex > 0 Then
            If dgvObj.SelectedRows.Count > 0 Then
                If IsDBNull(dgvObj.Rows(e.RowIndex).Cells("id").Value) Then
                    Exit Sub
                End If
                Form1.dgv_UstawWybrane(dgvObj, "id", "Zaznacz", True, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Space toggles the marks of the selected rows, the same as a click.
    ''' </summary>
    Private Sub grid_wz_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvObj.KeyDown
        If Inited = False Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Space Then
            If dgvObj.SelectedRows.Count > 0 Then
                Form1.dgv_UstawWybrane(dgvObj, "id", "Zaznacz", True, True)
            End If
        End If
    End Sub

    Private Sub grid_wz_cp_CellClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvObj.CellMouseClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 Then
            If dgvObj.SelectedRows.Count > 0 Then
                If IsDBNull(dgvObj.Rows(e.RowIndex).Cells("id").Value) Then
                    Exit Sub
                End If
                Form1.dgv_UstawWybrane(dgvObj, "id", "Zaznacz", True, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' While coloring is on, each painted cell's background is set from its row's IGT value: green
    ''' for a matched default object, white otherwise. The style stays set after coloring is turned
    ''' off, which is why that checkbox reloads and rebinds the grid.
    ''' </summary>
    Private Sub DGVObj_Kolorowanie(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvObj.CellPainting
        If ch_KolorujObiektyGT.Checked = True Then
            If e.RowIndex > -1 AndAlso e.ColumnIndex > -1 Then
                dgvObj.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = If(CBool(dgvObj.Rows(e.RowIndex).Cells("IGT").Value) = True, Color.LightGreen, Color.White)
            End If
        End If
    End Sub

    Private Sub bt_zamknij_Click(sender As Object, e As EventArgs) Handles bt_zamknij.Click
        Me.Close()
    End Sub

    Private Sub bt_offobj_Click(sender As Object, e As EventArgs) Handles bt_offobj.Click
        on_off_obj(False)
    End Sub

    ''' <summary>
    ''' The only place Inited becomes True; the first query runs here, once the form is visible.
    ''' </summary>
    Private Sub trigger_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Inited = True
        load_data()
    End Sub

    ''' <summary>
    ''' Passes Nothing arguments, which the refresh handler never reads. Holding Ctrl+Alt+Shift with
    ''' F5 therefore starts the export as well.
    ''' </summary>
    Private Sub trigger_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            lk_odswiez_LinkClicked(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' wlacz True re-enables: ENABLE TRIGGER, or CHECK CONSTRAINT without WITH CHECK, so existing
    ''' data is not re-validated. wlacz False disables with DISABLE TRIGGER or NOCHECK CONSTRAINT
    ''' and drops PK and UQ constraints. Every marked row runs in one transaction, and the first
    ''' failure rolls all of them back. The register is built only when disabling with
    ''' ch_zapis_rejestr checked, and is saved only after a successful commit.
    ''' </summary>
    Private Sub on_off_obj(ByVal wlacz As Boolean)
        Dim audyt_zapis As Boolean = False
        Dim trans As SqlClient.SqlTransaction

        ' UTWORZENIE REJESTRU WYLACZONYCH CHECK CONSTRAIT
        Dim Dm_Xml_Obj As XmlDocument = Nothing
        Dim Xmlroot As XmlElement = Nothing
        Dim Xmltrigger As XmlElement = Nothing
        Dim Xmlcheck As XmlElement = Nothing
        Dim Xmlforeign As XmlElement = Nothing
        Dim Xmlprimary As XmlElement = Nothing
        Dim Xmlunique As XmlElement = Nothing
        Dim eObj As XmlElement = Nothing
        If cmb_sqlbaza.SelectedIndex = -1 Or cmb_sqlbaza.Text = "" Then
            Wspolne_RALSAZA.TipShowUni(bt_offobj, ToolTip1, "Nie jest wybrana baza SQL", True, 1.5D)
            Exit Sub
        End If
        ' Rows.Count also counts rows deleted by the status filter, so this only stops when
        ' nothing was loaded at all.
        If DTDane.Rows.Count = 0 Then
            Wspolne_RALSAZA.TipShowUni(bt_offobj, "Brak danych", True, 1.5D)
            Exit Sub
        End If
        ' The warning depends on the PK and UQ checkboxes, not on whether any PK or UQ row is
        ' marked. The register file checks are the same in both branches.
        If ch_primary_key.Checked = True _
            Or ch_unique_key.Checked = True Then
            If wlacz = False Then
                If MsgBox("UWAGA ! Constrait PRIMARY KEY oraz UNIQUE KEY" & Wspolne_RALSAZA.NewLine(1) & _
                          "nie mogą zostać wyłączone. Mogą zostać tylko usunięte !" _
                          & Wspolne_RALSAZA.NewLine(1) & _
                          "Program NIE WYKONA automatycznego przywrócenia CONSTRAIT'ów" & _
                          Wspolne_RALSAZA.NewLine(1) & vbNewLine & "Czy kontynuować ?", vbQuestion + vbYesNo + vbDefaultButton2, "Pytanie") = vbNo Then
                    Exit Sub
                End If
                If ch_zapis_rejestr.Checked = True Then
                    If String.IsNullOrEmpty(tx_filename.Text.Trim) = True Then
                        Wspolne_RALSAZA.TipShowUni(tx_filename, "Brak pliku" & Wspolne_RALSAZA.NewLine(1) & "do zapisu" & Wspolne_RALSAZA.NewLine(1) & "rejestru", True, 1.5D)
                        Exit Sub
                    End If
                    ' Asks before overwriting, because the file picker in bt_przegladaj_Click
                    ' turns off the overwrite prompt and Save later replaces the file.
                    If System.IO.File.Exists(tx_filename.Text.Trim) = True Then
                        If MsgBox("Podany plik rejestru już istnieje. Czy go nadpisać ?", vbQuestion + vbYesNo + vbDefaultButton2, "Pytanie") = vbNo Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Else
            If wlacz = False Then
                If ch_zapis_rejestr.Checked = True Then
                    If String.IsNullOrEmpty(tx_filename.Text.Trim) = True Then
                        Wspolne_RALSAZA.TipShowUni(tx_filename, "Brak pliku" & Wspolne_RALSAZA.NewLine(1) & "do zapisu" & Wspolne_RALSAZA.NewLine(1) & "rejestru", True, 1.5D)
                        Exit Sub
                    End If
                    If System.IO.File.Exists(tx_filename.Text.Trim) = True Then
                        If MsgBox("Podany plik rejestru już istnieje. Czy go nadpisać ?", vbQuestion + vbYesNo + vbDefaultButton2, "Pytanie") = vbNo Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        Dim sbaza = cmb_sqlbaza.Text
        ' The register skeleton is created before the transaction, and entries are added as each
        ' command is built. A rollback exits before the save, so the document is then dropped.
        If wlacz = False Then
            If ch_zapis_rejestr.Checked = True Then
                audyt_zapis = True

                Dm_Xml_Obj = New XmlDocument

                Xmlroot = CType(Dm_Xml_Obj.AppendChild(Dm_Xml_Obj.CreateElement("CynoZa_Wylaczanie_Obiektow")), XmlElement)
                Xmlroot.AppendChild(Dm_Xml_Obj.CreateElement("BazaDanych")).AppendChild(Dm_Xml_Obj.CreateTextNode(sbaza))
                Xmlroot.AppendChild(Dm_Xml_Obj.CreateElement("DataWylaczania")).AppendChild(Dm_Xml_Obj.CreateTextNode(Wspolne_RALSAZA.dt2str(Date.Now, Wspolne_RALSAZA.Daty2StrEnum.Dt2StrPolska)))
                Xmltrigger = CType(Xmlroot.AppendChild(Dm_Xml_Obj.CreateElement("Trigger")), XmlElement)
                Xmlcheck = CType(Xmlroot.AppendChild(Dm_Xml_Obj.CreateElement("Constraint_Check")), XmlElement)
                Xmlforeign = CType(Xmlroot.AppendChild(Dm_Xml_Obj.CreateElement("Constraint_Foreign_Key")), XmlElement)
                Xmlprimary = CType(Xmlroot.AppendChild(Dm_Xml_Obj.CreateElement("Constraint_Primary_Key")), XmlElement)
                Xmlunique = CType(Xmlroot.AppendChild(Dm_Xml_Obj.CreateElement("Constraint_Unique")), XmlElement)
            End If
        End If
        pg1.Visible = True
        pg1.Value = 0
        Refresh()
        Application.DoEvents()
        Dim polecenie As String
        Dim spl As String
        Dim lcount As Integer
        Dim lall As Integer
        trans = Nothing
        Dim Cnn As SqlClient.SqlConnection = Nothing
        Try
            ' Same connection string as load_data. A failure while opening or beginning the
            ' transaction rolls back if possible, closes the connection and exits before any
            ' command has run.
            Cnn = New SqlClient.SqlConnection("server=" & Wspolne_RALSAZA.NameConnStr(Form1.tx_SqlSrv.Text.Trim) & ";" & IIf(Form1.ch_sqlauth.Checked = True, "Integrated Security=SSPI", "uid=" & Wspolne_RALSAZA.NameConnStr(Form1.tx_SqlLogin.Text.Trim) & ";pwd=" & Wspolne_RALSAZA.NameConnStr(Form1.tx_SqlPasswd.Text.Trim)) & ";database=" & Wspolne_RALSAZA.NameConnStr(sbaza))
            SqlClient.SqlConnection.ClearAllPools()
            Cnn.Open()
            trans = Cnn.BeginTransaction
            lcount = 0
            ' Progress runs from 0 to 100 as Int(lcount / Max(lall,1) * 100). It is computed
            ' before each row, skipped rows included.
            lall = DTDane.Rows.Count - 1
            Cursor = Cursors.WaitCursor

        Catch ex As Exception
            Wspolne_RALSAZA.blad("Błąd otworzenia połączenia z baza danych", ex, Nothing, Nothing)
            Try
                If trans IsNot Nothing Then
                    trans.Rollback()
                End If
            Catch ex2 As Exception

            End Try
            Try
                If Cnn IsNot Nothing AndAlso Cnn.State = ConnectionState.Open Then
                    Cnn.Close()
                End If
            Catch ex2 As Exception

            End Try
            Exit Sub
        End Try
        For Each dRow As DataRow In DTDane.Rows
            pg1.Value = Int(lcount / Math.Max(lall, 1) * 100)

            If dRow.RowState = DataRowState.Deleted Then
                lcount += 1
                Continue For
            End If

            ' Only rows with the zaznacz bit set are processed.
            If dRow.Item("zaznacz") = False Then
                lcount += 1
                Continue For
            End If

            polecenie = ""
            spl = dRow.Item("xtype").ToString.ToUpper
            spl = dRow.Item("xtype").ToString.ToUpper.Trim
            ' For example, schem dbo, parent Orders and name trg_a give: ALTER TABLE
            ' [dbo].[Orders] ENABLE TRIGGER [trg_a].
            If wlacz = True Then
                If spl = "TR" Then
                    polecenie = "ALTER TABLE " + NazwaSql(dRow.Item("schem")) + "." + NazwaSql(dRow.Item("parent")) + " ENABLE TRIGGER " + NazwaSql(dRow.Item("name")) + " "
                End If
                If spl = "C" Or spl = "F" Or spl = "FK" Then
                    polecenie = "ALTER TABLE " + NazwaSql(dRow.Item("schem")) + "." + NazwaSql(dRow.Item("parent")) + " CHECK CONSTRAINT " + NazwaSql(dRow.Item("name")) + " "
                End If
                ' Dropped PK and UQ constraints cannot be re-enabled. A harmless SELECT is run
                ' instead, so sql_Exec still gets a command.
                If spl = "PK" Or spl = "UQ" Then
                    polecenie = "SELECT 'OK'"
                End If
            Else
                ' Each disable command also adds an Obiekt entry, holding the name and
                ' schema.table, to the register container for its type.
                If spl = "TR" Then
                    polecenie = "ALTER TABLE " + NazwaSql(dRow.Item("schem")) + "." + NazwaSql(dRow.Item("parent")) + " DISABLE TRIGGER " + NazwaSql(dRow.Item("name")) + " "
                    If audyt_zapis = True Then
                        eObj = CType(Xmltrigger.AppendChild(Dm_Xml_Obj.CreateElement("Obiekt")), XmlElement)
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Nazwa")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("name")))
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Tabela")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("nazwa")))
                    End If
                End If
                If spl = "C" Then
                    polecenie = "ALTER TABLE " + NazwaSql(dRow.Item("schem")) + "." + NazwaSql(dRow.Item("parent")) + " NOCHECK CONSTRAINT " + NazwaSql(dRow.Item("name")) + " "
                    If audyt_zapis = True Then
                        eObj = CType(Xmlcheck.AppendChild(Dm_Xml_Obj.CreateElement("Obiekt")), XmlElement)
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Nazwa")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("name")))
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Tabela")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("nazwa")))
                    End If
                End If
                If spl = "F" Or spl = "FK" Then
                    polecenie = "ALTER TABLE " + NazwaSql(dRow.Item("schem")) + "." + NazwaSql(dRow.Item("parent")) + " NOCHECK CONSTRAINT " + NazwaSql(dRow.Item("name")) + " "
                    If audyt_zapis = True Then
                        eObj = CType(Xmlforeign.AppendChild(Dm_Xml_Obj.CreateElement("Obiekt")), XmlElement)
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Nazwa")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("name")))
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Tabela")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("nazwa")))
                    End If
                End If
                ' PK and UQ are dropped, not disabled. Their register entries carry a Polecenie
                ' element with fixed text, so no definition of the dropped constraint is recorded.
                If spl = "PK" Then
                    polecenie = "ALTER TABLE " + NazwaSql(dRow.Item("schem")) + "." + NazwaSql(dRow.Item("parent")) + " DROP CONSTRAINT " + NazwaSql(dRow.Item("name")) + " "
                    If audyt_zapis = True Then
                        eObj = CType(Xmlprimary.AppendChild(Dm_Xml_Obj.CreateElement("Obiekt")), XmlElement)
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Nazwa")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("name")))
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Tabela")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("nazwa")))
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Polecenie")).AppendChild(Dm_Xml_Obj.CreateTextNode("Kod SQL"))
                    End If
                End If
                If spl = "UQ" Then
                    polecenie = "ALTER TABLE " + NazwaSql(dRow.Item("schem")) + "." + NazwaSql(dRow.Item("parent")) + " DROP CONSTRAINT " + NazwaSql(dRow.Item("name")) + " "
                    If audyt_zapis = True Then
                        eObj = CType(Xmlunique.AppendChild(Dm_Xml_Obj.CreateElement("Obiekt")), XmlElement)
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Nazwa")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("name")))
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Tabela")).AppendChild(Dm_Xml_Obj.CreateTextNode(dRow.Item("nazwa")))
                        eObj.AppendChild(Dm_Xml_Obj.CreateElement("Polecenie")).AppendChild(Dm_Xml_Obj.CreateTextNode("Kod SQL"))
                    End If
                End If
            End If

            ' Each command runs inside trans. When sql_Exec returns False, the rollback undoes
            ' every command already run, and the list is neither reloaded nor the register
            ' written.
            If Wspolne_RALSAZA.sql_Exec(Cnn, True, polecenie, "Błąd wykonania operacji dla obiektu " + dRow.Item("name"), trans, Nothing, 1500) = False Then
                Try
                    trans.Rollback()
                Catch ex As Exception
                    Wspolne_RALSAZA.blad("Bład cofania transakcji", ex, Nothing, Nothing)
                End Try
                Cursor = Cursors.Default
                Cnn.Close()
                Cnn.Dispose()
                SqlClient.SqlConnection.ClearAllPools()
                pg1.Visible = False
                Refresh()
                Application.DoEvents()
                Exit Sub
            End If
            lcount += 1
        Next

        ' zatwierdzono records whether the commit succeeded; the connection is released either way
        ' before the check below.
        Dim zatwierdzono As Boolean = True
        Try
            trans.Commit()
        Catch ex As Exception
            Wspolne_RALSAZA.blad("Blad zatwierdzania transakcji", ex, Nothing, Nothing)
            zatwierdzono = False
        End Try

        pg1.Value = 100
        Cursor = Cursors.Default
        Cnn.Close()
        Cnn.Dispose()
        SqlClient.SqlConnection.ClearAllPools()
        pg1.Visible = False
        Refresh()
        Application.DoEvents()
        ' A failed commit leaves before the list is reloaded and the register is written.
        If Not zatwierdzono Then Exit Sub

        ' The reload shows the new Enabled states. It also clears every mark, because the query
        ' returns zaznacz as 0.
        load_data()
        Application.DoEvents()

        ' Saved only after the commit, so a failed save is reported but the database changes stay
        ' in place.
        If audyt_zapis = True Then
            Try
                Dm_Xml_Obj.Save(tx_filename.Text.Trim)
                Wspolne_RALSAZA.TipShowUni(tx_filename, ToolTip1, "Raport zapisany" & Wspolne_RALSAZA.NewLine(1) & "prawidłowo", True, 1.5D)
            Catch ex As Exception
                Wspolne_RALSAZA.blad("Bład zapisu raportu", ex, Nothing, Nothing)
            End Try
        End If
        Wspolne_RALSAZA.TipShowUni(bt_offobj, ToolTip1, "Gotowe...", True, 1.5D)
    End Sub

    Private Sub bt_onobj_Click(sender As Object, e As EventArgs) Handles bt_onobj.Click
        on_off_obj(True)
    End Sub

    ''' <summary>
    ''' Only picks the register path into tx_filename. GetDirectoryName throws on text that is not a
    ''' valid path, in which case the dialog starts at C:\.
    ''' </summary>
    Private Sub bt_przegladaj_Click(sender As Object, e As EventArgs) Handles bt_przegladaj.Click
        Dim dSave As New SaveFileDialog
        If String.IsNullOrEmpty(tx_filename.Text.Trim) = True Then
            dSave.InitialDirectory = "C:\"
        Else
            Try
                dSave.InitialDirectory = System.IO.Path.GetDirectoryName(tx_filename.Text.Trim)
            Catch ex As Exception
                dSave.InitialDirectory = "C:\"
            End Try
        End If

        dSave.Filter = "Pliki xml (*.xml)|*.xml|Wszystkie pliki (*.*)|*.*"
        dSave.FilterIndex = 1
        dSave.RestoreDirectory = True
        ' Overwriting is confirmed later in on_off_obj, so the dialog does not ask.
        dSave.OverwritePrompt = False
        dSave.Title = "Wybierz plik XML *.xml"
        If dSave.ShowDialog = DialogResult.OK Then
            tx_filename.Text = dSave.FileName
        End If
        dSave.Dispose()
    End Sub
    ''' <summary>
    ''' Menus for the Enabled status filter and the IGT filter. trigger_Load sets both up and
    ''' registers load_data to run whenever the choice changes.
    ''' </summary>
    Private ReadOnly cmbMStatus As New ComboMenuBox
    Private ReadOnly cmbMObiekty As New ComboMenuBox

    ''' <summary>
    ''' The menus are set up while Inited is still False, so selecting their any option and
    ''' registering the callback start no query.
    ''' </summary>
    Private Sub trigger_Load(sender As Object, e As EventArgs) Handles Me.Load
        If cmbMStatus.Init(lk_StatusObj,
                           True, "dowolny",
                           False, "(brak)",
                           False) = True Then
            cmbMStatus.Dodaj(New String() {"włączony", "wyłączony"}, 1, -2)
            cmbMStatus.WybierzDowolny()
            cmbMStatus.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf load_data)
        End If
        If cmbMObiekty.Init(lk_Obiekty,
                           True, "wszystkie",
                           False, "(brak)",
                           False) = True Then
            cmbMObiekty.Dodaj(New String() {"spoza Insert GT", "fabryczne Insert GT"}, 1, -2)
            cmbMObiekty.WybierzDowolny()
            cmbMObiekty.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf load_data)
        End If

        ' The default-object file is read from the startup folder through Deszyfruj_Szyfruj, with
        ' the same program number the export writes. A missing or unreadable file leaves lDefobj
        ' empty and the label and coloring checkbox hidden.
        Dim FabrycznePlik As String = System.IO.Path.Combine(Application.StartupPath, "CynoZaDef.trc")
        Dim Deszyfr As String = ""
        If System.IO.File.Exists(FabrycznePlik) = True Then
            Dim PlikDef = New Deszyfruj_Szyfruj(FabrycznePlik, CShort(Form1.ProgramNumer), False, Nothing)
            If PlikDef.DeszyfrujToString(Deszyfr) = 0 Then          ' jak udanie odszyfrowano
                Dim xmldoc As XmlDocument = New XmlDocument()
                Dim TrcNodesLista As XmlNodeList
                Dim TrcNode As XmlNode
                Dim wersja As String
                xmldoc.LoadXml(Deszyfr)
                TrcNodesLista = xmldoc.GetElementsByTagName("CynoZa_Insert_Obiekty_Domyslne")    ' TYLKO WEZLY - DLA INNYCH JAKIES ROBIC NIE BEDZIE
                ' Exactly one root element of the export's type is needed; any other document is
                ' ignored.
                If TrcNodesLista.Count = 1 Then
                    TrcNode = TrcNodesLista.Item(0)
                    wersja = ""
                    Wspolne_RALSAZA.FindDataXmlType(TrcNode, "WersjaGT", wersja, True)
                    If String.IsNullOrEmpty(wersja) = False Then
                        lb_DefObj.Text = "Fabryczne obiekty Insert GT dla wersji: " & wersja
                        lb_DefObj.Visible = True
                        ch_KolorujObiektyGT.Visible = True
                        ' Inited is still False here, so setting this does not reload.
                        ch_KolorujObiektyGT.Checked = False

                        ' The type codes given here are the ones load_data compares against after
                        ' turning F into FK.
                        DodajObjToList(Wspolne_RALSAZA.FindDataSubXml(TrcNode, "Trigger"), "TR")
                        DodajObjToList(Wspolne_RALSAZA.FindDataSubXml(TrcNode, "Constraint_Check"), "C")
                        DodajObjToList(Wspolne_RALSAZA.FindDataSubXml(TrcNode, "Constraint_Foreign_Key"), "FK")
                        DodajObjToList(Wspolne_RALSAZA.FindDataSubXml(TrcNode, "Constraint_Primary_Key"), "PK")
                        DodajObjToList(Wspolne_RALSAZA.FindDataSubXml(TrcNode, "Constraint_Unique"), "UQ")
                        ' Without bWersjaPlus, coloring and the IGT menu stay visible but cannot
                        ' be used; the IGT column is also hidden in load_data.
                        If Form1.bWersjaPlus = False Then
                            ch_KolorujObiektyGT.Enabled = False
                            lk_Obiekty.Enabled = False
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads so that the grid is rebound with fresh cells and the painting handler applies or
    ''' drops the coloring.
    ''' </summary>
    Private Sub ch_KolorujObiektyGT_CheckedChanged(sender As Object, e As EventArgs) Handles ch_KolorujObiektyGT.CheckedChanged
        If Inited = True Then
            load_data()
        End If
    End Sub

    ''' <summary>
    ''' Adds one cDefObj for each child element named Obiekt whose Nazwa and Tabela are both
    ''' non-empty. Other children and incomplete entries are skipped silently.
    ''' </summary>
    Private Sub DodajObjToList(ByVal XMLNd As XmlNode, ByVal sTyp As String)
        For Each itmNode As XmlNode In XMLNd.ChildNodes
            Wspolne_RALSAZA.FindDataSubXml(itmNode, "Obiekt")
            Dim sNazwa As String = ""
            Dim sTabela As String = ""
            If itmNode.Name = "Obiekt" Then
                Wspolne_RALSAZA.FindDataXmlType(itmNode, "Nazwa", sNazwa, True)
                Wspolne_RALSAZA.FindDataXmlType(itmNode, "Tabela", sTabela, True)
                If String.IsNullOrEmpty(sNazwa) = False _
                        AndAlso String.IsNullOrEmpty(sTabela) = False _
                        AndAlso String.IsNullOrEmpty(sTyp) = False Then
                    lDefobj.Add(New cDefObj(sTyp, sNazwa, sTabela))
                End If
            End If
        Next
    End Sub
End Class
