/*
 * Shows the wizard's first step. Every request displays the host name and the absolute address of
 * the scripts folder, and the first request lists the SQL scripts found in that folder in a grid.
 * Button1 moves on to the connection step and Button2 leaves the wizard for the parent folder.
 */
using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

using CYVETO.SQLDeploy.Business;


namespace NorthwindSQLDeploy.zsValidate.Backend.Update
{
	public class UpdateBackend01 : System.Web.UI.Page
	{
		public bool databaseFound = false;
		protected System.Web.UI.WebControls.Panel step1;
		protected System.Web.UI.WebControls.DataGrid filesToRun;
		protected System.Web.UI.WebControls.Button Button2;
		protected System.Web.UI.WebControls.Button Button1;
		protected System.Web.UI.WebControls.Label hostName;
		protected System.Web.UI.WebControls.Label scriptsDir;
	
		private void Page_Load(object sender, System.EventArgs e)
		{

			// Resolving the scripts directory against the request URL turns a relative setting
			// into a full address on this host.
			scriptsDir.Text = new Uri(Request.Url, Global.NorthwindSQLDeployDatabaseScriptsDir).ToString();
			hostName.Text = Request.Url.Host;

			// The grid is bound only on the first request; on postbacks the DataGrid rebuilds its
			// rows from view state.
			if (!Page.IsPostBack)
			{
				FillGrid();
			}

		}

		private void FillGrid()
		{
			Settings settings = new Settings();

			settings.FolderPath = Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);
			settings.Mode = UserModeEnum.AutomaticMode;

			SQLFileFinder SQLFinder  = new SQLFileFinder();
			// The finder is filled from the folder path in automatic mode and then bound
			// directly as the grid's data source.
			SQLFinder.FillAdvanced(settings);

			filesToRun.DataSource  = SQLFinder;
			filesToRun.DataBind();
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
			this.Button2.Click += new System.EventHandler(this.Button2_Click);
			this.Button1.Click += new System.EventHandler(this.Button1_Click);
			this.Load += new System.EventHandler(this.Page_Load);

		}
		#endregion

		private void Button1_Click(object sender, System.EventArgs e)
		{
			// Passing true ends the current response after the redirect header is sent.
			Response.Redirect("./UpdateBackend02.aspx", true);
		}

		private void Button2_Click(object sender, System.EventArgs e)
		{
			Response.Redirect("../");
		}
	}
}
