/*
 * Builds running header and footer text for pages from two kinds of data in the page's body text
 * frames. One is reference data: "HiddenChapter" text metadata giving chapter, verse and book. The
 * other is user data: text styled with the configured SFM codes. The public methods gather both,
 * reduce the hidden-chapter entries to a first and last reference, and pass them to
 * CustomStringInterpreter or its diglot counterpart. When a page has no reference of its own, the
 * code walks back through earlier pages. Static caches keep the last computed page's references so
 * the next page can reuse them; ResetCache invalidates those caches by page id.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using InDesign;
using NetLoc;
using PublishingAssistant.Utilities;
using PublishingAssistant.Documents;
using PublishingAssistant.NumberScripts;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Headers
{
	/// <summary>
	/// Holds one document and its BreakingChanges setting, but every cache field is static, so all
	/// instances share them. Results for a page can therefore depend on which page was processed
	/// just before it.
	/// </summary>
	public class HeaderFooterDataGatherer
	{
		private PADocument paDocument;
		private BreakingChanges breakingChanges;
		/// <summary>
		/// Id of the page whose references GetRefDataForPreviousPages last stored in the
		/// previousPage* fields; -1 means no page matches.
		/// </summary>
		private static int previousPageIdCache = -1;
		/// <summary>
		/// Id of the page that last had a reference interpreter built; its closing chapter, verse
		/// and book sit in the currentPage* fields.
		/// </summary>
		private static int currentPageIdCache = -1;
		/// <summary>
		/// Primary-text values for previousPageIdCache; the Secondary fields below hold the diglot
		/// second text. An empty-string book header marks a slot as unusable, but null does not.
		/// </summary>
		private static string previousPageChapterCache;
		private static string previousPageVerseCache;
		private static string previousPageBookHeaderCache;
		private static string previousPageSecondaryChapterCache;
		private static string previousPageSecondaryVerseCache;
		private static string previousPageSecondaryBookHeaderCache;

		/// <summary>
		/// Closing references of the page in currentPageIdCache. The single-text path writes only
		/// the primary fields; the diglot path writes both sets.
		/// </summary>
		private static string currentPageChapterCache;
		private static string currentPageVerseCache;
		private static string currentPageBookHeaderCache;
		private static string currentPageSecondaryChapterCache;
		private static string currentPageSecondaryVerseCache;
		private static string currentPageSecondaryBookHeaderCache;
		/// <summary>
		/// Lazily built map from paragraph style name to whether that style counts as reference
		/// text. Names resolved through their based-on chain are added as they are met, so the map
		/// grows across calls and documents.
		/// </summary>
		private static Dictionary<string, bool> referenceTextParagraphs;

		public HeaderFooterDataGatherer(PADocument paDocument, BreakingChanges breakingChanges)
		{
			this.paDocument = paDocument;
			this.breakingChanges = breakingChanges;
		}

		/// <summary>
		/// Each entry is "chapterData\pageIndex\pageName"; only the first and last entries are
		/// read. The chapter data must hold no backslash, or indexes 1 and 2 would pick up the
		/// wrong parts. An empty list sets every output to null, which callers read as "no
		/// reference on this page".
		/// </summary>
		protected static void GetRefDataFromHiddenChapters(List<string> hiddenChapters, out string firstChapter, out string lastChapter,
			out string firstVerse, out string lastVerse, out string firstBookHeader, out string lastBookHeader, int lastFrameSloppyPageIndex, PADocPreferences docPreferences)
		{
			if (hiddenChapters.Any())
			{
				var firstHiddenChapterArray = hiddenChapters.First().Split('\\');
				var firstHiddenChapter = new HiddenChapter(firstHiddenChapterArray[0], Utilities.ParseUtilities.ParseInteger(firstHiddenChapterArray[1]),
					firstHiddenChapterArray[2], docPreferences);

				// An entry from a page before the frames' page is a chapter carried over from
				// earlier, so the page opens at that chapter's last verse. For example, an entry
				// tagged page 4 with frames on page 5 uses PublishableLastVerse; one tagged page 5
				// uses PublishableFirstVerse.
				if (firstHiddenChapter.SloppyPageIndex < lastFrameSloppyPageIndex)
				{
					firstVerse = firstHiddenChapter.PublishableLastVerse;
				}
				else
				{
					firstVerse = firstHiddenChapter.PublishableFirstVerse;
				}

				firstChapter = firstHiddenChapter.PublishableChapter;
				firstBookHeader = firstHiddenChapter.Book;

				var lastHiddenChapterArray = hiddenChapters.Last().Split('\\');
				var lastHiddenChapter = new HiddenChapter(lastHiddenChapterArray[0], Utilities.ParseUtilities.ParseInteger(lastHiddenChapterArray[1]),
					lastHiddenChapterArray[2], docPreferences);
				lastVerse = lastHiddenChapter.PublishableLastVerse;
				lastChapter = lastHiddenChapter.PublishableChapter;
				lastBookHeader = lastHiddenChapter.Book;
				// An empty book on the last chapter falls back to the first chapter's book, so the
				// range never ends with a blank book.
				if (lastBookHeader == "")
					lastBookHeader = firstBookHeader;
			}
			else
			{
				firstChapter = null;
				lastChapter = null;
				firstVerse = null;
				lastVerse = null;
				firstBookHeader = null;
				lastBookHeader = null;
			}
		}
		/// <summary>
		/// Returns the whole header or footer string for one page of a single-text document, or ""
		/// when that header or footer is configured empty. References are computed only when shown;
		/// otherwise a null interpreter is passed. The RTL argument is true only when both
		/// RTLPageBinding and RTL are set.
		/// </summary>
		public String CalculateHeaderFooterDataForFrames(bool isHeader, Page page, List<IDTextFrame> frames, IDTextFrame introFrame, PADocPreferences docPreferences,
			OperationOptions options)
		{
			var userDataDict = GatherUserDataInFrames(frames, docPreferences.SFMCodes);

			if (isHeader)
			{
				if (docPreferences.HeaderEmpty(page.Side))
				{
					// There is no header.
					return "";
				}
			}
			else if (docPreferences.FooterEmpty)
			{
				// There is no footer.
				return "";
			}

			CustomReferenceInterpreter crefInterp = null;

			var isLeft = (page.Side == idPageSideOptions.idLeftHand);

			// Building the interpreter also updates the current-page cache, so pages that skip
			// this step leave the cache pointing at an earlier page.
			if (docPreferences.ShowingHeaderFooterReferences(isHeader, page.Side))
			{
				crefInterp = GetReferenceInterpreter(page, frames, introFrame, docPreferences, options);
			}

			string headerFooter = CustomStringInterpreter.HeaderFooter(userDataDict, docPreferences,
				isHeader, isLeft, (docPreferences.RTLPageBinding && docPreferences.RTL),
				crefInterp, page.Name);

			return (headerFooter);
		}

		/// <summary>
		/// Turns the frames' hidden chapters into a reference interpreter. When the frames give no
		/// first verse, the book header comes from one of three places. A book not selected as
		/// scripture keeps its own BookId. A page with an intro frame uses the book code in that
		/// frame's hidden fields. Any other page inherits from previous pages. First and last are
		/// then made equal, so the page shows a single reference.
		/// </summary>
		private CustomReferenceInterpreter GetReferenceInterpreter(Page page, List<IDTextFrame> frames, IDTextFrame introFrame, PADocPreferences docPreferences, OperationOptions options)
		{
			var isLeft = (page.Side == idPageSideOptions.idLeftHand);

			GetRefDataForFrames(frames, (docPreferences.HeaderReferenceHandling == HeaderContentsEnum.PartialVerseYes),
				out var firstChapter, out var lastChapter,
				out var firstVerse, out var lastVerse,
				out var firstBookHeader, out var lastBookHeader, docPreferences);

			if (string.IsNullOrEmpty(firstVerse))
			{
				if (!SIL.Scripture.Canon.ScriptureBooks.IsSelected(SIL.Scripture.Canon.BookIdToNumber(docPreferences.BookId, true)))
				{
					// BookID "Non-Scripture Canons"
					if (firstBookHeader == null)
					{
						firstBookHeader = docPreferences.BookId;
					}
				}
				else if (introFrame != null)
				{
					firstBookHeader = GetIdDataForFrame(introFrame);
					if (firstBookHeader == null)
					{
						// With an intro frame but no readable id field, there is no book header to
						// show, so the page cannot be processed.
						throw new InvalidPADataException("It is not possible to determine the Paratext book code for this document. You could look for deleted conditional text in the introduction or just create the document again.",
							Localizer.Str("It is not possible to determine the Paratext book code for this document. You could look for deleted conditional text in the introduction or just create the document again."));
					}
				}
				else
				{
					// cacheIt is true so the result found for the previous page is stored for the
					// following pages.
					GetRefDataForPreviousPages(page, ref firstChapter, ref firstVerse, ref firstBookHeader, "hiddenChapter", docPreferences.BookId, docPreferences, options, true);
				}

				lastChapter = firstChapter;
				lastVerse = firstVerse;
				lastBookHeader = firstBookHeader;
			}

			var refInterpr = new CustomReferenceInterpreter(firstBookHeader, lastBookHeader, firstChapter, lastChapter, firstVerse, lastVerse, docPreferences, isLeft);

			// Cache some info for next header
			currentPageIdCache = page.Id;
			currentPageVerseCache = lastVerse;
			currentPageChapterCache = lastChapter;
			currentPageBookHeaderCache = lastBookHeader;

			return refInterpr;
		}

		/// <summary>
		/// Returns each of the six positions as a separate string. The result is empty only when
		/// both header and footer are configured empty. Unlike CalculateHeaderFooterDataForFrames,
		/// it always builds the reference interpreter, which also refreshes the page cache.
		/// </summary>
		public HeaderFooterValues CalculateHeaderFooterValues(Page page, List<IDTextFrame> frames, IDTextFrame introFrame, PADocPreferences docPreferences,
			OperationOptions options)
		{
			var userDataDict = GatherUserDataInFrames(frames, docPreferences.SFMCodes);

			if (docPreferences.HeaderEmpty(page.Side) && docPreferences.FooterEmpty)
			{
				// There's no header or footer.
				return new HeaderFooterValues();
			}

			var refInterpr = GetReferenceInterpreter(page, frames, introFrame, docPreferences, options);
			var hfValues = new HeaderFooterValues();
			// Header positions use the left-page or right-page code sets and pass the matching
			// side flag to Interpret.
			if (page.Side == idPageSideOptions.idLeftHand)
			{
				hfValues.HeaderOutside = CustomStringInterpreter.Interpret(userDataDict, docPreferences, true,
					docPreferences.HeaderOutsideLP.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);
				hfValues.HeaderCenter = CustomStringInterpreter.Interpret(userDataDict, docPreferences, true,
					docPreferences.HeaderCenterLP.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);
				hfValues.HeaderInside = CustomStringInterpreter.Interpret(userDataDict, docPreferences, true,
					docPreferences.HeaderInsideLP.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);
			}
			else
			{
				hfValues.HeaderOutside = CustomStringInterpreter.Interpret(userDataDict, docPreferences, false,
					docPreferences.HeaderOutsideRP.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);
				hfValues.HeaderCenter = CustomStringInterpreter.Interpret(userDataDict, docPreferences, false,
					docPreferences.HeaderCenterRP.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);
				hfValues.HeaderInside = CustomStringInterpreter.Interpret(userDataDict, docPreferences, false,
					docPreferences.HeaderInsideRP.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);
			}

			// Footer positions use one code set for both sides and always pass true as the side
			// flag. Each call gets a fresh CustomScriptData.
			hfValues.FooterOutside = CustomStringInterpreter.Interpret(userDataDict, docPreferences, true,
				docPreferences.FooterOutside.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);
			hfValues.FooterCenter = CustomStringInterpreter.Interpret(userDataDict, docPreferences, true,
				docPreferences.FooterCenter.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);
			hfValues.FooterInside = CustomStringInterpreter.Interpret(userDataDict, docPreferences, true,
				docPreferences.FooterInside.GetCodes(), refInterpr, page.Name, new CustomScriptData(docPreferences), true);

			return (hfValues);
		}


		/// <summary>
		/// Diglot version. Each text gets its own reference interpreter and user data, and both are
		/// combined by CustomStringInterpreterDiglot. Emptiness is checked against the primary
		/// preferences. Whether references and user data are shown, and the partial-verse setting,
		/// come from this document's preferences. When a part is not shown, its interpreters stay
		/// null and its dictionaries stay empty.
		/// </summary>
		public String CalculateHeaderFooterDataForDiglotFrames(bool isHeader, Page page, List<IDTextFrame> primaryFrames, PADocPreferences primaryDocPreferences,
			List<IDTextFrame> secondaryFrames, PADocPreferences secondaryDocPreferences,
			bool isRTL, OperationOptions options)
		{
			var primaryUserDataDict = new Dictionary<string, List<string>>();
			var secondaryUserDataDict = new Dictionary<string, List<string>>();
			if (isHeader)
			{
				if (primaryDocPreferences.HeaderEmpty(page.Side))
				{
					// There is no header.
					return "";
				}
			}
			else if (primaryDocPreferences.FooterEmpty)
			{
				// There is no footer.
				return "";
			}

			var isLeft = (page.Side == idPageSideOptions.idLeftHand);

			CustomReferenceInterpreter primaryCRefInterp = null;
			CustomReferenceInterpreter secondaryCRefInterp = null;

			if (paDocument.Preferences.ShowingHeaderFooterReferences(isHeader, page.Side))
			{
				// First the primary document.
				GetRefDataForFrames(primaryFrames, (paDocument.Preferences.HeaderReferenceHandling == HeaderContentsEnum.PartialVerseYes),
					out var primaryFirstChapter, out var primaryLastChapter,
					out var primaryFirstVerse, out var primaryLastVerse,
					out var primaryFirstBookHeader, out var primaryLastBookHeader, primaryDocPreferences);

				// Unlike the single-text path, the previous-page fallback runs only when both
				// verse and chapter are empty.
				if (string.IsNullOrEmpty(primaryFirstVerse) && string.IsNullOrEmpty(primaryFirstChapter))
				{
					GetRefDataForPreviousPages(page, ref primaryFirstChapter, ref primaryFirstVerse, ref primaryFirstBookHeader, "hiddenChapter", primaryDocPreferences.BookId, primaryDocPreferences, options, true);
					primaryLastChapter = primaryFirstChapter;
					primaryLastVerse = primaryFirstVerse;
					primaryLastBookHeader = primaryFirstBookHeader;

				}

				primaryCRefInterp = new CustomReferenceInterpreter(primaryFirstBookHeader, primaryLastBookHeader, primaryFirstChapter, primaryLastChapter, primaryFirstVerse, primaryLastVerse, primaryDocPreferences, isLeft);

				// Then the secondary document.
				GetRefDataForFrames(secondaryFrames, (paDocument.Preferences.HeaderReferenceHandling == HeaderContentsEnum.PartialVerseYes),
					out var secondaryFirstChapter, out var secondaryLastChapter,
					out var secondaryFirstVerse, out var secondaryLastVerse,
					out var secondaryFirstBookHeader, out var secondaryLastBookHeader, secondaryDocPreferences);

				if (string.IsNullOrEmpty(secondaryFirstVerse) && string.IsNullOrEmpty(secondaryFirstChapter))
				{
					// The "_Diglot" style name makes GetRefDataForPreviousPages read and write the
					// secondary cache slots instead of the primary ones.
					GetRefDataForPreviousPages(page, ref secondaryFirstChapter, ref secondaryFirstVerse, ref secondaryFirstBookHeader, "hiddenChapter_Diglot",
						secondaryDocPreferences.BookId, secondaryDocPreferences, options, true);
					secondaryLastChapter = secondaryFirstChapter;
					secondaryLastVerse = secondaryFirstVerse;
					secondaryLastBookHeader = secondaryFirstBookHeader;
				}

				secondaryCRefInterp = new CustomReferenceInterpreter(secondaryFirstBookHeader, secondaryLastBookHeader,
					secondaryFirstChapter, secondaryLastChapter,
					secondaryFirstVerse, secondaryLastVerse, secondaryDocPreferences, isLeft);
				// Cache some info for next header

				currentPageIdCache = page.Id;
				// Both texts' closing references are stored under the same page id for the next
				// page.
				currentPageVerseCache = primaryLastVerse;
				currentPageChapterCache = primaryLastChapter;
				currentPageBookHeaderCache = primaryLastBookHeader;

				currentPageSecondaryVerseCache = secondaryLastVerse;
				currentPageSecondaryChapterCache = secondaryLastChapter;
				currentPageSecondaryBookHeaderCache = secondaryLastBookHeader;

			}

			// User data is collected here only when shown, after the references.
			if (paDocument.Preferences.ShowingHeaderFooterUserData(isHeader, page.Side))
			{
				var sfms = paDocument.Preferences.SFMCodes;
				primaryUserDataDict = GatherUserDataInFrames(primaryFrames, sfms);
				secondaryUserDataDict = GatherUserDataInFrames(secondaryFrames, sfms);
			}

			string headerFooter = CustomStringInterpreterDiglot.HeaderFooter(primaryUserDataDict, secondaryUserDataDict, primaryDocPreferences, secondaryDocPreferences,
				isHeader, isLeft, isRTL, primaryCRefInterp, secondaryCRefInterp, page.Name);

			return (headerFooter);
		}

		/// <summary>
		/// Delegates to the interpreter using this document's preferences.
		/// </summary>
		public string CalculateCenteredPageNumberForFrames(string pageNumber)
		{
			return (CustomStringInterpreter.CenteredPageNumber(paDocument.Preferences, pageNumber));
		}

		/// <summary>
		/// Static because everything it needs comes in as arguments; both texts' preferences and
		/// the page side are passed to the diglot interpreter.
		/// </summary>
		public static string CalculateCenteredPageNumberForDiglotFrames(PADocPreferences primaryDocPreferences, PADocPreferences secondaryDocPreferences, string pageNumber, bool isLeft)
		{
			return (CustomStringInterpreterDiglot.CenteredPageNumber(primaryDocPreferences, secondaryDocPreferences, pageNumber, isLeft));
		}


		/// <summary>
		/// An empty frame list gives all-null outputs. Otherwise, entries from every frame are
		/// collected in order. The first frame's page index is the point that decides whether the
		/// first entry was carried over from an earlier page.
		/// </summary>
		private void GetRefDataForFrames(List<IDTextFrame> frames, bool getPartialFirstVers, out string firstChapter, out string lastChapter,
			out string firstVerse, out string lastVerse, out string firstBookHeader, out string lastBookHeader, PADocPreferences docPreferences)
		{
			if (frames.Count == 0)
			{
				// Treat as though data is on this page.
				GetRefDataFromHiddenChapters(new List<string>(), out firstChapter, out lastChapter,
					out firstVerse, out lastVerse, out firstBookHeader, out lastBookHeader, -1, paDocument.Preferences);
				return;
			}

			GatherHiddenChaptersInFrames(frames, out var hiddenChapters, getPartialFirstVers, docPreferences);

			GetRefDataFromHiddenChapters(hiddenChapters, out firstChapter, out lastChapter,
				out firstVerse, out lastVerse, out firstBookHeader, out lastBookHeader, frames[0].MyParentPage().SloppyPageIndex(), docPreferences);
		}

		/// <summary>
		/// Searches the intro story's paragraphs for a HiddenField whose contents contain
		/// "Field:id:", and returns the first three characters of its trimmed data. Data shorter
		/// than three characters is skipped. The counter limits the search: from 5 it covers the
		/// first six paragraphs. A paragraph styled "mt space before" resets it to 2, so that
		/// paragraph and the next two are searched (2, 1, 0). The loop then keeps going without
		/// checking, and returns null if nothing matched.
		/// </summary>
		private string GetIdDataForFrame(IDTextFrame introFrame)
		{
			var numParasWithoutId = 5;
			foreach (var p in introFrame.ParentStory.Paragraphs.IDToEnumerable())
			{
				if (p.IDAppliedParagraphStyle().Name == "mt space before")
				{
					numParasWithoutId = 2;
				}

				if (numParasWithoutId >= 0)
				{
					var textMetadata = TextMetadataUtilities.ExtractTextMetadata(p, "HiddenField", breakingChanges);
					foreach (var md in textMetadata)
					{
						if (md.FullContents.Contains("Field:id:"))
						{
							var id = md.Data.Trim();
							if (id.Length >= 3)
							{
								return id.Substring(0, 3);
							}
						}
					}

					--numParasWithoutId;
				}
			}

			return null;
		}
		/// <summary>
		/// Finds the reference in effect at the end of the page before idPage. The first page
		/// yields null chapter and verse with defaultHeader as the book. Next the current-page
		/// cache is tried, then the previous-page cache, choosing primary or secondary slots by the
		/// style name. Failing both, the previous page's body frames are scanned, recursing further
		/// back until one has a hidden chapter. Only the outermost call, with cacheIt true, stores
		/// the result.
		/// </summary>
		private void GetRefDataForPreviousPages(Page idPage, ref string firstChapter, ref string firstVerse, ref string firstBookHeader, string hiddenChapStyleName,
			string defaultHeader, PADocPreferences docPreferences,
			OperationOptions options, bool cacheIt)
		{
			var isDiglot = hiddenChapStyleName.Contains("_Diglot");
			if (idPage.Id == paDocument.IDDoc.Pages.IDFirst().Id)
			{
				// This is the first page in the document! We can't get the header/footer data
				// from anywhere apart from the current page... whatever that is.
				firstChapter = null;
				firstVerse = null;
				firstBookHeader = defaultHeader;
				return;
			}

			var prevPage = paDocument.IDDoc.Pages.IDPrevious(idPage);

			// Use cached data if possible, rather than having to constantly
			// hit the database.
			if (prevPage.Id == currentPageIdCache)
			{
				if (isDiglot)
				{
					// The empty-string check rejects a slot cleared when the other text's cache
					// moved to a different page; a null header still counts as a hit.
					if (currentPageSecondaryBookHeaderCache != "")
					{
						firstChapter = currentPageSecondaryChapterCache;
						firstVerse = currentPageSecondaryVerseCache;
						firstBookHeader = currentPageSecondaryBookHeaderCache;
						return;
					}
				}
				else
				{
					if (currentPageBookHeaderCache != "")
					{
						firstChapter = currentPageChapterCache;
						firstVerse = currentPageVerseCache;
						firstBookHeader = currentPageBookHeaderCache;
						return;
					}
				}
			}
			// Use cached data if possible.
			if (prevPage.Id == previousPageIdCache)
			{
				if (isDiglot)
				{
					if (previousPageSecondaryBookHeaderCache != "")
					{
						firstChapter = previousPageSecondaryChapterCache;
						firstVerse = previousPageSecondaryVerseCache;
						firstBookHeader = previousPageSecondaryBookHeaderCache;
						return;
					}
				}
				else
				{
					if (previousPageBookHeaderCache != "")
					{
						firstChapter = previousPageChapterCache;
						firstVerse = previousPageVerseCache;
						firstBookHeader = previousPageBookHeaderCache;
						return;
					}
				}
			}
			// Previous cache information no use. We have to do a frame search.
			// Get all hidden chapter information up to the current frame,
			// looking for the last chapter, verse & book header. So, basically, we progressively
			// work up towards the current frame.
			var paPrevPage = PAPage.GetNewPageClass(paDocument, prevPage, options);

			GatherHiddenChaptersInFrames(paPrevPage.BodyFrames, out var hiddenChapters, false, docPreferences);
			if (hiddenChapters.Any())
			{
				// There's some more data on this page. Hurrah!
				var hiddenChapInfo = hiddenChapters.Last().Split('\\');
				// Only the chapter-data part of the entry is used; the page index and name come
				// from prevPage.
				var hiddenChap = new HiddenChapter(hiddenChapInfo[0], prevPage.SloppyPageIndex(), prevPage.Name, docPreferences);
				firstChapter = hiddenChap.PublishableChapter;
				firstVerse = hiddenChap.PublishableLastVerse;
				firstBookHeader = hiddenChap.Book;
			}
			else
			{
				// Recurse...
				GetRefDataForPreviousPages(prevPage, ref firstChapter, ref firstVerse, ref firstBookHeader, hiddenChapStyleName, defaultHeader, docPreferences, options,
					false);
			}
			if (cacheIt)
			{
				if (isDiglot)
				{
					// When the cache moves to a new page, the other text's slot is cleared to ""
					// so its stale values are not served for this page.
					if (prevPage.Id != previousPageIdCache)
					{
						previousPageIdCache = prevPage.Id;
						previousPageBookHeaderCache = "";
					}

					previousPageSecondaryChapterCache = firstChapter;
					previousPageSecondaryVerseCache = firstVerse;
					previousPageSecondaryBookHeaderCache = firstBookHeader;
				}
				else
				{
					if (prevPage.Id != previousPageIdCache)
					{
						previousPageIdCache = prevPage.Id;
						previousPageSecondaryBookHeaderCache = "";
					}

					previousPageChapterCache = firstChapter;
					previousPageVerseCache = firstVerse;
					previousPageBookHeaderCache = firstBookHeader;
				}
			}
		}

		/// <summary>
		/// Only the first frame may look back for a partial first verse; later frames in the list
		/// just report their own hidden chapters.
		/// </summary>
		private void GatherHiddenChaptersInFrames(List<IDTextFrame> frames, out List<string> hiddenChapters, bool getPartialFirstVers,
			PADocPreferences docPreferences)
		{
			hiddenChapters = new List<string>();
			for (int i = 0; i < frames.Count; i++)
			{
				GatherHiddenChaptersInFrame(hiddenChapters, frames[i], (i == 0) && getPartialFirstVers, docPreferences);
			}
		}

		/// <summary>
		/// Fills a list with the hidden chapter data appearing in the text frame tf
		/// </summary>
		/// <param name="hiddenChapters">Receives one entry per hidden chapter, made of the chapter data,
		/// the page index and the page name separated by backslashes.</param>
		/// <param name="tf"></param>
		public void GatherHiddenChaptersInFrame(List<string> hiddenChapters, IDTextFrame tf, bool getPartialFirstVerse,
			PADocPreferences docPreferences)
		{
			// An empty frame adds nothing; a frame not on a page throws. In partial-verse mode,
			// entries carried over from earlier text are added before the frame's own entries, so
			// the carried-over chapter becomes the list's first entry.
			if (tf.IDContents().Length == 0) return;

			var pg = tf.MyParentPage();
			if (pg == null)
			{
				var message = $"A frame named \"{tf.Name}\" is not on any page.";
				var message_loc = string.Format(Localizer.Str("A frame named \"{0}\" is not on any page."), tf.Name);
				throw new InvalidPADataException(message, message_loc);
			}

			List<TextMetadata> textMetadata = TextMetadataUtilities.ExtractTextMetadata(tf, "HiddenChapter", breakingChanges);

			// Stops us getting to info beyond the first LF
			var firstLineIndex = -1;
			// Stays -1 when the frame has no hidden chapter, so no line matches it and the scan
			// below runs until reference text or the last line.
			if (textMetadata.Any())
			{
				// Index is 1-based in COM.
				firstLineIndex = textMetadata.First().StartOffset.Lines.IDFirst().Index;
			}

			if (getPartialFirstVerse)
			{
				var firstP = tf.Paragraphs.IDFirst();
				var foundPartialFirstVerse = false;

				// Scans forward to the first line that either holds the frame's first hidden
				// chapter or is non-blank reference text. That line shows whether the frame opens
				// mid-verse.
				var line = tf.Lines.IDFirst();
				while (line != null)
				{
					if (line.Index != firstLineIndex)
					{
						var thisLineContents = line.IDContents();

						if (!string.IsNullOrWhiteSpace(thisLineContents) && ParagraphIsReferenceText(line.Paragraphs.IDFirst()))
						{
							break;
						}
					}
					else
					{
						break;
					}
					// Reaching the last line without a match leaves line null, meaning no partial
					// verse was found and the threaded-frame search below runs.
					if (line.Index == tf.Lines.IDLast().Index)
					{
						line = null;
					}
					else
					{
						line = tf.Lines.IDNext(line);
					}
				}

				if (line == null)
				{
					// No partial verse.
					foundPartialFirstVerse = false;
				}
				else if (InDesignLineStartsWithRef(line))
				{
					// A line that starts with a verse or chapter style opens a fresh reference, so
					// nothing is carried over.
					foundPartialFirstVerse = true;
				}
				else if ((firstP.Lines.IDFirst().MyParentPage() == null)
					|| (line.MyParentPage().Id != firstP.Lines.IDFirst().MyParentPage().Id))
				{
					// Look back for a possible partial chapter on the previous page.
					var textMetadataF = TextMetadataUtilities.ExtractTextMetadata(firstP, "HiddenChapter", breakingChanges);

					// The first paragraph starts on another page (or its first line has no page).
					// Its hidden chapters that fall on the previous page are taken as the chapter
					// carried into this frame.
					var prevPage = paDocument.IDDoc.Pages.IDPrevious(tf.MyParentPage());
					var prevPageNumber = prevPage.SloppyPageIndex();
					var prevPageName = prevPage.Name;

					// Walks backward so the last hidden chapter on the previous page is the one
					// added.
					for (var index = textMetadataF.Count - 1; index >= 0; --index)
					{
						var tm = textMetadataF[index];

						if (tm.StartOffset.InOverflow())
						{
							// Ignore hidden fields in overflow - they are 'lost'.
						}
						else
						{
							var logicalPage = tm.StartOffset.MyParentPage();

							if (logicalPage == null)
							{
								throw new InvalidPADataException($"The conditional text \"{tm.Contents}\" does not appear to be on a page.",
									string.Format(Localizer.Str("The conditional text \"{0}\" does not appear to be on a page."), tm.Contents));
							}

							if (logicalPage.SloppyPageIndex() == prevPageNumber)
							{
								var data = (textMetadataF[index].Data) + "\\" + prevPageNumber + "\\" + prevPageName;
								hiddenChapters.Add(data);
								foundPartialFirstVerse = true;
								break;
							}
						}
					}
				}

				if (!foundPartialFirstVerse)
				{
					// Otherwise the frame follows its thread backward and takes the last hidden
					// chapter of the nearest earlier frame that has one, tagged with that frame's
					// page. If no earlier frame has one, nothing is added.
					var currentFrame = tf;

					while (currentFrame.PreviousTextFrame != null)
					{
						currentFrame = currentFrame.IDPreviousTextFrame();
						var previousTextMetadata = TextMetadataUtilities.ExtractTextMetadata(currentFrame, "HiddenChapter", breakingChanges);
						if (previousTextMetadata.Count > 0)
						{
							var pageFrameIsOn = currentFrame.MyParentPage();
							var data = previousTextMetadata.Last().Data + "\\" + pageFrameIsOn.SloppyPageIndex() + "\\" + pageFrameIsOn.Name;
							hiddenChapters.Add(data);
							break;
						}
					}
				}
			}

			// Now just search for all the hidden chapters on the page.
			if (textMetadata.Count > 0)
			{
				// Each entry is tagged with this frame's page index and name, giving the three
				// backslash-separated parts that GetRefDataFromHiddenChapters splits.
				for (var i = 0; i < textMetadata.Count; ++i)
				{
					var data = textMetadata[i].Data + "\\" + pg.SloppyPageIndex() + "\\" + pg.Name;
					hiddenChapters.Add(data);
				}
			}
		}

		/// <summary>
		/// Takes the character style of the first style range with non-whitespace text and walks
		/// its based-on chain. The result is true when any name, with a trailing "_Diglot" removed,
		/// is one of the five reference styles. For example, a range styled "cnum_Diglot" reduces
		/// to "cnum" and returns true. Ranges are read from 1 to Count.
		/// </summary>
		public static bool InDesignLineStartsWithRef(Line o)
		{
			// Check for the "cnum" character style that identifies a \c marker
			// Or look up the 'based on' hierarchy for the char style if we don't find it straight away...
			CharacterStyle charStyle = null;
			for (int i = 1; i <= o.TextStyleRanges.Count; ++i)
			{
				if (!string.IsNullOrWhiteSpace(o.TextStyleRanges.IDItem(i).IDContents()))
				{
					charStyle = o.TextStyleRanges.IDItem(i).IDAppliedCharacterStyle();
					break;
				}
			}

			while (charStyle != null)
			{
				var charStyleName = StringUtilities.EnsureNotEndsWith(charStyle.Name.ToString(), "_Diglot", StringComparison.Ordinal);
				if (charStyleName == "v"
					|| charStyleName == "v1"
					|| charStyleName == "cnum"
					|| charStyleName == "hiddenChapter"
					|| charStyleName == "InlineChapter")
				{
					return true;
				}

				charStyle = charStyle.IDBasedOn();
			}
			return false;
		}

		public static bool ParagraphIsReferenceText(Paragraph p)
		{
			return ParagraphStyleIsReferenceText(p.IDAppliedParagraphStyle());
		}

		/// <summary>
		/// Names starting with "i" in any case, or with "[", are never reference text. Other names
		/// are looked up in the map. Unknown ones inherit the answer of their based-on style, found
		/// recursively and then memoized. A chain that ends without reaching a known name throws.
		/// For example, a style based on "default" stores and returns true.
		/// </summary>
		private static bool ParagraphStyleIsReferenceText(ParagraphStyle ps)
		{
			var paraName = ps.Name;

			// No introduction or new page before paragraphs, please.
			if (paraName.StartsWith("i", StringComparison.OrdinalIgnoreCase) || paraName.StartsWith("[", StringComparison.Ordinal))
			{
				return false;
			}

			// Only "default" is reference text among the seeded styles; the rest, and every style
			// based on them, are not.
			if (referenceTextParagraphs == null)
			{
				referenceTextParagraphs = new Dictionary<string, bool>();
				AddReferenceTextParagraph("default", true);
				AddReferenceTextParagraph("defaultNotes", false);
				AddReferenceTextParagraph("defaultHeadings", false);
				AddReferenceTextParagraph("enableColTopExtraSpace", false);
				// Include the GPT group which doesn't start with "i".
				AddReferenceTextParagraph("cl", false);
				AddReferenceTextParagraph("mr", false);
				AddReferenceTextParagraph("mt3", false);
				AddReferenceTextParagraph("toc1", false);
				// Include the 'hidden' style.
				AddReferenceTextParagraph("hidden", false);
			}

			if (referenceTextParagraphs.ContainsKey(paraName))
			{
				return referenceTextParagraphs[paraName];
			}
			else
			{
				var basedOnPS = ps.IDBasedOn();

				if (basedOnPS == null)
				{
					throw new InvalidPADataException($"The paragraph style \"{ps.Name}\" needs to be based on a standard PA style.",
						string.Format(Localizer.Str("The paragraph style \"{0}\" needs to be based on a standard PA style."), ps.Name));
				}

				var isColTop = ParagraphStyleIsReferenceText(basedOnPS);
				referenceTextParagraphs.Add(paraName, isColTop);
				return isColTop;
			}
		}

		/// <summary>
		/// Adds both the plain and "_Diglot" names; adding the same name twice would make
		/// Dictionary.Add throw.
		/// </summary>
		private static void AddReferenceTextParagraph(string paragraphName, bool isReference)
		{
			referenceTextParagraphs.Add(paragraphName, isReference);
			referenceTextParagraphs.Add(paragraphName + "_Diglot", isReference);
		}

		/// <summary>
		/// Returns one list of found strings per SFM code; a code listed twice makes Dictionary.Add
		/// throw.
		/// </summary>
		private Dictionary<string, List<string>> GatherUserDataInFrames(List<IDTextFrame> frames, List<string> sfms)
		{
			var strings = new Dictionary<string, List<string>>();
			foreach (var tag in sfms)
			{
				strings.Add(tag, GatherUserDataInFrames(frames, tag));
			}
			return (strings);
		}

		/// <summary>
		/// Fills a list with all paragraphs that include a special tag.
		/// </summary>
		/// <param name="frames"></param>
		/// <param name="sfm"></param>
		private List<string> GatherUserDataInFrames(List<IDTextFrame> frames, string sfm)
		{
			// The code is matched first as a character style, then as a paragraph style. The
			// unmatched name stays "" in the search, and a code matching neither yields an empty
			// list.
			var userDataStrings = new List<string>();
			string paraStyleName = "";
			string charStyleName = "";
			// Identify it as a paragraph or a character style...
			CharacterStyle cs = paDocument.IDDoc.CharacterStyles.IDItemOrNull(sfm);
			if (cs != null)
			{
				charStyleName = cs.Name;
			}
			else
			{
				ParagraphStyle ps = paDocument.IDDoc.ParagraphStyles.IDItemOrNull(sfm);
				if (ps != null)
				{
					paraStyleName = ps.Name;
				}
				else
				{
					return userDataStrings;
				}
			}

			for (int frameIndex = 0; frameIndex <= frames.Count - 1; ++frameIndex)
			{
				var tf = frames[frameIndex];
				GatherUserDataInFrame(userDataStrings, tf, paraStyleName, charStyleName);
			}

			// With nothing found, the search walks backward from the last frame. On each newly
			// reached page it tries that page's "intro"-labelled frame first, then the current
			// frame. It then moves to the previous threaded frame or the previous page's last body
			// frame. It stops at the first hit, the first page, or a page without body frames.
			if (userDataStrings.Count == 0 && frames.Count > 0)
			{
				var tf = frames.Last();
				var pg = tf.MyParentPage();
				var pageIndex = -1;
				while (true)
				{
					if (pg == null)
					{
						var sp = tf.IDParentUntilClassEncountered<Spread>();
						var spreadMessage = $"There is a threaded frame on the pasteboard around spread \"{sp.IDName()}\".";
						var spreadMessage_loc = string.Format(Localizer.Str("There is a threaded frame on the pasteboard around spread \"{0}\"."), sp.IDName());
						throw new InvalidPADataException(spreadMessage, spreadMessage_loc);
					}

					// If it's the first frame in a threaded set, and there's a frame
					// named "intro", then that should be used if there is no
					// running headers/footers on the page.
					if (pageIndex != pg.Id)
					{
						pageIndex = pg.Id;
						var tfIntro = IDUtilities.GetFrameByLabel("intro", pg, true);
						if (tfIntro != null)
						{
							GatherUserDataInFrame(userDataStrings, tfIntro, paraStyleName, charStyleName);
							if (userDataStrings.Count > 0)
							{
								break;
							}
						}
					}

					// Otherwise we're after the first frame on this page.
					GatherUserDataInFrame(userDataStrings, tf, paraStyleName, charStyleName);
					if (userDataStrings.Count > 0)
					{
						break;
					}

					if (tf.PreviousTextFrame != null)
					{
						tf = tf.IDPreviousTextFrame();
						pg = tf.MyParentPage();
					}
					else
					{
						// Move back to the previous page
						if (pg.Id == paDocument.IDDoc.Pages.IDFirst().Id)
						{
							// We're on the first page. Let's get out of here. 
							break;
						}

						pg = paDocument.IDDoc.Pages.IDPrevious(pg);

						var frameList = pg.GetBodyFrames();
						if (frameList.Count <= 0)
						{
							// Opps. There's no first frame to search. Let's leave the search here.
							break;
						}

						tf = frameList[frameList.Count - 1];
					}
				}
			}

			return userDataStrings;
		}

		/// <summary>
		/// Each styled run found is cut at its first carriage return, then at its first line feed,
		/// and trimmed. For example, "Genesis\rIntro" becomes "Genesis".
		/// </summary>
		private void GatherUserDataInFrame(List<string> userDataStrings, IDTextFrame tf, string paraStyleName, string charStyleName)
		{
			if (tf.IDContents().Length == 0)
			{
				return;
			}

			var foundText = tf.MyInDesignSearchForStrings("", charStyleName, paraStyleName, paDocument.IDDoc, false, false, false);
			if (foundText.Count > 0)
			{
				for (int j = 0; j <= (foundText.Count - 1); ++j)
				{
					var foundStr = foundText[j];

					// See if the text contains a return character (if so, truncate it).
					if (foundStr.IndexOf("\r", StringComparison.Ordinal) > -1)
					{
						foundStr = foundStr.Substring(0, foundStr.IndexOf("\r", StringComparison.Ordinal));
					}

					// See if the text contains a line feed character (if so, truncate it).
					if (foundStr.IndexOf("\n", StringComparison.Ordinal) > -1)
					{
						foundStr = foundStr.Substring(0, foundStr.IndexOf("\n", StringComparison.Ordinal));
					}

					userDataStrings.Add(foundStr.Trim());
				}
			}
		}

		/// <summary>
		/// Setting both ids to -1 means no page matches, so the next lookups scan frames again. The
		/// cached strings and the style map are left in place.
		/// </summary>
		public static void ResetCache()
		{
			currentPageIdCache = -1;
			previousPageIdCache = -1;
		}
	}
}
