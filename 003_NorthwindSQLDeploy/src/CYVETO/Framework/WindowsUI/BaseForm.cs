using System;
using System.Windows.Forms;

namespace CYVETO.Framework.WindowsUI
{
	/// <summary>
	/// Base of the wizard's forms: a plain Form.
	/// </summary>
	public class BaseForm : Form
	{
		/// <summary>
		/// The forms keep their designed layout: Mono's stand-in for Microsoft Sans Serif is wider,
		/// so the old font-based autoscaling would enlarge the controls past the restored form size.
		/// </summary>
		public BaseForm()
		{
			AutoScale = false;
		}

		/// <summary>
		/// Keeps the form at least its MinimumSize, as .NET's Form does; Mono's Form lets a smaller
		/// size through (the wizard restores a saved size of 0 x 0 before it has saved one).
		/// </summary>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			base.SetBoundsCore(x, y, Math.Max(width, MinimumSize.Width), Math.Max(height, MinimumSize.Height), specified);
		}
	}
}
