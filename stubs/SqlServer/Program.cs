// Stand-in for SQL Server (database STK): a TDS 7.x listener on 127.0.0.1 for System.Data.SqlClient.
// It answers PRELOGIN without encryption, checks LOGIN7 against one user and password, runs SQL
// batches and sp_executesql calls with SQLite (schema in stk.sql, "(nolock)" hints dropped) and sends
// failures back as SQL Server errors.
// Usage: dotnet SqlServer.dll --port N --user U --password P [--data DIR]
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Microsoft.Data.Sqlite;

static class Program
{
	public static string User = "sa", Password = "";
	public static SqliteConnection Db;
	/// <summary>
	/// Every session runs its statements one at a time under this lock on one shared SQLite
	/// connection. SQL Server runs sessions concurrently.
	/// </summary>
	public static readonly object DbLock = new object();

	static void Main(string[] args)
	{
		int port = 1433;
		string data = null;
		for (int i = 0; i + 1 < args.Length; i += 2)
		{
			switch (args[i])
			{
				case "--port": port = int.Parse(args[i + 1]); break;
				case "--user": User = args[i + 1]; break;
				case "--password": Password = args[i + 1]; break;
				case "--data": data = args[i + 1]; break;
				default: Console.Error.WriteLine("unknown option " + args[i]); return;
			}
		}
		Db = new SqliteConnection("Data Source=" + (data == null ? ":memory:" : Path.Combine(data, "STK.db")));
		Db.Open();
		using (var cmd = Db.CreateCommand())
		{
			cmd.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "stk.sql"));
			cmd.ExecuteNonQuery();
		}
		var listener = new TcpListener(IPAddress.Loopback, port);
		listener.Start();
		Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," + port);
		while (true)
		{
			var client = listener.AcceptTcpClient();
			new Thread(() => new Session(client).Run()) { IsBackground = true }.Start();
		}
	}
}

class Session
{
	const ushort DoneMore = 0x1, DoneError = 0x2, DoneCount = 0x10, DoneAttn = 0x20;
	static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // Latin1_General CI_AS

	readonly TcpClient client;
	readonly NetworkStream stream;
	int packetSize = 4096;
	byte packetId;
	MemoryStream buf = new MemoryStream();
	BinaryWriter w;

	public Session(TcpClient c)
	{
		client = c;
		stream = c.GetStream();
		w = new BinaryWriter(buf, Encoding.Unicode);
	}

	public void Run()
	{
		try
		{
			byte type;
			byte[] msg;
			while ((msg = ReadMessage(out type)) != null)
			{
				switch (type)
				{
					case 0x12: PreLogin(); break;
					case 0x10: if (!Login(msg)) return; break;
					case 0x01: Batch(msg); break;
					case 0x03: Rpc(msg); break;
					case 0x06: Done(0xFD, DoneAttn, 0); break;
					default: Error(50000, 16, "Request type " + type + " is not supported."); Done(0xFD, DoneError, 0); break;
				}
				Flush();
			}
		}
		catch (IOException) { }
		catch (Exception ex) { Console.Error.WriteLine(ex); }
		finally { client.Close(); }
	}

	// ---- packets ----

	byte[] ReadMessage(out byte type)
	{
		var msg = new MemoryStream();
		type = 0;
		while (true)
		{
			var h = ReadExact(8);
			if (h == null) return null;
			type = h[0];
			int len = (h[2] << 8) | h[3];
			var body = ReadExact(len - 8);
			if (body == null) return null;
			msg.Write(body, 0, body.Length);
			if ((h[1] & 1) != 0) return msg.ToArray();
		}
	}

	byte[] ReadExact(int n)
	{
		var b = new byte[n];
		for (int got = 0, r; got < n; got += r)
			if ((r = stream.Read(b, got, n - got)) == 0) return null;
		return b;
	}

	void Flush()
	{
		var data = buf.ToArray();
		int max = packetSize - 8, off = 0;
		do
		{
			int n = Math.Min(max, data.Length - off);
			bool last = off + n == data.Length;
			var p = new byte[n + 8];
			p[0] = 0x04;
			p[1] = (byte)(last ? 1 : 0);
			p[2] = (byte)((n + 8) >> 8);
			p[3] = (byte)(n + 8);
			p[6] = ++packetId;
			Buffer.BlockCopy(data, off, p, 8, n);
			stream.Write(p, 0, p.Length);
			off += n;
		} while (off < data.Length);
		buf.SetLength(0);
	}

	// ---- login ----

	void PreLogin()
	{
		// Options VERSION, ENCRYPTION (NOT_SUP: no TLS), INSTOPT, THREADID, MARS; then their data.
		byte[] opts = { 0, 1, 2, 3, 4 };
		byte[][] vals = { new byte[] { 16, 0, 0, 0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
		int off = opts.Length * 5 + 1;
		for (int i = 0; i < opts.Length; i++)
		{
			w.Write(opts[i]);
			w.Write(BE16(off));
			w.Write(BE16(vals[i].Length));
			off += vals[i].Length;
		}
		w.Write((byte)0xFF);
		foreach (var v in vals) w.Write(v);
	}

	bool Login(byte[] m)
	{
		uint version = BitConverter.ToUInt32(m, 4);
		packetSize = Math.Clamp(BitConverter.ToInt32(m, 8), 512, 32767);
		string Str(int p) => Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, p), BitConverter.ToUInt16(m, p + 2) * 2);
		string user = Str(40), database = Str(68);
		int pOff = BitConverter.ToUInt16(m, 44), pLen = BitConverter.ToUInt16(m, 46) * 2;
		var pw = new byte[pLen];
		for (int i = 0; i < pLen; i++)
		{
			int b = m[pOff + i] ^ 0xA5;
			pw[i] = (byte)((b << 4) | (b >> 4));
		}
		// Only one login is accepted: the user name is compared case-insensitively and the
		// password exactly. Only database STK, or none, may be requested, whereas SQL Server
		// checks each login and database it has.
		if (!string.Equals(user, Program.User, StringComparison.OrdinalIgnoreCase) || Encoding.Unicode.GetString(pw) != Program.Password)
			return LoginFailed(18456, "Login failed for user '" + user + "'.");
		if (database != "" && !database.Equals("STK", StringComparison.OrdinalIgnoreCase))
			return LoginFailed(4060, "Cannot open database \"" + database + "\" requested by the login. The login failed.");

		EnvChange(1, "STK", "master");
		w.Write((byte)0xE3);
		w.Write((ushort)(1 + 1 + Collation.Length + 1));
		w.Write((byte)7);
		w.Write((byte)Collation.Length);
		w.Write(Collation);
		w.Write((byte)0);
		var name = "SQL Server stand-in";
		w.Write((byte)0xAD);
		w.Write((ushort)(1 + 4 + 1 + name.Length * 2 + 4));
		w.Write((byte)1);
		w.Write(BitConverter.GetBytes(version).Reverse().ToArray());
		BVarChar(name);
		w.Write(new byte[] { 10, 0, 0, 0 });
		EnvChange(4, packetSize.ToString(), "4096");
		Done(0xFD, 0, 0);
		return true;
	}

	bool LoginFailed(int number, string text)
	{
		Error(number, 14, text);
		Done(0xFD, DoneError, 0);
		Flush();
		return false;
	}

	// ---- requests ----

	static int SkipHeaders(byte[] m) => m.Length >= 4 ? BitConverter.ToInt32(m, 0) : 0;

	void Batch(byte[] m)
	{
		int h = SkipHeaders(m);
		Execute(Encoding.Unicode.GetString(m, h, m.Length - h), new Dictionary<string, object>(), false);
	}

	void Rpc(byte[] m)
	{
		var r = new BinaryReader(new MemoryStream(m, SkipHeaders(m), m.Length - SkipHeaders(m)), Encoding.Unicode);
		int nameLen = r.ReadUInt16();
		string proc = nameLen == 0xFFFF ? "#" + r.ReadUInt16() : new string(r.ReadChars(nameLen));
		r.ReadUInt16(); // option flags
		var values = new List<KeyValuePair<string, object>>();
		while (r.BaseStream.Position < r.BaseStream.Length)
		{
			string pname = new string(r.ReadChars(r.ReadByte()));
			r.ReadByte(); // status flags
			values.Add(new KeyValuePair<string, object>(pname, ReadValue(r)));
		}
		// Only sp_executesql, sent by name or as procedure id 10, is run; any other procedure gets
		// error 2812 even where SQL Server would have it. The second parameter, the declaration
		// list, is skipped, so parameter types come only from the values sent.
		if (proc != "#10" && !proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) || values.Count == 0)
		{
			Error(2812, 16, "Could not find stored procedure '" + proc + "'.");
			Done(0xFE, DoneError, 0);
			return;
		}
		var pars = new Dictionary<string, object>();
		foreach (var p in values.Skip(2)) pars[p.Key] = p.Value;
		Execute(values[0].Value as string ?? "", pars, true);
	}

	// Reads a parameter's TYPE_INFO and value, as SqlClient sends them.
	static object ReadValue(BinaryReader r)
	{
		byte t = r.ReadByte();
		switch (t)
		{
			case 0xE7: case 0xEF: case 0xA7: case 0xAF: // NVARCHAR, NCHAR, VARCHAR, CHAR
			{
				int max = r.ReadUInt16();
				r.ReadBytes(5);
				byte[] b;
				if (max == 0xFFFF) b = ReadPlp(r);
				else { int n = r.ReadUInt16(); b = n == 0xFFFF ? null : r.ReadBytes(n); }
				if (b == null) return DBNull.Value;
				return t == 0xE7 || t == 0xEF ? Encoding.Unicode.GetString(b) : Encoding.Latin1.GetString(b);
			}
			case 0x63: case 0x23: // NTEXT, TEXT
			{
				r.ReadInt32();
				r.ReadBytes(5);
				int n = r.ReadInt32();
				if (n < 0) return DBNull.Value;
				var b = r.ReadBytes(n);
				return t == 0x63 ? Encoding.Unicode.GetString(b) : Encoding.Latin1.GetString(b);
			}
			case 0x26: case 0x68: case 0x6D: // INTN, BITN, FLTN
			{
				r.ReadByte();
				int n = r.ReadByte();
				if (n == 0) return DBNull.Value;
				if (t == 0x6D) return n == 4 ? r.ReadSingle() : r.ReadDouble();
				return n == 1 ? r.ReadByte() : n == 2 ? r.ReadInt16() : n == 4 ? r.ReadInt32() : (object)r.ReadInt64();
			}
			// Types other than these, such as datetime or decimal, throw here; Run catches this,
			// logs it and closes the connection, where SQL Server would accept them.
			default: throw new NotSupportedException("Parameter type 0x" + t.ToString("X2") + " is not supported.");
		}
	}

	static byte[] ReadPlp(BinaryReader r)
	{
		if (r.ReadUInt64() == ulong.MaxValue) return null;
		var ms = new MemoryStream();
		for (int n; (n = r.ReadInt32()) != 0; ) ms.Write(r.ReadBytes(n), 0, n);
		return ms.ToArray();
	}

	void Execute(string sql, Dictionary<string, object> pars, bool rpc)
	{
		sql = Regex.Replace(sql, @"(\bwith\s*)?\(\s*nolock\s*\)", " ", RegexOptions.IgnoreCase);
		byte doneToken = rpc ? (byte)0xFF : (byte)0xFD;
		try
		{
			lock (Program.DbLock)
			{
				using var cmd = Program.Db.CreateCommand();
				cmd.CommandText = sql;
				foreach (var p in pars) cmd.Parameters.AddWithValue(p.Key, p.Value);
				using var rd = cmd.ExecuteReader();
				do
				{
					if (rd.FieldCount == 0) continue;
					var rows = new List<object[]>();
					while (rd.Read())
					{
						var v = new object[rd.FieldCount];
						rd.GetValues(v);
						rows.Add(v);
					}
					WriteResult(rd, rows);
					Done(doneToken, DoneMore | DoneCount, rows.Count);
				} while (rd.NextResult());
				int affected = rd.RecordsAffected;
				if (rpc)
				{
					Done(0xFF, (ushort)(DoneMore | (affected >= 0 ? DoneCount : 0)), Math.Max(affected, 0), 0xC3);
					w.Write((byte)0x79);
					w.Write(0);
					Done(0xFE, 0, 0);
				}
				else Done(0xFD, affected >= 0 ? DoneCount : (ushort)0, Math.Max(affected, 0), 0xC3);
			}
		}
		catch (SqliteException ex)
		{
			var m = Regex.Replace(ex.Message, @"^SQLite Error \d+: '(.*)'\.$", "$1", RegexOptions.Singleline);
			Match x;
			// Only missing-table, missing-column and syntax messages are mapped to SQL Server
			// error numbers. Any other SQLite failure goes back as error 50000 with the SQLite
			// text.
			if ((x = Regex.Match(m, "no such table: (\\S+)")).Success) Error(208, 16, "Invalid object name '" + x.Groups[1].Value + "'.");
			else if ((x = Regex.Match(m, "no such column: (\\S+)")).Success) Error(207, 16, "Invalid column name '" + x.Groups[1].Value + "'.");
			else if ((x = Regex.Match(m, "near \"(.+)\": syntax error")).Success) Error(102, 15, "Incorrect syntax near '" + x.Groups[1].Value + "'.");
			else Error(50000, 16, m);
			Done(rpc ? (byte)0xFE : (byte)0xFD, DoneError, 0);
		}
	}

	// ---- tokens ----

	// Column kinds: 'i' INT (4) / BIGINT (8), 'f' FLOAT, 's' NVARCHAR(4000), 'm' NVARCHAR(MAX).
	void WriteResult(SqliteDataReader rd, List<object[]> rows)
	{
		int n = rd.FieldCount;
		var kinds = new char[n];
		w.Write((byte)0x81);
		w.Write((ushort)n);
		for (int i = 0; i < n; i++)
		{
			string decl = "";
			try { decl = rd.GetDataTypeName(i).ToUpperInvariant(); } catch (Exception) { }
			var vals = rows.Select(row => row[i]).Where(v => v != DBNull.Value).ToList();
			bool isInt = decl.Contains("INT") || decl == "" && vals.Count > 0 && vals.All(v => v is long);
			bool isReal = decl.Contains("REAL") || decl.Contains("FLOA") || decl.Contains("DOUB") || decl == "" && vals.Count > 0 && vals.All(v => v is double);
			w.Write(0u); // user type
			w.Write((ushort)1); // nullable
			if (isInt && vals.All(v => v is long))
			{
				bool big = decl.Contains("BIGINT") || vals.Any(v => (long)v < int.MinValue || (long)v > int.MaxValue);
				kinds[i] = big ? 'I' : 'i';
				w.Write((byte)0x26);
				w.Write((byte)(big ? 8 : 4));
			}
			else if (isReal && vals.All(v => v is double || v is long))
			{
				kinds[i] = 'f';
				w.Write((byte)0x6D);
				w.Write((byte)8);
			}
			else
			{
				// Result columns are sent only as INT, BIGINT, FLOAT or NVARCHAR. Any other value,
				// including blobs turned into hex text by Text, goes out as NVARCHAR, where SQL
				// Server would send the column's own type.
				kinds[i] = vals.Any(v => Text(v).Length > 4000) ? 'm' : 's';
				w.Write((byte)0xE7);
				w.Write((ushort)(kinds[i] == 'm' ? 0xFFFF : 8000));
				w.Write(Collation);
			}
			BVarChar(rd.GetName(i));
		}
		foreach (var row in rows)
		{
			w.Write((byte)0xD1);
			for (int i = 0; i < n; i++)
			{
				object v = row[i];
				bool isNull = v == DBNull.Value;
				switch (kinds[i])
				{
					case 'i': w.Write((byte)(isNull ? 0 : 4)); if (!isNull) w.Write((int)(long)v); break;
					case 'I': w.Write((byte)(isNull ? 0 : 8)); if (!isNull) w.Write((long)v); break;
					case 'f': w.Write((byte)(isNull ? 0 : 8)); if (!isNull) w.Write(Convert.ToDouble(v)); break;
					case 's':
						if (isNull) w.Write((ushort)0xFFFF);
						else { var b = Encoding.Unicode.GetBytes(Text(v)); w.Write((ushort)b.Length); w.Write(b); }
						break;
					default:
						if (isNull) w.Write(ulong.MaxValue);
						else
						{
							var b = Encoding.Unicode.GetBytes(Text(v));
							w.Write((ulong)b.Length);
							if (b.Length > 0) { w.Write(b.Length); w.Write(b); }
							w.Write(0);
						}
						break;
				}
			}
		}
	}

	static string Text(object v) => v is byte[] b ? Convert.ToHexString(b) : Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);

	// curCmd 0xC1 marks a SELECT count, which SqlClient leaves out of RecordsAffected.
	void Done(byte token, ushort status, long count, ushort curCmd = 0xC1)
	{
		w.Write(token);
		w.Write(status);
		w.Write(curCmd);
		w.Write(count);
	}

	void Error(int number, byte cls, string text)
	{
		string server = "127.0.0.1";
		w.Write((byte)0xAA);
		w.Write((ushort)(4 + 1 + 1 + 2 + text.Length * 2 + 1 + server.Length * 2 + 1 + 4));
		w.Write(number);
		w.Write((byte)1);
		w.Write(cls);
		w.Write((ushort)text.Length);
		w.Write(Encoding.Unicode.GetBytes(text));
		BVarChar(server);
		BVarChar("");
		w.Write(1);
	}

	void EnvChange(byte type, string value, string old)
	{
		w.Write((byte)0xE3);
		w.Write((ushort)(1 + 1 + value.Length * 2 + 1 + old.Length * 2));
		w.Write(type);
		BVarChar(value);
		BVarChar(old);
	}

	void BVarChar(string s)
	{
		w.Write((byte)s.Length);
		w.Write(Encoding.Unicode.GetBytes(s));
	}

	static byte[] BE16(int v) => new[] { (byte)(v >> 8), (byte)v };
}
