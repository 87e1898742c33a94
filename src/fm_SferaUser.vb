''' <summary>
''' Dialog for choosing a Navireo user: Cancel is True only when it is closed with the cancel
''' button, and OK closes it only once a user is selected.
''' </summary>
Public Class fm_SferaUser
    Public Cancel As Boolean = False

    Private Sub bt_anuluj_Click(sender As Object, e As EventArgs) Handles bt_anuluj.Click
        Cancel = True
        Me.Close()
        Exit Sub
    End Sub

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        If Me.cmb_ikt_pdm_usr_Sfera.SelectedIndex = -1 Then
            TipShowUni(Me.cmb_ikt_pdm_usr_Sfera, Me.ToolTip1, "Wybierz użytkownika Navireo", True, 1.5D)
            Exit Sub
        End If
        Me.Close()
        Exit Sub
    End Sub
End Class
