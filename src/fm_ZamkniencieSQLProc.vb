' Shows the other sessions connected to a named SQL database and decides whether the caller may go
' on, reporting the answer in OK. ListaPolaczen fills the grid and sets OK, the colours and the
' button captions. A timer counts TimerSec down and runs ListaPolaczen again each time the count
' reaches zero. The caller sets SQLConn, SQLDbName and SQLBlokadaKrytyczna before showing the
' form, because Shown starts the timer. Killing sessions pauses the countdown, sends KILL for each
' SPID, waits up to 30 seconds and then lists the sessions again.
Imports CynoZa.My.Resources
Imports System.Threading
Public Class fm_ZamkniencieSQLProc
  ''' <summary>
  ''' Countdown to the next automatic refresh. A value of -1 pauses it, and ListaPolaczen sets it
  ''' back to 20.
  ''' </summary>
  Private TimerSec As Integer = 20
  Private DTPolaczenia As New DataTable()
  Friend SQLDbName As String = ""
  Friend SQLConn As SqlClient.SqlConnection = Nothing
  ''' <summary>
  ''' Jezeli <c>true</c>, procesowanie nsi może być blokadę krytyczną czy zrobić tylko ostrzeżenie
  ''' </summary>
  ''' <remarks></remarks>
  Friend SQLBlokadaKrytyczna As Boolean = True
  ''' <summary>
  ''' Odpowiedź czy można procesować bez konsekwencji
  ''' </summary>
  Friend OK As Boolean = False
  ''' <summary>
  ''' Set by bt_Zamknij to cut short the wait after killing sessions. The wait loop checks it after
  ''' each DoEvents.
  ''' </summary>
  Private Przerwij As Boolean = False
  Private Sub lk_Odswiez_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_Odswiez.LinkClicked
    ListaPolaczen()
  End Sub
  Private Sub fm_ZamkniencieSQLProc_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.F5 Then lk_Odswiez_LinkClicked(Nothing, Nothing)
  End Sub
  ''' <summary>
  ''' Czytanie aktualnych połaczeń z bazą danych.  Funkja zwraca odpowiedź czy procesowanie możliwe
  ''' </summary>
  ''' <returns>
  ''' <c>true</c> - możliwe procedowanie nie potrzeba czekać 
  ''' <c>false</c> - Czeka się para połączeń. Te połaczenia nalezy siłowo zamknąc 
  ''' </returns>
  Friend Function ListaPolaczen() As Boolean
    If SQLConn IsNot Nothing Then
      ' The current process id is passed so the list can leave out this application's own session.
      DTPolaczenia = Form1.DtKtoPolaczonyBazaGTShared(SQLDbName, False, Process.GetCurrentProcess().Id, SQLConn)
      If DTPolaczenia IsNot Nothing AndAlso DTPolaczenia.Columns.Count > 0 Then
        dgv.DataSource = DTPolaczenia
        ' Both columns are expected in the result. SPID is only hidden and stays in the table,
        ' where the kill loop reads it.
        dgv.Columns("hostprocess").Visible = False
        dgv.Columns("SPID").Visible = False
        If DTPolaczenia.Rows.Count > 0 Then
          tx_info.Text = "Istnięją połączenia do bazy danych. "
          If SQLBlokadaKrytyczna Then
            tx_info.Text += "Bez ich zamknięnia nie można kontynuować"
            tx_info.ForeColor = Color.Red
            OK = False
            bt_Zamknij.Text = "&Przerwij"
          Else
            tx_info.Text += "Kontynuowanie możliwe, ale nie zalecane"
            tx_info.ForeColor = Color.Orange
            ' Even when continuing is allowed, OK stays False while sessions exist, so the caller
            ' gets True only when the list is empty.
            OK = False
            bt_Zamknij.Text = "&Kontynuuj"
          End If
          bt_przerwij.Visible = False
          lk_ZakonczProcesy.Visible = True
        Else
          tx_info.Text = "Brak połączeń. Można bezpieczenie kontynuować"
          tx_info.ForeColor = Color.Green
          bt_Zamknij.Text = "&Kontynuuj"
          bt_przerwij.Visible = True
          lk_ZakonczProcesy.Visible = False
          OK = True
        End If
      Else
        ' A table with no columns is taken to mean no sessions, and the grid is left as it was.
        OK = True               'nie ma połaczeń
      End If
      TimerSec = 20
    Else
      ' With no connection TimerSec is not reset, so the countdown stays stopped.
      OK = False
    End If
    Return OK
  End Function

  Private Sub fm_ZamkniencieSQLProc_Close(sender As Object, e As System.EventArgs) Handles Me.FormClosing
    Timer1.Stop()
  End Sub

  Private Sub bt_Zamknij_Click(sender As System.Object, e As System.EventArgs) Handles bt_Zamknij.Click
    Przerwij = True
    Me.Close()
  End Sub

  Private Sub fm_ZamkniencieSQLProc_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
    Timer1.Start()
    tx_DbName.Text = SQLDbName
  End Sub

  Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
    ' At zero the count is parked at -1, and ListaPolaczen normally resets it to 20, which
    ' restarts the countdown.
    If TimerSec = 0 Then
      TimerSec = -1
      ListaPolaczen()
    End If
    If TimerSec > 0 Then
      lk_Odswiez.Text = "Odśwież listę połączeń (" + TimerSec.ToString() + ")"
      lk_Odswiez.Refresh()
      Application.DoEvents()
      TimerSec -= 1
    End If
  End Sub
  Private Sub lk_ZakonczProcesy_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lk_ZakonczProcesy.LinkClicked
    Dim i As Integer
    ' Pausing the countdown stops a tick from refreshing the list while the rows are being killed.
    TimerSec = -1
    lk_Odswiez.Enabled = False
    lk_ZakonczProcesy.Enabled = False
    Application.DoEvents()
    Przerwij = False
    lb_zamykam.Visible = True
    lb_zamykam.Text = "Zamykam połączenia"
    lb_zamykam.Refresh()
    Application.DoEvents()
    For Each drr As DataRow In DTPolaczenia.Rows
      ' Each SPID passes through CInt, so only a number goes into the KILL statement.
      Wspolne_RALSAZA.sql_Exec(SQLConn, True, "KILL " + CInt(drr("SPID")).ToString() + ";", Nothing, Nothing, Nothing, 10)
    Next
    ' 150 steps of 200 ms give a 30-second wait, and i/5 shows the seconds left (for example,
    ' i=150 shows 30). DoEvents keeps the form responsive, so bt_Zamknij can end the wait early.
    For i = 150 To 1 Step -1 : If Przerwij Then Exit For
      lb_zamykam.Text = "Zamykam połączenia....Czekam jeszcze " + Int(i / 5).ToString() + " s. czy połączenia się nie odświeżą"
      lb_zamykam.Refresh()
      Application.DoEvents()
      Thread.Sleep(200)
    Next
    lb_zamykam.Text = "Odświeżam listę połączeń"
    lb_zamykam.Refresh()
    Application.DoEvents()
    ListaPolaczen()
    lb_zamykam.Text = ""
    lb_zamykam.Visible = False
    lk_Odswiez.Enabled = True
    lk_ZakonczProcesy.Enabled = True
  End Sub
  Private Sub bt_przerwij_Click(sender As Object, e As EventArgs) Handles bt_przerwij.Click
    ' Unlike bt_Zamknij, this button clears OK, so closing the form here always reports that
    ' processing may not go on.
    OK = False
    Me.Close()
  End Sub
End Class
