using System;
using System.Security.Cryptography;

namespace CYVETO.Framework.Utility.Diff
{
	/// <summary>
	/// Enumerations to handle diff situation.
	/// </summary>
	[Flags]
	public enum DiffOptions
	{
		/// <summary>
		/// Do not deal with discards.
		/// </summary>
		NoDiscards = 0,
		/// <summary>
		/// Handle heuristic situations, to give more human friendly output.
		/// </summary>
		Heuristic = 1
	}
}
