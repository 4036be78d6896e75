/*
 * Web form where the administrator picks a SQL Server from a list, chooses a login method and
 * credentials, and the page tests both the connection and whether the deployment database exists
 * on that server. FillServers loads the list on the first request. Every later postback runs
 * IsConnectionValid from Page_Load, and the Test and Next handlers run it again. IsConnectionValid
 * shows pass or fail images and messages, and passes its connection string to the handlers through
 * the conStr field. Next saves conStr in session under "ConnectionString", the key the
 * version-check page requires.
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

	public class CheckBackend02 : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.TextBox saPassword;
		protected System.Web.UI.WebControls.DataGrid filesGrid;
		protected System.Web.UI.WebControls.RadioButtonList RadioButtonList1;
		protected System.Web.UI.WebControls.TextBox TextBox1;
		protected System.Web.UI.WebControls.CheckBox CheckBox1;
		protected System.Web.UI.WebControls.Panel step1;
		protected System.Web.UI.WebControls.Button btnRefresh;
		protected System.Web.UI.WebControls.DropDownList server;
		protected System.Web.UI.WebControls.Button btnTestConnection;
		protected System.Web.UI.WebControls.TextBox username;
		protected System.Web.UI.WebControls.TextBox password;
		protected System.Web.UI.WebControls.RadioButtonList loginMethod;
		protected System.Web.UI.WebControls.CheckBox blankPassword;
		protected System.Web.UI.WebControls.Label errMsg;
		protected System.Web.UI.WebControls.Label Msg;
		protected System.Web.UI.WebControls.Button btnNext;
		protected System.Web.UI.WebControls.Button btnBack;
		protected System.Web.UI.WebControls.Image ImagePass;
		protected System.Web.UI.WebControls.Image ImageFail;
		protected System.Web.UI.WebControls.TextBox dbName;

		public bool databaseFound = false;
		/// <summary>
		/// Set by every IsConnectionValid call, including failed ones, so btnNext_Click reads the
		/// string built during the same request.
		/// </summary>
		public string conStr="";

		/// <summary>
		/// Method to fill server names in dropdown list on page
		/// </summary>
		private void FillServers()
		{			
			// The list is cleared first so a refresh does not append to the old list. The
			// placeholder inserted at index 0 after binding is what IsConnectionValid and the
			// handlers treat as no server selected.
			server.Items.Clear();		
			server.DataSource = SqlLocator.GetServers();
			server.DataBind();		
			server.Items.Insert(0,"--- SELECT SERVER ---");
		}

		private void Page_Load(object sender, System.EventArgs e)
		{
			// Servers are only loaded on the first request; postbacks do not rebuild the list, so
			// the user's selection is kept.
			if (!Page.IsPostBack)
			{
				FillServers();
				dbName.Text = Global.NorthwindSQLDeployDatabaseName;
			}
			else
			{
				// Index 1 of loginMethod is one of the options that unlock the username box. With
				// both boxes blank the check is skipped, so an incomplete form shows no failure.
				// Page_Load runs before click handlers, so a Test or Next click checks the
				// connection twice.
				if (loginMethod.SelectedIndex==1 && username.Text == "" && password.Text == "")
				{
					// no need to verify if user select sql login but doesnt enter all the needed parameters
				}
				else
				{
					IsConnectionValid();
				}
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
			this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
			this.loginMethod.SelectedIndexChanged += new System.EventHandler(this.loginMethod_SelectedIndexChanged);
			this.blankPassword.CheckedChanged += new System.EventHandler(this.blankPassword_CheckedChanged);
			this.btnTestConnection.Click += new System.EventHandler(this.btnTestConnection_Click);
			this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			this.Load += new System.EventHandler(this.Page_Load);

		}
		#endregion

		/// <summary>
		/// Returns true only when the server accepts the connection and sysdatabases lists the
		/// deployment database name. On failure the DBUtils message or the not-found text goes to
		/// errMsg and the fail image shows. It also sets conStr and Session["ServerName"], even
		/// when the check fails.
		/// </summary>
		private bool IsConnectionValid()
		{
			// Default return value
			bool isValid = false;

			// No server selected so return false
			if (server.SelectedIndex == 0)
				return false;
			
			// Set session server name
			Session["ServerName"] = server.SelectedItem.Text;

			// Connect to server to check whether the database exists.
			conStr = DBUtils.BuildSQLConnectionString(loginMethod.SelectedIndex==0, password.Text, blankPassword.Checked, username.Text, server.SelectedItem.Text, "");
			string exMsg = "";
			// exMsg receives the message from DBUtils; on success it is shown in Msg rather than
			// errMsg.
			isValid = DBUtils.IsConnectionValid(conStr, out exMsg);

			// Stays empty when the query fails or returns no row, and the comparison below treats
			// empty as a missing database.
			string dbname="";

			// If can connect to server
			if(isValid)
			{
				// Then check whether database is created
				SqlConnection sqlConnection = new SqlConnection(conStr);
				// A SqlException from Open is swallowed here. ExecuteScalar below then throws on
				// the closed connection, the empty catch absorbs it, and dbname stays empty.
				try
				{
					sqlConnection.Open();
				}
				catch(SqlException)
				{
					sqlConnection.Close();
				}
				// The name is passed as a parameter. ExecuteScalar returns null when no row
				// matches, and calling ToString on that throws, which the empty catch also
				// absorbs.
				SqlCommand readCommand = new SqlCommand("select name from sysdatabases where name=@name",sqlConnection);
				readCommand.Parameters.Add(new SqlParameter("@name", Global.NorthwindSQLDeployDatabaseName));
				try
				{
					dbname = readCommand.ExecuteScalar().ToString();
				}
				catch{}
				finally
				{
					sqlConnection.Close();
				}

				//if any of the issue when read, then considered as not created
				if (dbname.ToLower() != Global.NorthwindSQLDeployDatabaseName.ToLower() )
				{
					// Reached when the names differ ignoring case, including the empty name left
					// by a failed read; the message links to the Update page.
					isValid = false;
					exMsg = "Database " + Global.NorthwindSQLDeployDatabaseName + " does not exist on server. Please choose <a href=\"../Update\">Update</a> to create the database.";
				}
			}

			// Exactly one of the two images is made visible, and the message goes to Msg or errMsg
			// to match.
			if (isValid)
			{
				ImageFail.Visible = false;
				ImagePass.Visible = true;
				errMsg.Text = "";
				Msg.Text = exMsg;
			}
			else
			{
				ImageFail.Visible = true;
				ImagePass.Visible = false;
				Msg.Text = "";
				errMsg.Text = exMsg;
			}
			return isValid;
		}

		private void btnTestConnection_Click(object sender, System.EventArgs e)
		{
			// Only adds the select-server text; every other failure was already displayed by
			// IsConnectionValid.
			if(!IsConnectionValid())
			{
				if (server.SelectedIndex == 0)
				{	
					ImageFail.Visible = true;
					errMsg.Text = "Please select a server.";
				}
			}
		}

		private void btnNext_Click(object sender, System.EventArgs e)
		{
			if(IsConnectionValid())
			{
				// Stores the checked connection string under the session key CheckBackend01
				// requires; a failed check stays on this page with its message already set.
				Session["ConnectionString"] = conStr;
				Response.Redirect("./CheckBackend01.aspx");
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
			// Locks and greys the password box while blank password is checked. Both the box text
			// and this flag are passed to BuildSQLConnectionString.
			if (blankPassword.Checked)
			{
				password.ReadOnly = true;
				password.BackColor = Color.FromArgb(224,224,224);
			}
			else
			{
				password.ReadOnly = false;
				password.BackColor = Color.White;
			}
		}

		private void loginMethod_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Blank password is reset on every switch. Index 0 locks and greys both credential
			// boxes and disables blank password; any other index unlocks them. Index 0 is also
			// when IsConnectionValid passes true as the first argument to
			// BuildSQLConnectionString.
			blankPassword.Checked = false;
			if (loginMethod.SelectedIndex == 0)
			{
				blankPassword.Enabled = false;
				password.ReadOnly = true;
				password.BackColor = Color.FromArgb(224,224,224);
				username.ReadOnly = true;
				username.BackColor = Color.FromArgb(224,224,224);
			}
			else
			{
				blankPassword.Enabled = true;
				username.ReadOnly = false;
				username.BackColor = Color.White;
				password.ReadOnly = false;
				password.BackColor = Color.White;
			}			
		}
	}
}
