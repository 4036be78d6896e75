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

	/// <summary>
	/// Difference type enumeration.
	/// </summary>
	public enum DifferenceTypes
	{
		/// <summary>
		/// Value has been added.
		/// </summary>
		Added,
		/// <summary>
		/// Value has been deleted.
		/// </summary>
		Deleted,
		/// <summary>
		/// Value has been changed.
		/// </summary>
		Changed
	}
}
