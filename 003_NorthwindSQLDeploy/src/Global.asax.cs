/*
 * Holds the application class for the site. ASP.NET binds the Application_ and Session_ handlers
 * by name, so they run at application and session start and end and around each request. Every
 * handler is empty and changes nothing. Unhandled errors therefore get the default error handling,
 * and Session_End is raised only for in-process session state. The only work happens in the
 * constructor, which creates an empty component container.
 */
using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;

namespace NorthwindSQLDeploy
{
	/// <summary>
	/// ASP.NET may create several instances of this class, one for each request served at the same
	/// time. Instance fields are therefore not shared between requests.
	/// </summary>
	public class Global : System.Web.HttpApplication
	{
		/// <summary>
		/// Stays null until the constructor runs InitializeComponent, which sets it to an empty
		/// Container.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Runs for each pooled instance, so every instance gets its own container.
		/// </summary>
		public Global()
		{
			InitializeComponent();
		}	

		/// <summary>
		/// Handles the Start event of the Application control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected void Application_Start(Object sender, EventArgs e)
		{
			
		}

		/// <summary>
		/// Handles the Start event of the Session control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected void Session_Start(Object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Handles the BeginRequest event of the Application control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected void Application_BeginRequest(Object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Handles the EndRequest event of the Application control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected void Application_EndRequest(Object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Handles the AuthenticateRequest event of the Application control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected void Application_AuthenticateRequest(Object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Handles the Error event of the Application control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected void Application_Error(Object sender, EventArgs e)
		{
			// Fires when an error occurs

		}

		/// <summary>
		/// Handles the End event of the Session control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected void Session_End(Object sender, EventArgs e)
		{
			// Fires when the session ends

		}

		/// <summary>
		/// Handles the End event of the Application control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected void Application_End(Object sender, EventArgs e)
		{

		}
			
		#region Web Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{    
			this.components = new System.ComponentModel.Container();
		}
		#endregion
	}
}
