using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using Xunit;

public class RemotedbaveTests
{
    // Runs REMOTEDBAVE with its twelve arguments against the stand-in and the peer on port; returns its exit code.
    static int Run(string db, int port, string operation, string password, long size)
    {
        string exe = Path.Combine(Path.GetDirectoryName(typeof(RemotedbaveTests).Assembly.Location), "REMOTEDBAVE.exe");
        // Each argument is wrapped in quotes so that the empty one still counts. The size is 0 for
        // a backup, and for a restore it is the byte count the peer will send.
        string[] args = { StandIn.Login, "127.0.0.1", port.ToString(), db, "{" + System.Guid.NewGuid() + "}", "", operation, "1", "1", "1", StandIn.Encrypt(password), size.ToString() };
        using (Process p = Process.Start(exe, string.Join(" ", args.Select(a => "\"" + a + "\""))))
        {
            // If the process has not ended after 60 seconds, WaitForExit returns false and the
            // test fails instead of hanging.
            Assert.True(p.WaitForExit(60000));
            return p.ExitCode;
        }
    }

    [Fact]
    public async Task BacksUpToTheTcpPeerAndRestoresFromIt()
    {
        string db = StandIn.NewDatabase();
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        int port = ((IPEndPoint)listener.LocalEndpoint).Port;
        var backup = new MemoryStream();
        // The accept runs on a worker thread started before the process, so the listener is
        // already waiting when REMOTEDBAVE connects; the copy ends when the process closes the
        // connection.
        Task received = Task.Run(() =>
        {
            using (TcpClient c = listener.AcceptTcpClient())
                c.GetStream().CopyTo(backup);
        });

        Assert.Equal(0, Run(db, port, "0", StandIn.Password, 0));
        await received;
        Assert.NotEqual(0, backup.Length);
        StandIn.Scalar("UPDATE [" + db + "].dbo.T SET v = 2");
        Task sent = Task.Run(() =>
        {
            using (TcpClient c = listener.AcceptTcpClient())
                c.GetStream().Write(backup.ToArray(), 0, (int)backup.Length);
        });

        Assert.Equal(0, Run(db, port, "1", StandIn.Password, backup.Length));
        await sent;
        listener.Stop();
        // Reading 1 shows that the restore replaced the data, since the UPDATE to 2 was made after
        // the backup was taken.
        Assert.Equal(1, StandIn.Scalar("SELECT v FROM [" + db + "].dbo.T"));
    }

    [Fact]
    public void AWrongPasswordEndsWithExitCode100()
    {
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();

        // The listener only gives the run a live port; nothing accepts on it.
        Assert.Equal(100, Run("master", ((IPEndPoint)listener.LocalEndpoint).Port, "0", "wrong" + StandIn.Password, 0));
        listener.Stop();
    }
}
