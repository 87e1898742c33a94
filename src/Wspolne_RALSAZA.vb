Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Xml

''' <summary>
''' Wspólne funkcje programu: komunikaty, podpowiedzi, SQL, daty, wersje, XML, słowniki GT i pola EPP.
''' </summary>
Public Module Wspolne_RALSAZA

    ''' <summary>
    ''' This enum selects the output format in dt2str. Dt2StrEPP is reached through that function's
    ''' Case Else, which DateConv uses for EPP fields.
    ''' </summary>
    Public Enum Daty2StrEnum
        Dt2StrPolska
        Dt2StrSQL
        Dt2StrSQLCast
        Dt2StrEPP
    End Enum

    ''' <summary>
    ''' Each member picks one lookup query in PodajGTSlownik. Personel is handled there by Case
    ''' Else.
    ''' </summary>
    Public Enum EnumSlownikGT
        Panstwo
        KodKrajuPochodzeniaIntrastat
        Wojewodztwo
        CenaSprzedazy
        Rabat
        Personel
    End Enum

    ''' <summary>
    ''' ID is -1 when nothing matches. AtribBool and AtribStr are filled only by the two country
    ''' lookups, the only queries that return three columns.
    ''' </summary>
    Public Structure SlownikRezultat
        Public ID As Integer
        Public AtribBool As Boolean
        Public AtribStr As String
    End Structure

    ''' <summary>
    ''' The TipShowUni overload that takes no ToolTip of its own uses this shared instance.
    ''' </summary>
    Private ReadOnly TipUni As New ToolTip

#Region "Teksty i podpowiedzi"
    Public Function NewLine(Optional ByVal n As Integer = 1) As String
        ' n = 2 gives two CRLF pairs, and n = 0 gives an empty string.
        Return String.Concat(Enumerable.Repeat(vbCrLf, n))
    End Function

    ''' <summary>Okno błędu. "~" na początku: błąd po stronie środowiska, ostrzeżenie bez śladu stosu.</summary>
    Public Sub blad(ByVal msg As String, Optional ByVal ex As Exception = Nothing, Optional ByVal a As Object = Nothing, Optional ByVal b As Object = Nothing)
        ' With a leading tilde, the tilde is removed, only ex.Message is appended and a warning
        ' icon is shown. Otherwise ex.ToString adds the exception type and stack trace, and the
        ' icon is an error.
        Dim tylda As Boolean = msg.StartsWith("~")
        If tylda Then msg = msg.Substring(1)
        If ex IsNot Nothing Then msg &= NewLine(2) & If(tylda, ex.Message, ex.ToString)
        MessageBox.Show(msg, "Błąd", MessageBoxButtons.OK, If(tylda, MessageBoxIcon.Warning, MessageBoxIcon.Error))
    End Sub

    Public Sub info(ByVal msg As String)
        MessageBox.Show(msg, "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Sub TipShowUni(ByVal obj As Control, ByVal tt As ToolTip, ByVal tekst As String, ByVal PodzielSlowa As Boolean, Optional ByVal wys As Decimal = 1.5D)
        ' The tip is anchored at the control's horizontal middle and wys heights below its top.
        ' With the default 1.5 and a control 20 pixels high, that is 30 pixels down, just under
        ' the control.
        TipPokaz(obj, tt, tekst, PodzielSlowa, obj.Width \ 2, CInt(wys * obj.Height))
    End Sub

    Public Sub TipShowUni(ByVal obj As Control, ByVal tekst As String, ByVal PodzielSlowa As Boolean, Optional ByVal wys As Decimal = 1.5D)
        TipShowUni(obj, TipUni, tekst, PodzielSlowa, wys)
    End Sub

    Public Sub TipShowUniGridCell(ByVal grid As DataGridView, ByVal tt As ToolTip, ByVal tekst As String, ByVal cell As DataGridViewCell, ByVal PodzielSlowa As Boolean)
        Dim r As Rectangle = grid.GetCellDisplayRectangle(cell.ColumnIndex, cell.RowIndex, False)
        ' The anchor rule is the same as for a control but uses the cell rectangle inside the
        ' grid. A cell at Y 40 with height 20 puts the tip at Y 70.
        TipPokaz(grid, tt, tekst, PodzielSlowa, r.X + r.Width \ 2, CInt(r.Y + 1.5 * r.Height))
    End Sub

    Private Sub TipPokaz(ByVal obj As Control, ByVal tt As ToolTip, ByVal tekst As String, ByVal PodzielSlowa As Boolean, ByVal x As Integer, ByVal y As Integer)
        ' With PodzielSlowa set, each word goes on its own line. Runs of spaces or line breaks
        ' collapse because empty entries are dropped.
        If PodzielSlowa Then tekst = String.Join(NewLine(1), tekst.Split(New Char() {" "c, ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries))
        ' Jak w tipshow: wywołanie 1 ms, potem właściwe 5000 ms.
        tt.Show(tekst, obj, x, y, 1)
        tt.Show(tekst, obj, x, y, 5000)
    End Sub

    Public Sub MeTopMost(ByVal f As Form)
        ' TopMost is raised and then cleared, which brings the form above other windows without
        ' keeping it pinned. DoEvents lets the activation be processed before TopMost is cleared.
        f.TopMost = True
        f.Activate()
        f.BringToFront()
        Application.DoEvents()
        f.TopMost = False
    End Sub
#End Region

#Region "SQL"
    ''' <summary>run=False zwraca False bez wykonania. Nie zamyka połączenia. dt traci wiersze i kolumny.</summary>
    Public Function sql_Select(ByVal conn As SqlConnection, ByVal run As Boolean, ByRef dt As DataTable, ByVal sql As String, ByVal errMsg As String, Optional ByVal trans As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 1500, Optional ByVal params As SqlParameter() = Nothing) As Boolean
        If Not run Then Return False
        ' A Nothing table is created here and handed back to the caller through ByRef.
        If dt Is Nothing Then dt = New DataTable
        dt.Clear()
        dt.Columns.Clear()
        Try
            ' An open connection is used as it is, so a transaction passed in must belong to this
            ' same connection.
            If conn.State <> ConnectionState.Open Then conn.Open()
            Using cmd As New SqlCommand(sql, conn, trans), da As New SqlDataAdapter(cmd)
                cmd.CommandTimeout = timeout
                If params IsNot Nothing Then cmd.Parameters.AddRange(params)
                da.Fill(dt)
                ' The parameters are detached so the same SqlParameter objects can be added to
                ' another command, because a parameter can belong to only one collection at a
                ' time.
                cmd.Parameters.Clear()
            End Using
            Return True
        Catch ex As Exception
            ' An empty errMsg suppresses the message box, which leaves False as the only sign of
            ' failure.
            If Not String.IsNullOrEmpty(errMsg) Then blad(errMsg, ex)
            Return False
        End Try
    End Function

    Public Function sql_Exec(ByVal conn As SqlConnection, ByVal run As Boolean, ByVal sql As String, ByVal errMsg As String, Optional ByVal trans As SqlTransaction = Nothing, Optional ByVal params As SqlParameter() = Nothing, Optional ByVal timeout As Integer = 1500) As Boolean
        ' Single-statement form: the text is wrapped in a one-element array and passed to the
        ' overload below.
        Return sql_Exec(conn, run, {sql}, errMsg, trans, params, timeout)
    End Function

    ''' <summary>Wykonuje kolejne polecenia z tymi samymi parametrami. Same puste polecenia to sukces bez wykonania.</summary>
    Public Function sql_Exec(ByVal conn As SqlConnection, ByVal run As Boolean, ByVal sql As String(), ByVal errMsg As String, Optional ByVal trans As SqlTransaction = Nothing, Optional ByVal params As SqlParameter() = Nothing, Optional ByVal timeout As Integer = 1500) As Boolean
        If Not run Then Return False
        ' This check runs before the connection is touched, so no connection is opened for blank
        ' input.
        If sql.All(AddressOf String.IsNullOrWhiteSpace) Then Return True
        Try
            If conn.State <> ConnectionState.Open Then conn.Open()
            Using cmd As New SqlCommand("", conn, trans)
                cmd.CommandTimeout = timeout
                If params IsNot Nothing Then cmd.Parameters.AddRange(params)
                ' One command runs each non-blank statement in array order, and the first
                ' exception skips all later ones.
                For Each s As String In sql.Where(Function(x) Not String.IsNullOrWhiteSpace(x))
                    cmd.CommandText = s
                    cmd.ExecuteNonQuery()
                Next
                cmd.Parameters.Clear()
            End Using
            Return True
        Catch ex As Exception
            If Not String.IsNullOrEmpty(errMsg) Then blad(errMsg, ex)
            Return False
        End Try
    End Function

    ''' <summary>Wartość kolumny z pierwszego wiersza. Brak wiersza lub NULL zostawia wartość i zwraca True.</summary>
    Public Function sql_Select_Value(ByVal conn As SqlConnection, ByVal run As Boolean, ByRef wartosc As Object, ByVal sql As String, ByVal kolumna As String, ByVal errMsg As String, Optional ByVal trans As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 1500, Optional ByVal params As SqlParameter() = Nothing) As Boolean
        Dim dt As New DataTable
        If Not sql_Select(conn, run, dt, sql, errMsg, trans, timeout, params) Then Return False
        ' Only the first row is read. Any further rows are ignored.
        If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)(kolumna)) Then wartosc = dt.Rows(0)(kolumna)
        Return True
    End Function

    Public Function str2sql(ByVal s As String) As String
        ' Each apostrophe is doubled so the text can sit inside a quoted SQL literal; for example,
        ' it's becomes it''s.
        Return s.Replace("'", "''")
    End Function

    ''' <summary>Literał SQL; Unicode=True daje N'...' (dane), False '...' (nazwy, ścieżki).</summary>
    Public Function str2sqlQuot(ByVal s As String, Optional ByVal Unicode As Boolean = False) As String
        ' For example, str2sqlQuot("a'b", True) gives N'a''b'.
        Return If(Unicode, "N'", "'") & str2sql(s) & "'"
    End Function

    ''' <summary>Jedna wartość do connection stringa, w cudzysłowie gdy zawiera ; ' lub ".</summary>
    Public Function NameConnStr(ByVal s As String) As String
        ' A value such as a;b becomes "a;b", and any inner double quote is doubled inside the
        ' surrounding quotes.
        If s.IndexOfAny(New Char() {";"c, "'"c, """"c}) < 0 Then Return s
        Return """" & s.Replace("""", """""") & """"
    End Function

    ''' <summary>Rezerwuje ile identyfikatorów tabeli (spIdentyfikator na ins_ident) i zwraca pierwszy; -1 przy błędzie.</summary>
    Public Function tbl_insIdent_max_id(ByVal conn As SqlConnection, ByVal tabela As String, ByVal ile As Integer, ByVal trans As SqlTransaction) As Integer
        ' id stays -1 when the query fails or returns NULL, because sql_Select_Value leaves its
        ' ByRef value unchanged in both cases.
        Dim id As Integer = -1
        sql_Select_Value(conn, True, id, "DECLARE @P1 int ; EXEC dbo.spIdentyfikator @tabela, @ile, @P1 output ; SELECT @P1 as id", "id", "Błąd pobrania identyfikatora dla tabeli: " & tabela, trans, 1500,
                         {New SqlParameter("@tabela", tabela), New SqlParameter("@ile", ile)})
        Return id
    End Function

    ''' <summary>Nazwa do porównań między bazami. False dodaje COLLATE na wierzchu formy domyślnej (zgodne z jej GROUP BY).</summary>
    Public Function StrTurUpITrim(ByVal wyr As String, Optional ByVal b As Boolean = True) As String
        ' Wrapping the expression in UPPER, LTRIM and RTRIM lets names compare without regard to
        ' case or edge spaces. For example, ("a.nazwa", False) gives UPPER(LTRIM(RTRIM(a.nazwa)))
        ' COLLATE DATABASE_DEFAULT.
        Return "UPPER(LTRIM(RTRIM(" & wyr & ")))" & If(b, "", " COLLATE DATABASE_DEFAULT")
    End Function

    Public Function sql_ListaPolDoSQLa(ByVal conn As SqlConnection, ByVal tabela As String, ByVal trans As SqlTransaction) As String
        ' This uses the connection's current database and the dbo schema, and leaves out the
        ' IDENTITY column.
        Return sql_ListaPolDoSQLaDB(conn, tabela, conn.Database, "dbo", trans, True)
    End Function

    ''' <summary>Pola tabeli po przecinku w kolejności kolumn; BezIdentity pomija kolumnę IDENTITY. "" gdy brak tabeli.</summary>
    Public Function sql_ListaPolDoSQLaDB(ByVal conn As SqlConnection, ByVal tabela As String, ByVal baza As String, ByVal schemat As String, ByVal trans As SqlTransaction, ByVal BezIdentity As Boolean) As String
        Dim dt As New DataTable
        ' The database name goes into the query text, so it is bracketed with any ] doubled.
        ' Schema and table reach the server only inside the OBJECT_ID parameter.
        Dim b As String = "[" & baza.Replace("]", "]]") & "]"
        ' When @bi is 0 every column is kept, and when it is 1 only non-identity columns are kept.
        ' A missing table makes OBJECT_ID NULL, which matches no rows.
        If Not sql_Select(conn, True, dt, "SELECT name FROM " & b & ".sys.columns WHERE object_id=OBJECT_ID(@t) AND (@bi=0 OR is_identity=0) ORDER BY column_id",
                          "Błąd odczytu pól tabeli: " & tabela, trans, 1500, {New SqlParameter("@t", b & ".[" & schemat & "].[" & tabela & "]"), New SqlParameter("@bi", BezIdentity)}) Then Return ""
        ' For example, columns a, b and c give the string a,b,c.
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
    End Function
#End Region

#Region "Daty, wersje, XML, słowniki"
    Public Function dt2str(ByVal d As Object, ByVal forma As Daty2StrEnum) As String
        ' Invariant formatting keeps the digits and separators the same whatever the machine's
        ' culture is.
        Dim x As Date = CDate(d)
        Dim c As CultureInfo = CultureInfo.InvariantCulture
        Select Case forma
            Case Daty2StrEnum.Dt2StrPolska : Return x.ToString("dd.MM.yyyy", c)
            Case Daty2StrEnum.Dt2StrSQL : Return "'" & x.ToString("yyyyMMdd", c) & "'"
            Case Daty2StrEnum.Dt2StrSQLCast : Return "CAST('" & x.ToString("yyyyMMdd", c) & "' AS DATETIME)"
            ' The EPP form is year, month, day, hours in 24-hour time, minutes and seconds,
            ' written with no separators.
            Case Else : Return x.ToString("yyyyMMddHHmmss", c)
        End Select
    End Function

    ''' <summary>Wersja GT jako liczba: "1.5700" i "1.57" dają 5700; tekst nie zaczynający się od "1." daje 0.</summary>
    Public Function WersjaGT(ByVal s As String) As Integer
        ' s & "" turns Nothing into an empty string before matching. Leading whitespace is
        ' allowed, and at most four digits after "1." are read.
        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(s & "", "^\s*1\.(\d{1,4})")
        ' The digits are right-padded to four: 1.5 gives 5000, 1.57 gives 5700, and 1.57000 still
        ' reads only 5700.
        Return If(m.Success, CInt(m.Groups(1).Value.PadRight(4, "0"c)), 0)
    End Function

    Public Function FindDataSubXml(ByVal node As XmlNode, ByVal nazwa As String) As XmlNode
        ' The XmlNode indexer returns the first child element with that name, or Nothing when
        ' there is none.
        Return node(nazwa)
    End Function

    ''' <summary>Tekst podelementu nazwa (Trim gdy obetnij). False gdy go brak.</summary>
    Public Function FindDataXmlType(ByVal node As XmlNode, ByVal nazwa As String, ByRef wartosc As String, Optional ByVal obetnij As Boolean = True) As Boolean
        Dim n As XmlNode = FindDataSubXml(node, nazwa)
        If n Is Nothing Then Return False
        wartosc = If(obetnij, n.InnerText.Trim, n.InnerText)
        Return True
    End Function

    ''' <summary>Liczba z podelementu nazwa. False (wartość bez zmian) gdy go brak lub nie jest liczbą.</summary>
    Public Function FindDataXmlType(ByVal node As XmlNode, ByVal nazwa As String, ByRef wartosc As Integer, Optional ByVal obetnij As Boolean = True) As Boolean
        Dim s As String = "", i As Integer
        ' A text such as 12a or an empty element fails TryParse, so wartosc keeps whatever value
        ' the caller put in it.
        If Not FindDataXmlType(node, nazwa, s, obetnij) OrElse Not Integer.TryParse(s, i) Then Return False
        wartosc = i
        Return True
    End Function

    ''' <summary>Pozycja słownika GT po nazwie (dla kodu kraju także po kodzie UE). ID -1 gdy brak.</summary>
    Public Function PodajGTSlownik(ByVal tekst As String, ByVal rodzaj As EnumSlownikGT, ByVal conn As SqlConnection) As SlownikRezultat
        Dim r As New SlownikRezultat With {.ID = -1, .AtribStr = ""}
        Dim dt As New DataTable
        Dim q As String
        Select Case rodzaj
            Case EnumSlownikGT.Panstwo : q = "SELECT pa_Id, pa_CzlonekUE, pa_KodPanstwaUE FROM dbo.sl_Panstwo WHERE pa_Nazwa=@n"
            ' This lookup matches either the EU code or the name, and when several rows come back
            ' the first one wins.
            Case EnumSlownikGT.KodKrajuPochodzeniaIntrastat : q = "SELECT pa_Id, pa_CzlonekUE, pa_KodPanstwaUE FROM dbo.sl_Panstwo WHERE pa_KodPanstwaUE=@n OR pa_Nazwa=@n"
            Case EnumSlownikGT.Wojewodztwo : q = "SELECT woj_Id FROM dbo.sl_Wojewodztwo WHERE woj_Nazwa=@n"
            Case EnumSlownikGT.CenaSprzedazy : q = "SELECT IDENT FROM dbo.vwPoziomyCen WHERE NAZWA=@n"
            Case EnumSlownikGT.Rabat : q = "SELECT rt_Id FROM dbo.sl_Rabat WHERE rt_Nazwa=@n"
            ' Users are matched on surname, a space and first name, trimmed, so tekst has to be in
            ' that order.
            Case Else : q = "SELECT uz_Id FROM dbo.pd_Uzytkownik WHERE LTRIM (RTRIM (uz_Nazwisko+' '+uz_Imie))=@n"
        End Select
        ' tekst is trimmed before the lookup. A query error shows a message and, like an empty
        ' result, leaves ID at -1.
        If sql_Select(conn, True, dt, q, "Błąd odczytu słownika", Nothing, 1500, {New SqlParameter("@n", tekst.Trim)}) AndAlso dt.Rows.Count > 0 Then
            r.ID = CInt(dt.Rows(0)(0))
            ' Only the two country queries return more than one column, so the attributes are
            ' filled just for them.
            If dt.Columns.Count > 1 Then
                r.AtribBool = CBool(dt.Rows(0)(1))
                r.AtribStr = dt.Rows(0)(2).ToString
            End If
        End If
        Return r
    End Function
#End Region

#Region "Pola plików EPP"
    Public Function Lewo(ByVal o As Object, ByVal n As Integer) As String
        ' For example, Lewo("ABCDEF", 3) gives ABC, and a value shorter than n is returned whole.
        If o Is Nothing OrElse IsDBNull(o) Then Return ""
        Return Strings.Left(o.ToString, n)
    End Function

    Public Function Ch34(ByVal s As String) As String
        ' The text is wrapped in double quotes with inner quotes doubled, so a"b becomes "a""b".
        ' Nothing gives just a pair of quotes.
        Return """" & (s & "").Replace("""", """""") & """"
    End Function

    Public Function NFormat(ByVal d As Object) As String
        ' The number is written with four decimals and a dot: 12.5 gives 12.5000, and -3 gives
        ' -3.0000.
        Return CDec(d).ToString("0.0000", CultureInfo.InvariantCulture)
    End Function

    Public Function DateConv(ByVal d As Object) As String
        ' A default Date, which is also what Nothing converts to, gives an empty field just as
        ' DBNull does.
        If IsDBNull(d) OrElse CDate(d) = Nothing Then Return ""
        Return dt2str(d, Daty2StrEnum.Dt2StrEPP)
    End Function

    Public Function Dateconv2(ByVal d As Object) As String
        ' Unlike DateConv, this does not blank a default Date. It is still formatted as
        ' dd.MM.yyyy.
        If d Is Nothing OrElse IsDBNull(d) Then Return ""
        Return dt2str(d, Daty2StrEnum.Dt2StrPolska)
    End Function

    Public Function Wart(ByVal o As Object) As Decimal
        ' DBNull counts as zero. Anything else goes through CDec, so a numeric string converts
        ' too.
        Return If(IsDBNull(o), 0D, CDec(o))
    End Function

    Public Function Wart0(ByVal o As Object) As Integer
        ' CInt rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
        Return If(IsDBNull(o), 0, CInt(o))
    End Function
#End Region

End Module
