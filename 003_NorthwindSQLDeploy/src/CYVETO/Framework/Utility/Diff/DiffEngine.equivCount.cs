namespace CYVETO.Framework.Utility.Diff
{
	public partial class DiffEngine
	{
		private partial class file_data
		{
			/// <summary>
			/// Number of this file's lines per equivalence code, indexed by code (codes run from 1
			/// to the engine's equiv_max - 1).
			/// </summary>
			internal int[] equivCount()
			{
				int[] counts = new int[parentClass.equiv_max];
				for (int i = 0; i < buffered_lines; i++)
					counts[equivs[i]]++;
				return counts;
			}
		}
	}
}
