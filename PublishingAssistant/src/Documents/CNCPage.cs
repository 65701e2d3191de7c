using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using IDO = PublishingAssistant.Utilities.IDUtilities;
using InDesign;
using Newtonsoft.Json;
using NetLoc;
using PublishingAssistant.Extensions;
using PublishingAssistant.Headers;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Documents
{
	public class CNCPage : PAPage
	{
		private IDTextFrame m_ColumnBalanceFrame;

		private CNCDocument parentCNCDocument => (CNCDocument)paDocument;

		public CNCPage(PADocument parentDocument, Page pg) : base(parentDocument, pg) { }

		/// <summary>
		/// You must call this only after finding the rest of the contexts and frames on the page.
		/// </summary>
		private bool InitFrames(OperationOptions options)
		{
			// Without this color the page cannot be set up. With ContinueAfterErrors the error is
			// logged and the page is reported as not initialized; otherwise it throws.
			if (colorYellow == null)
			{
				string englishMessage = string.Format("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again.", "Note Error");
				string localizedMessage = string.Format(Localizer.Str("The \"{0}\" color is missing from this document. Close Publishing Assistant and open it again."), "Note Error");
				if (options.ContinueAfterErrors)
				{
					LogError(englishMessage, localizedMessage, Localizer.Str("Document Problem"), options);
					return false;
				}
				throw new InvalidPADataException(englishMessage, localizedMessage);
			}

			// Initialize the collection in case we return early.
			bodyFrames = new List<IDTextFrame>();
			headerFrame = null;
			footerFrame = null;
			textVariableFrame = null;
			IntroFrame = null;
			m_ColumnBalanceFrame = null;
			gutterRules = new List<GraphicLine>();

			// Look for the frames.
			for (var i = page.AllPageItems.Count; i >= 1; i--)
			{
				IDTextFrame textFrame = new IDTextFrame(page.AllPageItems.IDItem(i), true);
				if (textFrame.IsValid)
				{
					// The label prefixes are matched without regard to case, which is why the
					// "ColumnBalance" frame created below is found again as "columnbalance".
					if (textFrame.Label.StartsWith("body", StringComparison.OrdinalIgnoreCase))
					{
						bodyFrames.Add(textFrame);
					}
					else if (textFrame.Label.StartsWith("intro", StringComparison.OrdinalIgnoreCase))
					{
						IntroFrame = textFrame;
					}
					else if (textFrame.Label.StartsWith("headerref", StringComparison.OrdinalIgnoreCase))
					{
						headerFrame = textFrame;
					}
					else if (textFrame.Label.StartsWith("footer", StringComparison.OrdinalIgnoreCase))
					{
						footerFrame = textFrame;
					}
					else if (textFrame.Label.StartsWith("columnbalance", StringComparison.OrdinalIgnoreCase))
					{
						m_ColumnBalanceFrame = textFrame;
					}
					else if (textFrame.Label.StartsWith("textVariable", StringComparison.OrdinalIgnoreCase))
					{
						textVariableFrame = textFrame;
					}
				}
			}

			// Get any gutter rule
			foreach (GraphicLine line in page.GraphicLines.IDToEnumerable())
			{
				if (line.Label=="gutter")
				{
					gutterRules.Add(line);
				}
			}

			// Sort the body frames into logical order
			var orderedbodyFrames = new IDTextFrame[bodyFrames.Count];
			for (int i = 0; i <= bodyFrames.Count - 1; i++)
			{
				// The fifth label character is the frame's column digit, so "body1" lands at index
				// 0 and "body3" at index 2. The labels must be numbered 1 to N with no gaps or
				// repeats, or this indexes outside the array or leaves a null slot.
				orderedbodyFrames[bodyFrames[i].Label[4] - '1'] = bodyFrames[i];
			}

			bodyFrames = new List<IDTextFrame>();
			for (var i = 0; i < orderedbodyFrames.Length; i++)
			{
				bodyFrames.Add(orderedbodyFrames[i]);
			}

			// The base class runs only after the body frames are in column order. A failure there
			// ends initialization before the body frame check below.
			if (!base.InitFrames(options)) return false;

			// Do some minimal validation
			if (bodyFrames.Count < 1)
			{
				string englishMessage = string.Format("There are no body frames on page {0}. You may need to create this document again.",page.Name);
				string localizedMessage = string.Format(Localizer.Str("There are no body frames on page {0}. You may need to create this document again."),
					page.Name);
				if (options.ContinueAfterErrors)
				{
					options.LogError(Document.Name, page, englishMessage, localizedMessage);
					return false;
				}
				throw new InvalidPADataException(englishMessage, localizedMessage);
			}
			return true; // indicates page has been initialized.
		}

		public static CNCPage Create(PADocument parentDocument, Page pg, OperationOptions options)
		{
			CNCPage cncpage = new CNCPage(parentDocument, pg);
			// Gives null when initialization fails. SafeCreate below returns the page anyway, with
			// whatever frames were found before the failure.
			if (cncpage.InitFrames(options)) return cncpage;
			return null;
		}

		public static CNCPage SafeCreate(PADocument parentDocument, Page pg, OperationOptions options)
		{
			CNCPage cncpage = new CNCPage(parentDocument, pg);
			cncpage.InitFrames(options);
			return cncpage;
		}

		public override Tuple<Page,bool> InsertIllustrations(OperationOptions options)
		{
			throw new NotSupportedException();
		}

		public bool AdjustPage(OperationOptions options)
		{
			string keyword = "";
			int undoCount = 0;
			int linesAdded = 0;
			bool emptyColumn = false;

			CancelUtilities.CheckCancel();

			RemoveContinuationParas();
			// Only the final page, with nothing spilling past it, gets column balancing. Overflow
			// is checked after the old continuation paragraphs are removed, because they change
			// the text flow.
			bool lastPage = page.Id == Document.Pages.IDLast().Id && !Overflows();
			string bookname = "";

			// Each pass rebuilds the balance frame, adding linesAdded extra lines of room. If the
			// last column still overflows, the pass's edits are undone and it retries with one
			// more line.
			while (true)
			{
				DeleteColBalanceFrame();
				if (lastPage)
				{
					CreateColBalanceFrame(linesAdded, options);
					// Creating the balance frame is not counted, so a later Undo(undoCount) rolls
					// back only the text edits made in this pass.
					undoCount = 0;
				}

				// Move keywords to the next column until we run out of things to move, or we've
				// got something that really is too long.
				for (var i = 0; i <= bodyFrames.Count - 1; i++)
				{
					IDTextFrame tf = bodyFrames[i];
					// On the last page, once an empty column has been seen and the text overflows,
					// no more columns are processed.
					if (emptyColumn && lastPage && Overflows()) break;

					if (tf.Lines.Count == 0)
					{
						emptyColumn = true;
					}
					else
					{
						emptyColumn = false;
						Line line = tf.Lines.IDFirst(); // We'll stop at the first line we encounter.
						// Skips leading lines whose paragraph style is "enableColTopExtraSpace" or
						// starts with "s". The loop stops at the first other line, or at the
						// frame's last line.
						while (line.Index != tf.Lines.IDLast().Index) // Check every line except the last.
						{
							if (line.IDAppliedParagraphStyle().Name != "enableColTopExtraSpace" && !line.IDAppliedParagraphStyle().Name.StartsWith("s", StringComparison.Ordinal))
							{
								break;
							}
							line = tf.Lines.IDNext(line);
						}

						// A continuation is added only when the column opens partway through a
						// body paragraph ("p", "p_first" or "p_continue"). Any other style means
						// the column needs nothing.
						if (line.IDAppliedParagraphStyle().Name != "p" && line.IDAppliedParagraphStyle().Name != "p_first" &&
							line.IDAppliedParagraphStyle().Name != "p_continue")
						{
							emptyColumn = true;
						}
						else
						{
							// If the first body line already holds a keyword ("k") or a see-also
							// cross-reference, the entry starts fresh and gets no repeated
							// keyword.
							if (line.MyInDesignSearchForTextStyleRanges("k", Document).Count > 0)
							{
								emptyColumn = true;
							}
							// Prevent breaking a column immediately before a quoted scripture passage
							else if (line.MyInDesignSearchForTextStyleRanges("xtSeeAlso", Document).Count > 0)
							{
								emptyColumn = true;
							}
							else
							{
								bool bookKeyword = line.MyInDesignSearchForTextStyleRanges("zpa-xb", Document).Count>0;
								var lastTFWithKeyword = tf;
								// The keyword lookup also runs when the line shows no book name
								// ("zpa-xb"), because that lookup is also what finds the book name
								// to insert below.
								if (DocumentPreferences.ConcordanceContinueKeyword || !bookKeyword)
								{
									if (!GetKeyword(ref lastTFWithKeyword, ref keyword, ref bookname))
									{
										LogError("There was a problem finding the previous keyword.",
											Localizer.Str("There was a problem finding the previous keyword."), null, options);
										emptyColumn = true;
										// The failing column is marked empty and left as it is;
										// the loop moves on to the next frame.
										continue; // Go on with the next column.
									}
								}

								InsertionPoint insPoint;
								// Insert the new keyword then undo it
								if (DocumentPreferences.ConcordanceContinueKeyword)
								{
									Paragraph para = line.Paragraphs.IDFirst();
									var ip = para.InsertionPoints.IDPreviousOrNull(line.InsertionPoints.IDFirst());
									if (ip == null)
									{
										LogError(
											String.Format(
												"There was a problem inserting continue keyword (\"{0}\").",
												DocumentPreferences.ConcordanceContinuationChar),
											String.Format(Localizer.Str(
													"There was a problem inserting continue keyword (\"{0}\")."),
												DocumentPreferences.ConcordanceContinuationChar), null, options);
										break;
									}

									// Select previous special character inserted as we advanced to next column.
									// It should be the new line character. Delete it.
									para.Characters.IDPrevious(line.Characters.IDFirst()).Delete();
									// Every edit adds one to undoCount, so the count must match
									// the number of document operations exactly. Otherwise Undo
									// rolls back too little or too much.
									undoCount++;

									if (DocumentPreferences.ConcordanceContinuationCharBefore)
									{
										insPoint = line.InsertionPoints.IDFirst();
										// With ContinuationCharBefore, the text is laid out as
										// break, continuation char, space, keyword. Otherwise it
										// is break, keyword, space, continuation char. Both end
										// with a line break in "p_continue" style.
										insPoint.Contents = "\r" + DocumentPreferences.ConcordanceContinuationChar;
										undoCount++;
										insPoint.MyApplyCharacterStyle(Document.CharacterStyles.IDItem("continuationCharacter"));
										undoCount++;

										insPoint = insPoint.InsertionPoints.IDLast();
										insPoint.Contents = " ";
										undoCount++;
										insPoint.MyApplyCharacterStyle(Document.CharacterStyles.IDFirst());
										undoCount++;

										insPoint = insPoint.InsertionPoints.IDLast();
										insPoint.Contents = keyword;
										undoCount++;
										insPoint.MyApplyCharacterStyle(Document.CharacterStyles.IDItem("k"));
										undoCount++;
									}
									else
									{
										insPoint = line.InsertionPoints.IDFirst();
										insPoint.Contents = "\r" + keyword;
										undoCount++;
										insPoint.MyApplyCharacterStyle(Document.CharacterStyles.IDItem("k"));
										undoCount++;

										insPoint = insPoint.InsertionPoints.IDLast();
										insPoint.Contents = " ";
										undoCount++;
										insPoint.MyApplyCharacterStyle(Document.CharacterStyles.IDFirst());
										undoCount++;

										insPoint = insPoint.InsertionPoints.IDLast();
										insPoint.Contents = DocumentPreferences.ConcordanceContinuationChar;
										undoCount++;
										insPoint.MyApplyCharacterStyle(Document.CharacterStyles.IDItem("continuationCharacter"));
										undoCount++;
									}
									insPoint = insPoint.InsertionPoints.IDLast();
									insPoint.Contents = "\n";
									undoCount++;
									insPoint.MyApplyCharacterStyle(
										Document.CharacterStyles.IDFirst());
									undoCount++;
									insPoint.Paragraphs.IDFirst().MyApplyParagraphStyle(Document.ParagraphStyles.IDItem("p_continue"), false);
									undoCount++;
								}

								// Insert the book name
								if (!bookKeyword && bookname.Length > 0)
								{
									if (DocumentPreferences.ConcordanceContinueKeyword)
									{
										// We've added a continuation keyword, so ignore the first line.
										if (tf.Lines.Count < 2)
										{
											throw new InvalidPADataException(
												"It looks like the last page does not contain two lines of concordance data. You will need to manually adjust this page.",
												Localizer.Str(
													"It looks like the last page does not contain two lines of concordance data. You will need to manually adjust this page."));
										}

										line = tf.Lines.IDItem(2);
									}

									insPoint = line.InsertionPoints.IDFirst();
									insPoint.Select(idSelectionOptions.idReplaceWith);
									insPoint.Contents = bookname;
									undoCount++;
									insPoint.Select(idSelectionOptions.idReplaceWith);
									// Overrides are cleared and the style applied through the
									// application selection, which is why the insertion point is
									// selected first.
									IDO.ClearOverrides(PAGlobal.IDApp.IDSelection().FirstItem());
									undoCount++;
									IDUtilities.MyApplyCharacterStyle(PAGlobal.IDApp.IDSelection().FirstItem(),
										Document.CharacterStyles.IDItem("zpa-xb"));
									undoCount++;
								}

								CancelUtilities.CheckCancel();
								// On the last page, an overflow stops the column scan right away.
								// The retry check below then decides whether to undo and grow.
								if (lastPage && Overflows()) break; // If we've got a problem, just stop.
							}
						}
					}
				}

				// Try again with one more line if the last column overflows and there is room to give.
				if (lastPage && Overflows() && m_ColumnBalanceFrame.IDGeometricBound(2) -
					m_ColumnBalanceFrame.IDGeometricBound(0) >= DocumentPreferences.BodyLeading)
				{
					Undo(undoCount);
					undoCount = 0;
					linesAdded++;
					continue;
				}
				break;
			}

			return true;
		}

		public void ResetPageToDefaults()
		{
			RemoveContinuationParas();
		}

		/// <summary>
		/// Page 1 continuation paragraphs are removed by document level code.
		/// We do not remove page two's as it might not be part of what is a continuation.
		/// Instead we remove it after we've done our checks for are we continuing a keyword.
		/// </summary>
		private void RemoveContinuationParas()
		{
			// Do two passes to get the continuation paragraphs removed
			for (var pass = 1; pass <= 2; pass++)
			{
				for (var i = 0; i <= bodyFrames.Count - 1; i++)
				{
					IDTextFrame tf = bodyFrames[i];
					if (string.IsNullOrWhiteSpace(tf.IDContents())) continue;
					foreach (Paragraph para in tf.GetParagraphsInFrameByStyleName("p_continue"))
					{
						Line line = para.Lines.IDFirst();
						// Only continuation lines that start in this frame's own page and contain
						// a keyword are removed. The removed line break is then restored at the
						// end of the line before it.
						if (line.MyParentTextFrame().MyParentPage().Id == tf.MyParentPage().Id &&
							line.MyInDesignSearchForTextStyleRanges("k", Document).Count > 0)
						{
							Line previousLine;
							// When the continuation is the frame's first line, the line before it
							// is the last line of the previous threaded frame. In that case the
							// previous frame must exist.
							if (line.Index == tf.Lines.IDFirst().Index)
							{
								previousLine = tf.IDPreviousTextFrame().Lines.IDLast();
							}
							else
							{
								previousLine = line.IDParentTextFrames().First().Lines.IDPrevious(line);
							}

							previousLine.Characters.IDLast().Contents = "\n"; // Add the new line back to the previous line
							line.Delete();
						}
					}
				}
			}
		}

		/// <summary>
		/// We sometimes inserted things that don't fit. This method cleans them up.
		/// </summary>
		private void Undo(int undoCount)
		{
			for (int i = 1; i <= undoCount; i++)
			{
				// Each undo waits for the layout to settle, so later Overflows() checks see the
				// reflowed text.
				Document.Undo();
				WaitForPageToSettle();
			}
		}

		/// <summary>
		/// Moves tf back to the nearest earlier threaded frame that holds a "k" keyword, and
		/// returns false if the thread runs out first. The book name is the last "zpa-xb" between
		/// that keyword and the start of the original frame. If there is none, bookName keeps its
		/// old value.
		/// </summary>
		private bool GetKeyword(ref IDTextFrame tf, ref string keyword, ref string bookName)
		{
			var originalPoint = tf.InsertionPoints.IDFirst();
			List<TextStyleRange> BodyKeywordsInFrame;
			while (true) // Find the nearest preceding body frame that holds a keyword.
			{
				if (tf.PreviousTextFrame == null)
				{
					return false;
				}
				tf = tf.IDPreviousTextFrame();
				if (tf.Lines.Count >= 1)
				{
					BodyKeywordsInFrame = IDUtilities.MyInDesignSearchForTextStyleRanges(tf, "k", Document);
					if (BodyKeywordsInFrame.Count != 0) break;
				}
			}

			keyword = BodyKeywordsInFrame.Last().IDContents();

			var pointBeforeKeyword = BodyKeywordsInFrame.Last().InsertionPoints.IDFirst();
			pointBeforeKeyword.Select(idSelectionOptions.idReplaceWith);
			// The selection runs from just before the last keyword to the start of the original
			// frame, so only book names in that span are counted.
			originalPoint.Select(idSelectionOptions.idAddTo);

			List<TextStyleRange> buch = IDUtilities.MyInDesignSearchForTextStyleRanges(PAGlobal.IDApp.IDSelection().FirstItem(), "zpa-xb", Document);
			if (buch.Count > 0)
			{
				bookName = buch.Last().IDContents();
			}

			return true;
		}

		////
		//// Subroutine section START
		////

		public override bool IntroFrameHasOverflowed()
		{
			return IntroFrame != null && IntroFrame.Overflows && IntroFrame.NextTextFrame == null &&
				IntroFrame.OverflowTextIsImportant();
		}

		public override bool TableCellOverflows()
		{
			return bodyFrames.TableCellOverflows();
		}

		public override bool PlaceNotes(bool resetValidationStatus)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// Not implemented for CNC
		/// </summary>
		public override void SetMaxNoteFrameHeight(IDTextFrame noteFrame = null)
		{
		}

		public override bool OverflowsWithoutNextLink()
		{
			return Overflows() && bodyFrames.Last().NextTextFrame == null;
		}

		/// <summary>
		/// Nothing to do for CNC concordance pages
		/// </summary>
		public override bool ValidateSpreadLocation(OperationOptions options)
		{
			return true;
		}

		public override bool ImageCaptionOverflows() { return false; }

		/// <summary>
		/// Not implemented for CNC
		/// </summary>
		public override bool ValidateNotes(bool allowLastPageBodyOverflows, bool showStatus, OperationOptions options)
		{
			return true;
		}

		/// <summary>
		/// Not implemented for CNC
		/// </summary>
		public override bool ValidateColumnBalance(bool showStatus, OperationOptions options)
		{
			return true;
		}

		public override bool ValidateHeaderFooter(out LocalizedString details, OperationOptions options)
		{
			if (headerFrame == null || footerFrame == null)
			{
				details = new LocalizedString(
					" " + string.Format(
						"A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated.",
						page.Name), " " + string.Format(
						Localizer.Str(
							"A header or footer frame is missing from page \"{0}\". The rest of the page cannot be validated."),
						page.Name));
				return false;
			}
			PageHeaderFooterStrings(out var headerString, out var footerString, options);
			return IDUtilities.CheckMappedHeaderFooter(page, headerFrame, this.Job, headerString, true, out details)
				   && IDUtilities.CheckMappedHeaderFooter(page, footerFrame, this.Job, footerString, false, out details);
		}

		protected override List<double[]> CalculateGutterRules()
		{
			var rules = new List<double[]>();
			if (DocumentPreferences.NumberOfColumns == 1) return rules;
			if (!DocumentPreferences.ColumnGutterRule) return rules;
			bool hasBodyFrame = BodyFrames.Any(textFrame => TextIsVisible(textFrame.Characters));
			if (BodyFrames.First().ParentStory.Tables.Count == 0 && !hasBodyFrame)
			{
				return rules;
			}

			var lowestY = BodyFrames[0].IDGeometricBound(0);
			foreach (var tf in BodyFrames)
			{
				foreach (Line line in tf.Lines.IDToEnumerableReversed())
				{
					var str = line.IDContents().Trim();

					if (str.Length > 0 && !str.StartsWith("\u0016", StringComparison.Ordinal)) // Ignore empty lines and its table parts.
					{
						var y = line.GetVisualBaseline();
						// Each column's rule depth is taken from its lowest real line, and lowestY
						// keeps the lowest found so far. A column whose lowest line is no lower
						// leaves it unchanged.
						if (y <= lowestY) break; // no need to check more lines as we'll find only smaller values.;
						lowestY = y; // We've found a column with a lower baseline that we've seen.
						break; // there could be multiple columns, so go to the next one.
					}
				}
			}

			rules = CalculateBasicGutterRules(lowestY + DocumentPreferences.ColumnGutterRuleBottomOffset);
			return rules;
		}

		/// <summary>
		/// Calculates the contents for page header and footer frames.
		/// Ensures the contents of the first page is also correct.
		/// </summary>
		/// <returns>Gets the header and footer strings from the Bible text markers.</returns>
		protected override void PageHeaderFooterStrings(out string headerString, out string footerString, OperationOptions options)
		{
			// Fix header frame codes
			DocumentPreferences.HeaderOutsideLP = TranslateHeaderFooterCodes(DocumentPreferences.HeaderOutsideLP);
			DocumentPreferences.HeaderCenterLP = TranslateHeaderFooterCodes(DocumentPreferences.HeaderCenterLP);
			DocumentPreferences.HeaderInsideLP = TranslateHeaderFooterCodes(DocumentPreferences.HeaderInsideLP);
			DocumentPreferences.HeaderInsideRP = TranslateHeaderFooterCodes(DocumentPreferences.HeaderInsideRP);
			DocumentPreferences.HeaderCenterRP = TranslateHeaderFooterCodes(DocumentPreferences.HeaderCenterRP);
			DocumentPreferences.HeaderOutsideRP = TranslateHeaderFooterCodes(DocumentPreferences.HeaderOutsideRP);
			// Fix footer frame codes
			DocumentPreferences.FooterOutside = TranslateHeaderFooterCodes(DocumentPreferences.FooterOutside);
			DocumentPreferences.FooterCenter = TranslateHeaderFooterCodes(DocumentPreferences.FooterCenter);
			DocumentPreferences.FooterInside = TranslateHeaderFooterCodes(DocumentPreferences.FooterInside);

			headerString = paDocument.Gatherer.CalculateHeaderFooterDataForFrames(true, page, bodyFrames, IntroFrame, DocumentPreferences, options);
			footerString = paDocument.Gatherer.CalculateHeaderFooterDataForFrames(false, page, bodyFrames, IntroFrame, DocumentPreferences, options);
			// On the document's first page, a special page-number footer takes priority over
			// suppression. Any header mode other than NormalHeaders blanks the header.
			if (page.Id == Document.Pages.IDFirst().Id)
			{
				if (DocumentPreferences.NeedSpecialFirstPageFooterPageNumbers)
				{
					footerString = paDocument.Gatherer.CalculateCenteredPageNumberForFrames(page.Name);
				}
				else if (DocumentPreferences.FirstPageHeaders == FirstPageHeadersOptions.NoHeaders)
				{
					footerString = "";
				}
				if (DocumentPreferences.FirstPageHeaders != FirstPageHeadersOptions.NormalHeaders)
				{
					headerString = "";
				}
			}
		}

		protected static HeaderContentsOptions TranslateHeaderFooterCodes(HeaderContentsOptions header)
		{
			string oldCodes = header.GetCodes();
			// Book, chapter and verse codes (<b…>, <c…>, <v…>) become keyword codes. A flag letter
			// f, l or r is kept, so for example "<cl>" becomes "<k.l>" and "<b>" becomes "<k>".
			string newCodes = Regex.Replace(
				oldCodes,
				@"<[bcv][^>]*([flr])[^>]*>",
				@"<\k.$1>");
			newCodes = Regex.Replace(
				newCodes,
				@"<[bcv][^>]*>",
				@"<\k>");
			// A new options object is built only when a code changed, so unchanged preferences are
			// returned as the same object.
			if (oldCodes != newCodes)
			{
				header = new HeaderContentsOptions(newCodes);
			}
			return header;
		}

		private void DeleteColBalanceFrame()
		{
			if (m_ColumnBalanceFrame != null)
			{
				// The balance frame is kept only when this is still the last page and nothing
				// overflows. A kept frame is then reused instead of rebuilt.
				if (Overflows() || page.Id != Document.Pages.IDLast().Id)
				{
					m_ColumnBalanceFrame.Delete();
					m_ColumnBalanceFrame = null;
				}
			}
		}

		private void CreateColBalanceFrame(int linesToAdd, OperationOptions options)
		{
			bool balanceColumns = true;

			if (PageIsEmpty()) return;

			if (Overflows())
			{
				LogError("It appears that a line will not fit within a column on the last page.",
					Localizer.Str("It appears that a line will not fit within a column on the last page."), null, options);
				return;
			}

			// This shouldn't happen, but if we have a leftover ColumnBalance frame, get rid of it
			m_ColumnBalanceFrame?.Delete();
			m_ColumnBalanceFrame = page.TextFrames.IDAdd();
			m_ColumnBalanceFrame.ParentStory.AppliedParagraphStyle = Document.ParagraphStyles.IDItem("default");
			m_ColumnBalanceFrame.SetStoryDirection(DocumentPreferences);
			m_ColumnBalanceFrame.Label = "ColumnBalance";
			m_ColumnBalanceFrame.TextFramePreferences.TextColumnCount = 1;
			m_ColumnBalanceFrame.MySetTextWrapType("idBoundingBoxTextWrap");
			// The wrap offset at the top, 1.1 times the descender height, keeps descenders of the
			// last line above the frame from being pushed into the next column.
			m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = new object[] { DocumentPreferences.DescenderHeight*1.1, "0", "0", "0" };
			m_ColumnBalanceFrame.SendToBack();

			double[] bounds = headerFrame.IDGeometricBounds();
			// The frame takes its width from the header frame and spans the full margin height, so
			// it wraps every column below its top edge.
			bounds[0] = page.MarginPreferences.IDTop(); // Start the top of the Page.
			bounds[2] = page.IDBound(2) - page.MarginPreferences.IDBottom();
			// Bottom of the Page
			m_ColumnBalanceFrame.GeometricBounds = bounds;
			// Halves the frame's height until the text fits. Once even a zero-height frame plus
			// its offset cannot fit, the offset is dropped and the frame moves 0.001 pica below
			// the margin, and balancing is turned off.
			while (Overflows())
			{
				// We have to start at the bottom so that any stray keywords don't mess us up.
				if (bounds[0] + m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset.MyTextWrapOffset()[0] >
					bounds[2])
				{
					// Can't get it to fit any other way.
					m_ColumnBalanceFrame.TextWrapPreferences.TextWrapOffset = new object[] { "0", "0", "0", "0" };
					bounds[0] = bounds[2] + UnitUtilities.ConvertUnits(.001,MeasuringUnits.MuPicas,MeasuringUnits.MuRulerUnits,2,Document);
					balanceColumns = false;
				}
				else
				{
					bounds[0] = bounds[2] - (bounds[2] - bounds[0]) / 2;
				}

				m_ColumnBalanceFrame.GeometricBounds = bounds;
			}

			// Raises the frame top one body leading at a time until the text overflows, then steps
			// back down one leading. This leaves the highest top at which the columns still hold
			// all the text.
			while (!Overflows() & balanceColumns)
			{
				// Put the headerbound at the top of our overflow frame then back off one line at a time.
				bounds[0] = bounds[0] - DocumentPreferences.BodyLeading;
				m_ColumnBalanceFrame.GeometricBounds = bounds;
			}

			if (balanceColumns)
			{
				bounds[0] = bounds[0] + DocumentPreferences.BodyLeading;
				m_ColumnBalanceFrame.GeometricBounds = bounds;
			}

			// If we need to add lines, then we didn't have enough lines to balance the columns.
			if (linesToAdd > 0)
			{
				// Each retry from AdjustPage lowers the top one more leading, giving room for the
				// inserted continuation lines.
				bounds[0] = bounds[0] + DocumentPreferences.BodyLeading * linesToAdd;
				m_ColumnBalanceFrame.GeometricBounds = bounds;
			}

			// Apply the object style at the end to prevent us from losing all of our work.
			Document.ApplyObjectStyleToObject(m_ColumnBalanceFrame, "ColumnBalanceFrame", false, false);
		}

		public bool PageIsEmpty()
		{
			// A page without an intro frame is judged by its body frames alone.
			if (IntroFrame != null && !IntroFrame.TextFrameIsEmpty()) return false;
			return bodyFrames.All(tf => tf.TextFrameIsEmpty());
		}

		//
		// Subroutine section END
		//
	}
}
