/*
 * Reads the hidden-text markers embedded in InDesign objects and turns them into TextMetadata
 * entries, each carrying its contents plus a previous and current six-digit checksum parsed from a
 * "prev:next:" prefix. ExtractConditionalTextMetadataWithoutValidation picks the hidden texts and
 * tables for the given object type, converts them through ConvertConditionalTextsToPAHiddenText
 * or, for a whole story, a paragraph-by-paragraph pass with a progress window, and on older
 * InDesign scripting versions appends table metadata. RenumberConditionalText relies on that
 * extraction order to rechain the checksums. The adjacency helpers look first inside one hidden
 * text and then fall back to its neighbouring hidden text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Paratext.Data;
using PublishingAssistant.Extensions;
using NetLoc;
using PublishingAssistant.PAForms;
using PtxUtils;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// ConditionalTextMetadataUtilties code
	/// </summary>
	class ConditionalTextMetadataUtilities
	{
		/// <summary>
		/// The capturing group makes Regex.Split keep each "prev:next" pair as its own element, so
		/// the split result alternates between pair and contents.
		/// </summary>
		private static Regex parserRegex = new Regex("([0-9]{6}:[0-9]{6}):");

		/// <summary>
		/// Creates a list of a object's conditional text metadatas
		/// </summary>
		/// <param name="o">object</param>
		/// <param name="breakingChanges">breaking changes object</param>
		/// <returns>List of text metadata</returns>
		public static List<TextMetadata> ExtractConditionalTextMetadataWithoutValidation(object o, BreakingChanges breakingChanges)
		{
			InDesign.HiddenTexts hiddenTexts = null;
			InDesign.Tables tables;
			// Stays -1 unless the object is a text frame; -1 turns off the per-frame filter on
			// table metadata further down.
			var textFrameId = -1;
			// Only set for text frames, where a table that starts before the frame in its story
			// may still overflow into it.
			InDesign.Table lastTable = null;

			InDesign.Story story = null;
			if (o is InDesign.Story)
			{
				InDesign.Story ip = (InDesign.Story)o;
				tables = ip.Tables;
				story = ip;
			}
			else if (o is InDesign.TextFrame)
			{
				InDesign.TextFrame tf = (InDesign.TextFrame)o;
				hiddenTexts = tf.HiddenTexts;
				tables = tf.Tables;
				textFrameId = tf.Id;
				if (tf.InsertionPoints.Count > 0)
				{
					// Look for an overflow table earlier in the story than the start of the text frame.
					lastTable = tf.ParentStory.Tables.IDToList().LastOrDefault(t => t.StoryOffset.Index < tf.InsertionPoints.IDFirst().Index);
				}
				else
				{
					// A frame with no insertion points has no start index to compare against, so
					// the story's last table is taken as the candidate.
					lastTable = tf.ParentStory.Tables.IDToList().LastOrDefault();
				}
			}
			else if (o is IDTextFrame)
			{
				IDTextFrame tf = (IDTextFrame)o;
				hiddenTexts = tf.HiddenTexts;
				tables = tf.Tables;
				textFrameId = tf.Id;
				if (tf.InsertionPoints.Count > 0)
				{
					// Look for an overflow table earlier in the story than the start of the text frame.
					lastTable = tf.ParentStory.Tables.IDToList().LastOrDefault(t => t.StoryOffset.Index < tf.InsertionPoints.IDFirst().Index);
				}
				else
				{
					lastTable = tf.ParentStory.Tables.IDToList().LastOrDefault();
				}
			}
			else if (o is InDesign.Paragraph)
			{
				InDesign.Paragraph ip = (InDesign.Paragraph)o;
				hiddenTexts = ip.HiddenTexts;
				tables = ip.Tables;
			}
			else if (o is InDesign.Text)
			{
				InDesign.Text ip = (InDesign.Text)o;
				hiddenTexts = ip.HiddenTexts;
				tables = ip.Tables;
			}
			else if (o is InDesign.TextStyleRange)
			{
				InDesign.TextStyleRange tsr = (InDesign.TextStyleRange)o;
				hiddenTexts = tsr.HiddenTexts;
				tables = tsr.Tables;
			}
			else if (o is InDesign.Line)
			{
				InDesign.Line ip = (InDesign.Line)o;
				hiddenTexts = ip.HiddenTexts;
				tables = ip.Tables;
			}
			else
			{
				// Only the object types tested above carry HiddenTexts and Tables collections that
				// this method reads.
				throw new ArgumentException("PA can only find hidden text in some object types. This was a " + DebugUtilities.GetTypeName(o) + ".");
			}

			List<TextMetadata> retval;
			// A story is read paragraph by paragraph instead of through a single HiddenTexts
			// collection, so that a progress window can be shown and cancellation checked for long
			// stories.
			if(story != null)
			{
				retval = ConvertStoryConditionalTextsToPAHiddenText(story, breakingChanges);
			}
			else
			{
				retval = ConvertConditionalTextsToPAHiddenText(hiddenTexts, breakingChanges);
			}

			// Table contents are only collected for scripting versions below 14.
			if ((int)IDUtilities.IDScriptVersion < 14)
			{
				List<TextMetadata> tableMetadata = new List<TextMetadata>();
				if (lastTable != null)
				{
					// The overflow table's metadata is put first, so it precedes the frame's own
					// tables in the result.
					tableMetadata = TextMetadata.ConvertTableToPAHiddenTexts(lastTable, breakingChanges);
				}
				tableMetadata.AddRange(TextMetadata.ConvertTablesToPAHiddenTexts(tables, breakingChanges));

				if (textFrameId > -1)
				{
					foreach (TextMetadata txt in tableMetadata)
					{
						if (txt.StartOffset.TextFrames.Count > 1) ErrorUtils.FirstTimeTraceFail("Too many text frames on an insertion point.");
						// Keeps only table entries whose starting insertion point lies in this
						// frame, which drops entries from the overflow table that sit on earlier
						// frames.
						if (IDUtilities.MyParentTextFrame(txt.StartOffset).Id == textFrameId)
						{
							retval.Add(txt);
						}
					}
				}
				else
				{
					// With no frame to filter by, every table entry is kept, including for a whole
					// story.
					retval.AddRange(tableMetadata);
				}
			}

			return retval;
		}

		/// <summary>
		/// Renumbers the conditional text in a story
		/// </summary>
		/// <param name="story"></param>
		/// <param name="breakingChanges"></param>
		public static void RenumberConditionalText(InDesign.Story story, BreakingChanges breakingChanges)
		{
			var metadataList = ExtractConditionalTextMetadataWithoutValidation(story, breakingChanges);

			var counter = 0;
			foreach (var tm in metadataList)
			{
				// Chains each entry to the one before it: the first gets previous "000000" and
				// checksum "000001", the second "000001" and "000002", and so on in extraction
				// order.
				tm.PreviousChecksum = counter.ToString("D6");
				counter++;
				tm.Checksum = counter.ToString("D6");
			}
		}
		public static List<TextMetadata> ConvertConditionalTextToTextMetadata(InDesign.HiddenText ht, BreakingChanges breakingChanges)
		{
			var retval = new List<TextMetadata>();
			var texts = ht.Texts.IDFirst();
			var origText = texts.IDContents();
			// For "000000:000001:abc000001:000002:def" the split gives "", "000000:000001", "abc",
			// "000001:000002", "def".
			var textList = parserRegex.Split(origText);
			// Starting at 2 and stepping by 2 pairs each contents element with the prefix just
			// before it; in the example this yields ("000000","000001","abc") and
			// ("000001","000002","def"), and any text before the first prefix is dropped.
			for (int ii = 2; ii < textList.Length; ii += 2)
			{
				var prevNext = textList[ii - 1].Split(':');
				retval.Add(new TextMetadata(ht, texts, textList[ii], prevNext[0], prevNext[1], breakingChanges));
			}

			return retval;
		}
		public static List<TextMetadata> ConvertConditionalTextsToPAHiddenText(InDesign.HiddenTexts ht, BreakingChanges breakingChanges)
		{
			var retval = new List<TextMetadata>();
			foreach (var hiddenText in ht.IDToList())
			{
				retval.AddRange(ConvertConditionalTextToTextMetadata(hiddenText, breakingChanges));
			}

			return retval;
		}
		private static List<TextMetadata> ConvertStoryConditionalTextsToPAHiddenText(InDesign.Story story, BreakingChanges breakingChanges)
		{
			var paragraphCount = story.Paragraphs.Count;
			var progressCount = 0;
			PAForms.ProgressForm progressWindow = null;
			try
			{
				// The progress window only appears for stories of more than 100 paragraphs; for
				// shorter ones progressWindow stays null and the null-conditional calls skip it.
				if (paragraphCount > 100)
				{
					progressWindow = new PAForms.ProgressForm();
					progressWindow.Show();
					progressWindow.ProgressSetMax(paragraphCount, "Analyzing the story contents", Localizer.Str("Analyzing the story contents"));
				}

				var retval = new List<TextMetadata>();
				foreach (InDesign.Paragraph paragraph in story.Paragraphs.IDToEnumerable())
				{
					retval.AddRange(ConvertConditionalTextsToPAHiddenText(paragraph.HiddenTexts, breakingChanges));
					progressWindow?.ProgressSetValue(++progressCount, false);
					// Checked once per paragraph, so a cancel takes effect between paragraphs.
					CancelUtilities.CheckCancel();
				}

				return retval;
			}
			finally
			{
				// Closing in finally means the window is also closed if a conversion or the cancel
				// check throws.
				progressWindow?.Close();
			}
		}

		/// <summary>
		/// Obtain information about the conditional text that precedes and follows the given text metadata information.
		/// </summary>
		/// <returns>Previous and following hidden texts. Returns null where they don't exist.</returns>
		/// <param name="textMetadata">The text metadata from which to gather adjacent text information</param>
		/// <param name="originalHiddenText">The hidden text that contains the text metadata</param>
		/// <param name="breakingChanges"></param>
		public static Tuple<TextMetadata, TextMetadata> GetAdjacentHiddenTexts(InDesign.Story story,
			TextMetadata textMetadata, InDesign.HiddenText originalHiddenText, BreakingChanges breakingChanges)
		{
			TextMetadata precedingText = null;
			TextMetadata followingText = null;
			var textMetadatasInHiddenText = ConvertConditionalTextToTextMetadata(originalHiddenText, breakingChanges);
			// Matching is by Contents, so if two entries in the hidden text have identical
			// contents the first one is taken as the current position.
			var currentMetadataInHiddenTextPosition = textMetadatasInHiddenText.FindIndex(x => x.Contents == textMetadata.Contents);
			if (currentMetadataInHiddenTextPosition > 0)
			{
				precedingText = textMetadatasInHiddenText[currentMetadataInHiddenTextPosition - 1];
			}

			if (currentMetadataInHiddenTextPosition < textMetadatasInHiddenText.Count - 1)
			{
				followingText = textMetadatasInHiddenText[currentMetadataInHiddenTextPosition + 1];
			}

			var hiddenTexts = story.HiddenTexts;
			// Only when the entry is first in its own hidden text does the search move to the
			// previous hidden text in the story, taking that one's last entry.
			if (precedingText == null && hiddenTexts.IDFirst().Id != originalHiddenText.Id)
			{
				precedingText = ConvertConditionalTextToTextMetadata(hiddenTexts.IDPrevious(originalHiddenText),
					breakingChanges).Last();
			}

			// Likewise, the last entry in its hidden text takes the first entry of the story's
			// next hidden text.
			if (followingText == null && hiddenTexts.IDLast().Id != originalHiddenText.Id)
			{
				followingText = ConvertConditionalTextToTextMetadata(hiddenTexts.IDNext(originalHiddenText),
					breakingChanges).First();
			}

			return new Tuple<TextMetadata, TextMetadata>(precedingText, followingText);
		}

		public static TextMetadata GetPreviousHiddenText(InDesign.Paragraph paragraph,
			TextMetadata textMetadata, InDesign.HiddenText originalHiddenText, BreakingChanges breakingChanges)
		{
			var textMetadatasInHiddenText = ConvertConditionalTextToTextMetadata(originalHiddenText, breakingChanges);
			// Same lookup as GetAdjacentHiddenTexts, but the fallback below searches the
			// paragraph's hidden texts instead of the story's.
			var currentMetadataInHiddenTextPosition = textMetadatasInHiddenText.FindIndex(x => x.Contents == textMetadata.Contents);
			if (currentMetadataInHiddenTextPosition > 0)
			{
				return textMetadatasInHiddenText[currentMetadataInHiddenTextPosition - 1];
			}

			var hiddenTexts = paragraph.HiddenTexts;
			// If the original hidden text is the paragraph's first, there is no earlier hidden
			// text to consult and null is returned.
			if (hiddenTexts.IDFirst().Id != originalHiddenText.Id)
			{
				return ConvertConditionalTextToTextMetadata(hiddenTexts.IDPrevious(originalHiddenText),
					breakingChanges).Last();
			}

			return null;
		}
	}
}
