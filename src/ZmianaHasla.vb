''' <summary>
''' Form where the user enters a new password twice along with the current master and service
''' passwords. Both new-password boxes share one equality check that tints them pink while they
''' differ. The save handler repeats that check, then the length rule, then compares the current
''' passwords with values held on Form1. Each failure shows a tooltip on the save button and stops
''' the handler.
''' </summary>
Public Class ZmianaHasla

    ''' <summary>
    ''' Mirrors the other TextChanged handler, so the tint is correct whichever box was edited last.
    ''' </summary>
    Private Sub tx_new_login2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tx_new_login2.TextChanged
        If tx_new_login.Text <> tx_new_login2.Text Then
            tx_new_login.BackColor = Color.LightPink
            tx_new_login2.BackColor = Color.LightPink
        Else
            tx_new_login.BackColor = Color.White
            tx_new_login2.BackColor = Color.White
        End If
    End Sub

    Private Sub tx_new_login_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tx_new_login.TextChanged
        If tx_new_login.Text <> tx_new_login2.Text Then
            tx_new_login.BackColor = Color.LightPink
            tx_new_login2.BackColor = Color.LightPink
        Else
            tx_new_login.BackColor = Color.White
            tx_new_login2.BackColor = Color.White
        End If
    End Sub

    Private Sub bt_anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        Me.Close()
    End Sub

    Private Sub bt_zapisz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_zapisz.Click

        If tx_new_login.Text <> tx_new_login2.Text Then
            Wspolne_RALSAZA.TipShowUni(bt_zapisz, ToolTip1, "Różne" & vbCrLf & "nowe" & vbCrLf & "hasła", False)
            Exit Sub
        End If

        ' Trim only feeds the empty test while length counts the raw text, so ten spaces fail as
        ' empty and a 9-character password is rejected while 10 passes.
        If String.IsNullOrEmpty(tx_new_login.Text.Trim) Or String.IsNullOrEmpty(tx_new_login2.Text.Trim) Or tx_new_login.Text.Length < 10 Or tx_new_login2.Text.Length < 10 Then
            Wspolne_RALSAZA.TipShowUni(bt_zapisz, ToolTip1, "Zbyt" & vbCrLf & "krótkie" & vbCrLf & "nowe" & vbCrLf & "hasło", False)
            Exit Sub
        End If

        ' A mismatch in either current password rejects the save.
        If tx_master_pass.Text <> Form1.Master_Haslo_Serwis Or tx_pass_login.Text <> Form1.Haslo_Serwis Then
            Wspolne_RALSAZA.TipShowUni(bt_zapisz, ToolTip1, "Błędne hasła", False)
            Exit Sub
        End If


    End Sub

    Private Sub ZmianaHasla_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shows Form1's stored password expiry date when the form opens.
        dt1.Value = Form1.Data_Waznosci_Hasla
    End Sub
End Class
