/*
 * Lists the SQL scripts in the configured scripts folder and decides whether the wizard may
 * continue. Every request shows the folder's absolute URL and the host name. The first GET binds
 * the grid, then scans the folder separately to read the database name from the first enabled
 * script. An empty name or a SQL Server system database name disables Next, which otherwise leads
 * to ReconcileBackend02.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using CYVETO.SQLDeploy.Business;

namespace NorthwindSQLDeploy.zsValidate.Backend.Reconcile
{
	/// <summary>
	/// Summary description for ReconcileBackend01.
	/// </summary>
	public class ReconcileBackend01 : System.Web.UI.Page
	{
		public bool		databaseFound = false;
		protected System.Web.UI.WebControls.Panel step1;
		protected System.Web.UI.WebControls.DataGrid filesToRun;
		protected System.Web.UI.WebControls.Button Button2;
		protected System.Web.UI.WebControls.Label scriptsDir;
		protected System.Web.UI.WebControls.Label hostName;
		protected System.Web.UI.WebControls.Label errMsg;
		protected System.Web.UI.WebControls.Button btnNext;
		protected System.Web.UI.WebControls.Image Image2;

		private void Page_Load(object sender, System.EventArgs e)
		{
            // Uri(base, relative) resolves the scripts path against the current page's URL, so the
            // label shows a full address.
            scriptsDir.Text = new Uri(Request.Url, Global.NorthwindSQLDeployDatabaseScriptsDir).ToString();
			hostName.Text = Request.Url.Host;

			if(! Page.IsPostBack)
			{
				FillGrid(true);

				//////////////////////////////////////
				//  grap the filename for error chk //
				//////////////////////////////////////
				Settings settingsInformation = new Settings();
                settingsInformation.FolderPath = Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);

				SQLFileFinder sqlFileFinder = new SQLFileFinder();
				sqlFileFinder.Fill(settingsInformation);
				// Enabling every file first makes EnabledFiles return the whole folder, so index 0
				// is the first script found.
				sqlFileFinder.SetEnabledOnAllFiles(true);

				SQLFileCollection enabledFiles = sqlFileFinder.EnabledFiles();
				// An empty folder yields an empty name and falls into the CREATE DATABASE error
				// branch.
				string dbName = enabledFiles.Count > 0 ? enabledFiles[0].GetDatabaseName() : "";
				if(dbName == "")
				{
					errMsg.Text = "Your first script MUST contain a CREATE DATABASE statement. <br> Please change the SQL files.";
					Image2.Visible = true;
					btnNext.Enabled = false;
				}
				else if(dbName == "master" || dbName == "distribution" || dbName == "model" || dbName == "msdb" || dbName =="tempdb")
				{
					errMsg.Text = "You can't modify system database '" + dbName + "'!";
					// For example, a first script that names msdb blocks Next here, together with
					// the other four listed system databases.
					btnNext.Enabled = false;
				}
				else
				{
					errMsg.Text = "";
					Image2.Visible = false;
					btnNext.Enabled = true;
				}

			}
		}

		private void FillGrid(bool enableAll)
		{
			Settings settingsInformation = new Settings();
            settingsInformation.FolderPath = Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);

			SQLFileFinder sqlFileFinder = new SQLFileFinder();
			// The grid is filled through FillAdvanced, while the check in Page_Load uses Fill.
			// enableAll then sets the same enabled flag on every listed file.
			sqlFileFinder.FillAdvanced(settingsInformation);

			sqlFileFinder.SetEnabledOnAllFiles(enableAll);
			
			filesToRun.DataSource = sqlFileFinder;
			filesToRun.DataBind();

		}

		#region Web Form Designer generated code
		override protected void OnInit(System.EventArgs e)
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
			this.Button2.Click += new System.EventHandler(this.Button2_Click);
			this.btnNext.Click += new System.EventHandler(this.Button1_Click);
			this.Load += new System.EventHandler(this.Page_Load);

		}
		#endregion

		private void Button1_Click(object sender, System.EventArgs e)
		{
			// The true argument ends the response right after the redirect.
			Response.Redirect("./ReconcileBackend02.aspx",true);
		}

		private void checkAll_Click(object sender, System.EventArgs e)
		{
			FillGrid(true);
		}

		private void uncheckAll_Click(object sender, System.EventArgs e)
		{
			FillGrid(false);
		}

		private void Button2_Click(object sender, System.EventArgs e)
		{
			Response.Redirect("../");
		}
	}
}
