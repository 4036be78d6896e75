/*
 * Lets the user pick a server and a Windows or SQL login, then checks the connection before moving
 * on. On the first request it fills the server list and restores any earlier choice from the
 * "ConnectionString" session value. On each later postback it rebuilds and tests the connection,
 * which also sets "ServerName" in session. Next stores the tested connection string in session and
 * moves to the version and script step. The login-method and blank-password handlers keep the text
 * boxes' read-only state and grey colour in step with the choices.
 */
using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using CYVETO.SQLDeploy.Business;

using System.Drawing;


namespace NorthwindSQLDeploy.zsValidate.Backend.Update
{
	public class UpdateBackend02 : System.Web.UI.Page
	{
		public bool databaseFound = false;
		public string conStr = "";
	
		#region  Defined Controls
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
		#endregion


		private void Page_Load(object sender, System.EventArgs e)
		{
			if(!Page.IsPostBack)
			{
				FillServers();
				
				dbName.Text = Global.NorthwindSQLDeployDatabaseName;

				AttemptToLoadConnectionString();
			}
			else
			{
				// The connection is retested on postbacks, except when SQL login is selected and
				// both username and password are still empty.
				if(loginMethod.SelectedIndex != 1 || username.Text != "" || password.Text != "")
					IsConnectionValid();
			}
		}

		/// <summary>
		/// Restores the form when the user returns from a later step. Setting SelectedIndex or
		/// Checked in code raises no change event, so the handlers are called directly. The
		/// login-method handler clears blankPassword, so blankPassword must be set and its handler
		/// called after it.
		/// </summary>
		private void AttemptToLoadConnectionString()
		{
			if(Session["ConnectionString"] != null)
			{
				conStr = Session["ConnectionString"].ToString();
	
				server.SelectedIndex = Math.Max(0, server.Items.IndexOf(server.Items.FindByValue(DBUtils.GetValueFromConnectionString(conStr, "Data Source"))));

				// Windows login is index 0 and SQL login is index 1, matching the index checks in
				// the other handlers.
				if(DBUtils.GetValueFromConnectionString(conStr, "Integrated Security") == "SSPI")
				{
					loginMethod.SelectedIndex = 0;
				}
				else if(DBUtils.GetValueFromConnectionString(conStr, "User ID") != "")
				{
					loginMethod.SelectedIndex = 1;
					loginMethod_SelectedIndexChanged(null, null);
					
					username.Text = DBUtils.GetValueFromConnectionString(conStr, "User ID");
					password.Text = DBUtils.GetValueFromConnectionString(conStr, "Password");
					if(DBUtils.GetValueFromConnectionString(conStr, "Password") == "")
					{
						blankPassword.Checked = true;
						blankPassword_CheckedChanged(null,null);
					}
				}
			}
		}

		private void FillServers()
		{
			server.Items.Clear();
			server.DataSource = SqlLocator.GetServers();
			server.DataBind();
			// The placeholder is inserted after binding, so index 0 always means "no server
			// chosen". IsConnectionValid and the button handlers rely on this.
			server.Items.Insert(0, "--- SELECT SERVER ---");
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
		/// Returns false at once, leaving every label unchanged, when no server is chosen.
		/// Otherwise it builds the connection string into conStr, tests it, and shows the pass or
		/// fail image. The tester's message goes to Msg on success and to errMsg on failure.
		/// </summary>
		private bool IsConnectionValid()
		{
			if(server.SelectedIndex == 0)
			{
				return false;
			}

			// Define Session Variables
			Session["ServerName"] = server.SelectedItem.Text;
			

			// Index 0 selects Windows login. The password, blank-password flag and username are
			// passed in every case.
			conStr = DBUtils.BuildSQLConnectionString(loginMethod.SelectedIndex == 0, password.Text, blankPassword.Checked, username.Text, server.SelectedItem.Text, "");
			string errMessageStr = "";
			bool IsValid = DBUtils.IsConnectionValid(conStr, out errMessageStr);

			#region Handle messages
			// show error messages
			if(IsValid)
			{
				ImageFail.Visible = false;
				ImagePass.Visible = true;
				errMsg.Text = "";
				Msg.Text = errMessageStr;
			}
			else
			{
				ImageFail.Visible = true;
				ImagePass.Visible = false;
				Msg.Text = "";
				errMsg.Text = errMessageStr;
			}				
			#endregion

			return IsValid;
		}

		private void btnTestConnection_Click(object sender, System.EventArgs e)
		{
			// do not overwrite the server error message if user has not selected from list
			if(!IsConnectionValid() && server.SelectedIndex == 0)
			{
				ImageFail.Visible = true;
				errMsg.Text = "Please select a server.";
			}
		}

		private void btnNext_Click(object sender, System.EventArgs e)
		{
			if(IsConnectionValid())
			{
				// The connection string reaches session only after a successful test. The next
				// step sends the user back to the start when it is missing.
				Session["ConnectionString"] = conStr;	
				Response.Redirect("./UpdateBackend03.aspx");
				
			}
			else
			{
				if(server.SelectedIndex == 0)
				{
					ImageFail.Visible = true;
					errMsg.Text = "Please select a server.";
				}
			}
		}

		private void btnBack_Click(object sender, System.EventArgs e)
		{
			Response.Redirect("./UpdateBackend01.aspx");
		}

		private void btnRefresh_Click(object sender, System.EventArgs e)
		{
			FillServers();
		}

		private void blankPassword_CheckedChanged(object sender, System.EventArgs e)
		{
			if(blankPassword.Checked)
			{
				password.ReadOnly = true;
				// This grey matches the one the login-method handler uses for read-only fields.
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
			// Changing the method always clears the blank-password choice; with Windows login the
			// username, password and that checkbox are all locked.
			blankPassword.Checked = false;	
			if(loginMethod.SelectedIndex == 0) // windows
			{
				blankPassword.Enabled = false;
			
				password.ReadOnly = true;
				password.BackColor = Color.FromArgb(224,224,224);
			
				username.ReadOnly = true;
				username.BackColor = Color.FromArgb(224,224,224);
			}
			else // sql server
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
