Imports System.IO

''' <summary>
''' Checks the version list (XML, format in README) for a newer version, downloads its files and
''' starts the downloaded program.
''' </summary>
Public Class UpdateProgramVersion
    Private ReadOnly sUrl As String
    Private ReadOnly sProgram As String
    Private ReadOnly sFolder As String
    ''' <summary>
    ''' UpdateInfoVersion fills this list, and DownloadUpdateFiles and UpdateMainProgram read it.
    ''' UpdateInfoVersion has to succeed before either of them is called, or the list stays empty.
    ''' </summary>
    Private lPliki As New List(Of Uri)
    ''' <summary>
    ''' This field and the two below keep their defaults until UpdateInfoVersion reads the matching
    ''' attributes, so -1 means no version has been read yet.
    ''' </summary>
    Public NewProgramVersion As Integer = -1
    Public NewProgramVersionRightsRequired As Integer = -1
    Public NewProgramVersionDescription As String = ""

    Public Sub New(ByVal url As String, ByVal program As String, ByVal ProgramNumer As Integer)
        sUrl = url
        sProgram = program
        ' Files go to a folder named after the program under the user's temp path, and every
        ' download lands in that folder.
        sFolder = Path.Combine(Path.GetTempPath(), program)
    End Sub

    Public Function UpdateInfoVersion() As Boolean
        Try
            ' First throws when no Program element has a matching nazwa. That case, like a load or
            ' parse failure, lands in the Catch and returns False without showing a message.
            Dim p = XElement.Load(sUrl).<Program>.First(Function(x) x.@nazwa = sProgram)
            NewProgramVersion = CInt(p.@wersja)
            NewProgramVersionRightsRequired = CInt(p.@uprawnienia)
            NewProgramVersionDescription = p.@opis
            ' Each Plik text is resolved against the list's own URL. A relative name such as
            ' sub/a.exe then points beside the XML file, and an absolute URL is kept as it is.
            lPliki = p.<Plik>.Select(Function(x) New Uri(New Uri(sUrl), x.Value)).ToList
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function PlikLokalny(ByVal u As Uri) As String
        ' Only the last segment of the URL path is kept as the local name, so two entries ending
        ' in the same name map to one local file.
        Return Path.Combine(sFolder, Path.GetFileName(u.LocalPath))
    End Function

    Public Function DownloadUpdateFiles(ByVal user As String, ByVal haslo As String, ByVal pb As ToolStripProgressBar) As Boolean
        Try
            Directory.CreateDirectory(sFolder)
            Using wc As New Net.WebClient With {.Credentials = New Net.NetworkCredential(user, haslo)}
                For i = 0 To lPliki.Count - 1
                    wc.DownloadFile(lPliki(i), PlikLokalny(lPliki(i)))
                    ' Progress is the integer percentage of files finished. For example, file 2 of
                    ' 3 gives 200 \ 3 = 66, and the last file gives 100.
                    pb.Value = (i + 1) * 100 \ lPliki.Count
                Next
            End Using
            Return True
        Catch ex As Exception
            Wspolne_RALSAZA.blad("Błąd pobierania plików aktualizacji programu", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Starts the first file of the list.
    ''' </summary>
    Public Sub UpdateMainProgram(ByVal argumenty As String)
        ' The first Plik entry is the one started, so the list must have been read and downloaded
        ' before this call.
        Process.Start(PlikLokalny(lPliki(0)), argumenty)
    End Sub
End Class
