/*
 * Checks how measurement text is read: as fractions, and in the unit its own words name. It also
 * checks that points are formatted back as picas.
 */
using NUnit.Framework;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Tests
{
	/// <summary>Measurements as the job settings write them, read and written back by UnitUtilities and ParseUtilities.</summary>
	[TestFixture]
	public class UnitUtilitiesTests
	{
		[Test]
		public void AFractionWithATwoDigitNumeratorKeepsItsNumerator()
		{
			// 12/5 = 2.4; with a whole part, 1 + 2/5 = 1.4.
			Assert.That(ParseUtilities.ParseFraction("12/5"), Is.EqualTo(2.4).Within(1e-9));
			Assert.That(ParseUtilities.ParseFraction("1 2/5"), Is.EqualTo(1.4).Within(1e-9));
		}

		[Test]
		public void PicasAndCicerosWrittenAsWordsAreReadInTheirOwnUnit()
		{
			// The unit word in the text outranks the unit passed in: 6 picas × 12 = 72 points,
			// while "2 cicero" asked for in ciceros stays 2.
			Assert.That(UnitUtilities.ConvertStringValueToUnits("6 picas", MeasuringUnits.MuPoints, MeasuringUnits.MuPoints), Is.EqualTo(72).Within(1e-6));
			Assert.That(UnitUtilities.ConvertStringValueToUnits("1 pica", MeasuringUnits.MuPoints, MeasuringUnits.MuPoints), Is.EqualTo(12).Within(1e-6));
			Assert.That(UnitUtilities.ConvertStringValueToUnits("2 cicero", MeasuringUnits.MuPoints, MeasuringUnits.MuCiceros), Is.EqualTo(2).Within(1e-6));
		}

		[Test]
		public void AValueFormattedInPicasShowsThosePicas()
		{
			// 72 points ÷ 12 = 6 picas with 0 points left over, written "6p0".
			Assert.That(UnitUtilities.ConvertStringValueToMeasurementSystemAsFormattedString("72 pt", MeasuringUnits.MuPoints, MeasuringUnits.MuPicas), Is.EqualTo("6p0"));
		}
	}
}
