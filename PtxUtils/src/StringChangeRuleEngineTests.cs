/*
 * Trains StringChangeRuleEngine on pairs of words before and after a spelling change, then checks
 * which changes it applies to other words. Each test follows the order Train, FinishTraining,
 * ApplyRules. CreateNoChangeRules decides whether unchanged training pairs also yield rules, and
 * EstimateSuccessRate scores the rules against their own training data.
 */
using System.Collections.Generic;
using NUnit.Framework;
using System;

namespace PtxUtils
{
	/// <summary>
	/// "A Decision List of Lexical Frames for Speech Recognition"
	/// </summary>
	[TestFixture]
	public class StringChangeRuleEngineTests
	{
		[Test]
		public void Strings()
		{
			// Only builds the composed and decomposed forms of one word and stores the composed
			// one under ordinal and invariant-culture keys; it passes unless a call throws.
			string s = "été";
			string c = s.Normalize(System.Text.NormalizationForm.FormC);
			string d = s.Normalize(System.Text.NormalizationForm.FormD);
			var dict = new Dictionary<string, string>();
			dict[c] = c;
			var sc = new Dictionary<string, string>(StringComparer.InvariantCulture);
			sc[c] = c;
		}

		[Test]
		public void NoRules()
		{
			var sut = new StringChangeRuleEngine();
			sut.CreateNoChangeRules = false;
			sut.FinishTraining();

			// With no training data, the input comes back unchanged.
			Assert.AreEqual("testing", sut.ApplyRules("testing"));
		}

		[Test]
		public void LearnsSimpleRules()
		{
			var sut = new StringChangeRuleEngine();
			sut.CreateNoChangeRules = false;

			Assert.AreEqual("testing", sut.ApplyRules("testing"));

			sut.Train("testing", "txsting");
			sut.Train("apple", "applx");
			sut.Train("episilon", "xpsilon");
			sut.Train("deathly", "dxathly");
			sut.Train("guard", "zuard");
			sut.FinishTraining();

			// Four of the five pairs turn an e into x, so both e's in "engine" become x, while the
			// single g-to-z pair is not expected to touch its g.
			Assert.AreEqual("xnginx", sut.ApplyRules("engine"));
		}

		[Test]
		public void AvoidsSpuriousRules()
		{
			var sut = new StringChangeRuleEngine();
			sut.CreateNoChangeRules = false;

			Assert.AreEqual("testing", sut.ApplyRules("testing"));

			sut.Train("testing", "txsting");
			sut.Train("apple", "applx");
			sut.Train("episilon", "xpsilon");
			sut.Train("deathly", "dxathly");
			sut.Train("guard", "zuard");
			// These six unchanged words all contain e, which outweighs the e-to-x evidence so that
			// "engine" stays as it is.
			sut.Train("energy", "energy");
			sut.Train("elephant", "elephant");
			sut.Train("neat", "neat");
			sut.Train("penny", "penny");
			sut.Train("creative", "creative");
			sut.Train("table", "table");
			sut.FinishTraining();

			Assert.AreEqual("engine", sut.ApplyRules("engine"));
		}

		[Test]
		public void LearnsNoChangeRules()
		{
			var sut = new StringChangeRuleEngine();
			sut.CreateNoChangeRules = true;

			Assert.AreEqual("testing", sut.ApplyRules("testing"));

			sut.Train("acknowledge", "asknowledge");
			sut.Train("cereal", "sereal");
			sut.Train("circle", "sirsle");
			sut.Train("cork", "sork");
			sut.Train("academy", "asademy");
			sut.Train("circular", "sirsular");
			// In these pairs c stays when h follows. With no-change rules on, "codec" turns both
			// c's into s, while the c in "eschew" is kept.
			sut.Train("choose", "choose");
			sut.Train("shortchange", "shortchange");
			sut.Train("aching", "aching");
			sut.FinishTraining();

			Assert.AreEqual("sodes", sut.ApplyRules("codec"));
			Assert.AreEqual("eschew", sut.ApplyRules("eschew"));
		}

		[Test]
		public void LearnsTrainingDataImmediately()
		{
			var sut = new StringChangeRuleEngine();
			sut.Train("abc", "xyz");
			sut.FinishTraining();

			// Under default settings, a single pair is enough for its source word to map to its
			// target.
			Assert.AreEqual("xyz", sut.ApplyRules("abc"));
		}

		#region EstimateSuccessRate
		[Test]
		public void EstimateSuccessRate_NoCases_100Percent()
		{
			var sut = new StringChangeRuleEngine();
			// Verify. If there are no cases to try then the success rate should be 1.0 (i.e. the 
			// rules can't fail).
			Assert.AreEqual(1.0, sut.EstimateSuccessRate());
		}

		[Test]
		public void EstimateSuccessRate()
		{
			var sut = new StringChangeRuleEngine();
			sut.Train("acknowledge", "asknowledge");
			sut.Train("cereal", "sereal");
			sut.Train("circle", "sirsle");
			sut.Train("cork", "sork");
			sut.Train("academy", "asademy");
			sut.Train("circular", "sirsular");
			sut.Train("choose", "choose");
			sut.Train("shortchange", "shortchange");
			sut.Train("aching", "aching");
			sut.FinishTraining();

			// Verify
			// Our test data is quite easily predicted, so we should get 100% correct when we
			// try applying the transforms to our test data.
			Assert.AreEqual(1.0, sut.EstimateSuccessRate());
		}
		#endregion
	}
}
