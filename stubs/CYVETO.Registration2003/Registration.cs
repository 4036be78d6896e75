// A stand-in for the maker's registration library CYVETO.Registration2003, with only the members
// the wizard's Loader calls. It holds no registration and decodes nothing: Decrypt always answers
// TrialExpired, so the wizard runs only in its free mode (a valid .sdproj on the command line).
using System.Globalization;
using System.Windows.Forms;

namespace CYVETO.Registration2003
{
	public enum enumRegisterType { RegisterMachine }

	public enum RegistrationStatus { FreeToUse, Registered, TrialExpired }

	public class Registration
	{
		private readonly string productName, description;
		private readonly double version;

		public Registration(enumRegisterType registerType, int noOfTrialUses, string productName,
			double version, string description, string productURL, string productsURL)
		{
			this.productName = productName;
			this.version = version;
			this.description = description;
		}

		/// <summary>No registration is ever recorded here.</summary>
		public bool IsRegistered
		{
			get { return false; }
		}

		/// <summary>Always refuses: nothing is decoded.</summary>
		public RegistrationStatus Decrypt(bool isRegistered, byte[] key)
		{
			return RegistrationStatus.TrialExpired;
		}

		/// <summary>A small About box with the product's name, version and description.</summary>
		public void ShowAbout()
		{
			using (Form form = new Form())
			{
				form.Text = "About " + productName;
				form.FormBorderStyle = FormBorderStyle.FixedDialog;
				form.StartPosition = FormStartPosition.CenterScreen;
				form.MaximizeBox = form.MinimizeBox = false;
				form.ClientSize = new System.Drawing.Size(360, 140);
				Label label = new Label();
				label.SetBounds(12, 12, 336, 80);
				label.Text = productName + "\nVersion " + version.ToString("0.0##", CultureInfo.InvariantCulture) + "\n\n" + description;
				Button ok = new Button();
				ok.Text = "OK";
				ok.DialogResult = DialogResult.OK;
				ok.SetBounds(273, 105, 75, 23);
				form.AcceptButton = ok;
				form.Controls.Add(label);
				form.Controls.Add(ok);
				form.ShowDialog();
			}
		}
	}
}
