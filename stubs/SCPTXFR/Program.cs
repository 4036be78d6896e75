/*
 * Stand-in for SQL Server's SCPTXFR.exe, which scripts a database out to a .sql file. Switches:
 * /s server /d database, /I (Integrated Security) or /P password (as sa), /f file; /H and /A are
 * accepted. It writes each object's definition from the server's catalog (sysobjects and
 * syscomments), in name order, each followed by a GO line, with CRLF line ends.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Text;

class Program
{
	static int Main(string[] args)
	{
		string server = "(local)", database = "master", file = null, login = "Integrated Security=SSPI";
		for (int i = 0; i < args.Length; i++)
		{
			switch (args[i].ToUpperInvariant())
			{
				case "/S": server = args[++i]; break;
				case "/D": database = args[++i]; break;
				case "/F": file = args[++i]; break;
				case "/I": login = "Integrated Security=SSPI"; break;
				case "/P": login = "User ID=sa;Password=" + args[++i]; break;
			}
		}
		if (file == null)
		{
			Console.Error.WriteLine("usage: SCPTXFR /s server /d database (/I | /P password) /f file [/H] [/A]");
			return 1;
		}
		StringBuilder script = new StringBuilder();
		try
		{
			using (SqlConnection cn = new SqlConnection("Data Source=" + server + ";Initial Catalog=" + database + ";" + login + ";Pooling=False"))
			{
				cn.Open();
				SqlCommand cmd = new SqlCommand("SELECT o.name, c.text FROM sysobjects o INNER JOIN syscomments c ON o.id = c.id ORDER BY o.name", cn);
				using (SqlDataReader dr = cmd.ExecuteReader())
				{
					while (dr.Read())
						script.Append(dr.GetString(1).Trim().Replace("\r\n", "\n").Replace("\n", "\r\n")).Append("\r\nGO\r\n");
				}
			}
		}
		catch (Exception ex)
		{
			Console.Error.WriteLine(ex.Message);
			return 1;
		}
		File.WriteAllText(file, script.ToString());
		return 0;
	}
}
