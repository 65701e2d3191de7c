using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows;
using System.Linq;
using SIL.Linq;

using Paratext.Data;
using PtxUtils;
using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;
using PrintThis = System.Diagnostics.Trace;
using Point = System.Windows.Point;

namespace PublishingAssistant.Utilities
{
	/// <summary>
	/// Various methods used in figuring out where to break lines when the Title Footer and 
	/// Footnote styles are automatically set.
	/// </summary>
	class IDBreakLineUtilities
	{
		/// <summary>
		/// The separator regexes below are rebuilt only when the resolved language changes. The
		/// empty start value forces a build on the first call.
		/// </summary>
		private static string langId = "";
		private static string spaces;
		private static RegexOptions reOptionRtlHandling;
		private static Regex reBookSequenceSeparators;		// the semicolons between multiple books in a scripture reference
		private static Regex reChapterSequenceSeparators;	// the semicolons between multiple chaps in a scripture reference
		private static Regex reVerseSequenceSeparators;		// the semicolons between multiple verses in a scripture reference
		private static Regex reNbSpaceToSpace;			// any spaces in the tsr (nb or regular)
		private static Regex reEntireTsr;				// the tsr as a whole
		private static CultureInfo cultureInfo;
		/// <summary>
		/// These are tried in the order book, chapter, verse, any space, whole range, so coarser
		/// breaks come first and the whole range is the last resort.
		/// </summary>
		private static readonly Regex[] separatorRegexes = new Regex[5];
		private static readonly bool[] separatorPossibility = new bool[5];

		/// <summary>
		/// This takes the first overflow text style range, and changes the noBreak indication of
		/// the text style ranges specified in the Paratext Typesetting Technical Specification
		/// from TRUE to FALSE.
		/// </summary>
		/// <param name="tf"></param>
		/// <returns>True if there is a line break in the text frame after processing, false otherwise</returns>
		public static bool TryBreakingLineAtXtSpaces(IDTextFrame tf)
		{
			int oldLineCount = tf.Lines.Count;

			int finalOffsetIndex = tf.ParentStory.TextStyleRanges.IDLast().Index;

			// The scan stops at the first range that already breaks. Only the unbroken run
			// starting at the first overflow range gets changed.
			for (InDesign.TextStyleRange tsr = IDUtilities.GetFirstOverflowTsr(tf);
				tsr != null && tsr.NoBreak;
				tsr = tf.ParentStory.TextStyleRanges.IDNext(tsr))
			{
				string styleRange = tsr.IDAppliedCharacterStyle().Name;

				foreach (string breakingMarker in TaggedTextUtilities.XT_MARKERS)
				{
					// The leading underscore lets a style named exactly marker+"Space" match,
					// while still requiring an underscore boundary before longer names.
					if (("_" + styleRange).EndsWith("_" + breakingMarker + "Space", StringComparison.Ordinal))
					{
						tsr.NoBreak = false;
					}
				}

				// This guards against walking past the last range, where IDNext would return
				// nothing further.
				if (finalOffsetIndex <= tsr.Index)
					break;
			}

			// report whether the line count got larger
			return oldLineCount < tf.Lines.Count;
		}

		/// <summary>
		/// Based on the regex passed in, determines what to set the nonbreaking text ranges, and whether
		/// this breaks any lines.
		/// </summary>
		/// <param name="reExp">regex string</param>
		/// <param name="tf">Text Frame</param>
		/// <param name="tsr">text style range</param>
		/// <returns>bool if the lines in the text frame got larger (a line break was made)</returns>
		private static bool ProcessExpressionToTryBreakingLine(
			Regex reExp,
			IDTextFrame tf,
			InDesign.TextStyleRange tsr)
		{
			int oldLineCount = tf.Lines.Count;

			// if there are any matches then loop through the entire thing changing to breaking spaces or hyphens 
			MatchCollection mc = reExp.Matches(tsr.IDContents());
			if (mc.Count > 0)
			{
				tsr.NoBreak = false;

				// add each character to a collection, in case I need to loop through and change the space to a non-breaking space
				var charList = tsr.Characters.IDToList();

				var contents = new List<string>();
				var allContents = "";
				foreach (var ch in charList)
				{
					var content = ch.IDContents();
					contents.Add(content);
					allContents += content;
				}

				mc = reExp.Matches(allContents);
				// Matches are handled from last to first. Each replacement is one character for
				// one character, so the positions of earlier matches stay the same either way.
				for (int ii = mc.Count - 1; ii >= 0; ii--)
				{
					var m = mc[ii];
					var jj = 0;
					var scanPos = "";
					// This walks whole characters until their joined length covers the match.
					// Every character overlapping the match gets its NBSP turned into a space and
					// its non-breaking hyphen turned into a hyphen.
					while (scanPos.Length < m.Index + m.Length)
					{
						if (scanPos.Length >= m.Index)
						{
							if (contents[jj].Contains("\u00a0"))
							{
								charList[jj].Contents = " ";
							}

							if (contents[jj].Contains("‑"))
							{
								charList[jj].Contents = "-";
							}
						}

						scanPos += contents[jj];
						jj++;
					}
				}
			}
			else
			{
				// is it the end of the line and tsr so need to look at the beginning of the next one?
				mc = reExp.Matches(tsr.IDContents() + " ");

				if (mc.Count > 0 && tsr.Index < tf.ParentStory.TextStyleRanges.IDLast().Index)
				{
					var nextTsr = tf.ParentStory.TextStyleRanges.IDNext(tsr);
					if (nextTsr.IDContents().StartsWith(" ", StringComparison.Ordinal) ||
						nextTsr.IDContents().StartsWith("\u00a0", StringComparison.Ordinal) ||
						nextTsr.IDContents().StartsWith("\n", StringComparison.Ordinal))
					{
						tsr.NoBreak = false;

						// add each character to a collection, in case I need to loop through and change the space to a
						// non-breaking space
						var charList = tsr.Characters.IDToList();

						var contents = new List<string>();
						var allContents = "";
						foreach (var ch in charList)
						{
							var content = ch.IDContents();
							contents.Add(content);
							allContents += content;
						}

						allContents += " ";
						mc = reExp.Matches(allContents);

						// Only the last match is converted, since it is the one touching the end
						// of the range.
						var m = mc[mc.Count - 1];
						var jj = 0;
						var scanPos = "";
						// The -1 leaves out the added space, which has no character in charList.
						while (scanPos.Length < m.Index + m.Length - 1)
						{
							if (scanPos.Length >= m.Index)
							{
								if (contents[jj].Contains("\u00a0"))
								{
									charList[jj].Contents = " ";
								}

								if (contents[jj].Contains("‑"))
								{
									charList[jj].Contents = "-";
								}
							}

							scanPos += contents[jj];
							jj++;
						}

						// The space that completes the separator is in the next range, so it is
						// made breakable too.
						ProcessExpressionToTryBreakingLine(new Regex("^( |\\u00a0)"), tf, nextTsr);
					}
				}
			}

			// report whether the line count got larger
			return tf.Lines.Count > oldLineCount;
		}

		/// <summary>
		/// FixLineCausingNoBreakProblem
		/// </summary>
		/// <param name="scr">the scripture text</param>
		/// <param name="tf">the bounding barrier to my split range</param>
		/// <param name="defaultLeadingInRulerUnits"></param>
		/// <param name="idDoc"></param>
		/// <returns>false if no line breaking changes were made, true if there is a line breaking
		/// change</returns>
		public static bool FixLineCausingNoBreakProblem(
			ScrText scr,
			IDTextFrame tf,
			double defaultLeadingInRulerUnits,
			InDesign.Document idDoc)
		{
			int oldLineCount = tf.Lines.Count;
			// A frame whose last line already reaches the bottom gains nothing from more breaks.
			if (IDUtilities.LastLineInTfIsAtBottom(tf, defaultLeadingInRulerUnits))
			{
				return false;
			}

			InDesign.TextStyleRange firstOverflowTextStyleRange;
			double firstOverflowOffsetInPoints;
			InDesign.InsertionPoint firstOverflowInsertionPoint;

			firstOverflowTextStyleRange = IDUtilities.GetFirstOverflowTsr(tf, idDoc, out firstOverflowOffsetInPoints,
				out firstOverflowInsertionPoint);

			if (firstOverflowTextStyleRange.IDContents().StartsWith("\u0016", StringComparison.Ordinal))
			{
				// It's no use trying to fix no-break behaviour where a figure is a candidate to
				// split. We really should split it. Trying to do any kind of splitting probably
				// has no effect on the layout since we fix the figure frame height.
				return false;
			}

			// The space test runs before any real change. If even a forced breaking space leaves
			// the point in overflow, breaking lines cannot help.
			if (!CheckToSeeIfASpaceHelps(tf, idDoc, firstOverflowInsertionPoint))
			{
				return false;
			}

			// if no tsr after the original one then we've probably broken out of the loop,
			// bad stuff has happened (subscript characters will fall into this).
			if (firstOverflowTextStyleRange == null ||
				firstOverflowTextStyleRange.IDContents().Length == 1 && firstOverflowTextStyleRange.IDContents()[0] == (char)0x16)
			{
				return false;
			}

			// change xtSpaces to tsr.noBreak of false. report whether the line count got larger
			if (TryBreakingLineAtXtSpaces(tf))
			{
				return true;
			}

			// This is the width of one column. The frame width, taken in either bound order, minus
			// the gutters, divided by the column count. For example, a 300 wide frame with 2
			// columns and a 12 gutter gives (300-12)/2 = 144.
			double usableWidth = ((tf.IDGeometricBound(IDIndex.Left) < tf.IDGeometricBound(IDIndex.Right) ?
				(tf.IDGeometricBound(IDIndex.Right) - tf.IDGeometricBound(IDIndex.Left)) :
				(tf.IDGeometricBound(IDIndex.Left) - tf.IDGeometricBound(IDIndex.Right))
				)
					- (tf.TextFramePreferences.IDTextColumnGutter() * (tf.TextFramePreferences.TextColumnCount - 1))
				) / tf.TextFramePreferences.TextColumnCount;
			string newLangId = scr.Settings.LanguageID.Code != "" ? scr.Settings.LanguageID.Code :
				TTFScriptNameFinder.GetLangID(tf.ParentStory.IDContents());
			if (newLangId == "")
			{
				// "en" is the fallback when neither the project settings nor the script detection
				// give a language.
				newLangId = "en";
			}
			if (langId != newLangId)
			{
				langId = newLangId;
				cultureInfo = LocaleUtilities.GetCultureInfo(tf.ParentStory.IDContents(), langId);
				string newBookSequenceSeparator = scr.Settings.BookSequenceSeparator;
				string newChapterSequenceSeparator = scr.Settings.ChapterSequenceSeparator;
				string newVerseSequenceSeparator = scr.Settings.VerseSequenceSeparator;
				switch (langId)
				{
					case "ar":
						// The project separators are swapped only when they do not already contain
						// the script's own semicolon.
						if (!newBookSequenceSeparator.Contains("؛"))
						{
							// If there is a semi-colon, assume that the changes in the section below have been done.
							// If not do them, since the whole section could presumably be affected by a PDP engine upgrade.
							newBookSequenceSeparator = "؛ ";
							newChapterSequenceSeparator = "؛ ";
							newVerseSequenceSeparator = "` |`";
						}
						break;
					case "am":
						if (!newBookSequenceSeparator.Contains("፤"))
						{
							newBookSequenceSeparator = "፤ ";
							newChapterSequenceSeparator = "፤ ";
							newVerseSequenceSeparator = "፣ |፣";
						}
						break;
				}

				// \u00a0 is NBSP
				spaces = " |\u00a0";
				reOptionRtlHandling = RegexOptions.None;
				reNbSpaceToSpace = new Regex(spaces, RegexOptions.Compiled | reOptionRtlHandling);
				reEntireTsr = new Regex(@".*", RegexOptions.Compiled | reOptionRtlHandling);

				// oddly matching on lookbehind only does not work against a tsr, so this gets lookbehind, matching or lookahead
				// Putting the asterisk inside the parentheses ((?:\u0022)*) is needed by "\"Abcd ef\""
				reOptionRtlHandling = tf.ParentStory.StoryPreferences.StoryDirection ==
					InDesign.idStoryDirectionOptions.idRightToLeftDirection ?
					RegexOptions.RightToLeft : RegexOptions.None;
				// Here we create the regular expression to break any lines at the correct positions
				reBookSequenceSeparators = PAUtilities.MakeSeparatorRegex(newBookSequenceSeparator, reOptionRtlHandling);
				reChapterSequenceSeparators = PAUtilities.MakeSeparatorRegex(newChapterSequenceSeparator, reOptionRtlHandling);
				reVerseSequenceSeparators = PAUtilities.MakeSeparatorRegex(newVerseSequenceSeparator, reOptionRtlHandling);
				// This is rebuilt after the direction is known. The first build above used
				// RegexOptions.None.
				reNbSpaceToSpace = new Regex(spaces, RegexOptions.Compiled | reOptionRtlHandling);
				separatorRegexes[0] = reBookSequenceSeparators;
				separatorRegexes[1] = reChapterSequenceSeparators;
				separatorRegexes[2] = reVerseSequenceSeparators;
				separatorRegexes[3] = reNbSpaceToSpace;
				separatorRegexes[4] = reEntireTsr;

				separatorPossibility[0] = true;
				// Chapter separators are skipped when they equal book separators, since the book
				// pass has already tried them.
				separatorPossibility[1] = newBookSequenceSeparator != newChapterSequenceSeparator;
				separatorPossibility[2] = true;
				separatorPossibility[3] = true;
				separatorPossibility[4] = true;

			}
			var flowDirection = reOptionRtlHandling == RegexOptions.RightToLeft ? System.Windows.Forms.RightToLeft.Yes : System.Windows.Forms.RightToLeft.No;

			// -1 makes sure the loop runs at least once. It ends when a pass leaves the range
			// count unchanged or the frame gains a line.
			int oldTsrCount = -1;
			// loop through the text frames changing non-breaking spaces to soft breaking space
			// until there is a line break (noting that adding nbsp may also have removed another line break).
			while (oldTsrCount != tf.ParentStory.TextStyleRanges.Count && tf.Lines.Count <= oldLineCount)
			{
				oldTsrCount = tf.ParentStory.TextStyleRanges.Count;

				if (firstOverflowTextStyleRange == null)
				{
					firstOverflowTextStyleRange = IDUtilities.GetFirstOverflowTsr(tf, idDoc, out firstOverflowOffsetInPoints, out firstOverflowInsertionPoint);
				}

				InDesign.TextStyleRange firstOverflowTextStyleRangePosition = firstOverflowTextStyleRange;
				int actualFirstOverflowTextStyleRangeIndex = firstOverflowTextStyleRange.Index;

				// This starts negative so that only the width from the overflow point onward
				// counts toward the usable width.
				double totalWidth = -firstOverflowOffsetInPoints;

				// So we don't stupidly unstrip the recently stripped out regex tags, scan back until we hit
				// a non-regex tag
				while (firstOverflowTextStyleRange != null)
				{
					// An empty range reports int Contents and is skipped.
					if (firstOverflowTextStyleRange.Contents is int)
					{
						// Empty tsrs at the beginning, in Urdu, can cause infinitely long loops!
						// So we skip them rather than trying to find a break in them.
						firstOverflowTextStyleRange = tf.ParentStory.TextStyleRanges.IDNext(firstOverflowTextStyleRange);
						continue;
					}
					if (firstOverflowTextStyleRange.IDAppliedCharacterStyle().Name == "calleeSpace" ||
						firstOverflowTextStyleRange.IDAppliedCharacterStyle().Name == "crossReferenceCalleeSpace" ||
						firstOverflowTextStyleRange.IDAppliedCharacterStyle().Name == "noteId")
					{
						firstOverflowTextStyleRange = tf.ParentStory.TextStyleRanges.IDNext(firstOverflowTextStyleRange);
						continue;
					}

					// I think we don't want to look at characters that spell the last characters of tf.
					if (firstOverflowTextStyleRange.Index == tf.ParentStory.TextStyleRanges.IDLast().Index)
					{
						break;
					}

					totalWidth += IDUtilities.MeasureTextInPoints(firstOverflowTextStyleRange,
						firstOverflowTextStyleRange.IDContents(), cultureInfo, flowDirection);

					if (UnitUtilities.ConvertUnits(totalWidth,
						MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 1,
						IDUtilities.IDParentUntilClassEncountered<InDesign.Document>(tf)) > usableWidth * 1.1)		// allow slop for substituted font issues
					{
						break;
					}

					firstOverflowTextStyleRange = tf.ParentStory.TextStyleRanges.IDNext(firstOverflowTextStyleRange);
				}

				// need the entire last tsr, might be just part is in overflow
				int nonAffectedEndOfTsr = firstOverflowTextStyleRange.InsertionPoints.IDLast().Index;

				bool changedSoItReturns = false;
				for (int ii = 0; ii <= 4 && !changedSoItReturns; ii++)
				{
					if (!separatorPossibility[ii])
						continue;

					// reset to the firstOverflowTextStyleRangePosition, and then find the last tsr in the tf
					firstOverflowTextStyleRange = firstOverflowTextStyleRangePosition;
					InDesign.TextStyleRange firstOverflowTextStyleRange2 = firstOverflowTextStyleRange;
					while (firstOverflowTextStyleRange.Index < nonAffectedEndOfTsr)
					{
						firstOverflowTextStyleRange2 = firstOverflowTextStyleRange;
						if (firstOverflowTextStyleRange.Index == tf.ParentStory.TextStyleRanges.IDLast().Index)
						{
							break;
						}
						firstOverflowTextStyleRange = tf.ParentStory.TextStyleRanges.IDNext(firstOverflowTextStyleRange);
					}
					firstOverflowTextStyleRange = firstOverflowTextStyleRange2;

					// now go backwards looking for the text you need to process
					while (firstOverflowTextStyleRange.Index >= actualFirstOverflowTextStyleRangeIndex)
					{
						CancelUtilities.CheckCancel();
						if (!(firstOverflowTextStyleRange.Contents is int) &&
							firstOverflowTextStyleRange.IDAppliedCharacterStyle().Name != "calleeSpace" &&
							firstOverflowTextStyleRange.IDAppliedCharacterStyle().Name != "crossReferenceCalleeSpace" &&
							firstOverflowTextStyleRange.IDAppliedCharacterStyle().Name != "noteId")
						{
							// process the tsr and if it changed go around the long loop
							if (ProcessExpressionToTryBreakingLine(separatorRegexes[ii], tf, firstOverflowTextStyleRange))
							{
								changedSoItReturns = true;
								break;
							}

							// if you got here, then nothing changed so loop around again to the next one backwards.
							if (oldTsrCount != tf.ParentStory.TextStyleRanges.Count)
							{
								// exit the second for loop, the tf.ParentStory.TextStyleRanges collection is now different.
								firstOverflowTextStyleRange = null;
								changedSoItReturns = true;
								break;
							}
						}

						// break out of the backwards loop if we've reached the beginning of the frame
						if (firstOverflowTextStyleRange.Index <= actualFirstOverflowTextStyleRangeIndex)
						{
							break;
						}
						firstOverflowTextStyleRange = tf.ParentStory.TextStyleRanges.IDPrevious(firstOverflowTextStyleRange);

						IDUtilities.WaitForFrameToSettle(tf);
					}
					// If scanning characters revealed a change we don't waste time examining other categories of space
					if (changedSoItReturns) break;
				}
			}

			return tf.Lines.Count > oldLineCount;
		}


		/// <summary>
		/// Temporarily inserts a breaking space after the first overflow insertion point to see whether
		/// it brings that point out of overflow, then undoes the changes made.
		/// </summary>
		/// <param name="tf"></param>
		/// <param name="idDoc"></param>
		/// <param name="firstOverflowInsertionPoint"></param>
		/// <returns>true if the first overflow insertion point was no longer in overflow after adding the space</returns>
		private static bool CheckToSeeIfASpaceHelps(IDTextFrame tf, InDesign.Document idDoc, InDesign.InsertionPoint firstOverflowInsertionPoint)
		{
			int oldLineCount = tf.Lines.Count;
			int undoLength = idDoc.IDUndoHistoryLength();
			int undoCount = 0;

			// Now that we've added the space in which to break, verify that the height is now larger.
			// If nothing changed, then remove what we added.

			// Ensure that we process the first overflow character, and typically the last line before overflow,
			// so that if it gets affected by any fixes, we will see the resulting line counts.
			if (!IDUtilities.InOverflow(firstOverflowInsertionPoint))
			{
				ErrorUtils.FirstTimeTraceFail("The ip should be in overflow.");
			}
			InDesign.InsertionPoint nextInsPoint = tf.ParentStory.InsertionPoints.IDNext(firstOverflowInsertionPoint);
			// The character right after the overflow point is the one tested and replaced.
			InDesign.Character character = nextInsPoint.ParentStory.Characters.IDItem(nextInsPoint.Index);
			// remove any non breaking spaces or regular spaces at the start of the line first
			char ch = character.IDContents()[0];
			// A leading NBSP or thin space is deleted so that the inserted plain space does not
			// sit beside an unbreakable space.
			if ((ch == 0xa0) || (ch == 0x2009))
			{
				character.Delete();
				undoCount++;
			}
			// Every edit bumps undoCount, which must equal the number of undo steps so that
			// UndoChanges reverts exactly these edits.
			nextInsPoint.Contents = " ";
			undoCount++;
			nextInsPoint.AppliedCharacterStyle = idDoc.CharacterStyles.IDFirst();
			undoCount++;
			nextInsPoint.NoBreak = false;
			undoCount++;
			if (nextInsPoint.IDTopParagraph().Paragraphs.IDItem(1).KeepLinesTogether)
			{
				nextInsPoint.IDTopParagraph().Paragraphs.IDItem(1).KeepLinesTogether = false;
				undoCount++;
			}

			bool retVal = !IDUtilities.InOverflow(firstOverflowInsertionPoint);

			if (!retVal && tf.Lines.Count > oldLineCount)
			{
				ErrorUtils.FirstTimeTraceFail("The ip should now start out of overflow");
			}

			// A gap between the history growth and undoCount means the undo below would revert the
			// wrong steps, so the recent history is traced.
			if (idDoc.IDUndoHistoryLength() > undoLength && idDoc.IDUndoHistoryLength() != undoCount + undoLength)
			{
				ErrorUtils.LogParameters(
					"idDoc.IDUndoHistoryLength()", idDoc.IDUndoHistoryLength(),
					"undoLength", undoLength,
					"undoCount", undoCount);
				idDoc.IDLatestHistory(10).ForEach(undoItem => { PrintThis.TraceInformation(undoItem); });
				ErrorUtils.FirstTimeTraceFail("Unexpected undo count.");
			}

			ErrorUtils.LogParameters(
				"idDoc.IDUndoHistoryLength()", idDoc.IDUndoHistoryLength(),
				"undoLength", undoLength,
				"undoCount", undoCount);
			// This always runs, so the document is left as it was. Only the overflow result is
			// kept.
			IDUtilities.UndoChanges(idDoc, undoCount);
			ErrorUtils.LogParameters(
				"idDoc.IDUndoHistoryLength()", idDoc.IDUndoHistoryLength());

			return retVal;
		}

		/// <summary>
		/// Code factorized from both PageCreationService.AutomatedTableGenerationProcess_Callback()
		/// and PAEditorialServices.PostProcessTablesForLoops()
		///
		/// It must be called immediately after the call to AdjustLinkedTextFramesBecauseOfTitle()
		/// which contains somewhat identical code.
		///
		/// </summary>
		/// <param name="scr"></param>
		/// <param name="noteFrame"></param>
		/// <param name="defaultLeadingInRulerUnits"></param>
		/// <param name="idDoc"></param>
		public static void FixPotentialNoBreakProblemInNoteFrame(ScrText scr, IDTextFrame noteFrame,
			double defaultLeadingInRulerUnits, InDesign.Document idDoc)
		{
			// If Line spacing was not established in the style, there will be no point in this planning process,
			// we can't tell where things are breaking. If the full Line spaceing hasn't established, 
			// we don't do the tsrs checking either.
			if (defaultLeadingInRulerUnits == 0 ||
				IDUtilities.UsableFrameHeight(noteFrame) < defaultLeadingInRulerUnits)
			{
				return;
			}

			// Note frames don't tend to be resized before this. If we can even get one line into it,
			// Do your best to make the lines fit the maximum possible.
			Object originalBounds = noteFrame.GeometricBounds;
			// originalBounds is a double[], which works as input back to GeometricBounds.

			// If we've successfully broken lines, we return true, no matter whether overflow was
			// created on this particular attempt. Overflow is measured before and after
			// calling the method just to prove that we're measuring as much as possible (in terms of
			// the height of our boxes) before cropping the note. If it returns false, we've 
			// end the while loop and crop it.
			while (noteFrame.Overflows && !IDUtilities.FrameIsFull(noteFrame, defaultLeadingInRulerUnits) &&
				FixLineCausingNoBreakProblem(scr, noteFrame, defaultLeadingInRulerUnits, idDoc))
			{
				CancelUtilities.CheckCancel();
			}

			noteFrame.GeometricBounds = originalBounds;
		}
	}
}
