' Loads backup and connection settings from the registry into the shared DB_CONN structure, and
' provides the SQL Server, FTP and value-conversion helpers that work from it. READCONN is the
' entry point. It fills DB_CONN for four server slots (unsuffixed, then _1 to _3), stores a
' master-database connection string per slot and checks each with CONN_TEST. It then fills each
' slot's database list either from the server through GetAllDatabases* or from the registry, and
' finally trims the slots by the result of CheckLic. GETCONN* and GETCONNgsbasis open connections
' from those stored settings, and callers release them with CLOSECONN. The remaining functions
' convert values to and from SQL literals (ODBC date escapes, en-US numbers, the keyword NULL) and
' encrypt or decrypt strings with TripleDES and Base64.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Globalization
Imports System.Security.Cryptography
Imports System
Imports System.IO
''' <summary>
''' Database-Functions
''' </summary>
Module M_Dbfunction

    ''' <summary>
    ''' Licence level returned by CheckLic in READCONN; its value decides which of the server slots
    ''' 1 to 3 are kept (see the Select Case at the end of READCONN).
    ''' </summary>
    Public LIZ As Integer
    ''' <summary>
    ''' Base64 text decoded into the TripleDES key by CodierenUTF and DeCodierenUTF; both must use
    ''' the same DBCK and DBCV, or decryption fails and returns "".
    ''' </summary>
    Public Const DBCK As String = "YOUR_3DES_KEY_BASE64"
    ''' <summary>
    ''' Base64 text decoded into the TripleDES initialization vector; see DBCK.
    ''' </summary>
    Public Const DBCV As String = "YOUR_3DES_IV_BASE64"
    Public LIZENZNEHMER As String
    ''' <summary>
    ''' Path of the .chm help file, set by READCONN from the language setting.
    ''' </summary>
    Public Helpfile As String

    ''' <summary>
    ''' Codiert den Übergebenen String
    ''' </summary>
    Public Function CodierenUTF(ByVal Value As String) As String
        ' Whitespace-only input returns "" without encrypting; a Nothing Value throws on Trim, and
        ' the Catch also yields "".
        Try
            If Value.Trim = "" Then
                Return ""
            End If

            Dim key As Byte()
            Dim IV As Byte()
            Dim ms As MemoryStream
            Dim cs As CryptoStream
            Dim encrypt As ICryptoTransform
            ' A new provider is created per call and left at its defaults (CBC mode, PKCS7
            ' padding), so DeCodierenUTF must use the same settings.
            Dim des As New TripleDESCryptoServiceProvider
            key = Convert.FromBase64String(DBCK)
            IV = Convert.FromBase64String(DBCV)

            encrypt = des.CreateEncryptor(key, IV)

            ' The plaintext is UTF-8, padded to a multiple of 8 bytes: a 5-byte input becomes 8
            ' cipher bytes and 12 Base64 characters, and a 9-byte input becomes 16 bytes and 24
            ' characters.
            Dim inData As Byte() = System.Text.Encoding.UTF8.GetBytes(Value)
            ms = New MemoryStream
            cs = New CryptoStream(ms, encrypt, System.Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inData, 0, inData.Length)
            ' FlushFinalBlock writes the last padded block; without it ms would lack the final 8
            ' bytes and the text could not be decrypted.
            cs.FlushFinalBlock()
            cs.Close()
            CodierenUTF = Convert.ToBase64String(ms.ToArray())
        Catch ex As Exception
            ' Any failure, such as invalid Base64 in DBCK or DBCV or a key of the wrong size,
            ' returns the same "" as empty input, so callers cannot tell the two apart.
            CodierenUTF = ""
        End Try
    End Function

    ''' <summary>
    ''' Decodiert den Übergebenen String
    ''' </summary>
    Public Function DeCodierenUTF(ByVal Value As String) As String
        Try
            If Value.Trim = "" Then
                Return ""
            End If

            Dim key As Byte()
            Dim IV As Byte()
            Dim ms As MemoryStream
            Dim cs As CryptoStream
            Dim decrypt As ICryptoTransform
            Dim des As New TripleDESCryptoServiceProvider
            key = Convert.FromBase64String(DBCK)
            IV = Convert.FromBase64String(DBCV)

            decrypt = des.CreateDecryptor(key, IV)

            ' Value must be Base64 text produced by CodierenUTF; the cipher bytes are written into
            ' a write-mode CryptoStream whose plaintext collects in ms.
            Dim outData As Byte() = Convert.FromBase64String(Value)
            ms = New MemoryStream
            cs = New CryptoStream(ms, decrypt, CryptoStreamMode.Write)
            cs.Write(outData, 0, outData.Length)
            ' FlushFinalBlock checks and removes the PKCS7 padding; a wrong key or damaged text
            ' normally fails here and lands in the Catch.
            cs.FlushFinalBlock()
            cs.Close()
            DeCodierenUTF = System.Text.Encoding.UTF8.GetString(ms.ToArray())
        Catch ex As Exception
            ' Failure returns "", the same as for empty input.
            DeCodierenUTF = ""
        End Try
    End Function

    ''' <summary>
    ''' Gibt ein Array mit den Namen aller Datenbanken zurück
    ''' </summary>
    Function GetAllDatabases() As String()
        ' Lists the user databases on the slot-0 server. It returns Nothing rather than an empty
        ' array in these cases: ServerName is blank, the connection fails, an error occurs before
        ' any name is added, or only system databases exist. Callers must check for Nothing.
        Dim SQLCONN As SqlConnection
        Dim DT As DataTable
        Dim Databases() As String
        Try
            If DB_CONN.ServerName.Trim() = "" Then
                Return Databases
            End If
            SQLCONN = GETCONN()
            If SQLCONN Is Nothing Then
                Return Databases
            End If

            ' GetSchema("Databases") returns one row per database with a database_name column; it
            ' needs the open connection from GETCONN.
            DT = SQLCONN.GetSchema("DataBases")
            For Each DR As DataRow In DT.Rows
                ' Names are compared trimmed and lower-cased, so "MSDB " is skipped too; the four
                ' SQL Server system databases never enter the list.
                Select Case DR("database_name").ToString.Trim.ToLower
                    Case "master" : Continue For
                    Case "model" : Continue For
                    Case "msdb" : Continue For
                    Case "tempdb" : Continue For
                    Case Else
                        ' The array grows by one element per accepted row. The first row creates
                        ' index 0, and each later ReDim Preserve keeps the earlier names and adds
                        ' one slot at the end, which the next line fills. Three user databases
                        ' give indexes 0 to 2.
                        If Databases Is Nothing Then
                            ReDim Databases(0)
                        Else
                            ReDim Preserve Databases(Databases.GetUpperBound(0) + 1)
                        End If
                        ' The stored name keeps its original case and is only trimmed.
                        Databases(Databases.GetUpperBound(0)) = CStr(DR("database_name")).Trim
                End Select
            Next
            ' CLOSECONN also clears every SqlClient pool, not just this connection's.
            CLOSECONN(SQLCONN)
            Return Databases

        Catch ex As Exception
            ' On error the connection is released (CLOSECONN ignores a Nothing SQLCONN), and any
            ' names gathered so far are returned.
            CLOSECONN(SQLCONN) : If DT IsNot Nothing Then DT = Nothing
            Return Databases
        End Try
    End Function


    ''' <summary>
    ''' Same as GetAllDatabases, but for slot 1: it checks ServerName_1 and opens through GETCONN_1,
    ''' which uses CONSTRING_1.
    ''' </summary>
    Function GetAllDatabases_1() As String()
        Dim SQLCONN As SqlConnection
        Dim DT As DataTable
        Dim Databases() As String
        Try
            If DB_CONN.ServerName_1.Trim() = "" Then
                Return Databases
            End If
            SQLCONN = GETCONN_1()
            If SQLCONN Is Nothing Then
                Return Databases
            End If

            DT = SQLCONN.GetSchema("DataBases")
            For Each DR As DataRow In DT.Rows
                Select Case DR("database_name").ToString.Trim.ToLower

                    Case "master" : Continue For
                    Case "model" : Continue For
                    Case "msdb" : Continue For
                    Case "tempdb" : Continue For

                    Case Else
                        If Databases Is Nothing Then
                            ReDim Databases(0)
                        Else
                            ReDim Preserve Databases(Databases.GetUpperBound(0) + 1)
                        End If
                        Databases(Databases.GetUpperBound(0)) = CStr(DR("database_name")).Trim
                End Select
            Next
            CLOSECONN(SQLCONN)

            Return Databases

        Catch ex As Exception
            CLOSECONN(SQLCONN) : If DT IsNot Nothing Then DT = Nothing
            Return Databases
        End Try
    End Function
    ''' <summary>
    ''' Same as GetAllDatabases, but for slot 3: ServerName_3 and GETCONN_3.
    ''' </summary>
    Function GetAllDatabases_3() As String()
        Dim SQLCONN As SqlConnection
        Dim DT As DataTable
        Dim Databases() As String
        Try
            If DB_CONN.ServerName_3.Trim() = "" Then
                Return Databases
            End If
            SQLCONN = GETCONN_3()
            If SQLCONN Is Nothing Then
                Return Databases
            End If

            DT = SQLCONN.GetSchema("DataBases")
            For Each DR As DataRow In DT.Rows
                Select Case DR("database_name").ToString.Trim.ToLower


                    Case "master" : Continue For
                    Case "model" : Continue For
                    Case "msdb" : Continue For
                    Case "tempdb" : Continue For


                    Case Else
                        If Databases Is Nothing Then
                            ReDim Databases(0)
                        Else
                            ReDim Preserve Databases(Databases.GetUpperBound(0) + 1)
                        End If
                        Databases(Databases.GetUpperBound(0)) = CStr(DR("database_name")).Trim
                End Select
            Next
            CLOSECONN(SQLCONN)

            Return Databases

        Catch ex As Exception
            CLOSECONN(SQLCONN) : If DT IsNot Nothing Then DT = Nothing
            Return Databases
        End Try
    End Function
    ''' <summary>
    ''' Same as GetAllDatabases, but for slot 2: ServerName_2 and GETCONN_2.
    ''' </summary>
    Function GetAllDatabases_2() As String()
        Dim SQLCONN As SqlConnection
        Dim DT As DataTable
        Dim Databases() As String
        Try
            If DB_CONN.ServerName_2.Trim() = "" Then
                Return Databases
            End If
            SQLCONN = GETCONN_2()
            If SQLCONN Is Nothing Then
                Return Databases
            End If

            DT = SQLCONN.GetSchema("DataBases")
            For Each DR As DataRow In DT.Rows
                Select Case DR("database_name").ToString.Trim.ToLower
                    Case "master" : Continue For
                    Case "model" : Continue For
                    Case "msdb" : Continue For
                    Case "tempdb" : Continue For
                    Case Else
                        If Databases Is Nothing Then
                            ReDim Databases(0)
                        Else
                            ReDim Preserve Databases(Databases.GetUpperBound(0) + 1)
                        End If
                        Databases(Databases.GetUpperBound(0)) = CStr(DR("database_name")).Trim
                End Select
            Next
            CLOSECONN(SQLCONN)

            Return Databases

        Catch ex As Exception
            CLOSECONN(SQLCONN) : If DT IsNot Nothing Then DT = Nothing
            Return Databases
        End Try
    End Function


    ''' <summary>
    ''' Builds a new ftpclient from the DB_CONN FTP settings. The caller's variable passed as FTPOld
    ''' is set to Nothing first, so it is cleared even when construction fails; in that case the
    ''' function returns Nothing.
    ''' </summary>
    Function GETFTPS(ByRef FTPOld As ftpclient) As ftpclient
        Try
            If FTPOld IsNot Nothing Then FTPOld = Nothing
            ' Only FTP_MODE = 1 passes True as the fourth argument; modes 0, 2 and any other value
            ' pass False. FTP_PORT and FTP_DIR are not passed here.
            Dim FTPS As New ftpclient(DB_CONN.FTP_SERVER.Trim, DB_CONN.FTP_USER.Trim, DB_CONN.FTP_PW.Trim, (DB_CONN.FTP_MODE = 1))
            GETFTPS = FTPS
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Tries to open a connection and reports whether it succeeded. With CONSTR empty, it builds a
    ''' master-database string from C's slot-0 fields only (ServerName, ISec, UID, PW). With CONSTR
    ''' given, C is ignored and CONSTR is tested instead; READCONN always passes CONSTR.
    ''' </summary>
    Function CONN_TEST(ByVal C As DB_CONN_STRUCTURE, Optional ByVal CONSTR As String = "") As Boolean
        Dim SQLCON As SqlConnection
        CONN_TEST = False
        Dim CONSTR_O As New SqlConnectionStringBuilder
        Try
            ' A blank ServerName returns False without trying to connect.
            If CONSTR = "" Then
                If C.ServerName.Trim = "" Then
                    If CONSTR_O IsNot Nothing Then CONSTR_O = Nothing
                    Return False
                End If

                CONSTR_O.DataSource = C.ServerName.Trim
                CONSTR_O.InitialCatalog = "master"
                CONSTR_O.IntegratedSecurity = C.ISec
                CONSTR_O.UserID = C.UID.Trim
                CONSTR_O.Password = C.PW.Trim
                ' The 5-second timeout keeps the test from blocking long; only this test
                ' connection uses it.
                CONSTR_O.ConnectTimeout = 5
                SQLCON = New SqlConnection(CONSTR_O.ConnectionString)

            Else
                CONSTR_O.ConnectionString = CONSTR
                ' This overrides whatever ConnectTimeout CONSTR held (READCONN builds it with 30),
                ' so the test waits at most 5 seconds.
                CONSTR_O.ConnectTimeout = 5
                ' A string without a server returns True without connecting. As a result, READCONN
                ' marks an unconfigured slot with NoConnection = False.
                If CONSTR_O.DataSource.Trim = "" Then
                    If CONSTR_O IsNot Nothing Then CONSTR_O = Nothing
                    Return True
                End If
                SQLCON = New SqlConnection(CONSTR_O.ConnectionString)

            End If
            ' Open is the actual test; any failure, such as an unreachable server or a rejected
            ' login, goes to the Catch, and the result stays False.
            If SQLCON.State <> ConnectionState.Open Then SQLCON.Open()
            ' The connection is disposed right after opening, so nothing stays open after the
            ' test.
            SQLCON.Dispose()
            If SQLCON IsNot Nothing Then SQLCON = Nothing
            If CONSTR_O IsNot Nothing Then CONSTR_O = Nothing
            Return True
        Catch ex As Exception
            CONN_TEST = False
            If SQLCON IsNot Nothing Then SQLCON = Nothing
            If CONSTR_O IsNot Nothing Then CONSTR_O = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Shared settings filled by READCONN and read by the other functions of this module.
    ''' </summary>
    Public DB_CONN As DB_CONN_STRUCTURE
    ''' <summary>
    ''' Settings for four server slots, one field group per slot (no suffix for slot 0, then _1, _2,
    ''' _3), followed by backup-target, FTP, SMTP, task and licence settings. Per slot, CONSTRING is
    ''' the master-database connection string built by READCONN, NoConnection is the inverse of its
    ''' CONN_TEST result, and DATABASES holds database names from the server or the registry.
    ''' TimeOut is read from TIMEOUT (default 600), separately from the connection string's
    ''' ConnectTimeout.
    ''' </summary>
    Public Structure DB_CONN_STRUCTURE
        '0
        Dim ServerName As String
        Dim UID As String
        Dim PW As String
        Dim ISec As Boolean
        Dim TimeOut As Integer
        Dim CONSTRING As String
        Dim DATABASES() As String
        Dim BackupSysDB As Boolean
        Dim BackupallDB As Boolean
        Dim NoConnection As Boolean
        Dim SPORT As Integer
        Dim IsRemote As Boolean
        Dim HOSTIP As String
        '1
        Dim ServerName_1 As String
        Dim UID_1 As String
        Dim PW_1 As String
        Dim ISec_1 As Boolean
        Dim TimeOut_1 As Integer
        Dim CONSTRING_1 As String
        Dim DATABASES_1() As String
        Dim BackupSysDB_1 As Boolean
        Dim BackupallDB_1 As Boolean
        Dim NoConnection_1 As Boolean
        Dim SPORT_1 As Integer
        Dim IsRemote_1 As Boolean
        Dim HOSTIP_1 As String

        '2
        Dim ServerName_2 As String
        Dim UID_2 As String
        Dim PW_2 As String
        Dim ISec_2 As Boolean
        Dim TimeOut_2 As Integer
        Dim CONSTRING_2 As String
        Dim DATABASES_2() As String
        Dim BackupSysDB_2 As Boolean
        Dim BackupallDB_2 As Boolean
        Dim NoConnection_2 As Boolean
        Dim SPORT_2 As Integer
        Dim IsRemote_2 As Boolean
        Dim HOSTIP_2 As String

        '3
        Dim ServerName_3 As String
        Dim UID_3 As String
        Dim PW_3 As String
        Dim ISec_3 As Boolean
        Dim TimeOut_3 As Integer
        Dim CONSTRING_3 As String
        Dim DATABASES_3() As String
        Dim BackupSysDB_3 As Boolean
        Dim BackupallDB_3 As Boolean
        Dim NoConnection_3 As Boolean
        Dim SPORT_3 As Integer
        Dim IsRemote_3 As Boolean
        Dim HOSTIP_3 As String

        ''' <summary>
        ''' GROUPIV defaults to "-1" and GROUPAD to "" when the registry has no value.
        ''' </summary>
        Dim GROUPIV As String
        Dim GROUPAD As String
        ''' <summary>
        ''' PATHS and ZPATHS come from the value lists under the PATHS and ZPATHS registry keys;
        ''' READCONN moves an old single ZPATH value into ZPATHS.
        ''' </summary>
        Dim PATHS() As String
        Dim ZPATHS() As String
        Dim BACKUPPATH As String
        Dim BackupOwnDir As Boolean

        ''' <summary>
        ''' SN is read from the registry value SN_&lt;SN_NR&gt;; it feeds CheckLic and the AES
        ''' password.
        ''' </summary>
        Dim SN As String
        Dim SHOWSN As Boolean
        Dim BACKUPMODE As String


        Dim SN_NR As Integer

        Dim FTP_SERVER As String
        Dim FTP_USER As String
        Dim FTP_PW As String
        Dim FTP_DIR As String


        Dim FTP_SSL As Boolean
        ''' <summary>
        ''' FTP_MODE is read from the registry value named FTP_SSL and chooses the default port;
        ''' GETFTPS treats only mode 1 differently.
        ''' </summary>
        Dim FTP_MODE As Integer
        Dim FTP_PORT As Integer
        Dim FTP_RESPONSETIMEOUT As Integer
        Dim RB_EE As Integer
        Dim RB_EM As Integer


        Dim smtp_server As String
        Dim smtp_port As Integer
        Dim smtp_absender As String
        Dim smtp_empfaenger1 As String
        Dim smtp_user As String
        Dim smtp_pw As String
        Dim smtp_empfaenger2 As String
        Dim smtp_ssl As Boolean

        Dim Aufbewahrung As Integer

        ''' <summary>
        ''' Both are read through toDBDbl, so they are parsed as en-US numbers, with defaults 10 and
        ''' 30.
        ''' </summary>
        Dim IndexProz_min As Double
        Dim IndexProz_max As Double

        Dim TaskVor As String
        Dim TaskNach As String
        Dim TaskVorArg As String
        Dim TaskNachArg As String
        ''' <summary>
        ''' TaskVorWait and TaskNachWait default to 2.
        ''' </summary>
        Dim TaskVorWait As Integer
        Dim TaskNachWait As Integer

        Dim AES As Boolean
        Dim ZIP As Boolean

    End Structure

    ''' <summary>
    ''' Fills DB_CONN, Helpfile, Z_ServerDirSource, LIZ and CT from the registry under Keyfirst.
    ''' Order matters here. Each slot's connection string is built and tested before its database
    ''' list is chosen, and the licence check runs last so it can clear slots that were already
    ''' read. Any exception, such as CInt on a non-numeric registry value, silently ends the whole
    ''' routine and leaves later fields at their previous values.
    ''' </summary>
    Sub READCONN()
        Dim CONN As SqlConnectionStringBuilder
        Try
            ' An L.txt file beside the executable switches the language to 1 once: the choice is
            ' written to the registry and the file is deleted, so later starts read LANG from the
            ' registry.
            If File.Exists(Path.Combine(Application.StartupPath, "L.txt")) Then
                M_CCollection.Lang = 1
                REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "LANG", M_CCollection.Lang.ToString.Trim)
                Try
                    ' Deletion errors are ignored; the file then sets the language again on the
                    ' next run, with the same result.
                    File.Delete(Path.Combine(Application.StartupPath, "L.txt"))
                Catch

                End Try
            Else
                M_CCollection.Lang = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "LANG", "0"))
            End If
            ' Lang 0 uses PNAME.chm and Lang 1 uses PNAME_en.chm, both in the Hilfe folder; any
            ' other value leaves Helpfile unchanged.
            Select Case M_CCollection.Lang
                Case 0
                    Helpfile = Path.Combine(Path.Combine(Application.StartupPath, "Hilfe"), PNAME & ".chm")
                Case 1
                    Helpfile = Path.Combine(Path.Combine(Application.StartupPath, "Hilfe"), PNAME & "_en.chm")

            End Select
            DB_CONN.IsRemote = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote", "0")) = "1"
            DB_CONN.HOSTIP = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP", ""))
            DB_CONN.SPORT = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT", "8000"))
            ' ConnectMode "1" (the default) means integrated security; UID and PW are still
            ' written into the connection string.
            DB_CONN.ISec = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "ConnectMode", "1")) = "1"
            DB_CONN.ServerName = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME", ""))
            DB_CONN.UID = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID", "sa", True))
            DB_CONN.PW = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW", "", True))
            DB_CONN.TimeOut = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT", "600"))
            DB_CONN.BackupSysDB = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB", "0")) = "1"
            DB_CONN.BackupallDB = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB", "0")) = "1"

            ' Slot-0 connection string: master catalog with a 30-second timeout. CONN_TEST tests
            ' it with 5 seconds, but the stored CONSTRING keeps 30.
            CONN = New SqlConnectionStringBuilder
            CONN.DataSource = DB_CONN.ServerName.Trim
            CONN.InitialCatalog = "master"
            CONN.IntegratedSecurity = DB_CONN.ISec
            CONN.UserID = DB_CONN.UID.Trim
            CONN.Password = DB_CONN.PW.Trim
            CONN.ConnectTimeout = 30
            DB_CONN.CONSTRING = CONN.ConnectionString
            ' If the server is reachable, the database list comes from the server when BackupallDB
            ' is set, otherwise from the value list under the DATABASES key. If it is unreachable,
            ' NoConnection is set and DATABASES is not assigned here, so it keeps whatever it held
            ' before (Nothing on the first call).
            If CONN_TEST(DB_CONN, CONN.ConnectionString) Then
                DB_CONN.NoConnection = False
                If DB_CONN.BackupallDB = True Then
                    If DB_CONN.NoConnection = False Then DB_CONN.DATABASES = GetAllDatabases()
                Else
                    DB_CONN.DATABASES = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES", "")
                End If
            Else
                DB_CONN.NoConnection = True

            End If
            If CONN IsNot Nothing Then CONN = Nothing

            ' Slot 1 follows the slot-0 pattern, but DATABASES_1 is read from the registry first,
            ' so an unreachable slot 1 still keeps its registry list.
            DB_CONN.IsRemote_1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote_1", "0")) = "1"
            DB_CONN.HOSTIP_1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP_1", ""))
            DB_CONN.SPORT_1 = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT_1", "8000"))
            DB_CONN.ISec_1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "ConnectMode_1", "1")) = "1"
            DB_CONN.ServerName_1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME_1", ""))
            DB_CONN.UID_1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID_1", "sa", True))
            DB_CONN.PW_1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW_1", "", True))
            DB_CONN.TimeOut_1 = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT_1", "600"))
            DB_CONN.DATABASES_1 = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_1", "")
            DB_CONN.BackupSysDB_1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB_1", "0")) = "1"
            DB_CONN.BackupallDB_1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB_1", "0")) = "1"

            CONN = New SqlConnectionStringBuilder
            CONN.DataSource = DB_CONN.ServerName_1.Trim
            CONN.InitialCatalog = "master"
            CONN.IntegratedSecurity = DB_CONN.ISec_1
            CONN.UserID = DB_CONN.UID_1.Trim
            CONN.Password = DB_CONN.PW_1.Trim
            CONN.ConnectTimeout = 30
            DB_CONN.CONSTRING_1 = CONN.ConnectionString
            If CONN_TEST(DB_CONN, CONN.ConnectionString) Then
                DB_CONN.NoConnection_1 = False
                If DB_CONN.BackupallDB_1 = True Then
                    ' When BackupallDB_1 is set, the live server list replaces the registry list.
                    If DB_CONN.NoConnection_1 = False Then DB_CONN.DATABASES_1 = GetAllDatabases_1()
                Else
                    DB_CONN.DATABASES_1 = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_1", "")
                End If
            Else
                DB_CONN.NoConnection_1 = True

            End If
            If CONN IsNot Nothing Then CONN = Nothing

            ' Slot 2, same pattern as slot 1.
            DB_CONN.IsRemote_2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote_2", "0")) = "1"
            DB_CONN.HOSTIP_2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP_2", ""))
            DB_CONN.SPORT_2 = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT_2", "8000"))
            DB_CONN.ISec_2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "ConnectMode_2", "1")) = "1"
            DB_CONN.ServerName_2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME_2", ""))
            DB_CONN.UID_2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID_2", "sa", True))
            DB_CONN.PW_2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW_2", "", True))
            DB_CONN.TimeOut_2 = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT_2", "600"))
            DB_CONN.DATABASES_2 = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_2", "")
            DB_CONN.BackupSysDB_2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB_2", "0")) = "1"
            DB_CONN.BackupallDB_2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB_2", "0")) = "1"

            CONN = New SqlConnectionStringBuilder
            CONN.DataSource = DB_CONN.ServerName_2.Trim
            CONN.InitialCatalog = "master"
            CONN.IntegratedSecurity = DB_CONN.ISec_2
            CONN.UserID = DB_CONN.UID_2.Trim
            CONN.Password = DB_CONN.PW_2.Trim
            CONN.ConnectTimeout = 30
            DB_CONN.CONSTRING_2 = CONN.ConnectionString
            If CONN_TEST(DB_CONN, CONN.ConnectionString) Then
                DB_CONN.NoConnection_2 = False
                If DB_CONN.BackupallDB_2 = True Then
                    If DB_CONN.NoConnection_2 = False Then DB_CONN.DATABASES_2 = GetAllDatabases_2()
                Else
                    DB_CONN.DATABASES_2 = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_2", "")
                End If
            Else
                DB_CONN.NoConnection_2 = True

            End If
            If CONN IsNot Nothing Then CONN = Nothing


            ' Slot 3, same pattern as slot 1.
            DB_CONN.IsRemote_3 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IsRemote_3", "0")) = "1"
            DB_CONN.HOSTIP_3 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "HOSTIP_3", ""))
            DB_CONN.SPORT_3 = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SPORT_3", "8000"))
            DB_CONN.ISec_3 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "ConnectMode_3", "1")) = "1"
            DB_CONN.ServerName_3 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "SNAME_3", ""))
            DB_CONN.UID_3 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UID_3", "sa", True))
            DB_CONN.PW_3 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "UPW_3", "", True))
            DB_CONN.TimeOut_3 = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "TIMEOUT_3", "600"))
            DB_CONN.DATABASES_3 = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_3", "")
            DB_CONN.BackupSysDB_3 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupSysDB_3", "0")) = "1"
            DB_CONN.BackupallDB_3 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupAllDB_3", "0")) = "1"

            CONN = New SqlConnectionStringBuilder
            CONN.DataSource = DB_CONN.ServerName_3.Trim
            CONN.InitialCatalog = "master"
            CONN.IntegratedSecurity = DB_CONN.ISec_3
            CONN.UserID = DB_CONN.UID_3.Trim
            CONN.Password = DB_CONN.PW_3.Trim
            CONN.ConnectTimeout = 30
            DB_CONN.CONSTRING_3 = CONN.ConnectionString
            If CONN_TEST(DB_CONN, CONN.ConnectionString) Then
                DB_CONN.NoConnection_3 = False
                If DB_CONN.BackupallDB_3 = True Then
                    If DB_CONN.NoConnection_3 = False Then DB_CONN.DATABASES_3 = GetAllDatabases_3()
                Else
                    DB_CONN.DATABASES_3 = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DATABASES_3", "")
                End If
            Else
                DB_CONN.NoConnection_3 = True

            End If
            If CONN IsNot Nothing Then CONN = Nothing

            DB_CONN.GROUPIV = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "GROUPIV", "-1"))
            DB_CONN.GROUPAD = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "GROUPAD", ""))

            DB_CONN.PATHS = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "PATHS", "")
            DB_CONN.BackupOwnDir = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BackupOwnDir", "1")) = "1"
            ' When BACKUPPATH is unset, the backup path defaults to Application.CommonAppDataPath.
            DB_CONN.BACKUPPATH = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "BACKUPPATH", Application.CommonAppDataPath))
            Try
                ' Moves the old single ZPATH value into ZPATHS. When the ZPATHS key yields
                ' nothing, a non-empty OPTIONEN\ZPATH becomes ZPATHS(0), is deleted from OPTIONEN
                ' and is written as a value name under ZPATHS (data "1"), so the next start reads
                ' it from ZPATHS. Errors here are ignored so the rest of READCONN still runs.
                DB_CONN.ZPATHS = REG_GETSubValues(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ZPATHS", "")
                If DB_CONN.ZPATHS Is Nothing Then
                    Dim TZP As String = ""
                    TZP = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "ZPATH", ""))
                    If TZP <> "" Then
                        ReDim DB_CONN.ZPATHS(0)
                        DB_CONN.ZPATHS(0) = TZP
                        REG_DELValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "ZPATH")
                        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ZPATHS", TZP, "1")
                    End If
                End If
            Catch

            End Try

            DB_CONN.BACKUPMODE = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "BACKUPMODE", "file")).Trim

            DB_CONN.FTP_SERVER = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SERVER", "")).Trim
            DB_CONN.FTP_USER = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_USER", "")).Trim
            DB_CONN.FTP_PW = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PW", "", True))
            DB_CONN.FTP_DIR = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_DIR", "/", False)).Trim


            ' FTP_MODE comes from the registry value FTP_SSL. A stored FTP_PORT always takes
            ' precedence; the default port is 21 only for mode 0 and 22 for every other mode.
            DB_CONN.FTP_MODE = CInt(CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_SSL", "0", False)))

            Select Case DB_CONN.FTP_MODE
                Case 0
                    DB_CONN.FTP_PORT = CInt(CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PORT", "21", False)))
                Case 1
                    DB_CONN.FTP_PORT = CInt(CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PORT", "22", False)))
                Case 2
                    DB_CONN.FTP_PORT = CInt(CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PORT", "22", False)))
                Case Else
                    DB_CONN.FTP_PORT = CInt(CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_PORT", "22", False)))
            End Select

            ' FTP_RESPONSETIMEOUT, RB_EE, RB_EM and smtp_port default to 10, 1, 0 and 25.
            DB_CONN.FTP_RESPONSETIMEOUT = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "FTP_RESPONSETIMEOUT", 10))

            DB_CONN.RB_EE = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EE", 1))
            DB_CONN.RB_EM = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "RB_EM", 0))

            DB_CONN.smtp_server = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_server", "")).Trim
            DB_CONN.smtp_port = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_port", 25))
            DB_CONN.smtp_absender = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_absender", "")).Trim
            DB_CONN.smtp_empfaenger1 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_empfaenger1", "")).Trim
            DB_CONN.smtp_empfaenger2 = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_empfaenger2", "")).Trim
            DB_CONN.smtp_user = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_user", "")).Trim
            DB_CONN.smtp_pw = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_pw", "", True)).Trim
            DB_CONN.smtp_ssl = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "smtp_ssl", "0")) = "1"

            DB_CONN.Aufbewahrung = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "Aufbewahrung", "0"))
            ' toDBDbl returns 0 for blank or unreadable text, so a bad stored value becomes 0
            ' instead of raising an error.
            DB_CONN.IndexProz_min = toDBDbl(CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IndexProz_min", "10")).Trim)
            DB_CONN.IndexProz_max = toDBDbl(CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "DBOPTIONEN", "IndexProz_max", "30")).Trim)


            ' The temp directory is the registry value TempDir, otherwise
            ' CommonApplicationData\CNAME; a stored blank value also falls back to that path.
            Z_ServerDirSource = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TempDir", IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), CNAME), False)).Trim
            If Z_ServerDirSource.Trim = "" Then Z_ServerDirSource = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), CNAME).Trim

            DB_CONN.TaskVor = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVor", "")).Trim
            DB_CONN.TaskNach = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNach", "")).Trim

            DB_CONN.TaskVorArg = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVorArg", "")).Trim
            DB_CONN.TaskNachArg = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNachArg", "")).Trim

            DB_CONN.TaskVorWait = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskVorWait", "2"))
            DB_CONN.TaskNachWait = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "TaskNachWait", "2"))

            DB_CONN.AES = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "AES", "0")) = "1"
            DB_CONN.ZIP = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "ZIP", "0")) = "1"

            If CONN IsNot Nothing Then CONN = Nothing
            ' SN_NR selects which numbered value holds SN; with the default 0, SN is read from
            ' SN_0.
            DB_CONN.SN_NR = CInt(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_NR", "0"))
            DB_CONN.SN = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_" & DB_CONN.SN_NR.ToString.Trim, "")).Trim
            DB_CONN.SHOWSN = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SHOWSN", "1")) = "1"
            ' The AES password is the fixed prefix followed by the trimmed SN, cut by Left to the
            ' first 40 characters, so anything longer loses its tail.
            AES.AESPW = Left("AES_PASSWORD_PREFIX" & DB_CONN.SN.Trim(), 40)
            ' CT is cleared before the check and set only in the LIZ = 0 branch.
            CT = False
            LIZ = CheckLic(DB_CONN.SN)
            ' Trims the slots by LIZ after all of them were read and tested: -1 and 1 keep only
            ' slot 0, 2 keeps slots 0 and 1, 3 keeps slots 0 to 2, and any other value keeps all
            ' four. A cleared slot loses ServerName, BackupallDB, BackupSysDB and DATABASES, but
            ' its CONSTRING and NoConnection stay as set above.
            Select Case LIZ
                Case -1
                    DB_CONN.ServerName_1 = ""
                    DB_CONN.BackupallDB_1 = False
                    DB_CONN.DATABASES_1 = Nothing
                    DB_CONN.BackupSysDB_1 = False

                    DB_CONN.ServerName_2 = ""
                    DB_CONN.BackupallDB_2 = False
                    DB_CONN.DATABASES_2 = Nothing
                    DB_CONN.BackupSysDB_2 = False

                    DB_CONN.ServerName_3 = ""
                    DB_CONN.BackupallDB_3 = False
                    DB_CONN.DATABASES_3 = Nothing
                    DB_CONN.BackupSysDB_3 = False

                    Return
                ' LIZ = 0 keeps only slot 0, sets CT, turns BackupallDB off and cuts DATABASES to
                ' its first entry, so a list of three names becomes one.
                Case 0
                    CT = True
                    DB_CONN.ServerName_1 = ""
                    DB_CONN.BackupallDB_1 = False
                    DB_CONN.DATABASES_1 = Nothing
                    DB_CONN.BackupallDB = False
                    DB_CONN.BackupSysDB_1 = False

                    DB_CONN.ServerName_2 = ""
                    DB_CONN.BackupallDB_2 = False
                    DB_CONN.DATABASES_2 = Nothing
                    DB_CONN.BackupSysDB_2 = False

                    DB_CONN.ServerName_3 = ""
                    DB_CONN.BackupallDB_3 = False
                    DB_CONN.DATABASES_3 = Nothing
                    DB_CONN.BackupSysDB_3 = False
                    If DB_CONN.DATABASES IsNot Nothing Then
                        ReDim Preserve DB_CONN.DATABASES(0)
                    End If
                    Return
                Case 1
                    DB_CONN.ServerName_1 = ""
                    DB_CONN.BackupallDB_1 = False
                    DB_CONN.DATABASES_1 = Nothing
                    DB_CONN.BackupSysDB_1 = False

                    DB_CONN.ServerName_2 = ""
                    DB_CONN.BackupallDB_2 = False
                    DB_CONN.DATABASES_2 = Nothing
                    DB_CONN.BackupSysDB_2 = False

                    DB_CONN.ServerName_3 = ""
                    DB_CONN.BackupallDB_3 = False
                    DB_CONN.DATABASES_3 = Nothing
                    DB_CONN.BackupSysDB_3 = False
                    Return
                Case 2
                    DB_CONN.ServerName_2 = ""
                    DB_CONN.BackupallDB_2 = False
                    DB_CONN.DATABASES_2 = Nothing
                    DB_CONN.BackupSysDB_2 = False

                    DB_CONN.ServerName_3 = ""
                    DB_CONN.BackupallDB_3 = False
                    DB_CONN.DATABASES_3 = Nothing
                    DB_CONN.BackupSysDB_3 = False
                    Return
                Case 3
                    DB_CONN.ServerName_3 = ""
                    DB_CONN.BackupallDB_3 = False
                    DB_CONN.DATABASES_3 = Nothing
                    DB_CONN.BackupSysDB_3 = False
                    Return
            End Select

        Catch ex As Exception
            ' Any error abandons the remaining reads.
            If CONN IsNot Nothing Then CONN = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Opens a connection from CONSTRING (slot 0) and returns it open, or returns Nothing on any
    ''' failure, including when READCONN has not yet set CONSTRING. Callers release the connection
    ''' with CLOSECONN.
    ''' </summary>
    Function GETCONN() As SqlConnection
        On Error GoTo l1
        Dim SQLCON As New SqlConnection

        With SQLCON
            .ConnectionString = DB_CONN.CONSTRING
            If .State <> ConnectionState.Open Then .Open()
        End With
        Return SQLCON
l1:
        SQLCON = Nothing
        Return SQLCON
    End Function
    ''' <summary>
    ''' Same as GETCONN, using CONSTRING_1.
    ''' </summary>
    Function GETCONN_1() As SqlConnection
        On Error GoTo l1
        Dim SQLCON As New SqlConnection

        With SQLCON
            .ConnectionString = DB_CONN.CONSTRING_1
            If .State <> ConnectionState.Open Then .Open()
        End With
        Return SQLCON
l1:
        SQLCON = Nothing
        Return SQLCON
    End Function
    ''' <summary>
    ''' Same as GETCONN, using CONSTRING_2.
    ''' </summary>
    Function GETCONN_2() As SqlConnection
        On Error GoTo l1
        Dim SQLCON As New SqlConnection

        With SQLCON
            .ConnectionString = DB_CONN.CONSTRING_2
            If .State <> ConnectionState.Open Then .Open()
        End With
        Return SQLCON
l1:
        SQLCON = Nothing
        Return SQLCON
    End Function
    ''' <summary>
    ''' Same as GETCONN, using CONSTRING_3.
    ''' </summary>
    Function GETCONN_3() As SqlConnection
        On Error GoTo l1
        Dim SQLCON As New SqlConnection

        With SQLCON
            .ConnectionString = DB_CONN.CONSTRING_3
            If .State <> ConnectionState.Open Then .Open()
        End With
        Return SQLCON
l1:
        SQLCON = Nothing
        Return SQLCON
    End Function

    ''' <summary>
    ''' Opens a connection to the gsbasis database on the slot-0 server, built from the separate
    ''' slot-0 fields rather than from CONSTRING. No ConnectTimeout is set, so the SqlClient default
    ''' of 15 seconds applies. Returns Nothing on failure.
    ''' </summary>
    Function GETCONNgsbasis() As SqlConnection
        On Error GoTo l1
        Dim CONN As New SqlConnectionStringBuilder
        CONN.DataSource = DB_CONN.ServerName.Trim
        CONN.InitialCatalog = "gsbasis"
        CONN.IntegratedSecurity = DB_CONN.ISec
        CONN.UserID = DB_CONN.UID.Trim
        CONN.Password = DB_CONN.PW.Trim

        ' Shows the wait cursor while opening; both exit paths reset it to Default.
        Cursor.Current = Cursors.WaitCursor
        Dim SQLCON As New SqlConnection
        With SQLCON
            .ConnectionString = CONN.ConnectionString
            If .State <> ConnectionState.Open Then .Open()
        End With
        If CONN IsNot Nothing Then CONN = Nothing
        Cursor.Current = Cursors.Default
        Return SQLCON
l1:
        If CONN IsNot Nothing Then CONN = Nothing
        SQLCON = Nothing
        Cursor.Current = Cursors.Default
        Return SQLCON
    End Function
    ''' <summary>
    ''' Returns the same gsbasis connection string that GETCONNgsbasis uses, or "" if a field is
    ''' Nothing and Trim throws.
    ''' </summary>
    Function GETCONNgsbasisSTR() As String
        Dim CONN As New SqlConnectionStringBuilder
        Try
            CONN.DataSource = DB_CONN.ServerName.Trim
            CONN.InitialCatalog = "gsbasis"
            CONN.IntegratedSecurity = DB_CONN.ISec
            CONN.UserID = DB_CONN.UID.Trim
            CONN.Password = DB_CONN.PW.Trim
            Dim ReturnValue As String = CONN.ConnectionString
            If CONN IsNot Nothing Then CONN = Nothing
            Return ReturnValue
        Catch ex As Exception
            If CONN IsNot Nothing Then CONN = Nothing
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Normalizes a database value according to DbType s. For DBNull it returns Vorgabe when one is
    ''' given; otherwise it returns "" for String and Date, False for Boolean, 0.0 for Double, and
    ''' Nothing for Binary and any other type. Any error returns "".
    ''' </summary>
    Function auslesenparam(ByVal value As Object, ByVal s As DbType, Optional ByVal Vorgabe As Object = Nothing) As Object
        On Error GoTo l1
        If IsDBNull(value) Then
            If Not IsNothing(Vorgabe) Then
                auslesenparam = Vorgabe
                Exit Function
            End If
            Select Case s
                Case DbType.String : auslesenparam = ""
                Case DbType.Boolean : auslesenparam = False
                Case DbType.Date : auslesenparam = ""
                Case DbType.Binary : auslesenparam = Nothing
                Case DbType.Double : auslesenparam = CDbl(0)
            End Select
            Exit Function
        End If
        Select Case s
            Case DbType.String
                auslesenparam = Trim(CStr(value))
            Case DbType.Date
                ' Non-null dates come back as a "dd.MM.yyyy" string, not as a DateTime, and the
                ' time part is dropped.
                auslesenparam = Format(value, "dd.MM.yyyy")
            Case Else
                auslesenparam = value
        End Select
        Exit Function
l1:
        auslesenparam = ""

    End Function
    ''' <summary>
    ''' Works like auslesenparam but chooses the case from the runtime type of value. For DBNull the
    ''' type name is "system.dbnull", so none of the three null cases match and the result is
    ''' Vorgabe or Nothing. A Nothing value throws on GetType and returns "". Non-null strings are
    ''' trimmed; other values pass through unchanged.
    ''' </summary>
    Function auslesen(ByVal value As Object, Optional ByVal Vorgabe As Object = Nothing) As Object
        On Error GoTo l1
        Dim ValueType As String = value.GetType().ToString.ToLower
        If IsDBNull(value) Then
            If Not IsNothing(Vorgabe) Then
                auslesen = Vorgabe
                Exit Function
            End If
            Select Case ValueType
                Case "system.string" : auslesen = ""
                Case "system.boolean" : auslesen = False
                Case "system.datetime" : auslesen = Nothing
            End Select
            Exit Function
        End If
        Select Case ValueType
            Case "system.string"
                auslesen = CStr(value).Trim
            Case Else
                auslesen = value
        End Select
        Exit Function
l1:
        auslesen = ""

    End Function

    ''' <summary>
    ''' Keeps only the hours and minutes of value, placed on 30.12.1899, the base date the literal
    ''' functions below use for time-only values. For example, 14:37:52 becomes 30.12.1899 14:37,
    ''' with the seconds dropped. Returns the default DateTime if CCDATE fails.
    ''' </summary>
    Function toDBtime(ByVal value As DateTime) As DateTime
        On Error GoTo l1
        toDBtime = CCDATE("30.12.1899 " & value.ToString("HH:mm"))
        Exit Function
l1:
        toDBtime = Nothing

    End Function

    ''' <summary>
    ''' Selects which ODBC literal toSaveDBDateTimeStr writes; NULL writes the SQL keyword NULL.
    ''' </summary>
    Enum DBSRTimeDateOption
        Datum
        Zeit
        Datum_Zeit
        NULL
    End Enum

    ''' <summary>
    ''' Turns a date string into an ODBC escape literal for SQL text. Datum gives { d 'yyyy-MM-dd'
    ''' }, Datum_Zeit gives { ts 'yyyy-MM-dd HH:mm:ss' }, and Zeit gives { ts '1899-12-30 HH:mm:ss'
    ''' }; for example, "14:37:52" with Zeit gives { ts '1899-12-30 14:37:52' }. Text that IsDate
    ''' rejects, and any conversion error, gives the unquoted keyword NULL.
    ''' </summary>
    Function toSaveDBDateTimeStr(ByVal value As String, Optional ByVal DTOption As DBSRTimeDateOption = DBSRTimeDateOption.Datum) As String
        On Error GoTo l1
        If Not IsDate(value) Then toSaveDBDateTimeStr = "NULL" : Exit Function
        Select Case DTOption
            Case DBSRTimeDateOption.Datum
                toSaveDBDateTimeStr = "{ d '" & CCDATE(value).ToString("yyyy-MM-dd").Trim & "' }"
            Case DBSRTimeDateOption.Datum_Zeit
                toSaveDBDateTimeStr = "{ ts '" & CCDATE(value).ToString("yyyy-MM-dd HH:mm:ss").Trim & "' }"
            Case DBSRTimeDateOption.Zeit
                toSaveDBDateTimeStr = "{ ts '1899-12-30 " & CCDATE(value).ToString("HH:mm:ss").Trim & "' }"
            Case DBSRTimeDateOption.NULL
                toSaveDBDateTimeStr = "NULL"
        End Select
        Exit Function
l1:
        toSaveDBDateTimeStr = "NULL"
    End Function
    ''' <summary>
    ''' Chooses the literal form from the value itself: a date part of 30.12.1899 means time only, a
    ''' time of 00:00 means date only, and anything else means date and time. The midnight test
    ''' formats the seconds as the fixed text 00, so 00:00:45 counts as midnight and is written as
    ''' date only, losing the 45 seconds.
    ''' </summary>
    Function toReadDBDateTimeStr(ByVal value As Object) As String
        On Error GoTo l1
        Dim DTO As DBSRTimeDateOption = DBSRTimeDateOption.Datum
        If Not IsDate(value) Then toReadDBDateTimeStr = "NULL" : Exit Function
        If CDate(value).ToString("dd.MM.yyyy") = "30.12.1899" Then
            DTO = DBSRTimeDateOption.Zeit
        Else
            If CDate(value).ToString("HH:mm:00") = "00:00:00" Then
                DTO = DBSRTimeDateOption.Datum
            Else
                DTO = DBSRTimeDateOption.Datum_Zeit
            End If
        End If
        Select Case DTO
            Case DBSRTimeDateOption.Datum
                toReadDBDateTimeStr = "{ d '" & CDate(value).ToString("yyyy-MM-dd").Trim & "' }"
            Case DBSRTimeDateOption.Datum_Zeit
                toReadDBDateTimeStr = "{ ts '" & CDate(value).ToString("yyyy-MM-dd HH:mm:ss").Trim & "' }"
            Case DBSRTimeDateOption.Zeit
                toReadDBDateTimeStr = "{ ts '1899-12-30 " & CDate(value).ToString("HH:mm:ss").Trim & "' }"
            Case DBSRTimeDateOption.NULL
                toReadDBDateTimeStr = "NULL"
        End Select
        Exit Function
l1:
        toReadDBDateTimeStr = "NULL"
    End Function

    ''' <summary>
    ''' Reverses the literals above by fixed character positions. "{ d 'yyyy-MM-dd' }" takes 10
    ''' characters from index 5, "{ ts '...' }" takes 19 from index 6, and "{ t 'HH:mm:ss' }" takes
    ''' 8 from index 5, placed on 1899-12-30. Any other prefix returns the default DateTime, as does
    ''' text too short for the cut, through the error handler. Extra spaces inside the braces shift
    ''' these positions.
    ''' </summary>
    Function toReadDBDateTime(ByVal value As String) As DateTime
        On Error GoTo l1
        Select Case value.ToLower.Substring(0, 4).Trim
            Case "{ d" : toReadDBDateTime = CCDATE(value.ToLower.Substring(5, 10).Trim) : Exit Function
            Case "{ ts" : toReadDBDateTime = CCDATE(value.ToLower.Substring(6, 19).Trim) : Exit Function
            Case "{ t" : toReadDBDateTime = CCDATE("1899-12-30 " & value.ToLower.Substring(5, 8).Trim) : Exit Function
        End Select
        Return Nothing
l1:
        toReadDBDateTime = Nothing
    End Function

    ''' <summary>
    ''' Runs value as a non-query and returns False when it affected 0 rows or threw. Statements
    ''' that report -1, which SQL Server gives for statements that do not count rows, count as
    ''' success. value must already have an open connection.
    ''' </summary>
    Public Function SaveSingleRS(ByRef value As SqlCommand) As Boolean
        On Error GoTo l1
        SaveSingleRS = True
        If value.ExecuteNonQuery = 0 Then SaveSingleRS = False
        Exit Function
l1:
        SaveSingleRS = False
    End Function

    ''' <summary>
    ''' Closes and disposes c and sets the caller's variable to Nothing. ClearAllPools empties every
    ''' SqlClient connection pool in the process, so the next open of any connection creates a new
    ''' physical connection. On Error Resume Next lets it accept Nothing or an already disposed
    ''' connection without raising.
    ''' </summary>
    Public Sub CLOSECONN(ByRef c As SqlConnection)
        On Error Resume Next
        If c.State <> ConnectionState.Closed Then c.Close()
        SqlConnection.ClearAllPools()
        c.Dispose()
        If c IsNot Nothing Then c = Nothing
    End Sub


    ''' <summary>
    ''' Formats a number for SQL text with a decimal point. Parsing uses CDbl under the current
    ''' culture and output uses en-US, so in a German culture "1,5" gives "1.5". Blank, Nothing or
    ''' unparseable input gives the keyword NULL.
    ''' </summary>
    Function toDBDblStr(ByVal value As String) As String
        Dim Provider As New CultureInfo("en-us")
        Try
            If value.Trim = "" Then toDBDblStr = "NULL" : Exit Function
            toDBDblStr = CDbl(value).ToString("G", Provider)
        Catch ex As Exception
            toDBDblStr = "NULL"
        End Try

    End Function

    ''' <summary>
    ''' Parses value with en-US rules; blank, Nothing or unparseable input returns 0. A comma counts
    ''' as a thousands separator here, so "10,5" gives 105, while "10.5" gives 10.5.
    ''' </summary>
    Function toDBDbl(ByVal value As String) As Double
        Dim Provider As New CultureInfo("en-us")
        Try
            If value.Trim = "" Then toDBDbl = 0 : Exit Function
            toDBDbl = Double.Parse(value, Provider)
        Catch ex As Exception
            toDBDbl = 0
        End Try
    End Function


    ''' <summary>
    ''' Set only by READCONN, and True only when CheckLic returns 0.
    ''' </summary>
    Public CT As Boolean = False

End Module
