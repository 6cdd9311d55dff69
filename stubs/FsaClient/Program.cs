// Stand-in for the bundled Java and the FSA client jar (C:\FSA\jre1.5.0_14\bin\java.exe -jar ...).
// Usage: java -jar <jar> <URL> <VIN> <GUID> <JDBC URL>
// Looks the VIN up in its own campaign list (the URL is never called) and writes the stk_FSA rows
// of that GUID to the server, user and password of the JDBC URL.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

static class Program
{
	// Campaign list: VIN, code, description.
	static readonly string[][] Campanii =
	{
		new[] { "TSTFSA00000000001", "21S12", "Inlocuire pompa de combustibil" },
		new[] { "TSTFSA00000000001", "22B07", "Actualizare program modul motor" },
		new[] { "TSTFSA00000000003", "23C41", "Verificare fixare centura spate" },
	};

	static int Main(string[] args)
	{
		if (args.Length != 6 || args[0] != "-jar")
		{
			Console.Error.WriteLine("usage: java -jar <jar> <URL> <VIN> <GUID> <JDBC URL>");
			return 2;
		}
		string vin = args[3], guid = args[4];
		try
		{
			var coduri = new List<string[]>();
			foreach (var c in Campanii)
				if (string.Equals(c[0], vin, StringComparison.OrdinalIgnoreCase))
					coduri.Add(c);
			using (var con = new SqlConnection(ConnectionString(args[5])))
			{
				con.Open();
				if (coduri.Count == 0)
					Insert(con, guid, vin, null, null, 0);
				foreach (var c in coduri)
					Insert(con, guid, vin, c[1], c[2], coduri.Count);
			}
			return 0;
		}
		catch (Exception ex)
		{
			Console.Error.WriteLine(ex.Message);
			return 1;
		}
	}

	// jdbc:sqlserver://host[:port|,port];key=value;... -> a SqlClient connection string.
	static string ConnectionString(string url)
	{
		const string prefix = "jdbc:sqlserver://";
		if (!url.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
			throw new ArgumentException("Not a SQL Server JDBC URL: " + url);
		var parts = url.Substring(prefix.Length).Split(';');
		var b = new SqlConnectionStringBuilder { DataSource = parts[0].Replace(':', ',') };
		for (int i = 1; i < parts.Length; i++)
		{
			int eq = parts[i].IndexOf('=');
			if (eq < 0) continue;
			string key = parts[i].Substring(0, eq).ToLowerInvariant(), value = parts[i].Substring(eq + 1);
			if (key == "user") b.UserID = value;
			else if (key == "password") b.Password = value;
			else if (key == "databasename") b.InitialCatalog = value;
		}
		return b.ConnectionString;
	}

	static void Insert(SqlConnection con, string guid, string vin, string cod, string descriere, int total)
	{
		var cmd = new SqlCommand("INSERT INTO stk_FSA (IdTranzactie, VIN, Cod, Descriere, TotalCoduri) " +
			"VALUES (@IdTranzactie, @VIN, @Cod, @Descriere, @TotalCoduri)", con);
		cmd.Parameters.AddWithValue("@IdTranzactie", guid);
		cmd.Parameters.AddWithValue("@VIN", vin);
		cmd.Parameters.AddWithValue("@Cod", (object)cod ?? DBNull.Value);
		cmd.Parameters.AddWithValue("@Descriere", (object)descriere ?? DBNull.Value);
		cmd.Parameters.AddWithValue("@TotalCoduri", total);
		cmd.ExecuteNonQuery();
	}
}
