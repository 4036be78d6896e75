/*
 * Compares the latest script name recorded in the database change log with the alphabetically last
 * .sql file in a folder. Set strCnn and strSQLScriptPath before calling IsNewVersion, which also
 * fills both version properties.
 */
using System;
using System.IO;
using System.Collections;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;

namespace RenriVia
{
	public class ClientUtil
	{
		private string mstrCurrentDatabaseVersion = "";
		private string mstrNewDatabaseVersion   = "";

		public string strCnn;
		public string strSQLScriptPath;

		public ClientUtil () {}

		public string CurrentDatabaseVersion
		{
			get {return mstrCurrentDatabaseVersion;}
		}

		public string NewDatabaseVersion
		{
			get {return mstrNewDatabaseVersion;}
		}

		public bool IsNewVersion()
		{
			//Get the current Database Version
			SqlConnection cnn = new SqlConnection(strCnn);
			string strCurrentDatabaseVersion = "";
			DirectoryInfo diScripts;
			// The connection is closed in the finally, also when the query or the path fails.
			try
			{
				cnn.Open();

				SqlCommand cmdEval = new SqlCommand("SELECT ScriptFile FROM _zsDataVersion ORDER BY ChangeId DESC",cnn);
				SqlDataReader reader;
				reader = cmdEval.ExecuteReader();
				// Only the first row is read, and the descending ChangeId order makes it the newest;
				// an empty log leaves the current version empty.
				if (reader.Read())
				{
					strCurrentDatabaseVersion = reader["ScriptFile"].ToString();
				}

				//Get the new database version from the SQL directory on this machine
				diScripts = new DirectoryInfo(strSQLScriptPath);
			}
			finally
			{
				cnn.Close();
			}
		
			ArrayList alFiles = new ArrayList();
			foreach (FileInfo file in diScripts.GetFiles("*.sql")) 
			{
				alFiles.Add(file.Name.Trim().ToLower());
			}
			if (alFiles.Count == 0) // there are no SQL files
				throw new Exception("There are no SQL files in this directory");
			
			//the last alphabetical file in the sql directory is the latest database
			alFiles.Sort();
			// Sorting is by string, so v10.sql comes before v9.sql.
			mstrNewDatabaseVersion = alFiles[alFiles.Count-1].ToString();

			mstrCurrentDatabaseVersion = strCurrentDatabaseVersion.Trim().ToLower();

			// Both names are trimmed and lowercased, so case differences don't count; any mismatch
			// returns true, even if the folder's script is older.
			if (mstrNewDatabaseVersion != mstrCurrentDatabaseVersion)
				return true;
			else
				return false;
		}
	}
}
