Namespace JR.Utils.GUI.Forms

    ''' <summary>
    ''' Okno komunikatu o zmiennym rozmiarze. Znaczniki: &lt;cr&gt; nowa linia, &lt;b&gt;...&lt;/b&gt;
    ''' pogrubienie, &lt;c&gt; wyśrodkowanie od tego akapitu, &lt;d&gt; lub &lt;/c&gt; powrót do lewej.
    ''' </summary>
    Public Class FlexibleMessageBox

        ''' <summary>
        ''' Builds a sizable modal form with a read-only RichTextBox for the text, a button panel at
        ''' the bottom and an optional icon on the left. It returns the result of the clicked
        ''' button.
        ''' </summary>
        Public Shared Function Show(ByVal text As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                    Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            ' Any button set other than YesNo and YesNoCancel gets a single OK, so OKCancel shows
            ' only OK.
            Dim wyniki() As DialogResult = If(buttons = MessageBoxButtons.YesNo, {DialogResult.Yes, DialogResult.No},
                                           If(buttons = MessageBoxButtons.YesNoCancel, {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}, {DialogResult.OK}))
            Using f As New Form, rtb As New RichTextBox, pnl As New FlowLayoutPanel
                f.Text = caption
                f.StartPosition = FormStartPosition.CenterScreen
                f.FormBorderStyle = FormBorderStyle.Sizable
                f.MinimizeBox = False
                f.MaximizeBox = False
                f.ShowInTaskbar = False
                rtb.ReadOnly = True
                rtb.BorderStyle = BorderStyle.None
                rtb.BackColor = SystemColors.Control
                rtb.Dock = DockStyle.Fill
                rtb.Font = SystemFonts.MessageBoxFont
                f.Controls.Add(rtb)
                ' Formatowanie wpisane przed utworzeniem uchwytu ginie pod Mono.
                Dim uchwyt As IntPtr = rtb.Handle
                Wpisz(rtb, text)
                pnl.Dock = DockStyle.Bottom
                pnl.AutoSize = True
                pnl.FlowDirection = FlowDirection.RightToLeft
                ' The panel flows right to left, so adding buttons from last to first leaves them
                ' in wyniki order when read left to right, for example Tak, Nie, Anuluj.
                For i As Integer = wyniki.Length - 1 To 0 Step -1
                    Dim bt As New Button With {.DialogResult = wyniki(i), .Text = If(wyniki(i) = DialogResult.Yes, "Tak", If(wyniki(i) = DialogResult.No, "Nie", If(wyniki(i) = DialogResult.Cancel, "Anuluj", "OK")))}
                    pnl.Controls.Add(bt)
                    ' Button1, Button2 and Button3 are 0, 256 and 512, so dividing by 256 gives
                    ' indexes 0, 1 and 2. With YesNo and Button2, Nie becomes the accept button.
                    ' If the index is past the last button, as with Button3 and OK only, the i = 0
                    ' fallback picks the first button.
                    If i = CInt(defaultButton) \ 256 OrElse (i = 0 AndAlso f.AcceptButton Is Nothing) Then f.AcceptButton = bt
                Next
                Dim ik As Icon = Nothing
                Select Case icon
                    Case MessageBoxIcon.Error : ik = SystemIcons.Error
                    Case MessageBoxIcon.Question : ik = SystemIcons.Question
                    Case MessageBoxIcon.Warning : ik = SystemIcons.Warning
                    Case MessageBoxIcon.Information : ik = SystemIcons.Information
                End Select
                ' Icons other than these four leave ik empty, so no picture is added.
                If ik IsNot Nothing Then f.Controls.Add(New PictureBox With {.Image = ik.ToBitmap, .Dock = DockStyle.Left, .Width = 50, .SizeMode = PictureBoxSizeMode.CenterImage})
                ' Adding the panel last makes it dock first, so it spans the full width under both
                ' the icon and the text.
                f.Controls.Add(pnl)
                ' Measuring with the bold font keeps bold runs from being clipped. rtb.Text
                ' already has the tags removed.
                Dim sz As Size = TextRenderer.MeasureText(rtb.Text, New Font(rtb.Font, FontStyle.Bold))
                Dim ekran As Rectangle = Screen.PrimaryScreen.WorkingArea
                ' For example, text measuring 400x60 on a 1920x1040 working area gives width
                ' max(300, min(490, 1344)) = 490 and height min(140, 728) = 140. The width never
                ' drops below 300, and neither side goes past 70% of the screen.
                f.ClientSize = New Size(Math.Max(300, Math.Min(sz.Width + 90, ekran.Width * 7 \ 10)), Math.Min(sz.Height + 80, ekran.Height * 7 \ 10))
                f.ActiveControl = CType(f.AcceptButton, Control)
                f.ShowDialog()
                ' Zamknięcie krzyżykiem daje ostatni przycisk (Nie/Anuluj/OK).
                Return If(wyniki.Contains(f.DialogResult), f.DialogResult, wyniki(wyniki.Length - 1))
            End Using
        End Function

        ''' <summary>
        ''' Walks the text piece by piece. Tags only switch the bold and centre state, and every
        ''' other piece is appended and formatted with the state in force at that moment.
        ''' </summary>
        Private Shared Sub Wpisz(ByVal rtb As RichTextBox, ByVal text As String)
            Dim gruby As Boolean = False
            Dim srodek As Boolean = False
            ' The capturing group makes Split keep each tag as its own piece. For example,
            ' "a<b>b</b>" gives "a", "<b>", "b", "</b>" and a trailing empty piece that appends
            ' nothing.
            For Each kawalek As String In System.Text.RegularExpressions.Regex.Split(text, "(<b>|</b>|<c>|</c>|<d>|<cr>)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Select Case kawalek.ToLower
                    Case "<b>" : gruby = True
                    Case "</b>" : gruby = False
                    Case "<c>" : srodek = True
                    Case "</c>", "<d>" : srodek = False
                    Case Else
                        Dim start As Integer = rtb.TextLength
                        ' <cr> is not handled above, so it arrives here and becomes a bare line
                        ' feed. CRLF is also cut to LF so that TextLength grows by exactly what
                        ' was appended.
                        rtb.AppendText(If(kawalek.ToLower = "<cr>", vbLf, kawalek.Replace(vbCrLf, vbLf)))
                        rtb.Select(start, rtb.TextLength - start)
                        rtb.SelectionFont = New Font(rtb.Font, If(gruby, FontStyle.Bold, FontStyle.Regular))
                        ' Wyrównanie od pierwszego znaku po nowej linii, by nie ruszać poprzedniego akapitu.
                        While start < rtb.TextLength AndAlso rtb.Text(start) = vbLf
                            start += 1
                        End While
                        rtb.Select(start, rtb.TextLength - start)
                        ' A piece made only of line feeds moves start to the end, so a lone <cr>
                        ' never changes alignment.
                        If start < rtb.TextLength Then rtb.SelectionAlignment = If(srodek, HorizontalAlignment.Center, HorizontalAlignment.Left)
                End Select
            Next
            ' Collapsing the selection to the start leaves no text highlighted.
            rtb.Select(0, 0)
        End Sub
    End Class

End Namespace
