''' <summary>
''' Lets the user pick a script file and loads its whole text into tx_Skrypt, and closes the form on
''' request. The load runs only after the open dialog returns OK; size, existence and read errors
''' are passed to blad instead of loading.
''' </summary>
Public Class fm_WlasnySkryptSQL
    Private Sub bt_zamknij_Click(sender As Object, e As EventArgs) Handles bt_zamknij.Click
        Me.Close()
    End Sub

    Private Sub bt_wczytaj_skrypt_Click(sender As Object, e As EventArgs) Handles bt_wczytaj_skrypt.Click
        'ofd_plik_txt
        Dim naz_pliku_def As String
        Dim ofd_plik_txt As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        ofd_plik_txt.InitialDirectory = "C:\"
        ofd_plik_txt.Filter = "Pliki sql (*.sql)|*.sql|Pliki txt (*.txt)|*.txt|Wszystkie pliki (*.*)|*.*"
        ofd_plik_txt.FilterIndex = 1
        ofd_plik_txt.RestoreDirectory = True
        ofd_plik_txt.Title = "Wybierz plik ze skryptem SQL"
        ' Cancelling the dialog skips everything except disposing it below.
        If ofd_plik_txt.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            naz_pliku_def = ofd_plik_txt.FileName
            Try
                If System.IO.File.Exists(naz_pliku_def) Then
                    Dim info As System.IO.FileInfo
                    info = New System.IO.FileInfo(naz_pliku_def) 'wczytanie pliku
                    ' 4194304 is 4 × 1024 × 1024 bytes; the strict comparison also rejects a file
                    ' of exactly that size.
                    If info.Length < 4194304 Then 'sprawdzenie czy plik nie jest za duży 4Mb
                        bt_wczytaj_skrypt.Focus()
                        ' Pumping messages and refreshing around the cursor change lets the wait
                        ' cursor appear before the blocking read starts.
                        System.Windows.Forms.Application.DoEvents()
                        Me.Refresh()
                        Me.Cursor = Cursors.WaitCursor
                        Me.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                        Dim fileReader As System.IO.StreamReader
                        ' The text is decoded with Windows code page 1250.
                        fileReader = New System.IO.StreamReader(naz_pliku_def, System.Text.Encoding.GetEncoding(1250))
                        tx_Skrypt.Text = fileReader.ReadToEnd()
                        fileReader.Close()
                        fileReader.Dispose()
                    Else
                        blad("Plik ze skryptem jest za duży. Maksymalny rozmiar to 4Mb", Nothing, Nothing, Nothing)
                    End If
                Else
                    blad("Plik nie istnieje lub brak jest do niego dostępu" & NewLine(1) & naz_pliku_def, Nothing, Nothing, Nothing)
                End If
            Catch ex As Exception
                blad("~Błąd odczytu pliku.", ex, Nothing, Nothing)
            End Try
            ' Placed after the Try, so the cursor is reset whether the load succeeded or failed.
            Me.Cursor = Cursors.Default
            System.Windows.Forms.Application.DoEvents()
        End If
        ofd_plik_txt.Dispose()
    End Sub

End Class
