/*
 * Each member has an explicit value, so the numbers, not the order, identify a unit; changing one
 * changes what any stored or cast value means.
 */
namespace PublishingAssistant
{
	public enum MeasuringUnits
	{
		MuPoints = 2054188905,
		MuPicas = 2054187363,
		MuMillimeters = 2053991795,
		MuCentimeters = 2053336435,
		MuInches = 2053729891,
		MuInchesDecimal = 2053729892,
		MuCiceros = 2053335395,
		MuCustom = 1131639917,
		MuAgates = 2051106676,
		MuAmericanPoints = 1514238068,
		MuBai = 2051170665,
		MuHa = 1516790048,
		MuMils = 2051893612,
		MuPercent = 1111,
		MuEm = 2222,
		MuLines = 2800,
		MuRulerUnits = 3333,
		MuNone = 4444,
		MuDegrees = 5555,
		MuPerMille = 6666,
	}
}
