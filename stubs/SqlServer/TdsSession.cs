// Stand-in for Microsoft SQL Server: one client connection. Reads TDS messages (prelogin, login,
// SQL batch, RPC, transaction manager requests, attention) and answers with token streams.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Serves one client connection in a loop: each message is gathered from its packets,
    /// dispatched by type and answered through the shared writer _w, which Send passes on with the
    /// negotiated packet size. Login builds the Session that later batches, RPCs and transaction
    /// requests run on. Results come back through the IResultSink methods, which hold each DONE
    /// until the next token shows whether more follow.
    /// </summary>
    public sealed class TdsSession : IResultSink
    {
        readonly Server _server;
        readonly TcpClient _client;
        Stream _stream;
        int _packetSize = 4096;
        readonly TdsWriter _w = new TdsWriter();
        Session _session;
        string _currentDb;
        long _tranId;
        int _tranCount;

        public TdsSession(Server server, TcpClient client) { _server = server; _client = client; }

        public void Run()
        {
            try
            {
                _stream = _client.GetStream();
                while (true)
                {
                    byte type; byte status;
                    byte[] msg = ReadMessage(out type, out status);
                    if (msg == null) break;
                    if ((status & 0x08) != 0 || (status & 0x10) != 0) _session?.Reset();
                    switch (type)
                    {
                        case 0x12: PreLogin(msg); break;
                        case 0x10: if (!Login(msg)) return; break;
                        case 0x01: SqlBatch(msg); break;
                        case 0x03: Rpc(msg); break;
                        case 0x0E: TransactionManager(msg); break;
                        // An attention is answered at once with a DONE and nothing is cancelled,
                        // because each batch here runs to its end before the next message is read;
                        // SQL Server can stop a batch that is still running.
                        case 0x06: _w.Done(0xFD, 0x20, 0, 0); _w.Send(_stream, 0x04, _packetSize); break;
                        default: return;
                    }
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            catch (Exception ex) { Console.Error.WriteLine("session: " + ex); }
            finally
            {
                _session?.Dispose();
                _client.Close();
            }
        }

        byte[] ReadMessage(out byte type, out byte status)
        {
            var ms = new MemoryStream();
            type = 0; status = 0;
            var header = new byte[8];
            while (true)
            {
                if (!ReadFull(header, 8)) return null;
                type = header[0];
                status |= header[1];
                int len = (header[2] << 8) | header[3];
                var body = new byte[len - 8];
                if (!ReadFull(body, body.Length)) return null;
                ms.Write(body, 0, body.Length);
                if ((header[1] & 0x01) != 0) return ms.ToArray();
            }
        }

        bool ReadFull(byte[] b, int n)
        {
            int off = 0;
            while (off < n)
            {
                int r = _stream.Read(b, off, n - off);
                if (r <= 0) return false;
                off += r;
            }
            return true;
        }

        void PreLogin(byte[] msg)
        {
            // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS
            var options = new List<(byte token, byte[] data)>
            {
                (0x00, new byte[] { 11, 0, 0x0B, 0xB8, 0, 0 }),
                (0x01, new byte[] { 0x02 }),
                (0x02, new byte[] { 0x00 }),
                (0x03, new byte[] { 0, 0, 0, 0 }),
                (0x04, new byte[] { 0x00 }),
            };
            int headerLen = options.Count * 5 + 1;
            var w = new MemoryStream();
            int offset = headerLen;
            foreach (var o in options)
            {
                w.WriteByte(o.token); w.WriteByte((byte)(offset >> 8)); w.WriteByte((byte)offset);
                w.WriteByte((byte)(o.data.Length >> 8)); w.WriteByte((byte)o.data.Length);
                offset += o.data.Length;
            }
            w.WriteByte(0xFF);
            foreach (var o in options) w.Write(o.data, 0, o.data.Length);
            _w.Bytes(w.ToArray());
            _w.Send(_stream, 0x04, _packetSize);
        }

        bool Login(byte[] msg)
        {
            var r = new TdsReader(msg);
            r.Int(); r.UInt(); int packetSize = r.Int(); r.Pos = 24;
            byte flags2 = msg[25];
            string Field(int at) { int off = BitConverter.ToUInt16(msg, at); int len = BitConverter.ToUInt16(msg, at + 2); return Encoding.Unicode.GetString(msg, off, len * 2); }
            string host = Field(36), user = Field(40), app = Field(48), database = Field(68);
            int pwOff = BitConverter.ToUInt16(msg, 44), pwLen = BitConverter.ToUInt16(msg, 46);
            var pw = new byte[pwLen * 2];
            for (int i = 0; i < pw.Length; i++)
            {
                byte b = (byte)(msg[pwOff + i] ^ 0xA5);
                pw[i] = (byte)((b << 4) | (b >> 4));
            }
            string password = Encoding.Unicode.GetString(pw);
            int sspiLen = BitConverter.ToUInt16(msg, 80);
            if (packetSize >= 512 && packetSize <= 32767) _packetSize = packetSize;

            // Integrated (SSPI) authentication is always refused here, unlike SQL Server, which
            // accepts it when set up for Windows logins; only logins passed by CheckLogin get in.
            if ((flags2 & 0x80) != 0 || sspiLen > 0)
                return LoginFailed(18452, "Login failed. The login is from an untrusted domain and cannot be used with Integrated authentication.");
            if (!_server.CheckLogin(user, password))
                return LoginFailed(18456, $"Login failed for user '{user}'.");
            if (string.IsNullOrEmpty(database)) database = "master";
            if (!_server.DatabaseExists(database))
                return LoginFailed(4060, $"Cannot open database \"{database}\" requested by the login. The login failed.");

            _session = new Session(_server, user, database);
            // A killed session's connection is reset, as SQL Server's is: the client's pool check finds it dead then.
            _session.OnKill = () => { try { _client.LingerState = new LingerOption(true, 0); _client.Close(); } catch { } };
            _currentDb = _session.CurrentDatabase;
            _w.EnvChange(1, _currentDb, "master");
            _w.Message(false, 5701, 2, 0, $"Changed database context to '{_currentDb}'.", _server.Name, "", 1);
            _w.EnvChange(2, "us_english", "");
            _w.EnvChangeBytes(7, TdsWriter.Collation, new byte[0]);
            _w.EnvChange(4, _packetSize.ToString(), _packetSize.ToString());
            _w.LoginAck("Microsoft SQL Server");
            _w.Done(0xFD, 0, 0, 0);
            _w.Send(_stream, 0x04, _packetSize);
            return true;
        }

        bool LoginFailed(int number, string text)
        {
            _w.Message(true, number, 1, 14, text, _server.Name, "", 1);
            _w.Done(0xFD, 0x02, 0, 0);
            _w.Send(_stream, 0x04, _packetSize);
            return false;
        }

        static int SkipAllHeaders(byte[] msg)
        {
            if (msg.Length < 4) return 0;
            int total = BitConverter.ToInt32(msg, 0);
            return total >= 4 && total <= msg.Length ? total : 0;
        }

        void SqlBatch(byte[] msg)
        {
            int start = SkipAllHeaders(msg);
            string sql = Encoding.Unicode.GetString(msg, start, msg.Length - start);
            _session.ExecuteBatch(sql, null, this);
            Finish(0xFD);
        }

        void Rpc(byte[] msg)
        {
            var r = new TdsReader(msg, SkipAllHeaders(msg));
            while (r.More)
            {
                string name;
                int nameLen = r.UShort();
                if (nameLen == 0xFFFF)
                {
                    int id = r.UShort();
                    name = id switch { 10 => "sp_executesql", 11 => "sp_prepare", 12 => "sp_execute", 13 => "sp_prepexec", 15 => "sp_unprepare", _ => "proc#" + id };
                }
                else name = r.Unicode(nameLen);
                r.UShort();
                var ps = new List<RpcParam>();
                while (r.More)
                {
                    byte peek = msg[r.Pos];
                    if (peek == 0x80 || peek == 0xFF || peek == 0xFE) { r.Pos++; break; }
                    var p = new RpcParam { Name = r.BVarChar() };
                    p.Output = (r.Byte() & 0x01) != 0;
                    p.Value = r.TypedValue(out p.TypeName);
                    ps.Add(p);
                }
                _session.ExecuteRpc(name, ps, this);
                bool last = !r.More;
                if (last) Finish(0xFE);
                else { FlushPending(true); _w.Done(0xFE, (ushort)(_errorSeen ? 0x03 : 0x01), 0, 0); _errorSeen = false; }
            }
        }

        void TransactionManager(byte[] msg)
        {
            var r = new TdsReader(msg, SkipAllHeaders(msg));
            int req = r.UShort();
            switch (req)
            {
                case 5: _session.ExecuteBatch("BEGIN TRANSACTION", null, this); break;
                case 7:
                    _session.ExecuteBatch("COMMIT TRANSACTION", null, this);
                    // The flag byte after a commit is read but ignored, so no new transaction is
                    // started, unlike SQL Server, which begins one when the client asks for it in
                    // this request.
                    if (r.More && r.Byte() == 1) { }
                    break;
                // Rollback ignores any savepoint name in the request and always rolls back
                // everything, and save always uses the name x, unlike SQL Server, which uses the
                // names the client sends.
                case 8: _session.ExecuteBatch("ROLLBACK TRANSACTION", null, this); break;
                case 9: _session.ExecuteBatch("SAVE TRANSACTION x", null, this); break;
                default: Error(3906, 16, "The transaction manager request is not supported."); break;
            }
            Finish(0xFD);
        }

        // IResultSink: the session's results written as tokens.
        bool _pendingDone;
        ushort _pendingStatus, _pendingCmd; long _pendingCount; byte _pendingToken;
        bool _errorSeen;

        void FlushPending(bool more)
        {
            if (!_pendingDone) return;
            ushort st = _pendingStatus;
            if (more) st |= 0x01;
            _w.Done(_pendingToken, st, _pendingCmd, _pendingCount);
            _pendingDone = false;
        }

        void Finish(byte token)
        {
            WriteEnv();
            if (token == 0xFE)
            {
                FlushPending(true);
                _w.Done(0xFE, (ushort)(_errorSeen ? 0x02 : 0), 0, 0);
            }
            else if (_pendingDone)
            {
                if (_errorSeen) _pendingStatus |= 0x02;
                FlushPending(false);
            }
            else _w.Done(0xFD, (ushort)(_errorSeen ? 0x02 : 0), 0, 0);
            _errorSeen = false;
            _w.Send(_stream, 0x04, _packetSize);
        }

        void WriteEnv()
        {
            if (_session.CurrentDatabase != _currentDb)
            {
                _w.EnvChange(1, _session.CurrentDatabase, _currentDb);
                _currentDb = _session.CurrentDatabase;
            }
            if (_session.TranCount > 0 && _tranCount == 0)
            {
                _tranId++;
                _w.EnvChangeBytes(8, BitConverter.GetBytes(_tranId), new byte[0]);
            }
            else if (_session.TranCount == 0 && _tranCount > 0)
                _w.EnvChangeBytes((byte)(_session.LastTranEndWasCommit ? 10 : 9), new byte[0], BitConverter.GetBytes(_tranId));
            _tranCount = _session.TranCount;
        }

        public void ResultSet(IList<Column> cols, List<object[]> rows)
        {
            FlushPending(true);
            WriteEnv();
            _w.ColMetadata(cols);
            bool browse = false;
            foreach (var c in cols) if (c.BaseTable != null) browse = true;
            if (browse) WriteBrowseInfo(cols);
            foreach (var row in rows)
            {
                _w.Byte(0xD1);
                for (int i = 0; i < cols.Count; i++) _w.Value(cols[i], row[i]);
            }
            // The DONE that follows carries the row count.
        }

        void WriteBrowseInfo(IList<Column> cols)
        {
            var tables = new List<string>();
            foreach (var c in cols) if (c.BaseTable != null && !tables.Contains(c.BaseTable)) tables.Add(c.BaseTable);
            var tw = new TdsWriter();
            foreach (var t in tables) { tw.Byte(1); tw.UsVarChar(t); }   // one-part names
            _w.Byte(0xA4); _w.UShort(tw.Length); _w.Bytes(tw.ToArray());
            var cw = new TdsWriter();
            for (int i = 0; i < cols.Count; i++)
            {
                var c = cols[i];
                cw.Byte((byte)(i + 1));
                if (c.BaseTable == null) { cw.Byte(0); cw.Byte(0x04); continue; }   // expression
                cw.Byte((byte)(tables.IndexOf(c.BaseTable) + 1));
                bool diff = !string.Equals(c.BaseColumn, c.Name, StringComparison.Ordinal);
                cw.Byte((byte)((c.Key ? 0x08 : 0) | (diff ? 0x20 : 0)));
                if (diff) cw.BVarChar(c.BaseColumn);
            }
            _w.Byte(0xA5); _w.UShort(cw.Length); _w.Bytes(cw.ToArray());
        }

        public void Done(bool inProc, long? rowCount, bool select = false)
        {
            _pendingCmd = select ? (ushort)0xC1 : (ushort)0xC3;
            FlushPending(true);
            WriteEnv();
            _pendingDone = true;
            _pendingToken = inProc ? (byte)0xFF : (byte)0xFD;
            _pendingStatus = (ushort)((rowCount.HasValue ? 0x10 : 0) | (_errorSeen ? 0x02 : 0));
            _pendingCount = rowCount ?? 0;
            _errorSeen = false;
        }

        public void Error(int number, int cls, string message)
        {
            FlushPending(true);
            WriteEnv();
            _w.Message(true, number, 1, (byte)cls, message, _server.Name, "", 1);
            _errorSeen = true;
        }

        public void Info(string message)
        {
            FlushPending(true);
            _w.Message(false, 0, 1, 0, message, _server.Name, "", 1);
        }

        public void ReturnStatus(int value)
        {
            FlushPending(true);
            WriteEnv();
            _w.ReturnStatus(value);
        }

        public void ReturnValue(int ordinal, string name, Column type, object value)
        {
            FlushPending(true);
            _w.Byte(0xAC); _w.UShort(ordinal); _w.BVarChar(name); _w.Byte(0x01);
            _w.UInt(0); _w.UShort(0x0001 | 0x0008);
            _w.TypeInfo(type);
            _w.Value(type, value);
        }
    }
}
