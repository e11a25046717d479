// A stand-in for SQL Server for this project's tests and runs: the TDS side (pre-login, login,
// SQL batches, RPC calls, transaction manager requests, result sets and return values).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    // A column or parameter type as TDS writes it.
    class Col
    {
        public string Name = ""; public byte Type; public int Len; public byte Prec, Scale;
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        public bool IsPlp => Len == 0xFFFF && (Type == 0xE7 || Type == 0xA7 || Type == 0xA5 || Type == 0xAD || Type == 0xEF || Type == 0xAF);
        public bool HasCollation => Type == 0xE7 || Type == 0xA7 || Type == 0xEF || Type == 0xAF;
    }

    class RpcParam { public string Name; public bool Output; public Col Type; public object Value; }

    class SqlError : Exception
    {
        public int Number;
        public SqlError(int number, string message) : base(message) { Number = number; }
    }

    class TdsOut
    {
        public readonly MemoryStream Ms = new MemoryStream();
        readonly BinaryWriter w;
        public TdsOut() { w = new BinaryWriter(Ms); }
        static Encoding Ansi => Tds.Ansi;
        public void B(int v) => w.Write((byte)v);
        public void U16(int v) => w.Write((ushort)v);
        public void I32(int v) => w.Write(v);
        public void BVar(string s) { s = s ?? ""; B(s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }
        public void UsVar(string s) { s = s ?? ""; U16(s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }

        public void Env(int type, string nv, string ov)
        {
            var b = new TdsOut(); b.B(type); b.BVar(nv); b.BVar(ov);
            B(0xE3); U16((int)b.Ms.Length); w.Write(b.Ms.ToArray());
        }
        public void EnvBytes(int type, byte[] nv, byte[] ov)
        {
            B(0xE3); U16(3 + nv.Length + ov.Length); B(type); B(nv.Length); w.Write(nv); B(ov.Length); w.Write(ov);
        }
        public void Done(int token, int status, int cmd, long count) { B(token); U16(status); U16(cmd); w.Write(count); }
        public void Error(int number, string msg, string proc)
        {
            var b = new TdsOut(); b.I32(number); b.B(1); b.B(16); b.UsVar(msg); b.BVar("STANDIN"); b.BVar(proc ?? ""); b.I32(1);
            B(0xAA); U16((int)b.Ms.Length); w.Write(b.Ms.ToArray());
        }
        public void LoginAck()
        {
            var b = new TdsOut(); b.B(1); b.B(0x74); b.B(0); b.B(0); b.B(4); b.BVar("Microsoft SQL Server"); b.B(15); b.B(0); b.B(0x07); b.B(0xD0);
            B(0xAD); U16((int)b.Ms.Length); w.Write(b.Ms.ToArray());
        }
        public void ReturnStatus(int v) { B(0x79); I32(v); }
        public void ReturnValue(int ordinal, string name, Col c, object v)
        {
            B(0xAC); U16(ordinal); BVar(name); B(1); I32(0); U16(1); TypeInfo(c); Value(c, v);
        }
        public void ColMeta(List<Col> cols)
        {
            B(0x81); U16(cols.Count);
            foreach (var c in cols) { I32(0); U16(1); TypeInfo(c); BVar(c.Name); }
        }
        public void Row(List<Col> cols, object[] row)
        {
            B(0xD1);
            for (int i = 0; i < cols.Count; i++) Value(cols[i], row[i]);
        }

        public void TypeInfo(Col c)
        {
            B(c.Type);
            switch (c.Type)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x24: case 0x6E: B(c.Len); break;
                case 0x6A: case 0x6C: B(c.Len); B(c.Prec); B(c.Scale); break;
                case 0x28: break;
                case 0x29: case 0x2A: case 0x2B: B(c.Scale); break;
                default: U16(c.Len); if (c.HasCollation) w.Write(Col.Collation); break;
            }
        }

        public void Value(Col c, object v)
        {
            if (v == DBNull.Value) v = null;
            switch (c.Type)
            {
                case 0x26:
                    if (v == null) { B(0); return; }
                    long l = Tds.ToLong(v); B(c.Len);
                    if (c.Len == 1) B((byte)l); else if (c.Len == 2) w.Write((short)l); else if (c.Len == 4) w.Write((int)l); else w.Write(l);
                    return;
                case 0x68: if (v == null) B(0); else { B(1); B(Tds.ToLong(v) != 0 ? 1 : 0); } return;
                case 0x6D:
                    if (v == null) { B(0); return; }
                    B(c.Len); if (c.Len == 4) w.Write((float)Convert.ToDouble(v, CultureInfo.InvariantCulture)); else w.Write(Convert.ToDouble(v, CultureInfo.InvariantCulture));
                    return;
                case 0x6F:
                    if (v == null) { B(0); return; }
                    var d = Tds.ToDate(v); var day = (d.Date - new DateTime(1900, 1, 1)).Days;
                    if (c.Len == 4) { B(4); w.Write((ushort)day); w.Write((ushort)d.TimeOfDay.TotalMinutes); return; }
                    var ticks = (long)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3);
                    if (ticks >= 300L * 86400) { day++; ticks = 0; }
                    B(8); w.Write(day); w.Write((uint)ticks); return;
                case 0x6A: case 0x6C:
                    if (v == null) { B(0); return; }
                    var m = Math.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture), c.Scale);
                    B(17); B(m < 0 ? 0 : 1);
                    var mag = Math.Abs(m); for (int i = 0; i < c.Scale; i++) mag *= 10;
                    var bits = decimal.GetBits(decimal.Truncate(mag));
                    w.Write(bits[0]); w.Write(bits[1]); w.Write(bits[2]); w.Write(0); return;
                case 0x6E:
                    if (v == null) { B(0); return; }
                    var money = (long)(Convert.ToDecimal(v, CultureInfo.InvariantCulture) * 10000m); B(c.Len);
                    if (c.Len == 4) w.Write((int)money); else { w.Write((int)(money >> 32)); w.Write((uint)money); }
                    return;
                case 0x24: if (v == null) B(0); else { B(16); w.Write(new Guid(v.ToString()).ToByteArray()); } return;
            }
            byte[] data = null;
            if (v != null)
            {
                if (c.Type == 0xA5 || c.Type == 0xAD) data = v as byte[] ?? Encoding.UTF8.GetBytes(Tds.ToText(v));
                else
                {
                    var s = Tds.ToText(v);
                    if (c.Type == 0xEF || c.Type == 0xAF) s = s.PadRight(c.Len / (c.Type == 0xEF ? 2 : 1));
                    data = (c.Type == 0xE7 || c.Type == 0xEF ? Encoding.Unicode : Ansi).GetBytes(s);
                }
                if (c.Type == 0xAD && c.Len != 0xFFFF && data.Length < c.Len) Array.Resize(ref data, c.Len);
            }
            if (c.IsPlp)
            {
                if (data == null) { w.Write(ulong.MaxValue); return; }
                w.Write((ulong)data.Length); if (data.Length > 0) { w.Write(data.Length); w.Write(data); }
                w.Write(0); return;
            }
            if (data == null) { U16(0xFFFF); return; }
            U16(data.Length); w.Write(data);
        }
    }

    static class Tds
    {
        public static Encoding Ansi;
        static Tds() { try { Ansi = Encoding.GetEncoding(1252); } catch { Ansi = Encoding.GetEncoding(28591); } }
        public static long ToLong(object v) => v is bool b ? (b ? 1 : 0) : v is string s ? (s.Equals("true", StringComparison.OrdinalIgnoreCase) ? 1 : s.Equals("false", StringComparison.OrdinalIgnoreCase) ? 0 : (long)double.Parse(s, CultureInfo.InvariantCulture)) : Convert.ToInt64(v, CultureInfo.InvariantCulture);
        public static string ToText(object v) => v is double d ? d.ToString("R", CultureInfo.InvariantCulture) : v is byte[] b ? Encoding.UTF8.GetString(b) : Convert.ToString(v, CultureInfo.InvariantCulture);
        public static DateTime ToDate(object v)
        {
            if (v is DateTime d) return d;
            if (v is string s) { var p = Dates.Parse(s, false); if (p.HasValue) return p.Value; }
            if (v is double || v is long) return new DateTime(1900, 1, 1).AddDays(Convert.ToDouble(v));
            throw new SqlError(241, "Conversion failed when converting date and/or time from character string.");
        }
    }

    class TdsSession
    {
        readonly NetworkStream net;
        readonly Engine engine;
        int packetSize = 4096;

        public TdsSession(TcpClient client, string dataDir) { client.NoDelay = true; net = client.GetStream(); engine = new Engine(dataDir); }

        public void Run()
        {
            try
            {
                while (true)
                {
                    var msg = ReadMessage(out byte type, out bool reset);
                    if (msg == null) break;
                    var o = new TdsOut();
                    if (reset) engine.Reset();
                    switch (type)
                    {
                        case 0x12: PreLogin(o); break;
                        case 0x10: Login(msg, o); break;
                        case 0x01: Guard(o, () => engine.RunBatch(Encoding.Unicode.GetString(msg, SkipHeaders(msg), msg.Length - SkipHeaders(msg)), o)); break;
                        case 0x03: Guard(o, () => Rpc(msg, o)); break;
                        case 0x0E: Guard(o, () => TranRequest(msg, o)); break;
                        // An attention packet is answered at once with a DONE that has the
                        // attention bit set. Batches here run to completion before the next
                        // message is read, so nothing is cancelled. SQL Server stops the running
                        // request.
                        case 0x06: o.Done(0xFD, 0x20, 0, 0); break;
                        default: o.Error(50000, "Unsupported TDS packet type " + type, null); o.Done(0xFD, 2, 0, 0); break;
                    }
                    Send(o.Ms.ToArray(), 0x04);
                }
            }
            catch (IOException) { }
            catch (SocketException) { }
            finally { engine.Close(); net.Close(); }
        }

        void Guard(TdsOut o, Action a)
        {
            try { a(); }
            catch (Exception e)
            {
                var se = e as SqlError ?? Engine.Map(e);
                o.Error(se.Number, se.Message, null); o.Done(0xFD, 2, 0, 0);
            }
        }

        byte[] ReadMessage(out byte type, out bool reset)
        {
            var ms = new MemoryStream(); type = 0; reset = false;
            var h = new byte[8];
            while (true)
            {
                if (!ReadFull(h, 8)) return null;
                type = h[0]; if ((h[1] & 0x08) != 0) reset = true;
                int len = (h[2] << 8) | h[3];
                var body = new byte[len - 8];
                if (!ReadFull(body, body.Length)) return null;
                ms.Write(body, 0, body.Length);
                if ((h[1] & 1) != 0) return ms.ToArray();
            }
        }

        bool ReadFull(byte[] buf, int n)
        {
            int got = 0;
            while (got < n) { int r = net.Read(buf, got, n - got); if (r <= 0) return false; got += r; }
            return true;
        }

        void Send(byte[] data, byte type)
        {
            int max = packetSize - 8, off = 0; byte id = 1;
            do
            {
                int n = Math.Min(max, data.Length - off);
                var p = new byte[n + 8];
                p[0] = type; p[1] = (byte)(off + n >= data.Length ? 1 : 0); p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8); p[6] = id++;
                Buffer.BlockCopy(data, off, p, 8, n);
                net.Write(p, 0, p.Length); off += n;
            } while (off < data.Length);
        }

        static int SkipHeaders(byte[] m) => m.Length >= 4 && BitConverter.ToInt32(m, 0) <= m.Length && BitConverter.ToInt32(m, 0) >= 4 ? BitConverter.ToInt32(m, 0) : 0;

        void PreLogin(TdsOut o)
        {
            // VERSION, ENCRYPTION (not supported), INSTOPT (matches), THREADID, MARS (off)
            byte[][] opts = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            int off = opts.Length * 5 + 1;
            for (int i = 0; i < opts.Length; i++) { o.B(i); o.B(off >> 8); o.B(off); o.B(opts[i].Length >> 8); o.B(opts[i].Length); off += opts[i].Length; }
            o.B(0xFF);
            foreach (var b in opts) foreach (var x in b) o.B(x);
        }

        /// <summary>
        /// The user name and password in the login record are never read, so every login is
        /// accepted. A requested packet size from 512 to 32767 is honoured; any other value keeps
        /// 4096.
        /// </summary>
        void Login(byte[] m, TdsOut o)
        {
            int asked = BitConverter.ToInt32(m, 8);
            string Str(int at) { int off = BitConverter.ToUInt16(m, at), len = BitConverter.ToUInt16(m, at + 2); return Encoding.Unicode.GetString(m, off, len * 2); }
            string db = Str(68);
            if (asked >= 512 && asked <= 32767) packetSize = asked;
            try { engine.Login(string.IsNullOrEmpty(db) ? "master" : db); }
            catch (Exception e) { o.Error(4060, "Cannot open database \"" + db + "\" requested by the login. " + e.Message, null); o.Done(0xFD, 2, 0, 0); return; }
            o.Env(1, engine.Database, "master");
            o.EnvBytes(7, Col.Collation, new byte[0]);
            o.Env(2, "us_english", "");
            o.Env(4, packetSize.ToString(), "4096");
            o.LoginAck();
            o.Done(0xFD, 0, 0, 0);
        }

        void TranRequest(byte[] m, TdsOut o)
        {
            int p = SkipHeaders(m);
            int kind = BitConverter.ToUInt16(m, p);
            // A save-transaction request (kind 9) is accepted and answered with DONE but sets no
            // savepoint, unlike SQL Server. Any kind not listed fails with error 50000.
            if (kind == 5) engine.BeginTran(o);
            else if (kind == 7) engine.CommitTran(o);
            else if (kind == 8) engine.RollbackTran(o);
            else if (kind != 9) throw new SqlError(50000, "Unsupported transaction request " + kind);
            o.Done(0xFD, 0, 0, 0);
        }

        void Rpc(byte[] m, TdsOut o)
        {
            var r = new BinaryReader(new MemoryStream(m));
            r.BaseStream.Position = SkipHeaders(m);
            int nameLen = r.ReadUInt16();
            string name;
            // Only procedure id 10 is mapped to a name. Any other id becomes "#" plus its number,
            // which the engine must recognise itself, whereas SQL Server knows each of its
            // numbered system procedures.
            if (nameLen == 0xFFFF) { int id = r.ReadUInt16(); name = id == 10 ? "sp_executesql" : "#" + id; }
            else name = Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2));
            r.ReadUInt16();
            var ps = new List<RpcParam>();
            while (r.BaseStream.Position < m.Length)
            {
                int nl = r.ReadByte();
                if (nl == 0x80 || nl == 0xFF) break;
                var p = new RpcParam { Name = Encoding.Unicode.GetString(r.ReadBytes(nl * 2)) };
                if (p.Name.Length > 0 && p.Name[0] != '@') p.Name = "@" + p.Name;
                p.Output = (r.ReadByte() & 1) != 0;
                p.Type = ReadType(r);
                p.Value = ReadValue(r, p.Type);
                ps.Add(p);
            }
            engine.RunRpc(name, ps, o);
        }

        static Col ReadType(BinaryReader r)
        {
            var c = new Col { Type = r.ReadByte() };
            switch (c.Type)
            {
                case 0x30: c.Type = 0x26; c.Len = 1; break;
                case 0x34: c.Type = 0x26; c.Len = 2; break;
                case 0x38: c.Type = 0x26; c.Len = 4; break;
                case 0x7F: c.Type = 0x26; c.Len = 8; break;
                case 0x32: c.Type = 0x68; c.Len = 1; break;
                case 0x3B: c.Type = 0x6D; c.Len = 4; break;
                case 0x3E: c.Type = 0x6D; c.Len = 8; break;
                case 0x3D: c.Type = 0x6F; c.Len = 8; break;
                case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x24: case 0x6E: c.Len = r.ReadByte(); break;
                case 0x6A: case 0x6C: c.Len = r.ReadByte(); c.Prec = r.ReadByte(); c.Scale = r.ReadByte(); break;
                case 0x28: break;
                case 0x29: case 0x2A: case 0x2B: c.Scale = r.ReadByte(); break;
                case 0xE7: case 0xA7: case 0xEF: case 0xAF: c.Len = r.ReadUInt16(); r.ReadBytes(5); break;
                case 0xA5: case 0xAD: c.Len = r.ReadUInt16(); break;
                // Only the types listed here are read as parameters. Types such as xml,
                // sql_variant or table-valued parameters fail with error 50000, though SQL Server
                // accepts them.
                default: throw new SqlError(50000, "Unsupported parameter type 0x" + c.Type.ToString("X2"));
            }
            return c;
        }

        static object ReadValue(BinaryReader r, Col c)
        {
            switch (c.Type)
            {
                case 0x26: { int n = r.ReadByte(); return n == 0 ? null : n == 1 ? r.ReadByte() : n == 2 ? r.ReadInt16() : n == 4 ? r.ReadInt32() : (object)r.ReadInt64(); }
                case 0x68: { int n = r.ReadByte(); return n == 0 ? null : (object)(r.ReadByte() != 0); }
                case 0x6D: { int n = r.ReadByte(); return n == 0 ? null : n == 4 ? r.ReadSingle() : (object)r.ReadDouble(); }
                case 0x6F:
                    {
                        int n = r.ReadByte(); if (n == 0) return null;
                        if (n == 4) { int dd = r.ReadUInt16(), mm = r.ReadUInt16(); return new DateTime(1900, 1, 1).AddDays(dd).AddMinutes(mm); }
                        int days = r.ReadInt32(); uint t = r.ReadUInt32();
                        return new DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(t / 0.3));
                    }
                case 0x6E:
                    {
                        int n = r.ReadByte(); if (n == 0) return null;
                        long v = n == 4 ? r.ReadInt32() : ((long)r.ReadInt32() << 32) | r.ReadUInt32();
                        return v / 10000m;
                    }
                case 0x24: { int n = r.ReadByte(); return n == 0 ? null : (object)new Guid(r.ReadBytes(16)); }
                case 0x6A: case 0x6C:
                    {
                        int n = r.ReadByte(); if (n == 0) return null;
                        int sign = r.ReadByte(); var b = r.ReadBytes(n - 1); Array.Resize(ref b, 16);
                        return new decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), sign == 0, c.Scale);
                    }
                case 0x28: { int n = r.ReadByte(); return n == 0 ? null : (object)DateFrom(r.ReadBytes(3)); }
                case 0x29: case 0x2A: case 0x2B:
                    {
                        int n = r.ReadByte(); if (n == 0) return null;
                        var b = r.ReadBytes(n); int tl = c.Scale <= 2 ? 3 : c.Scale <= 4 ? 4 : 5;
                        long units = 0; for (int i = tl - 1; i >= 0; i--) units = (units << 8) | b[i];
                        var tod = TimeSpan.FromTicks(units * (long)Math.Pow(10, 7 - c.Scale));
                        if (c.Type == 0x29) return new DateTime(1900, 1, 1) + tod;
                        var dd = DateFrom(new[] { b[tl], b[tl + 1], b[tl + 2] }) + tod;
                        if (c.Type == 0x2B) dd = dd.AddMinutes(BitConverter.ToInt16(b, tl + 3));
                        return dd;
                    }
            }
            byte[] data;
            if (c.IsPlp)
            {
                ulong total = r.ReadUInt64(); if (total == ulong.MaxValue) return null;
                var ms = new MemoryStream();
                for (uint n; (n = r.ReadUInt32()) != 0;) ms.Write(r.ReadBytes((int)n), 0, (int)n);
                data = ms.ToArray();
            }
            else { int n = r.ReadUInt16(); if (n == 0xFFFF) return null; data = r.ReadBytes(n); }
            if (c.Type == 0xA5 || c.Type == 0xAD) return data;
            return (c.Type == 0xE7 || c.Type == 0xEF ? Encoding.Unicode : Tds.Ansi).GetString(data);
        }

        static DateTime DateFrom(byte[] b) => new DateTime(1, 1, 1).AddDays(b[0] | (b[1] << 8) | (b[2] << 16));
    }
}
