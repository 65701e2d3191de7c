using System.Collections.Generic;
using System.Linq;
using NetLoc;
using NUnit.Framework;

namespace PtxUtils.NetLoc
{
	[TestFixture]
	public class LocalizerTests
	{
		#region setup
        
        [OneTimeSetUp]
		public void FixtureSetup()
		{
		    // A test localizer is installed once for the fixture since Localizer.Default is static
		    // and used by every Str call below.
		    Localizer.Default = new TestLocalizer(true);
		}
        #endregion

        [Test]
        public void FindAllLocKeys_LookingStrWithStaticString_Found()
        {
            // lord forgive me for this non-standard call to Localizer.Str
            Localizer.Str("somthing good!", "", "", "");

            // Keys come from Str calls whose default text is a literal; the argument must be a
            // constant string to be found.
            List<LocKey> locKeys = Localizer.FindAllLocKeys();
            Assert.NotNull(locKeys);
            Assert.That(locKeys.Count, Is.GreaterThan(0));

            Assert.True(locKeys.Select(x => x.DefaultValue).Contains("somthing good!"));
        }

        [Test]
        public void FindAllLocKeys_LookingStrWithNonStaticString_NotFound()
        {
            // this call to Localizer.Str() is more in line with the required format
            // but its key is not found.
            string strToLocalize = "a string in a variable - that I hope the optimizer doesnt opermize out";
            // With the test localizer Str returns the text between '#' marks, which shows the call
            // went through the test localizer.
            Assert.AreEqual(Localizer.Str(strToLocalize), "#"+strToLocalize+"#");

            List<LocKey> locKeys = Localizer.FindAllLocKeys();
            Assert.NotNull(locKeys);

            // Text passed in a variable is translated but is not found as a key.
            Assert.False(locKeys.Select(x => x.DefaultValue).Contains(strToLocalize));
        }
	}
}
