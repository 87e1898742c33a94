Imports System.IO
Imports System.IO.Compression
Imports System.Xml

Public Class KlasyTests
    ''' <summary>
    ''' Writes the text to a fresh temporary file and returns its path; the file is left on disk.
    ''' </summary>
    Private Shared Function TmpPlik(ByVal tekst As String) As String
        Dim p = Path.GetTempFileName()
        File.WriteAllText(p, tekst)
        Return p
    End Function

    <Fact>
    Public Sub Trc_OdczytFormatuTriggera_ZlyNaglowekLubProgram()
        Dim xml As New XmlDocument
        xml.LoadXml("<CynoZa_Insert_Obiekty_Domyslne><WersjaGT>1.5800</WersjaGT></CynoZa_Insert_Obiekty_Domyslne>")
        Dim p = Path.GetTempFileName()
        ' The file holds four header bytes followed by the XML compressed with Deflate. The inner
        ' Using closes the DeflateStream first, so the compressed data is flushed before the file
        ' closes.
        Using f = File.Create(p)
            f.Write({247, 84, 82, 73}, 0, 4)
            Using d As New DeflateStream(f, CompressionMode.Compress)
                xml.Save(d)
            End Using
        End Using
        Dim tekst = ""
        Assert.Equal(0, New Deszyfruj_Szyfruj(p, 73S, False, Nothing).DeszyfrujToString(tekst))
        xml.LoadXml(tekst)
        Assert.Equal("1.5800", xml.DocumentElement("WersjaGT").InnerText)
        ' The same file read with 74 instead of 73 must fail, and so must a file whose first
        ' header byte is set to zero.
        Assert.NotEqual(0, New Deszyfruj_Szyfruj(p, 74S, False, Nothing).DeszyfrujToString(tekst))
        Dim b = File.ReadAllBytes(p)
        b(0) = 0
        File.WriteAllBytes(p, b)
        Assert.NotEqual(0, New Deszyfruj_Szyfruj(p, 73S, False, Nothing).DeszyfrujToString(tekst))
    End Sub

    <Fact>
    Public Sub Skrypty_WersjaWgGT_IPodzialNaGO()
        ' One script with id 7: an original version for 0 to 99999, plus own versions w1 for 2800
        ' to 5699 and w2 for 5700 to 8700.
        Dim s As New Skrypty_SQL(TmpPlik("<Skrypty><Skrypt id=""7"" nazwa_skryptu=""Kopia || z podmiotu"">" &
            "<Oryginalny nazwa=""o1"" od=""0"" do=""99999"">SELECT 1</Oryginalny>" &
            "<Wlasny nazwa=""w1"" od=""2800"" do=""5699"">SELECT 2</Wlasny>" &
            "<Wlasny nazwa=""w2"" od=""5700"" do=""8700"">SELECT ?PARAMETR?" & vbCrLf & "GO" & vbCrLf & "PRINT 'x'</Wlasny>" &
            "</Skrypt></Skrypty>"), -1, False, Nothing)
        Assert.Equal(7, s.tbl_wlasne_skrypty(0).id)
        Assert.Contains("||", s.tbl_wlasne_skrypty(0).nazwa_skryptu)
        ' 5800 falls in w2's range and 3900 in w1's. 9000 is outside both own ranges and gives an
        ' empty name, even though the original covers it. Passing True picks the original o1.
        Assert.Equal("w2", s.znajdz_wersje_skryptu(False, 5800, 7))
        Assert.Equal("w1", s.znajdz_wersje_skryptu(False, 3900, 7))
        Assert.Equal("", s.znajdz_wersje_skryptu(False, 9000, 7))
        Assert.Equal("o1", s.znajdz_wersje_skryptu(True, -1, 7))
        ' The GO line splits w2 into two batches, and each batch is compared after trimming.
        Assert.Equal({"SELECT ?PARAMETR?", "PRINT 'x'"}, s.CzytajSkrpytSQL("w2", False).Select(Function(x) x.Trim))
    End Sub

    <Fact>
    Public Sub NowaWersja_ListaZTejMaszyny_IPobranie()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)).FullName
        File.WriteAllText(Path.Combine(dir, "nowy.txt"), "N")
        File.WriteAllText(Path.Combine(dir, "w.xml"), "<Wersje><Program nazwa=""CynoZaTest"" wersja=""4020"" uprawnienia=""110"" opis=""Poprawki""><Plik>nowy.txt</Plik></Program></Wersje>")
        ' A file URI lets the updater read the local XML in place of a download.
        Dim url = New Uri(Path.Combine(dir, "w.xml")).AbsoluteUri
        Dim u As New UpdateProgramVersion(url, "CynoZaTest", -1)
        Assert.True(u.UpdateInfoVersion())
        Assert.Equal({4020, 110}, {u.NewProgramVersion, u.NewProgramVersionRightsRequired})
        Assert.Equal("Poprawki", u.NewProgramVersionDescription)
        Assert.True(u.DownloadUpdateFiles("u", "p", New ToolStripProgressBar))
        ' The downloaded file is expected in a folder named after the program under the temp path.
        ' A program name absent from the XML makes UpdateInfoVersion return False.
        Assert.Equal("N", File.ReadAllText(Path.Combine(Path.GetTempPath(), "CynoZaTest", "nowy.txt")))
        Assert.False(New UpdateProgramVersion(url, "CynoZa2", -1).UpdateInfoVersion())
    End Sub
End Class
