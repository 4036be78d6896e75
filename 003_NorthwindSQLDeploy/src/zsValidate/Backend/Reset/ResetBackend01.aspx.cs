/*
 * Shows the reset script ResetSamples.sql and, on request, runs it against the configured database
 * through DatabaseUpgrader. Page_Load requires the connection string saved by the connection step
 * and loads the script into a text box for viewing. Button1_Click builds a single-file collection
 * from the same file on disk, so the text box content is not what runs. The upgrader's finished
 * and error events write the outcome between the status header and footer.
 */
namespace NorthwindSQLDeploy.zsValidate.Backend.Reset
{
	using System;
	
	using System.Data.SqlClient;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	using System.IO;
	using CYVETO.SQLDeploy.Business;

	
	/// <summary>
	///		Summary description for zsValidate.
	/// </summary>
	public class ResetBackend01 : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.Panel		step1;
		protected System.Web.UI.WebControls.Button		Button2;
		protected System.Web.UI.WebControls.TextBox		fileContent;
		protected System.Web.UI.WebControls.Button		Button1;

		public bool		databaseFound = false;
		
		//
		//	Event Handlers
		#region Event Handlers
		private void Page_Load(object sender, System.EventArgs e)
		{
			// Put user code to initialize the page here
			if (!Page.IsPostBack)
			{
				// Without a saved connection string the user is sent to this folder's default
				// page, which forwards to the connection step.
				if (Session["ConnectionString"] == null) 
				{
					Response.Redirect("./");
				}
				try
				{
					// Any failure while reading the script also sends the user back to the start.
					StreamReader sr		= new StreamReader(Server.MapPath("ResetSamples.sql"));
					fileContent.Text	= sr.ReadToEnd();
					sr.Close();
				}
				catch
				{
					Response.Redirect("./");
				}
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
		

		private void Button1_Click(object sender, System.EventArgs e)
		{
			if (Session["ConnectionString"] == null) 
			{
				Response.Redirect("./");
			}
			// Settings point Initial Catalog at the configured database, mark it as an existing
			// database and skip the version table update.
			Settings s						= new Settings();
			s.Connection					= Session["ConnectionString"].ToString();
			s.Connection					= DBUtils.SetValueInConnectionString(s.Connection, "Initial Catalog", Global.NorthwindSQLDeployDatabaseName);
			s.IsNewDatabase					= false;
			s.ShouldUpdateVersionTable		= false;
			DatabaseUpgrader dbu			= new DatabaseUpgrader();
			SQLFileCollection sqlFiles		= new SQLFileCollection();
			sqlFiles.Add(new SQLFile(new FileInfo(Server.MapPath("ResetSamples.sql"))));

			dbu.SQLFileProcessFinished		+= new DatabaseUpgrader.SQLFileProcessFinishedEventHandler(du_SQLFileProcessFinished);
			dbu.UpgradeDatabaseError		+= new DatabaseUpgrader.UpgradeDatabaseErrorEventHandler(du_UpgradeDatabaseError);
			// Unbuffered, so the header, the handlers' message boxes and the footer reach the
			// browser in the order they are written.
			Response.BufferOutput			= false;
			Response.WriteFile("StatusHeader.htm");
			dbu.UpgradeDatabase(sqlFiles, s, Global.NorthwindSQLDeployDatabaseName, true);
			Response.WriteFile("StatusFooter.htm");
			Response.Flush();
			Response.End();
		}

		private void Button2_Click(object sender, System.EventArgs e)
		{
			Response.Redirect("../");
		}

		// Called after a SQL file is finished being processed
		private void du_SQLFileProcessFinished(object sender, CYVETO.SQLDeploy.Business.SQLFileFinishedEventArgs e)
		{
			if (e.IsSuccess)
			{
				Response.Write(Global.WebMessageBoxHtml("<b>Database Resetted Successfully</b>", Global.NorthwindSQLDeployDatabaseName + " was resetted Successfully.", 15, false));  
			}
			else
			{
				// The error text is HTML-encoded before its newlines become <br> tags, so the
				// inserted tags survive the encoding.
				Response.Write(Global.WebMessageBoxHtml("<b>Database not Resetted Successfully</b>", Global.NorthwindSQLDeployDatabaseName + " was not resetted Successfully." + "<br> Error was :" + Server.HtmlEncode(e.ErrorStructure.ErrorMessage).Replace("\n","<br>"), 15, true));  
			}

		}

		// Called after an error has occured during an upgrade
		private void du_UpgradeDatabaseError(object sender, UpgradeDatabaseErrorArgs e)
		{
			Response.Write(Global.WebMessageBoxHtml("<b>Error occured while Resetting Database</b>", Server.HtmlEncode(e.ErrorException.Message), 15, true));  
		}

	}
}
