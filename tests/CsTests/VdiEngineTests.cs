using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using VdiDotNet;
using Xunit;

public class VdiEngineTests
{
    static VdiEngine Engine()
    {
        var engine = new VdiEngine();
        engine.VDINAME = "{" + Guid.NewGuid() + "}";
        // The connection is handed over unopened, and the last test expects it closed after
        // commands.
        engine.CON = new SqlConnection(StandIn.Login + ";Password=" + StandIn.Password);
        return engine;
    }

    [Fact]
    public void BacksUpIntoTheStreamAndRestoresFromIt()
    {
        string db = StandIn.NewDatabase();
        VdiEngine engine = Engine();
        var commands = new List<string>();
        var messages = new List<string>();
        engine.CommandIssued += (s, e) => commands.Add(e.Command);
        engine.InfoMessageReceived += (s, e) => messages.Add(e.Message);
        var backup = new MemoryStream();

        engine.ExecuteCommand("BACKUP DATABASE [" + db + "] TO VIRTUAL_DEVICE=N'{0}'", backup);

        Assert.Equal(new[] { "BACKUP DATABASE [" + db + "] TO VIRTUAL_DEVICE=N'" + engine.VDINAME + "'" }, commands);
        Assert.NotEmpty(messages);
        // Changing v after the backup lets the restore prove itself by bringing v back to 1.
        StandIn.Scalar("UPDATE [" + db + "].dbo.T SET v = 2");

        // A second engine reads a fresh copy of the bytes, so the first stream's position plays no
        // part.
        Engine().ExecuteCommand("RESTORE DATABASE [" + db + "] FROM VIRTUAL_DEVICE=N'{0}'", new MemoryStream(backup.ToArray()));

        Assert.Equal(1, StandIn.Scalar("SELECT v FROM [" + db + "].dbo.T"));
    }

    [Fact]
    public void ARestoreTheServerRejectsEndsInSqlException()
    {
        string db = StandIn.NewDatabase();

        // 100000 zero bytes are no valid backup, so the server's refusal must surface as
        // SqlException.
        Assert.Throws<SqlException>(() => Engine().ExecuteCommand("RESTORE DATABASE [" + db + "] FROM VIRTUAL_DEVICE=N'{0}'", new MemoryStream(new byte[100000])));
    }

    [Fact]
    public void OneEngineRunsOneCommandAfterAnother()
    {
        string db = StandIn.NewDatabase();
        VdiEngine engine = Engine();
        var messages = new List<string>();
        engine.InfoMessageReceived += (s, e) => messages.Add(e.Message);
        engine.ExecuteCommand("BACKUP DATABASE [" + db + "] TO VIRTUAL_DEVICE=N'{0}'", new MemoryStream());
        int first = messages.Count;

        engine.ExecuteCommand("BACKUP DATABASE [" + db + "] TO VIRTUAL_DEVICE=N'{0}'", new MemoryStream());

        Assert.Equal(ConnectionState.Closed, engine.CON.State);
        // Matching message counts show the reused engine ran the second backup fully.
        Assert.Equal(2 * first, messages.Count);
    }
}
