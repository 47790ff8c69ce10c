Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' A server slot marked remote: M_RemoteBackup's listener and dbo.IMPLEMENTVDI on the SQL Server
''' stand-in, which starts the REMOTEDBAVE that tests/run.sh installs in DBS_DD of its data folder.
''' </summary>
Public Class RemoteBackupTests

    <Fact>
    Public Sub RemoteBackupAndRestoreRoundTripTheDatabase()
        Dim Work As String = Fresh()
        Dim Db As String = NewDatabase(1, 2)
        Dim Free As New TcpListener(IPAddress.Loopback, 0)
        Free.Start()
        DbOpt("IsRemote", "1") : DbOpt("HOSTIP", "127.0.0.1") : DbOpt("SPORT", CType(Free.LocalEndpoint, IPEndPoint).Port.ToString())
        Free.Stop()
        READCONN()
        Dim File As String = Path.Combine(Work, Db & ".bak")

        Assert.Equal("", Remote_Backup(File, Db, GETCONN(), 1, Guid.NewGuid().ToString("B")))
        Sql("INSERT INTO [" & Db & "].dbo.T VALUES (3)")
        Assert.Equal("", Remote_Restore(File, Db, GETCONN(), 1, Guid.NewGuid().ToString("B")))
        Assert.Equal("1,2", Rows(Db))
    End Sub

End Class
