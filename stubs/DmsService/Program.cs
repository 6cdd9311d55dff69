// Stand-in for the DMS web service that MTOM_Library.MtomWebService.MTOM calls: SOAP 1.1
// document/literal over HTTP on 127.0.0.1, data in SQLite, file bytes in a folder.
// Usage: DmsService --port N [--data DIR]; the client's URL is http://127.0.0.1:N/DMS.asmx
using System.Data;
using System.Globalization;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using Microsoft.Data.Sqlite;

// Serves SOAP requests one at a time from a single loop. The arguments pick the port and the data
// folder, and Dms.Open creates the files folder and a SQLite database, running seed.sql when the
// database file did not exist before. Handle takes the first child of the envelope's Body as the
// method and its child elements as text arguments. It refuses every method but Ping and Connect
// unless the request carries a DMSSession cookie that Connect put into the in-memory sessions
// table. Results go back inside the method's Response and Result elements; an exception becomes a
// soap:Fault with status 500, and the loop keeps running.
int port = 8080;
string dataDir = Path.Combine(AppContext.BaseDirectory, "data");
for (int i = 0; i + 1 < args.Length; i += 2)
	if (args[i] == "--port") port = int.Parse(args[i + 1]);
	else if (args[i] == "--data") dataDir = args[i + 1];
Dms.Open(dataDir);
var http = new HttpListener();
http.Prefixes.Add($"http://127.0.0.1:{port}/");
http.Start();
Console.WriteLine($"DMS listening on http://127.0.0.1:{port}/DMS.asmx");
while (true)
{
	var ctx = http.GetContext();
	try { Dms.Handle(ctx); }
	catch (Exception e) { Console.Error.WriteLine(e.Message); }
	finally { ctx.Response.Close(); }
}

static class Dms
{
	const string Ns = "http://tempuri.org/", SoapNs = "http://schemas.xmlsoap.org/soap/envelope/", Cookie = "DMSSession";
	static SqliteConnection db;
	static string filesDir;
	static readonly Dictionary<string, int> sessions = new();
	static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

	public static void Open(string dataDir)
	{
		filesDir = Path.Combine(dataDir, "files");
		Directory.CreateDirectory(filesDir);
		string dbPath = Path.Combine(dataDir, "dms.db");
		bool seed = !File.Exists(dbPath);
		db = new SqliteConnection("Data Source=" + dbPath);
		db.Open();
		if (seed) Exec(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "seed.sql")));
	}

	public static void Handle(HttpListenerContext ctx)
	{
		object result = null;
		string fault = null, method = "";
		try
		{
			var call = XDocument.Load(ctx.Request.InputStream).Root.Elements().First(e => e.Name.LocalName == "Body").Elements().First();
			method = call.Name.LocalName;
			string A(string n) => call.Elements().FirstOrDefault(e => e.Name.LocalName == n)?.Value ?? "";
			int I(string n) => int.Parse(A(n), Inv);
			if (method != "Ping" && method != "Connect" && !(ctx.Request.Cookies[Cookie] is { } c && sessions.ContainsKey(c.Value)))
				throw new Exception("Sesiune invalida: conectati-va din nou!");
			result = method switch
			{
				"Ping" => null,
				"Connect" => Connect(A("user"), A("password"), ctx.Response),
				"DMS_GetNomMetadate" => Set(Q("Categorii", "SELECT Id, Denumire FROM DM_Categorii ORDER BY Id"),
					Q("TipuriCamp", "SELECT Id, Denumire FROM DM_TipCamp ORDER BY Id"),
					Q("Definitii", "SELECT IdTipDetaliu, IdCategorie, IdTipCamp, DenumireCamp, NoDecimalDigits, SQLSource FROM DM_TipDetaliu ORDER BY IdTipDetaliu")),
				"DMS_UpdateNomMetadate" => UpdateNom(A("xml")),
				"GetDMSMetadate" => Metadate(A("GUIDFile")),
				"GetDMS_UserGrp" => Set(Q("UserGrp", "SELECT * FROM DM_UserGrp ORDER BY isUser, Nume")),
				"GetDMS_UserGrp_For_FileFolder" => UserGrpFor(A("GUIDFile"), I("IdFolder")),
				"GetDMS_Drepturi_For_FileFolder" => Drepturi(A("GUIDFile"), I("IdFolder"), I("IdUser"), I("IdGrup")),
				"ADD_UserGrpRights_To_FileFolder" => AddRights(I("IdGrup"), I("IdUser"), A("GUIDFile"), I("IdFolder"), A("xml")),
				"GetDMSFiles" => Files(A("filter")),
				"DMS_SaveMetadate" => SaveMetadate(A("GUIDFile"), A("xml")),
				"GetFileSize" => File.Exists(BytesPath(A("GUIDFile"))) ? new FileInfo(BytesPath(A("GUIDFile"))).Length : 0L,
				"UploadChunk" => Upload(A("GUIDFile"), I("IdFolder"), A("FileName"), long.Parse(A("Offset"), Inv), Convert.FromBase64String(A("Buffer"))),
				"DownloadChunk" => Download(A("GUIDFile"), long.Parse(A("Offset"), Inv), I("BufferSize")),
				"GetFileHash" => Convert.ToHexStringLower(MD5.HashData(File.ReadAllBytes(ExistingBytes(A("GUIDFile"))))),
				_ => throw new Exception("Metoda necunoscuta: " + method)
			};
		}
		catch (Exception e) { fault = e.Message; }

		var ms = new MemoryStream();
		using (var w = XmlWriter.Create(ms, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
		{
			w.WriteStartElement("soap", "Envelope", SoapNs);
			w.WriteStartElement("soap", "Body", SoapNs);
			if (fault != null)
			{
				w.WriteStartElement("soap", "Fault", SoapNs);
				w.WriteElementString("faultcode", "soap:Server");
				w.WriteElementString("faultstring", fault);
				w.WriteEndElement();
			}
			else
			{
				w.WriteStartElement(method + "Response", Ns);
				if (result != null)
				{
					w.WriteStartElement(method + "Result", Ns);
					switch (result)
					{
						case DataSet ds: ((IXmlSerializable)ds).WriteXml(w); break;
						case byte[] b: w.WriteBase64(b, 0, b.Length); break;
						case bool b: w.WriteString(b ? "true" : "false"); break;
						default: w.WriteString(Convert.ToString(result, Inv)); break;
					}
					w.WriteEndElement();
				}
				w.WriteEndElement();
			}
			w.WriteEndDocument();
		}
		ctx.Response.StatusCode = fault == null ? 200 : 500;
		ctx.Response.ContentType = "text/xml; charset=utf-8";
		ctx.Response.ContentLength64 = ms.Length;
		ctx.Response.OutputStream.Write(ms.GetBuffer(), 0, (int)ms.Length);
	}

	static string Connect(string user, string password, HttpListenerResponse resp)
	{
		if (Scalar("SELECT IdUtilizator FROM DM_Utilizatori WHERE Nume = @p0 AND Parola = @p1", user, password) is not long id)
			throw new Exception("Utilizator sau parola incorecta!");
		string token = Guid.NewGuid().ToString("N");
		sessions[token] = (int)id;
		resp.AppendHeader("Set-Cookie", $"{Cookie}={token}; path=/");
		return token;
	}

	static bool UpdateNom(string xml)
	{
		var form = XElement.Parse(xml);
		foreach (var f in form.Elements("Fisier"))
		{
			string V(string n) => (string)f.Element(n) ?? "";
			object[] v = { int.Parse(V("IdCategorie"), Inv), int.Parse(V("IdTipCamp"), Inv), V("DenumireCamp"),
				(int)decimal.Parse(V("NoDecimalDigits"), Inv), V("SQLSource"), int.Parse(V("IdTipDetaliu"), Inv) };
			Exec((int)v[5] == 0
				? "INSERT INTO DM_TipDetaliu (IdCategorie, IdTipCamp, DenumireCamp, NoDecimalDigits, SQLSource) VALUES (@p0, @p1, @p2, @p3, @p4)"
				: "UPDATE DM_TipDetaliu SET IdCategorie = @p0, IdTipCamp = @p1, DenumireCamp = @p2, NoDecimalDigits = @p3, SQLSource = @p4 WHERE IdTipDetaliu = @p5", v);
		}
		foreach (var d in form.Elements("Sterge"))
		{
			int id = int.Parse((string)d.Element("IdTipDetaliu"), Inv);
			Exec("DELETE FROM DM_Metadate WHERE IdTipDetaliu = @p0", id);
			Exec("DELETE FROM DM_TipDetaliu WHERE IdTipDetaliu = @p0", id);
		}
		return true;
	}

	static DataSet Metadate(string guid)
	{
		var t = Q("DMSMetadata", @"SELECT t.IdTipDetaliu, t.DenumireCamp, t.IdTipCamp, t.NoDecimalDigits, m.Valoare, m.ValoareData, t.SQLSource, t.Height, c.Denumire AS Categorie
			FROM DM_TipDetaliu t LEFT JOIN DM_Categorii c ON c.Id = t.IdCategorie
			LEFT JOIN DM_Metadate m ON m.IdTipDetaliu = t.IdTipDetaliu AND m.IdFisier = (SELECT IdFisier FROM DM_Fisiere WHERE GUIDFile = @p0)
			ORDER BY t.IdCategorie, t.IdTipDetaliu", guid);
		var ds = Set(t);
		foreach (DataRow r in t.Rows)
			if ((int)r["IdTipCamp"] is 3 or 5 && r["SQLSource"] is string sql && sql.Trim() != "")
				ds.Tables.Add(Q("DMSParameter_" + r["IdTipDetaliu"], sql, null, true));
		return ds;
	}

	static DataSet UserGrpFor(string guid, int idFolder)
	{
		var (g, f) = Item(guid, idFolder);
		return Set(Q("UserGrp", @"SELECT v.* FROM DM_UserGrp v JOIN DM_Acces a ON a.IdUserGrup = v.IdUserGrup AND a.isUser = v.isUser
			WHERE a.GUIDFile = @p0 AND a.IdFolder = @p1 ORDER BY v.isUser, v.Nume", g, f));
	}

	static DataSet Drepturi(string guid, int idFolder, int idUser, int idGrup)
	{
		var (g, f) = Item(guid, idFolder);
		return Set(Q("Drepturi", @"SELECT d.IdDrept, EXISTS (SELECT 1 FROM DM_Acces a JOIN DM_AccesDrepturi ad ON ad.IdAcces = a.IdAcces
			WHERE a.GUIDFile = @p0 AND a.IdFolder = @p1 AND a.IdUserGrup = @p2 AND a.isUser = @p3 AND ad.IdDrept = d.IdDrept) AS Selectat, d.Denumire AS Drept
			FROM DM_Drepturi d ORDER BY d.IdDrept", g, f, idUser != 0 ? idUser : idGrup, idUser != 0 ? 1 : 0));
	}

	// IdGrup carries the user or group id, IdUser says which (1 user, 0 group); xml lists the rights the entry gets.
	static object AddRights(int id, int isUser, string guid, int idFolder, string xml)
	{
		var (g, f) = Item(guid, idFolder);
		Exec("INSERT OR IGNORE INTO DM_Acces (GUIDFile, IdFolder, IdUserGrup, isUser) VALUES (@p0, @p1, @p2, @p3)", g, f, id, isUser);
		var acces = Scalar("SELECT IdAcces FROM DM_Acces WHERE GUIDFile = @p0 AND IdFolder = @p1 AND IdUserGrup = @p2 AND isUser = @p3", g, f, id, isUser);
		Exec("DELETE FROM DM_AccesDrepturi WHERE IdAcces = @p0", acces);
		foreach (var r in XElement.Parse(xml).Elements("IdRight"))
			Exec("INSERT OR IGNORE INTO DM_AccesDrepturi (IdAcces, IdDrept) VALUES (@p0, @p1)", acces, int.Parse(r.Value, Inv));
		return null;
	}

	// The filter is the client's SQL text as a string literal's content (quotes doubled) with SQL Server's (nolock) hint.
	static DataSet Files(string filter)
	{
		string sql = "SELECT IdFisier, GUIDFile, IdFolder, Denumire, Marime, Data FROM DM_Fisiere";
		if (filter.Trim() != "")
			sql += " WHERE IdFisier IN (" + Regex.Replace(filter.Replace("''", "'"), @"\(\s*nolock\s*\)", "", RegexOptions.IgnoreCase) + ")";
		return Set(Q("Fisiere", sql + " ORDER BY Denumire"));
	}

	static bool SaveMetadate(string guid, string xml)
	{
		var id = Scalar("SELECT IdFisier FROM DM_Fisiere WHERE GUIDFile = @p0", guid) ?? throw new Exception("Fisierul nu exista!");
		if (xml.Trim() == "") return true;
		foreach (var p in XElement.Parse(xml).Elements("Parametru"))
		{
			var data = DateTime.ParseExact((string)p.Element("ValoareData"), "MM/dd/yyyy", Inv);
			Exec(@"INSERT INTO DM_Metadate (IdFisier, IdTipDetaliu, Valoare, ValoareData, Vizibil) VALUES (@p0, @p1, @p2, @p3, -1)
				ON CONFLICT (IdFisier, IdTipDetaliu) DO UPDATE SET Valoare = excluded.Valoare, ValoareData = excluded.ValoareData, Vizibil = -1",
				id, int.Parse((string)p.Element("IdTipDetaliu"), Inv), (string)p.Element("Valoare") ?? "", data.ToString("yyyy-MM-dd HH:mm:ss", Inv));
		}
		return true;
	}

	static object Upload(string guid, int idFolder, string name, long offset, byte[] buffer)
	{
		string path = BytesPath(guid);
		Exec("INSERT OR IGNORE INTO DM_Fisiere (GUIDFile, IdFolder, Denumire) VALUES (@p0, @p1, @p2)", guid, idFolder, name);
		using (var fs = new FileStream(path, FileMode.OpenOrCreate, FileAccess.Write))
		{
			if (offset > fs.Length) throw new Exception($"Offset {offset} dupa sfarsitul fisierului ({fs.Length})!");
			fs.SetLength(offset);
			fs.Position = offset;
			fs.Write(buffer);
		}
		Exec("UPDATE DM_Fisiere SET Marime = @p0, Data = @p1 WHERE GUIDFile = @p2",
			new FileInfo(path).Length, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", Inv), guid);
		return null;
	}

	static byte[] Download(string guid, long offset, int size)
	{
		using var fs = File.OpenRead(ExistingBytes(guid));
		var buf = new byte[Math.Max(0, Math.Min(size, fs.Length - offset))];
		fs.Position = Math.Min(offset, fs.Length);
		fs.ReadExactly(buf);
		return buf;
	}

	// An item is a file when GUIDFile is given, else the folder IdFolder.
	static (string, int) Item(string guid, int idFolder) => guid != "" ? (guid, 0) : ("", idFolder);

	static string BytesPath(string guid) =>
		guid != "" && Path.GetFileName(guid) == guid ? Path.Combine(filesDir, guid) : throw new Exception("GUIDFile invalid!");

	static string ExistingBytes(string guid) =>
		File.Exists(BytesPath(guid)) ? BytesPath(guid) : throw new Exception("Fisierul nu exista!");

	static SqliteCommand Cmd(string sql, object[] v)
	{
		var cmd = db.CreateCommand();
		cmd.CommandText = sql;
		for (int i = 0; i < v.Length; i++) cmd.Parameters.AddWithValue("@p" + i, v[i] ?? DBNull.Value);
		return cmd;
	}

	static void Exec(string sql, params object[] v) { using var cmd = Cmd(sql, v); cmd.ExecuteNonQuery(); }

	static object Scalar(string sql, params object[] v) { using var cmd = Cmd(sql, v); return cmd.ExecuteScalar(); }

	static DataSet Set(params DataTable[] tables)
	{
		var ds = new DataSet();
		ds.Tables.AddRange(tables);
		return ds;
	}

	static DataTable Q(string name, string sql, params object[] v) => Q(name, sql, v, false);

	// Column types follow the column names for the service's own queries; allText makes every column a string.
	static DataTable Q(string name, string sql, object[] v, bool allText)
	{
		var t = new DataTable(name);
		using var cmd = Cmd(sql, v ?? []);
		using var r = cmd.ExecuteReader();
		for (int i = 0; i < r.FieldCount; i++)
		{
			string n = r.GetName(i);
			var c = t.Columns.Add(n, allText ? typeof(string) : n is "Marime" ? typeof(long) : n is "Data" or "ValoareData" ? typeof(DateTime)
				: n.StartsWith("Id") || n is "isUser" or "Selectat" or "Height" or "NoDecimalDigits" ? typeof(int) : typeof(string));
			if (c.DataType == typeof(DateTime)) c.DateTimeMode = DataSetDateTime.Unspecified;
		}
		while (r.Read())
		{
			var row = t.NewRow();
			for (int i = 0; i < r.FieldCount; i++)
				row[i] = r.IsDBNull(i) ? DBNull.Value : t.Columns[i].DataType == typeof(DateTime) ? r.GetDateTime(i)
					: Convert.ChangeType(r.GetValue(i), t.Columns[i].DataType, Inv);
			t.Rows.Add(row);
		}
		t.AcceptChanges();
		return t;
	}
}
