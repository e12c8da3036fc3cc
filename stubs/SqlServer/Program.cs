// Stand-in for SQL Server: a TDS 7.4 server on loopback plus the SQL Browser (SSRP) answer on UDP 1434.
// Each database is one SQLite file in the data folder; Engine.cs translates the T-SQL this code base sends.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStandIn
{
    static class Program
    {
        public static string DataDir = Path.Combine(Path.GetTempPath(), "wellerio-sql"), Instance = "WELLERIO", Login = "sa", Password = "WelleRio#1", Host = "localhost";
        public static int Port = 14333;
        public static string Server => Host + "\\" + Instance;

        static void Main(string[] a)
        {
            for (int i = 0; i + 1 < a.Length; i += 2)
                switch (a[i])
                {
                    case "--port": Port = int.Parse(a[i + 1]); break;
                    case "--instance": Instance = a[i + 1]; break;
                    case "--data": DataDir = Path.GetFullPath(a[i + 1]); break;
                    case "--login": Login = a[i + 1]; break;
                    case "--password": Password = a[i + 1]; break;
                    case "--host": Host = a[i + 1]; break; // the server name the SQL Browser reports: one the clients reach
                }
            Directory.CreateDirectory(DataDir);
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            new Thread(Browser) { IsBackground = true }.Start();
            // Connections are accepted only on the loopback address, whereas SQL Server can listen
            // for TCP on every network address of the machine.
            var l = new TcpListener(IPAddress.Loopback, Port);
            l.Start();
            Console.WriteLine($"SQL Server stand-in: instance {Instance} on 127.0.0.1,{Port}, data folder {DataDir}");
            while (true)
            {
                var c = l.AcceptTcpClient();
                new Thread(() => new Session(c).Run()) { IsBackground = true }.Start();
            }
        }

        // SQL Browser: CLNT_UCAST_EX (3) / CLNT_BCAST_EX (2) list all instances, CLNT_UCAST_INST (4) asks for one.
        static void Browser()
        {
            try
            {
                // The browser answer is bound to loopback only, while the SQL Server Browser
                // service listens on UDP 1434 on all addresses, so remote clients cannot resolve
                // the instance name here.
                using var u = new UdpClient(new IPEndPoint(IPAddress.Loopback, 1434));
                while (true)
                {
                    var ep = new IPEndPoint(IPAddress.Any, 0);
                    var req = u.Receive(ref ep);
                    if (req.Length == 0 || req[0] < 2 || req[0] > 4) continue;
                    string inst = Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0');
                    if (req[0] == 4 && !inst.Equals(Instance, StringComparison.OrdinalIgnoreCase)) continue;
                    // The reported version is a fixed string, unlike SQL Server, which reports the
                    // build that is actually running.
                    var b = Encoding.ASCII.GetBytes($"ServerName;{Host};InstanceName;{Instance};IsClustered;No;Version;15.0.2000.5;tcp;{Port};;");
                    var r = new byte[3 + b.Length];
                    r[0] = 5; r[1] = (byte)b.Length; r[2] = (byte)(b.Length >> 8);
                    b.CopyTo(r, 3);
                    u.Send(r, r.Length, ep);
                }
            }
            catch (Exception e) { Console.WriteLine("SQL Browser on UDP 1434 not available: " + e.Message); }
        }
    }

    // Token stream writer (little-endian, as TDS wants).
    class TokenWriter
    {
        public MemoryStream M = new MemoryStream();
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // SQL_Latin1_General_CP1_CI_AS
        public void B(int v) => M.WriteByte((byte)v);
        public void U16(int v) { B(v); B(v >> 8); }
        public void I32(int v) { U16(v); U16(v >> 16); }
        public void I64(long v) { I32((int)v); I32((int)(v >> 32)); }
        public void Bytes(byte[] b) => M.Write(b, 0, b.Length);
        public void BVar(string s) { B(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void UsVar(string s) { U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void Tok(int type, Action<TokenWriter> body) { var w = new TokenWriter(); body(w); B(type); U16((int)w.M.Length); Bytes(w.M.ToArray()); }
        public void EnvS(int type, string nv, string ov) => Tok(0xE3, w => { w.B(type); w.BVar(nv); w.BVar(ov); });
        public void EnvB(int type, byte[] nv, byte[] ov) => Tok(0xE3, w => { w.B(type); w.B(nv.Length); w.Bytes(nv); w.B(ov.Length); w.Bytes(ov); });
        public void Done(int tok, int status, int cmd, long count) { B(tok); U16(status); U16(cmd); I64(count); }
        public void Msg(int tok, int num, int cls, string msg) => Tok(tok, w => { w.I32(num); w.B(1); w.B(cls); w.UsVar(msg); w.BVar(Program.Server); w.BVar(""); w.I32(1); });
    }

    // Reader over one request message.
    class RequestReader
    {
        public byte[] D; public int P;
        public RequestReader(byte[] d, int p) { D = d; P = p; }
        public int B() => D[P++];
        public int U16() { int v = D[P] | D[P + 1] << 8; P += 2; return v; }
        public int I32() { int v = BitConverter.ToInt32(D, P); P += 4; return v; }
        public byte[] Take(int n) { var b = new byte[n]; Array.Copy(D, P, b, 0, n); P += n; return b; }
        public string BVar() { int n = B(); var s = Encoding.Unicode.GetString(D, P, n * 2); P += n * 2; return s; }
        public string UsVar() { int n = U16(); var s = Encoding.Unicode.GetString(D, P, n * 2); P += n * 2; return s; }
    }

    class Session
    {
        readonly TcpClient client; readonly Stream s; int packetSize = 4096; string loginDb = "master";
        readonly Engine e = new Engine();
        public Session(TcpClient c) { client = c; s = c.GetStream(); }

        byte[] Read(out int type, out int status)
        {
            var ms = new MemoryStream(); var h = new byte[8]; type = status = 0;
            do
            {
                if (!Fill(h)) return null;
                type = h[0]; status |= h[1];
                var body = new byte[((h[2] << 8) | h[3]) - 8];
                if (!Fill(body)) return null;
                ms.Write(body, 0, body.Length);
            } while ((h[1] & 1) == 0);
            return ms.ToArray();
        }

        bool Fill(byte[] b)
        {
            for (int o = 0, n; o < b.Length; o += n) if ((n = s.Read(b, o, b.Length - o)) <= 0) return false;
            return true;
        }

        void Send(TokenWriter w, int type = 4)
        {
            var d = w.M.ToArray(); int max = packetSize - 8, id = 1;
            for (int o = 0; o < d.Length || o == 0; o += max, id++)
            {
                int n = Math.Min(max, d.Length - o), len = n + 8;
                var p = new byte[len];
                // The SPID bytes of the packet header stay zero here, whereas SQL Server fills
                // them with the session's process id.
                p[0] = (byte)type; p[1] = (byte)(o + n >= d.Length ? 1 : 0); p[2] = (byte)(len >> 8); p[3] = (byte)len; p[6] = (byte)id;
                Array.Copy(d, o, p, 8, n);
                s.Write(p, 0, len);
                if (d.Length == 0) break;
            }
        }

        public void Run()
        {
            try
            {
                while (true)
                {
                    var m = Read(out int type, out int status);
                    if (m == null) break;
                    var w = new TokenWriter();
                    if ((status & 0x18) != 0) { e.Reset(loginDb); w.EnvB(18, new byte[0], new byte[0]); }
                    switch (type)
                    {
                        case 18: PreLogin(w); break;
                        case 16: if (!Login7(m, w)) { Send(w); return; } break;
                        case 1: { var r = new RequestReader(m, 0); r.P = r.I32(); e.Batch(w, Encoding.Unicode.GetString(m, r.P, m.Length - r.P), null, false); break; }
                        case 3: Rpc(m, w); break;
                        case 14: Tm(m, w); break;
                        case 6: w.Done(0xFD, 0x20, 0, 0); break;
                        default: w.Msg(0xAA, 4014, 20, "Unsupported request type " + type + "."); w.Done(0xFD, 2, 0, 0); break;
                    }
                    Send(w);
                }
            }
            catch (IOException) { }
            catch (Exception ex) { Console.WriteLine("session error: " + ex); }
            finally { e.Close(); client.Close(); }
        }

        void PreLogin(TokenWriter w)
        {
            // VERSION, ENCRYPTION = ENCRYPT_NOT_SUP (no TLS), INSTOPT, THREADID, MARS off.
            byte[][] opts = { new byte[] { 15, 0, 7, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            int off = opts.Length * 5 + 1;
            for (int i = 0; i < opts.Length; i++) { w.B(i); w.B(off >> 8); w.B(off); w.B(opts[i].Length >> 8); w.B(opts[i].Length); off += opts[i].Length; }
            w.B(0xFF);
            foreach (var o in opts) w.Bytes(o);
        }

        bool Login7(byte[] m, TokenWriter w)
        {
            var r = new RequestReader(m, 0);
            string Str(int at) { r.P = at; int o = r.U16(), n = r.U16(); return Encoding.Unicode.GetString(m, o, n * 2); }
            packetSize = Math.Clamp(BitConverter.ToInt32(m, 8), 512, 32767);
            string user = Str(40), db = Str(68);
            r.P = 44; int passwordOffset = r.U16(), passwordLength = r.U16();
            var pw = new byte[passwordLength * 2];
            for (int i = 0; i < pw.Length; i++) { int x = m[passwordOffset + i] ^ 0xA5; pw[i] = (byte)((x >> 4) | ((x & 15) << 4)); }
            if (!user.Equals(Program.Login, StringComparison.OrdinalIgnoreCase) || Encoding.Unicode.GetString(pw) != Program.Password)
            {
                w.Msg(0xAA, 18456, 14, $"Login failed for user '{user}'.");
                w.Done(0xFD, 2, 0, 0);
                return false;
            }
            if (db == "") db = "master";
            if (Engine.DbFile(db) == null)
            {
                w.Msg(0xAA, 4060, 11, $"Cannot open database \"{db}\" requested by the login. The login failed.");
                w.Msg(0xAA, 18456, 14, $"Login failed for user '{user}'.");
                w.Done(0xFD, 2, 0, 0);
                return false;
            }
            loginDb = db;
            e.Use(w, db);
            w.EnvS(2, "us_english", "");
            w.Msg(0xAB, 5703, 0, "Changed language setting to us_english.");
            w.EnvB(7, TokenWriter.Collation, new byte[0]);
            w.EnvS(4, packetSize.ToString(), "4096");
            w.Tok(0xAD, t => { t.B(1); t.Bytes(new byte[] { 0x74, 0, 0, 4 }); t.BVar("Microsoft SQL Server"); t.Bytes(new byte[] { 15, 0, 7, 0xD0 }); });
            w.Done(0xFD, 0, 0, 0);
            return true;
        }

        void Rpc(byte[] m, TokenWriter w)
        {
            var r = new RequestReader(m, 0); r.P = r.I32();
            while (r.P < m.Length)
            {
                int nl = r.U16(); string name;
                // Of the well-known procedure IDs, only 10 (sp_executesql) is given its name here;
                // SQL Server also resolves the others, such as 11 sp_prepare, 12 sp_execute and 13
                // sp_prepexec, which this stub turns into placeholder names.
                if (nl == 0xFFFF) { int id = r.U16(); name = id == 10 ? "sp_executesql" : "proc#" + id; }
                else { r.P -= 2; name = r.UsVar(); }
                r.U16(); // option flags
                var ps = new List<KeyValuePair<string, object>>();
                while (r.P < m.Length && r.D[r.P] != 0xFF && r.D[r.P] != 0x80 && r.D[r.P] != 0xFE)
                {
                    string paramName = r.BVar(); r.B();
                    ps.Add(new KeyValuePair<string, object>(paramName, Engine.ReadValue(r)));
                }
                bool ok;
                if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                {
                    var prms = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                    for (int i = 2; i < ps.Count; i++) prms[ps[i].Key] = ps[i].Value;
                    ok = e.Batch(w, ps[0].Value as string ?? "", prms, true);
                }
                else ok = e.Proc(w, name, ps, true);
                w.B(0x79); w.I32(ok ? 0 : -6); // RETURNSTATUS
                w.Done(0xFE, ok ? 0 : 2, 0xE0, 0);
                if (r.P < m.Length) r.B(); // batch separator
            }
        }

        void Tm(byte[] m, TokenWriter w)
        {
            var r = new RequestReader(m, 0); r.P = r.I32();
            int req = r.U16();
            var id = BitConverter.GetBytes((long)GetHashCode() << 8 | 1);
            // Only begin (5), commit (7) and rollback (8) are acted on, and the isolation level
            // and transaction name sent with a begin are ignored. Any other transaction-manager
            // request, such as a savepoint (9), gets a plain DONE token with no error, whereas SQL
            // Server carries those requests out.
            if (req == 5) { e.Begin(); w.EnvB(8, id, new byte[0]); }
            else if (req == 7 || req == 8)
            {
                if (req == 7) e.Commit(); else e.Rollback();
                w.EnvB(req == 7 ? 9 : 10, new byte[0], id);
            }
            w.Done(0xFD, 0, 0, 0);
        }
    }
}
