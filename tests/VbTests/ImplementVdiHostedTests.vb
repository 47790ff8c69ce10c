Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets

''' <summary>dbo.IMPLEMENTVDI as the SQL Server stand-in hosts it, with the REMOTEDBAVE that tests/run.sh installs in DBS_DD of its data folder.</summary>
Public Class ImplementVdiHostedTests

    <Fact>
    Public Sub ReturnsTheExitCodeOfAProgramWhoseLoginFails()
        Dim Peer As New TcpListener(IPAddress.Loopback, 0)
        Peer.Start()
        Dim Login As String = "Data Source=127.0.0.1," & Env("SQLSTANDIN_PORT") & ";User ID=" & Env("SQLSTANDIN_USER")
        Dim Args As Object() = {Path.Combine(Env("SQLSTANDIN_DATA"), "DBS_DD", "REMOTEDBAVE.exe"), Login, "127.0.0.1", CType(Peer.LocalEndpoint, IPEndPoint).Port.ToString(),
                                "master", Guid.NewGuid().ToString("B"), "", "0", "1", "1", "0", SolneRel.AES.Encrypt_String("wrong" & Env("SQLSTANDIN_PASSWORD")), "0"}
        Using C As New SqlConnection(Login & ";Password=" & Env("SQLSTANDIN_PASSWORD"))
            C.Open()
            Dim Cmd As New SqlCommand("SELECT dbo.IMPLEMENTVDI(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,@p12)", C)
            For i As Integer = 0 To 12
                Cmd.Parameters.AddWithValue("@p" & i, Args(i))
            Next

            Assert.Equal(100, Cmd.ExecuteScalar())
        End Using
        Peer.Stop()
    End Sub

End Class
