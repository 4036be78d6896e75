/*
 * Gathers SQL Server connection details for the reconcile wizard, checks that they connect and
 * that the configured sample database exists, and passes the resulting connection string to
 * ReconcileBackend03 through session state. A first GET binds the discovered servers and refills
 * the form from any connection string already in session. Postbacks, except SQL login with both
 * boxes empty, rerun IsConnectionValid ahead of the click handlers. Back returns to the script
 * list on ReconcileBackend01.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

using CYVETO.SQLDeploy.Business;

namespace NorthwindSQLDeploy.zsValidate.Backend.Reconcile
{
	/// <summary>
	/// Summary description for ReconcileBackend02.
	/// </summary>
	public class ReconcileBackend02 : System.Web.UI.Page
	{
        protected System.Web.UI.WebControls.TextBox saPassword;
        protected System.Web.UI.WebControls.DataGrid filesGrid;
        protected System.Web.UI.WebControls.RadioButtonList RadioButtonList1;
        protected System.Web.UI.WebControls.TextBox TextBox1;
        protected System.Web.UI.WebControls.CheckBox CheckBox1;

        public bool databaseFound = false;


        protected System.Web.UI.WebControls.Panel step1;
        protected System.Web.UI.WebControls.DropDownList server;
        protected System.Web.UI.WebControls.Button btnRefresh;
        protected System.Web.UI.WebControls.TextBox password;
        protected System.Web.UI.WebControls.CheckBox blankPassword;
        protected System.Web.UI.WebControls.Button btnTestConnection;
        protected System.Web.UI.WebControls.Label errMsg;
        protected System.Web.UI.WebControls.Label Msg;
        protected System.Web.UI.WebControls.Button btnBack;
        protected System.Web.UI.WebControls.Button btnNext;
        protected System.Web.UI.WebControls.TextBox username;
        protected System.Web.UI.WebControls.RadioButtonList loginMethod;
        /// <summary>
        /// Connection string last built by IsConnectionValid or restored from session; btnNext
        /// copies it into session.
        /// </summary>
        public string conStr = "";
        protected System.Web.UI.WebControls.Image ImageFail;
        protected System.Web.UI.WebControls.Image ImagePass;

		private void Page_Load(object sender, System.EventArgs e)
		{
			if(! Page.IsPostBack)
			{
				FillServers();

				AttemptToLoadConnectionString();
			}
			else if(loginMethod.SelectedIndex == 1 &&(username.Text == "" && password.Text == ""))
			{
			}
			else
			{
				// Runs before the click handlers, so Test Connection and Next each perform the
				// check twice per postback.
				IsConnectionValid();
			}
		}

		private void AttemptToLoadConnectionString()
		{
			if(Session["ConnectionString"] != null)
			{
				conStr = Session["ConnectionString"].ToString();
				// An unknown Data Source makes FindByValue return null and IndexOf return -1,
				// which Math.Max lifts to 0, the placeholder. A match at position 2 selects 2.
				server.SelectedIndex = Math.Max(0, server.Items.IndexOf(server.Items.FindByValue(DBUtils.GetValueFromConnectionString(conStr, "Data Source"))));
				
				if(DBUtils.GetValueFromConnectionString(conStr,"Integrated Security") == "SSPI")
				{
					loginMethod.SelectedIndex = 0;
				}
				else if(DBUtils.GetValueFromConnectionString(conStr,"User ID") != "")
				{
					loginMethod.SelectedIndex = 1;
					// This handler resets blankPassword.Checked to false, so it has to come before
					// the blank-password state is restored below.
					loginMethod_SelectedIndexChanged(null,null);
                    username.Text = DBUtils.GetValueFromConnectionString(conStr, "User ID");
                    password.Text = DBUtils.GetValueFromConnectionString(conStr, "Password");
					if(DBUtils.GetValueFromConnectionString(conStr,"Password") == "")
					{
						blankPassword.Checked = true;
						blankPassword_CheckedChanged(null,null);
					}//end if
				}//end if
			}//end if
		}//end AttemptToLoadConnectionString()

		
		private void FillServers()
		{
			server.Items.Clear();

			SQLServerInstances serversCollection = SqlLocator.GetServers();
			

			server.DataSource = serversCollection;
			server.DataBind();
			// The placeholder at index 0 is the "no server" marker that IsConnectionValid and the
			// click handlers test for.
			server.Items.Insert(0,"--- SELECT SERVER ---");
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
			// Returns without touching the labels; btnTestConnection and btnNext add the
			// select-a-server message.
			if(server.SelectedIndex == 0)
				return false;

			// some need it, some dont.  So just late bind it on Next Click and init click
			Session["ServerName"] = server.SelectedItem.Text;
            // The server's display text goes into session as ServerName and into the connection
            // string DBUtils builds from the login fields.
            conStr = DBUtils.BuildSQLConnectionString(loginMethod.SelectedIndex == 0, password.Text, blankPassword.Checked, username.Text, server.SelectedItem.Text, "");
			
			string message = "";
			bool connectionValid = DBUtils.IsConnectionValid(conStr, out message);
			string dbLookup = "";
			
			if(connectionValid)
			{
                SqlConnection wrapperMasterCon = new SqlConnection(conStr);
                try
                {
                    wrapperMasterCon.Open();
                }
                catch (SqlException)
                {
                    wrapperMasterCon.Close();

                }

                // Queries the server's database list for the configured name, passed as a
                // parameter rather than concatenated.
                SqlCommand com = new SqlCommand("select name from sysdatabases where name=@name",wrapperMasterCon);
                com.Parameters.AddWithValue("@name", Global.NorthwindSQLDeployDatabaseName);

				try
				{
					// No matching row makes ExecuteScalar return null and ToString throw. The
					// empty catch leaves dbLookup empty, so the check below fails.
					dbLookup = com.ExecuteScalar().ToString();
				}
				catch 
				{
				}
				finally
				{
					wrapperMasterCon.Close();
				}

				// Both sides are lowercased, so "SALES" on the server matches a configured
				// "Sales".
				if(dbLookup.ToLower() != Global.NorthwindSQLDeployDatabaseName.ToLower())
				{
					connectionValid = false;

                    message = "Database " + Global.NorthwindSQLDeployDatabaseName + " does not exist on server. Please choose <a href=\"../Update\">Update</a> to create the database.";
				}
					
			}


			if(connectionValid)
			{
				ImageFail.Visible = false;
				ImagePass.Visible = true;
				
				errMsg.Text = "";
				Msg.Text = message;
			}
			else
			{
				// A failure shows the fail image and moves the message into errMsg, clearing Msg.
				ImageFail.Visible = true;
				ImagePass.Visible = false;
				Msg.Text = "";
				errMsg.Text = message;
			}
			return connectionValid;
		}

		private void btnTestConnection_Click(object sender, System.EventArgs e)
		{
			// A chosen server already has its labels set by IsConnectionValid; only the
			// placeholder needs this message.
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
				// The string is saved only after validation succeeds, and the redirect then ends
				// this response.
				Session["ConnectionString"] = conStr;			
				Response.Redirect("./ReconcileBackend03.aspx");
			}
			else if(server.SelectedIndex == 0)
			{
				ImageFail.Visible = true;
				errMsg.Text = "Please select a server.";
			}
		}

		private void btnBack_Click(object sender, System.EventArgs e)
		{
			Response.Redirect("./ReconcileBackend01.aspx");
		}

		private void btnRefresh_Click(object sender, System.EventArgs e)
		{
			FillServers();		
		}

		private void blankPassword_CheckedChanged(object sender, System.EventArgs e)
		{
			if(blankPassword.Checked)
			{
				// Blank password makes the box read-only and gray (RGB 224,224,224) without
				// clearing its text.
				password.ReadOnly = true;
				password.BackColor = System.Drawing.Color.FromArgb(224,224,224);
			}
			else
			{
				password.ReadOnly = false;
				password.BackColor = System.Drawing.Color.White;
			}
		}

		private void loginMethod_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Any method change clears blank password. With index 0, integrated login, both
			// credential boxes lock and blank password is disabled.
			blankPassword.Checked = false;
			if(loginMethod.SelectedIndex == 0)
			{
				blankPassword.Enabled = false;
				password.ReadOnly = true;
				password.BackColor = System.Drawing.Color.FromArgb(224,224,224);
				username.ReadOnly = true;
				username.BackColor = System.Drawing.Color.FromArgb(224,224,224);
				
			}
			else
			{
				blankPassword.Enabled = true;
				username.ReadOnly = false;
				username.BackColor = System.Drawing.Color.White;
				password.ReadOnly = false;
				password.BackColor = System.Drawing.Color.White;
			}
		}
	}
}
