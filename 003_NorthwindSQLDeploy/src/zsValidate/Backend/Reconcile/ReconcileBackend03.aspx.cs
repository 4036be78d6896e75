/*
 * Runs a reconcile check by rebuilding the database from the deployment scripts under a temporary
 * name and comparing it with the live one. Page_Load reads the scripts folder and shows the plan.
 * Button1_Click rewrites each script to target the _TEMP name, drops any leftover temporary
 * database and hands the scripts to DatabaseUpgrader with output unbuffered. The upgrader's events
 * drive the rest: status events stream progress stars, the finished event scripts both databases,
 * compares the scripts, shows the differences and drops the temporary database, and the error
 * event reports failures. Handlers that finish the page end the response themselves, so the output
 * follows the order of the events.
 */
namespace NorthwindSQLDeploy.zsValidate.Backend.Reconcile
{
	using System;
	using System.Data.SqlClient;
	using System.Drawing;
	using System.IO;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using CYVETO.SQLDeploy.Business;

	/// <summary>
	///		Summary description for zsValidate.
	/// </summary>
	public class ReconcileBackend03 : System.Web.UI.Page
	{
		public bool				databaseFound = false;

		protected System.Web.UI.WebControls.Panel		step1;
		protected System.Web.UI.WebControls.Button		Button1;
		protected System.Web.UI.WebControls.Label		lblInfo2;
		protected System.Web.UI.WebControls.TextBox		txtdbnew;
		protected System.Web.UI.WebControls.TextBox		txtdborg;
		protected System.Web.UI.WebControls.Button		Button2;
		protected System.Web.UI.WebControls.HyperLink	lnkSQLFileName;

		public ReconcileBackend03()
		{
		}

		//
		//	Variables
		#region Variables
		private string			databaseName;
		#endregion
		
		//
		//	Event handlers
		#region Event Handlers
		private void Page_Load(object sender, System.EventArgs e)
		{
			// A connection string saved on an earlier step is required; without it the user is
			// sent back to the first step, and the true argument ends the rest of this request.
			if (Session["ConnectionString"] == null)
			{
				Response.Redirect("./ReconcileBackend01.aspx", true);
			}
			
			if (!Page.IsPostBack)
			{
				// On first display, scan the scripts folder and enable every file found; the first
				// enabled file supplies the database name, so the folder must hold at least one
				// script.
				Settings s							= new Settings();
				s.FolderPath						= Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);
				SQLFileFinder sf					= new SQLFileFinder();
				sf.FillAdvanced(s);
				sf.SetEnabledOnAllFiles(true);
				SQLFileCollection sqlFiles			= sf.EnabledFiles();
				databaseName						= sqlFiles[0].GetDatabaseName();
				lnkSQLFileName.Text					= sqlFiles[0].SQLFileInfo.Name + " <img border=0 src=../images/LeaveSite.gif>";
				// The link is resolved against the current request URL, so it points at
				// Update/ViewSQLFile.aspx one level up and passes the scripts folder and file name
				// in FilePath.
				lnkSQLFileName.NavigateUrl			= new Uri(Request.Url, @"../Update/ViewSQLFile.aspx").ToString() + "?FilePath=" + Global.NorthwindSQLDeployDatabaseScriptsDir + "/" + sqlFiles[0].SQLFileInfo.Name;
				lnkSQLFileName.Target				= "_blank";

				// For a database named Northwind the boxes show Northwind_TEMP and Northwind.
				txtdbnew.Text						= databaseName + "_TEMP";
				txtdborg.Text						= databaseName;
				lblInfo2.Text						= "SQL Deploy will perform the following steps:";
				lblInfo2.Text						+= "<br>&nbsp;&nbsp;1. Create a new temporary database named " + databaseName + "_TEMP";
				lblInfo2.Text						+= "<br>&nbsp;&nbsp;2. Run the " + sqlFiles.Count + " selected SQL Scripts on this temporary database";
				lblInfo2.Text						+= "<br>&nbsp;&nbsp;3. Compare this temporary database with the original database (" + databaseName + ")";
				lblInfo2.Text						+= "<br>&nbsp;&nbsp;4. Display any database objects that are different between the original database and the temporary database ";
				lblInfo2.Text						+= "<br><br>With this information you can create script files to keep the databases in sync.";
			}
		}
		#endregion

		//
		//	Web Form DesignerGenerated Code and Initialize Page
		#region WebFormDesignerGeneratedCodeAndInitializePage
		protected override void OnInit(System.EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		/// <summary>
		///		Required method for Designer support - do not modify
		///		the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Button2.Click += new System.EventHandler(this.Button2_Click);
			this.Button1.Click += new System.EventHandler(this.Button1_Click);
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion

		//
		//	Event Handlers (again)
		#region Event Handlers again, since this time we'll tweek the server buffer to make the
		//	process happen faster (hopefully).
		private void Button2_Click(object sender, System.EventArgs e)
		{
			// Goes back to the previous step; the true argument ends this request.
			Response.Redirect("./ReconcileBackend02.aspx", true);
		}

		private void Button1_Click(object sender, System.EventArgs e)
		{
			// Unbuffered output lets each Flush send progress to the browser while the long run
			// continues; StatusHeader.htm opens the page that the handlers later close with
			// StatusFooter.htm.
			Response.BufferOutput							= false;
			Response.WriteFile("StatusHeader.htm");
			Response.Flush();

			
			DatabaseUpgrader du								= new DatabaseUpgrader();
			Settings s										= new Settings();
			s.FolderPath									= Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);
			SQLFileFinder sf								= new SQLFileFinder();
			// The folder is scanned again because the page object and its databaseName field are
			// rebuilt on each request, so the value set in Page_Load is gone on this postback.
			sf.FillAdvanced(s);
			sf.SetEnabledOnAllFiles(true);
			SQLFileCollection sqlFiles								= sf.EnabledFiles();
			databaseName											= sqlFiles[0].GetDatabaseName();
			// Any _TEMP database left from an earlier run is dropped first; silent mode hides the
			// error when there is none to drop.
			DropTempDatabase(databaseName, true);
			// Point the connection at the temporary catalog so the existence check on the next
			// line runs over that connection.
			s.Connection											= DBUtils.SetValueInConnectionString(Session["ConnectionString"].ToString(), "Initial Catalog", databaseName + "_TEMP");
			s.IsNewDatabase											= !DBUtils.DoesDatabaseExist(Global.NorthwindSQLDeployDatabaseName, s.Connection);
			
			
			// The handlers must be attached before UpgradeDatabase runs, since the rest of the
			// work happens inside them while it executes.
			du.SQLFileProcessStatus	        += new DatabaseUpgrader.SQLFileProcessStatusEventHandler(du_SQLFileProcessStatus);
			du.SQLFileProcessFinished		+= new DatabaseUpgrader.SQLFileProcessFinishedEventHandler(du_SQLFileProcessFinished);
			du.UpgradeDatabaseError         += new DatabaseUpgrader.UpgradeDatabaseErrorEventHandler(du_UpgradeDatabaseError);

			Response.Write("<br><b>1. Creating a new temporary database named " + databaseName + "_TEMP</b>");
			Response.Flush();

			foreach (SQLFile currSQLFile in sqlFiles)
			{
				// Retarget each script at the copy: with Northwind, 'Northwind' becomes
				// 'Northwind_TEMP', USE Northwind becomes USE Northwind_TEMP and CREATE DATABASE
				// Northwind becomes CREATE DATABASE Northwind_TEMP.
				currSQLFile.SQLFileStepsReplace("'" + databaseName + "'", "'" + databaseName + "_TEMP'");
				currSQLFile.SQLFileStepsReplace("'" + databaseName + ".", "'" + databaseName + "_TEMP.");
				currSQLFile.SQLFileStepsReplace(" " + databaseName + " ", " " + databaseName + "_TEMP ");
				currSQLFile.SQLFileStepsReplace("USE " + databaseName + "", "USE " + databaseName + "_TEMP");
				currSQLFile.SQLFileStepsReplace("DATABASE " + databaseName + "", "DATABASE " + databaseName + "_TEMP");
			}
			Response.Write("<br><br><b>2. Running the " + sqlFiles.Count + " selected SQL Scripts on this temporary database</b>");
			Response.Flush();
			// Initial Catalog is emptied so the connection opens at server level, since the _TEMP
			// database does not exist until the scripts create it.
			s.Connection = DBUtils.SetValueInConnectionString(s.Connection, "Initial Catalog", "");
			// During this call the status, finished and error handlers below write the rest of the
			// page, and the finished handler goes on to the comparison.
			du.UpgradeDatabase(sqlFiles, s, databaseName + "_TEMP", true);
			Response.BufferOutput							= true;
			// Mono's runtime can let the handlers' Response.End be caught inside the upgrader
			Response.End();
		}

		private void DropTempDatabase(string DBName, bool silentMode)
		{
			// Connects with the session string unchanged rather than to the _TEMP catalog, and
			// appends _TEMP to DBName itself, so callers pass the base name.
			SqlConnection conSQL							= new SqlConnection(Session["ConnectionString"].ToString());
			try
			{
				conSQL.Open();
				// The name is bracket-quoted with any ] doubled, so Northwind gives DROP DATABASE
				// [Northwind_TEMP].
				SqlCommand com								= new SqlCommand("DROP DATABASE [" + (DBName + "_TEMP").Replace("]", "]]") + "]", conSQL);
				com.ExecuteNonQuery();
			}
			catch (SqlException ex)
			{
				// Only SQL errors are caught; in silent mode they are dropped, otherwise they are
				// shown HTML-encoded in a message box.
				if (!silentMode)
				{
					Response.Write(Global.WebMessageBoxHtml("<b>Error in Dropping Database</b>", Server.HtmlEncode(ex.Message), 15, true));  
				}
			}
			finally
			{
				// The connection is closed whether or not the drop succeeded.
				conSQL.Close();
			}
		}

		
		#endregion

		//
		//	This part of the code will handle events fired by the Database upgrader class
		#region This part of the code will handle events fired by the Database upgrader class
		string							lastRanScript		= "";
		/// <summary>
		/// lastRanScript and starCount carry progress state between status events within the one
		/// request.
		/// </summary>
		int								starCount			= 0;
		private void du_SQLFileProcessStatus(object sender, CYVETO.SQLDeploy.Business.SQLFileStatusEventArgs e)
		{
			// A new script name starts a fresh progress line with a header and a first star, and
			// resets the count.
			if (lastRanScript != e.File.SQLFileInfo.Name)
			{
				lastRanScript	= e.File.SQLFileInfo.Name;
				Response.Write("<br>&nbsp;&nbsp;&nbsp;&nbsp;Processing " + e.File.SQLFileInfo.Name + " : <br>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<FONT style=\"FONT-SIZE: 8pt; COLOR: #aaaaaa\">*</font>");
				starCount		= 0;
			}
			// After a file header the count climbs by one per event, and the event that finds it
			// at 70 starts a new indented line of stars and sets it back to 0.
			if (starCount == 70)
			{
				Response.Write("<br>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<FONT style=\"FONT-SIZE: 8pt; COLOR: #aaaaaa\">*</font>");
				starCount		= 0;
			}
			else
			{
				starCount++;
				Response.Write("<FONT style=\"FONT-SIZE: 8pt; COLOR: #aaaaaa\">*</font>");
			}
			// Flush after each event so the star appears at once in the unbuffered response.
			Response.Flush();
		}

		private void du_SQLFileProcessFinished(object sender, CYVETO.SQLDeploy.Business.SQLFileFinishedEventArgs e)
		{
			string	errorMessage;
			// On success a summary with the file count and the seconds rounded to two places is
			// shown, so 12.3456 s shows as 12.35, and processing continues to the comparison.
			if (e.IsSuccess)
			{
				string msg										= "Ran <b>" + e.FilesRun.Count.ToString() + "</b> file(s)";
				msg												= msg + "<br>Time Taken: <b>" + Math.Round(e.TimeTaken.TotalSeconds,2) + "</b> Seconds";
				Response.Write("<br>" + Global.WebMessageBoxHtml("<b>Database created successfully</b>", msg, 15, false));  
				Response.Write("<br>&nbsp;&nbsp;&nbsp;&nbsp;Continuing...<br>");  
				Response.Flush();
			}
			else
			{
				// On failure the message names the failing file with a link and shows the
				// HTML-encoded error and command text; the footer and End then close the page, so
				// no comparison runs.
				errorMessage									= "Error found in file: <br>" +
					"<table width=\"100%\" border=\"0\"><tr><td>" +
					"&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" +
					"</td><td align=left width=\"100%\" >" +
					"'<a target=_blank href=../Update/ViewSQLFile.aspx?FilePath=../DatabaseSQLScripts/" + e.ErrorStructure.File.SQLFileInfo.Name + ">" + e.ErrorStructure.File.SQLFileInfo.Name + "</a>'" +
					"</td></tr></table>";
				errorMessage									+= "<br>The error was: <br>" +
					"<table width=\"100%\" border=\"0\"><tr><td>" +
					"&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" +
					"</td><td align=left width=\"100%\" >" +
					"<FONT face=\"Courier\" Size=\"2\">" + Server.HtmlEncode(e.ErrorStructure.ErrorMessage) + "</FONT>" +
					"</td></tr></table>";
				errorMessage									+= "<br>More information: <br>" +
					"<table width=\"100%\" border=\"0\"><tr><td>" +
					"&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" +
					"</td><td align=left width=\"100%\" >" +
					" " + Server.HtmlEncode(e.ErrorStructure.ErrorCmdText) + "&nbsp;" +
					"</td></tr></table>";
				Response.Write("<br>" + Global.WebMessageBoxHtml("<b>Database not created successfully</b>", errorMessage, 15, true));  
				Response.WriteFile("StatusFooter.htm");
				Response.Flush();
				Response.End();
				return;
			}

			Response.Write("<br><b>3. Comparing this temporary database with the original database (" + databaseName + ")</b>");
			Response.Flush();

			
			// Both databases are scripted to .sql files one folder up, named from
			// Global.NorthwindSQLDeployDatabaseName, and those files are then compared as text.
			string strfilenameOriginal		= Server.MapPath("../" + Global.NorthwindSQLDeployDatabaseName + ".sql");
			string strfilenameNew			= Server.MapPath("../" + Global.NorthwindSQLDeployDatabaseName + "_TEMP.sql");

			// The original is scripted over the session connection with Initial Catalog set to the
			// base name, and the copy with it set to the _TEMP name.
			DBUtils.ScriptDatabase(DBUtils.SetValueInConnectionString(Session["ConnectionString"].ToString(), "Initial Catalog", databaseName), Response, strfilenameOriginal);
			DBUtils.ScriptDatabase(DBUtils.SetValueInConnectionString(Session["ConnectionString"].ToString(), "Initial Catalog", databaseName + "_TEMP"), Response, strfilenameNew);

			Response.Write("<br>&nbsp;&nbsp;&nbsp;&nbsp;Comparing Scripts " + 
				"<a href=\"../Update/ViewSQLFile.aspx?FilePath=../" + Global.NorthwindSQLDeployDatabaseName + ".sql\" target=_blank>" + 
				Global.NorthwindSQLDeployDatabaseName + " <img border=0 src=../images/LeaveSite.gif></a> & " + 
				"<a href=\"../Update/ViewSQLFile.aspx?FilePath=../" + Global.NorthwindSQLDeployDatabaseName + "_TEMP.sql\" target=_blank>" + 
				Global.NorthwindSQLDeployDatabaseName + "_TEMP <img border=0 src=../images/LeaveSite.gif></a> ...");
			Response.Flush();

			string difference				= "";
			// CompareScripts returns whether the two files match and puts the differences in
			// difference.
			bool databaseScriptEqual		= DBUtils.CompareScripts(strfilenameNew, strfilenameOriginal, Response, out difference);
				

			Response.Write("<br>&nbsp;&nbsp;&nbsp;&nbsp;Dropping Temporary database (" + databaseName + "_TEMP)... Done.<br><br>");  
			Response.Flush();

			if (databaseScriptEqual) 
			{
				Response.Write(Global.WebMessageBoxHtml("<b>Database Identical</b>", "The Database is identical to the scripts", 15, false));
				Response.Flush();
			}
			else
			{
				Response.Write(Global.WebMessageBoxHtml("<b>Database not Identical</b>", "The Database is not identical to the scripts", 15, true));
				// Differences are indented by wrapping them in a table with a 15-pixel empty first
				// column.
				difference					= "<table border=0><tr><td width=15></td><td>" + difference + "</td></tr></table>";
				Response.Write("<br>" +  difference + "<br>");
				Response.Flush();
                
            }

			// The temporary database is dropped non-silently here, so a failed drop is reported;
			// the footer and End then close the page from inside the upgrader's event.
			DropTempDatabase(databaseName, false);
			Response.WriteFile("StatusFooter.htm");
			Response.Flush();
			Response.End();
		}
		
		private void du_UpgradeDatabaseError(object sender, UpgradeDatabaseErrorArgs e)
		{
			// Response.End called from a handler aborts the request thread; when that abort
			// reaches this handler as an error, it is ignored, so no error box is written after
			// the page has finished.
			if (e.ErrorException.Message.IndexOf("Thread was being aborted") != -1)
			{
				return;
			}
			Response.Write(Global.WebMessageBoxHtml("<b>Database Update Error</b>", Server.HtmlEncode(e.ErrorException.Message), 15, true));  
			Response.WriteFile("StatusFooter.htm");
			Response.Flush();
			Response.End();
		}
		#endregion
	}
}
