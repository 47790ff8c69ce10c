Imports ComponentFactory.Krypton.Toolkit
Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.CompilerServices

Partial Module M_Backup_Dienst

    ''' <summary>
    ''' The FTP write test with the FTP settings of C: DB_CONN in the scheduled runs, the window's
    ''' entries in its test.
    ''' </summary>
    Friend Function IS_FTP_WRITE_Dienst(ByVal C As DB_CONN_STRUCTURE) As Boolean
        Try

            ' Set first, so that the early exit after a failed upload returns False.
            IS_FTP_WRITE_Dienst = False
            ' A slash is added only when missing, so "backup" and "backup/" both give
            ' "backup/DBSAVEtest.txt".
            Dim template As String = C.FTP_DIR.Trim() + If(C.FTP_DIR.Trim().EndsWith("/"), "", "/").Trim() + "DBSAVEtest.txt"
            If C.FTP_MODE = 2 Then
                Dim CS As New SFTP_Class(C.FTP_SERVER.Trim(), C.FTP_USER, C.FTP_PW)
                If CS.Connected = False Then
                    CS.Connect()
                End If

                ' A test file left over from an earlier run is removed before uploading.
                If CS.FileExist(template) = True Then
                    CS.FileDelete(template)
                End If
                CS.Put(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "TESTFTP.txt"), template)
                If CS.FileExist(template) = True Then
                    CS.FileDelete(template)
                End If
                CS.Close()
                ' The SFTP path counts as success when no call threw; the result of Put is not
                ' checked.
                IS_FTP_WRITE_Dienst = True
                Exit Function
            End If

            Dim f As New ftpclient(C.FTP_SERVER.Trim(), C.FTP_USER.Trim(), _
                                       C.FTP_PW.Trim(), C.FTP_MODE = 1)
            If f.FtpFileExists(template) = True Then
                f.FtpDelete(template)
            End If

            ' Any non-empty string returned by upload counts as failure.
            If f.upload(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "TESTFTP.txt"), template) <> "" Then Exit Function
            If f.FtpFileExists(template) = True Then
                f.FtpDelete(template)
            End If
            IS_FTP_WRITE_Dienst = True
        Catch ex As Exception
            ' An exception from connecting, uploading or deleting yields False.
            IS_FTP_WRITE_Dienst = False
        End Try

    End Function

End Module
