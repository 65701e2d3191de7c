using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using Paratext.Data;
using PtxUtils;
using PublishingAssistant.DocumentNotes;
using PublishingAssistant.Extensions;
using PublishingAssistant.Headers;
using PublishingAssistant.Illustrations;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Documents
{
	/// <summary>
	/// One page of a document (BBPage, BBVPage, CNCPage, DGPage, SBPage): the frames the page
	/// holds (body columns, intro, header, footer, text variables, notes), its illustrations and
	/// gutter rules, and the page work all kinds share: running headers, gutter rules, notes
	/// taken from the book's notes file, illustrations placed from their fig fields, and the
	/// checks of a page.
	/// </summary>
	public abstract class PAPage
	{
		protected readonly PADocument paDocument;
		protected Page page;
		protected List<IDTextFrame> bodyFrames = new List<IDTextFrame>();
		protected IDTextFrame headerFrame;
		protected IDTextFrame footerFrame;
		protected IDTextFrame textVariableFrame;
		protected List<GraphicLine> gutterRules = new List<GraphicLine>();
		/// <summary>The placed graphics of the page's illustrations.</summary>
		protected List<object> images = new List<object>();
		/// <summary>The illustrations whose fig fields stand in the page's intro and body frames, by label.</summary>
		protected Dictionary<string, IllustrationInfo> figFields = new Dictionary<string, IllustrationInfo>();
		protected bool needToRecalculateGutterRule;
		/// <summary>The "Note Error" colour that marks a note frame that failed its checks.</summary>
		protected readonly InDesign.Color colorYellow;

		protected PAPage(PADocument parentDocument, Page pg)
		{
			paDocument = parentDocument;
			page = pg;
			colorYellow = (InDesign.Color)IDUtilities.ItemFromCollection_ErrorMasked(Document.Colors, "Note Error");
		}

		#region Properties
		public Page IDPage => page;
		public PADocument PADocument => paDocument;
		public InDesign.Document Document => paDocument.IDDoc;
		public PADocPreferences DocumentPreferences => paDocument.Preferences;
		public PADocPreferences DocPrefs => paDocument.Preferences;
		public Job Job => paDocument.Job;
		public AdjustmentProperties AdjustmentProps => paDocument.AdjustmentProps;
		public ScrText Project => paDocument.ScrText;
		protected BreakingChanges breakingChanges => paDocument.BreakingChanges;
		public IDTextFrame IntroFrame;
		public virtual List<IDTextFrame> BodyFrames => bodyFrames;
		/// <summary>The frame that holds the page's footnotes and cross references (none on pages without one).</summary>
		protected virtual IDTextFrame NoteFrame => null;
		#endregion

		#region Creation
		/// <summary>The page class of the document's kind for an InDesign page, or null when its frames fail the checks.</summary>
		public static PAPage GetNewPageClass(PADocument doc, Page pg, OperationOptions options)
		{
			switch (doc.PageType)
			{
				case PageTypeClass.Diglot: return DGPage.Create(doc, pg, options);
				case PageTypeClass.VerticalBible: return BBVPage.Create(doc, pg, options);
				case PageTypeClass.StudyBible: return SBPage.Create(doc, pg, false, false, options);
				case PageTypeClass.Concordance: return CNCPage.Create(doc, pg, options);
				default: return BBPage.Create(doc, pg, options);
			}
		}

		/// <summary>The same, but the page class is given even when its frames fail the checks, so that the page can be mended.</summary>
		public static PAPage SafeGetNewPageClass(PADocument doc, Page pg, OperationOptions options)
		{
			switch (doc.PageType)
			{
				case PageTypeClass.Diglot: return DGPage.SafeCreate(doc, pg, options);
				case PageTypeClass.VerticalBible: return BBVPage.SafeCreate(doc, pg, options);
				case PageTypeClass.StudyBible: return SBPage.SafeCreate(doc, pg, false, false, options);
				case PageTypeClass.Concordance: return CNCPage.SafeCreate(doc, pg, options);
				default: return BBPage.SafeCreate(doc, pg, options);
			}
		}

		/// <summary>
		/// Runs the page action on startPage and (unless OnePageOnly) on every page after it,
		/// with a progress bar when asked. pageClass, when given, is the page class of startPage.
		/// A failing page stops the run unless errors are logged; the result is true when every
		/// page succeeded.
		/// </summary>
		public static bool PerformPageFunction(Page startPage, PADocument doc, OperationOptions options, string englishActionName,
			string localizedActionName, bool withProgressBar, PAPage pageClass, Func<PAPage, Page, bool> action)
		{
			var thePage = startPage;
			var paPage = pageClass ?? GetNewPageClass(doc, startPage, options);
			CancelUtilities.ProgressCancel = false;
			if (withProgressBar)
				doc.ProgressFormSetMax(doc.IDDoc.Pages.IDLast().PageValue() - startPage.PageValue(),
					$"{doc.DocFileName}: {englishActionName}", $"{doc.DocFileName}: {localizedActionName}");
			if (options.OnePageOnly)
				return paPage != null && action(paPage, thePage);

			var overallSuccess = true;
			while (true)
			{
				CancelUtilities.CheckCancel();
				if (paPage == null || !action(paPage, thePage))
				{
					if (!options.ContinueAfterErrors)
						return false;
					overallSuccess = false;
				}
				if (thePage.Id == doc.IDDoc.Pages.IDLast().Id)
					return overallSuccess;
				thePage = doc.IDDoc.Pages.IDNext(thePage);
				paPage = GetNewPageClass(doc, thePage, options);
				IDUtilities.MySetActivePage(thePage);
				if (withProgressBar)
					doc.ProgressFormSetValue(thePage.PageValue() - startPage.PageValue());
			}
		}

		/// <summary>
		/// What all kinds of pages do once their frames are found: the illustrations placed on the
		/// page and its gutter rules are gathered. The page's own frames are checked by the kind.
		/// </summary>
		protected virtual bool InitFrames(OperationOptions options)
		{
			if (images.Count == 0)
				images = page.AllGraphics.IDToEnumerable().Where(g => figFieldLabel(g) != null).ToList();
			if (gutterRules.Count == 0)
				gutterRules = page.GraphicLines.IDToEnumerable().Where(line => line.Label == "gutter").ToList();
			return true;

			string figFieldLabel(object graphic) =>
				IDO.Label(graphic).StartsWith("fig", StringComparison.Ordinal) ? IDO.Label(graphic) : null;
		}
		#endregion

		#region What each kind of page does
		public abstract bool PlaceNotes(bool resetValidationStatus);
		public abstract void SetMaxNoteFrameHeight(IDTextFrame noteFrame = null);
		public abstract bool ValidateNotes(bool allowLastPageBodyOverflows, bool showStatus, OperationOptions options);
		public abstract bool ValidateColumnBalance(bool showStatus, OperationOptions options);
		public abstract bool ValidateHeaderFooter(out LocalizedString details, OperationOptions options);
		public abstract bool ValidateSpreadLocation(OperationOptions options);
		public abstract bool IntroFrameHasOverflowed();
		public abstract bool ImageCaptionOverflows();
		public abstract bool TableCellOverflows();
		protected abstract void PageHeaderFooterStrings(out string headerString, out string footerString, OperationOptions options);
		#endregion

		#region Headers and footers
		/// <summary>The texts of the page's running header and footer, outside, centre and inside.</summary>
		protected virtual HeaderFooterValues HeaderFooterStrings(OperationOptions options) =>
			paDocument.Gatherer.CalculateHeaderFooterValues(page, BodyFrames, IntroFrame, DocumentPreferences, options);

		/// <summary>Writes the running header and footer into their frames, in the styles of the page's side.</summary>
		public virtual void UpdateHeaderFooter(OperationOptions options)
		{
			var left = page.Side == idPageSideOptions.idLeftHand;
			PageHeaderFooterStrings(out var headerString, out var footerString, options);
			if (headerFrame != null)
				IDUtilities.MapAndPlaceHeaderFooter(Job, headerFrame, headerString, true, page, left ? "head LeftPg" : "head RightPg");
			if (footerFrame != null)
				IDUtilities.MapAndPlaceHeaderFooter(Job, footerFrame, footerString, false, page, left ? "foot LeftPg" : "foot RightPg");
		}

		/// <summary>Makes the empty frame of the running header ("headerRef") above the top margin of a page (Update Header writes the page's header in it).</summary>
		public static IDTextFrame CreateHeaderFrame(Page pg, InDesign.Document idDoc, PADocPreferences docPrefs, bool useTextVariables, string headerFileName = "")
		{
			var existing = IDUtilities.GetFrameByLabel("headerRef", pg, true);
			if (existing != null)
				return existing;
			var styleName = pg.Side == idPageSideOptions.idLeftHand ? "head LeftPg" : "head RightPg";
			IDUtilities.EnsureParagraphStyleExists(styleName, idDoc, "head");
			var height = UnitUtilities.ConvertUnits(idDoc.ParagraphStyles.IDItem("head").IDPointSize(), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
			var margins = pg.GetMarginBounds();
			var frame = NewFrame(pg, docPrefs, "headerRef", Geometry.Bounds.FromCoords(margins.Top - 2 * height, margins.Left, margins.Top - height, margins.Right));
			frame.ParentStory.Contents = "";
			frame.ParentStory.AppliedParagraphStyle = idDoc.ParagraphStyles.IDItem(styleName);
			return frame;
		}

		/// <summary>Makes the frame of the running footer ("footer") below the bottom margin of a page.</summary>
		public static IDTextFrame CreateFooterFrame(Page pg, InDesign.Document idDoc, PADocPreferences docPrefs, bool useTextVariables)
		{
			var existing = IDUtilities.GetFrameByLabel("footer", pg, true);
			if (existing != null)
				return existing;
			var styleName = pg.Side == idPageSideOptions.idLeftHand ? "foot LeftPg" : "foot RightPg";
			// The footer's style is based on the header's unless the stylesheet defines it (as BBVDocument's footer).
			IDUtilities.EnsureParagraphStyleExists("foot", idDoc, "head");
			IDUtilities.EnsureParagraphStyleExists(styleName, idDoc, "foot");
			var height = UnitUtilities.ConvertUnits(idDoc.ParagraphStyles.IDItem("foot").IDPointSize(), MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
			var margins = pg.GetMarginBounds();
			var frame = NewFrame(pg, docPrefs, "footer", Geometry.Bounds.FromCoords(margins.Bottom + height, margins.Left, margins.Bottom + 2 * height, margins.Right));
			frame.ParentStory.Contents = "";
			return frame;
		}

		/// <summary>Makes the (pasteboard) frame that holds the page's text variables ("textVariable").</summary>
		public IDTextFrame CreateTextVariableTextFrame(Page pg, InDesign.Document idDoc, PADocPreferences docPrefs, Job job, OperationOptions options)
		{
			var existing = IDUtilities.GetFrameByLabel("textVariable", pg, true);
			if (existing != null)
				return existing;
			var pageBounds = pg.GetBounds();
			return NewFrame(pg, docPrefs, "textVariable",
				Geometry.Bounds.FromCoords(pageBounds.Top, pageBounds.Right + 1, pageBounds.Top + 1, pageBounds.Right + 2));
		}

		private static IDTextFrame NewFrame(Page pg, PADocPreferences docPrefs, string label, Geometry.Bounds bounds)
		{
			var frame = pg.TextFrames.IDAdd();
			IDUtilities.SetStoryDirection(frame, docPrefs);
			frame.Label = label;
			frame.Bounds = bounds;
			return frame;
		}
		#endregion

		#region Gutter rules
		/// <summary>The rules ([top, x, bottom, x]) in the gutters of the body columns; the kinds add what lies across them.</summary>
		protected virtual List<double[]> CalculateGutterRules() =>
			DocumentPreferences.NumberOfColumns > 1 && DocumentPreferences.ColumnGutterRule
				? CalculateBasicGutterRules(BodyFrames.Max(f => f.IDGeometricBounds()[2]))
				: new List<double[]>();

		/// <summary>
		/// One rule in the middle of each gutter between neighbouring body columns, from the top
		/// of the columns (or top, when not below 0) down to bottom.
		/// </summary>
		protected List<double[]> CalculateBasicGutterRules(double bottom, double top = -1)
		{
			var columns = BodyFrames.Where(f => f != null).Select(f => f.IDGeometricBounds()).OrderBy(b => b[1]).ToList();
			var ruleTop = top >= 0 ? top : columns.Min(b => b[0]) + DocumentPreferences.ColumnGutterRuleTopOffset;
			var rules = new List<double[]>();
			for (var i = 0; i + 1 < columns.Count; i++)
			{
				var x = (columns[i][3] + columns[i + 1][1]) / 2;
				rules.Add(new[] { ruleTop, x, bottom, x });
			}
			return rules;
		}

		/// <summary>
		/// The rules between columns that stand one above the other (vertical text): [y, left, y,
		/// right] in the middle of each gap, across the width of the columns (or to right when
		/// not below 0).
		/// </summary>
		protected List<double[]> CalculateGutterRuleHorizontal(double right)
		{
			var columns = BodyFrames.Where(f => f != null).Select(f => f.IDGeometricBounds()).OrderBy(b => b[0]).ToList();
			var rules = new List<double[]>();
			for (var i = 0; i + 1 < columns.Count; i++)
			{
				var y = (columns[i][2] + columns[i + 1][0]) / 2;
				rules.Add(new[] { y, columns.Min(b => b[1]), y, right >= 0 ? right : columns.Max(b => b[3]) });
			}
			return rules;
		}

		/// <summary>
		/// Cuts the rules where an object (an intro frame, an illustration) and its text wrap lie
		/// across them: the part above ends at the object's top, the part below starts at its
		/// bottom (or is dropped when the object reaches the rules' bottom). A part no taller than
		/// one body line is dropped.
		/// </summary>
		protected void CalculateGutterRulesAroundObject(object obj, List<double[]> rules, double alignedGutterRuleBottom,
			Func<double, Tuple<double, double>> limitedAnchorBaselines)
		{
			var bounds = IDO.GeometricBounds(obj);
			var wrap = IDUtilities.MyTextWrapOffset(IDO.TextWrapPreferences(obj).TextWrapOffset);
			var objTop = bounds[0] - wrap[0];
			var objBottom = bounds[2] + wrap[2];
			foreach (var rule in rules.ToArray())
			{
				if (rule[1] < bounds[1] - wrap[1] || rule[1] > bounds[3] + wrap[3] || rule[2] <= objTop || rule[0] >= objBottom)
					continue;
				rules.Remove(rule);
				if (objTop - rule[0] > DocumentPreferences.BodyLeading)
					rules.Add(new[] { rule[0], rule[1], objTop, rule[3] });
				if (objBottom < alignedGutterRuleBottom && rule[2] - objBottom > DocumentPreferences.BodyLeading)
					rules.Add(new[] { objBottom, rule[1], rule[2], rule[3] });
			}
		}

		/// <summary>Draws the page's gutter rules again when they are out of date (or always).</summary>
		public virtual void AdjustGutterRule(bool alwaysAdjust = false)
		{
			if (!alwaysAdjust && !needToRecalculateGutterRule && gutterRules.Count > 0)
				return;
			DeleteGutterRules();
			foreach (var bounds in CalculateGutterRules())
			{
				var line = page.GraphicLines.Add();
				line.GeometricBounds = bounds;
				if (IDUtilities.ApplyObjectStyleToObject(Document, line, "GutterRule"))
				{
					Document.ObjectStyles.IDItem("GutterRule").StrokeColor = Document.Swatches["Black"];
					Document.ObjectStyles.IDItem("GutterRule").StrokeWeight = 0.5;
					Document.ObjectStyles.IDItem("GutterRule").EnableStroke = true;
				}
				line.Label = "gutter";
				line.SendToBack();
				gutterRules.Add(line);
			}
			needToRecalculateGutterRule = false;
		}

		/// <summary>The rule between the columns of a note frame; pages whose notes have columns draw it.</summary>
		public virtual void AdjustNoteGutterRule()
		{
		}

		protected void DeleteGutterRules()
		{
			foreach (var rule in gutterRules)
				rule.Delete();
			gutterRules.Clear();
		}

		/// <summary>True when the drawn gutter rules are the ones the page needs now; with update they are drawn again if not.</summary>
		public bool ValidateGutterRule(bool update, OperationOptions options)
		{
			var needed = CalculateGutterRules();
			var drawn = gutterRules.Select(r => r.IDGeometricBounds()).ToList();
			var same = needed.Count == drawn.Count &&
				needed.All(n => drawn.Any(d => n.Zip(d, (a, b) => Math.Abs(a - b) < 0.01).All(x => x)));
			if (!same && update)
				AdjustGutterRule(true);
			return same || update;
		}
		#endregion

		#region Notes
		/// <summary>The notes (of the given types: "f", "x") whose callers stand in the page's body frames, in text order.</summary>
		protected List<NoteInfo> GatherNotesOnPage(params string[] noteTypes)
		{
			var result = new List<NoteInfo>();
			foreach (var frame in BodyFrames.Where(f => f != null && f.IDContents().Length > 0))
			{
				WaitForPageToSettle();
				foreach (var item in frame.ExtractTextMetadata("HiddenNote", breakingChanges))
				{
					if (!Regex.IsMatch(item.Data, @"^[xf][0-9]{4}$"))
						throw new InvalidPADataException(string.Format("There is an invalid noteText on page {0} which says \"{1}\". You can either fix it in the story editor or create the document again.", page.Name, item.Data),
							string.Format(Localizer.Str("There is an invalid noteText on page {0} which says \"{1}\". You can either fix it in the story editor or create the document again."), page.Name, item.Data));
					var note = new NoteInfo
					{
						NoteType = item.Data.Substring(0, 1),
						NoteID = StringUtilities.Left(frame.ParentStory.Label, 5) + "_" + item.Data,
						NoteText = item
					};
					if ((note.NoteType == "f" && DocumentPreferences.TypesetFNotes) || (note.NoteType == "x" && DocumentPreferences.TypesetXRefs))
						result.Add(note);
				}
			}
			return result.Where(n => noteTypes.Contains(n.NoteType)).ToList();
		}

		/// <summary>The notes that stand in a note frame, by the ids of their hidden text.</summary>
		protected List<NoteInfo> GatherNoteIdsInNoteFrame(IDTextFrame noteFrame)
		{
			var result = new List<NoteInfo>();
			if (noteFrame == null)
				return result;
			foreach (var tm in noteFrame.ParentStory.ExtractTextMetadata("HiddenNote", breakingChanges))
			{
				if (tm.Data.Length < 7)
					throw new InvalidPADataException(
						string.Format("The note identifiers are corrupted in the frame named \"{0}\" on page \"{1}\". You could try placing notes again on this page or creating the document again.", noteFrame.Label, page.Name),
						string.Format(Localizer.Str("The note identifiers are corrupted in the frame named \"{0}\" on page \"{1}\". You could try placing notes again on this page or creating the document again."), noteFrame.Label, page.Name));
				result.Add(new NoteInfo { NoteID = tm.Data, NoteType = tm.Data.Substring(6, 1), NoteText = tm });
			}
			return result;
		}

		/// <summary>
		/// The notes of a book (its Import\docName_notes.txt, or ImportDiglot for the secondary
		/// column of a diglot), keyed docName_f0001: each line is "f0001|tagged text".
		/// </summary>
		protected Dictionary<string, string> GetExternalNotes(string docName, DGCols activeCol)
		{
			var directory = activeCol == DGCols.DGPrimary ? Job.ImportDirectory : Job.ImportDiglotDirectory;
			var path = Path.Combine(directory, docName + "_notes.txt");
			if (!File.Exists(path))
				return new Dictionary<string, string>();
			var lines = File.ReadAllText(path, Encoding.UTF8).Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
			return lines.NoteArrayToDictionary(docName);
		}

		/// <summary>
		/// Gives the notes on the page callers that count from the start of the page's caller
		/// sequence (ppFNoteCallerSequence / ppXRefCallerSequence, or the project's): the caller
		/// in the body text and the one at the start of the note text. False when the sequence is
		/// shorter than the notes.
		/// </summary>
		public bool RenumberNotes(string noteType, Dictionary<string, string> externalNotes, ScrText project, List<NoteInfo> notes,
			PADocPreferences docPrefs, string prefix = "")
		{
			var sequence = TaggedTextUtilities.GetDefaultCallerSequence(noteType, project).Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
			if (sequence.Length == 0)
				return true;
			for (var i = 0; i < notes.Count; i++)
			{
				var caller = prefix + sequence[i % sequence.Length];
				notes[i].Caller = caller;
				if (externalNotes != null && externalNotes.TryGetValue(notes[i].NoteID, out var line))
					externalNotes[notes[i].NoteID] = Regex.Replace(line, @"(<CharStyle:[fx]r>)[^<]*(<CharStyle:>)", "${1}" + caller + "${2}");
			}
			return true;
		}

		/// <summary>
		/// Writes the tagged text of the notes (their lines in the notes file, each marked with its
		/// hidden note id, the notes of their books read as needed) to a temporary file to place into a
		/// note frame; returns its path.
		/// </summary>
		protected string CreateNotePlaceFile(List<NoteInfo> notes, PADocPreferences docPrefs, DGCols activeCol, ref Dictionary<string, string> externalNotes)
		{
			var text = new StringBuilder("<UNICODE-WIN>\r\n<Version:6><FeatureSet:InDesign-Roman>\r\n");
			foreach (var note in notes)
			{
				// The notes of the note's book are read (once) when they are not at hand yet.
				if (externalNotes == null || !externalNotes.ContainsKey(note.NoteID))
					externalNotes = DictionaryUtilities.UnionDictionary(externalNotes, GetExternalNotes(note.NoteID.Substring(0, 5), activeCol));
				if (!externalNotes.TryGetValue(note.NoteID, out var line))
					continue;
				// The notes file keeps the tags of a note escaped; placed, they are tags again (as the _fnotes file)
				var body = Regex.Replace(line.Substring(line.IndexOf('|') + 1), @"\\([<>])", "$1");
				text.Append("<ParaStyle:" + note.NoteType + ">" +
					TaggedTextUtilities.FormatConditionalText("HiddenNote", "Note:" + note.NoteType + ":" + note.NoteID, breakingChanges, false) +
					body + "\r\n");
			}
			var path = Path.Combine(Path.GetTempPath(), "PANotes_" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(path, TaggedTextUtilities.CreateConditionalChecksums(text.ToString().TrimEnd('\r', '\n')), Encoding.Unicode);
			return path;
		}

		/// <summary>Saves the user's edits of the notes in the page's note frame back into the book's notes file.</summary>
		public void SaveNoteEdits()
		{
			var noteFrame = NoteFrame;
			if (noteFrame == null)
				return;
			var docName = paDocument.DocFileName;
			var notes = GetExternalNotes(docName, DGCols.DGPrimary);
			if (notes.Count == 0)
				return;
			foreach (var paragraph in noteFrame.ParentStory.Paragraphs.IDToEnumerable())
			{
				var id = paragraph.ExtractTextMetadata("HiddenNote", breakingChanges).FirstOrDefault()?.Data;
				if (id == null || !notes.ContainsKey(id))
					continue;
				// The note's text as the notes file keeps it: its character styles as escaped tags
				var none = Document.CharacterStyles.IDFirst().Name;
				var edited = string.Concat(paragraph.TextStyleRanges.IDToEnumerable().Select(r => r.IDAppliedCharacterStyle().Name == none ? r.IDContents().TrimEnd('\r')
					: @"\<CharStyle:" + r.IDAppliedCharacterStyle().Name + @"\>" + r.IDContents().TrimEnd('\r') + @"\<CharStyle:\>"));
				notes[id] = notes[id].Substring(0, notes[id].IndexOf('|') + 1) + edited;
			}
			File.WriteAllText(Path.Combine(Job.ImportDirectory, docName + "_notes.txt"),
				string.Join("\r\n", notes.Values) + "\r\n", Encoding.UTF8);
		}

		public virtual bool IsNoteFrame(IDTextFrame frame) => frame != null && NoteFrame != null && frame.Id == NoteFrame.Id;
		#endregion

		#region Illustrations
		/// <summary>The fig fields of the intro and body frames of the page, by label.</summary>
		protected Dictionary<string, IllustrationInfo> GatherFigFieldsInIntroAndBodyFrames()
		{
			var figs = new Dictionary<string, Illustration>();
			foreach (var frame in new[] { IntroFrame }.Concat(BodyFrames).Where(f => f != null))
				IllustrationUtilities.GatherFigFieldsInObject(frame, Job, breakingChanges, DocumentPreferences, figs);
			return figs.ToDictionary(f => f.Key, f => (IllustrationInfo)f.Value);
		}

		/// <summary>
		/// True when a graphic with that label is among the page's illustrations (those InitFrames
		/// has gathered so far, and those placed since), so that InitFrames finds a label twice.
		/// </summary>
		public bool ImageExistsOnPage(string label) => images.Any(g => IDO.Label(g) == label);

		/// <summary>The graphic with that label anywhere in the document, or null.</summary>
		public object ImageInDocument(string label) => Document.AllGraphics.IDToEnumerable().FirstOrDefault(g => IDO.Label(g) == label);

		/// <summary>
		/// Places the illustrations of the page's fig fields that are not placed yet (IllustrationUtilities.InsertIllustrationsOnPage,
		/// which also deals with one placed on another page). Gives the page an illustration was moved from (or null) and whether all went on.
		/// </summary>
		public virtual Tuple<Page, bool> InsertIllustrations(OperationOptions options)
		{
			figFields = GatherFigFieldsInIntroAndBodyFrames();
			needToRecalculateGutterRule = true;
			return IllustrationUtilities.InsertIllustrationsOnPage(figFields.ToDictionary(f => f.Key, f => (Illustration)f.Value), this, AddIllustration, options);
		}

		/// <summary>Places an illustration on the page: the image in a rectangle, its caption below it, both grouped (the text wraps around the group as its default object style says). True when it was placed.</summary>
		private bool AddIllustration(Illustration illustration, OperationOptions options)
		{
			var fig = (IllustrationInfo)illustration;
			object image = null;
			var rectangle = PlaceImage(fig, ref image, options);
			if (rectangle == null)
				return false;
			images.Add(image);
			var caption = fig.HasCaption ? PlaceCaption(fig, image, rectangle) : null;
			var group = caption == null ? null : page.Groups.IDAdd(rectangle, caption.GetBackingTextFrame());
			if (group != null)
			{
				group.Label = fig.FullLinkID;
				IDUtilities.ApplyObjectStyleToObject(Document, group, IDUtilities.IMAGE_GROUP_STYLE_NAME);
			}
			return true;
		}

		/// <summary>Places the image of an illustration in a new rectangle at the page's top margin, as wide as the illustration's size asks.</summary>
		protected virtual Rectangle PlaceImage(IllustrationInfo illustrationInfo, ref object image, OperationOptions options)
		{
			if (string.IsNullOrEmpty(illustrationInfo.FilePath) || !File.Exists(illustrationInfo.FilePath))
				return null;
			var rectangle = page.Rectangles.Add(Type.Missing, idLocationOptions.idUnknown, Type.Missing);
			var placed = new PARectangle(rectangle, breakingChanges).PlaceImage(illustrationInfo, "", null, DocumentPreferences.ImageToCaptionSpace, DocumentPreferences.RTL);
			image = placed.Image;
			IDO.SetLabel(image, illustrationInfo.FullLinkID);
			return rectangle;
		}

		/// <summary>The ImageCaption object style gives the caption paragraph style again, where it gives none.</summary>
		protected void EnsureImageCaptionParagraphStyle()
		{
			// PA-588. The paragraph style could have been deleted by the user.
			if (Document.ObjectStyles.IDItem("ImageCaption").AppliedParagraphStyle == null)
			{
				Document.ObjectStyles.IDItem("ImageCaption").AppliedParagraphStyle = Document.ParagraphStyles.IDItem("caption");
				Document.ObjectStyles.IDItem("ImageCaption").EnableParagraphStyle = true;
			}
		}

		/// <summary>
		/// Places an illustration's caption in a frame under its image, as wide as the image: its caption file in the
		/// caption paragraph style, the frame styled and fitted as the job shows or hides captions (IllustrationCaption).
		/// </summary>
		internal virtual IDTextFrame PlaceCaption(IllustrationInfo illustrationInfo, object image, Rectangle rectangle)
		{
			var caption = page.TextFrames.IDAdd();
			IDUtilities.SetStoryDirection(caption, DocumentPreferences);
			var rect = rectangle.GetBounds();
			caption.Bounds = Geometry.Bounds.FromCoords(rect.Bottom, rect.Left, rect.Bottom + DocumentPreferences.BodyLeading, rect.Right);
			EnsureImageCaptionParagraphStyle();
			new IllustrationCaption(caption).CreateAndPlaceCaptionFile(illustrationInfo, page, Document, Job, DocumentPreferences);
			caption.Label = illustrationInfo.FullLinkID;
			return caption;
		}

		/// <summary>
		/// Asks whether to move an illustration to the page where its fig field is (or, with
		/// errors logged, logs the problem and goes on). True when the user agrees.
		/// </summary>
		public bool AskUserAboutIllustration(string englishMessage, string localizedMessage, string heading, bool isWarning, object graphic,
			int targetPageOffset, int currentPageOffset, OperationOptions options)
		{
			if (options.LogErrors)
			{
				options.LogError(Document.Name, page, englishMessage, localizedMessage);
				return false;
			}
			IDUtilities.MySetActivePage(page);
			return UI.TestableMessageBox(englishMessage, localizedMessage, heading, MessageBoxButtons.YesNo,
				isWarning ? MessageBoxIcon.Warning : MessageBoxIcon.Question) == DialogResult.Yes;
		}

		/// <summary>
		/// Records the object styles and text wrap of an illustration's group and caption, then takes
		/// the object styles off the group and its items (their wrap then does not move the text while
		/// the frames are fitted); ApplyObjectStylesForIllustration gives them back.
		/// </summary>
		protected IllustrationObjectStyle RemoveObjectStylesFromIllustration(InDesign.Group group)
		{
			var noStyle = Document.ObjectStyles.IDFirst();
			var saved = new IllustrationObjectStyle
			{
				GroupStyleName = group.AppliedObjectStyle.Name,
				CaptionStyleName = group.TextFrames.IDFirst().AppliedObjectStyle.Name,
				TextWrapType = IDUtilities.MyGetTextWrapType(group),
				TextWrapOffset = group.TextWrapPreferences.IDTextWrapOffset()
			};
			if (saved.GroupStyleName != noStyle.Name)
			{
				IDUtilities.ApplyObjectStyleToObject(Document, group, noStyle);
				IDUtilities.MySetTextWrapType(group, "idNone");
			}
			foreach (var item in group.AllPageItems.IDToList())
			{
				if (item is InDesign.Rectangle rectangle)
					foreach (var graphic in rectangle.AllGraphics.IDToList())
						IDUtilities.ApplyObjectStyleToObject(Document, graphic, noStyle);
				IDUtilities.ApplyObjectStyleToObject(Document, item, noStyle);
			}
			return saved;
		}

		/// <summary>
		/// Gives an illustration's group what RemoveObjectStylesFromIllustration recorded (with none,
		/// the group keeps its own), and its image, rectangle and caption their object styles; a
		/// caption with no recorded style gets ImageEmptyCaption when empty, else keeps
		/// ImageHiddenCaption or gets ImageCaption.
		/// </summary>
		protected void ApplyObjectStylesForIllustration(InDesign.Group group, IllustrationObjectStyle style)
		{
			if (style != null)
			{
				IDUtilities.ApplyObjectStyleToObject(Document, group, style.GroupStyleName);
				IDUtilities.MySetTextWrapType(group, style.TextWrapType);
				// A next-column wrap takes one offset.
				if (group.TextWrapPreferences.TextWrapMode == idTextWrapModes.idNextColumnTextWrap)
					group.TextWrapPreferences.TextWrapOffset = style.TextWrapOffset.First();
				else
					group.TextWrapPreferences.TextWrapOffset = style.TextWrapOffset;
			}
			var captionFound = false;
			foreach (var item in group.AllPageItems.IDToList())
			{
				if (item is InDesign.Rectangle rectangle)
				{
					foreach (var graphic in rectangle.AllGraphics.IDToList())
						IDUtilities.ApplyObjectStyleToObject(Document, graphic, "Image");
					IDUtilities.ApplyObjectStyleToObject(Document, rectangle, "ImageRectangle");
				}
				else if (!captionFound && new IDTextFrame(item, true).IsValid)
				{
					var caption = new IDTextFrame(item);
					var captionText = caption.ParentStory.IDContents();
					var styleName = style?.CaptionStyleName ??
						(captionText.Length == 0 || captionText == "\u2007" ? "ImageEmptyCaption"
						: caption.AppliedObjectStyle.Name == "ImageHiddenCaption" ? "ImageHiddenCaption" : "ImageCaption");
					IDUtilities.ApplyObjectStyleToObject(Document, item, styleName);
					captionFound = true;
				}
			}
			IDUtilities.RemoveRectangleBottomOffset(group);
		}
		#endregion

		#region Checks
		/// <summary>True when some of the characters are not hidden (not all white space and conditional text).</summary>
		protected static bool TextIsVisible(Characters characters) =>
			characters.IDToEnumerable().Any(c => !string.IsNullOrWhiteSpace(c.IDContents()) && ((object[])c.AppliedConditions ?? new object[0]).Length == 0);

		/// <summary>True when a body frame's text overflows its frame.</summary>
		public bool Overflows() => BodyFrames.Any(f => f != null && f.Overflows);

		/// <summary>True when a body frame overflows with no frame to take the rest of its text.</summary>
		public virtual bool OverflowsWithoutNextLink() => BodyFrames.Any(f => f != null && f.Overflows && f.NextTextFrame == null);

		/// <summary>
		/// Checks that no body frame overflows where the text cannot go on (the last page's may
		/// when allowed); reports or logs the problem.
		/// </summary>
		protected bool ValidateOverflows(bool allowLastPageBodyOverflows, bool showStatus, OperationOptions options)
		{
			var lastPage = page.Id == Document.Pages.IDLast().Id;
			if (!OverflowsWithoutNextLink() || (lastPage && allowLastPageBodyOverflows))
				return true;
			var msg = string.Format("The text on page \"{0}\" does not fit in its frames.", page.Name);
			var details = string.Format(Localizer.Str("The text on page \"{0}\" does not fit in its frames."), page.Name);
			LogError(msg, details, Localizer.Str("Page Problem"), options);
			return false;
		}

		/// <summary>Checks that the notes in the note frame are the ones whose callers are on the page, in the same order (reported with showStatus).</summary>
		protected bool ValidateNotesLocal(bool showStatus, OperationOptions options)
		{
			var called = GatherNotesOnPage("f", "x").Select(n => n.NoteID.Substring(n.NoteID.IndexOf('_') + 1)).ToList();
			var placed = GatherNoteIdsInNoteFrame(NoteFrame).Select(n => n.NoteID.Substring(n.NoteID.IndexOf('_') + 1)).ToList();
			var matching = called.SequenceEqual(placed);
			if (matching || !showStatus)
				return matching;
			var msg = string.Format("The notes on page \"{0}\" do not match their callers. Place the notes again.", page.Name);
			var details = string.Format(Localizer.Str("The notes on page \"{0}\" do not match their callers. Place the notes again."), page.Name);
			LogError(msg, details, Localizer.Str("Note Problem"), options);
			return false;
		}

		/// <summary>Puts the paragraphs of the page's body frames back to their styles' settings (tracking, spacing), undoing adjustments; skip1StIfSpans leaves a first paragraph that spans columns or pages as it is.</summary>
		public void ResetPageParasToDefaults(bool skip1StIfSpans = false)
		{
			new PageParas(page, AdjustmentProps, false, DocumentPreferences, breakingChanges).ResetToDefaultValues(skip1StIfSpans);
			needToRecalculateGutterRule = true;
		}

		/// <summary>Lets InDesign finish composing the page before its text is measured.</summary>
		protected void WaitForPageToSettle()
		{
			foreach (var frame in BodyFrames.Where(f => f != null))
				frame.ParentStory.Recompose();
		}

		/// <summary>
		/// A problem on the page: logged when errors are logged (true: the caller goes on checking),
		/// else shown to the user on the page (false), as PADocument.LogError.
		/// </summary>
		public bool LogError(string englishMessage, string localizedMessage, string heading, OperationOptions options)
		{
			if (options.LogErrors)
			{
				options.LogError(Document.Name, page, englishMessage, localizedMessage);
				return true;
			}
			IDUtilities.MySetActivePage(page);
			UI.TestableMessageBox(englishMessage, localizedMessage, heading, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			return false;
		}
		#endregion
	}
}
