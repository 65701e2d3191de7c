/*
 * Kinds a specification value can have; Measurement is zero and the default.
 */
namespace PublishingAssistant
{
	public enum SpecType
	{
		Measurement,
		YesNo,
		Number,
		String,
		FontFamily,
		FontStyle,
		Unvalidatable,
		Calculated
	}
}
