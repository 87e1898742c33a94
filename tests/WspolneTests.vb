Imports System.Data.SqlClient
Imports System.Xml
Imports CynoZa
Imports CynoZa.JR.Utils.GUI.Forms

Public Class WspolneTests

    <Fact>
    Public Sub Cytowanie_SQL_i_connection_stringa()
        ' Quotes are doubled and the value is wrapped in single quotes. True adds the N prefix,
        ' and the default gives a plain literal.
        Assert.Equal("'C:\a''b.bak'", str2sqlQuot("C:\a'b.bak", False))
        Assert.Equal("N'O''Hara'", str2sqlQuot("O'Hara", True))
        Assert.Equal("'wy_plik'", str2sqlQuot("wy_plik"))
        ' Each server name, whether it contains a backslash, semicolon or quotes, must pass
        ' through NameConnStr and read back unchanged as the builder's DataSource.
        For Each v As String In {"srv\SQL", "a;b", "p'a""s;"}
            Assert.Equal(v, New SqlConnectionStringBuilder("server=" & NameConnStr(v) & ";uid=u").DataSource)
        Next
    End Sub

    <Fact>
    Public Sub Daty_w_formach_programu_SQL_i_EPP()
        Dim d As New Date(2024, 1, 31, 13, 5, 9)
        Assert.Equal("31.01.2024", dt2str(d, Daty2StrEnum.Dt2StrPolska))
        Assert.Equal("'20240131'", dt2str(d, Daty2StrEnum.Dt2StrSQL))
        Assert.Equal("CAST('20240131' AS DATETIME)", dt2str(d, Daty2StrEnum.Dt2StrSQLCast))
        ' Date and time are packed as yyyyMMddHHmmss, while the default Date gives an empty
        ' string.
        Assert.Equal("20240131130509", DateConv(d))
        Assert.Equal("", DateConv(New Date))
        Assert.Equal("", Dateconv2(DBNull.Value))
    End Sub

    <Fact>
    Public Sub WersjaGT_stara_nowa_i_brak()
        ' Four-part text takes the second part as it is. A two-digit second part is scaled by 100,
        ' so 1.87 gives 8700 and 1.08 gives 800. 3.50 and empty text both give 0.
        Assert.Equal(5700, WersjaGT("1.5700.0000"))
        Assert.Equal(8700, WersjaGT("1.87"))
        Assert.Equal(800, WersjaGT("1.08"))
        Assert.Equal(0, WersjaGT("3.50"))
        Assert.Equal(0, WersjaGT(""))
    End Sub

    <Fact>
    Public Sub Odczyt_z_XML()
        Dim x As New XmlDocument
        x.LoadXml("<m><Rodzaj> 2 </Rodzaj><Zly>abc</Zly><SQLSelect> SELECT 1 </SQLSelect><Trigger><Obiekt/></Trigger></m>")
        Dim n As XmlNode = x.DocumentElement, i As Integer = -1, s As String = ""
        Assert.True(FindDataXmlType(n, "Rodzaj", i) AndAlso i = 2)
        i = -1
        ' A non-numeric value or a missing tag returns False and leaves the output variable at its
        ' old value.
        Assert.False(FindDataXmlType(n, "Zly", i) OrElse FindDataXmlType(n, "Brak", i))
        Assert.Equal(-1, i)
        ' Text values are trimmed unless False is passed.
        Assert.True(FindDataXmlType(n, "SQLSelect", s, False) AndAlso s = " SELECT 1 ")
        Assert.True(FindDataXmlType(n, "SQLSelect", s) AndAlso s = "SELECT 1")
        Assert.Equal("Obiekt", FindDataSubXml(n, "Trigger").FirstChild.Name)
        Assert.Null(FindDataSubXml(n, "Constraint_Check"))
    End Sub

    <Fact>
    Public Sub SQL_run_False_pusty_skrypt_i_brak_serwera()
        ' The test expects no server at port 9 of the loopback address; the 2 second timeout keeps
        ' the failures quick.
        Dim c As New SqlConnection("server=127.0.0.1,9;uid=u;pwd=p;Connection Timeout=2")
        Dim dt As New DataTable, v As Object = 7
        dt.Columns.Add("stara")
        dt.Rows.Add("x")
        ' With False as the second argument, all three calls return False and leave the table and
        ' v untouched.
        Assert.False(sql_Select(c, False, dt, "SELECT 1", Nothing))
        Assert.False(sql_Exec(c, False, "SELECT 1", Nothing))
        Assert.False(sql_Select_Value(c, False, v, "SELECT 1 AS a", "a", Nothing))
        Assert.Equal(1, dt.Rows.Count)
        ' An empty script returns True and leaves the connection closed. With True, a failing
        ' select clears the table's rows and columns but leaves v at 7.
        Assert.True(sql_Exec(c, True, "", "nie pokazywać"))
        Assert.Equal(ConnectionState.Closed, c.State)
        Assert.False(sql_Select(c, True, dt, "SELECT 1", Nothing))
        Assert.Equal(0, dt.Rows.Count + dt.Columns.Count)
        Assert.Equal(7, v)
    End Sub

    <Fact>
    Public Sub Pola_EPP()
        Assert.Equal("PW", Lewo("PW", 3))
        Assert.Equal("abc", Lewo("abcdef", 3))
        Assert.Equal("", Lewo(DBNull.Value, 3))
        Assert.Equal("""a""""b""", Ch34("a""b"))
        ' Formats with four decimals and a dot separator.
        Assert.Equal("1234.5000", NFormat(1234.5D))
        Assert.Equal(0D, Wart(DBNull.Value))
        Assert.Equal(3, Wart0(3L))
    End Sub

    <Fact>
    Public Sub FlexibleMessageBox_znaczniki_i_przycisk_domyslny()
        Dim tekst As String = "", gruby As Boolean, t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim f As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                               Dim rtb As RichTextBox = f.Controls.OfType(Of RichTextBox).First
                               tekst = rtb.Text
                               rtb.Select(rtb.Text.IndexOf("dalej"), 5)
                               gruby = rtb.SelectionFont.Bold
                               CType(f.AcceptButton, Button).PerformClick()
                           End Sub
        t.Start()
        ' Show is modal, so the timer tick runs on the UI thread while it waits. The tick inspects
        ' the newest open form and presses its accept button, which gives No because Button2 is
        ' the default. The tags add no characters of their own, only bold text and a line break.
        Dim r = FlexibleMessageBox.Show("<c><b>Uwaga</b><cr><d>Czy <b>dalej</b> ?", "Pytanie", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        Assert.Equal(DialogResult.No, r)
        Assert.Equal("Uwaga" & vbLf & "Czy dalej ?", tekst)
        Assert.True(gruby)
    End Sub
End Class
