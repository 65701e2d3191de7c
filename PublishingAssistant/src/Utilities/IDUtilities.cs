/*
 * Helpers that work with InDesign layout objects through COM. They measure baselines of lines,
 * insertion points, characters, style ranges and groups, and they map the first item of a
 * document's selection to the text frame, page, paragraph, column or insertion point behind it.
 * Baseline shifts are given in points and are converted to the ruler units of the document found
 * by walking up the parent chain with IDParentUntilClassEncountered. Text that cannot be laid out
 * is detected by a specific COM error when its baseline is read. Several selection helpers show a
 * message box and return null when nothing fits, while GetSelectedPage throws
 * InvalidPADataException instead.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PtxUtils;
using PublishingAssistant.Documents;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
	public static partial class IDUtilities
	{
		/// <summary>
		/// Returns the vertical position of visible text, falling back step by step. For a line, it
		/// first takes the baseline of the first usable unshifted range, then the largest baseline
		/// of any usable range, and then the line's own baseline plus its converted shift. Other
		/// text objects give their baseline plus shift, groups give their bottom edge, null gives
		/// 0, and any other type throws.
		/// </summary>
		[SuppressMessage("Gendarme.Rules.Serialization", "UseCorrectISerializableSyntaxRule")]
		public static double GetVisualBaseline(object o)
		{
			if (o == null)
				return 0;
			// TextMetadata is measured through the first line of its start offset, so it returns
			// what that line would return.
			if (o is TextMetadata md)
				return GetVisualBaseline(md.StartOffset.Lines.IDFirst());

			if (o is InDesign.Line l)
			{
				// A line with no parent text frame has no position on the page, so 0 is returned
				// instead of reading a baseline.
				if (l.ParentTextFramesOrNull().Count == 0)
					return 0;

				foreach (InDesign.TextStyleRange t in l.TextStyleRanges.IDToEnumerable())
				{
					if (t.IDBaselineShift() == 0 && t.Position == InDesign.idPosition.idNormal &&
						t.IDContents().Replace("\uFEFF", "").Replace("\u0003", "").Trim() != "")
					{
						string style = t.IDAppliedCharacterStyle().Name;
						if (style != "cnum" && style != "cnum_Diglot" &&
							!style.StartsWith("hidden", StringComparison.OrdinalIgnoreCase))
						{
							return t.IDBaseline();
						}
					}
				}

				// Second pass, reached only when no unshifted normal range was found: it keeps the
				// largest baseline among usable ranges, whatever their shift or position.
				double max = 0;
				foreach (InDesign.TextStyleRange t in l.TextStyleRanges.IDToEnumerable())
				{
					if (t.IDContents().Replace("\uFEFF", "").Replace("\u0003", "").Trim() == "")
						continue;
					var style = t.IDAppliedCharacterStyle().Name;
					if (style == "cnum" || style == "cnum_Diglot" ||
						style.StartsWith("hidden", StringComparison.OrdinalIgnoreCase))
					{
						continue;
					}
					if (t.IDBaseline() > max)
						max = t.IDBaseline();
				}
				// A maximum of 0 or less counts as nothing found, so the line's own baseline is
				// used instead.
				if (max > 0)
					return max;

				return l.IDBaseline() + UnitUtilities.ConvertUnits(l.IDBaselineShift(), MeasuringUnits.MuPoints,
					MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(l));
			}

			if (o is InDesign.InsertionPoint ip)
			{
				if (ip.ParentTextFramesOrNull().Count == 0)
					return 0;
				// An insertion point in overflow text cannot report a baseline, so 0 is returned
				// before IDBaseline would fail.
				if (InOverflow(ip))
					return 0;
				return ip.IDBaseline() + UnitUtilities.ConvertUnits(ip.IDBaselineShift(), MeasuringUnits.MuPoints,
					MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(ip));
			}
			if (o is InDesign.Character c)
			{
				return c.IDBaseline() + UnitUtilities.ConvertUnits(c.IDBaselineShift(), MeasuringUnits.MuPoints,
					MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(c));
			}
			if (o is InDesign.TextStyleRange tsr)
			{
				return tsr.IDBaseline() + UnitUtilities.ConvertUnits(tsr.IDBaselineShift(), MeasuringUnits.MuPoints,
					MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(tsr));
			}
			if (o is InDesign.Group g)
			{
				// Index 2 of InDesign geometric bounds [top, left, bottom, right] is the bottom
				// edge, so a group's baseline is its bottom.
				return g.IDGeometricBounds()[2];
			}
			throw new NotSupportedException("IDUtilities GetBaseline()");
		}


		/// <summary>
		/// The other version is actually more accurate, but changes the fit of other frames/columns somehow.
		/// So we'll stay with the original version for now.
		/// </summary>
		/// <param name="o"></param>
		/// <returns></returns>
		public static double GetAnchorBaseline(object o)
		{
			// Follows the same type dispatch as GetVisualBaseline, but for lines it skips a list
			// marker and falls back to a median instead of a maximum.
			if (o == null)
				return 0;
			if (o is TextMetadata md)
				return GetAnchorBaseline(md.StartOffset.Lines.IDFirst());

			if (o is InDesign.Line l)
			{
				if (l.ParentTextFramesOrNull().Count == 0)
					return 0;
				// A line with no paragraphs cannot be checked for list formatting, so its own
				// baseline plus converted shift is returned directly.
				if (l.Paragraphs.Count == 0)
				{
					return l.IDBaseline() + UnitUtilities.ConvertUnits(l.IDBaselineShift(), MeasuringUnits.MuPoints,
						MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(l));
				}
				var para = l.Paragraphs.IDFirst();
				var shifts = new List<double>();
				foreach (InDesign.TextStyleRange t in l.TextStyleRanges.IDToEnumerable())
				{
					if (t.IDBaselineShift() == 0 && t.Position == InDesign.idPosition.idNormal &&
						t.IDContents().Replace("\uFEFF", "").Replace("\u0003", "").Trim() != "")
					{
						string style = t.IDAppliedCharacterStyle().Name;
						if (style != "cnum" && style != "cnum_Diglot" &&
							!style.StartsWith("hidden", StringComparison.OrdinalIgnoreCase))
						{
							// In a bulleted or numbered paragraph, the range that begins at the
							// paragraph's first character is skipped, so only a later range in the
							// line can supply the baseline.
							if (para.BulletsAndNumberingListType == InDesign.idListType.idNoList ||
								t.Characters.IDFirst().Index != para.Characters.IDFirst().Index)
							{
								return t.IDBaseline();
							}
						}
					}
				}
				// Fallback pass: it collects baseline plus converted shift for every usable range,
				// including shifted or raised ones.
				foreach (InDesign.TextStyleRange t in l.TextStyleRanges.IDToEnumerable())
				{
					if (t.IDContents().Replace("\uFEFF", "").Replace("\u0003", "").Trim() == "")
						continue;
					string style = t.IDAppliedCharacterStyle().Name;
					if (style == "cnum" || style == "cnum_Diglot" ||
						style.StartsWith("hidden", StringComparison.OrdinalIgnoreCase))
					{
						continue;
					}
					// The unit conversion uses the document that owns the line, not the range,
					// which gives the same document for every range of the line.
					double currShift = t.IDBaseline() + UnitUtilities.ConvertUnits(t.IDBaselineShift(),
						MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2,
						IDParentUntilClassEncountered<InDesign.Document>(l));
					shifts.Add(currShift);
				}
				if (shifts.Any())
				{
					// Median of the collected values. With 4 values, midpt is 2, so values [1] and
					// [2] of the sorted list are averaged. With 3 values, midpt is 1, so the
					// middle value is averaged with itself.
					shifts.Sort();
					var midpt = shifts.Count / 2;
					return (shifts[midpt] + shifts[shifts.Count - midpt - 1]) / 2;
				}
				else
				{
					// No usable range was collected, so the line's own baseline plus its converted
					// shift is the result.
					return l.IDBaseline() + UnitUtilities.ConvertUnits(l.IDBaselineShift(), MeasuringUnits.MuPoints,
						MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(l));
				}
			}
			if (o is InDesign.InsertionPoint)
			{
				var ip = (InDesign.InsertionPoint)o;
				if (ip.ParentTextFramesOrNull().Count == 0)
					return 0;
				if (InOverflow(ip))
					return 0;
				return ip.IDBaseline() + UnitUtilities.ConvertUnits(ip.IDBaselineShift(), MeasuringUnits.MuPoints,
					MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(ip));
			}
			if (o is InDesign.Character)
			{
				var c = (InDesign.Character)o;
				return c.IDBaseline() + UnitUtilities.ConvertUnits(c.IDBaselineShift(), MeasuringUnits.MuPoints,
					MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(c));
			}
			if (o is InDesign.TextStyleRange)
			{
				var tsr = (InDesign.TextStyleRange)o;
				return tsr.IDBaseline() + UnitUtilities.ConvertUnits(tsr.IDBaselineShift(), MeasuringUnits.MuPoints,
					MeasuringUnits.MuRulerUnits, 2, IDParentUntilClassEncountered<InDesign.Document>(tsr));
			}
			if (o is InDesign.Group)
			{
				var g = (InDesign.Group)o;
				return g.IDGeometricBounds()[2];
			}
			throw new NotSupportedException("IDUtilities GetBaseline()");
		}

		/// <summary>
		/// When the flag is set and o is a group, the result is the group's bottom edge plus the
		/// bottom text-wrap offset, so a picture's wrap space counts. Every other case delegates to
		/// the single-argument overload.
		/// </summary>
		public static double GetAnchorBaseline(object o, bool includeBottomOffsetIfPic)
		{
			if (includeBottomOffsetIfPic)
			{
				if (o is InDesign.Group g)
				{
					// Index 2 is used for both the bounds and the wrap offset, which
					// MyTextWrapOffset returns as a four-value array.
					return IDO.GeometricBounds(g)[2] + MyTextWrapOffset(g.TextWrapPreferences.TextWrapOffset)[2];
				}
			}
			return GetAnchorBaseline(o);
		}

		/// <summary>
		/// Bottom edge at which a frame just holds its last line: anchor baseline + line descent +
		/// bottom inset + bottom stroke inset. For example, a baseline of 100, descent 3, inset 2
		/// and stroke inset 0.5 give 105.5.
		/// </summary>
		public static double SnugFrameBottom(IDTextFrame idTextFrame, double anchorBaseline, InDesign.Line newLastLine)
		{
			return anchorBaseline + newLastLine.IDDescent() +
				idTextFrame.TextFramePreferences.IDInsetSpacing()[2] + idTextFrame.IDStrokeInset()[2];
		}

		public static double SnugFrameBottom(IDTextFrame idTextFrame, InDesign.Line newLastLine)
		{
			// Measures the anchor baseline of the given line before computing the snug bottom.
			return SnugFrameBottom(idTextFrame, GetAnchorBaseline(newLastLine), newLastLine);
		}

		public static double SnugFrameBottom(IDTextFrame idTextFrame)
		{
			// Uses the frame's current last line, so the frame's text must already be laid out as
			// intended.
			var newLastLine = idTextFrame.Lines.IDLast();
			return SnugFrameBottom(idTextFrame, newLastLine);
		}

		/// <summary>
		/// Returns the tracking of the first range with visible content whose character style
		/// leaves tracking unset, and falls back to the paragraph's own tracking.
		/// </summary>
		public static double GetTracking(InDesign.Paragraph paragraph)
		{
			foreach (InDesign.TextStyleRange range in paragraph.TextStyleRanges.IDToEnumerable())
			{
				if (range.IDContents().Replace("\uFEFF", "").Replace("\u0003", "").Trim() != "" &&
					IDO.IsIDNothing(range.t12e().IDAppliedCharacterStyle().Tracking))
				{
					return range.Tracking;
				}
			}
			return paragraph.Tracking;
		}

		[SuppressMessage("Gendarme.Rules.Portability", "AvoidLiteralValueArrayCreationRule")]
		public static double[] MyTextWrapOffset(object textWrapOffset)
		{
			if (textWrapOffset is Array)
			{
				var result = new double[4];
				var vals = (Array)textWrapOffset;
				// The type of the first element decides how all four are read, and the array is
				// expected to hold at least four values.
				if (vals.GetValue(0) is string)
				{
					for (int i = 0; i < 4; ++i)
						result[i] = ParseUtilities.ParseDouble(vals.GetValue(i).ToString());
				}
				else
				{
					for (int i = 0; i < 4; ++i)
						result[i] = (double)vals.GetValue(i);
				}
				return result;
			}
			if (textWrapOffset.IsIDNothing()) {
				return new double[4]; }

			if (textWrapOffset is string)
			{
				return new [] { ParseUtilities.ParseDouble(textWrapOffset.ToString()), 0, 0, 0 };
			}
			if (textWrapOffset is double)
			{
				return new [] { (double)textWrapOffset, 0, 0, 0 };
			}
			ErrorUtils.FirstTimeTraceFail("IDUtilities MyTextWrapOffset()");
			throw new ArgumentException("The argument is not convertible to a double array.");
		}

		/// <summary>
		/// Finds the text frame linked to a selected or given object, trying known types in order
		/// before a general fallback. Recursion covers hidden text through its story offset, groups
		/// anchored in a character, and text paths through their parent.
		/// </summary>
		public static IDTextFrame MyParentTextFrame(object obj)
		{
			if (obj is IDTextFrame idTextFrame)
				return idTextFrame;
			if (obj is InDesign.TextFrame || obj is InDesign.EndnoteTextFrame)
				return new IDTextFrame(obj);
			if (obj is InDesign.HiddenText ht)
				return MyParentTextFrame(ht.StoryOffset);

			if (obj is InDesign.Group g)
			{
				// A group containing text frames resolves to its first frame, and one anchored in
				// text resolves through the anchoring character.
				if (g.TextFrames.Count > 0)
					return g.TextFrames.IDFirst();
				if (g.Parent is InDesign.Character)
					return MyParentTextFrame((InDesign.Character)g.Parent);
			}

			// A rectangle belongs to the text frame on its page that it overlaps most. maxArea
			// starts at Double.MinValue, so the first overlapping frame is always taken.
			if (obj is InDesign.Rectangle rect)
			{
				IDTextFrame result = null;
				double maxArea = Double.MinValue;
				double minTfArea = Double.MaxValue;
				foreach (var tf in rect.ParentPage.TextFrames.IDToList())
				{
					double[] intersect = GeometryUtilities.GbIntersection(
						rect.IDGeometricBounds(), tf.IDGeometricBounds());
					if (intersect != null)
					{
						var thisArea = GeometryUtilities.GbArea(intersect);
						// Nearly equal overlaps are broken in favour of the smaller frame. For
						// example, overlaps of 50 and 50 with frames of area 200 then 100 select
						// the 100-area frame.
						if (MathUtilities.PrettyDarnClose(maxArea, thisArea))
						{
							var tfArea = GeometryUtilities.GbArea(tf.IDGeometricBounds());
							if (tfArea < minTfArea)
							{
								minTfArea = tfArea;
								result = tf;
							}
						}
						else if (thisArea > maxArea)
						{
							maxArea = thisArea;
							result = tf;
							minTfArea = GeometryUtilities.GbArea(tf.IDGeometricBounds());
						}
					}
				}
				// Null when the rectangle overlaps no text frame on its page.
				return result;
			}

			// allow the selection of a properly kerned insertion point
			if (obj is InsertionPoint ip)
			{
				var ips = ip.ParentTextFramesOrNull();
				if (ips != null && ips.Count > 0)
					return ips.First();
				return null;
			}

			// handle selection of a footnote
			if (obj is InDesign.TextPath tp)
				return MyParentTextFrame(tp.Parent);

			// Generic fallback for any other object. Objects that lack a parent-frames member
			// raise MissingMemberException, which is turned into null.
			try
			{
				var ips = IDO.ParentTextFramesOrNull(obj);
				if (ips != null && ips.Count > 0)
					return ips.First();
				return null;
			}
			catch (MissingMemberException)
			{
				return null;
			}
		}

		/// <summary>
		/// Returns the frame on the page that shares the largest area with o's bounds. It is null
		/// if none overlaps, and on equal areas the first frame listed wins.
		/// </summary>
		public static IDTextFrame ContainingTextFrame(object o, InDesign.Page page)
		{
			double[] gb = IDO.GeometricBounds(o);
			List<IDTextFrame> tfs = page.TextFrames.IDToList();
			IDTextFrame result = null;
			double maxArea = 0;
			foreach (var tf in tfs)
			{
				var area = GeometryUtilities.GbIntersectionArea(gb, tf.IDGeometricBounds());
				if (area > maxArea)
				{
					maxArea = area;
					result = tf;
				}
			}
			return result;
		}

		private static InDesign.TextColumn MyParentTextColumn(InDesign.InsertionPoint ip)
		{
			// Null when the insertion point is not inside a text frame, for example in overflow
			// text.
			if (ip.IDParentTextFrames().Count > 0)
				return ip.TextColumns.IDFirst();
			return null;
		}

		/// <summary>
		/// Returns o itself if it is already a T, and otherwise climbs IDO.Parent until a T is
		/// found. It returns default(T), null for classes, on reaching the Application or a null
		/// parent.
		/// </summary>
		public static T IDParentUntilClassEncountered<T>(object o)
		{
			if (o is T)
				return (T)o;
			object parent = o;
			while (parent != null && !(parent is InDesign.Application))
			{
				parent = IDO.Parent(parent);
				if (parent is T)
					return (T)parent;
			}
			return default(T);
		}

		public static InDesign.Page GetSelectedPage(PADocument doc, bool preferActivePageIfSelectionIsOnDifferentSpread = false)
		{
			InDesign.Page pg = null;

			// The page comes from the selection first. If MyParentPage yields none, the first
			// selected item's parent text frame is tried, and the active page is the last resort.
			if (doc.IDDoc.IDSelection().Count > 0)
			{
				var page = GetSelectedPage(doc.IDDoc);
				if (page == null)
				{
					object selection;
					try
					{
						selection = doc.IDDoc.IDSelection().IDFirst();
					}
					catch (System.Runtime.InteropServices.COMException ex)
					{
						// This specific COM error code when reading the selection is treated as
						// having no selection. Any other COM error is rethrown.
						if (ex.ErrorCode == 30475)
							selection = null;
						else
							throw ex;
					}

					if (selection != null)
					{
						var ipFrame = IDUtilities.MyParentTextFrame(selection);
						if (ipFrame != null)
							page = IDUtilities.IDParentUntilClassEncountered<InDesign.Page>(ipFrame);
					}
				}
				if (page != null)
				{
					pg = page;
					// When asked, a selected page on a different spread from the active page is
					// dropped, so the active page is used instead.
					if (preferActivePageIfSelectionIsOnDifferentSpread)
					{
						var activeWindow = PAGlobal.IDApp.ActiveWindow;
						// for some reason, the active window could be the story window, but Parent(activeWindow) throws an exception when that's the case.
						InvalidPADataException.CheckAndScoldForStoryEditor(activeWindow);
						if (pg.IDParentID() != IDO.ActivePage(activeWindow).IDParentID())
							pg = null;
					}
				}
			}
			if (pg == null)
			{
				var activeWindow = PAGlobal.IDApp.ActiveWindow;
				// for some reason, the active window could be the story window, but the Parent call below throws an exception
				//when that's the case.
				InvalidPADataException.CheckAndScoldForStoryEditor(activeWindow);
				pg = IDO.ActivePage(activeWindow);
			}

			// Throws rather than returning null, so callers always receive a page.
			if (pg == null)
			{
				throw new InvalidPADataException(
					"You must have a document open and have clicked in a page before using this command",
					Localizer.Str("You must have a document open and have clicked in a page before using this command" /* PublishingAssistant MsgId: #1000144 */));
			}

			// The page name is recorded before the master-page check, which may still throw.
			ActiveCacheUtilities.RecordActivePage(pg.Name);

			WarnMasterPage(pg, doc.IDDoc);

			return pg;
		}

		/// <summary>
		/// Null when nothing is selected. Otherwise the page containing the first selected item, as
		/// MyParentPage reports it.
		/// </summary>
		public static InDesign.Page GetSelectedPage(InDesign.Document idDoc)
		{
			if (idDoc.IDSelection().Count > 0)
				return IDUtilities.MyParentPage(idDoc.IDSelection().IDFirst());
			return null;
		}

		/// <summary>
		/// Returns the note frame behind the selection or null. A selected page or rectangle
		/// returns null at once without any message, even when errors are not suppressed.
		/// </summary>
		public static IDTextFrame GetSelectedNoteFrame(PADocument doc, bool suppressError = false)
		{
			IDTextFrame idTextFrame = null;

			if (doc.IDDoc.IDSelection().Count > 0)
			{
				var obj = doc.IDDoc.IDSelection().IDFirst();
				if (obj is InDesign.Page)
					return null;
				if (obj is InDesign.Rectangle)
					return null;
				// We want to select an entire footnote rectangle, not just the contents of the footnote.
				var idInsertionPoints = obj.InsertionPointsOrNull();

				// MouseDown events that select a footnote return different
				// types of objects based on whether the selection is made
				// in Normal (a frame) or Story (an insertion point) view.  The
				// following lines covert the footnote-anchor insertion point
				// back into a frame.
				if (idInsertionPoints != null && idInsertionPoints.Count > 0)
					obj = idInsertionPoints.IDFirst();

				// An insertion point counts only if it lies in a paragraph, and then its parent
				// text frame is used.
				if (obj is InDesign.InsertionPoint)
				{
					var idInsertionPoint = (InDesign.InsertionPoint)obj;
					// We want to select all or some of a footnote frame, not the entire page.
					if (idInsertionPoint.Paragraphs.Count > 0)
						idTextFrame = IDUtilities.MyParentTextFrame(idInsertionPoint);
				}
				else if (obj is InDesign.TextFrame || obj is InDesign.EndnoteTextFrame)
				{
					idTextFrame = new IDTextFrame(obj);
				}
				else if (obj is InDesign.Group)
				{
					var group = (InDesign.Group)(obj);
					// In a study bible, a group with more than one text frame whose last frame's
					// story has text resolves to that last frame. Otherwise the group's parent
					// frame is used.
					if (doc.DocIsStudyBible && group.TextFrames.Count > 1 && !string.IsNullOrWhiteSpace(group.TextFrames.IDLast().ParentStory.IDContents()))
						idTextFrame = group.TextFrames.IDLast();
					if (idTextFrame == null)
						idTextFrame = IDUtilities.MyParentTextFrame(group); // for picture placed on top of this note text (times n)
				}
				else if (obj is InDesign.Rectangle)
				{
					idTextFrame = IDUtilities.MyParentTextFrame(obj); // for picture placed on top of this note frame (times n)
				}
			}

			// A frame whose label starts with the default body-frame label is a body frame, not a
			// note frame. The message is shown only when errors are not suppressed.
			if (!suppressError && (idTextFrame == null || idTextFrame.Label.StartsWith(DEFAULT_BODY_FRAME_LABEL, StringComparison.Ordinal)))
			{
				UI.TestableMessageBox("You must have a document open and click in a note frame before using this command.",
					Localizer.Str("You must have a document open and click in a note frame before using this command."
					/* PublishingAssistant MsgId: #1000145 */), null, MessageBoxButtons.OK, MessageBoxIcon.Hand);

				idTextFrame = null;
			}

			// Repeats the check so that null is returned even when the message was suppressed.
			if (idTextFrame == null || idTextFrame.Label.StartsWith(DEFAULT_BODY_FRAME_LABEL, StringComparison.Ordinal))
				return null;

			Trace.TraceInformation("Selected Note Frame = " + PADebug.PrintLine(idTextFrame));
			return idTextFrame;
		}

		/// <summary>
		/// Returns a frame that is selected directly, or else the parent frame of the selected
		/// object. An object that resolves to no frame is logged and null is returned.
		/// </summary>
		public static IDTextFrame TextFrameFromSelection(InDesign.Document idDoc)
		{
			if (idDoc.IDSelection().Count > 0)
			{
				object obj = idDoc.IDSelection().IDFirst();

				if (obj is InDesign.TextFrame || obj is InDesign.EndnoteTextFrame)
					return new IDTextFrame(obj);

				var tf = IDUtilities.MyParentTextFrame(obj);
				if (tf != null)
					return tf;
				PADebug.LogObject(obj);
			}
			return null;
		}

		public static InDesign.Paragraph GetSelectedParagraph(InDesign.Document doc)
		{
			if (doc.IDSelection().Count > 0)
			{
				object obj = doc.IDSelection().IDFirst();
				var ips = obj.ParagraphsOrNull();
				// Only a selection inside exactly one paragraph is accepted. A selection that
				// spans paragraphs falls through to the error message and null.
				if (ips != null && ips.Count == 1)
				{
					var para = IDO.Paragraphs(obj).IDFirst();
					Trace.TraceInformation("Selected Paragraph = " + PADebug.PrintLine(para));
					return para;
				}
			}
			UI.TestableMessageBox("You must have a document open and click in a paragraph before using this command.",
				Localizer.Str("You must have a document open and click in a paragraph before using this command." /* PublishingAssistant MsgId: #1000147 */), Localizer.Str("Selection Error" /* PublishingAssistant MsgId: #1000148 */), MessageBoxButtons.OK, MessageBoxIcon.Hand);
			return null;
		}

		public static InDesign.InsertionPoint GetSelectedInsertionPoint(InDesign.Document doc)
		{
			if (doc.IDSelection().Count > 0)
			{
				var ips = doc.IDSelection().IDFirst().InsertionPointsOrNull();
				if (ips != null && ips.Count > 0)
				{
					// The middle insertion point is chosen through a 1-based index: a count of 1
					// gives item 1, 4 gives item 3, and 5 gives item 3.
					var ip = ips.IDItem(1 + ips.Count / 2);
					Trace.TraceInformation("Selected InsertionPoint = " + PADebug.PrintLine(ip));
					return ip;
				}
			}
			UI.TestableMessageBox("You must have a document open and click in the text before using this command.",
				Localizer.Str("You must have a document open and click in the text before using this command." /* PublishingAssistant MsgId: #1000149 */), Localizer.Str("Selection Error" /* PublishingAssistant MsgId: #1000150 */), MessageBoxButtons.OK, MessageBoxIcon.Hand);
			return null;
		}

		/// <summary>
		/// Despite the "Warn" in its name, it throws InvalidPADataException when the page is a
		/// master page, which stops the caller's command.
		/// </summary>
		private static void WarnMasterPage(InDesign.Page pg, InDesign.Document idDoc)
		{
			if (!IsMasterPage(pg, idDoc))
				return;

			throw new InvalidPADataException("The selected page is a master page and you cannot perform this operation on it.",
				Localizer.Str("The selected page is a master page and you cannot perform this operation on it." /* PublishingAssistant MsgId: #1000151 */));
		}

		private static bool IsMasterPage(InDesign.Page pg, InDesign.Document idDoc)
		{
			// Compares the page Id with every page of every master spread, using 1-based
			// collection indexes.
			for (int i = 1; i <= idDoc.MasterSpreads.Count; i++)
			{
				for (int j = 1; j <= idDoc.MasterSpreads.IDItem(i).Pages.Count; j++)
				{
					if (pg.Id == idDoc.MasterSpreads.IDItem(i).Pages.IDItem(j).Id)
						return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Resolves the selection to a text column via an insertion point, a directly selected
		/// column, or the first insertion point of any other object. It shows a message and returns
		/// null when none is found.
		/// </summary>
		public static InDesign.TextColumn GetSelectedTextColumn(PADocument doc)
		{
			InDesign.TextColumn idColumn = null;

			if (doc.IDDoc.IDSelection().Count > 0)
			{
				var obj = doc.IDDoc.IDSelection().IDFirst();

				if (obj is InDesign.InsertionPoint)
				{
					var idInsertionPoint = (InDesign.InsertionPoint)(obj);
					if (idInsertionPoint.Paragraphs.Count > 0)
						idColumn = IDUtilities.MyParentTextColumn(idInsertionPoint);
				}
				else if (obj is InDesign.TextColumn)
				{
					idColumn = (InDesign.TextColumn)(obj);
				}
				else if (IDO.InsertionPoints(obj).Count > 0)
				{
					idColumn = IDUtilities.MyParentTextColumn(IDO.InsertionPoints(obj).IDFirst());
				}
			}

			if (idColumn == null)
			{
				UI.TestableMessageBox("You must have a document open and click in a column before using this command",
					Localizer.Str("You must have a document open and click in a column before using this command" /* PublishingAssistant MsgId: #1000152 */), Localizer.Str("Selection Error" /* PublishingAssistant MsgId: #1000153 */), MessageBoxButtons.OK, MessageBoxIcon.Hand);
			}
			else
			{
				Trace.TraceInformation("Selected Text Column = " + PADebug.PrintLine(idColumn));
			}
			return idColumn;
		}

		/// <summary>
		/// Every overload funnels into PrivateInOverflow, except HiddenText, which is checked
		/// through its story offset.
		/// </summary>
		public static bool InOverflow(InDesign.Character c)
		{
			return PrivateInOverflow(c);
		}

		public static bool InOverflow(InDesign.HiddenText ht)
		{
			return InOverflow(ht.StoryOffset);
		}

		public static bool InOverflow(InDesign.InsertionPoint ip)
		{
			return PrivateInOverflow(ip);
		}

		public static bool InOverflow(InDesign.Line l)
		{
			return PrivateInOverflow(l);
		}

		public static bool InOverflow(InDesign.TextStyleRange tsr)
		{
			return PrivateInOverflow(tsr);
		}

		/// <summary>
		/// Overflow is detected by reading the baseline. This specific COM error code means the
		/// text is not laid out and returns true, while other COM errors propagate. A null argument
		/// throws NullReferenceException.
		/// </summary>
		[System.Diagnostics.DebuggerNonUserCode]
		private static bool PrivateInOverflow(object o)
		{
			if (o == null)
				throw new NullReferenceException();
			try
			{
				IDO.Baseline(o);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				if (ex.ErrorCode != 30615)
					throw;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Runs SearchAndFixTextStyleRanges and, if it reports a problem, runs it once more. It
		/// returns the ranges from the first run that reports no problem.
		/// </summary>
		public static List<InDesign.TextStyleRange> MyInDesignSearchForTextStyleRanges(object o, string charStyleName, InDesign.Document iddoc)
		{
			string problem;
			List<InDesign.TextStyleRange> result = SearchAndFixTextStyleRanges(o, charStyleName, iddoc, out problem);
			if (problem == null)
				return result;

			result = SearchAndFixTextStyleRanges(o, charStyleName, iddoc, out problem);
			if (problem == null)
				return result;

			// If the second run still fails, it builds an untranslated and a localized message
			// naming the style, the problem and o's page, and throws them together.
			var tech = String.Format("Searching for the \"{0}\" style on page \"{2}\" returned a problem: \"{1}\". If you can't solve this problem in the story editor you may need to recreate the document.", charStyleName, problem, IDUtilities.MyParentPage(o).Name);
			var msg = String.Format(Localizer.Str("Searching for the \"{0}\" style on page \"{2}\" returned a problem: \"{1}\". If you can't solve this problem in the story editor you may need to recreate the document." /* PublishingAssistant MsgId: #1000154 */), charStyleName, problem, IDUtilities.MyParentPage(o).Name);

			throw new InvalidPADataException(tech, msg);
		}
	}
}
