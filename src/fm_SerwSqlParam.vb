''' <summary>
''' Shows and changes the SQL Server login mode and the min and max server memory settings through
''' sqlConn, which must be set before the form loads. On load it reads the current values into
''' StartAuth, StartMinRam and StartMaxRam and fills the controls from them. On OK it builds one
''' batch holding only the settings that differ from those start values and runs it. Both reading
''' and writing are wrapped in Form1.SQLAdvancedFunctions calls, with a second call to restore the
''' previous state whenever ExtendStatus comes back False.
''' </summary>
Public Class fm_SerwSqlParam
    Public sqlConn As SqlClient.SqlConnection

    Public StartMinRam As Long
    Public StartMaxRam As Long
    Public StartAuth As Long

    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_ok.Click
        Dim sql As String
        Dim ExtendStatus As Boolean
        sql = ""
        ExtendStatus = False
        ' Checked before anything is built, so an inverted range sends nothing to the server.
        If num_RamMin.Value > num_RamMax.Value Then
            TipShowUni(num_RamMin, ToolTip1, "Wartość Min większa od Max", True, 1.5D)
            Exit Sub
        End If
        ' Comparing against the values read on load means an unchanged memory setting is not
        ' reconfigured.
        If num_RamMin.Value <> StartMinRam Then
            sql = sql & "EXEC sys.sp_configure N'min server memory (MB)', N'" & num_RamMin.Value.ToString & "'" & NewLine(1)
            sql = sql & "RECONFIGURE WITH OVERRIDE" & NewLine(1)
        End If
        If num_RamMax.Value <> StartMaxRam Then
            sql = sql & "EXEC sys.sp_configure N'max server memory (MB)', N'" & num_RamMax.Value.ToString & "'" & NewLine(1)
            sql = sql & "RECONFIGURE WITH OVERRIDE" & NewLine(1)
        End If
        ' LoginMode 1 is Windows-only and 2 is mixed, so this fires only when the selected button
        ' differs from the stored mode: StartAuth 1 with rb_SQLAuth checked writes 2. If StartAuth
        ' stayed 0 because the read failed, no write is made.
        If (StartAuth = 1 AndAlso rb_SQLAuth.Checked) OrElse (StartAuth = 2 AndAlso rb_WinAuth.Checked) Then
            sql = sql & "EXEC xp_instance_regwrite N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer', N'LoginMode', REG_DWORD, " & If(rb_WinAuth.Checked, "1", "2")
            blad("Zmiana rodzaju autentykacji dla serwera będzie uwzględniona po restarcie usługi serwera SQL", Nothing, Nothing, Nothing)
        End If
        ' wystartowanie zaawansowanych operacji seveer sql
        If Form1.SQLAdvancedFunctions(sqlConn, True, ExtendStatus) Then
            If sql_Exec(sqlConn, True, sql, "Błąd zmiany konfguracji serwera SQL", Nothing, Nothing, 1500) Then
                ' Advanced functions are restored in both the success and failure branches; only
                ' success closes the form.
                If Not ExtendStatus Then Form1.SQLAdvancedFunctions(sqlConn, False, ExtendStatus)
                Me.Close()
            Else
                If Not ExtendStatus Then Form1.SQLAdvancedFunctions(sqlConn, False, ExtendStatus)
            End If
        Else
            blad("Błąd uruchomienia zaawansowanych funkcji konfiguracji", Nothing, Nothing, Nothing)
        End If
    End Sub

    Private Sub bt_anuluj_Click(sender As Object, e As EventArgs) Handles bt_anuluj.Click
        Me.Close()
    End Sub

    Private Sub fm_SerwSqlParam_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim DT As New DataTable
        Dim Sql_edit As String
        Dim ExtendStatus As Boolean
        StartAuth = 0
        StartMinRam = 0
        StartMaxRam = 0

        ' Reads LoginMode from the instance registry key; a failed read or a NULL result leaves
        ' StartAuth at 0.
        If sql_Select(sqlConn, True, DT, "declare @DefaultAuth int ; EXEC xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer', N'LoginMode', @DefaultAuth output ; SELECT @DefaultAuth as Wynik", "Błąd odczytu danych autentykacji serwera SQL", Nothing, 1500, Nothing) Then
            If DT.Rows.Count > 0 Then
                If Not IsDBNull(DT.Rows(0)("Wynik")) Then
                    StartAuth = DT.Rows(0)("Wynik")
                End If
            End If
        End If
        ExtendStatus = False
        ' The memory options are advanced settings, so advanced functions are enabled before
        ' sp_configure is queried; if that fails, both memory values stay 0.
        If Form1.SQLAdvancedFunctions(sqlConn, True, ExtendStatus) Then
            Sql_edit = "exec sp_configure @configname=N'min server memory (MB)'"
            If sql_Select(sqlConn, True, DT, Sql_edit, "Błąd odczytu konfiguracji SQL Min Ram", Nothing, 1500, Nothing) Then
                If DT.Rows.Count > 0 Then
                    ' config_value is the configured value returned by sp_configure for the named
                    ' option.
                    StartMinRam = DT.Rows(0)("config_value")
                End If
            End If
            Sql_edit = "exec sp_configure @configname=N'max server memory (MB)'"
            If sql_Select(sqlConn, True, DT, Sql_edit, "Błąd odczytu konfiguracji SQL Min Ram", Nothing, 1500, Nothing) Then
                If DT.Rows.Count > 0 Then
                    StartMaxRam = DT.Rows(0)("config_value")
                End If
            End If
            ' powrot do starego stanu uprawnien
            If Not ExtendStatus Then
                Form1.SQLAdvancedFunctions(sqlConn, False, ExtendStatus)
            End If
        Else
            blad("Błąd odczytu parametrów konfiguracji. Nie udało się właczyć zaawansowanych funkcji SQL", Nothing, Nothing, Nothing)
        End If

        ' Any value other than 2, including 0 from a failed read, selects Windows authentication.
        If StartAuth = 2 Then
            rb_SQLAuth.Checked = True
        Else    'windows authentication mode
            rb_WinAuth.Checked = True
        End If
        num_RamMin.Value = StartMinRam
        num_RamMax.Value = StartMaxRam
    End Sub
End Class
