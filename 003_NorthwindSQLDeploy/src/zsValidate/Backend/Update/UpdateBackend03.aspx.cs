/*
 * Shows the selected server and database, compares the installed and available schema versions,
 * and lists the scripts with checkboxes. When the user clicks Update, it runs the checked scripts
 * and streams progress as HTML straight to the browser. Every request first requires the session
 * connection string from the previous step. When the database already exists, the connection
 * string in session is pointed at it. Update switches off output buffering and writes a header
 * file. It then subscribes the status, finished and error handlers, which write stars, a result
 * box and a footer, and end the response.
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

using System.IO;

namespace NorthwindSQLDeploy.zsValidate.Backend.Update
{
	public class UpdateBackend03 : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.Panel step1;
		protected System.Web.UI.WebControls.Label serverName;
		protected System.Web.UI.WebControls.Label databaseName;
		protected System.Web.UI.WebControls.Label newVersion;
		protected System.Web.UI.WebControls.Label currentVersion;
		protected System.Web.UI.WebControls.Panel versionInfo;
		protected System.Web.UI.WebControls.DataGrid filesToRun;
		protected System.Web.UI.WebControls.Button btnBack;
		protected System.Web.UI.WebControls.Button btnUpdate;
		protected System.Web.UI.WebControls.Label errMsg;
		protected System.Web.UI.WebControls.Label msg;
		protected System.Web.UI.WebControls.Image ImagePass;
		protected System.Web.UI.WebControls.Image ImageFail;

		private void Page_Load(object sender, System.EventArgs e)
		{
			// check if user has come fromthe proper screen
			if(Session["ConnectionString"] == null)
			{
				// Passing true ends the response here, so nothing below runs without a connection
				// string.
				Response.Redirect("./UpdateBackend01.aspx", true);
			}
			else if(DBUtils.DoesDatabaseExist(Global.NorthwindSQLDeployDatabaseName, Session["ConnectionString"].ToString()))
				Session["ConnectionString"] = DBUtils.SetValueInConnectionString(Session["ConnectionString"].ToString(), "Initial Catalog", Global.NorthwindSQLDeployDatabaseName);

		
			if(!Page.IsPostBack)
			{
				serverName.Text = Session["ServerName"].ToString();
				databaseName.Text = Global.NorthwindSQLDeployDatabaseName;

				try
				{
					// Check database version
					CheckDatabaseVersion();
				
					// fill files grid
					FillGrid();
				}
				catch
				{
					// Any failure while reading the version or the scripts sends the user back to
					// the connection step.
					Response.Redirect("./UpdateBackend02.aspx", true);
				}
			}

			// newVersion is filled only when a version table exists. Matching versions therefore
			// mean an existing, current database, and Update is disabled. The label texts persist
			// through view state, so the check also holds on postbacks.
			if(newVersion.Text != "" && newVersion.Text == currentVersion.Text)
			{
				ImagePass.Visible = true;
				msg.Text = "Database is up-to-date!";
				btnUpdate.Enabled = false;
			}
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
			this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
			this.btnUpdate.Click += new System.EventHandler(this.btnUpdate_Click);
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion

		/// <summary>
		/// Without a version table, the version panel is hidden and both labels stay empty.
		/// </summary>
		private void CheckDatabaseVersion()
		{
			DatabaseUpgrader du = new DatabaseUpgrader();
			Settings settings = new Settings();
			settings.Connection = Session["ConnectionString"].ToString();
			
			// if theres is a version table the database already exists
			if (du.zsDataVersionTableExists(settings))
			{
				RenriVia.RenriVia.ClientUtil clientUtil = new RenriVia.RenriVia.ClientUtil();
   			    clientUtil.strCnn = Session["ConnectionString"].ToString();
    			clientUtil.strSQLScriptPath = Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);
			    // The method is called for its effect of filling the two version properties read
			    // below. Its return value is not used.
			    clientUtil.IsNewVersion();
			    this.newVersion.Text = clientUtil.NewDatabaseVersion; 
			    this.currentVersion.Text = clientUtil.CurrentDatabaseVersion; 
			}
			else
			{
				versionInfo.Visible = false;
			}
		}

		private void FillGrid()
		{
			// IsNewDatabase is the inverse of databaseExists, and both branches below act only when
			// the database is absent.
			bool databaseExists = DBUtils.DoesDatabaseExist(Global.NorthwindSQLDeployDatabaseName, Session["ConnectionString"].ToString());

			Settings settings = new Settings();
			settings.FolderPath = Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);
			settings.Connection = Session["ConnectionString"].ToString();
			settings.IsNewDatabase = !databaseExists;
			
			
			SQLFileFinder SQLFinder  = new SQLFileFinder();
			SQLFinder.FillAdvanced(settings);

			if(!databaseExists)
			{
				SQLFinder.SetEnabledOnAllFiles(true);
			}


			if(!databaseExists)
			{
				// The check ignores case, so a connection string containing "integrated
				// security=sspi" also triggers the warning.
				if(settings.Connection.ToLower().IndexOf("Integrated Security=SSPI".ToLower()) != -1)
				{
					errMsg.Text = "Because you selected integrated security, the ASP.NET account will be running the scripts." +
						"<br> Since the files you selected contain CREATE DATABASE scripts, you may recieve errors in the update process." +
						"<br>If so, Please choose a more privilaged account.";
					msg.Text = "";
					ImagePass.Visible = false;
					ImageFail.Visible = true;
				}
			}
			
			
			filesToRun.DataSource  = SQLFinder;
			filesToRun.DataBind();


			// Cells 5 and 6 are positions of bound boolean columns in the grid markup. Their
			// "True" or "False" text is rewritten as Yes or No, and rows whose column 6 is not
			// True get a grey background.
			foreach(DataGridItem item in filesToRun.Items)
			{
				// highlight if the file if the file did not run
				if(item.Cells[6].Text == "True")
				{
					item.Cells[6].Text = "Yes";
				}
				else
				{
					item.BackColor = Color.FromArgb(240,240,240);
					item.Cells[6].Text = "No";
				}

				if(item.Cells[5].Text == "True")
				{
					item.Cells[5].Text = "Yes";
				}
				else
				{
					item.Cells[5].Text = "No";
				}				
			}
		}

		private void btnBack_Click(object sender, System.EventArgs e)
		{
			Response.Redirect("./UpdateBackend02.aspx");
		}

		private void du_SQLFileProcessFinished(object sender, CYVETO.SQLDeploy.Business.SQLFileFinishedEventArgs e)
		{
			if(e.IsSuccess)
			{
				// The time is rounded to two decimals, so 3.14159 seconds shows as 3.14.
				Response.Write("<br>" + Global.WebMessageBoxHtml("<b>Database upgraded successfully</b>","Ran <b>" + e.FilesRun.Count.ToString() + "</b> file(s)" + 
					"<br>Time Taken: <b>" + Math.Round(e.TimeTaken.TotalSeconds,2) + "</b> Seconds", 
					15, false));
				Response.Flush();
			}
			else
			{
				// The file name becomes a link to the SQL viewer page, which opens the script from
				// the scripts folder in a new window.
				string errMsg = "Error found in file: <br><table width=\"100%\" border=\"0\"><tr><td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</td><td align=left width=\"100%\" >'<a target=_blank href=../Update/ViewSQLFile.aspx?FilePath=../DatabaseSQLScripts/" + e.ErrorStructure.File.SQLFileInfo.Name + ">" + e.ErrorStructure.File.SQLFileInfo.Name + "</a>'</td></tr></table>";
				errMsg += "<br>The error was: <br><table width=\"100%\" border=\"0\"><tr><td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</td><td align=left width=\"100%\" ><FONT face=\"Courier\" Size=\"2\">" 
					+ e.ErrorStructure.ErrorMessage.Replace("\n","<br>") + "</FONT></td></tr></table>";
				errMsg += "<br>More information: <br><table width=\"100%\" border=\"0\"><tr><td>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</td><td align=left width=\"100%\" > " 
					+ e.ErrorStructure.ErrorCmdText + "&nbsp;</td></tr></table>";
			
				Response.Write("<br>" + Global.WebMessageBoxHtml("<b>Database not upgraded successfully</b>",errMsg, 15, true));
				Response.Flush();
			}
			// Response.End stops the page after the footer, so nothing later in the update handler
			// writes output.
			Response.WriteFile("StatusFooter.htm");
			Response.Flush();
			Response.End();
		}

		/// <summary>
		/// Both fields live on this page instance, so they carry over between status events within
		/// a single update request.
		/// </summary>
		private string lastRanScript = "";
		private int starCount = 0;
		/// <summary>
		/// Each status event adds one star and flushes it, so progress shows while the upgrade
		/// runs. A new file name writes a heading line that already holds one star and resets the
		/// count. That same event then raises the count to 1 and adds a second star. After 70
		/// increments the next event starts a new line with one star, so each full line holds 71
		/// stars.
		/// </summary>
		private void du_SQLFileProcessStatus(object sender, CYVETO.SQLDeploy.Business.SQLFileStatusEventArgs e)
		{
			if(lastRanScript != e.File.SQLFileInfo.Name)
			{
				lastRanScript = e.File.SQLFileInfo.Name;
				Response.Write("<br>&nbsp;&nbsp;&nbsp;&nbsp;Processing " + e.File.SQLFileInfo.Name + " : <br>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<FONT style=\"FONT-SIZE: 8pt; COLOR: #aaaaaa\">*</font>");
				starCount = 0;
			}
			
			if(starCount == 70)
			{
				Response.Write("<br>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<FONT style=\"FONT-SIZE: 8pt; COLOR: #aaaaaa\">*</font>");
				starCount = 0;
			}
			else
			{
				starCount++;
				Response.Write("<FONT style=\"FONT-SIZE: 8pt; COLOR: #aaaaaa\">*</font>");
			}
			Response.Flush();
		}

		private void du_UpgradeDatabaseError(object sender, CYVETO.SQLDeploy.Business.UpgradeDatabaseErrorArgs e)
		{
			// if IISReset was called
			if(e.ErrorException.Message.IndexOf("Thread was being aborted") != -1)
			{
			}
			else
			{
				Response.Write(Global.WebMessageBoxHtml("<b>Database Update Error</b>",e.ErrorException.Message, 15, true));
				Response.WriteFile("StatusFooter.htm");
				Response.Flush();
				Response.End();
			}
		}

		private void Button1_Click(object sender, System.EventArgs e)
		{
			Response.Redirect(Request.Url.ToString());
		}


		private void btnUpdate_Click(object sender, System.EventArgs e)
		{
			DatabaseUpgrader du = new DatabaseUpgrader();

			Settings settings = new Settings();
			settings.FolderPath = Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);
			settings.Connection = Session["ConnectionString"].ToString();

			string errMsg = "";
			// The connection is tested again before running because it was last checked on an
			// earlier request.
			if(!DBUtils.IsConnectionValid(settings.Connection, out errMsg))
			{
				ImageFail.Visible = true;
				this.errMsg.Text = errMsg;

				return;
			}

			settings.IsNewDatabase = !DBUtils.DoesDatabaseExist(Global.NorthwindSQLDeployDatabaseName, settings.Connection);

			SQLFileCollection files = new SQLFileCollection();
			foreach(DataGridItem item in filesToRun.Items)
			{
				// The checkbox and hyperlink positions inside cells 0 and 1 depend on the template
				// columns in the grid markup.
				System.Web.UI.WebControls.CheckBox chkBox = (System.Web.UI.WebControls.CheckBox)item.Cells[0].Controls[1];
				
				if(chkBox.Checked)
				{
					// The script path is rebuilt from the link text under the scripts folder, so
					// only the file name shown in the grid is used.
					files.Add(new SQLFile(new FileInfo(Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir + "/" + ((HyperLink)item.Cells[1].Controls[1]).Text))));
				}
			}


			if(files.Count == 0)
			{
				ImageFail.Visible = true;
				this.errMsg.Text = "No files selected";

				ImagePass.Visible = false;
				this.msg.Text = "";

				return;
			}


			du.SQLFileProcessFinished += new DatabaseUpgrader.SQLFileProcessFinishedEventHandler(du_SQLFileProcessFinished);
			du.SQLFileProcessStatus += new DatabaseUpgrader.SQLFileProcessStatusEventHandler(du_SQLFileProcessStatus);
			du.UpgradeDatabaseError += new DatabaseUpgrader.UpgradeDatabaseErrorEventHandler(du_UpgradeDatabaseError);
			// With buffering off, each Flush in the header and event handlers reaches the browser
			// as soon as it is written.
			Response.BufferOutput = false;

			Response.WriteFile("StatusHeader.htm");
			Response.Flush();

			
			// UpgradeDatabase raises the status, finished and error events subscribed above.
			du.UpgradeDatabase(files, settings, "",true);
			Response.BufferOutput = true;
			// Mono's runtime can let the handlers' Response.End be caught inside the upgrader
			Response.End();

		}

	}
}
