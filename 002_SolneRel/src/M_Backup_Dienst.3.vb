Imports ComponentFactory.Krypton.Toolkit
Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.CompilerServices

Partial Module M_Backup_Dienst

    Private Function IS_FTP_WRITE_Dienst() As Boolean
        Try

            IS_FTP_WRITE_Dienst = False
            ' A slash is added only when missing, so "backup" and "backup/" both give
            ' "backup/DBSAVEtest.txt".
            Dim template As String = M_Dbfunction.DB_CONN.FTP_DIR.Trim() + If(M_Dbfunction.DB_CONN.FTP_DIR.Trim().EndsWith("/"), "", "/").Trim() + "DBSAVEtest.txt"
            If M_Dbfunction.DB_CONN.FTP_MODE = 2 Then
                Dim CS As New SFTP_Class(M_Dbfunction.DB_CONN.FTP_SERVER.Trim(), M_Dbfunction.DB_CONN.FTP_USER, M_Dbfunction.DB_CONN.FTP_PW)
                If CS.Connected = False Then
                    CS.Connect()
                End If

                ' A test file left from an earlier run is removed before uploading.
                If CS.FileExist(template) = True Then
                    CS.FileDelete(template)
                End If
                CS.Put(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "TESTFTP.txt"), template)
                If CS.FileExist(template) = True Then
                    CS.FileDelete(template)
                End If
                ' True as soon as Put returns without throwing; whether the test file is found
                ' afterwards does not change the result.
                IS_FTP_WRITE_Dienst = True
                Exit Function
            End If

            Dim f As New ftpclient(M_Dbfunction.DB_CONN.FTP_SERVER.Trim(), M_Dbfunction.DB_CONN.FTP_USER.Trim(), _
                                       M_Dbfunction.DB_CONN.FTP_PW.Trim(), M_Dbfunction.DB_CONN.FTP_MODE = 1)
            If f.FtpFileExists(template) = True Then
                f.FtpDelete(template)
            End If

            If f.upload(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "TESTFTP.txt"), template) <> "" Then Exit Function
            If f.FtpFileExists(template) = True Then
                f.FtpDelete(template)
            End If
            IS_FTP_WRITE_Dienst = True
        Catch ex As Exception
            ' Any exception, from connecting, uploading or deleting, reports the server as not
            ' writable.
            IS_FTP_WRITE_Dienst = False
        End Try

    End Function

End Module
