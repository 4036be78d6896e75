/*
 * Web form that reports whether the deployment database's schema is current, using the connection
 * string the server selection page left in session. On the first request it gives a ClientUtil
 * that string, pointed at the deployment database, plus the physical path of the scripts folder.
 * It then shows pass or fail and both version strings.
 */
namespace NorthwindSQLDeploy.zsValidate.Backend.Check
{
	using System;
	using System.Drawing;
	using System.Web;
	using System.Web.SessionState;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	using System.Data.SqlClient;

	public class CheckBackend01 : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.Panel step1;
		protected System.Web.UI.WebControls.TextBox currentVersion;
		protected System.Web.UI.WebControls.TextBox newVersion;
		protected System.Web.UI.WebControls.Label Msg;
		protected System.Web.UI.WebControls.Label errMsg;
		protected System.Web.UI.WebControls.Image ImagePass;
		protected System.Web.UI.WebControls.Image ImageFail;
		protected System.Web.UI.WebControls.Button Button2;

		public bool databaseFound = false;

		private void Page_Load(object sender, System.EventArgs e)
		{
			if (!Page.IsPostBack)
			{
				// Response.Redirect ends the response, so past this point the session value is
				// never null.
				if ( Session["ConnectionString"] == null )
				{
                    Response.Redirect("./");
				}

				RenriVia.RenriVia.ClientUtil clientUtil = new RenriVia.RenriVia.ClientUtil();

				// Whatever catalog the stored string named, Initial Catalog is replaced with the
				// deployment database name before ClientUtil uses it.
				clientUtil.strCnn = DBUtils.SetValueInConnectionString(Session["ConnectionString"].ToString(),"Initial Catalog", Global.NorthwindSQLDeployDatabaseName);

                clientUtil.strSQLScriptPath = Server.MapPath(Global.NorthwindSQLDeployDatabaseScriptsDir);

				// When IsNewVersion returns true, the fail image and an Update link are shown; in
				// both cases the two version boxes are filled below.
				if (clientUtil.IsNewVersion())
				{
					// If database is not latest, display new version and database version
					ImageFail.Visible  = true;
					errMsg.Text = "Database version is not the latest. Please <a href=\"../Update\">Update</a> the database.";
				}
				else
				{
					ImagePass.Visible  = true;
					Msg.Text = "Database version is the latest";				
				}
				newVersion.Text = clientUtil.NewDatabaseVersion;
				currentVersion.Text = clientUtil.CurrentDatabaseVersion;			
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
		///		Required method for Designer support - do not modify
		///		the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{    
			this.Button2.Click += new System.EventHandler(this.Button2_Click);
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion

		private void Button2_Click(object sender, System.EventArgs e)
		{				
			// Button2 returns to the parent folder without touching the session.
			Response.Redirect("../");
		}
	}
}
