namespace CYVETO.Framework.WindowsUI
{
	/// <summary>
	/// Base of the wizard's forms: a plain Form.
	/// </summary>
	public class BaseForm : System.Windows.Forms.Form
	{
	}
}
