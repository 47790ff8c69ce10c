// Stand-in for SQL Server's virtual device interface (vdi.h): the client's virtual device set and device,
// and the server's end of it (ServerDevice), which the SQL Server stand-in opens in its own process.
// They meet on this machine: the set listens on a 127.0.0.1 port that it registers in the file
// <temp>/vdi/<set name>; the server connects there, sends read, write and flush commands and waits for
// each one's completion. Closing either end closes the set for the other.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace Vdi
{
    public static class VdiError
    {
        public const int NOERROR = 0;
        public const int VD_E_TIMEOUT = unchecked((int)0x80770003);
        public const int VD_E_CLOSE = unchecked((int)0x80770004);
        // Completion codes (Win32 error codes).
        public const int ERROR_SUCCESS = 0;
        public const int ERROR_HANDLE_EOF = 38;
        public const int INFINITE = -1;
    }

    public enum VDC
    {
        Read = 1,
        Write = 2,
        Flush = 12
    }

    public class VDConfig
    {
        public int DeviceCount;
    }

    public class VDC_Command
    {
        public VDC CommandCode;
        public int Size;
        public long Position;
        public byte[] Buffer;
    }

    public class ClientVirtualDeviceSet
    {
        TcpListener _listener;
        Socket _socket;
        string _file;
        VDConfig _config;

        internal static string RegistrationFile(string name)
        {
            return Path.Combine(Path.Combine(Path.GetTempPath(), "vdi"), name);
        }

        public int Create(string name, VDConfig config)
        {
            _config = config;
            _listener = new TcpListener(IPAddress.Loopback, 0);
            _listener.Start();
            _file = RegistrationFile(name);
            Directory.CreateDirectory(Path.GetDirectoryName(_file));
            File.WriteAllText(_file, ((IPEndPoint)_listener.LocalEndpoint).Port.ToString());
            return VdiError.NOERROR;
        }

        // Waits until the server opens the set.
        public int GetConfiguration(int timeout, out VDConfig config)
        {
            config = _config;
            if (!_listener.Server.Poll(timeout < 0 ? -1 : timeout * 1000, SelectMode.SelectRead))
                return VdiError.VD_E_TIMEOUT;
            _socket = _listener.AcceptSocket();
            _socket.NoDelay = true;
            return VdiError.NOERROR;
        }

        /// <summary>
        /// The name is ignored and every device shares the set's one socket, unlike the real
        /// interface, where each named device is separate and an unknown name fails.
        /// </summary>
        public int OpenDevice(string name, out ClientVirtualDevice device)
        {
            device = new ClientVirtualDevice(_socket);
            return VdiError.NOERROR;
        }

        public void Close()
        {
            if (_socket != null)
                _socket.Close();
            _listener.Stop();
            File.Delete(_file);
        }
    }

    public class ClientVirtualDevice
    {
        readonly Socket _socket;
        readonly BinaryReader _in;
        readonly BinaryWriter _out;

        internal ClientVirtualDevice(Socket socket)
        {
            _socket = socket;
            _in = new BinaryReader(new NetworkStream(socket));
            _out = new BinaryWriter(new BufferedStream(new NetworkStream(socket)));
        }

        // Hands out the server's next command; VD_E_CLOSE once the server has closed the set.
        public int GetCommand(int timeout, out VDC_Command cmd)
        {
            cmd = null;
            try
            {
                if (timeout >= 0 && !_socket.Poll(timeout * 1000, SelectMode.SelectRead))
                    return VdiError.VD_E_TIMEOUT;
                var c = new VDC_Command();
                c.CommandCode = (VDC)_in.ReadByte();
                c.Size = _in.ReadInt32();
                c.Position = _in.ReadInt64();
                c.Buffer = c.CommandCode == VDC.Write ? _in.ReadBytes(c.Size) : new byte[c.Size];
                if (c.Buffer.Length < c.Size)
                    return VdiError.VD_E_CLOSE;
                cmd = c;
                return VdiError.NOERROR;
            }
            catch (IOException)
            {
                return VdiError.VD_E_CLOSE;
            }
            catch (ObjectDisposedException)
            {
                return VdiError.VD_E_CLOSE;
            }
        }

        /// <summary>
        /// The position argument is never sent, so the server end sees only the completion code,
        /// the byte count and, for a read, the data.
        /// </summary>
        public int CompleteCommand(VDC_Command cmd, int completionCode, int bytesTransferred, long position)
        {
            try
            {
                _out.Write(completionCode);
                _out.Write(bytesTransferred);
                if (cmd.CommandCode == VDC.Read)
                    _out.Write(cmd.Buffer, 0, bytesTransferred);
                _out.Flush();
                return VdiError.NOERROR;
            }
            catch (IOException)
            {
                return VdiError.VD_E_CLOSE;
            }
        }
    }

    // The server's end: a stream whose Write, Read and Flush become the client's write, read and flush commands.
    public static class ServerDevice
    {
        public static Stream Open(string name)
        {
            int port = int.Parse(File.ReadAllText(ClientVirtualDeviceSet.RegistrationFile(name)));
            var client = new TcpClient();
            client.NoDelay = true;
            client.Connect(IPAddress.Loopback, port);
            return new DeviceStream(client);
        }

        class DeviceStream : Stream
        {
            readonly TcpClient _client;
            readonly BinaryReader _in;
            readonly BinaryWriter _out;
            long _position;

            public DeviceStream(TcpClient client)
            {
                _client = client;
                _in = new BinaryReader(client.GetStream());
                _out = new BinaryWriter(new BufferedStream(client.GetStream()));
            }

            int Issue(VDC code, byte[] buffer, int offset, int count)
            {
                _out.Write((byte)code);
                _out.Write(count);
                _out.Write(_position);
                if (code == VDC.Write)
                    _out.Write(buffer, offset, count);
                _out.Flush();
                int completion = _in.ReadInt32();
                int done = _in.ReadInt32();
                if (code == VDC.Read)
                {
                    for (int n = 0, r; n < done; n += r)
                        if ((r = _in.Read(buffer, offset + n, done - n)) == 0)
                            throw new EndOfStreamException();
                }
                if (completion != VdiError.ERROR_SUCCESS && completion != VdiError.ERROR_HANDLE_EOF)
                    throw new IOException("Virtual device command " + code + " failed with code " + completion + ".");
                _position += done;
                return done;
            }

            public override void Write(byte[] buffer, int offset, int count) { Issue(VDC.Write, buffer, offset, count); }
            public override int Read(byte[] buffer, int offset, int count) { return Issue(VDC.Read, buffer, offset, count); }
            public override void Flush() { Issue(VDC.Flush, null, 0, 0); }

            protected override void Dispose(bool disposing)
            {
                if (disposing)
                    _client.Close();
                base.Dispose(disposing);
            }

            public override bool CanRead { get { return true; } }
            public override bool CanWrite { get { return true; } }
            public override bool CanSeek { get { return false; } }
            public override long Length { get { throw new NotSupportedException(); } }
            public override long Position { get { return _position; } set { throw new NotSupportedException(); } }
            public override long Seek(long offset, SeekOrigin origin) { throw new NotSupportedException(); }
            public override void SetLength(long value) { throw new NotSupportedException(); }
        }
    }
}
