Public Class fm_wzdomyslny

    ''' <summary>
    ''' OK closes only with a template chosen, since the caller indexes wzr with it.
    ''' </summary>
    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_ok.Click
        If cmb_NazwaWzorca.SelectedIndex = -1 Then
            TipShowUni(cmb_NazwaWzorca, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
