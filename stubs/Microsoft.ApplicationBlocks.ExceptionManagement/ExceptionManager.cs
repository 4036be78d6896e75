// A stand-in for Microsoft.ApplicationBlocks.ExceptionManagement, with only the members the wizard
// calls: the application's name and version, and handlers that report an unhandled exception on
// stderr and in a message box.
using System;
using System.Threading;
using System.Windows.Forms;

namespace Microsoft.ApplicationBlocks.ExceptionManagement
{
	public sealed class ExceptionManager
	{
		private ExceptionManager()
		{
		}

		public static string ApplicationName { get; set; }

		public static string ApplicationVersion { get; set; }

		public static void UnhandledExceptionHandler(object sender, UnhandledExceptionEventArgs e)
		{
			Report(e.ExceptionObject as Exception);
		}

		public static void ThreadExceptionHandler(object sender, ThreadExceptionEventArgs e)
		{
			Report(e.Exception);
		}

		private static void Report(Exception ex)
		{
			string text = ApplicationName + " " + ApplicationVersion + ": unhandled exception" + Environment.NewLine + ex;
			Console.Error.WriteLine(text);
			try
			{
				MessageBox.Show(text, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			catch (Exception)
			{
				// No display: stderr has it.
			}
		}
	}
}
