''' <summary>
''' Login dialog that checks the typed login and password against values held on Form1, and on a
''' match sets Form1.bLoginOk and closes. The OK button and the Enter key in the password box run
''' the same check, which counts attempts in LoginAttempts. After a fourth failure, or on cancel,
''' the whole application ends. On load, Label3 is used to measure the license text and pick a font
''' size for LicenseBox.
''' </summary>
Public Class login_check
    Public gt_pass_coded As String

    Public LoginAttempts As Byte = 0

    Private Sub bt_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        chkpsw()
    End Sub

    Private Sub chkpsw()
        LoginAttempts += 1
        Dim pass As String
        ' With no Haslo_Serwis, the password is okNip without dashes and spaces, so "12-34 5"
        ' becomes "12345". The typed password is stripped the same way.
        If String.IsNullOrEmpty(Form1.Haslo_Serwis) Then
            pass = Form1.okNip.Replace("-", "").Replace(" ", "")
        Else
            pass = Form1.Haslo_Serwis
        End If
        ' The login match ignores spaces and case; the password match is case-sensitive.
        If gt_pass.Text.Trim.Replace(" ", "").Replace("-", "") = pass _
        And gt_login.Text.ToString.Trim.Replace(" ", "").ToUpper = Form1.Login_Serwis.Trim.ToUpper.Replace(" ", "") Then
            Form1.bLoginOk = True
            Me.Close()
        Else
            ' The counter is raised before this test, so the first three failures show a tip and
            ' the fourth ends the program.
            If LoginAttempts > 3 Then
                End
                Exit Sub
            End If

            tipshow(OkButton, "Błędne" & NewLine(1) & "login/hasło")
            gt_pass.Text = ""
            gt_pass.Focus()
        End If

    End Sub
    Sub tipshow(ByVal obj As Control, ByVal tekst As String)

        ' The tip is anchored at the control's horizontal center, half its height below its
        ' bottom: Y=100 with height 20 gives Y=130.
        ToolTip1.Show(tekst, Me, CInt(obj.Location.X + obj.Size.Width / 2), CInt(obj.Location.Y + 1.5 * obj.Size.Height), 1)
        ToolTip1.Show(tekst, Me, CInt(obj.Location.X + obj.Size.Width / 2), CInt(obj.Location.Y + 1.5 * obj.Size.Height), 5000)

    End Sub

    Private Sub bt_anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        End
    End Sub

    Private Sub gt_pass_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gt_pass.KeyDown
        If e.KeyCode = Keys.Return Then chkpsw()
    End Sub

    Private Sub login_check_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim font_size As Single = 15
        If Form1.bWersjaPlus Then
            lb_nazwa_programu.Text = "SERWIS GT2 PLUS"
            lb_nazwa_programu.Location = New System.Drawing.Point(155, 44)
        End If

        Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold)
        Label3.Text = LicenseBox.Text.Trim
        Application.DoEvents()
        ' The font shrinks in 0.25-point steps until the text is at most 460 pixels wide, or the
        ' size reaches 5.
        While Label3.Width > 460 And font_size > 5
            font_size -= 0.25
            Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", font_size, System.Drawing.FontStyle.Bold)
            Me.Refresh()
            Application.DoEvents()
        End While
        LicenseBox.Font = Label3.Font
        Label3.Text = "Logowanie do programu"
        Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular)

        Application.DoEvents()
    End Sub
End Class
