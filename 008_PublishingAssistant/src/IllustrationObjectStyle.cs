/*
 * Holds the style names, wrap mode and wrap offset used for illustrations as plain public fields.
 */
using InDesign;

namespace PublishingAssistant
{
	/// <summary>
	///     Stores Illustration info
	/// </summary>
	public class IllustrationObjectStyle
	{
		public string GroupStyleName;
		public string CaptionStyleName;
		public idTextWrapModes TextWrapType;
		public double[] TextWrapOffset;
	}
}
