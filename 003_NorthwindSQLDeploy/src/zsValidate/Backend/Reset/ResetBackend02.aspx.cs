/*
 * Collects and checks the SQL Server connection used by the reset step. On first load it fills the
 * server list from SqlLocator, defaults the database name and prefills the controls from any
 * connection string already in session. On each postback it revalidates, unless SQL login is
 * chosen with both fields blank. IsConnectionValid builds a connection string without a catalog,
 * tests it, confirms the configured database is listed in sysdatabases, sets the pass/fail images
 * and messages, and leaves the string in conStr. btnNext stores conStr in session and moves to
 * ResetBackend01, which sets the catalog itself.
 */
namespace NorthwindSQLDeploy.zsValidate.Backend.Reset
{
	using System;
	
	using System.Data.SqlClient;
	using System.Drawing;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	
	/// <summary>
	///		Summary description for zsValidate.
	/// </summary>
	public class ResetBackend02 : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.TextBox				saPassword;
		protected System.Web.UI.WebControls.DataGrid			filesGrid;
		protected System.Web.UI.WebControls.RadioButtonList		RadioButtonList1;
		protected System.Web.UI.WebControls.TextBox				TextBox1;
		protected System.Web.UI.WebControls.CheckBox			CheckBox1;
		protected System.Web.UI.WebControls.Panel				step1;
		protected System.Web.UI.WebControls.Button				btnRefresh;
		protected System.Web.UI.WebControls.DropDownList		server;
		protected System.Web.UI.WebControls.Button				btnTestConnection;
		protected System.Web.UI.WebControls.TextBox				username;
		protected System.Web.UI.WebControls.TextBox				password;
		protected System.Web.UI.WebControls.RadioButtonList		loginMethod;
		protected System.Web.UI.WebControls.CheckBox			blankPassword;
		protected System.Web.UI.WebControls.Label				errMsg;
		protected System.Web.UI.WebControls.Label				Msg;
		protected System.Web.UI.WebControls.Button				btnNext;
		protected System.Web.UI.WebControls.Button				btnBack;
		protected System.Web.UI.WebControls.Image				ImagePass;
		protected System.Web.UI.WebControls.Image				ImageFail;
		protected System.Web.UI.WebControls.TextBox				dbName;

		public bool					databaseFound = false;
	
		/// <summary>
		/// Holds the last built or loaded connection string; it is rebuilt on each request, so
		/// btnNext relies on IsConnectionValid setting it in the same request.
		/// </summary>
		public string				conStr = "";
        
		private void Page_Load(object sender, System.EventArgs e)
		{
			if (!Page.IsPostBack)
			{
				FillServers();
				dbName.Text	= Global.NorthwindSQLDeployDatabaseName;
				AttemptToLoadConnectionString();
			}
			else
			{
				// Postbacks revalidate, which sets the images and messages; SQL login with no
				// username and no password is skipped, so switching the login method does not show
				// an error.
				if (!(loginMethod.SelectedIndex == 1 && username.Text == "" && password.Text == "") )
				{
					IsConnectionValid();
				}
			}

		}

		private void AttemptToLoadConnectionString()
		{
			if (Session["ConnectionString"] != null)
			{
				conStr		= Session["ConnectionString"].ToString();
				// FindByValue returns null for a server not in the list, IndexOf(null) gives -1,
				// and Math.Max turns that into 0, the placeholder.
				server.SelectedIndex = Math.Max(0, server.Items.IndexOf(server.Items.FindByValue(DBUtils.GetValueFromConnectionString(conStr, "Data Source"))));
				// SSPI selects Windows login (index 0); otherwise a User ID selects SQL login, and
				// the change handler is called directly to unlock the fields before they are
				// filled.
				if (DBUtils.GetValueFromConnectionString(conStr, "Integrated Security") == "SSPI")
				{
					loginMethod.SelectedIndex		= 0;
				}
				else if (DBUtils.GetValueFromConnectionString(conStr, "User ID") != "")
				{
					loginMethod.SelectedIndex		= 1;
					loginMethod_SelectedIndexChanged(null, null);
					username.Text					= DBUtils.GetValueFromConnectionString(conStr, "User ID");
					password.Text					= DBUtils.GetValueFromConnectionString(conStr, "Password");
					// An empty saved password ticks blankPassword and greys the password box.
					if (DBUtils.GetValueFromConnectionString(conStr, "Password") == "")
					{
						blankPassword.Checked			= true;
						blankPassword_CheckedChanged(null, null);
					}
				}
	
			}
		}
		
		private void FillServers()
		{
			server.Items.Clear();
			server.DataSource	= SqlLocator.GetServers();
			server.DataBind();
			// The placeholder is inserted at index 0 after binding, so SelectedIndex 0 means no
			// server has been chosen.
			server.Items.Insert(0,"--- SELECT SERVER ---");
		}
		
		#region Web Form Designer generated code
		protected override void OnInit(EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		private void InitializeComponent()
		{    
			this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
			this.loginMethod.SelectedIndexChanged += new System.EventHandler(this.loginMethod_SelectedIndexChanged);
			this.blankPassword.CheckedChanged += new System.EventHandler(this.blankPassword_CheckedChanged);
			this.btnTestConnection.Click += new System.EventHandler(this.btnTestConnection_Click);
			this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion
	
		private bool IsConnectionValid()
		{
			string	msg		= "";
			bool	status	= false;
			
			// With the placeholder selected nothing is tested and no message is set; the callers
			// add the prompt.
			if (server.SelectedIndex == 0) 
			{
				return false;
			}
			else 
			{
				Session["ServerName"]		= server.SelectedItem.Text;
			}

			// server, username, password, blankpassword from login method
			conStr				= DBUtils.BuildSQLConnectionString(loginMethod.SelectedIndex == 0, password.Text, blankPassword.Checked, username.Text, server.SelectedItem.Text, "");
			status				= DBUtils.IsConnectionValid(conStr, out msg);
			string	result		= "";
			if (status) 
			{
				// connection works, test connection
				SqlConnection conSQL		= new SqlConnection(conStr);
				try
				{
					conSQL.Open();
				}
				catch (SqlException) 
				{
					conSQL.Close();
				}
        
				// Confirms the configured database exists by name. When no row matches,
				// ExecuteScalar returns null, the ToString throws, the empty catch keeps result
				// empty, and the check below fails.
				SqlCommand cmd				= new SqlCommand("select name from sysdatabases where name=@name", conSQL);
				cmd.Parameters.Add(new SqlParameter("@name", Global.NorthwindSQLDeployDatabaseName));
				try
				{
					result						= cmd.ExecuteScalar().ToString();
				}
				catch 
				{
				}
				finally
				{
					conSQL.Close();
				}

				// The compare ignores case, so NORTHWIND matches Northwind.
				if (result.ToLower() != Global.NorthwindSQLDeployDatabaseName.ToLower())
				{
					status					= false;
					msg						= "Database " + Global.NorthwindSQLDeployDatabaseName + " does not exist on " + server.SelectedItem.Text + ". Please choose <a href=\"../Update\">Update</a> to create the database.";
					
				}
			}

			if (status)
			{
				ImageFail.Visible			= false;
				ImagePass.Visible			= true;
				errMsg.Text					= "";
				Msg.Text					= msg;

			}
			else
			{
				ImageFail.Visible			= true;
				ImagePass.Visible			= false;
				Msg.Text					= "";
				errMsg.Text					= msg;
			}

			return status;

		}
		
		private void btnTestConnection_Click(object sender, System.EventArgs e)
		{
			// IsConnectionValid shows its own outcome; only the placeholder case needs the extra
			// prompt here.
			if (!IsConnectionValid() && server.SelectedIndex == 0)  
			{
				ImageFail.Visible = true;
				errMsg.Text = "Please select a server.";
			}
			
			
		}

		private void btnNext_Click(object sender, System.EventArgs e)
		{
			if (IsConnectionValid())
			{
				// Saved only after a successful check; ResetBackend01 redirects away when it is
				// missing.
				Session["ConnectionString"]			= conStr;
				
				Response.Redirect("./ResetBackend01.aspx");
			}
			else
			{
				if (server.SelectedIndex == 0)
				{
					ImageFail.Visible = true;
					errMsg.Text = "Please select a server.";
				}
			}
		}
		
		private void btnBack_Click(object sender, System.EventArgs e)
		{
			Response.Redirect("../");
		}

		private void btnRefresh_Click(object sender, System.EventArgs e)
		{
			FillServers();
		}

		private void blankPassword_CheckedChanged(object sender, System.EventArgs e)
		{
			if (blankPassword.Checked) 
			{
				password.ReadOnly		= true;
				password.BackColor		= Color.FromArgb(224, 224, 224);
			}
			else
			{
				password.ReadOnly		= false;
				password.BackColor		= Color.White;
			}
		}

		private void loginMethod_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Changing the method always clears blankPassword. Windows login (index 0) greys and
			// locks username and password and disables the checkbox, while SQL login unlocks them.
			blankPassword.Checked	= false;
			if (loginMethod.SelectedIndex == 0)
			{
				blankPassword.Enabled	= false;
				password.ReadOnly		= true;
				password.BackColor		= Color.FromArgb(224, 224, 224);
				username.ReadOnly		= true;
				username.BackColor		= Color.FromArgb(224, 224, 224);
			}
			else
			{
				blankPassword.Enabled	= true;
				username.ReadOnly		= false;
				username.BackColor		= Color.White;
				password.ReadOnly		= false;
				password.BackColor		= Color.White;
			}
		}
	}
}
