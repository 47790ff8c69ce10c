// Stand-in for Microsoft SQL Server: the TDS 7.4 wire format (packets, PRELOGIN, LOGIN7, RPC
// parameters, result tokens) as far as the program's SqlClient calls need it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlStandIn
{
    /// <summary>Reads and writes whole TDS messages (one or more packets) on a socket stream.</summary>
    class TdsStream
    {
        readonly Stream s;
        public int PacketSize = 4096;
        public TdsStream(Stream s) { this.s = s; }

        /// <summary>Reads one message; returns its packet type, or -1 at end of stream. Status of the first packet goes to status.</summary>
        public int Read(out byte[] payload, out int status)
        {
            var ms = new MemoryStream();
            int type = -1; status = 0;
            var h = new byte[8];
            while (true)
            {
                if (!ReadFull(h, 8)) { payload = null; return -1; }
                if (type < 0) { type = h[0]; status = h[1]; }
                int len = (h[2] << 8) | h[3];
                var body = new byte[len - 8];
                if (!ReadFull(body, body.Length)) { payload = null; return -1; }
                ms.Write(body, 0, body.Length);
                if ((h[1] & 1) != 0) break;
            }
            payload = ms.ToArray();
            return type;
        }

        bool ReadFull(byte[] b, int n)
        {
            int o = 0;
            while (o < n) { int r = s.Read(b, o, n - o); if (r <= 0) return false; o += r; }
            return true;
        }

        public void Write(byte type, byte[] data)
        {
            int max = PacketSize - 8, o = 0; byte id = 1;
            do
            {
                int n = Math.Min(max, data.Length - o);
                var p = new byte[n + 8];
                p[0] = type; p[1] = (byte)(o + n >= data.Length ? 1 : 0);
                // Bytes 4 and 5 of the header (the SPID) and byte 7 stay zero. SQL Server puts the
                // session id of the connection in the SPID bytes.
                p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8); p[6] = id++;
                Buffer.BlockCopy(data, o, p, 8, n);
                s.Write(p, 0, p.Length);
                o += n;
            } while (o < data.Length);
            s.Flush();
        }
    }

    /// <summary>A column of a result set: name and SQL type (int, bigint, float, bit, nvarchar, datetime, uniqueidentifier).</summary>
    class Col
    {
        public string Name, Type;
        public Col(string name, string type) { Name = name; Type = type; }
    }

    /// <summary>A result set as the engine hands it to the token writer.</summary>
    class ResultSet
    {
        public List<Col> Cols = new List<Col>();
        public List<object[]> Rows = new List<object[]>();
    }

    /// <summary>Builds the token stream of one reply.</summary>
    class TokenWriter
    {
        public readonly MemoryStream Ms = new MemoryStream();
        readonly BinaryWriter w;
        public string ServerName = "";
        public bool InProc;
        public bool HadError;
        public TokenWriter() { w = new BinaryWriter(Ms, Encoding.Unicode); }

        void BVarChar(string v) { v = v ?? ""; w.Write((byte)v.Length); w.Write(Encoding.Unicode.GetBytes(v)); }
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        public void EnvChange(byte type, string newValue, string oldValue)
        {
            var b = new MemoryStream(); var bw = new BinaryWriter(b);
            bw.Write(type);
            bw.Write((byte)newValue.Length); bw.Write(Encoding.Unicode.GetBytes(newValue));
            bw.Write((byte)oldValue.Length); bw.Write(Encoding.Unicode.GetBytes(oldValue));
            w.Write((byte)0xE3); w.Write((ushort)b.Length); w.Write(b.ToArray());
        }

        public void EnvCollation()
        {
            w.Write((byte)0xE3); w.Write((ushort)8); w.Write((byte)7);
            w.Write((byte)5); w.Write(Collation); w.Write((byte)0);
        }

        public void EnvResetAck() { w.Write((byte)0xE3); w.Write((ushort)3); w.Write((byte)18); w.Write((byte)0); w.Write((byte)0); }

        /// <summary>An INFO (severity up to 10) or ERROR token; SqlClient turns errors into a SqlException.</summary>
        public void Message(int number, byte state, byte severity, string text)
        {
            var b = new MemoryStream(); var bw = new BinaryWriter(b);
            bw.Write(number); bw.Write(state); bw.Write(severity);
            bw.Write((ushort)text.Length); bw.Write(Encoding.Unicode.GetBytes(text));
            bw.Write((byte)ServerName.Length); bw.Write(Encoding.Unicode.GetBytes(ServerName));
            // The procedure name is always empty and the line number always 1. SQL Server reports
            // the procedure and the batch line that raised the message.
            bw.Write((byte)0); bw.Write(1);
            w.Write((byte)(severity > 10 ? 0xAA : 0xAB)); w.Write((ushort)b.Length); w.Write(b.ToArray());
            if (severity > 10) HadError = true;
        }

        public void LoginAck(string progName, byte major, byte minor, ushort build)
        {
            var b = new MemoryStream(); var bw = new BinaryWriter(b);
            bw.Write((byte)1); bw.Write(new byte[] { 0x74, 0, 0, 4 });
            bw.Write((byte)progName.Length); bw.Write(Encoding.Unicode.GetBytes(progName));
            bw.Write(major); bw.Write(minor); bw.Write((byte)(build >> 8)); bw.Write((byte)build);
            w.Write((byte)0xAD); w.Write((ushort)b.Length); w.Write(b.ToArray());
        }

        /// <summary>DONE (DONEINPROC inside an RPC) ending a statement; count &lt; 0 sends no row count; cmd C1 select, C3 insert, C4 delete, C5 update.</summary>
        public void Done(long count, bool more, ushort cmd = 0xC1) => DoneToken((byte)(InProc ? 0xFF : 0xFD), count, more, cmd);

        /// <summary>DONEPROC ending an RPC.</summary>
        public void DoneProc() => DoneToken(0xFE, -1, false, 0xE0);

        void DoneToken(byte token, long count, bool more, ushort cmd)
        {
            ushort st = (ushort)((more ? 1 : 0) | (count >= 0 ? 0x10 : 0) | (HadError ? 2 : 0));
            w.Write(token); w.Write(st); w.Write(cmd); w.Write(count < 0 ? 0L : count);
            HadError = false;
        }

        public void ReturnStatus(int v) { w.Write((byte)0x79); w.Write(v); }

        public void Table(ResultSet rs)
        {
            // nvarchar columns holding a value over 4000 characters go out as nvarchar(max).
            var max = new bool[rs.Cols.Count];
            for (int i = 0; i < rs.Cols.Count; i++)
                if (rs.Cols[i].Type == "nvarchar")
                    foreach (var r in rs.Rows) if (r[i] != null && Convert.ToString(r[i]).Length > 4000) max[i] = true;
            w.Write((byte)0x81); w.Write((ushort)rs.Cols.Count);
            for (int i = 0; i < rs.Cols.Count; i++)
            {
                var c = rs.Cols[i];
                // Every column is announced as nullable, whatever the table declares. SQL Server
                // sends the column's real nullability.
                w.Write(0); w.Write((ushort)0x0009); // user type; nullable, updateable unknown
                switch (c.Type)
                {
                    case "int": w.Write((byte)0x26); w.Write((byte)4); break;
                    case "bigint": w.Write((byte)0x26); w.Write((byte)8); break;
                    case "float": w.Write((byte)0x6D); w.Write((byte)8); break;
                    case "bit": w.Write((byte)0x68); w.Write((byte)1); break;
                    case "datetime": w.Write((byte)0x6F); w.Write((byte)8); break;
                    case "uniqueidentifier": w.Write((byte)0x24); w.Write((byte)16); break;
                    // Every nvarchar column is announced with a length of 8000 bytes, or as
                    // nvarchar(max) when a value is longer. The declared length is ignored, while
                    // SQL Server sends the declared length.
                    default: w.Write((byte)0xE7); w.Write((ushort)(max[i] ? 0xFFFF : 8000)); w.Write(Collation); break;
                }
                BVarChar(c.Name);
            }
            foreach (var r in rs.Rows)
            {
                w.Write((byte)0xD1);
                for (int i = 0; i < rs.Cols.Count; i++) Value(rs.Cols[i].Type, r[i], max[i]);
            }
        }

        void Value(string type, object v, bool max)
        {
            switch (type)
            {
                case "int": if (v == null) w.Write((byte)0); else { w.Write((byte)4); w.Write(Convert.ToInt32(v)); } break;
                case "bigint": if (v == null) w.Write((byte)0); else { w.Write((byte)8); w.Write(Convert.ToInt64(v)); } break;
                case "float": if (v == null) w.Write((byte)0); else { w.Write((byte)8); w.Write(Convert.ToDouble(v)); } break;
                case "bit": if (v == null) w.Write((byte)0); else { w.Write((byte)1); w.Write((byte)(Convert.ToBoolean(v) ? 1 : 0)); } break;
                case "uniqueidentifier": if (v == null) w.Write((byte)0); else { w.Write((byte)16); w.Write(((Guid)v).ToByteArray()); } break;
                case "datetime":
                    if (v == null) { w.Write((byte)0); break; }
                    var d = (DateTime)v; var day0 = new DateTime(1900, 1, 1);
                    w.Write((byte)8); w.Write((int)(d.Date - day0).TotalDays);
                    w.Write((int)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)); break;
                default:
                    var bytes = v == null ? null : Encoding.Unicode.GetBytes(Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture));
                    if (max)
                    {
                        if (bytes == null) { w.Write(ulong.MaxValue); break; }
                        w.Write((ulong)bytes.Length);
                        if (bytes.Length > 0) { w.Write(bytes.Length); w.Write(bytes); }
                        w.Write(0);
                    }
                    else if (bytes == null) w.Write((ushort)0xFFFF);
                    else { w.Write((ushort)bytes.Length); w.Write(bytes); }
                    break;
            }
        }
    }

    /// <summary>Reads the fields of PRELOGIN, LOGIN7, SQL batch and RPC messages.</summary>
    static class TdsRead
    {
        /// <summary>
        /// The ENCRYPTION option always says not supported, so a client that requires encryption
        /// ends the connection. A real SQL Server can offer encryption instead.
        /// </summary>
        public static byte[] PreLoginReply()
        {
            // VERSION, ENCRYPTION = not supported, INSTOPT, THREADID, MARS = off
            var opts = new List<byte[]> { new byte[] { 11, 0, 0x1B, 0x59, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            var ms = new MemoryStream();
            int off = opts.Count * 5 + 1;
            for (int i = 0; i < opts.Count; i++)
            {
                ms.WriteByte((byte)i); ms.WriteByte((byte)(off >> 8)); ms.WriteByte((byte)off);
                ms.WriteByte((byte)(opts[i].Length >> 8)); ms.WriteByte((byte)opts[i].Length);
                off += opts[i].Length;
            }
            ms.WriteByte(0xFF);
            foreach (var o in opts) ms.Write(o, 0, o.Length);
            return ms.ToArray();
        }

        /// <summary>The client's ENCRYPTION choice in PRELOGIN (0 off, 1 on, 2 not supported, 3 required).</summary>
        public static int PreLoginEncryption(byte[] p)
        {
            for (int i = 0; i + 4 < p.Length && p[i] != 0xFF; i += 5)
                if (p[i] == 1) return p[(p[i + 1] << 8) | p[i + 2]];
            return 2;
        }

        static string Field(byte[] p, int at)
        {
            int off = BitConverter.ToUInt16(p, at), len = BitConverter.ToUInt16(p, at + 2);
            return Encoding.Unicode.GetString(p, off, len * 2);
        }

        public static void Login7(byte[] p, out string user, out string password, out string database, out int packetSize)
        {
            packetSize = BitConverter.ToInt32(p, 8);
            user = Field(p, 40);
            database = Field(p, 68);
            int off = BitConverter.ToUInt16(p, 44), len = BitConverter.ToUInt16(p, 46) * 2;
            var b = new byte[len];
            for (int i = 0; i < len; i++)
            {
                int x = p[off + i] ^ 0xA5;
                b[i] = (byte)(((x & 0x0F) << 4) | (x >> 4));
            }
            password = Encoding.Unicode.GetString(b);
        }

        static int SkipHeaders(byte[] p) => p.Length >= 4 ? BitConverter.ToInt32(p, 0) : 0;

        public static string Batch(byte[] p)
        {
            int o = SkipHeaders(p);
            return Encoding.Unicode.GetString(p, o, p.Length - o);
        }

        /// <summary>Reads an RPC request: procedure name (sp_executesql for id 10) and its parameters in order.</summary>
        public static string Rpc(byte[] p, List<KeyValuePair<string, object>> pars)
        {
            var r = new BinaryReader(new MemoryStream(p), Encoding.Unicode);
            r.BaseStream.Position = SkipHeaders(p);
            int nl = r.ReadUInt16();
            string proc;
            if (nl == 0xFFFF)
            {
                int id = r.ReadUInt16();
                proc = id == 10 ? "sp_executesql" : id == 12 ? "sp_prepexec" : "proc#" + id;
            }
            else proc = Encoding.Unicode.GetString(r.ReadBytes(nl * 2));
            r.ReadUInt16(); // option flags
            while (r.BaseStream.Position < p.Length)
            {
                byte first = r.ReadByte();
                if (first == 0x80 || first == 0xFF) break; // a second RPC in the batch is not read
                string name = Encoding.Unicode.GetString(r.ReadBytes(first * 2));
                // The status byte, which among other things marks output parameters, is dropped.
                // No output value is read or tracked from it.
                r.ReadByte(); // status
                pars.Add(new KeyValuePair<string, object>(name, ParamValue(r)));
            }
            return proc;
        }

        static object ParamValue(BinaryReader r)
        {
            byte t = r.ReadByte();
            switch (t)
            {
                case 0xE7: case 0xA7: case 0xEF: case 0xAF:
                    {
                        int max = r.ReadUInt16(); r.ReadBytes(5);
                        // varchar and text values are always decoded as code page 1252, and the
                        // collation bytes are skipped. SQL Server uses the code page of the
                        // collation the client sent.
                        var enc = t == 0xE7 || t == 0xEF ? Encoding.Unicode : Encoding.GetEncoding(1252);
                        if (max == 0xFFFF) { var b = Plp(r); return b == null ? null : enc.GetString(b); }
                        int len = r.ReadUInt16();
                        return len == 0xFFFF ? null : enc.GetString(r.ReadBytes(len));
                    }
                case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x24:
                    {
                        r.ReadByte();
                        int len = r.ReadByte();
                        if (len == 0) return null;
                        var b = r.ReadBytes(len);
                        if (t == 0x68) return b[0] != 0;
                        if (t == 0x24) return new Guid(b);
                        if (t == 0x6D) return len == 4 ? BitConverter.ToSingle(b, 0) : BitConverter.ToDouble(b, 0);
                        if (t == 0x6F)
                        {
                            if (len == 4) return new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2));
                            return new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToInt32(b, 4) / 0.3);
                        }
                        switch (len) { case 1: return (int)b[0]; case 2: return (int)BitConverter.ToInt16(b, 0); case 4: return BitConverter.ToInt32(b, 0); default: return BitConverter.ToInt64(b, 0); }
                    }
                case 0xA5: case 0xAD:
                    {
                        int max = r.ReadUInt16();
                        if (max == 0xFFFF) return Plp(r);
                        int len = r.ReadUInt16();
                        return len == 0xFFFF ? null : r.ReadBytes(len);
                    }
                default:
                    // Other types, such as decimal, date, time, datetime2 and datetimeoffset, end
                    // the request with this exception. SQL Server accepts them as parameters.
                    throw new NotSupportedException("parameter type 0x" + t.ToString("X2") + " is not supported by the stand-in");
            }
        }

        /// <summary>A (max) value sent in chunks; null for NULL.</summary>
        static byte[] Plp(BinaryReader r)
        {
            if (r.ReadUInt64() == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            for (int n; (n = r.ReadInt32()) != 0;) { var c = r.ReadBytes(n); ms.Write(c, 0, c.Length); }
            return ms.ToArray();
        }
    }
}
