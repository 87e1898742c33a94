' Shows progress and result text in a window. Other code appends plain text through DodajTekst, or
' tagged text through DodajTekstRTF, which splits the string at simple tags and passes each run
' with its current style to DodajTxtRtf. After each append the box is scrolled to the bottom and
' the form repainted. Application.DoEvents then lets the window update while the calling code
' keeps working. The abort button only sets the public Przerwij field and the Shown handler sets
' InitOK, both left for other code to read, and PokazPrzyciski puts the window into its finished
' state.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Class result

    ''' <summary>
    ''' Set to True by the abort button; nothing in this class sets it back to False.
    ''' </summary>
    Public Przerwij As Boolean = False
    ''' <summary>
    ''' Becomes True only at the end of the Shown handler.
    ''' </summary>
    Public InitOK As Boolean = False

    Private Sub bt_zamknij_Click(sender As Object, e As EventArgs) Handles bt_zamknij.Click
        Close()
    End Sub

    Private Sub KopiujDoSchowkaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KopiujDoSchowkaToolStripMenuItem.Click
        Try
            ' Copies the box's text as plain Unicode text, so colours and font styles are not
            ' carried to the clipboard.
            Clipboard.SetDataObject(New DataObject(DataFormats.UnicodeText, tx_Opis.Text))
        Catch ex As Exception
            blad("Bład kopiowania danych do schowka.", ex, Nothing, Nothing)
        End Try
    End Sub

    Private Sub bt_przerwij_Click(sender As Object, e As EventArgs) Handles bt_przerwij.Click
        Przerwij = True
    End Sub

    ''' <summary>
    ''' WM_VSCROLL with SB_BOTTOM asks the control to scroll its vertical bar to the end.
    ''' </summary>
    Private Const WM_VSCROLL As Integer = &H115
    Private Const SB_BOTTOM As Integer = 7

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function SendMessage(hWnd As IntPtr, wMsg As Integer, wParam As IntPtr, lParam As IntPtr) As Integer
    End Function

    Public Shared Sub ScrollToBottom(tb As RichTextBox)
        ' user32.dll is a Windows library, so on Unix platforms the call is skipped and the box is
        ' not scrolled here.
        If Environment.OSVersion.Platform <> PlatformID.Unix Then
            SendMessage(tb.Handle, WM_VSCROLL, CType(SB_BOTTOM, IntPtr), IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' Appends one run of text and styles only that run, by selecting from the old end of the box
    ''' to the new end.
    ''' </summary>
    Private Sub DodajTxtRtf(sTekst As String, bBold As Boolean, bItalic As Boolean, txColor As Color)
        Dim stylOpis As FontStyle = FontStyle.Regular
        If bBold Then
            ' Each style flag is added at most once, so + acts as Or: Bold (1) plus Italic (2)
            ' gives 3, both styles.
            stylOpis = stylOpis + FontStyle.Bold
        End If
        If bItalic Then
            stylOpis = stylOpis + FontStyle.Italic
        End If
        Dim start As Integer = tx_Opis.TextLength ' point to the end of the text area
        tx_Opis.AppendText(sTekst)
        Dim stop_ As Integer = tx_Opis.TextLength ' re-establish the end
        tx_Opis.Select(start, stop_ - start) ' select the text we recently added

        tx_Opis.SelectionColor = txColor
        ' Keeps the family and size of the selection's font and changes only the style.
        tx_Opis.SelectionFont = New Font(tx_Opis.SelectionFont.FontFamily, tx_Opis.SelectionFont.Size, stylOpis)
        tx_Opis.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' poczatek marks the start of text not yet written and i scans forward. On a recognised tag,
    ''' the pending text from poczatek to i is written with the style in force before the tag. Then
    ''' i moves onto the tag's closing '&gt;' and poczatek to the character after it.
    ''' </summary>
    Public Sub DodajTekstRTF(Opis As String, ToFront As Boolean)

        Dim i As Integer = 0
        Dim lenOpis As Integer
        Dim poczatek As Integer = 0
        Dim tmpLastTag As Integer
        Dim aktKolor As Color
        Dim bBold As Boolean = False
        Dim bItalic As Boolean = False


        ' <cr> in any letter case becomes a line break before scanning, so lenOpis is the length
        ' of the replaced string.
        Opis = Regex.Replace(Opis, "<cr>", Environment.NewLine, RegexOptions.IgnoreCase)
        lenOpis = Opis.Length

        While i < lenOpis

            ' Only a '<' with at least one character after it is tested as a tag start.
            If (Opis.Substring(i, 1) = "<") AndAlso (Opis.Length > i + 1) Then

                tmpLastTag = Opis.IndexOf(">", i + 1)
                ' A '<' with no later '>' stays as plain text.
                If (tmpLastTag > 0) Then
                    Dim tmpTag As String = Opis.Substring(i, tmpLastTag - i + 1)
                    ' bold
                    If tmpTag.ToUpper = "<B>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        ' Example: in "ab<B>cd", i is 2 at '<'. "ab" is written, i becomes 4 (the
                        ' '>') and poczatek 5, and the increment at the loop end moves i to 5, the
                        ' 'c'.
                        i = i + 2
                        poczatek = i + 1
                        bBold = True
                    End If
                    If tmpTag.ToUpper = "</B>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + 3
                        poczatek = i + 1
                        bBold = False
                    End If
                    ' italic
                    If tmpTag.ToUpper = "<I>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + 2
                        poczatek = i + 1
                        bItalic = True
                    End If
                    If tmpTag.ToUpper = "</I>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + 3
                        poczatek = i + 1
                        bItalic = False
                    End If
                    ' Color
                    If tmpTag.ToUpper = "<RED>" OrElse tmpTag.ToUpper = "<R>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        ' Colour tags have short and long forms, so the jump uses the tag's own
                        ' length to land on its '>'.
                        i = i + (tmpTag.Length - 1)
                        poczatek = i + 1
                        aktKolor = Color.Red
                    End If
                    If tmpTag.ToUpper = "</RED>" OrElse tmpTag.ToUpper = "</R>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + (tmpTag.Length - 1)
                        poczatek = i + 1
                        ' Closing a colour tag returns to the system control text colour, not to
                        ' the colour in force before it, so colours do not nest.
                        aktKolor = Color.FromArgb(SystemColors.ControlText.ToArgb)
                    End If
                    ' GREEN
                    If tmpTag.ToUpper = "<GREEN>" OrElse tmpTag.ToUpper = "<G>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + (tmpTag.Length - 1)
                        poczatek = i + 1
                        aktKolor = Color.Green
                    End If
                    If tmpTag.ToUpper = "</GREEN>" OrElse tmpTag.ToUpper = "</G>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + (tmpTag.Length - 1)
                        poczatek = i + 1
                        aktKolor = Color.FromArgb(SystemColors.ControlText.ToArgb)
                    End If
                    ' Color Blue
                    If tmpTag.ToUpper = "<BLUE>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + (tmpTag.Length - 1)
                        poczatek = i + 1
                        aktKolor = Color.Blue
                    End If
                    If tmpTag.ToUpper = "</BLUE>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + (tmpTag.Length - 1)
                        poczatek = i + 1
                        aktKolor = Color.FromArgb(SystemColors.ControlText.ToArgb)
                    End If
                    ' YELLOW
                    If tmpTag.ToUpper = "<YELLOW>" OrElse tmpTag.ToUpper = "<Y>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + (tmpTag.Length - 1)
                        poczatek = i + 1
                        aktKolor = Color.Yellow
                    End If
                    If tmpTag.ToUpper = "</YELLOW>" OrElse tmpTag.ToUpper = "</Y>" Then
                        If (i - poczatek > 0) Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
                        i = i + (tmpTag.Length - 1)
                        poczatek = i + 1
                        aktKolor = Color.FromArgb(SystemColors.ControlText.ToArgb)
                    End If
                End If
            End If

            i = i + 1

            ' Once the scan passes the end, the remaining pending text is written with the current
            ' style. If the string ended in a tag, this run is empty. An empty Opis skips the loop
            ' and writes nothing.
            If i >= lenOpis Then DodajTxtRtf(Opis.Substring(poczatek, i - poczatek), bBold, bItalic, aktKolor)
        End While
        ScrollToBottom(tx_Opis)
        tx_Opis.Refresh()

        ' Setting TopMost briefly lifts the window above others. DoEvents lets that take effect
        ' before TopMost is cleared, so the form does not stay on top.
        If ToFront Then
            Me.TopMost = True
            Me.BringToFront()
        End If
        Me.Refresh()
        If ToFront Then
            Application.DoEvents()
            Me.TopMost = False
        End If
        ' Processes pending window messages so the repaint and button clicks such as abort are
        ' handled while the caller keeps running.
        Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Appends text as it is, with no tag parsing or styling.
    ''' </summary>
    Public Sub DodajTekst(Opis As String)
        tx_Opis.AppendText(Opis)
        ScrollToBottom(tx_Opis)
        tx_Opis.Refresh()
        Me.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Switches the form to its finished state: the close button and control box are shown, the
    ''' abort button is hidden, and the progress bar is set to full and hidden.
    ''' </summary>
    Public Sub PokazPrzyciski()
        bt_zamknij.Visible = True
        Me.ControlBox = True
        bt_przerwij.Visible = False
        pg1.Value = 100
        pg1.Visible = False
        Me.Refresh()
        Application.DoEvents()
        bt_zamknij.Focus()
        Application.DoEvents()
        Me.BringToFront()
        ' TopMost on then off raises the window once without leaving it always on top.
        Me.TopMost = True
        Me.TopMost = False
        Focus()
    End Sub

    Private Sub result_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If tx_Opis.Text.Length > 0 Then tx_Opis.AppendText(" ")

        Me.TopMost = True
        Me.Activate()
        Me.BringToFront()
        Application.DoEvents()
        Me.TopMost = False
        Application.DoEvents()
        ' Set last, after the window has been raised and pending messages processed.
        InitOK = True
    End Sub
End Class
