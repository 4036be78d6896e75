/*
 * Shows the drop script to the user and, on confirmation, runs it against the server whose
 * connection string an earlier step put in session state. The first GET loads
 * DeleteSampleDatabase.sql into a text box. It sends the user back to the folder root if the
 * session has no connection string or the file can't be read. Button1 feeds the same file to
 * DatabaseUpgrader and streams a status page made from header and footer files, writing one HTML
 * message box for each event the upgrader raises.
 */
using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using CYVETO.SQLDeploy.Business;

namespace NorthwindSQLDeploy.zsValidate.Backend.Drop
{
	/// <summary>
	/// Summary description for DropBackend01.
	/// </summary>
	public class DropBackend01 : System.Web.UI.Page
	{
		public bool		databaseFound = false;
		protected System.Web.UI.WebControls.Panel step1;
		protected System.Web.UI.WebControls.Button Button2;
		protected System.Web.UI.WebControls.TextBox fileContent;
		protected System.Web.UI.WebControls.Button Button1;

		private void Page_Load(object sender, System.EventArgs e)
		{
			if(! Page.IsPostBack)
			{
				// Without a connection string from the connection page there is nothing to drop
				// against, so the wizard starts over.
				if(Session["ConnectionString"] == null)
				{
					Response.Redirect("./");
				}
				else
				{
					try
					{
						// Any failure opening or reading the script lands in the catch below,
						// which also starts the wizard over.
						System.IO.StreamReader inFile = new System.IO.StreamReader(Server.MapPath("DeleteSampleDatabase.sql"));
						fileContent.Text = inFile.ReadToEnd();
						inFile.Close();
					}
					catch
					{
						Response.Redirect("./");
					}
				}
			}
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
			this.Button1.Click += new System.EventHandler(this.Button1_Click);
			this.Load += new System.EventHandler(this.Page_Load);

		}
		#endregion

		private void Button1_Click(object sender, System.EventArgs e)
		{
			// Response.Redirect with one argument ends the response, so the code below runs only
			// when the session holds a connection string.
			if(Session["ConnectionString"] == null)
			{
				Response.Redirect("./");
			}
			Settings settingsInformation = new Settings();
			settingsInformation.Connection = Session["ConnectionString"].ToString();
			settingsInformation.IsNewDatabase = false;
			settingsInformation.ShouldUpdateVersionTable = false;

			DatabaseUpgrader databaseUpgrader = new DatabaseUpgrader();
            SQLFileCollection filesToRun = new SQLFileCollection();
            filesToRun.Add(new SQLFile(new System.IO.FileInfo(Server.MapPath("DeleteSampleDatabase.sql"))));

			databaseUpgrader.SQLFileProcessFinished +=new DatabaseUpgrader.SQLFileProcessFinishedEventHandler(du_SQLFileProcessFinished);
			databaseUpgrader.UpgradeDatabaseError += new DatabaseUpgrader.UpgradeDatabaseErrorEventHandler(du_UpgradeDatabaseError);
			
			Response.BufferOutput = false;	// needed to keep the user updated on progress
			Response.WriteFile("StatusHeader.htm");	
			Response.Flush();

            // Runs synchronously. The two handlers write into the unbuffered response while it
            // works, so their messages reach the browser between the header and the footer.
            databaseUpgrader.UpgradeDatabase(filesToRun, settingsInformation, Global.NorthwindSQLDeployDatabaseName, true);

			Response.WriteFile("StatusFooter.htm");
			Response.Flush();
			// End stops the page lifecycle here, so the form's normal markup is not rendered after
			// the status page.
			Response.End();
		}

		private void Button2_Click(object sender, System.EventArgs e)
		{
			Response.Redirect("../");
		}

		private void du_SQLFileProcessFinished(object sender, SQLFileFinishedEventArgs e)
		{	
            if (e.IsSuccess)
			{
                Response.Write(Global.WebMessageBoxHtml("<b>Database dropped Successfully</b>", Global.NorthwindSQLDeployDatabaseName + " was dropped Successfully.", 15, false));
			}
			else
			{
                // Newlines in the error text become <br>, so multi-line SQL errors keep their line
                // breaks inside the HTML message box.
                Response.Write(Global.WebMessageBoxHtml("<b>Database not dropped Successfully</b>", Global.NorthwindSQLDeployDatabaseName + " was not dropped Successfully.<br> Error was :" + e.ErrorStructure.ErrorMessage.Replace("\n", "<br>"), 15, true));
			}

		}

		private void du_UpgradeDatabaseError(object sender, UpgradeDatabaseErrorArgs e)
		{
            Response.Write(Global.WebMessageBoxHtml("<b>Error occured while dropping Database</b>", e.ErrorException.Message, 15, true));
		}
	}
}
