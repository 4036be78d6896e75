/*
 * Shows the text of one SQL script named by the FilePath query string, as linked from the update
 * step. The path is mapped on the server and normalised, and the file is read only when it lies
 * under the scripts folder. Otherwise only a message is shown.
 */
using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

using CYVETO.SQLDeploy.Business;
using System.IO;

namespace NorthwindSQLDeploy.zsValidate.UpdateBackend
{
	public class ViewSQLFile : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.Label sqlFileName;
		protected System.Web.UI.WebControls.Panel step1;
		protected System.Web.UI.WebControls.TextBox fileContents;

		private void Page_Load(object sender, System.EventArgs e)
		{
			string filePath = Request.QueryString["FilePath"];

			if(filePath == null || filePath == "")
			{
				sqlFileName.Text = "No filename passed in Query String";
				return;
			}
			
			
			// The trailing separator makes the prefix test match whole folder names. A path in
			// "Scripts2" does not pass as a path under "Scripts".
			string scriptsFolder = Path.GetFullPath(Server.MapPath(zsValidate.Backend.Global.NorthwindSQLDeployDatabaseScriptsDir)).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
			// GetFullPath resolves ".." segments first, so the prefix test below compares the
			// folder the path actually names.
			string fullPath = Path.GetFullPath(Server.MapPath(filePath));
			// The comparison ignores case, like Windows paths.
			if(!fullPath.StartsWith(scriptsFolder, StringComparison.OrdinalIgnoreCase))
			{
				sqlFileName.Text = "File is not in the scripts folder";
				return;
			}

			FileInfo fi = new FileInfo(fullPath);
			sqlFileName.Text = fi.Name;

			StreamReader sr = new StreamReader(fi.OpenRead());
			fileContents.Text = sr.ReadToEnd();
			sr.Close();
		}

		#region Web Form Designer generated code
		override protected void OnInit(EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{    
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion
	}
}
