/*
 * Checks percentage rounding, percent calculation and generic swapping in MathUtils against fixed
 * inputs and expected outputs.
 */
using NUnit.Framework;

namespace PtxUtils
{
	[TestFixture]
	class MathUtilsTests
	{
		#region Tests
		/// <summary>
		/// Values strictly between 0 and 1 are expected never to land on 0 or 100: 0.001 gives 1
		/// and 0.999 gives 99, while 0.499 and 0.501 both give 50.
		/// </summary>
		[TestCase(0.0, 0)]
		[TestCase(1.0, 100)]
		[TestCase(.001, 1)]
		[TestCase(0.991, 99)]
		[TestCase(0.999, 99)]
		[TestCase(0.50, 50)]
		[TestCase(0.499, 50)]
		[TestCase(.501, 50)]
		public void RoundToWholePercentage(double v, int expectedResult)
		{
			Assert.AreEqual(expectedResult, MathUtils.RoundToWholePercentage((float)v));
		}

		/// <summary>
		/// A zero total is expected to give 0 rather than fail.
		/// </summary>
		[TestCase(0, 0, 0)]
		[TestCase(2.3, 2.3, 100)]
		public void CalcPercent(double done, double total, int expected)
		{
			Assert.AreEqual(expected, MathUtils.CalcPercent((float)done, (float)total));
		}

		[TestCase]
		public void Swap_Int_ValuesAreSwapped()
		{
			int a = 11;
			int b = 49;

			MathUtils.Swap(ref a, ref b);
			Assert.AreEqual(11, b);
			Assert.AreEqual(49, a);
		}

		[TestCase]
		public void Swap_String_ValuesAreSwapped()
		{
			string a = "11";
			string b = "49";

			MathUtils.Swap(ref a, ref b);
			Assert.AreEqual("11", b);
			Assert.AreEqual("49", a);
		}
		#endregion
	}
}
