' Obtains a reference date and time from outside the local clock and exposes it with diagnostics.
' The constructor starts a background fetch that tries several NTP servers in turn, then an
' HTTP(S) endpoint, then a SQL Server query if InitSql has supplied a connection string. The first
' source that succeeds stores its value, the local time at that moment and the source name. The
' shared flag bStartPoolingTime marks a fetch in progress, so a later fetch and the SQL check
' started by InitSql wait for it. The stored value does not advance; callers compare it with the
' local clock through TimeDifference.
Imports System.Net.Sockets
Imports System.Net
Imports System.Data.SqlClient

Public Class cDateTimeProvider
    
    Private Const NtpPort As Integer = 123

    Private lSQLConnStr As String = ""
    Private lSQLDbName As String = ""
    ''' <summary>
    ''' True while FetchTimeAsync runs. It is set and cleared under taskLocker and polled by
    ''' CheckSQLDate and by any later FetchTimeAsync.
    ''' </summary>
    Private bStartPoolingTime As Boolean = False

    Private ReadOnly taskLocker As Object = New Object()
    Private Shared ReadOnly NtpServers() As String = {"time.windows.com", "ntp.task.gda.pl", "time.google.com", "time.cloudflare.com"}
    ''' <summary>
    ''' Milliseconds, applied to both the send and the receive of each NTP query.
    ''' </summary>
    Private Const NtpTimeout As Integer = 3500      'limit czasu soketu

    Private Const HttpTimeout As Integer = 4000      'limit czasu żąadania

    Private ReadOnly _httpFallbackUrl As String = "https://www.time-service.example/gettime.php"

    ''' <summary>
    ''' Placeholder until a source succeeds. Once loaded it stays fixed instead of ticking, so it
    ''' holds the external time at the moment of loading.
    ''' </summary>
    Private _CurrentDateTime As DateTime = New DateTime(1950, 1, 1)
    Public ReadOnly Property CurrentDateTime As DateTime
        Get
            Return _CurrentDateTime
        End Get
    End Property

    ''' <summary>
    ''' Same day as CurrentDateTime with the time set to midnight.
    ''' </summary>
    Public ReadOnly Property CurrentDate As DateTime
        Get
            Return New DateTime(_CurrentDateTime.Year, _CurrentDateTime.Month, _CurrentDateTime.Day)
        End Get
    End Property

    Private _IsTimeLoaded As Boolean = False
    ''' <summary>
    ''' Local clock reading taken when _CurrentDateTime was stored; TimeDifference subtracts it.
    ''' </summary>
    Private _LoadedLocalTime As DateTime
    
    Public ReadOnly Property IsTimeLoaded As Boolean
        Get
            Return _IsTimeLoaded
        End Get
    End Property

    Private _LastError As String = ""
    Public ReadOnly Property LastError As String
        Get
            Return _LastError
        End Get
    End Property

    Private _Source As String = ""
    Public ReadOnly Property Source As String
        Get
            Return _Source
        End Get
    End Property

    Private _ServerTime As String = ""
    Public ReadOnly Property ServerTime As String
        Get
            Return _ServerTime
        End Get
    End Property

    ''' <summary>
    ''' Counts NTP server attempts across all fetches, including those after Refresh, which does not
    ''' reset it.
    ''' </summary>
    Private _AttemptsCount As Integer = 0
    Public ReadOnly Property AttemptsCount As Integer
        Get
            Return _AttemptsCount
        End Get
    End Property

    ''' <summary>
    ''' An empty argument keeps the built-in fallback URL. The fetch runs on the thread pool, so
    ''' IsTimeLoaded is usually still False when the constructor returns.
    ''' </summary>
    Public Sub New(Optional httpFallbackUrl As String = "")
        If Not String.IsNullOrEmpty(httpFallbackUrl) Then _httpFallbackUrl = httpFallbackUrl

        ' od razu odpal pobieranie czasu w tle
        Task.Run(AddressOf FetchTimeAsync)
    End Sub
    ''' <summary>
    ''' Only the connection string is kept; the passed connection itself is not opened or reused.
    ''' The SQL check then runs at once, after any fetch already in progress.
    ''' </summary>
    Public Sub InitSql(mySqlConn As SqlConnection, Optional sqlDBName As String = "")
        If mySqlConn IsNot Nothing AndAlso Not String.IsNullOrEmpty(mySqlConn.ConnectionString) Then
            lSQLConnStr = mySqlConn.ConnectionString
        End If
        lSQLDbName = sqlDBName
        CheckSQLDate(True)
    End Sub
    ''' <summary>
    ''' Returns True without querying when time is already loaded, and False when no connection
    ''' string is set. Otherwise it runs the query and stores the result with Source "SQL".
    ''' </summary>
    Private Function CheckSQLDate(Optional WaitForFinishPoolingTime As Boolean = False) As Boolean
        Dim bReturn As Boolean = True
        Dim mySqlConn As SqlConnection = Nothing
        If Not IsTimeLoaded Then   'czas nie został jeszcze pobrany wiec sprawdzam SQL
            If Not String.IsNullOrEmpty(lSQLConnStr) Then
                ' FetchTimeAsync calls this without waiting because it holds bStartPoolingTime
                ' True itself; waiting there would never end.
                If WaitForFinishPoolingTime Then
                    While bStartPoolingTime
                        System.Threading.Thread.Sleep(200)
                        'trwa pobranie - albo blokada aplikacji
                    End While
                    If IsTimeLoaded Then Return True
                End If
                Dim Wyn As DateTime
                Dim lSQL As String
                ' If the database carries one of the named extended properties set to true, the
                ' query returns the later of GETDATE() and the newest ki_DataKonwersji. Otherwise
                ' it returns plain GETDATE().
                lSQL = "if Exists(select value from sys.extended_properties where class_desc = 'DATABASE' and (name = 'inspdm' or name = 'inspdmQuattro') and LTRIM (RTRIM (CAST (value as varchar))) = 'true') " & Environment.NewLine &
                               "(SELECT CASE WHEN GETDATE()<max (ki_DataKonwersji) THEN max (ki_DataKonwersji) ELSE GETDATE () END as Wyn FROM dbo.pd_KonwersjaInfo) else (SELECT GETDATE () as Wyn)"
                Try
                    mySqlConn = New SqlConnection(lSQLConnStr)
                    If mySqlConn.State <> ConnectionState.Open Then mySqlConn.Open()
                    ' With no database name given, the query runs in master, where only the plain
                    ' GETDATE() branch can apply.
                    If Not String.IsNullOrEmpty(lSQLDbName) Then
                        mySqlConn.ChangeDatabase(lSQLDbName)
                    Else
                        mySqlConn.ChangeDatabase("master")
                    End If
                    bReturn = Wspolne_RALSAZA.sql_Select_Value(mySqlConn, True, Wyn, lSQL, "Wyn", Nothing, Nothing, 1500, Nothing)
                    ' A failed call or a value not after the cutoff date leaves the placeholder in
                    ' place and records an error.
                    If bReturn AndAlso Wyn > #1/1/2020# Then
                        _CurrentDateTime = Wyn
                        _LoadedLocalTime = DateTime.Now
                        _IsTimeLoaded = True
                        _Source = "SQL"
                        _LastError = ""
                    Else
                        _LastError = "Nie udało się pobrać czasu z SQL"
                    End If
                Catch ex As Exception
                    bReturn = False
                    _LastError = ex.Message
                End Try

                ' Runs whether the query succeeded or not. Clearing the pools drops pooled
                ' connections, and any cleanup error is ignored.
                Try
                    If mySqlConn IsNot Nothing Then
                        SqlConnection.ClearPool(mySqlConn)
                        mySqlConn.Close()
                        mySqlConn.Dispose()
                    End If
                    SqlConnection.ClearAllPools()
                Catch ex As Exception
                End Try
            Else 'jestż połączenie
                bReturn = False
            End If 'jestż połączenie
        End If
        Return bReturn
    End Function
    ''' <summary>
    ''' Sends a 48-byte client request whose first byte 0x1B sets version 3 and client mode. It
    ''' reads the transmit timestamp from the reply and returns Nothing on a short reply, timeout or
    ''' any other exception.
    ''' </summary>
    Private Function QueryNtpServer(ntpServer As String) As DateTime?
        Dim socket As Socket = Nothing
        Try
            Dim ntpData(47) As Byte
            ntpData(0) = &H1B ' LI = 0, VN = 3, Mode = 3 (Client)

            socket = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
            socket.ReceiveTimeout = NtpTimeout
            socket.SendTimeout = NtpTimeout

            ' Only the first address returned by DNS is tried.
            Dim addr As New IPEndPoint(Dns.GetHostAddresses(ntpServer)(0), NtpPort)
            socket.Connect(addr)
            socket.Send(ntpData)

            Dim response(47) As Byte
            Dim received = socket.Receive(response)
            If received < 48 Then Return Nothing

            ' Bytes 40–43 hold big-endian whole seconds since 1900, and bytes 44–47 hold the
            ' fraction in units of 1/2^32 second.
            Dim integerPart As ULong = (CULng(response(40)) << 24) Or (CULng(response(41)) << 16) Or (CULng(response(42)) << 8) Or response(43)
            Dim fractionPart As ULong = (CULng(response(44)) << 24) Or (CULng(response(45)) << 16) Or (CULng(response(46)) << 8) Or response(47)

            ' For example, a fraction of 0x80000000 gives 2147483648 × 1000 / 4294967296 = 500 ms
            ' added to the whole seconds × 1000.
            Dim milliseconds As ULong = (integerPart * 1000L) + ((fractionPart * 1000L) / &H100000000L)
            Return (New DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc)).AddMilliseconds(milliseconds).ToLocalTime

        Catch ex As Exception
            Return Nothing
        Finally
            If socket IsNot Nothing Then
                Try
                    socket.Close() : socket.Dispose()
                Catch
                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' _ServerTime is set to the URL's host, or to the raw string if it is not absolute, before any
    ''' request is made. Every failure returns Nothing.
    ''' </summary>
    Private Function GetTimeFromHttps(url As String) As DateTime?
        Dim serverUri As Uri = Nothing
        _ServerTime = If(Uri.TryCreate(url, UriKind.Absolute, serverUri), serverUri.Host, url)
        Try
            Dim request As HttpWebRequest = WebRequest.Create(url)
            request.Timeout = HttpTimeout
            request.Method = "GET"

            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                Using reader As New IO.StreamReader(response.GetResponseStream())
                    Dim responseText As String = reader.ReadToEnd().Trim()

                    Dim parsed As DateTime
                    ' RoundtripKind keeps a UTC or offset marker in the text, so ToLocalTime
                    ' converts it correctly.
                    If DateTime.TryParse(responseText, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.RoundtripKind, parsed) Then
                        Return parsed.ToLocalTime()
                    End If

                    Dim unixTimestamp As Long
                    ' Reached only when date parsing fails; the number is read as seconds since
                    ' 1970 UTC.
                    If Long.TryParse(responseText, unixTimestamp) Then
                        Return (New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).AddSeconds(unixTimestamp).ToLocalTime()
                    End If

                    Return Nothing
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Clears the loaded state and starts a new background fetch. If a fetch is still running, the
    ''' new one waits and then queries again, because IsTimeLoaded is now False.
    ''' </summary>
    Public Sub Refresh()
        _CurrentDateTime = New DateTime(1950, 1, 1)
        _IsTimeLoaded = False
        _LastError = ""
        _Source = ""
        Task.Run(AddressOf FetchTimeAsync)
    End Sub
    ''' <summary>
    ''' External time minus local time at loading. A positive value means the local clock was
    ''' behind; Nothing until a source succeeds.
    ''' </summary>
    Public ReadOnly Property TimeDifference As TimeSpan?
        Get
            If _IsTimeLoaded Then
                Return _CurrentDateTime - _LoadedLocalTime
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property IsSystemClockSynchronized As Boolean
        Get
            Dim diff = TimeDifference
            If Not diff Is Nothing Then
                ' The limit is 1500 seconds, 25 minutes: a 30 s difference passes, 1800 s does
                ' not.
                Return Math.Abs(diff.Value.TotalSeconds) < 1500
            Else
                Return False 'Czas nie został pobany, albo jest problem i nie wiemy czo się dzieje z zegarem  - zwracamy FALSE
            End If
        End Get
    End Property
    ''' <summary>
    ''' Sources are tried in the order NTP, HTTPS, SQL, and each later one only if nothing has
    ''' loaded yet. _LastError keeps the message of the last failure.
    ''' </summary>
    Private Async Function FetchTimeAsync() As Task
        While bStartPoolingTime
            Threading.Thread.Sleep(100)
        End While
        ' A fetch that waited on another one stops here if the other succeeded.
        If _IsTimeLoaded Then Exit Function
        SyncLock taskLocker
            bStartPoolingTime = True
        End SyncLock

        Try            
            Dim dt As DateTime?

            '1) Próbujemy NTP (z kilku serwerów)
            dt = Await GetTimeFromNtpAsync()
            If dt IsNot Nothing Then
                _CurrentDateTime = dt.Value
                _LoadedLocalTime = DateTime.Now
                _IsTimeLoaded = True
                _Source = "NTP"
                _LastError = ""
            Else
                _LastError = "Nie udało się pobrać czasu z NTP"
            End If

            '2) Awaryjnie – HTTPS
            If Not _IsTimeLoaded AndAlso Not String.IsNullOrEmpty(_httpFallbackUrl) Then
                dt = GetTimeFromHttps(_httpFallbackUrl)
                If dt IsNot Nothing Then
                    _CurrentDateTime = dt.Value
                    _LoadedLocalTime = DateTime.Now
                    _IsTimeLoaded = True
                    _Source = "HTTPS"
                    _LastError = ""
                Else
                    _LastError = "Nie udało się pobrać czasu z HTTP"
                End If
            End If
            ' CheckSQLDate writes its own result and error fields, so its return value is not
            ' needed here.
            If Not _IsTimeLoaded AndAlso Not String.IsNullOrEmpty(lSQLConnStr) Then
                CheckSQLDate()
            End If
            If Not _IsTimeLoaded Then _LastError = "Nie udało się pobrać czasu z żadnego źródła"


        Catch ex As Exception
            _LastError = ex.Message
        End Try
        SyncLock taskLocker
            bStartPoolingTime = False
        End SyncLock
    End Function
    ''' <summary>
    ''' Servers are tried in list order, and the first non-Nothing result ends the loop. After each
    ''' failed server there is a 50 ms pause, and _ServerTime names the server being tried.
    ''' </summary>
    Private Async Function GetTimeFromNtpAsync() As Task(Of DateTime?)
        Dim servers() As String = NtpServers
        For Each server In servers
            _ServerTime = server

            Dim result As DateTime?
            Try
                _AttemptsCount += 1
                result = QueryNtpServer(server)
                If result IsNot Nothing Then Return result
            Catch ex As Exception
                Continue For
            End Try

            'jeżeli null to pauza i leć z kolejnym
            Await Task.Delay(50)

        Next
        Return Nothing
    End Function
End Class
