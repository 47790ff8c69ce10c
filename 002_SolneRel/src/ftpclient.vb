Imports System.Net
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Web

Friend Class ftpclient

    Private host As String = Nothing
    Private user As String = Nothing
    Private pass As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Boolean gives False, so SSL is off until the constructor sets it.
    ''' </summary>
    Private useSsl As Boolean = Nothing
    Private ftpRequest As FtpWebRequest = Nothing
    Private ftpResponse As FtpWebResponse = Nothing
    Private ftpStream As Stream = Nothing
    ''' <summary>
    ''' Chunk size in bytes for the copy loops in download and upload.
    ''' </summary>
    Private bufferSize As Integer = 2048



    Public Sub New(ByVal hostIP As String, ByVal userName As String, ByVal password As String, Optional ByVal SSL As Boolean = False)
        host = hostIP
        user = userName
        pass = password
        useSsl = SSL
    End Sub

    ''' <summary>
    ''' Matches, lazily, one or more characters followed by one or more spaces, so each match is one
    ''' listing field with its trailing blanks. The last field, the name, has no trailing blank and
    ''' is never matched, which lets ParseLine take it as everything after match 7, including names
    ''' that contain spaces.
    ''' </summary>
    Private _RgxWordAndSpaces As New Text.RegularExpressions.Regex(".+? +")
    ''' <summary>
    ''' Errors are written to the console. A download that breaks off leaves no local file; any other
    ''' error, such as a missing remote file or a refused login, is rethrown.
    ''' </summary>
    Public Sub download(ByVal remoteFile As String, ByVal localFile As String, Optional ByVal PermittOwerwrite As Boolean = False)
        Try

            Dim reqFTP As FtpWebRequest

            ' UseBinary avoids line-ending conversion, and KeepAlive lets FtpWebRequest reuse the
            ' control connection for the next request to the same host.
            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & remoteFile), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.DownloadFile
            reqFTP.EnableSsl = useSsl
            ' The server response is obtained before the local file is opened, so a refused login
            ' or a missing remote file throws here and leaves an existing local file untouched.
            ftpResponse = DirectCast(reqFTP.GetResponse(), FtpWebResponse)
            ftpStream = ftpResponse.GetResponseStream()
            ' FileMode.Create truncates an existing file of that name or creates a new one.
            Dim localFileStream As FileStream = New FileStream(localFile, FileMode.Create)

            Dim byteBuffer(bufferSize - 1) As Byte
            Dim bytesRead As Integer
            Try
                bytesRead = ftpStream.Read(byteBuffer, 0, bufferSize)
                Do While bytesRead > 0
                    localFileStream.Write(byteBuffer, 0, bytesRead)
                    bytesRead = ftpStream.Read(byteBuffer, 0, bufferSize)
                Loop
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                localFileStream.Close()
                File.Delete(localFile)
            End Try

            ' After a broken transfer the inner catch has already closed the file stream, and
            ' closing it a second time has no effect. Control then continues here without an
            ' exception, so the caller is not told about the failure.
            localFileStream.Close()
            ftpStream.Close()
            ftpResponse.Close()
            reqFTP = Nothing
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Throw
        End Try
    End Sub

    Public Function upload(ByVal localFile As String, ByVal remoteFile As String) As String
        Dim ErrMSG As String = ""
        Dim c As String
        Try
            ' Used only to name the file in error messages. If GetFileName throws, c stays Nothing
            ' and the message carries an empty name.
            c = Path.GetFileName(localFile)
            Dim reqFTP As FtpWebRequest

            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & remoteFile), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.UploadFile
            reqFTP.EnableSsl = useSsl

            ' Opening the request stream connects and starts the upload before the local file is
            ' opened. If the local file cannot be opened, Abort cancels the pending transfer, and
            ' the rethrow reaches the outer catch, which turns it into the returned message.
            ftpStream = reqFTP.GetRequestStream()
            Dim localFileStream As FileStream
            Try
                localFileStream = New FileStream(localFile, FileMode.Open)
            Catch
                reqFTP.Abort()
                Throw
            End Try
            Dim byteBuffer(bufferSize - 1) As Byte
            Dim bytesSent As Integer = localFileStream.Read(byteBuffer, 0, bufferSize)

            Try
                Do While bytesSent <> 0
                    ftpStream.Write(byteBuffer, 0, bytesSent)
                    bytesSent = localFileStream.Read(byteBuffer, 0, bufferSize)
                Loop
            Catch ex As Exception
                ' A transfer error is recorded, and control falls through so that both streams are
                ' still closed. If a close then fails, the outer catch appends a second line.
                ErrMSG &= IIf(ErrMSG = "", "", vbNewLine) & "Upload Error bei " & c & ":" & ex.Message.Trim
            End Try

            localFileStream.Close()
            ftpStream.Close()
            reqFTP = Nothing
        Catch ex As Exception
            ErrMSG &= IIf(ErrMSG = "", "", vbNewLine) & "Upload Error bei " & c & ":" & ex.Message.Trim
        End Try
        Return ErrMSG
    End Function

    ''' <summary>
    ''' Every error, including a missing file or a refused login, is swallowed, so the caller cannot
    ''' tell whether the delete happened. The same holds for rename and FtpCreateDirectory.
    ''' </summary>
    Public Sub FtpDelete(ByVal deleteFile As String)
        Try
            Dim reqFTP As FtpWebRequest

            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & deleteFile), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.DeleteFile
            reqFTP.EnableSsl = useSsl
            ftpResponse = DirectCast(reqFTP.GetResponse(), FtpWebResponse)
            ftpResponse.Close()
            reqFTP = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Public Sub rename(ByVal currentFileNameAndPath As String, ByVal newFileName As String)
        Try
            ' Unlike the other methods, this one keeps its request in the shared ftpRequest field
            ' rather than in a local variable.
            ftpRequest = DirectCast(FtpWebRequest.Create("ftp://" & host & currentFileNameAndPath), FtpWebRequest)
            ftpRequest.Credentials = New NetworkCredential(user, pass)
            ftpRequest.UseBinary = True
            ftpRequest.UsePassive = True
            ftpRequest.KeepAlive = True
            ftpRequest.Method = WebRequestMethods.Ftp.Rename
            ftpRequest.EnableSsl = useSsl
            ' newFileName is passed to the server as given, without the host prefix.
            ftpRequest.RenameTo = newFileName
            ftpResponse = DirectCast(ftpRequest.GetResponse(), FtpWebResponse)
            ftpResponse.Close()
            ftpRequest = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Public Sub FtpCreateDirectory(ByVal newDirectory As String)
        Try
            Dim reqFTP As FtpWebRequest

            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & newDirectory), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.MakeDirectory
            reqFTP.EnableSsl = useSsl
            ftpResponse = DirectCast(reqFTP.GetResponse(), FtpWebResponse)
            ftpResponse.Close()
            reqFTP = Nothing
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Uses the MDTM command, so the value returned is the server's last-modified time. On any
    ''' failure the result stays at Nothing, which is the Date default value.
    ''' </summary>
    Public Function getFileCreatedDateTime(ByVal fileName As String) As Date
        getFileCreatedDateTime = Nothing
        Try
            Dim reqFTP As FtpWebRequest
            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & fileName), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.GetDateTimestamp
            reqFTP.EnableSsl = useSsl
            ftpResponse = DirectCast(reqFTP.GetResponse(), FtpWebResponse)
            ' LastModified comes from the reply to the timestamp command itself; the response
            ' stream is closed only to release the connection.
            getFileCreatedDateTime = ftpResponse.LastModified
            ftpResponse.GetResponseStream().Close()
            ftpResponse.Close()
            reqFTP = Nothing
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Sends the same timestamp request as getFileCreatedDateTime. Any failure, such as an error
    ''' reply for a missing path, leaves the result False.
    ''' </summary>
    Public Function FtpFileExists(ByVal fileName As String) As Boolean
        FtpFileExists = False
        Try
            Dim reqFTP As FtpWebRequest

            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & fileName), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.GetDateTimestamp
            reqFTP.EnableSsl = useSsl
            ftpResponse = DirectCast(reqFTP.GetResponse(), FtpWebResponse)
            ' A Date always converts to non-empty text, so any successful reply yields True.
            If ftpResponse.LastModified.ToString.Trim <> "" Then FtpFileExists = True
            ftpResponse.Close()
            reqFTP = Nothing
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the text read from the response stream. This is Nothing when the stream carries no
    ''' characters, because the read loop never runs. On a failed request the result is "".
    ''' </summary>
    Public Function getFileSize(ByVal fileName As String) As String
        Try
            Dim reqFTP As FtpWebRequest
            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & fileName), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.GetFileSize
            reqFTP.EnableSsl = useSsl
            ftpResponse = DirectCast(reqFTP.GetResponse(), FtpWebResponse)
            ftpStream = ftpResponse.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(ftpStream)
            Dim fileInfo As String = Nothing

            Try
                ' ReadToEnd consumes everything on the first pass, so the loop body runs at most
                ' once.
                Do While reader.Peek <> -1
                    fileInfo = reader.ReadToEnd()
                Loop
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            End Try

            reader.Close()
            ftpStream.Close()
            ftpResponse.Close()
            reqFTP = Nothing
            Return fileInfo

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Returns the bare names from the listing. On any failure the result is a one-element array
    ''' holding "".
    ''' </summary>
    Public Function directoryListSimple(ByVal directory As String) As String()
        Try
            Dim reqFTP As FtpWebRequest

            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & directory), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.ListDirectory
            reqFTP.EnableSsl = useSsl
            ftpResponse = DirectCast(reqFTP.GetResponse(), FtpWebResponse)
            ftpStream = ftpResponse.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(ftpStream)
            Dim directoryRaw As String = Nothing

            Try
                Do While reader.Peek <> -1
                    ' Every name gets a "|" appended, so the result always ends with an empty
                    ' element: "a.txt" and "b.txt" become "a.txt|b.txt|", which splits to
                    ' {"a.txt", "b.txt", ""}. A name containing "|" would be split apart.
                    directoryRaw += reader.ReadLine() & "|"
                Loop
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            End Try

            reader.Close()
            ftpStream.Close()
            ftpResponse.Close()
            reqFTP = Nothing
            Try
                ' For an empty listing, directoryRaw is still Nothing and Split throws. The catch
                ' then lets control fall through to the one-element "" result below.
                Dim directoryList() As String = directoryRaw.Split("|".ToCharArray())
                Return directoryList
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            End Try

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
        Dim ErrMsg(0) As String
        ErrMsg(0) = ""
        Return ErrMsg
    End Function

    ''' <summary>
    ''' One entry of a detailed listing. File is True only for lines whose permission field starts
    ''' with "-". For a file, Name holds directory plus name; for a directory it holds the bare
    ''' name, and NameOnly and NAMEWITHOUTEXT stay empty.
    ''' </summary>
    Public Structure FTPDetaill
        Public Name As String
        Public File As Boolean
        Public NameOnly As String
        Public NAMEWITHOUTEXT As String
    End Structure

    ''' <summary>
    ''' Expects a Unix-style listing line: permissions, link count, owner, group, size, and three
    ''' date fields, followed by the name. Any line that cannot be parsed comes back with an empty
    ''' Name, which directoryListDetail skips. For example, a "total 12" header yields only one
    ''' match, so reading match 5 throws and the catch clears the names.
    ''' </summary>
    Private Function ParseLine(ByVal line As String, ByVal directory As String) As FTPDetaill
        Dim myReturn As FTPDetaill
        Dim infos As Text.RegularExpressions.MatchCollection
        Try
            Dim userInfo As String
            infos = _RgxWordAndSpaces.Matches(line)
            userInfo = infos.Item(0).Value
            Dim size As Long
            Dim modifDate As Date

            size = -1
            ' Only lines starting with "-" get a size. Directories, links and every other type
            ' keep size -1 and are treated as directories.
            If userInfo.Chars(0) = "-"c Then size = Long.Parse(infos.Item(4).Value)
            ' The month, day and time-or-year fields are joined, with their trailing blanks, and
            ' parsed in invariant culture. A line whose date fields do not parse throws into the
            ' catch and is dropped.
            modifDate = Date.Parse(infos.Item(5).Value & infos.Item(6).Value & infos.Item(7).Value, System.Globalization.CultureInfo.InvariantCulture)
            myReturn.File = size <> -1
            If myReturn.File = False Then
                myReturn.Name = line.Substring(infos.Item(7).Index + infos.Item(7).Length).Trim
                myReturn.NameOnly = ""
                myReturn.NAMEWITHOUTEXT = ""

            Else
                ' A "/" is inserted only when the directory lacks one, so both "/in" and "/in/"
                ' with "a.txt" give "/in/a.txt". In that case NameOnly is "a.txt" and
                ' NAMEWITHOUTEXT is "a".
                myReturn.Name = directory & IIf(directory.EndsWith("/"), "", "/") & line.Substring(infos.Item(7).Index + infos.Item(7).Length).Trim
                myReturn.NameOnly = line.Substring(infos.Item(7).Index + infos.Item(7).Length).Trim
                myReturn.NAMEWITHOUTEXT = Path.GetFileNameWithoutExtension(line.Substring(infos.Item(7).Index + infos.Item(7).Length).Trim)

            End If
        Catch ex As Exception
            myReturn.Name = ""
            myReturn.NameOnly = ""
            myReturn.NAMEWITHOUTEXT = ""
        End Try
        Return myReturn
    End Function

    ''' <summary>
    ''' The result is set only when at least one entry survives filtering. With no entries, or on
    ''' any error, the function returns Nothing.
    ''' </summary>
    Public Function directoryListDetail(ByVal directory As String) As FTPDetaill()
        Dim total As Integer = 0
        Try
            Dim reqFTP As FtpWebRequest
            reqFTP = DirectCast(FtpWebRequest.Create("ftp://" & host & directory), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(user, pass)
            reqFTP.UseBinary = True
            reqFTP.UsePassive = True
            reqFTP.KeepAlive = True
            reqFTP.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            reqFTP.EnableSsl = useSsl
            ftpResponse = DirectCast(reqFTP.GetResponse(), FtpWebResponse)
            ftpStream = ftpResponse.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(ftpStream)
            Dim FTPFiles() As FTPDetaill
            Dim FTPDirectory() As FTPDetaill
            Try
                Do While reader.Peek <> -1
                    Dim line As String = reader.ReadLine()
                    Dim Temp As FTPDetaill
                    Temp.Name = ""
                    Temp.NameOnly = ""
                    Temp.NAMEWITHOUTEXT = ""
                    Temp.File = False
                    Temp = ParseLine(line, directory)
                    Try
                        ' Unparsed lines (empty Name) and the "." and ".." entries are left out of
                        ' both arrays.
                        If Temp.Name.Trim <> "" And Temp.Name.Trim <> "." And Temp.Name.Trim <> ".." Then
                            If Not Temp.File Then
                                If FTPDirectory Is Nothing Then
                                    ReDim FTPDirectory(0)
                                Else
                                    ' Each kept entry grows its array by exactly one element, so
                                    ' each array's upper bound always indexes the newest entry.
                                    ReDim Preserve FTPDirectory(FTPDirectory.GetUpperBound(0) + 1)
                                End If
                                FTPDirectory(FTPDirectory.GetUpperBound(0)) = Temp
                            Else
                                If FTPFiles Is Nothing Then
                                    ReDim FTPFiles(0)
                                Else
                                    ReDim Preserve FTPFiles(FTPFiles.GetUpperBound(0) + 1)
                                End If
                                FTPFiles(FTPFiles.GetUpperBound(0)) = Temp
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Loop
                ' total is the count of directories plus files; an array that was never created
                ' adds nothing.
                If FTPDirectory IsNot Nothing Then total += FTPDirectory.GetUpperBound(0) + 1
                If FTPFiles IsNot Nothing Then total += FTPFiles.GetUpperBound(0) + 1
                If total > 0 Then
                    ReDim directoryListDetail(total - 1)
                    If FTPDirectory IsNot Nothing Then FTPDirectory.CopyTo(directoryListDetail, 0)
                    ' Files are copied at offset (total - 1) - (files - 1), which equals the
                    ' directory count. For example, 2 directories and 3 files give total 5 and
                    ' offset 4 - 2 = 2, directly after the directories.
                    If FTPFiles IsNot Nothing Then FTPFiles.CopyTo(directoryListDetail, directoryListDetail.GetUpperBound(0) - FTPFiles.GetUpperBound(0))
                End If
            Catch ex As Exception
            End Try

            ' An error inside the read loop is swallowed by the inner catch, so the reader, stream
            ' and response are still closed here.
            reader.Close()
            ftpStream.Close()
            ftpResponse.Close()
            reqFTP = Nothing

        Catch ex As Exception
        End Try
    End Function

End Class
