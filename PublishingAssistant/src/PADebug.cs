/*
 * Debugging helpers that turn strings and InDesign or Paratext objects into lists of readable text
 * lines. Compare reports where two strings first differ, with short and wide context windows
 * around that spot. Print finds a printer by the object's type name; each typed printer emits a
 * header line from PrintLine, then one indented "Name== value" line per property. Every property
 * read is passed as a lambda to ErrorTrapper, so the read happens inside that call. PrintSlice
 * pages through Print's output, and LogObject sends all of it to Trace, with output lines
 * truncated after printing according to a length limit.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using InDesign;
using PublishingAssistant.Utilities;
using Paratext.Data;

namespace PublishingAssistant
{
	public static partial class PADebug
	{
		/// <summary>
		/// Builds a report on two strings as a list of lines: the lengths, the index of the first
		/// difference, context lines from both strings and the code of the character at that index
		/// in each.
		/// </summary>
		public static List<string> Compare(string s1, string s2)
		{
			// String equality compares values, so equal contents, and also two nulls, stop here as
			// "Identical".
			if (s1 == s2)
			{
				return new List<string> {"Identical"};
			}
			// Both strings cannot be null at this point, so reaching this branch means exactly one
			// of them is null.
			if (s1 == null || s2 == null)
			{
				return new List<string> {"One of these strings is null."};
			}

			// The report is built as a single string with '\0' between entries, then split into
			// list items at the end.
			var s = string.Format("Lengths: {0} and {1}", s1.Length, s2.Length) + "\0";
			var ix = -1;
			// Only the common prefix is scanned; ix stays -1 if every shared position matches.
			var iy = Math.Min(s1.Length, s2.Length);
			for (var i = 0; i < iy; i++)
			{
				if (s1[i] == s2[i])
				{
					continue;
				}
				ix = i;
				break;
			}
			// No mismatch inside the shorter length means the strings differ only in length, so
			// the difference is placed just past the shorter one: "abc" vs "abcd" gives ix = 3.
			if (ix == -1)
			{
				ix = iy;
			}

			s += "First difference: " + ix + "\0";

			// The short window starts up to 10 characters before ix and ends up to 10 after,
			// clipped to each string; "..." marks a side that was cut. For ix = 25 and lengths of
			// 40, n = 15 and both strings show characters 15 to 34 with "..." on both sides.
			var n = Math.Max(0, ix - 10);
			// When ix equals a string's length, Min(ix + 10, Length) - n is still zero or positive
			// because n never exceeds ix, so Substring gets a valid range.
			s += (n > 0 ? "..." : "") + s1.Substring(n, Math.Min(ix + 10, s1.Length) - n) +
			     (ix + 10 < s1.Length ? "..." : "") + "\0";
			s += (n > 0 ? "..." : "") + s2.Substring(n, Math.Min(ix + 10, s2.Length) - n) +
			     (ix + 10 < s2.Length ? "..." : "") + "\0";
			// The wider 50-character window is added only when the 10-character window was cut on
			// some side; otherwise it would repeat the same text.
			if (n > 0 || ix + 10 < s1.Length || ix + 10 < s2.Length)
			{
				n = Math.Max(0, ix - 50);
				s += (n > 0 ? "..." : "") + s1.Substring(n, Math.Min(ix + 50, s1.Length) - n) +
				     (ix + 50 < s1.Length ? "..." : "") + "\0";
				s += (n > 0 ? "..." : "") + s2.Substring(n, Math.Min(ix + 50, s2.Length) - n) +
				     (ix + 50 < s2.Length ? "..." : "") + "\0";
			}
			// ix can equal s1.Length when s1 is a prefix of s2, and then there is no character to
			// show, so "After end" is reported instead.
			if (ix < s1.Length)
			{
				// Shows the UTF-16 code unit as four hex digits, e.g. 'A' becomes "x0041".
				s += "Character:  x" + ((int)s1[ix]).ToString("X4") + "\0";
			}
			else
			{
				s += "After end" + "\0";
			}
			if (ix < s2.Length)
			{
				// The last entry has no trailing '\0', so the Split below does not produce an
				// empty final item.
				s += "Character:  x" + ((int)s2[ix]).ToString("X4");
			}
			else
			{
				s += "After end";
			}
			return s.Split('\0').ToList();
		}

		public static List<string> PrintSlice(object o, int start, int stop)
		{
			var list = Print(o, 100);
			if (start < 0)
			{
				start = 0;
			}
			if (stop < start)
			{
				start = stop;
			}
			// A stop past the end is pulled back to the last index. When stop equals Count it is
			// left unchanged, and Take then just returns fewer items.
			if (stop > list.Count)
			{
				stop = list.Count - 1;
			}
			return list.Skip(start).Take(stop - start + 1).ToList();
		}

		/// <summary>
		/// Writes the caller's location and then every line of Print's output to Trace, with no
		/// truncation. Exceptions are logged through ErrorUtils instead of reaching the caller.
		/// </summary>
		public static void LogObject(object o)
		{
			try
			{
				// StackTrace(1, true) skips LogObject's own frame, so frame 0 is the caller. The
				// true argument asks for file and line information where it is available.
				Trace.TraceInformation("Log Object from line {0}:", new StackTrace(1, true).GetFrame(0).ToString().Trim());
				// A stringLength of -1 fails the "> 0" test in Print, so no line is truncated.
				foreach (var s in Print(o, -1))
				{
					Trace.WriteLine("--- " + s);
				}
			}
			catch (Exception ex)
			{
				PtxUtils.ErrorUtils.LogException(ex);
			}
		}

		/// <summary>
		/// Finds a printer by matching the string from DebugUtilities.GetTypeName against the case
		/// labels, then truncates each resulting line to stringLength. A null object gives the
		/// single line "(null)".
		/// </summary>
		public static List<string> Print(object o, int stringLength = 100)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}

			List<string> result;
			var s = DebugUtilities.GetTypeName(o);
			switch (s)
			{
				case "Application":
					result = Print((Application)o);
					break;
				case "Asset":
					result = Print((Asset)o);
					break;
				// All of these names share PrintCollection, which prints a header plus one line
				// per item rather than a full property dump.
				case "Assets":
				case "Books":
				case "BookContents":
				case "Cells":
				case "Changes":
				case "Characters":
				case "CharacterStyles":
				case "Colors":
				case "Columns":
				case "Conditions":
				case "Documents":
				case "DocumentPresets":
				case "Events":
				case "EventListeners":
				case "Fonts":
				case "Graphics":
				case "Groups":
				case "HiddenTexts":
				case "Images":
				case "InsertionPoints":
				case "KinsokuTables":
				case "Layers":
				case "Libraries":
				case "Lines":
				case "Links":
				case "MasterSpreads":
				case "MatchParagraphStylePreferences":
				case "NestedGrepStyles":
				case "Objects":
				case "ObjectStyles":
				case "Pages":
				case "PageItems":
				case "Panels":
				case "Paragraphs":
				case "ParagraphStyles":
				case "Polygons":
				case "Preferences":
				case "Rectangles":
				case "Rows":
				case "Stories":
				case "StrokeStyles":
				case "Swatches":
				case "Tables":
				case "TabStops":
				case "Texts":
				case "TextColumns":
				case "TextFrames":
				case "TextPaths":
				case "TextStyleRanges":
				case "TextVariables":
				case "Windows":
				case "Words":
					result = PrintCollection(o);
					break;
				case "BaselineFrameGridOption":
					result = Print((BaselineFrameGridOption)o);
					break;
				case "Book":
					result = Print((Book)o);
					break;
				case "BookContent":
					result = Print((BookContent)o);
					break;
				case "Bullet":
					result = Print((Bullet)o);
					break;
				case "Cell":
					result = Print((Cell)o);
					break;
				case "CellStyle":
					result = Print((CellStyle)o);
					break;
				case "Change":
					result = Print((Change)o);
					break;
				case "Character":
					result = Print((Character)o);
					break;
				case "CharacterStyle":
					result = Print((CharacterStyle)o);
					break;
				case "Color":
					result = Print((Color)o);
					break;
				case "Column":
					result = Print((Column)o);
					break;
				case "Condition":
					result = Print((Condition)o);
					break;
				case "Document":
					result = Print((Document)o);
					break;
				case "DocumentPreference":
					// The name is qualified with the InDesign namespace here, unlike the other
					// casts.
					result = Print((InDesign.DocumentPreference)o);
					break;
				case "DocumentPreset":
					result = Print((DocumentPreset)o);
					break;
				case "EndnoteTextFrame":
					result = Print((EndnoteTextFrame)o);
					break;
				case "EPS":
					result = Print((EPS)o);
					break;
				case "Event":
					result = Print((Event)o);
					break;
				case "EventListener":
					result = Print((EventListener)o);
					break;
				case "FindChangeTextOption":
					result = Print((FindChangeTextOption)o);
					break;
				case "Font":
					result = Print((Font)o);
					break;
				case "Graphic":
					result = Print((Graphic)o);
					break;
				case "GraphicLine":
					result = Print((GraphicLine)o);
					break;
				case "GridDataInformation":
					result = Print((GridDataInformation)o);
					break;
				case "GridPreference":
					result = Print((GridPreference)o);
					break;
				case "Group":
					result = Print((Group)o);
					break;
				case "HiddenText":
					result = Print((HiddenText)o);
					break;
				case "IDSwatch":
					result = Print((IDSwatch)o);
					break;
				case "IDTextFrame":
					result = Print((IDTextFrame)o);
					break;
				case "Image":
					result = Print((Image)o);
					break;
				case "ImportedPage":
					result = Print((ImportedPage)o);
					break;
				case "InsertionPoint":
					result = Print((InsertionPoint)o);
					break;
				case "KinsokuTable":
					result = Print((KinsokuTable)o);
					break;
				case "JPEGExportPreference":
					result = Print((JPEGExportPreference)o);
					break;
				case "LanguageWithVendors":
					result = Print((LanguageWithVendors)o);
					break;
				case "Layer":
					result = Print((Layer)o);
					break;
				case "LayoutGridDataInformation":
					result = Print((LayoutGridDataInformation)o);
					break;
				case "LayoutWindow":
					result = Print((LayoutWindow)o);
					break;
				case "Library":
					result = Print((Library)o);
					break;
				case "LibraryPanel":
					result = Print((LibraryPanel)o);
					break;
				case "Line":
					result = Print((Line)o);
					break;
				case "Link":
					result = Print((Link)o);
					break;
				case "MarginPreference":
					result = Print((MarginPreference)o);
					break;
				case "MasterSpread":
					result = Print((MasterSpread)o);
					break;
				case "MatchCharacterStylePreference":
					result = Print((MatchCharacterStylePreference)o);
					break;
				case "MatchParagraphStylePreference":
					result = Print((MatchParagraphStylePreference)o);
					break;
				case "MojikumiTable":
					result = Print((MojikumiTable)o);
					break;
				case "MojikumiUiPreference":
					result = Print((MojikumiUiPreference)o);
					break;
				case "NamedGrid":
					result = Print((NamedGrid)o);
					break;
				case "NestedGrepStyle":
					result = Print((NestedGrepStyle)o);
					break;
				case "Note":
					result = Print((Note)o);
					break;
				case "ObjectStyle":
					result = Print((ObjectStyle)o);
					break;
				case "Page":
					result = Print((Page)o);
					break;
				case "Panel":
					result = Print((Panel)o);
					break;
				case "Paragraph":
					result = Print((Paragraph)o);
					break;
				case "ParagraphStyle":
					result = Print((ParagraphStyle)o);
					break;
				case "PDF":
					result = Print((PDF)o);
					break;
				case "PDFPlacePreference":
					result = Print((PDFPlacePreference)o);
					break;
				case "PDFExportPreference":
					result = Print((PDFExportPreference)o);
					break;
				case "Polygon":
					result = Print((Polygon)o);
					break;
				case "Rectangle":
					result = Print((Rectangle)o);
					break;
				case "Row":
					result = Print((Row)o);
					break;
				case "Spread":
					result = Print((Spread)o);
					break;
				case "Story":
					result = Print((Story)o);
					break;
				case "StrokeStyle":
					result = Print((StrokeStyle)o);
					break;
				case "Swatch":
					result = Print((Swatch)o);
					break;
				case "Table":
					result = Print((Table)o);
					break;
				case "TabStop":
					result = Print((TabStop)o);
					break;
				case "TableStyle":
					result = Print((TableStyle)o);
					break;
				case "TaggedTextImportPreference":
					result = Print((TaggedTextImportPreference)o);
					break;
				case "Text":
					result = Print((Text)o);
					break;
				case "TextColumn":
					result = Print((TextColumn)o);
					break;
				case "TextDefault":
					result = Print((TextDefault)o);
					break;
				case "TextFrame":
					result = Print((TextFrame)o);
					break;
				case "TextFramePreference":
					result = Print((TextFramePreference)o);
					break;
				case "TextPath":
					result = Print((TextPath)o);
					break;
				case "TextStyleRange":
					result = Print((TextStyleRange)o);
					break;
				case "TextVariable":
					result = Print((TextVariable)o);
					break;
				case "TextWrapPreference":
					result = Print((TextWrapPreference)o);
					break;
				case "ViewPreference":
					result = Print((ViewPreference)o);
					break;
				case "Word":
					result = Print((Word)o);
					break;
				case "Char":
					result = Print((char)o);
					break;
				case "Collection":
					result = Print((Collection)o);
					break;
				// These labels use the .NET form of generic type names, where a backtick and the
				// number of type arguments follow the name. Dictionaries and lists are passed to
				// the non-generic IDictionary and IList overloads.
				case "Dictionary`2":
					result = Print((System.Collections.IDictionary)o);
					break;
				case "Double":
					result = Print((double)o);
					break;
				case "Double[]":
					result = Print((double[])o);
					break;
				case "Integer":
					result = Print((int)o);
					break;
				case "List`1":
					result = Print((System.Collections.IList)o);
					break;
				case "NameValueCollection":
					result = Print((System.Collections.Specialized.NameValueCollection)o);
					break;
				case "Object[]":
					result = Print((object[])o);
					break;
				case "ScrText":
					result = Print((ScrText)o);
					break;
				case "String":
					result = Print((string)o);
					break;
				case "String[]":
					result = Print((string[])o);
					break;
				// Tuples with two items go to PrintTuple, which takes the object untyped.
				case "Tuple`2":
					result = PrintTuple(o);
					break;
				default:
					// Unmatched arrays of any element type use the Array overload. Any other
					// object becomes one line made of its type name, "== " and its ToString text.
					if (o.GetType().IsArray)
					{
						result = Print((Array)o);
					}
					else
					{
						result = new List<string> { s + "== " + o };
					}
					break;
			}

			// A zero or negative stringLength turns truncation off. Otherwise a longer line is cut
			// to stringLength - 4 characters plus " ...", so it ends up exactly stringLength long:
			// with 100, a 150-character line becomes 96 characters plus " ...".
			if (stringLength > 0)
			{
				for (var i = 0; i < result.Count; i++)
				{
					if (result[i].Length > stringLength)
					{
						result[i] = result[i].Substring(0, stringLength - 4) + " ...";
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Lists application-level state, such as the active book, document and window, style and
		/// swatch collections, preferences, selection and version, one line per property in the
		/// order written.
		/// </summary>
		private static List<string> Print(Application o)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}
			// Every line after the header passes its property read as a lambda to ErrorTrapper, so
			// the read happens inside that call instead of while the list initializer is being
			// built.
			return new List<string>
			{
				PrintLine(o),
				"  ActiveBook" + "== " + ErrorTrapper(() => PrintLine(o.ActiveBook)),
				"  ActiveDocument" + "== " + ErrorTrapper(() => PrintLine(o.ActiveDocument)),
				"  ActiveWindow" + "== " + ErrorTrapper(() => PrintLine(o.ActiveWindow)),
				"  AllCharacterStyles" + "== " + ErrorTrapper(() => PrintLine(o.AllCharacterStyles)),
				"  AllObjectStyles" + "== " + ErrorTrapper(() => PrintLine(o.AllObjectStyles)),
				"  AllParagraphStyles" + "== " + ErrorTrapper(() => PrintLine(o.AllParagraphStyles)),
				"  Books" + "== " + ErrorTrapper(() => PrintLine(o.Books)),
				"  CharacterStyles" + "== " + ErrorTrapper(() => PrintLine(o.CharacterStyles)),
				"  Colors" + "== " + ErrorTrapper(() => PrintLine(o.Colors)),
				"  Documents" + "== " + ErrorTrapper(() => PrintLine(o.Documents)),
				"  FeatureSet" + "== " + ErrorTrapper(() => PrintLine(o.FeatureSet)),
				"  FilePath" + "== " + ErrorTrapper(() => PrintLine(o.FilePath)),
				"  Fonts" + "== " + ErrorTrapper(() => PrintLine(o.Fonts)),
				"  FullName" + "== " + ErrorTrapper(() => PrintLine(o.FullName)),
				"  JPEGExportPreferences" + "== " + ErrorTrapper(() => PrintLine(o.JPEGExportPreferences)),
				"  Label" + "== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Libraries" + "== " + ErrorTrapper(() => PrintLine(o.Libraries)),
				"  Name" + "== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  ObjectStyles" + "== " + ErrorTrapper(() => PrintLine(o.ObjectStyles)),
				"  Panels" + "== " + ErrorTrapper(() => PrintLine(o.Panels)),
				"  ParagraphStyles" + "== " + ErrorTrapper(() => PrintLine(o.ParagraphStyles)),
				"  Parent" + "== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  PDFExportPreferences" + "== " + ErrorTrapper(() => PrintLine(o.PDFExportPreferences)),
				"  PDFPlacePreferences" + "== " + ErrorTrapper(() => PrintLine(o.PDFPlacePreferences)),
				"  Selection" + "== " + ErrorTrapper(() => PrintLine(o.Selection)),
				"  Swatches" + "== " + ErrorTrapper(() => PrintLine(o.Swatches)),
				"  TextDefaults" + "== " + ErrorTrapper(() => PrintLine(o.TextDefaults)),
				"  TextVariables" + "== " + ErrorTrapper(() => PrintLine(o.TextVariables)),
				"  Tints" + "== " + ErrorTrapper(() => PrintLine(o.Tints)),
				"  UserName" + "== " + ErrorTrapper(() => PrintLine(o.UserName)),
				"  Version" + "== " + ErrorTrapper(() => PrintLine(o.Version))
			};
		}

		/// <summary>
		/// Prints an asset's header line, then its type, date, description, event collections, id,
		/// index, label, name and parent.
		/// </summary>
		private static List<string> Print(Asset o)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}
			return new List<string>
			{
				PrintLine(o),
				"  AssetType" + "== " + ErrorTrapper(() => PrintLine(o.AssetType)),
				"  Date" + "== " + ErrorTrapper(() => PrintLine(o.Date)),
				"  Description" + "== " + ErrorTrapper(() => PrintLine(o.Description)),
				"  EventListeners" + "== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events" + "== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  Id" + "== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index" + "== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label" + "== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name" + "== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent" + "== " + ErrorTrapper(() => PrintLine(o.Parent))
			};
		}

		/// <summary>
		/// Prints the collection's header line, then one PrintLine per item. Items are not expanded
		/// into their own property lists.
		/// </summary>
		private static List<string> PrintCollection(object o)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}
			var list = new List<string> {PrintLine(o)};
			// Items are fetched by a 1-based index running from 1 through Count inclusive.
			// IDO.Count is called again on each pass of the loop.
			for (var i = 1; i <= IDO.Count(o); i++)
			{
				list.Add(PrintLine(IDO.ItemFromCollection(o, i)));
			}
			return list;
		}

		/// <summary>
		/// Prints the baseline frame grid settings, which are its color, increment, relative
		/// option, starting offset and whether a custom grid is used, along with the parent.
		/// </summary>
		private static List<string> Print(BaselineFrameGridOption o)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}
			return new List<string>
			{
				PrintLine(o),
				"  BaselineFrameGridColor" + "== " + ErrorTrapper(() => PrintLine(o.BaselineFrameGridColor)),
				"  BaselineFrameGridIncrement" + "== " + ErrorTrapper(() => PrintLine(o.BaselineFrameGridIncrement)),
				"  BaselineFrameGridRelativeOption" + "== " + ErrorTrapper(() => PrintLine(o.BaselineFrameGridRelativeOption)),
				"  Parent" + "== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  StartingOffsetForBaselineFrameGrid" + "== " + ErrorTrapper(() => PrintLine(o.StartingOffsetForBaselineFrameGrid)),
				"  UseCustomBaselineFrameGrid" + "== " + ErrorTrapper(() => PrintLine(o.UseCustomBaselineFrameGrid))
			};
		}

		/// <summary>
		/// Prints a book's pagination flag, contents collection, paths, index, modified and saved
		/// flags, label, name, parent and style source document.
		/// </summary>
		private static List<string> Print(Book o)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}
			return new List<string>
			{
				PrintLine(o),
				"  AutomaticPagination" + "== " + ErrorTrapper(() => PrintLine(o.AutomaticPagination)),
				"  BookContents" + "== " + ErrorTrapper(() => PrintLine(o.BookContents)),
				"  FilePath" + "== " + ErrorTrapper(() => PrintLine(o.FilePath)),
				"  FullName" + "== " + ErrorTrapper(() => PrintLine(o.FullName)),
				"  Index" + "== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Modified" + "== " + ErrorTrapper(() => PrintLine(o.Modified)),
				"  Label" + "== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name" + "== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent" + "== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Saved" + "== " + ErrorTrapper(() => PrintLine(o.Saved)),
				"  StyleSourceDocument" + "== " + ErrorTrapper(() => PrintLine(o.StyleSourceDocument))
			};
		}

		/// <summary>
		/// Prints one book entry: its date, page range, full name, id, index, label, name, parent
		/// and size.
		/// </summary>
		private static List<string> Print(BookContent o)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}
			return new List<string>
			{
				PrintLine(o),
				"  Date" + "== " + ErrorTrapper(() => PrintLine(o.Date)),
				"  DocumentPageRange" + "== " + ErrorTrapper(() => PrintLine(o.DocumentPageRange)),
				"  FullName" + "== " + ErrorTrapper(() => PrintLine(o.FullName)),
				"  Id" + "== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index" + "== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  Label" + "== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Name" + "== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Parent" + "== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  Size" + "== " + ErrorTrapper(() => PrintLine(o.Size))
			};
		}

		/// <summary>
		/// Prints a bullet's font, font style, character type and value, and its parent.
		/// </summary>
		private static List<string> Print(Bullet o)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}
			return new List<string>
			{
				PrintLine(o),
				"  BulletsFont" + "== " + ErrorTrapper(() => PrintLine(o.BulletsFont)),
				"  BulletsFontStyle" + "== " + ErrorTrapper(() => PrintLine(o.BulletsFontStyle)),
				"  CharacterType" + "== " + ErrorTrapper(() => PrintLine(o.CharacterType)),
				"  CharacterValue" + "== " + ErrorTrapper(() => PrintLine(o.CharacterValue)),
				"  Parent" + "== " + ErrorTrapper(() => PrintLine(o.Parent))
			};
		}

		/// <summary>
		/// Prints a table cell's layout values, such as its sizes, spans, offsets, overflow state
		/// and fill color. It also prints its links to its row, column and parent, and every text
		/// and page-item collection it holds, each as a single PrintLine.
		/// </summary>
		private static List<string> Print(Cell o)
		{
			if (o == null)
			{
				return new List<string> { "(null)" };
			}
			// Lines come out in the order listed here. KeepWithNextRow, for instance, follows
			// Lines rather than sitting in alphabetical order.
			return new List<string>
			{
				PrintLine(o),
				"  AllGraphics" + "== " + ErrorTrapper(() => PrintLine(o.AllGraphics)),
				"  AllPageItems" + "== " + ErrorTrapper(() => PrintLine(o.AllPageItems)),
				"  AppliedCellStyle" + "== " + ErrorTrapper(() => PrintLine(o.AppliedCellStyle)),
				"  AutoGrow" + "== " + ErrorTrapper(() => PrintLine(o.AutoGrow)),
				"  Changes" + "== " + ErrorTrapper(() => PrintLine(o.Changes)),
				"  Characters" + "== " + ErrorTrapper(() => PrintLine(o.Characters)),
				"  Cells" + "== " + ErrorTrapper(() => PrintLine(o.Cells)),
				"  ColumnSpan" + "== " + ErrorTrapper(() => PrintLine(o.ColumnSpan)),
				"  Columns" + "== " + ErrorTrapper(() => PrintLine(o.Columns)),
				"  Contents" + "== " + ErrorTrapper(() => PrintLine(o.Contents)),
				"  EventListeners" + "== " + ErrorTrapper(() => PrintLine(o.EventListeners)),
				"  Events" + "== " + ErrorTrapper(() => PrintLine(o.Events)),
				"  FillColor" + "== " + ErrorTrapper(() => PrintLine(o.FillColor)),
				"  FirstBaselineOffset" + "== " + ErrorTrapper(() => PrintLine(o.FirstBaselineOffset)),
				"  Groups" + "== " + ErrorTrapper(() => PrintLine(o.Groups)),
				"  Height" + "== " + ErrorTrapper(() => PrintLine(o.Height)),
				"  HiddenTexts" + "== " + ErrorTrapper(() => PrintLine(o.HiddenTexts)),
				"  Id" + "== " + ErrorTrapper(() => PrintLine(o.Id)),
				"  Index" + "== " + ErrorTrapper(() => PrintLine(o.Index)),
				"  InsertionPoints" + "== " + ErrorTrapper(() => PrintLine(o.InsertionPoints)),
				"  Label" + "== " + ErrorTrapper(() => PrintLine(o.Label)),
				"  Lines" + "== " + ErrorTrapper(() => PrintLine(o.Lines)),
				"  KeepWithNextRow" + "== " + ErrorTrapper(() => PrintLine(o.KeepWithNextRow)),
				"  MaximumHeight" + "== " + ErrorTrapper(() => PrintLine(o.MaximumHeight)),
				"  MinimumFirstBaselineOffset" + "== " + ErrorTrapper(() => PrintLine(o.MinimumFirstBaselineOffset)),
				"  MinimumHeight" + "== " + ErrorTrapper(() => PrintLine(o.MinimumHeight)),
				"  Name" + "== " + ErrorTrapper(() => PrintLine(o.Name)),
				"  Overflows" + "== " + ErrorTrapper(() => PrintLine(o.Overflows)),
				"  PageItems" + "== " + ErrorTrapper(() => PrintLine(o.PageItems)),
				"  Paragraphs" + "== " + ErrorTrapper(() => PrintLine(o.Paragraphs)),
				"  ParagraphSpacingLimit" + "== " + ErrorTrapper(() => PrintLine(o.ParagraphSpacingLimit)),
				"  Parent" + "== " + ErrorTrapper(() => PrintLine(o.Parent)),
				"  ParentColumn" + "== " + ErrorTrapper(() => PrintLine(o.ParentColumn)),
				"  ParentRow" + "== " + ErrorTrapper(() => PrintLine(o.ParentRow)),
				"  RowSpan" + "== " + ErrorTrapper(() => PrintLine(o.RowSpan)),
				"  Rows" + "== " + ErrorTrapper(() => PrintLine(o.Rows)),
				"  StartRow" + "== " + ErrorTrapper(() => PrintLine(o.StartRow)),
				"  Tables" + "== " + ErrorTrapper(() => PrintLine(o.Tables)),
				"  TextColumns" + "== " + ErrorTrapper(() => PrintLine(o.TextColumns)),
				"  TextFrames" + "== " + ErrorTrapper(() => PrintLine(o.TextFrames)),
				"  TextStyleRanges" + "== " + ErrorTrapper(() => PrintLine(o.TextStyleRanges)),
				"  Texts" + "== " + ErrorTrapper(() => PrintLine(o.Texts)),
				"  Width" + "== " + ErrorTrapper(() => PrintLine(o.Width)),
				"  Words" + "== " + ErrorTrapper(() => PrintLine(o.Words))
			};
		}
	}
}
