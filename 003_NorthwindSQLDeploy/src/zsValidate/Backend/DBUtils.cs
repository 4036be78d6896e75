/*
 * Reads, builds and edits connection strings, tests a connection, asks SQL Server whether a named
 * database exists, runs an external tool to script a database to a file, and compares two script
 * files into an HTML table. The connection string helpers share one key=value; format, so a string
 * from BuildSQLConnectionString can be read back by GetValueFromConnectionString and extended by
 * SetValueInConnectionString. Script comparison first runs a line diff. It then maps each changed
 * block back to the whole GO-delimited statements that contain it, using the private splitting and
 * lookup helpers. All members are static and keep no state between calls.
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

		// This method splits up a string that's delimited by "GO"'s, it returns a string array
		private static string[] SplitByGoes(string stringWithGos)
		{
			// Example: "SELECT 1\nGO\r\nSELECT 2" gives "SELECT 1" and "\n\r\nSELECT 2". Each
			// later piece starts at the newline before its GO, and the Replace below strips that
			// GO. An empty input yields an empty array.
			int currentPos=0;
			int newPos =0;
			System.Collections.ArrayList list = new System.Collections.ArrayList();

			while (newPos < stringWithGos.Length)
			{
				// currentPos sits on the "\n" of the previous marker, so searching from
				// currentPos+4 steps past "\nGO\r". Searching from currentPos itself would find
				// the same marker again, and the loop would never advance. With no further marker,
				// the rest of the string becomes the last piece.
				newPos = stringWithGos.IndexOf("\nGO\r",currentPos+4);
				if (newPos==-1)
				{
					newPos = stringWithGos.Length;
				}
				string TempString = stringWithGos.Substring(currentPos, newPos-currentPos);
				TempString = TempString.Replace("GO","");
				list.Add(TempString);
				currentPos = newPos;
			}
			return  (string[]) list.ToArray(typeof(string));
		}


		// Finds a SQL statement that is in a string array of GO delimited statements, returns the values
		// from that array
		private static string FindGoWithText(string[] gos,string text)
		{
			// Line-break characters are trimmed from both ends of the search text and of each
			// statement, so pieces cut at different points still compare. The first statement
			// containing the text wins, and "" means none did. An empty text matches the first
			// statement, because IndexOf of an empty string is 0.
			text = text.Trim("\n\r".ToCharArray());
			foreach(string go in gos)
			{
				if (go.Trim("\n\r".ToCharArray()).IndexOf(text)!=-1)
				{
					return go.Trim("\n\r".ToCharArray());
				}
			}
			return "";
		}


		// Returns the line number of lineText in fullText.
		private static int GetLineNumber(string fullText, string lineText)
		{
			int lineNumber=0;
			// Counts the lines from the start through the first character of the first match.
			// Example: fullText "a\nb\nc" and lineText "c" give position 4, prefix "a\nb\nc" and 3
			// lines. When lineText is absent, position is -1, the prefix is empty and the result
			// is 1.
			int position = fullText.IndexOf(lineText);
			string tempString = fullText.Substring(0,position+1);
			string[] lines = tempString.Split("\n".ToCharArray());
			lineNumber=lines.Length;
			return lineNumber;
		}


		// Compares the two scripts passed in as filenames.
		static public bool CompareScripts(string script1, string script2, HttpResponse Response, out string differenceText)
		{
			// read in the files
			System.IO.StreamReader reader = new System.IO.StreamReader(script1);
			// From here on the path parameters hold the file contents instead of the names.
			script1 = reader.ReadToEnd();
			reader.Close();
			reader = new System.IO.StreamReader(script2);
			script2 = reader.ReadToEnd();
			reader.Close();

			var diff = new CYVETO.Framework.Utility.Diff.Diff();
			// Each difference carries lines from the first script in Value1, lines from the second
			// in Value2, and a DifferenceType. Either value may be null. The Count of this list
			// decides the return value.
			var differences = diff.Differences(script1.Split('\n'), script2.Split('\n'));
			Response.Write("Done");

			// Split the scripts into GO delimited SQL statements
			string[] gosScript1 = SplitByGoes(script1);
			string[] gosScript2 = SplitByGoes(script2);

			differenceText = "<br><b>Differences :</b><br><br><table border=0 cellspacing=0 cellpadding=4 ><tr bgcolor=#cccccc><th align=left>Difference Type</th><th align=left>SQL Statement</th></tr>";
			for (int i=0; i < differences.Count; i++)
			{
				string gos1 ="";
				if (differences[i].Value1 != null)
				{
					foreach(string line in differences[i].Value1)
					{
						gos1+=line+"\n";
					}
				}

				// The changed lines are rejoined and split at GO markers. Each fragment is then
				// replaced by the whole statement of the first script that contains it, so the
				// report shows complete statements rather than single lines. A fragment found in
				// no statement adds only "<br>".
				string[] tempGos1 = SplitByGoes(gos1);
				gos1="";
				foreach(string tempGo in tempGos1)
				{
					gos1+=FindGoWithText(gosScript1,tempGo)+"<br>";
				}

				
				string gos2 ="";
				if (differences[i].Value2 != null)
				{
					foreach(string line in differences[i].Value2)
					{
						gos2+=line+"\n";
					}
				}
				string[] tempGos2 = SplitByGoes(gos2);
				gos2="";
				foreach(string tempGo in tempGos2)
				{
					gos2+=FindGoWithText(gosScript2,tempGo)+"\n";
				}

				// A leading "<br>" appears when the first fragment matched no statement. It is cut
				// so the cell does not open with a blank line.
				if (gos1.StartsWith("<br>"))
				{
					gos1 = gos1.Remove(0,4);
				}
				if (gos2.StartsWith("<br>"))
				{
					gos2 = gos2.Remove(0,4);
				}

				// Row colour follows the difference type: green for Added, red for Deleted and
				// yellow otherwise. The second switch shows only the new statements for Added,
				// only the old ones for Deleted, and both for any other type.
				switch(differences[i].DifferenceType)
				{
					case CYVETO.Framework.Utility.Diff.DifferenceTypes.Added:
						differenceText += "<tr bgcolor=#40f040>";
						break;
					case CYVETO.Framework.Utility.Diff.DifferenceTypes.Deleted:
						differenceText += "<tr bgcolor=#f04040>";
						break;
					default:
						differenceText += "<tr bgcolor=#f0f040>";
						break;
				}
				differenceText += "<td valign=top><b>";
				differenceText += differences[i].DifferenceType.ToString();
				differenceText += "</b></td>";
				differenceText += "<td>";

				switch(differences[i].DifferenceType)
				{
					case CYVETO.Framework.Utility.Diff.DifferenceTypes.Added:
						differenceText+=gos2;
						break;
					case CYVETO.Framework.Utility.Diff.DifferenceTypes.Deleted:
						differenceText+=gos1;
						break;
					default:
						differenceText += "<I><b>Changed From:</b></I><br>";
						differenceText += gos1;
						differenceText += "<br><I><b>Changed To:</I></b><br>";
						differenceText += gos2;
						break;
				}
				
				differenceText += "</td>";
				differenceText += "</tr>";
				differenceText += "<tr><td colspan=3 height=5 bgcolor=#cccccc></td></tr>";
			}
			differenceText += "</table>";
			// Line breaks and tabs from the scripts become HTML so that statement layout survives
			// in the browser. This runs over the whole table, markup included.
			differenceText = differenceText.Replace("\r\n","<br>");
			differenceText = differenceText.Replace("\t","&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;");

			// True only when the diff found nothing. differenceText then still holds an empty
			// table with just its header row.
			if (differences.Count==0)
			{
				return true;
			}
			else
			{
				return false;
			}
		}



		// Dermine the value of an item in a connection string, returns empty string if not found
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

			ProcessStartInfo proc = new ProcessStartInfo();
			proc.FileName = AppDomain.CurrentDomain.BaseDirectory + "Reconcile/scptxfr.exe";
			// The tool runs from the Reconcile folder under the application's base directory and
			// writes the script to scriptName.
			proc.Arguments = " /s " + QuoteArgument(server) + " /d " + QuoteArgument(database) + " /H /f " + QuoteArgument(scriptName) + " ";
			// Any non-empty Integrated Security value, including False, selects /I. Otherwise only
			// the password is passed, with /P.
			if (integratedSecurity.Length > 0)
			{
				proc.Arguments += " /I ";
			}
			else
			{
				proc.Arguments += "/P " + QuoteArgument(password);
			}
			proc.CreateNoWindow = true;
			proc.WindowStyle = ProcessWindowStyle.Hidden;
			proc.UseShellExecute = true;

			// Allows us to wait for the process to end
			Process ret = Process.Start(proc);
			// Blocks the request until the tool exits, so the tool has finished writing the script
			// file before the method returns.
			ret.WaitForExit();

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
				// gives "User ID=a;Password=c;".
				return myRegex.Replace(connectionString, String.Format(item+"={0};",itemValue));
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
