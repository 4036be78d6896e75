/*
 * Holds settings shared by the validation pages and a helper that renders a message box as HTML.
 * The static fields are shared by every request in the application domain, so a change to one is
 * seen by all.
 */
using System.Web;
using System.Web.SessionState;
using System.Web.UI;

namespace NorthwindSQLDeploy.zsValidate.Backend
{
	public class Global : System.Web.UI.Page
	{
		// this is the database name that will be used to script or find
		public static string NorthwindSQLDeployDatabaseName="SSWSQLDeployNorthwindSample";
		// this is the directory to look in for scripts, it must be relative to the NorthwindSQLDeploy  directory
		public static string NorthwindSQLDeployDatabaseScriptsDir="./../DatabaseSQLScripts";
		// this is the absolute url of the directory to look in for scripts.
		public static string NorthwindSQLDeployDatabaseScriptsDirLocalPath="";

		/// <summary>
		/// Creates an HTML table displaying a message box with a caption, a text and an info or error icon.
		/// </summary>
		public static string WebMessageBoxHtml(string caption, string text, int Indentation, bool IsError)
		{
			string MessageBoxHtml = "<table border=\"0\"  bgcolor=\"#CCCCCC\" cellpadding=\"0\" cellspacing=\"0\" width=\"430px\">" + 
									"<tr> <td colspan=\"2\" height=\"15\"><div ><img id=\"../images/ErrorMessage/error_back.gif\" src=\"../images/ErrorMessage/error_back.gif\" height=\"100%\" width=\"100%\" /></div></td>" +
									"</tr>";
			MessageBoxHtml += "<tr>"+
				"<td width=\"47\" height=\"8\" valign=\"Top\">&nbsp;"+
				"<br><div align=\"center\"> <img src=\"../images/ErrorMessage/";
				// IsError picks the icon. The relative ../images paths resolve against the URL of
				// the requesting page.
				if (IsError)
				{
					MessageBoxHtml+="fatal_error_info.gif";
				}
				else
				{
					MessageBoxHtml+="error_info.gif";
				}
				MessageBoxHtml+="\" width=\"32\" height=\"32\"></div></td>" + 
				"<td  height=\"8\"><div align=\"left\">";
			// caption and text are inserted as given, without encoding, so they can carry markup.
			MessageBoxHtml+="<br>"+caption+"<br>";
			
			MessageBoxHtml+="<br>";
			MessageBoxHtml+= text+"<br>&nbsp;</td>"+
				"</tr>"+
				"</table>";
			// The outer table's empty first cell is Indentation pixels wide, which shifts the box
			// right.
			MessageBoxHtml="<table border=0><tr><td width="+Indentation+"></td><td>"+MessageBoxHtml+"</td></tr></table>";
			return MessageBoxHtml;
		}
			
	}
}
