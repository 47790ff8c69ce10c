using System;
using System.Data;
using System.Data.SqlClient;
using System.Threading;
using Vdi;
namespace VdiDotNet
{
public class InfoMessageEventArgs : EventArgs, IDisposable
{
string _Message;
public string Message
{
	get
	{
		return _Message;
	}
}
public InfoMessageEventArgs(string message) : base()
{
// Null becomes empty, so Message is never null.
if (string.IsNullOrEmpty(message))
{
	message = string.Empty;
}
else if (message.StartsWith("[Microsoft][ODBC SQL Server Driver][SQL Server]"))
{
	// Replace strips every occurrence of the prefix; messages not starting with it stay unchanged.
	message = message.Replace("[Microsoft][ODBC SQL Server Driver][SQL Server]", string.Empty);
}
_Message = message;
}
private void ReleaseResources()
{
}
protected virtual void Dispose(bool disposing)
{
if (disposing)
{
	ReleaseResources();
}
}
public void Dispose()
{
Dispose(true);
GC.SuppressFinalize(this);
}
}
public class CommandIssuedEventArgs : EventArgs, IDisposable
{
string _Command;
public string Command
{
	get
	{
		return _Command;
	}
}
public CommandIssuedEventArgs(string message) : base()
{
_Command = message;
}
private void ReleaseResources()
{
}
protected virtual void Dispose(bool disposing)
{
if (disposing)
{
	ReleaseResources();
}
}
public void Dispose()
{
Dispose(true);
GC.SuppressFinalize(this);
}
}
public class VdiEngine
{
SqlConnection _CON;
public SqlConnection CON
{
	get
	{
		return _CON;
	}
	set
	{
		_CON = value;
	}
}
string _VDINAME;
public string VDINAME
{
	get
	{
		return _VDINAME;
	}
	set
	{
		_VDINAME = value;
	}
}

#region EventHandler
public event EventHandler<InfoMessageEventArgs> InfoMessageReceived;
protected void raise_InfoMessageReceived(object value0, InfoMessageEventArgs value1)
{
// The local copy keeps a listener that unsubscribes after the null check from causing a null call.
EventHandler<InfoMessageEventArgs> evt = InfoMessageReceived;
if (evt != null)
	evt(value0, value1);
}
#endregion

#region EventHandler
public event EventHandler<CommandIssuedEventArgs> CommandIssued;
protected void raise_CommandIssued(object value0, CommandIssuedEventArgs value1)
{
EventHandler<CommandIssuedEventArgs> evt = CommandIssued;
if (evt != null)
	evt(value0, value1);
}
#endregion

private void SqlServerConnection_InfoMessage(object sender, SqlInfoMessageEventArgs e)
{
raise_InfoMessageReceived(this, new InfoMessageEventArgs(e.Message));
}
private void ThreadFunc(object data)
{
SqlConnection SqlCon = _CON;
SqlCon.InfoMessage += new SqlInfoMessageEventHandler(SqlServerConnection_InfoMessage);
SqlCommand cmd = new SqlCommand(data.ToString(), SqlCon);
cmd.CommandType = global::System.Data.CommandType.Text;
// Zero removes the time limit, so a long backup or restore is never cut off by the client.
cmd.CommandTimeout = 0;
// Listeners hear of the command before Open, even if opening or running it then fails.
raise_CommandIssued(this, new VdiDotNet.CommandIssuedEventArgs(data.ToString()));
// The connection is closed and the handler taken off again at the end, so the engine can run its next command.
try
{
SqlCon.Open();
cmd.ExecuteNonQuery();
}
finally
{
cmd.Dispose();
SqlCon.Close();
SqlCon.InfoMessage -= new SqlInfoMessageEventHandler(SqlServerConnection_InfoMessage);
}
}
// Runs the command (its {0} becomes the device name) on the virtual device set VDINAME and serves the device's
// commands from and to the stream until the command ends; an SQL error reaches the caller as SqlException.
public void ExecuteCommand(string command, System.IO.Stream stream)
{
Exception error = null;
ClientVirtualDeviceSet vds = new ClientVirtualDeviceSet();
VDConfig config = new VDConfig();
config.DeviceCount = 1;
vds.Create(_VDINAME, config);
Thread th = new Thread(delegate (object data)
{
	try
	{
		ThreadFunc(data);
	}
	catch (Exception ex)
	{
		error = ex;
	}
});
th.IsBackground = true;
try
{
	th.Start(String.Format(command, _VDINAME));
	// The server opens the set while the command runs; a command that fails before ends the wait.
	int hr;
	while ((hr = vds.GetConfiguration(1000, out config)) == VdiError.VD_E_TIMEOUT && th.IsAlive)
	{
	}
	if (hr == VdiError.NOERROR)
	{
		ClientVirtualDevice vd;
		VDC_Command cmd;
		vds.OpenDevice(_VDINAME, out vd);
		while (vd.GetCommand(VdiError.INFINITE, out cmd) == VdiError.NOERROR)
		{
			int code = VdiError.ERROR_SUCCESS;
			int done = 0;
			switch (cmd.CommandCode)
			{
				case VDC.Read:
					int n;
					while (done < cmd.Size && (n = stream.Read(cmd.Buffer, done, cmd.Size - done)) > 0)
						done += n;
					if (done < cmd.Size)
						code = VdiError.ERROR_HANDLE_EOF;
					break;
				case VDC.Write:
					stream.Write(cmd.Buffer, 0, cmd.Size);
					done = cmd.Size;
					break;
				case VDC.Flush:
					stream.Flush();
					break;
			}
			vd.CompleteCommand(cmd, code, done, 0);
		}
	}
	th.Join();
}
finally
{
	vds.Close();
}
if (error != null)
	throw error;
}
public VdiEngine()
{
}
}
}
