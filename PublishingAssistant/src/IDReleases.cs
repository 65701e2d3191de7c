/*
 * Values rise in declaration order from zero (None), so inserting a member shifts every later
 * value.
 */
namespace PublishingAssistant
{
	public enum IDReleases
	{
		None,
		Default,
		Common,
		CS2,
		CS3,
		CS4,
		CS5,
		CS55,
		CS6,
		CCv9,
		CC2014,
		CC2015,
		CC2017,
		CC2018,
		CC2019,
		ID2020,
		ID2021,
		ID2022,
		ID2023,
		ID2024,
		ID2025,
		ID2026,
	}
}
