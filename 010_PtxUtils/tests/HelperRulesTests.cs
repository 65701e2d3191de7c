using NUnit.Framework;
using PtxUtils.UI;

namespace PtxUtils
{
	/// <summary>
	/// Verse numbers on one line become a range string; a text's script gives its language; a
	/// combo box's items are found by the value they stand for.
	/// </summary>
	[TestFixture]
	public class HelperRulesTests
	{
		[Test]
		public void CreateRangeString_SortsAndJoinsRunsOfConsecutiveNumbers()
		{
			Assert.AreEqual("1-3, 5, 7-8", ListUtils.CreateRangeString(new[] { 8, 5, 3, 2, 1, 7, 2 }, n => n.ToString()));
			Assert.AreEqual("<4>", ListUtils.CreateRangeString(new[] { 4 }, n => "<" + n + ">"));
		}

		[Test]
		public void GetLangID_TakesTheScriptOfMostLetters()
		{
			Assert.AreEqual("ar", TTFScriptNameFinder.GetLangID("abc \u0627\u0644\u0639\u0631\u0628\u064A\u0629 1:2"));
			Assert.AreEqual("ja", TTFScriptNameFinder.GetLangID("\u65E5\u672C\u8A9E\u306E\u6587"));
			Assert.AreEqual("", TTFScriptNameFinder.GetLangID("In the beginning 1:1"));
		}

		[Test]
		public void DisplayValueList_IndexesMatchTheSortedComboBox()
		{
			var list = new DisplayValueList { new DisplayValue("français", "fr"), new DisplayValue("English", "en") };
			using (var combo = new System.Windows.Forms.ComboBox())
			{
				list.AddToComboBox(combo, true);
				int index = list.LookupValueIndex("fr");
				Assert.AreEqual("français", combo.Items[index].ToString());
				Assert.AreEqual(-1, list.LookupValueIndex("de"));
			}
		}
	}
}
