/*
 * Reads, builds and edits connection strings, tests a connection, asks SQL Server whether a named
 * database exists, runs an external tool to script a database to a file, and compares two script
 * files into an HTML table (through CYVETO.Framework.Utilities.ScriptDiff). The connection string
 * helpers share one key=value; format, so a string from BuildSQLConnectionString can be read back
 * by GetValueFromConnectionString and extended by SetValueInConnectionString. All members are
 * static and keep no state between calls.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Diagnostics;

namespace NorthwindSQLDeploy.zsValidate.Backend
{
	public sealed class DBUtils
	{
		public DBUtils()
		{
		}

		// Compares the two scripts passed in as filenames (the comparison is CYVETO.Framework.Utilities.ScriptDiff).
		static public bool CompareScripts(string script1, string script2, HttpResponse Response, out string differenceText)
		{
			differenceText = "";
			bool same = CYVETO.Framework.Utilities.ScriptDiff.CompareScripts(script1, script2, ref differenceText);
			Response.Write("Done");
			return same;
		}



		// Determine the value of an item in a connection string, returns empty string if not found
		static public string GetValueFromConnectionString(string ConnectionString, string item)
		{
			// The key is matched case-insensitively, and the value runs lazily up to the first ';'
			// or the end. Example: "Data Source=srv;Initial Catalog=db" with "Initial Catalog"
			// gives "db". The key is used as a regex pattern and must sit right before '=' with no
			// space between them.
			System.Text.RegularExpressions.Regex myRegex = new System.Text.RegularExpressions.Regex(item+"=(.*?)(;|$)", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
			System.Text.RegularExpressions.Match myMatch = myRegex.Match(ConnectionString);
			if (myMatch.Success)
			{
				return myMatch.Groups[1].Value;
			}
			return "";
		}

		// Wraps a command line argument in quotes so it cannot add further switches
		private static string QuoteArgument(string value)
		{
			// Example: the value ab"c becomes the argument "ab\"c", so spaces or quotes in a value
			// stay inside one argument.
			return "\"" + value.Replace("\"", "\\\"") + "\"";
		}

		static public void ScriptDatabase(string ConnectionString, HttpResponse Response, string ScriptURL)
		{	
			string server = DBUtils.GetValueFromConnectionString(ConnectionString,"Data Source");
			string database = DBUtils.GetValueFromConnectionString(ConnectionString,"Initial Catalog");
			string integratedSecurity = DBUtils.GetValueFromConnectionString(ConnectionString,"Integrated Security");
			string username = DBUtils.GetValueFromConnectionString(ConnectionString,"User ID");
			string password = DBUtils.GetValueFromConnectionString(ConnectionString,"Password");
			Response.Write("<br>&nbsp;&nbsp;&nbsp;&nbsp;Scripting "+database+" on "+server+" ...");
			// Flush pushes the progress text to the browser now, before the request blocks on the
			// external process.
			Response.Flush();

			
			// variable to script to
			string scriptName=ScriptURL;

			ProcessStartInfo startInfo = new ProcessStartInfo();
			startInfo.FileName = AppDomain.CurrentDomain.BaseDirectory + "Reconcile/scptxfr.exe";
			// The tool runs from the Reconcile folder under the application's base directory and
			// writes the script to scriptName.
			startInfo.Arguments = " /s " + QuoteArgument(server) + " /d " + QuoteArgument(database) + " /H /f " + QuoteArgument(scriptName) + " ";
			// Any non-empty Integrated Security value, including False, selects /I. Otherwise only
			// the password is passed, with /P.
			if (integratedSecurity.Length > 0)
			{
				startInfo.Arguments += " /I ";
			}
			else
			{
				startInfo.Arguments += "/P " + QuoteArgument(password);
			}
			startInfo.CreateNoWindow = true;
			startInfo.WindowStyle = ProcessWindowStyle.Hidden;
			startInfo.UseShellExecute = true;

			// Allows us to wait for the process to end
			Process process = Process.Start(startInfo);
			// Blocks the request until the tool exits, so the tool has finished writing the script
			// file before the method returns.
			process.WaitForExit();
			process.Dispose();

			Response.Write("&nbsp; Done. ");
			Response.Flush();
		}


		/// <summary>
		/// Updates or Adds an item in a connection string, e.g. SetValueInConnectionString(con,"Password","newpassword");
		/// </summary>
		/// <param name="connectionString">The connection string to update.</param>
		/// <param name="item">The item to replace / add.</param>
		/// <param name="itemValue">The new value of the item.</param>
		/// <returns>The updated connnection string.</returns>
		static public string SetValueInConnectionString(string connectionString, string item, string itemValue)
		{
			// Unlike GetValueFromConnectionString, this pattern is case-sensitive, so "password="
			// is not found when looking for "Password".
			System.Text.RegularExpressions.Regex myRegex = new System.Text.RegularExpressions.Regex(item+"=(.*?)(;|$)");
			System.Text.RegularExpressions.Match myMatch = myRegex.Match(connectionString);
			if (myMatch.Success)
			{
				// Every match is replaced with item=value; and a ';' is added even where the old
				// value ended the string. Example: "User ID=a;Password=b" with Password set to c
				// gives "User ID=a;Password=c;". A '$' in the value is doubled so it stays literal.
				return myRegex.Replace(connectionString, String.Format(item+"={0};",itemValue.Replace("$", "$$")));
			}
			// An absent key is appended. This relies on the string already ending in ';', as every
			// string from BuildSQLConnectionString does.
			return connectionString+item+"="+itemValue+";";
			
		}


		// Determines if the database already exists
		static public bool DoesDatabaseExist(string database, string masterConnectionString)
		{
			System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(masterConnectionString);
			try
			{
				connection.Open();
				// sp_databases lists the databases on the server. Names are compared below with
				// exact, case-sensitive string equality.
				SqlCommand cmd = new SqlCommand("sp_databases",connection);
				cmd.CommandType = CommandType.StoredProcedure;
				SqlDataReader reader = cmd.ExecuteReader();
				while(reader.Read())
				{
					if (reader["DATABASE_NAME"].ToString()==database)
					{
						return true;
					}
				}
			}
			catch
			{
			}
			finally
			{
				// Runs on every exit, including the early return of true. Any failure, such as a
				// refused connection, is swallowed by the empty catch and reported as false.
				connection.Close();
			}
			
			return false;
		}

		// Determines if a connection string is valid, outputs an error message.
		// return value is false if connection fails.
		static public bool IsConnectionValid(string ConnectionString, out string error)
		{
			error = "Connection Valid";
			// error starts as the success text and is overwritten only for a SqlException. Any
			// other exception, such as one thrown when a malformed string is assigned, leaves this
			// method.
			System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection();
			try
			{
				connection.ConnectionString = ConnectionString;
				connection.Open();
			}
			catch(System.Data.SqlClient.SqlException exp)
			{
				error = "Connection Error : "+exp.Message;
				return false;
			}
			finally
			{
				connection.Close();
			}
			return true;
		}


		/// <summary>
		/// Creates a connection string
		/// </summary>
		/// <param name="integratedSec">show integrated security tag</param>
		/// <param name="saPassword">sa password</param>
		/// <param name="BlankPassword">show a blank password</param>
		/// <param name="username">show username</param>
		/// <param name="Server">server to connect to</param>
		/// <param name="Database">database to connect to</param>
		/// <returns>The connection string</returns>
		static public string BuildSQLConnectionString(bool integratedSec, string saPassword,  bool BlankPassword, string username, string Server, string Database)
		{
			// With pooling off, Close ends the server connection instead of returning it to a
			// pool. Example: integratedSec false, username sa, BlankPassword true, Server srv and
			// Database "" give "Pooling=False;User ID=sa;Data Source=srv;". Every part ends in
			// ';'.
			string connectionString = "Pooling=False;";
			if (integratedSec)
				connectionString+="Integrated Security=SSPI;";
			else
			{
				connectionString+="User ID="+username+";";
				if (!BlankPassword)
				{
					connectionString+="Password="+saPassword+";";
				}
			}
			connectionString+="Data Source="+Server+";";
			// For an empty name Initial Catalog is left out, and the server uses the login's
			// default database.
			if (Database.Length>0)
			{
				connectionString+="Initial Catalog="+Database+";";
			}
		
			return connectionString;
		}

		
	}
}
