Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Module M_RemoteBackup

    Public Function IsValidIP(ByVal addr As String) As Boolean

        'Vergleiche mit Regext (Reguläre Ausdrücke)
        Dim regex As New Regex("^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$")
        'Keine Adresse angegeben? - Dann False zurückgeben

        Dim VR As Boolean = False
        ' In Visual Basic a Nothing string compares equal to "", so both Nothing and an empty
        ' address return False without running the regex.
        If addr = "" Then
            VR = False
        Else
            VR = regex.IsMatch(addr, 0)
        End If

        Return VR
    End Function
    ''' <summary>
    ''' Servers are numbered 0 to 3 here, while Remote_Backup and Remote_Restore number them 1 to 4.
    ''' Any other index returns False.
    ''' </summary>
    Public Function IsRemoteServerF(ByVal Server As Integer) As Boolean
        Select Case Server
            Case 0
                Return DB_CONN.IsRemote
            Case 1
                Return DB_CONN.IsRemote_1
            Case 2
                Return DB_CONN.IsRemote_2
            Case 3
                Return DB_CONN.IsRemote_3
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Asks the selected server for the file path of its master database and turns it into a DBS_DD
    ''' folder at the root of that drive. For example, "D:\SQL\DATA\master.mdf" gives root "D:\" and
    ''' the result "D:\DBS_DD". Server 1 to 4 map to GETCONN, GETCONN_1, GETCONN_2 and GETCONN_3.
    ''' For any other value CON_Remote stays Nothing.
    ''' </summary>
    Private Function GET_STAMMREMOTESQL(ByVal Server As Integer) As String
        Dim CON_Remote As SqlConnection
        Dim CMD_Remote As SqlCommand
        Dim ServerDir As String = ""
        '=========================================================================================
        Select Case Server
            Case 1
                CON_Remote = GETCONN()
            Case 2
                CON_Remote = GETCONN_1()
            Case 3
                CON_Remote = GETCONN_2()
            Case 4
                CON_Remote = GETCONN_3()
        End Select
        ServerDir = ""
        Try
            CMD_Remote = New SqlCommand
            ' The name is trimmed and lowercased before the comparison, so padding or letter case
            ' in sysdatabases does not stop the match.
            CMD_Remote.CommandText = "SELECT TOP 1 [filename] FROM [master].[dbo].[sysdatabases] WHERE LOWER(RTRIM(LTRIM([name]))) ='master'"
            CMD_Remote.CommandType = CommandType.Text
            CMD_Remote.Connection = CON_Remote
            CMD_Remote.CommandTimeout = DB_CONN.TimeOut
            Try
                ' A failed query, including a DBNull result that cannot become a String, is
                ' swallowed here. ServerDir then stays "" and the caller receives an empty
                ' directory.
                ServerDir = CMD_Remote.ExecuteScalar()
            Catch
            End Try

            ' Only a non-empty path is reduced to its root and given the DBS_DD folder. An empty
            ' result is returned unchanged.
            If Not ServerDir = "" Then
                ServerDir = System.IO.Path.Combine(System.IO.Path.GetPathRoot(ServerDir), "DBS_DD")
            End If
        Catch ex As Exception
        Finally
            If Not CMD_Remote Is Nothing Then
                CMD_Remote = Nothing
            End If

            ' CLOSECONN runs in Finally, so it is reached whether or not the query succeeded.
            CLOSECONN(CON_Remote)
        End Try

        '=========================================================================================

        Return ServerDir
    End Function


    ''' <summary>
    ''' Restores a database from the local file SOURCE by streaming it over TCP from this process to
    ''' the server. The steps are: fill the shared REM_* fields, measure the file, and start
    ''' mainserverRestore on a background thread. Next it calls dbo.IMPLEMENTVDI with RESTORE=1,
    ''' waits for the listener thread to end, then merges both error sources. It returns "" when
    ''' neither side reported a problem.
    ''' </summary>
    Public Function Remote_Restore(ByVal SOURCE As String, ByVal DataBase As String, ByVal CON As SqlConnection, ByVal Server As Integer, Optional ByVal VID As String = "", Optional ByVal Manuell As Boolean = True, Optional Full As Boolean = True, Optional RECOVERY As Boolean = True, Optional REPLACE As String = "") As String

        Dim Port As Integer

        Dim CMD As SqlCommand

        Dim ResultID As Integer
        Dim ServerDir As String = ""
        Dim WWW As String
        Dim ERROR_STR As String
        Dim WITHS As String
        Dim fs As System.IO.FileStream
        Dim fifom As Long
        '******************************************************************************************************
        ERROR_STR = ""
        WITHS = "" 'option
        WWW = ""
        ResultID = 0 'no
        ' Server 1 to 4 choose the port, IP and host name. The host name is the part before the
        ' backslash, so "SRV01\SQLEXPRESS" becomes "SRV01". Any other value leaves Port at 0 and
        ' the REM_* fields as the last call left them.
        Select Case Server
            Case 1
                Port = DB_CONN.SPORT
                REM_SERVERNAME = DB_CONN.ServerName.Split("\".ToCharArray)(0)
                REM_IP = DB_CONN.HOSTIP
            Case 2
                Port = DB_CONN.SPORT_1
                REM_SERVERNAME = DB_CONN.ServerName_1.Split("\".ToCharArray)(0)
                REM_IP = DB_CONN.HOSTIP_1
            Case 3
                Port = DB_CONN.SPORT_2
                REM_SERVERNAME = DB_CONN.ServerName_2.Split("\".ToCharArray)(0)
                REM_IP = DB_CONN.HOSTIP_2
            Case 4
                Port = DB_CONN.SPORT_3
                REM_SERVERNAME = DB_CONN.ServerName_3.Split("\".ToCharArray)(0)
                REM_IP = DB_CONN.HOSTIP_3
            Case Else

        End Select
        ' The listener thread reads its settings only from these module fields, so they must be
        ' set before the thread starts.
        REM_PORT = Port
        REM_DEST_SOURCE = SOURCE

        ' The file is opened only to read its length, which is sent as @SIZE. A missing file
        ' throws here, outside the Try, before any thread is started.
        fs = New FileStream(SOURCE, FileMode.Open, FileAccess.Read)
        fifom = fs.Length
        fs.Close()
        fs.Dispose()
        Dim t1 As New System.Threading.Thread(AddressOf MyTcpListener.mainserverRestore)
        t1.IsBackground = True
        t1.Start()

        ' Polls once a second until the listener thread is running, before the server is asked to
        ' connect back.
        While Not t1.IsAlive
            System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1))
        End While


        Try
            ServerDir = GET_STAMMREMOTESQL(Server)
            CMD = New SqlCommand
            CMD.CommandText = "SELECT dbo.IMPLEMENTVDI(@vdiPath,@CONSTR,@IP,@PORT,@DB,@VD,@WITHS,@RESTORE,@MANUELL,@FULL,@RECOVERY,@WWW,@SIZE)"
            ' The inner Combine with "" returns ServerDir unchanged, giving
            ' "<ServerDir>\REMOTEDBAVE.exe". If ServerDir is "", the path is just
            ' "REMOTEDBAVE.exe".
            CMD.Parameters.AddWithValue("@vdiPath", System.IO.Path.Combine(System.IO.Path.Combine(ServerDir, ""), "REMOTEDBAVE.exe"))
            Dim ConBuilder As New SqlConnectionStringBuilder(CON.ConnectionString)
            If Not ConBuilder.IntegratedSecurity Then
                Select Case Server
                    Case 1
                        ConBuilder.Password = DB_CONN.PW
                        WWW = AES.Encrypt_String(DB_CONN.PW)
                    Case 2
                        ConBuilder.Password = DB_CONN.PW_1
                        WWW = AES.Encrypt_String(DB_CONN.PW_1)
                    Case 3
                        ConBuilder.Password = DB_CONN.PW_2
                        WWW = AES.Encrypt_String(DB_CONN.PW_2)
                    Case 4
                        ConBuilder.Password = DB_CONN.PW_3
                        WWW = AES.Encrypt_String(DB_CONN.PW_3)
                End Select
            End If
            ' A non-empty REPLACE is passed through as the @WITHS option text. Otherwise @WITHS is
            ' "".
            If Not REPLACE = "" Then
                WITHS = REPLACE
            End If

            CMD.Parameters.AddWithValue("@CONSTR", CON.ConnectionString)
            CMD.Parameters.AddWithValue("@IP", REM_IP)
            CMD.Parameters.AddWithValue("@PORT", Port.ToString.Trim())
            CMD.Parameters.AddWithValue("@DB", DataBase.Trim())
            CMD.Parameters.AddWithValue("@VD", VID)
            CMD.Parameters.AddWithValue("@WITHS", WITHS) ' with
            CMD.Parameters.AddWithValue("@RESTORE", "1")
            ' Boolean options are sent as the strings "1" and "0".
            CMD.Parameters.AddWithValue("@MANUELL", IIf(Manuell, "1", "0")) 'MANUELL
            CMD.Parameters.AddWithValue("@FULL", IIf(Full, "1", "0")) ' FULL
            CMD.Parameters.AddWithValue("@RECOVERY", IIf(RECOVERY, "1", "0"))
            CMD.Parameters.AddWithValue("@WWW", WWW) ' Schl
            CMD.Parameters.AddWithValue("@SIZE", fifom.ToString.Trim)

            CMD.Connection = CON
            CMD.CommandTimeout = DB_CONN.TimeOut
            ' The scalar result becomes ResultID. If anything in the Try throws, ResultID keeps 0
            ' and ERROR_STR holds the exception message.
            ResultID = CMD.ExecuteScalar()

        Catch ex As Exception
            ERROR_STR = ex.Message
        Finally
            If Not CMD Is Nothing Then
                CMD = Nothing
            End If
        End Try

        ' Waits for the listener to finish sending, give up after its 100-second wait, or fail, so
        ' that REM_ERROR is final before it is read.
        While t1.IsAlive
            System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1))
        End While

        ' A newline is inserted only when both parts are non-empty. With REM_ERROR "A" and
        ' ERROR_STR "B" the result is "A", newline, "B". If either part is empty, only the other
        ' remains.
        ERROR_STR = REM_ERROR & IIf(REM_ERROR = "" Or ERROR_STR = "", "", vbNewLine) & ERROR_STR
        ' Codes 0 and 10 add nothing. Code 100 appends "SqlException", and every other code
        ' appends the word "Exception".
        Select Case ResultID
            Case 0, 10 '[HOST OK] SqlException OK
            Case 100
                ERROR_STR &= vbNewLine & "SqlException"
            Case Else
                ERROR_STR &= vbNewLine & "Exception"
        End Select


        Return ERROR_STR
    End Function
    Public Function Remote_Backup(ByVal DEST As String, ByVal DataBase As String, ByVal CON As SqlConnection, ByVal Server As Integer, Optional ByVal VID As String = "", Optional ByVal Manuell As Boolean = True, Optional Full As Boolean = True) As String

        Dim Port As Integer
        Dim CMD As SqlCommand
        Dim ResultID As Integer
        Dim ServerDir As String = ""
        Dim ERROR_STR As String
        Dim WITHS As String
        Dim WWW As String
        '******************************************************************************************************
        ERROR_STR = ""
        WITHS = "" 'option
        WWW = ""
        ResultID = 0 'no
        Select Case Server
            Case 1
                Port = DB_CONN.SPORT
                REM_SERVERNAME = DB_CONN.ServerName.Split("\".ToCharArray)(0)
                REM_IP = DB_CONN.HOSTIP
            Case 2
                Port = DB_CONN.SPORT_1
                REM_SERVERNAME = DB_CONN.ServerName_1.Split("\".ToCharArray)(0)
                REM_IP = DB_CONN.HOSTIP_1
            Case 3
                Port = DB_CONN.SPORT_2
                REM_SERVERNAME = DB_CONN.ServerName_2.Split("\".ToCharArray)(0)
                REM_IP = DB_CONN.HOSTIP_2
            Case 4
                Port = DB_CONN.SPORT_3
                REM_SERVERNAME = DB_CONN.ServerName_3.Split("\".ToCharArray)(0)
                REM_IP = DB_CONN.HOSTIP_3
        End Select
        REM_PORT = Port
        ' mainserverBackup opens this path with FileMode.Create, so an existing file at DEST is
        ' truncated.
        REM_DEST_SOURCE = DEST
        Dim ServerThread = New System.Threading.Thread(AddressOf MyTcpListener.mainserverBackup)
        ServerThread.IsBackground = True
        ServerThread.Start()

        While Not ServerThread.IsAlive
            System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1))
        End While
        Try
            ServerDir = GET_STAMMREMOTESQL(Server)
            CMD = New SqlCommand
            CMD.CommandText = "SELECT dbo.IMPLEMENTVDI(@vdiPath,@CONSTR,@IP,@PORT,@DB,@VD,@WITHS,@RESTORE,@MANUELL,@FULL,@RECOVERY,@WWW,@SIZE)"
            CMD.Parameters.AddWithValue("@vdiPath", System.IO.Path.Combine(System.IO.Path.Combine(ServerDir, ""), "REMOTEDBAVE.exe"))
            Dim ConBuilder As New SqlConnectionStringBuilder(CON.ConnectionString)
            If Not ConBuilder.IntegratedSecurity Then
                Select Case Server
                    Case 1
                        ConBuilder.Password = DB_CONN.PW
                        WWW = AES.Encrypt_String(DB_CONN.PW)
                    Case 2
                        ConBuilder.Password = DB_CONN.PW_1
                        WWW = AES.Encrypt_String(DB_CONN.PW_1)
                    Case 3
                        ConBuilder.Password = DB_CONN.PW_2
                        WWW = AES.Encrypt_String(DB_CONN.PW_2)
                    Case 4
                        ConBuilder.Password = DB_CONN.PW_3
                        WWW = AES.Encrypt_String(DB_CONN.PW_3)
                End Select
            End If


            CMD.Parameters.AddWithValue("@CONSTR", CON.ConnectionString)
            CMD.Parameters.AddWithValue("@IP", REM_IP)
            CMD.Parameters.AddWithValue("@PORT", Port.ToString.Trim())
            CMD.Parameters.AddWithValue("@DB", DataBase.Trim())
            CMD.Parameters.AddWithValue("@VD", VID)
            CMD.Parameters.AddWithValue("@WITHS", WITHS) ' with
            CMD.Parameters.AddWithValue("@RESTORE", "0")
            CMD.Parameters.AddWithValue("@MANUELL", IIf(Manuell, "1", "0")) 'MANUELL
            CMD.Parameters.AddWithValue("@FULL", IIf(Full, "1", "0")) ' FULL
            CMD.Parameters.AddWithValue("@RECOVERY", "0")
            CMD.Parameters.AddWithValue("@WWW", WWW) ' Schl
            CMD.Parameters.AddWithValue("@SIZE", "0")


            CMD.Connection = CON
            ' Each server has its own timeout here, whereas Remote_Restore always uses
            ' DB_CONN.TimeOut. Other Server values keep the SqlCommand default timeout.
            Select Case Server
                Case 1
                    CMD.CommandTimeout = DB_CONN.TimeOut
                Case 2
                    CMD.CommandTimeout = DB_CONN.TimeOut_1
                Case 3
                    CMD.CommandTimeout = DB_CONN.TimeOut_2
                Case 4
                    CMD.CommandTimeout = DB_CONN.TimeOut_3
            End Select

            ResultID = CMD.ExecuteScalar()

        Catch ex As Exception
            ERROR_STR = ex.Message
        Finally
            If Not CMD Is Nothing Then
                CMD = Nothing
            End If
        End Try

        While ServerThread.IsAlive
            System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1))
        End While

        ERROR_STR = REM_ERROR & IIf(REM_ERROR = "" Or ERROR_STR = "", "", vbNewLine) & ERROR_STR
        Select Case ResultID
            Case 0, 10 '[HOST OK] SqlException OK
            Case 100
                ERROR_STR &= vbNewLine & "SqlException"
            Case Else
                ' Unlike Remote_Restore, an unexpected code is appended as its number.
                ERROR_STR &= vbNewLine & ResultID.ToString
        End Select

        Return ERROR_STR
    End Function

    Public Function GETOWNIP() As String

        Dim strHostName As String = ""
        Dim iChar As Integer = 0
        '3. UMWANDELN IN IP
        Try
            Dim myIP As IPAddress
            Dim ServerIP As IPAddress
            For Each myIP In System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())
                ' The "." test keeps IPv4 text forms and skips IPv6 addresses.
                If myIP.ToString.Contains(".") Then
                    For Each ServerIP In System.Net.Dns.GetHostAddresses(DB_CONN.ServerName.Trim.Split("\".ToCharArray)(0).Trim)
                        If ServerIP.ToString.Contains(".") Then
                            If myIP.ToString.Split(".".ToCharArray)(0) + myIP.ToString.Split(".".ToCharArray)(1) + myIP.ToString.Split(".".ToCharArray)(2) = ServerIP.ToString.Split(".".ToCharArray)(0) + ServerIP.ToString.Split(".".ToCharArray)(1) + ServerIP.ToString.Split(".".ToCharArray)(2) Then
                                strHostName = myIP.ToString
                                Exit For
                            End If
                        End If
                        ' Once a match is stored, the inner loop stops after its first server
                        ' address for every later local address. A later local address that
                        ' matches that first server address replaces the stored one.
                        If Not strHostName = "" Then
                            Exit For
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            Try
                strHostName = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName)(0).ToString
            Catch exc As Exception

            End Try
        End Try

        Return strHostName
    End Function
End Module
''' <summary>
''' Module fields shared between the caller in M_RemoteBackup and the listener threads. One transfer
''' uses them at a time, because each call overwrites them.
''' </summary>
Module MyTcpListener
    'Server Daten Restore
    Public REM_IP As String
    ''' <summary>
    ''' In a restore this is the file that is read and sent. In a backup it is the file that is
    ''' created and written.
    ''' </summary>
    Public REM_DEST_SOURCE As String
    Public REM_PORT As Integer
    ''' <summary>
    ''' Each listener sub resets this to "" on start. The caller reads it only after the thread has
    ''' ended.
    ''' </summary>
    Public REM_ERROR As String
    Public REM_SERVERNAME As String
    ''' <summary>
    ''' Logs only those unhandled exceptions that terminate the process, through M_EVENTS.WriteProt
    ''' with the program name plus " REMOTEDBSAVE".
    ''' </summary>
    Sub UnhandledExceptionEventRaised(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        If e.IsTerminating = True Then
            Dim ex As Object = e.ExceptionObject
            M_EVENTS.WriteProt(M_Functions.PNAME & " REMOTEDBSAVE", ex.ToString, EventLogEntryType.Error)
        End If
    End Sub
    ''' <summary>
    ''' Binds to REM_IP when it is a valid IPv4 address, otherwise to every interface, on REM_PORT.
    ''' It then polls every 100 ms for up to 100 seconds for an incoming connection, accepts exactly
    ''' one client and writes the whole file to it in chunks.
    ''' </summary>
    Public Sub mainserverRestore()
        ' Removing the handler before adding it keeps a single registration, however many
        ' transfers have run.
        RemoveHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionEventRaised
        AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionEventRaised

        Dim fs As System.IO.FileStream
        Dim fifosi As Long
        Dim fifomo As Long

        Dim fifosiin As Long
        Dim tcpClient As TcpClient
        Dim iPort As Integer = REM_PORT
        ' 524288 bytes is 512 KiB. New Byte(Buffersizes) allocates Buffersizes + 1 elements,
        ' because Visual Basic takes the upper index.
        Dim Buffersizes As Long = 524288
        Dim Buffer As Byte() = New Byte(Buffersizes) {}
        Dim GotClient As Boolean

        Dim TcpListener As TcpListener = Nothing

        Try

            REM_ERROR = ""
            Dim local As IPAddress
            If M_RemoteBackup.IsValidIP(REM_IP) Then
                local = IPAddress.Parse(REM_IP)
                TcpListener = New TcpListener(local, iPort)
            Else
                TcpListener = New TcpListener(iPort)
            End If

            'Listen for an incoming connection
            Dim DTF As DateTime = Now
            TcpListener.Start()

            ' The loop ends when a connection is pending or 100 seconds after DTF, whichever comes
            ' first.
            While TcpListener.Pending = False And DateTime.Compare(DTF.AddSeconds(100), Now) > 0
                System.Threading.Thread.Sleep(TimeSpan.FromMilliseconds(100))
            End While
            If TcpListener.Pending Then
                fs = New FileStream(REM_DEST_SOURCE, FileMode.Open, FileAccess.Read)
                fifomo = fs.Length
                GotClient = True
                While GotClient
                    tcpClient = TcpListener.AcceptTcpClient

                    'Allows us the get the stream of data being sent
                    Dim networkStream As NetworkStream = tcpClient.GetStream



                    While True

                        ' The final chunk is taken once the remaining bytes fit in one buffer. For
                        ' a 1,200,000-byte file, two full reads bring fifosi to 1,048,576, which
                        ' is at least 675,712. The last pass then sends 151,424 bytes and leaves
                        ' the loop.
                        If fifosi >= fifomo - Buffersizes Then
                            Buffer = New Byte(CInt(fifomo - fifosi)) {}
                            fifosiin = fs.Read(Buffer, 0, CInt(fifomo - fifosi))
                            networkStream.Write(Buffer, 0, fifosiin)
                            Exit While
                        End If
                        fifosiin = fs.Read(Buffer, 0, Buffersizes)
                        networkStream.Write(Buffer, 0, fifosiin)
                        fifosi += fifosiin

                    End While
                    ' Only one client is served. The outer loop always exits after its first pass.
                    GotClient = False
                    Exit While
                End While

            Else
                ' No connection arrived within 100 seconds, so the error is a localized message
                ' naming the server.
                REM_ERROR = M_CCollection.GetResstring("REMOTE_CONNECT_NO", REM_SERVERNAME)
            End If

        Catch ex As Sockets.SocketException
            'NImmt Namesrevice Kan sich nicch verbinden

            REM_ERROR = "SocketException: " & ex.Message
        Catch ex As IOException
            REM_ERROR = ex.Message
        Finally
            ' Each cleanup step has its own Try, because fs and tcpClient are Nothing when no
            ' client connected, and the resulting error must not stop the remaining steps.
            Try
                fs.Close()
            Catch
            End Try
            Try
                fs.Dispose()

            Catch
            End Try
            Try
                tcpClient.Close()
            Catch
            End Try
            Try
                TcpListener.Stop()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same listener setup as mainserverRestore but polls every 10 ms. It truncates or
    ''' creates REM_DEST_SOURCE, accepts one client and appends every byte received to the file. It
    ''' stops when the peer closes the connection or a read fails.
    ''' </summary>
    Public Sub mainserverBackup()
        RemoveHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionEventRaised
        AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionEventRaised

        Dim fs As System.IO.FileStream
        Dim Buffersizes As Integer = 524288

        Dim tcpClient As TcpClient
        Dim iPort As Integer = REM_PORT

        Dim GotClient As Boolean

        Dim TcpListener As TcpListener = Nothing


        Try
            Dim OWNIP As IPAddress
            REM_ERROR = ""
            If M_RemoteBackup.IsValidIP(REM_IP) Then
                OWNIP = IPAddress.Parse(REM_IP)
                TcpListener = New TcpListener(OWNIP, iPort)
            Else
                TcpListener = New TcpListener(iPort)
            End If

            'Listen for an incoming connection
            Dim DTF As DateTime = Now
            TcpListener.Start()

            While TcpListener.Pending = False And DateTime.Compare(DTF.AddSeconds(100), Now) > 0
                System.Threading.Thread.Sleep(TimeSpan.FromMilliseconds(10))
            End While
            If TcpListener.Pending Then
                Dim buffer As Byte() = New Byte(Buffersizes) {}

                fs = New FileStream(REM_DEST_SOURCE, FileMode.Create)

                GotClient = True
                While GotClient
                    tcpClient = TcpListener.AcceptTcpClient
                    ' A Read that waits longer than 40 seconds throws. The handler below records
                    ' that in REM_ERROR.
                    tcpClient.ReceiveTimeout = 40000

                    'Allows us the get the stream of data being sent
                    Dim networkStream As NetworkStream = tcpClient.GetStream
                    Dim read As Integer = 0
                    Dim offset As Integer = 0
                    Dim total As Integer = 0
                    Dim available As Integer


                    While offset < buffer.Length
                        available = tcpClient.Available

                        Try
                            'if the end of the buffer has less bytes than our size
                            'then let's use a resized buffer
                            If available < buffer.Length Then
                                ' When fewer bytes are queued than the buffer holds, the buffer is
                                ' reallocated to available + 1 bytes. For example, 1000 queued
                                ' bytes give a 1001-byte buffer, and 0 queued bytes give a 1-byte
                                ' buffer, whose Read then blocks until data arrives.
                                buffer = New Byte(available) {}
                            End If

                            ' total is never changed, so offset stays 0 and every Read fills the
                            ' buffer from index 0. The loop therefore ends only through a
                            ' zero-length read or an exception.
                            read = networkStream.Read(buffer, offset, buffer.Length - offset)
                            tcpClient.Client.Blocking = True
                        Catch ex As Exception
                            REM_ERROR = ex.Message
                            GotClient = False
                            Exit While
                        End Try
                        ' A zero-length read means the peer closed the connection, so all data has
                        ' been written.
                        If read = 0 Then
                            Exit While
                        End If
                        fs.Write(buffer, 0, read)
                        offset = offset + total
                    End While
                    GotClient = False
                    Exit While

                End While

            Else
                ' The same localized message as in a restore, used when no connection arrived
                ' within 100 seconds.
                REM_ERROR = M_CCollection.GetResstring("REMOTE_CONNECT_NO", REM_SERVERNAME)
            End If
        Catch ex As Sockets.SocketException
            'NImmt Namesrevice Kan sich nicch verbinden
            REM_ERROR = "SocketException: " & ex.Message
        Catch ex As IOException
            REM_ERROR = ex.Message
        Finally
            ' Closing the file here flushes the received data. Each step is guarded separately
            ' because fs or tcpClient may be Nothing.
            Try
                fs.Close()
            Catch

            End Try
            Try
                fs.Dispose()
            Catch
            End Try
            Try
                tcpClient.Close()
            Catch

            End Try
            Try
                TcpListener.Stop()
            Catch
            End Try

        End Try


    End Sub
End Module
