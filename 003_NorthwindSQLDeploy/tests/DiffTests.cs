/*
 * The line diff engine that the Reconcile job's comparison rests on.
 */
using CYVETO.Framework.Utility.Diff;
using NUnit.Framework;

namespace NorthwindSQLDeploy.Tests
{
	[TestFixture]
	public class DiffTests
	{
		[Test]
		public void DifferenceRangesAreArrayPositionsAndCounts()
		{
			// Example: "a b c d" against "a x y d" gives one Changed block at index 1 of each
			// array, two elements long on each side, so the ranges are array positions and counts,
			// not line numbers.
			DiffCollection d = new Diff().Differences(new object[] { "a", "b", "c", "d" }, new object[] { "a", "x", "y", "d" });
			Assert.AreEqual(1, d.Count);
			Assert.AreEqual(DifferenceTypes.Changed, d[0].DifferenceType);
			Assert.AreEqual(new[] { 1, 2, 1, 2 }, new[] { d[0].Index1, d[0].Length1, d[0].Index2, d[0].Length2 });
			d = new Diff().Differences(new object[] { "a", "b" }, new object[] { "a", "x", "b" });
			// An insertion still records where it falls in the first array: Index1 1 with Length1
			// 0.
			Assert.AreEqual(new[] { 1, 0, 1, 1 }, new[] { d[0].Index1, d[0].Length1, d[0].Index2, d[0].Length2 });
		}
	}
}
