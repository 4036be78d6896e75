using System;
using System.Diagnostics;
using System.Data.SqlClient;
using System.Text.RegularExpressions;

namespace NorthwindSQLDeploy.zsValidate.UpdateBackend
{
	/// <summary>
	/// Summary description for DatabaseDifference.
	/// </summary>
	public class DatabaseDifference
	{
		// constructor
		public DatabaseDifference()
		{
			
		}
		
		// Command Line parser
		public static string GetValueFromQueryString(string strQueryString, string strString) 
		{
			Regex connStrRegEx	= new Regex(strString + "=(.*?)(;|$)", RegexOptions.IgnoreCase);
			Match connStrMatch 	= connStrRegEx.Match(strQueryString);
			
			if (connStrMatch.Success) 
			{
				return connStrMatch.Groups[1].Value;
			}
			else 
			{
				return "";
			}
		}		       

		// Test if a process works

		public static void testprocess() 
		{
			Process p								= new Process();
			ProcessStartInfo psi					= new ProcessStartInfo("mspaint.exe");
			psi.CreateNoWindow						= true;
			psi.UseShellExecute						= true;
			psi.WindowStyle							= ProcessWindowStyle.Hidden;
			p.StartInfo								= psi;
			p.Start();
			p.WaitForExit();
		}

		// Wraps a command line argument in quotes so it stays a single argument
		private static string QuoteArgument(string value)
		{
			return "\"" + (value == null ? "" : value.Replace("\"", "")) + "\"";
		}

		// Main function to perform the difference on the database
		public static bool AreDatabasesDifferent(string strServer1, string strServer2, string strDatabaseName, string strServerPath)
		{
			// Scripter 1
			Process p								= new Process();
			ProcessStartInfo psi					= new ProcessStartInfo(strServerPath + "SCPTXFR.exe", "/s " + QuoteArgument(strServer1) + " /d " + QuoteArgument(strDatabaseName) + " /f " + QuoteArgument(strServerPath + strServer1 + ".sql") + " /p PASSWORD_PLACEHOLDER /A /H");
			psi.CreateNoWindow						= true;
			psi.UseShellExecute						= true;
			psi.WindowStyle							= ProcessWindowStyle.Hidden;
            p.StartInfo								= psi;
			p.Start();
			p.WaitForExit();
			p.Dispose();
            // Scripter 2
			Process p2								= new Process();
			ProcessStartInfo psi2					= new ProcessStartInfo(strServerPath + "SCPTXFR.exe", "/s " + QuoteArgument(strServer2) + " /d " + QuoteArgument(strDatabaseName) + " /f " + QuoteArgument(strServerPath + strServer2 + ".sql") + " /p PASSWORD_PLACEHOLDER /A /H");
			psi2.CreateNoWindow						= true;
			psi2.UseShellExecute					= true;
			psi2.WindowStyle						= ProcessWindowStyle.Hidden;
			p2.StartInfo							= psi2;
			p2.Start();
			p2.WaitForExit();
			p2.Dispose();
            // Find differences
			System.IO.File.Delete(strServerPath+ "Diffrences.txt");

			Process PCMP							= new Process();
			ProcessStartInfo psiCMP					= new ProcessStartInfo(strServerPath + "ExamDiff.exe", QuoteArgument(strServerPath + strServer1 + ".sql") + " " + QuoteArgument(strServerPath + strServer2 + ".sql") + " /w /b /t /i /no " + QuoteArgument("/o:" + strServerPath + "Diffrences.txt"));
			psiCMP.CreateNoWindow					= true;
			psiCMP.UseShellExecute					= false;
			PCMP.StartInfo							= psiCMP;
			PCMP.Start();
			PCMP.WaitForExit();
			PCMP.Dispose();

									
			// Check if the file got created
			if (System.IO.File.Exists(strServerPath+"Diffrences.txt"))
			{
				// File Exists, files are different. Return true
				return true;
			}
			else
			{
				// File does not exist, files are NOT different. Return false
				return false;
			}    
		}
	}
}
