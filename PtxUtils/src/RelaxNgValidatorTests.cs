using NUnit.Framework;
using System.Linq;

namespace PtxUtils
{
    [TestFixture]
    public class RelaxNgValidatorTests
    {
        private RelaxNgValidator _validator;

        [SetUp]
        public void BeforeEachTest()
        {
                                // The schema accepts only an iso element whose text is two or
                                // three capital ASCII letters.
                                _validator = new RelaxNgValidator(@"
<grammar ns="""" xmlns:dcds=""http://purl.org/dc/xmlns/2008/09/01/dc-ds-xml/"" xmlns=""http://relaxng.org/ns/structure/1.0"" datatypeLibrary=""http://www.w3.org/2001/XMLSchema-datatypes"">
    <start>
        <element name=""iso"">
            <data type=""string"">
                <param name=""pattern"">[A-Z][A-Z][A-Z]?</param>
            </data>
        </element>
    </start>
</grammar>
");
        }

        [Test]
        public void PatternMatching()
        {
            // Relax NG fails if there is nothing at all.
            Assert.IsFalse(_validator.Validate("<iso></iso>"));
            // Lower-case letters fail the pattern even though the length fits.
            Assert.IsFalse(_validator.Validate("<iso>abc</iso>"));
            Assert.IsTrue(_validator.Validate("<iso>ABC</iso>"));
            Assert.IsTrue(_validator.Validate("<iso>AB</iso>"));
        }

        #region Errors property
        [Test]
        public void Errors_ExpectedValidXml_ProducesNoErrors()
        {
            // Setup / Exercise SUT
            Assert.IsTrue(_validator.Validate("<iso>ABC</iso>"));

            // Verify
            // There should be no errors in the output
            var errors = _validator.Errors;
            // A document that validates leaves the Errors list empty.
            Assert.AreEqual(0, errors.Count());
        }

        [Test]
        public void Errors_UnexpectedValidXml_ProducesErrors()
        {
            // Setup / Exercise SUT.
            Assert.IsFalse(_validator.Validate("<div></div>"));
            
            // Verify
            // There should be 3 errors -- actually 4 because the actual
            // error message is two lines and it gets counted as 2 errors.  #315.c
            var errors = _validator.Errors;
            // Four, not three, because one message spans two lines and each line is counted.
            Assert.AreEqual(4, errors.Count());
        }
        #endregion
    }
}
