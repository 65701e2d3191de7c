#define MakeTest
using System;
using System.Globalization;
using System.IO;
using System.Text;
using PublishingAssistant.Headers;
using PublishingAssistant.Utilities.Migration;
using SIL.Scripture;
using PublishingAssistant.Extensions;
using Path = System.IO.Path;

namespace PublishingAssistant.Utilities
{
	public partial class MigrationUtilities
	{
		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Sets the header and footer contents from the metadata of a PA3 document
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private static void UpdateHeaderMetaDataInPA3Document(PADocPreferences docPrefs, DocumentMetadata metadata)
		{
			string refLocation = metadata[MtData.mtHeaderReferenceLocation];
			string hdrVerseNumberCodes = HeaderContentsOptions.ExplicitPresetDefaults(metadata[MtData.mtHeaderIncludeVerseNumber].ToLowerInvariant() == "yes" ? "5" : "2");
			docPrefs.HeaderOutsideLP = new HeaderContentsOptions(HeaderContentsEnum.None);
			docPrefs.HeaderCenterLP = new HeaderContentsOptions(HeaderContentsEnum.None);
			docPrefs.HeaderInsideLP = new HeaderContentsOptions(HeaderContentsEnum.None);
			docPrefs.HeaderOutsideRP = new HeaderContentsOptions(HeaderContentsEnum.None);
			docPrefs.HeaderCenterRP = new HeaderContentsOptions(HeaderContentsEnum.None);
			docPrefs.HeaderInsideRP = new HeaderContentsOptions(HeaderContentsEnum.None);
			docPrefs.FooterOutside = new HeaderContentsOptions(HeaderContentsEnum.None);
			docPrefs.FooterCenter = new HeaderContentsOptions(HeaderContentsEnum.None);
			docPrefs.FooterInside = new HeaderContentsOptions(HeaderContentsEnum.None);
			switch (refLocation.ToLowerInvariant())
			{
				case "inside":
					docPrefs.HeaderInsideLP = new HeaderContentsOptions(hdrVerseNumberCodes);
					docPrefs.HeaderInsideRP = new HeaderContentsOptions(hdrVerseNumberCodes);
					break;
				case "center":
					docPrefs.HeaderCenterLP = new HeaderContentsOptions(hdrVerseNumberCodes);
					docPrefs.HeaderCenterRP = new HeaderContentsOptions(hdrVerseNumberCodes);
					break;
				case "outside":
					docPrefs.HeaderOutsideLP = new HeaderContentsOptions(hdrVerseNumberCodes);
					docPrefs.HeaderOutsideRP = new HeaderContentsOptions(hdrVerseNumberCodes);
					break;
			}

			string pageNumLocation = metadata[MtData.mtHeaderPageNumberLocation];
			string hdrPgNumCodes = HeaderContentsEnum.PageNumber.ToString();

			switch (pageNumLocation.ToLowerInvariant())
			{
				case "inside":
					docPrefs.HeaderInsideLP = new HeaderContentsOptions(hdrPgNumCodes);
					docPrefs.HeaderInsideRP = new HeaderContentsOptions(hdrPgNumCodes);
					break;
				case "center":
					docPrefs.HeaderCenterLP = new HeaderContentsOptions(hdrPgNumCodes);
					docPrefs.HeaderCenterRP = new HeaderContentsOptions(hdrPgNumCodes);
					break;
				case "outside":
					docPrefs.HeaderOutsideLP = new HeaderContentsOptions(hdrPgNumCodes);
					docPrefs.HeaderOutsideRP = new HeaderContentsOptions(hdrPgNumCodes);
					break;
				case "bottom inside":
					docPrefs.FooterInside = new HeaderContentsOptions(hdrPgNumCodes);
					break;
				case "bottom center":
					docPrefs.FooterCenter = new HeaderContentsOptions(hdrPgNumCodes);
					break;
				case "bottom outside":
					docPrefs.FooterOutside = new HeaderContentsOptions(hdrPgNumCodes);
					break;
			}
			if (docPrefs.HeaderReferenceHandling != HeaderContentsEnum.PartialVerseYes)
			{
				docPrefs.HeaderReferenceHandling = HeaderContentsEnum.PartialVerseNo;
			}

			UpdatePeripheralHeadersInDocument(docPrefs);
			UpdateSeparatorsInDocument(docPrefs);
		}

		/// ----------------------------------------------------------------------------------------
		protected static void UpdatePeripheralHeadersInDocument(PADocPreferences docPrefs)
		{
			if (!Canon.IsCanonical(docPrefs.BookId))
			{
				if ("CNC.NDX".Contains(docPrefs.BookId.ToUpper()))
				{
					docPrefs.HeaderOutsideLP = new HeaderContentsOptions("<\\k.f>");
					docPrefs.HeaderInsideLP = new HeaderContentsOptions("<\\k.l>");
					docPrefs.HeaderOutsideRP = new HeaderContentsOptions("<\\k.l>");
					docPrefs.HeaderInsideRP = new HeaderContentsOptions("<\\k.f>");
				}
				// Need to maintain for old projects/Square Dance tests
				else if (docPrefs.HeadersContainOnlyPageNumbers)
				{
					if (docPrefs.HeaderCenterLP.GetCodes() == "")
					{
						docPrefs.HeaderCenterLP = new HeaderContentsOptions("<b.h>");
					}
					else
					{
						docPrefs.HeaderOutsideLP = new HeaderContentsOptions("<b.h>");
					}
					if (docPrefs.HeaderCenterRP.GetCodes() == "")
					{
						docPrefs.HeaderCenterRP = new HeaderContentsOptions("<b.h>");
					}
					else
					{
						docPrefs.HeaderOutsideRP = new HeaderContentsOptions("<b.h>");
					}
				}
			}
		}

		/// ----------------------------------------------------------------------------------------
		private static void UpdateHeaderFieldsInPA40Document(bool isPA41, PADocPreferences docPrefs)
		{
			// For only PA 4.1 books. This check ensures there are no headers for the book already.
			bool noPA41HeaderDefined = true;

			if (isPA41)
			{
				foreach (var bookNameInfo in docPrefs.BookNameInfos.ValueEnumerator)
				{
					if (bookNameInfo != null)
					{
						if (bookNameInfo.ShortName != "" || bookNameInfo.LongName != "" || bookNameInfo.Abbreviation != "")
						{
							noPA41HeaderDefined = false;
							break;
						}
					}
				}
			}
			if (!isPA41 || noPA41HeaderDefined)
			{
				docPrefs.HeaderInsideLP = UpdateHeaderMetaDataInPA40Document(docPrefs.HeaderInsideLP);
				docPrefs.HeaderCenterLP = UpdateHeaderMetaDataInPA40Document(docPrefs.HeaderCenterLP);
				docPrefs.HeaderOutsideLP = UpdateHeaderMetaDataInPA40Document(docPrefs.HeaderOutsideLP);
				docPrefs.HeaderInsideRP = UpdateHeaderMetaDataInPA40Document(docPrefs.HeaderInsideRP);
				docPrefs.HeaderCenterRP = UpdateHeaderMetaDataInPA40Document(docPrefs.HeaderCenterRP);
				docPrefs.HeaderOutsideRP = UpdateHeaderMetaDataInPA40Document(docPrefs.HeaderOutsideRP);
				docPrefs.FooterInside = UpdateHeaderMetaDataInPA40Document(docPrefs.FooterInside);
				docPrefs.FooterCenter = UpdateHeaderMetaDataInPA40Document(docPrefs.FooterCenter);
				docPrefs.FooterOutside = UpdateHeaderMetaDataInPA40Document(docPrefs.FooterOutside);
			}
			UpdatePeripheralHeadersInDocument(docPrefs);
			if (!isPA41)
			{
				UpdateSeparatorsInDocument(docPrefs);
			}
		}

		/// ----------------------------------------------------------------------------------------
		private static void UpdateSeparatorsInDocument(PADocPreferences docPrefs)
		{
			if (docPrefs.HeaderConsecutiveSeparator == "," || docPrefs.HeaderConsecutiveSeparator == "{,}")
			{
				docPrefs.HeaderConsecutiveSeparator = ",\u2007";
			}

			if (docPrefs.HeaderNonConsecutiveSeparatorVerseOnly == "")
			{
				docPrefs.HeaderNonConsecutiveSeparatorVerseOnly = docPrefs.HeaderNonConsecutiveSeparator;
			}
		}

		/// ----------------------------------------------------------------------------------------
		private static HeaderContentsOptions UpdateHeaderMetaDataInPA40Document(HeaderContentsOptions dpValue)
		{
			if (dpValue.ContainsChapterNumber())
			{
				return new HeaderContentsOptions(dpValue.GetCodes());
			}
			return dpValue;
		}

		/// ----------------------------------------------------------------------------------------
		/// <summary>
		/// Converts the headers and footers on all pages of the document.
		/// </summary>
		/// ----------------------------------------------------------------------------------------
		private static bool ConvertHeaders(bool rtl, InDesign.Document doc, PADocPreferences docPrefs)
		{
			double[] calculatedCenterTabLocation = { -1, -1 };
			double[] rememberedHeaderTabLocation = { -1, -1 };
			double[] rememberedFooterTabLocation = { -1, -1 };

			EnsureStylesExist(doc, docPrefs);
			bool firstFooterWarningShown = false;
			for (int i = 1; i <= doc.Pages.Count; i++)
			{
				CancelUtilities.CheckCancel();
				var page = doc.Pages.IDItem(i);
				IDTextFrame headerTf = null;
				IDTextFrame pgNumTf = null;
				IDTextFrame footerTf = null;
				IDTextFrame rtlBodyTfForCenter = null;
				IDTextFrame ltrBodyTfForCenter = null;
				double heightOfTallestFrame = 0;
				double[] tallestFrameBounds = { 0, 0, 0, 0 };
				for (int j = 1; j <= page.AllPageItems.Count; j++)
				{
					IDTextFrame frame = new IDTextFrame(page.AllPageItems.IDItem(j), true);
					if (frame.IsValid)
					{
						var bounds = frame.IDGeometricBounds();
						// We need to find the tallest frame on the page; it's used for intro detection.
						if (bounds != null && bounds[2] - bounds[0] > heightOfTallestFrame)
						{
							heightOfTallestFrame = bounds[2] - bounds[0];
							tallestFrameBounds = bounds;
						}
						if (frame.Label.StartsWith("header", StringComparison.OrdinalIgnoreCase))
						{
							// Due to a bug in CS2 (where 2 sections exist), figure out which header frame to use:
							// the one having contents, if there's only one having contents.
							if (headerTf != null)
							{
								if (frame.IDContents() != "" && headerTf.IDContents() == "")
									headerTf = frame;
							}
							else
							{
								headerTf = frame;
							}
							if (!docPrefs.Diglot)
							{
								// SetTabInHeaderFooter uses this. In diglot, it uses one element of this array per page.
								// We know the location of the center of the text frame. But there is a difference
								// between the center of the text and the center of the page, at least when facing
								// pages have different margins. Setting the central Tab position to the center of
								// the text frame is a reasonable approximation of the center of the page.
								if (docPrefs.CJKLayout == CJKLayoutEnum.Vertical)
								{
									calculatedCenterTabLocation[0] = (bounds[2] - bounds[0]) / 2;
								}
								else
								{
									calculatedCenterTabLocation[0] = (bounds[3] - bounds[1]) / 2;
								}
								calculatedCenterTabLocation[1] = calculatedCenterTabLocation[0];
							}
						}
						else if (frame.Label.StartsWith("pgnum", StringComparison.OrdinalIgnoreCase))
						{
							pgNumTf = frame;
						}
						else if (frame.Label.StartsWith("footer", StringComparison.OrdinalIgnoreCase))
						{
							footerTf = frame;
						}
						else if (docPrefs.Diglot && frame.Label.StartsWith("body", StringComparison.OrdinalIgnoreCase))
						{
							// Setting the center tab position to the middle of the spine is a reasonable approximation.
							if (rtlBodyTfForCenter == null)
							{
								rtlBodyTfForCenter = frame;
							}
							else if (ltrBodyTfForCenter == null)
							{
								var frameBounds = frame.IDGeometricBounds();
								var frame1Bounds = rtlBodyTfForCenter.IDGeometricBounds();
								if (frameBounds[3] < frame1Bounds[1])
								{
									ltrBodyTfForCenter = rtlBodyTfForCenter;
									rtlBodyTfForCenter = frame;
								}
								else if (frameBounds[1] > frame1Bounds[3])
								{
									ltrBodyTfForCenter = frame;
								}
								else // The frames are roughly at the same place. Pick the wider one.
								{
									if (frameBounds[3] - frameBounds[1] < frame1Bounds[3] - frame1Bounds[1])
										rtlBodyTfForCenter = frame;
								}
							}
						}
					}
				}

				if (pgNumTf == null)
				{
					//	We didn't find the page number frame on the A master page.  Look on the B master page.
					var bItems = page.MasterPageItems as InDesign.Objects;
					if (bItems != null)
					{
						for (int j = 1; j <= bItems.Count; j++)
						{
							IDTextFrame frame = new IDTextFrame(bItems.IDItem(j), true);
							if (frame.IsValid && frame.Label.StartsWith("pgnum", StringComparison.OrdinalIgnoreCase))
							{
								pgNumTf = frame;
							}
						}
					}
				}

				bool pgNumAlone = pgNumTf == null && footerTf != null;
				// Temporary strings used when we calculate the strings to be imported.
				// Save them because we need to compare and we don't want to change them permanently.
				string headerImportString = "";
				string pgNumImportString = "";
				string footerImportString = "";
				string headerTagString = "";
				string footerTagString = "";
				double[] headerTagBounds = null;
				double[] pgNumTagBounds = null;
				double[] footerTagBounds = null;
				if (headerTf != null)
				{
					headerImportString = IDUtilities.ExportStoryToString(headerTf, false);
					headerTagBounds = headerTf.IDGeometricBounds();
					headerTagString = headerTf.IDContents();
				}
				if (pgNumTf != null)
				{
					pgNumImportString = IDUtilities.ExportStoryToString(pgNumTf, false);
					pgNumTagBounds = pgNumTf.IDGeometricBounds();
				}
				if (footerTf != null)
				{
					footerImportString = IDUtilities.ExportStoryToString(footerTf, false);
					footerTagBounds = footerTf.IDGeometricBounds();
					footerTagString = footerTf.IDContents();
				}
				var introCase = headerTagBounds != null && SpecialIntroCase(headerTagBounds, tallestFrameBounds);
				if (introCase)
				{
					headerTf.Delete();
				}
				headerTf = null;
				foreach (IDTextFrame tf in page.TextFrames.IDToList())
				{
					if (tf.Label.StartsWith("header", StringComparison.OrdinalIgnoreCase))
					{
						headerTf = tf;
					}
					if (tf.Label.StartsWith("pgnum", StringComparison.OrdinalIgnoreCase))
					{
						tf.Delete();
					}
				}

				if (docPrefs.Diglot)
				{
					if (headerTf == null)
					{
						headerTf = HeaderFooterMigrationUtilities.CreateDG70HeaderFrame(page, doc, docPrefs);
					}

					HeaderFooterMigrationUtilities.CreateDG70FooterFrame(page, doc, docPrefs);
				}
				else
				{
					if (headerTf == null)
					{
						headerTf = HeaderFooterMigrationUtilities.CreateBB70HeaderFrame(page, doc, docPrefs);
					}

					HeaderFooterMigrationUtilities.CreateBB70FooterFrame(page, doc, docPrefs);
				}
				GeometryUtilities.AdjustHeaderMargins(headerTf, docPrefs.RTL);

				CancelUtilities.CheckCancel();

				// We want to use the new header and footer frame in the remaining code of this function.
				headerTf = null;
				footerTf = null;
				string headStyle = "head";
				string footStyle = "foot";
				for (int j = 1; j <= page.AllPageItems.Count; j++)
				{
					IDTextFrame tf = new IDTextFrame(page.AllPageItems.IDItem(j), true);
					if (tf.IsValid)
					{
						if (tf.Label.StartsWith("header", StringComparison.OrdinalIgnoreCase))
						{
							headerTf = tf; // Use the new (DG70) header frame.
							headStyle = ExtractParagraphStyleName(IDUtilities.ExportStoryToString(tf, false));
						}
						else if (tf.Label.StartsWith("footer", StringComparison.OrdinalIgnoreCase))
						{
							footerTf = tf; // Use the new (DG70) footer frame.
							footStyle = ExtractParagraphStyleName(IDUtilities.ExportStoryToString(tf, false));
						}
					}
				}
				int idx = (page.Side == InDesign.idPageSideOptions.idLeftHand) ? 0 : 1; // Left: 0; right: 1
				bool backward = false;
				// Calculate HeaderImportString, pgNumImportString, and footImportString
				if (pgNumAlone)
				{
					PA41CalculateConvertedHeaderFooterStrings(ref headerImportString, ref footerImportString);
				}
				else if (!CalculateConvertedHeaderFooterStrings(headerTagBounds, pgNumTagBounds, footerTagBounds, ref headerImportString,
					pgNumImportString, ref footerImportString, page.Name, page.Side, introCase, rtl, out backward, headStyle, footStyle,
					ref rememberedHeaderTabLocation[idx], ref rememberedFooterTabLocation[idx], ref firstFooterWarningShown))
				{
					return false;
				}

				if (headerTf != null && !backward)
				{
					if (!pgNumAlone ||
						// When the header text frame was already updated, there is no need to update it again.
						!OnlySpaceDifferences(headerTagString, headerTf.Contents))
					{
						PlaceHeaderFooter(headerTf, headerImportString);
					}
				}

				if (footerTf != null && !backward)
				{
					if (!pgNumAlone ||
						!OnlySpaceDifferences(footerTagString, footerTf.Contents))
					{
						PlaceHeaderFooter(footerTf, footerImportString);
					}
				}

				if (docPrefs.Diglot && ltrBodyTfForCenter != null)
				{
					var ltrBounds = ltrBodyTfForCenter.IDGeometricBounds();
					var rtlBounds = rtlBodyTfForCenter.IDGeometricBounds();
					calculatedCenterTabLocation[idx] = (rtlBounds[3] + ltrBounds[1]) / 2 - rtlBounds[1];
					if (calculatedCenterTabLocation[1 - idx] < 0)
						calculatedCenterTabLocation[1 - idx] = calculatedCenterTabLocation[idx];
				}
			}


			// We have stored a TabStop value in the style sheet for the header, but the values are way off.
			// Modify the style sheet so that each of the 4 headers is tweaked properly.

			FineTuneStyles(calculatedCenterTabLocation, doc, docPrefs);

			rememberedHeaderTabLocation[0] = UnitUtilities.ConvertUnits(rememberedHeaderTabLocation[0], MeasuringUnits.MuPoints,
				MeasuringUnits.MuRulerUnits, 1, doc);
			rememberedHeaderTabLocation[1] = UnitUtilities.ConvertUnits(rememberedHeaderTabLocation[1], MeasuringUnits.MuPoints,
				MeasuringUnits.MuRulerUnits, 1, doc);
			rememberedFooterTabLocation[0] = UnitUtilities.ConvertUnits(rememberedFooterTabLocation[0], MeasuringUnits.MuPoints,
				MeasuringUnits.MuRulerUnits, 1, doc);
			rememberedFooterTabLocation[1] = UnitUtilities.ConvertUnits(rememberedFooterTabLocation[1], MeasuringUnits.MuPoints,
				MeasuringUnits.MuRulerUnits, 1, doc);
			// Then restore the original!
			RestoreOriginalTabStops(rememberedHeaderTabLocation, rememberedFooterTabLocation, doc);
			return true;
		}

		/// ----------------------------------------------------------------------------------------
		private static void ChangeHeaderObjectStyles(InDesign.Document doc)
		{
			var headerStyle = doc.ObjectStyles.IDItemOrNull("HeaderFrame");
			var footerStyle = doc.ObjectStyles.IDItemOrNull("FooterFrame");
			foreach (var page in doc.Pages.IDToList())
			{
				foreach (IDTextFrame frame in page.TextFrames.IDToList())
				{
					if (frame.Label.StartsWith("header", StringComparison.OrdinalIgnoreCase))
					{
						frame.AppliedObjectStyle = headerStyle;
					}
					else if (frame.Label.StartsWith("footer", StringComparison.OrdinalIgnoreCase))
					{
						frame.AppliedObjectStyle = footerStyle;
					}
				}
			}
		}

		/// ----------------------------------------------------------------------------------------
		private static void RestoreOriginalTabStops(double[] rememberedHeaderTabLocation, double[] rememberedFooterTabLocation, InDesign.Document doc)
		{
			RestoreOriginalTabStop(doc, "head LeftPg", rememberedHeaderTabLocation[0]);
			RestoreOriginalTabStop(doc, "head RightPg", rememberedHeaderTabLocation[1]);
			RestoreOriginalTabStop(doc, "foot LeftPg", rememberedFooterTabLocation[0]);
			RestoreOriginalTabStop(doc, "foot RightPg", rememberedFooterTabLocation[1]);
		}

		/// ----------------------------------------------------------------------------------------
		private static void RestoreOriginalTabStop(InDesign.Document doc, string paragraphName, double location)
		{
			if (location < 0)
				return;
			var paraStyle = doc.ParagraphStyles.IDItemOrNull(paragraphName);
			if (paraStyle != null && paraStyle.TabStops.Count > 0)
			{
				var tabStop = paraStyle.TabStops.IDFirst();
				if (tabStop.Alignment == InDesign.idTabStopAlignment.idCenterAlignment)
					AssignTabStopPosition(location, doc, tabStop);
			}
		}

		/// ----------------------------------------------------------------------------------------
		private static bool OnlySpaceDifferences(string s, object o)
		{
			s = s.Replace("\u2007", " ")
				.Replace("\u200B", "");
			string s2 = Convert.ToString(o);
			s2 = s2.Replace("\u2007", " ")
				.Replace("\u200B", "");
			return s == s2;
		}

		/// ----------------------------------------------------------------------------------------
		private static void PlaceHeaderFooter(IDTextFrame tf, string text)
		{
			var headerTextFilePath = Path.Combine(PathUtilities.WritableDataDirectory, "tmp.txt");
			File.WriteAllText(headerTextFilePath, text, Encoding.Unicode);
			IDUtilities.MyTextFramePlace(tf, headerTextFilePath);
		}

		/// ----------------------------------------------------------------------------------------
		private static bool SpecialIntroCase(double[] headerBounds, double[] tallestFrameBounds)
		{
			return tallestFrameBounds[0] + tallestFrameBounds[2] < headerBounds[0] + headerBounds[2];
		}

		/// ----------------------------------------------------------------------------------------
		private static void EnsureStylesExist(InDesign.Document doc, PADocPreferences docPrefs)
		{
			IDUtilities.EnsureParagraphStyleExists("head", doc, "default");
			IDUtilities.EnsureParagraphStyleExists("head LeftPg", doc, "head");
			IDUtilities.EnsureParagraphStyleExists("head RightPg", doc, "head");
			IDUtilities.EnsureParagraphStyleExists("foot", doc, "head");
			IDUtilities.EnsureParagraphStyleExists("foot LeftPg", doc, "foot");
			IDUtilities.EnsureParagraphStyleExists("foot RightPg", doc, "foot");
			if (doc.CharacterStyles.IDItemOrNull(PG_NUM_FORMATTING) == null)
				doc.CharacterStyles.Add().Name = PG_NUM_FORMATTING;
			if (docPrefs.Diglot)
			{
				IDUtilities.EnsureParagraphStyleExists("head_Diglot", doc, "default_Diglot");
				IDUtilities.EnsureParagraphStyleExists("head LeftPg_Diglot", doc, "head_Diglot");
				IDUtilities.EnsureParagraphStyleExists("head RightPg_Diglot", doc, "head_Diglot");
				IDUtilities.EnsureParagraphStyleExists("foot_Diglot", doc, "head_Diglot");
				IDUtilities.EnsureParagraphStyleExists("foot LeftPg_Diglot", doc, "foot_Diglot");
				IDUtilities.EnsureParagraphStyleExists("foot RightPg_Diglot", doc, "foot_Diglot");
				if (doc.CharacterStyles.IDItemOrNull("pgNum_Diglot") == null)
				{
					var s = doc.CharacterStyles.Add();
					s.Name = "pgNum_Diglot";
					s.AppliedFont = doc.ParagraphStyles.IDItem("default_Diglot").AppliedFont;
					doc.CharacterStyles.IDItem(PG_NUM_FORMATTING).AppliedFont = doc.ParagraphStyles.IDItem("default").AppliedFont;
				}
			}
			IDUtilities.EnsureCharacterStyleExistsFromParagraphStyle(REF_FORMATTING, doc, "head");
		}

		/// ----------------------------------------------------------------------------------------
		private static void FineTuneStyles(double[] calculatedCenterTabLocation, InDesign.Document doc, PADocPreferences docPrefs)
		{
			FineTuneStyle("head", "default", doc, calculatedCenterTabLocation);
			FineTuneStyle("head LeftPg", "head", doc, calculatedCenterTabLocation);
			FineTuneStyle("head RightPg", "head", doc, calculatedCenterTabLocation);
			FineTuneStyle("foot", "head", doc, calculatedCenterTabLocation);
			FineTuneStyle("foot LeftPg", "foot", doc, calculatedCenterTabLocation);
			FineTuneStyle("foot RightPg", "foot", doc, calculatedCenterTabLocation);
			if (docPrefs.Diglot)
			{
				FineTuneStyle("head_Diglot", "default_Diglot", doc, calculatedCenterTabLocation);
				FineTuneStyle("head LeftPg_Diglot", "head_Diglot", doc, calculatedCenterTabLocation);
				FineTuneStyle("head RightPg_Diglot", "head_Diglot", doc, calculatedCenterTabLocation);
				FineTuneStyle("foot_Diglot", "head_Diglot", doc, calculatedCenterTabLocation);
				FineTuneStyle("foot LeftPg_Diglot", "foot_Diglot", doc, calculatedCenterTabLocation);
				FineTuneStyle("foot RightPg_Diglot", "foot_Diglot", doc, calculatedCenterTabLocation);
			}
		}

		/// ----------------------------------------------------------------------------------------
		private static void FineTuneStyle(string styleName, string basedOnStyleName, InDesign.Document doc, double[] calculatedCenterTabLocation)
		{
			var style = doc.ParagraphStyles.IDItem(styleName);
			var basedOn = doc.ParagraphStyles.IDItem(basedOnStyleName);
			if (basedOn.Name != style.Name)
				style.BasedOn = basedOn;
			if (style.Justification != InDesign.idJustification.idLeftAlign)
				style.Justification = InDesign.idJustification.idLeftAlign;
			if (style.TabStops.Count == 0)
				style.TabStops.Add();
			if (style.TabStops.Count == 1)
			{
				var tabStop = style.TabStops.IDFirst();
				if (tabStop.Alignment != InDesign.idTabStopAlignment.idCenterAlignment)
					tabStop.Alignment = InDesign.idTabStopAlignment.idCenterAlignment;
				double position;
				if (styleName.Contains("Right"))
				{
					position = calculatedCenterTabLocation[1];
				}
				else if (styleName.Contains("Left"))
				{
					position = calculatedCenterTabLocation[0];
				}
				else
				{
					position = (calculatedCenterTabLocation[0] + calculatedCenterTabLocation[1]) / 2;
				}
				if (position >= 0)
					AssignTabStopPosition(position, doc, tabStop);
			}
			try
			{
				if (style.NextStyle.Name != style.Name)
					style.NextStyle = style;
			}
			catch (InvalidCastException) // NextStyle throws an exception if it is equal to this style.
			{
				style.NextStyle = style;
			}
		}

		/// ----------------------------------------------------------------------------------------
		private static void AssignTabStopPosition(double position, InDesign.Document doc, InDesign.TabStop tabStop)
		{
#if MakeTest
			if (UI.TestMode)
			{
				InDesign.idMeasurementUnits originalMUnits = doc.ViewPreferences.HorizontalMeasurementUnits;
				if (originalMUnits != InDesign.idMeasurementUnits.idPoints)
					doc.ViewPreferences.HorizontalMeasurementUnits = InDesign.idMeasurementUnits.idPoints;

				position = UnitUtilities.ConvertUnits(position,
					UnitUtilities.IDUnitsToMeasuringUnits(originalMUnits), MeasuringUnits.MuPoints, 1, doc);
				string sPosition = position.ToString("F6", CultureInfo.InvariantCulture);
				if (!MathUtilities.PrettyDarnClose(Convert.ToDouble(tabStop.Position), Convert.ToDouble(sPosition)))
					tabStop.Position = sPosition;

				if (originalMUnits != InDesign.idMeasurementUnits.idPoints)
					doc.ViewPreferences.HorizontalMeasurementUnits = originalMUnits;
			}
			else
#endif
			{
				if (!MathUtilities.PrettyDarnClose(Convert.ToDouble(tabStop.Position), position))
					tabStop.Position = position;
			}
		}

		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// This is for the 3 cases to handle.
		/// </summary>
		/// ------------------------------------------------------------------------------------
		protected static bool CalculateConvertedHeaderFooterStrings(double[] headerBounds, double[] pgNumBounds, double[] footerBounds,
			ref string headerString, string pgNumString, ref string footerString, string page, InDesign.idPageSideOptions side, bool introCase, bool rtl,
			out bool doRecalculate, string headFormatting, string footFormatting, ref double headTab, ref double footTab)
		{
			bool firstFooterWarningShown = false;
			return CalculateConvertedHeaderFooterStrings(headerBounds, pgNumBounds, footerBounds, ref headerString, pgNumString,
				ref footerString, page, side, introCase, rtl, out doRecalculate, headFormatting, footFormatting,
				ref headTab, ref footTab, ref firstFooterWarningShown);
		}
	}
}
