using System;
using System.Collections.Generic;
using System.Linq;
using InDesign;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// Reads, inserts and renumbers the hidden conditional text (TextMetadata) of a document.
	/// </summary>
	public static class TextMetadataUtilities
	{
		/// <summary>The names of the conditions the tagged text uses for its hidden entries.</summary>
		private static readonly string[] HiddenConditionNames =
		{
			"HiddenAttribute", "HiddenCategory", "HiddenChapter", "HiddenField", "HiddenIllustration", "HiddenInternal",
			"HiddenIntroFrame", "HiddenMarker", "HiddenMilestone", "HiddenNote", "HiddenNumber", "HiddenRuby"
		};

		/// <summary>The entries of all hidden conditions in a story, frame, paragraph, text, line or text style range.</summary>
		public static List<TextMetadata> ExtractTextMetadata(this object o, BreakingChanges breakingChanges) =>
			ConditionalTextMetadataUtilities.ExtractConditionalTextMetadataWithoutValidation(o, breakingChanges);

		/// <summary>The entries before and after the given one in the story (null where there is none).</summary>
		public static Tuple<TextMetadata, TextMetadata> GetAdjacentTextMetadata(Story story, TextMetadata textMetadata, BreakingChanges breakingChanges) =>
			ConditionalTextMetadataUtilities.GetAdjacentHiddenTexts(story, textMetadata, textMetadata.HiddenText, breakingChanges);

		/// <summary>The entries of one hidden condition (such as "HiddenNote") in o.</summary>
		public static List<TextMetadata> ExtractTextMetadata(this object o, string conditionName, BreakingChanges breakingChanges) =>
			ExtractTextMetadata(o, breakingChanges).Where(tm => tm.ConditionNames.Contains(conditionName)).ToList();

		/// <summary>Numbers the entries of a story again in story order (000000:000001, 000001:000002, ...).</summary>
		public static void RenumberTextMetadata(this Story story, BreakingChanges breakingChanges) =>
			ConditionalTextMetadataUtilities.RenumberConditionalText(story, breakingChanges);

		/// <summary>
		/// Inserts an entry ("previous:checksum:Type:Subtype:Data") as hidden internal text at the
		/// insertion point, in the given paragraph style, and moves the insertion point past it.
		/// </summary>
		public static void InsertTextMetadata(string fullContents, ParagraphStyle style, ref InsertionPoint insertionPoint,
			Document document, BreakingChanges breakingChanges)
		{
			insertionPoint.Contents = fullContents;
			insertionPoint.AppliedParagraphStyle = style;
			insertionPoint.ApplyCondition(IDUtilities.EnsureConditionExists(document, "HiddenInternal"));
			insertionPoint = insertionPoint.InsertionPoints.IDLast();
		}

		/// <summary>Shows or hides the text of the hidden conditions.</summary>
		public static void SetConditionalTextVisibility(this Document document, bool visible)
		{
			foreach (var name in HiddenConditionNames)
			{
				var condition = document.Conditions.IDItemOrNull(name);
				if (condition != null)
					condition.Visible = visible;
			}
		}

		/// <summary>Hides the hidden conditions, as every document the program builds keeps them.</summary>
		public static void SetConditionalTextVisibility(this Document document, BreakingChanges breakingChanges) =>
			SetConditionalTextVisibility(document, false);
	}
}
