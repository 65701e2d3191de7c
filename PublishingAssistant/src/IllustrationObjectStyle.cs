/*
 * Holds the group and caption style names and the text wrap mode and offsets for an illustration.
 */
using InDesign;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	public class IllustrationObjectStyle
	{
		public string GroupStyleName;
		public string CaptionStyleName;
		public idTextWrapModes TextWrapType;
        public double[] TextWrapOffset;
	}
}
