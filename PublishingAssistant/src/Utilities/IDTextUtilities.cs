namespace PublishingAssistant.Utilities
{
	using System;

	using InDesign;

	using NetLoc;

	using PublishingAssistant.StudyBible;

	using PtxUtils;

	/// <summary>
	/// Provides methods for working with text in InDesign stories.
	/// </summary>
	public class IDTextUtilities
	{
		/// <summary>
		/// Returns the story label for a story, study bible frame, or Text Frame.
		/// </summary>
		/// <remarks>A InDesign.TextFrame may be split between two pages, but we are
		/// only getting information back about one story and one page that can
		/// both be determined from any of the three types, so we can write this
		/// more effectively as a single method.</remarks>
		public static string GetStoryLabel(object obj)
		{
			string result = "";
			// The match is on the lowercased type name, so "Story" and "story" are treated alike.
			switch (DebugUtilities.GetTypeName(obj).ToLowerInvariant())
			{
				case "story":
					result = ((Story)obj).Label;
					break;
				case "sbframe":
					result = ((SBFrame)obj).IDTextFrame.ParentStory.Label;
					break;
				case "textframe":
				{
					ErrorUtils.FirstTimeTraceFail("I guess we need this line!");
					result = ((TextFrame)obj).ParentStory.Label;
				}
				break;
				case "idtextframe":
					result = ((TextFrame)((IDTextFrame)obj).GetBackingTextFrame()).ParentStory.Label;
					break;
				// Unknown types are traced and return an empty label rather than throwing.
				default:
					ErrorUtils.FirstTimeTraceFail("Unknown object type: " + DebugUtilities.GetTypeName(obj).ToLowerInvariant());
					break;
			}
			return result;
		}

		/// <summary>
		/// Extract the prefix of a story label, which is everything before
		/// "_ParaNum..."
		/// </summary>
		/// <param name="storyLabel">The story label</param>
		/// <returns>The prefix</returns>
		public static string GetLabelPrefix(string storyLabel)
		{
			var topLabelConst = "_";
			// IndexOf returns -1 when there is no "_", so that case is rejected too.
			var howMany = storyLabel.IndexOf(topLabelConst, StringComparison.Ordinal);
			if (howMany < 5)
			{
				throw new InvalidPADataException(
					"The label on a story is corrupted. You may need to create this document again.",
					Localizer.Str("The label on a story is corrupted. You may need to create this document again.")
				);
			}
			if (howMany > 5)
			{
				// This is the most it is likely to be.
				howMany = 5;
			}
			// The prefix is always the first five characters plus "_". Example: "ABCDE_ParaNum3"
			// and "ABCDEFG_x" both give "ABCDE_".
			return storyLabel.Substring(0, howMany) + topLabelConst;
		}

	}
}
