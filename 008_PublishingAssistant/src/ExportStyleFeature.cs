using System;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// This class encapsulates the "style_features_format" data that a given "style" may
	/// contain. It is a separate class because we need to do operations on a given feature,
	/// and will probably add more features in the future.
	/// </summary>
	public class ExportStyleFeature
	{
		public readonly string TagName;
		public readonly string Value;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="feature">a single feature, in the form (tag:value), where tag is
		/// a string of latin letter characters, and value is a string, possibly escaped</param>
		public ExportStyleFeature(string feature)
		{
			// The feature must start with an opening character before the tag and contain a ":";
			// the tag runs from index 1 up to the first colon, so "(lang:en)" gives TagName
			// "lang".
			TagName = feature.Substring(1, feature.IndexOf(":", StringComparison.Ordinal) - 1);
			Value = feature.Substring(feature.IndexOf(":", StringComparison.Ordinal) + 1);
			// Assumes the value ends with exactly one closing character; for "(lang:en)" the value
			// "en)" becomes "en".
			Value = Value.Substring(0, Value.Length - 1); // lose the closing ")"
			Value = Value.UnescapeIdStrings();
		}

		/// <summary>
		/// print as a string
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return TagName + ":" + Value;
		}
	}
}
