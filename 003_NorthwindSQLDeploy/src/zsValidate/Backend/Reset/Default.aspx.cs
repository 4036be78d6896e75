namespace NorthwindSQLDeploy.zsValidate.Backend.Reset
{
	using System;
	using System.ComponentModel;
	using System.Web;
	using System.Web.SessionState;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;

	/// <summary>
	///		Summary description for _Default.
	/// </summary>
	public class _Default : System.Web.UI.Page
	{
		//
		//	Event Handlers
		#region Event Handlers
		private void Page_Load(object sender, System.EventArgs e)
		{
			// Put user code to initialize the page here
			Response.Redirect("./ResetBackend02.aspx");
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
			this.Load += new System.EventHandler(this.Page_Load);
		}
		#endregion
	}
}
