/*
 * Creates or checks the InDesign object styles that a publishing job needs, and moves between the
 * documents of an InDesign book. SetupObjectStyles first finds the existing object styles by name
 * and then creates only the missing ones, setting them up differently for CJK and non-CJK jobs and
 * for enabled breaking changes. For an existing BodyFrame style in a non-CJK job, it asks the user
 * before changing anything and can cancel the run by throwing QuietPACancel. The book helpers all
 * go through CloseCurrentAndOpenNamedDocInBook, which saves and closes the current document, opens
 * the target and refreshes the caller's ref document and book from the active-document cache.
 * Smaller helpers look up styles, find master-page frames, reset picture wrap offsets, and reopen
 * a document while updating its out-of-date links.
 */
using NetLoc;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using PublishingAssistant.Documents;
using Color = System.Drawing.Color;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
	#region Using Declarations
	using Graphics = System.Drawing.Graphics;
    using PAForms;

    #endregion

    public static partial class IDUtilities
	{
		/// <summary>
		/// Finds the known object styles, then fills in only those still null, so styles already in
		/// the document keep their settings (except the note and body frame checks below). The
		/// image styles are always ensured; the frame, header, footer, TOC and text-variable styles
		/// are ensured only when imageStylesOnly is false. creatingNewDoc only affects an existing
		/// NoteFrame style.
		/// </summary>
		public static void SetupObjectStyles(bool creatingNewDoc, InDesign.Document idDoc, PADocPreferences docPrefs, Job job, bool imageStylesOnly)
		{
			var breakingChanges = docPrefs.BreakingChanges;

			InDesign.ObjectStyle ostyleImageRect = null;
			InDesign.ObjectStyle ostyleImage = null;
			InDesign.ObjectStyle ostyleImageCaption = null;
			InDesign.ObjectStyle ostyleImageEmptyCaption = null;
			InDesign.ObjectStyle ostyleImageHiddenCaption = null;
			InDesign.ObjectStyle ostyleImageGroup = null;
			InDesign.ObjectStyle ostyleSBarImageGroup = null;
			InDesign.ObjectStyle ostyleImageGroupAtBottom = null;
			InDesign.ObjectStyle ostyleNoteFrame = null;
			InDesign.ObjectStyle ostyleBodyFrame = null;
			InDesign.ObjectStyle ostyleColumnBalanceFrame = null;

			InDesign.ObjectStyle ostyleHeaderFooterFrame = null;
			InDesign.ObjectStyle ostyleHeaderFrame = null;
			InDesign.ObjectStyle ostyleFooterFrame = null;
			InDesign.ObjectStyle ostyleIntroFrame = null;
			InDesign.ObjectStyle ostyleTocStyle = null;
            InDesign.ObjectStyle ostyleTextVariableStyle = null;
            // Matching is by exact name. If two styles somehow share a name, the later one in the
            // collection wins, because each match overwrites the variable.
            foreach (InDesign.ObjectStyle ostyle in idDoc.ObjectStyles.IDToEnumerable())
			{
				switch (ostyle.Name)
				{
					case IMAGE_RECTANGLE_OSTYLE_NAME:
						ostyleImageRect = ostyle;
						break;
					case IMAGE_OSTYLE_NAME:
						ostyleImage = ostyle;
						break;
					case IMAGE_CAPTION_OSTYLE_NAME:
						ostyleImageCaption = ostyle;
						break;
					case EMPTY_CAPTION_OSTYLE_NAME:
						ostyleImageEmptyCaption = ostyle;
						break;
					case IMAGE_GROUP_STYLE_NAME:
						ostyleImageGroup = ostyle;
						break;
					case IMAGE_GROUP_BOTTOM_STYLE_NAME:
						ostyleImageGroupAtBottom = ostyle;
						break;
					case SBAR_IMAGE_GROUP_STYLE_NAME:
						ostyleSBarImageGroup = ostyle;
						break;
					case DEFAULT_NOTE_FRAME_STYLE_NAME:
						ostyleNoteFrame = ostyle;
						break;
					case DEFAULT_BODY_FRAME_STYLE_NAME:
						ostyleBodyFrame = ostyle;
						break;
					case "ColumnBalanceFrame":
						ostyleColumnBalanceFrame = ostyle;
						break;
					case HEADER_FOOTER_FRAME_STYLE_NAME:
						ostyleHeaderFooterFrame = ostyle;
						break;
					case HEADER_FRAME_STYLE_NAME:
						ostyleHeaderFrame = ostyle;
						break;
					case FOOTER_FRAME_STYLE_NAME:
						ostyleFooterFrame = ostyle;
						break;
					case "IntroFrame":
						ostyleIntroFrame = ostyle;
						break;
					case HIDDEN_CAPTION_OSTYLE_NAME:
						ostyleImageHiddenCaption = ostyle;
						break;
					case HIDDEN_TOC_TEXT_FRAME_STYLE:
						ostyleTocStyle = ostyle;
						break;
                    case TEXT_VARIABLE_STYLE_NAME:
                        ostyleTextVariableStyle = ostyle;
                        break;
				}
			}
			// Wrap offsets shared by the image group styles, in InDesign's top, left, bottom,
			// right order. Left and right are 4 points in ruler units; top and bottom are filled
			// in further down, just before the styles that use them.
			var textWrapOffset = new double[4];
			textWrapOffset[1] = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
			textWrapOffset[3] = UnitUtilities.ConvertUnits(4, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
			if (ostyleImageRect == null)
			{
				ostyleImageRect = CreateNewObjectStyle(IMAGE_RECTANGLE_OSTYLE_NAME, idDoc);
				MySetTextWrapType(ostyleImageRect, "idBoundingBoxTextWrap");
				// The plain image rectangle gets zero wrap offsets on all four sides, unlike the
				// group styles, which use textWrapOffset.
				ostyleImageRect.TextWrapPreferences.TextWrapOffset = new object[] { 0, 0, 0, 0 };
				ostyleImageRect.EnableTextWrapAndOthers = true;
				// With the IllustrationsInSidebars breaking change, content is fitted against the
				// top centre of the frame instead of the default alignment.
				if (breakingChanges[BreakingChangesEnum.IllustrationsInSidebars])
				{
					ostyleImageRect.EnableFrameFittingOptions = true;
					ostyleImageRect.FrameFittingOptions.FittingAlignment = InDesign.idAnchorPoint.idTopCenterAnchor;
				}
				SetupGraphicsObjectStyleDefaults(ostyleImageRect, idDoc);
			}

			if (ostyleImage == null)
			{
				ostyleImage = CreateNewObjectStyle(IMAGE_OSTYLE_NAME, idDoc);
				SetupGraphicsObjectStyleDefaults(ostyleImage, idDoc);
				// Fill is enabled in the defaults helper and turned off afterwards for the image
				// style, so the order of these two lines matters.
				ostyleImage.EnableFill = false;
			}
			if (ostyleImageCaption == null)
			{
				ostyleImageCaption = CreateNewObjectStyle(IMAGE_CAPTION_OSTYLE_NAME, idDoc);
				MySetTextWrapType(ostyleImageCaption, "idBoundingBoxTextWrap");
				ostyleImageCaption.EnableTextWrapAndOthers = true;
				ostyleImageCaption.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
				ostyleImageCaption.EnableTextFrameGeneralOptions = true;
				ostyleImageCaption.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign;
				ostyleImageCaption.EnableTextFrameBaselineOptions = true;
				ostyleImageCaption.EnableParagraphStyle = true;
				SetupGraphicsObjectStyleDefaults(ostyleImageCaption, idDoc);
			}
			if (ostyleImageEmptyCaption == null)
			{
				ostyleImageEmptyCaption = CreateNewObjectStyle(EMPTY_CAPTION_OSTYLE_NAME, idDoc);
				MySetTextWrapType(ostyleImageEmptyCaption, "idNone");
				ostyleImageEmptyCaption.EnableTextWrapAndOthers = true;
				ostyleImageEmptyCaption.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idFixedHeight;
				// Fixed-height first baseline with a 0.01 pica minimum makes an empty caption take
				// almost no vertical space.
				ostyleImageEmptyCaption.TextFramePreferences.MinimumFirstBaselineOffset = UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc);
				ostyleImageEmptyCaption.EnableTextFrameGeneralOptions = true;
				ostyleImageEmptyCaption.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign;
				ostyleImageEmptyCaption.EnableTextFrameBaselineOptions = true;
				SetupGraphicsObjectStyleDefaults(ostyleImageEmptyCaption, idDoc);
			}
			if (ostyleImageHiddenCaption == null)
			{
				ostyleImageHiddenCaption = CreateNewObjectStyle(HIDDEN_CAPTION_OSTYLE_NAME, idDoc);
				MySetTextWrapType(ostyleImageHiddenCaption, "idNone");
				ostyleImageHiddenCaption.EnableTextWrapAndOthers = true;
				ostyleImageHiddenCaption.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idFixedHeight;
				ostyleImageHiddenCaption.TextFramePreferences.MinimumFirstBaselineOffset = UnitUtilities.ConvertUnits(0.01, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, 2, idDoc);
				ostyleImageHiddenCaption.EnableTextFrameGeneralOptions = true;
				ostyleImageHiddenCaption.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign;
				ostyleImageHiddenCaption.EnableTextFrameBaselineOptions = true;
				SetupGraphicsObjectStyleDefaults(ostyleImageHiddenCaption, idDoc);
			}
			// Top offset is half the body leading minus 1 point. For example, with points as ruler
			// units and BodyLeading 12: 12/2 - 1 = 5, so the offsets are {5, 4, 0, 4} when the
			// bottom-group style is assigned.
			textWrapOffset[0] = docPrefs.BodyLeading / 2 - UnitUtilities.ConvertUnits(1, MeasuringUnits.MuPoints, MeasuringUnits.MuRulerUnits, 2, idDoc);
			if (ostyleImageGroupAtBottom == null)
			{
				ostyleImageGroupAtBottom = CreateNewObjectStyle(IMAGE_GROUP_BOTTOM_STYLE_NAME, idDoc);
				MySetTextWrapType(ostyleImageGroupAtBottom, "idBoundingBoxTextWrap");
				// Index 2 (bottom) is still 0 at this point, because it is only set after this
				// block. This gives groups at the bottom of a page no bottom wrap.
				ostyleImageGroupAtBottom.TextWrapPreferences.TextWrapOffset = textWrapOffset;
				ostyleImageGroupAtBottom.EnableTextWrapAndOthers = true;
				SetupGraphicsObjectStyleDefaults(ostyleImageGroupAtBottom, idDoc);
			}
			// From here on, the bottom offset equals one body leading. With BodyLeading 12, the
			// ImageGroup style gets {5, 4, 12, 4}.
			textWrapOffset[2] = docPrefs.BodyLeading;
			if (ostyleImageGroup == null)
			{
				ostyleImageGroup = CreateNewObjectStyle(IMAGE_GROUP_STYLE_NAME, idDoc);
				MySetTextWrapType(ostyleImageGroup, "idBoundingBoxTextWrap");
				ostyleImageGroup.TextWrapPreferences.TextWrapOffset = textWrapOffset;
				ostyleImageGroup.EnableTextWrapAndOthers = true;
				if (breakingChanges[BreakingChangesEnum.IllustrationsInSidebars])
				{
					ostyleImageGroup.EnableFrameFittingOptions = true;
					ostyleImageGroup.FrameFittingOptions.FittingAlignment = InDesign.idAnchorPoint.idTopCenterAnchor;
				}
				SetupGraphicsObjectStyleDefaults(ostyleImageGroup, idDoc);
			}
			if (ostyleSBarImageGroup == null)
			{
				// The sidebar image group style is built by ObjectStyleUtilities rather than
				// through the shared defaults used above.
				ostyleSBarImageGroup = ObjectStyleUtilities.CreateRootSBarImageGroupStyle(idDoc);
			}

			// Everything below concerns text frames and is skipped when only image styles are
			// wanted.
			if (!imageStylesOnly)
			{
				if (ostyleNoteFrame == null)
				{
					ostyleNoteFrame = CreateNewObjectStyle(DEFAULT_NOTE_FRAME_STYLE_NAME, idDoc);
					MySetTextWrapType(ostyleNoteFrame, "idBoundingBoxTextWrap");
					ostyleNoteFrame.EnableTextWrapAndOthers = true;
					// CJK note frames are laid out on a named grid whose line spacing (aki) and
					// point size come from the note leading and note font size.
					if (docPrefs.IsCJKJob)
					{
						var noteGrid = GetNamedGridByName(DEFAULT_NOTE_FRAME_NAMED_GRID_NAME, idDoc, true);
						// Fix to turn all mm values into points.
						// I'm working with this so I can calc everything in metric, rather than changing the ruler constantly.

						// (2.8346456692913384) 1 cm == 28.346456692913385 points; (1 cm == 10 mm) 1 mm = (1 cm/10mm) x (28.346456692913385 point/cm) x 1mm = 2.8346456692913384 point.
						noteGrid.GridData.LineAki = 2.8346456692913384 * UnitUtilities.ConvertUnits(docPrefs.NoteLeading - docPrefs.DefaultNoteFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, idDoc);
						noteGrid.GridData.PointSize = 2.8346456692913384 * UnitUtilities.ConvertUnits(docPrefs.DefaultNoteFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuMillimeters, 2, idDoc);

						// The last argument differs per frame type: 0 here, and the default font
						// size for the body frame.
						SetupDefaultCJKObjectStyle(ostyleNoteFrame, docPrefs, noteGrid, 0);

						if (docPrefs.NoteFrameStyle == NoteFrameStylesEnum.Nf2ColPageWide)
						{
							ostyleNoteFrame.TextFramePreferences.TextColumnCount = 2;
							// A positive NoteFrameGutterWidth overrides the document column
							// gutter. A value of 0 or less falls back to ColumnGutter.
							ostyleNoteFrame.TextFramePreferences.TextColumnGutter = (docPrefs.NoteFrameGutterWidth > 0) ? docPrefs.NoteFrameGutterWidth : docPrefs.ColumnGutter;
						}
						else
						{
							ostyleNoteFrame.TextFramePreferences.TextColumnCount = 1;
						}
					}
					else
					{
						ostyleNoteFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
						ostyleNoteFrame.EnableTextFrameGeneralOptions = true;
						ostyleNoteFrame.EnableTextFrameBaselineOptions = true;
						// Only the bottom inset is set, using the order top, left, bottom, right.
						ostyleNoteFrame.TextFramePreferences.InsetSpacing = new object[] { 0, 0, docPrefs.NoteFrameBottomInsetSpacing, 0 };
						if (docPrefs.NoteFrameStyle == NoteFrameStylesEnum.Nf2ColPageWide)
						{
							ostyleNoteFrame.TextFramePreferences.TextColumnCount = 2;
							ostyleNoteFrame.TextFramePreferences.TextColumnGutter = (docPrefs.NoteFrameGutterWidth > 0) ? docPrefs.NoteFrameGutterWidth : docPrefs.ColumnGutter;
							ostyleNoteFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign;
							ostyleNoteFrame.TextFramePreferences.UseFixedColumnWidth = false;
							// A two-column page-wide note frame pushes text away above it by one
							// note leading.
							ostyleNoteFrame.TextWrapPreferences.TextWrapOffset = new object[] { docPrefs.NoteLeading, 0, 0, 0 };
						}
						else
						{
							ostyleNoteFrame.TextFramePreferences.TextColumnCount = 1;
							// Single-column note frames align their text to the bottom, so notes
							// sit against the foot of the frame.
							ostyleNoteFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idBottomAlign;
							ostyleNoteFrame.TextFramePreferences.UseFixedColumnWidth = false;
						}
					}
				}
				else
				{
					// An existing NoteFrame style is only adjusted when a new document is being
					// created. Otherwise it is left exactly as found.
					if (creatingNewDoc)
					{
						if (docPrefs.IsCJKJob)
						{
							ostyleNoteFrame.TextFramePreferences.UseFixedColumnWidth = true;
							// The FixedHeightNotEmbox breaking change chooses fixed-height instead
							// of embox-height for the first baseline.
							if (docPrefs.BreakingChangeValue(BreakingChangesEnum.FixedHeightNotEmbox))
							{
								ostyleNoteFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idFixedHeight;
							}
							else
							{
								ostyleNoteFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idEmboxHeight;
							}
							ostyleNoteFrame.EnableTextFrameBaselineOptions = true;
							if (docPrefs.NoteFrameStyle == NoteFrameStylesEnum.Nf2ColPageWide)
							{
								ostyleNoteFrame.TextFramePreferences.TextColumnCount = 2;
								ostyleNoteFrame.TextFramePreferences.TextColumnGutter = (docPrefs.NoteFrameGutterWidth > 0) ? docPrefs.NoteFrameGutterWidth : docPrefs.ColumnGutter;
							}
							else
							{
								ostyleNoteFrame.TextFramePreferences.TextColumnCount = 1;
							}
						}
						else if (docPrefs.NoteFrameStyle == NoteFrameStylesEnum.Nf2ColPageWide && ostyleNoteFrame.TextFramePreferences.TextColumnCount != 2)
						{
							// For non-CJK jobs, only a column count that differs from the chosen
							// note layout triggers the rewrite. NoteFrameStyle values other than
							// the two page-wide ones leave the style untouched.
							ostyleNoteFrame.TextFramePreferences.TextColumnCount = 2;
							ostyleNoteFrame.TextFramePreferences.TextColumnGutter = (docPrefs.NoteFrameGutterWidth > 0) ? docPrefs.NoteFrameGutterWidth : docPrefs.ColumnGutter;
							ostyleNoteFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign;
							ostyleNoteFrame.TextFramePreferences.UseFixedColumnWidth = false;
							ostyleNoteFrame.TextWrapPreferences.TextWrapOffset = new object[] { docPrefs.NoteLeading, 0, 0, 0 };
						}
						else if (docPrefs.NoteFrameStyle == NoteFrameStylesEnum.Nf1ColPageWide && ostyleNoteFrame.TextFramePreferences.TextColumnCount != 1)
						{
							ostyleNoteFrame.TextFramePreferences.TextColumnCount = 1;
							ostyleNoteFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idBottomAlign;
							ostyleNoteFrame.TextFramePreferences.UseFixedColumnWidth = false;
						}
					}
				}

				// Creates BodyFrame when missing. Otherwise, for non-CJK jobs, the else branch
				// below checks the existing style's first-baseline mode and fixed column width
				// against the preferences.
				if (ostyleBodyFrame == null)
				{
					ostyleBodyFrame = CreateNewObjectStyle(DEFAULT_BODY_FRAME_STYLE_NAME, idDoc);
					if (docPrefs.IsCJKJob)
					{
						var bodyGrid = GetNamedGridByName(DEFAULT_BODY_FRAME_NAMED_GRID_NAME, idDoc, true);
						// Aki is the gap between lines: leading minus font size. For example, 14
						// pt leading and 10 pt type give LineAki 4 and PointSize 10.
						bodyGrid.GridData.LineAki = docPrefs.BodyLeadingInPoints - docPrefs.DefaultFontSizeInPoints;
						bodyGrid.GridData.PointSize = docPrefs.DefaultFontSizeInPoints;
						SetupDefaultCJKObjectStyle(ostyleBodyFrame, docPrefs, bodyGrid, docPrefs.DefaultFontSize);
					}
					else
					{
						ostyleBodyFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
						// With BodyObjectStyleUnfixedWidth, the body frame uses one flexible
						// column. Without it, the column is fixed to DefaultColWidth.
						if (docPrefs.BreakingChangeValue(BreakingChangesEnum.BodyObjectStyleUnfixedWidth))
						{
							ostyleBodyFrame.TextFramePreferences.UseFixedColumnWidth = false;
							ostyleBodyFrame.TextFramePreferences.TextColumnCount = 1;
						}
						else
						{
							ostyleBodyFrame.TextFramePreferences.TextColumnFixedWidth = docPrefs.DefaultColWidth;
							ostyleBodyFrame.TextFramePreferences.UseFixedColumnWidth = true;
						}
						ostyleBodyFrame.EnableTextFrameGeneralOptions = true;
						ostyleBodyFrame.EnableTextFrameBaselineOptions = true;
					}
					MySetTextWrapType(ostyleBodyFrame, "idNone");
					ostyleBodyFrame.EnableTextWrapAndOthers = true;
				}
				else
				{
					if (!docPrefs.IsCJKJob)
					{
						// Triggers when the baseline mode is not leading-offset or when baseline
						// options are off, since then the style does not apply its baseline
						// setting.
						if (ostyleBodyFrame.TextFramePreferences.FirstBaselineOffset != InDesign.idFirstBaseline.idLeadingOffset ||
							!ostyleBodyFrame.EnableTextFrameBaselineOptions)
						{
							// Yes fixes the style, No leaves it as it is, and Cancel aborts the
							// whole setup through QuietPACancel. The WarningKey lets WarningForm
							// treat this warning separately from the column-width one.
							DialogResult answeredYes = WarningForm.ShowWarning(
								"The BodyFrame object style in your ObjectStyleMaster is not set to first baseline by leading. This can cause extra blank lines when headings appear at the top of the columns. Do you want to reset to first baseline by leading?",
								Localizer.Str("The BodyFrame object style in your ObjectStyleMaster is not set to first baseline by leading. This can cause extra blank lines when headings appear at the top of the columns. Do you want to reset to first baseline by leading?"),
								Localizer.Str("Warning"),
								MessageBoxButtons.YesNoCancel,
								docPrefs.Job,
								WarningForm.WarningKey.BodyFrameStyleFirstBaseLine);
							// The first-baseline mode is reset here and the baseline options are
							// enabled so that the reset takes effect.
							if (answeredYes == DialogResult.Yes)
							{
								ostyleBodyFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
								ostyleBodyFrame.EnableTextFrameBaselineOptions = true;
							}
							else if (answeredYes == DialogResult.Cancel)
							{
								throw new QuietPACancel("The user had a first baseline problem.");
							}
						}
						// Width is only compared when the style actually applies a fixed column
						// width.
						if (ostyleBodyFrame.EnableTextFrameGeneralOptions && ostyleBodyFrame.TextFramePreferences.UseFixedColumnWidth)
						{
							// The tolerance of 0.0000005 avoids a warning for widths that differ
							// only by floating-point noise.
							if (!MathUtilities.DoubleEquals(docPrefs.DefaultColWidth, ostyleBodyFrame.TextFramePreferences.IDTextColumnFixedWidth(), 0.0000005))
							{
								var cmdAnswer = WarningForm.ShowWarning(
									String.Format("The BodyFrame object style in your ObjectStyleMaster has a column width of {0} instead of {1}. Would you like Publishing Assistant to fix this?",
									ostyleBodyFrame.TextFramePreferences.IDTextColumnFixedWidth(),
									docPrefs.DefaultColWidth),
									String.Format(Localizer.Str("The BodyFrame object style in your ObjectStyleMaster has a column width of {0} instead of {1}. Would you like Publishing Assistant to fix this?"),
									ostyleBodyFrame.TextFramePreferences.IDTextColumnFixedWidth(),
									docPrefs.DefaultColWidth),
									Localizer.Str("Warning"),
									MessageBoxButtons.YesNoCancel,
									docPrefs.Job,
									WarningForm.WarningKey.BodyFrameStyleColumnWidth);
								if (cmdAnswer == DialogResult.Yes)
								{
									ostyleBodyFrame.TextFramePreferences.TextColumnFixedWidth = docPrefs.DefaultColWidth;
								}
								else if (cmdAnswer == DialogResult.Cancel)
								{
									throw new QuietPACancel("The user had a frame width problem.");
								}
							}
						}
					}
				}

				if (ostyleIntroFrame == null)
				{
					ostyleIntroFrame = CreateNewObjectStyle("IntroFrame", idDoc);
					if (docPrefs.IsCJKJob)
					{
						// The intro frame reuses the body grid but passes false, unlike the body
						// frame, which passes true.
						SetupDefaultCJKObjectStyle(ostyleIntroFrame, docPrefs, GetNamedGridByName(DEFAULT_BODY_FRAME_NAMED_GRID_NAME, idDoc, false), 0);
					}
					else
					{
						ostyleIntroFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
						ostyleIntroFrame.TextFramePreferences.UseFixedColumnWidth = false;
						ostyleIntroFrame.EnableTextFrameGeneralOptions = true;
						ostyleIntroFrame.EnableTextFrameBaselineOptions = true;
					}
					ostyleIntroFrame.EnableTextWrapAndOthers = true;
					MySetTextWrapType(ostyleIntroFrame, "idBoundingBoxTextWrap");
				}

				if (ostyleColumnBalanceFrame == null)
				{
					ostyleColumnBalanceFrame = CreateNewObjectStyle("ColumnBalanceFrame", idDoc);
					if (docPrefs.IsCJKJob)
					{
						// No named grid is passed for column-balance and header/footer frames in
						// CJK jobs.
						SetupDefaultCJKObjectStyle(ostyleColumnBalanceFrame, docPrefs, null, 0);
					}
					else
					{
						ostyleColumnBalanceFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
						ostyleColumnBalanceFrame.EnableTextFrameGeneralOptions = true;
						ostyleColumnBalanceFrame.TextFramePreferences.VerticalJustification = InDesign.idVerticalJustification.idTopAlign;
					}
				}

				if (ostyleHeaderFooterFrame == null)
				{
					ostyleHeaderFooterFrame = CreateNewObjectStyle(HEADER_FOOTER_FRAME_STYLE_NAME, idDoc);
					if (docPrefs.IsCJKJob)
					{
						SetupDefaultCJKObjectStyle(ostyleHeaderFooterFrame, docPrefs, null, 0);
					}
					else
					{
						ostyleHeaderFooterFrame.EnableTextFrameBaselineOptions = true;
						ostyleHeaderFooterFrame.TextFramePreferences.FirstBaselineOffset = InDesign.idFirstBaseline.idLeadingOffset;
						ostyleHeaderFooterFrame.TextFramePreferences.MinimumFirstBaselineOffset = docPrefs.HeaderLeading;
						ostyleHeaderFooterFrame.TextFramePreferences.UseFixedColumnWidth = false;
						ostyleHeaderFooterFrame.EnableTextFrameGeneralOptions = true;
						// The frame's own baseline grid starts one header leading below the top of
						// the frame, matching the minimum first-baseline offset set above.
						ostyleHeaderFooterFrame.BaselineFrameGridOptions.UseCustomBaselineFrameGrid = true;
						ostyleHeaderFooterFrame.BaselineFrameGridOptions.BaselineFrameGridRelativeOption = InDesign.idBaselineFrameGridRelativeOption.idTopOfFrame;
						ostyleHeaderFooterFrame.BaselineFrameGridOptions.StartingOffsetForBaselineFrameGrid = docPrefs.HeaderLeading;
					}
				}
				// Header and footer styles are duplicates of HeaderFooterFrame that are also based
				// on it, so that style must be found or created first.
				if (ostyleHeaderFrame == null)
				{
					ostyleHeaderFrame = InheritObjectStyle(ostyleHeaderFooterFrame, HEADER_FRAME_STYLE_NAME);
				}
				if (ostyleFooterFrame == null)
				{
					ostyleFooterFrame = InheritObjectStyle(ostyleHeaderFooterFrame, FOOTER_FRAME_STYLE_NAME);
					// In vertical CJK layouts the footer story is forced to horizontal
					// orientation.
					if (docPrefs.CJKLayout == CJKLayoutEnum.Vertical)
					{
						ostyleFooterFrame.EnableStoryOptions = true;
						ostyleFooterFrame.StoryPreferences.IDSetStoryOrientation(InDesign.idHorizontalOrVertical.idHorizontal);
					}
				}

				// The hidden TOC frame and the text-variable frame both ignore text wrap, so image
				// wraps do not push their text.
				if (ostyleTocStyle == null)
				{
					ostyleTocStyle = CreateNewObjectStyle(HIDDEN_TOC_TEXT_FRAME_STYLE, idDoc);
					ostyleTocStyle.TextFramePreferences.IgnoreWrap = true;
					ostyleTocStyle.EnableTextFrameGeneralOptions = true;
				}

                if (ostyleTextVariableStyle == null)
                {
                    ostyleTextVariableStyle = CreateNewObjectStyle(TEXT_VARIABLE_STYLE_NAME, idDoc);
                    ostyleTextVariableStyle.TextFramePreferences.IgnoreWrap = true;
                    ostyleTextVariableStyle.EnableTextFrameGeneralOptions = true;
                }

            }
		}

		/// <summary>
		/// Duplicates baseStyle, renames the copy and sets BasedOn to the original. The new style
		/// therefore starts with the base style's settings and also inherits its later changes.
		/// </summary>
		private static InDesign.ObjectStyle InheritObjectStyle(InDesign.ObjectStyle baseStyle, string newName)
		{
			var newStyle = baseStyle.Duplicate();
			newStyle.Name = newName;
			newStyle.BasedOn = baseStyle;
			return newStyle;
		}

        /// <summary>
        /// Returns the chosen document paths from the book. When the dialog is not confirmed, it
        /// returns currentlySelectedDocuments, or an empty list if none were given.
        /// backupAllIllustrations is only written when the dialog returns OK or in test mode.
        /// </summary>
        public static List<string> SelectDocsInBook(PABook book, ref bool backupAllIllustrations, PublishingAssistant.PAForms.DocSelectorForm.DocSelectorModes docSelectorMode, List<string> currentlySelectedDocuments = null)
		{
			var result = new List<string>();
			// Paths come from the book contents' FullName, in book order.
			var docs = book.BookContents.IDToList<InDesign.BookContent>().Select(bookContent => bookContent.FullName).ToList();
			if (currentlySelectedDocuments != null)
			{
				result = currentlySelectedDocuments;
			}
			// A one-document book has that document preselected. When the caller passed a list,
			// result refers to the same list, so the added path also appears in result and in the
			// caller's list.
			if (docs.Count() == 1)
			{
				if (currentlySelectedDocuments == null)
				{
					currentlySelectedDocuments = new List<string>();
				}
				if (!currentlySelectedDocuments.Contains(docs[0]))
				{
					currentlySelectedDocuments.Add(docs[0]);
				}
			}
			// Test mode skips the dialog: the single path comes from UI.InputBoxResponse and the
			// backup flag from the next scripted answer.
			if (UI.TestMode)
			{
				result = new List<string> { UI.InputBoxResponse };
				backupAllIllustrations = UI.NextSuppliedResult("backup illustrations") == DialogResult.Yes;
			}
			else
			{
				using (var docSelector = new DocSelectorForm())
				{
					docSelector.DocNames = docs;
					if (currentlySelectedDocuments != null)
					{
						docSelector.DocNamesToSelect = currentlySelectedDocuments;
					}
					docSelector.Init(docSelectorMode, "");
					docSelector.PAShowDialog();
					// Only OK replaces result. Any other close of the form keeps the earlier
					// value.
					if (docSelector.DialogResult == DialogResult.OK)
					{
						result = docSelector.SelectedDocuments;
						backupAllIllustrations = docSelector.BackupAllIllustrations;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Returns false, and leaves everything open, when the current document is the book's last
		/// entry. Otherwise it moves to the next entry in book order.
		/// </summary>
		public static bool CloseCurrentAndOpenNextDocInBook(ref PADocument doc, ref PABook book, string keepOpenPath = null)
		{
			// Paths are compared as exact strings, so a difference only in letter case counts as a
			// different document.
			if (book.BookContents.IDItem(doc.FilePath).FullName != book.BookContents.IDLast().FullName)
			{
				return CloseCurrentAndOpenNamedDocInBook(ref doc, ref book, book.BookContents.IDNext(book.BookContents.IDItem(doc.FilePath)).FullName, keepOpenPath);
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Before switching, checks that neither the kept-open document nor the current one is
		/// listed in two open books. That check can throw QuietPACancel.
		/// </summary>
		public static bool CloseCurrentAndOpenFirstDocInBook(ref PADocument doc, ref PABook book, string keepOpenPath = null)
		{
			if (keepOpenPath != null)
			{
				CheckForDoublyLinkedDocument(keepOpenPath);
			}
			if (doc != null)
			{
				CheckForDoublyLinkedDocument(doc.IDDoc.FullName);
				// Already on the first document: returns true without closing or reopening
				// anything.
				if (book.BookContents.IDItem(doc.FilePath).FullName == book.BookContents.IDFirst().FullName)
				{
					return true;
				}
			}

			return CloseCurrentAndOpenNamedDocInBook(ref doc, ref book, book.BookContents.IDFirst().FullName, keepOpenPath);
		}

		/// <summary>
		/// Searches every book open in InDesign for documentPath, ignoring case. A second entry,
		/// even in the same book, raises a Yes/No prompt.
		/// </summary>
		private static void CheckForDoublyLinkedDocument(string documentPath)
		{
			string otherBook = null;
			bool dialogCanceled = false;
			foreach (InDesign.Book b in PAGlobal.IDApp.Books.IDToEnumerable())
			{
				if (dialogCanceled)
				{
					break;
				}
				foreach (InDesign.BookContent bc in b.BookContents.IDToEnumerable())
				{
					if (dialogCanceled)
					{
						break;
					}
					if (bc.FullName.ToLowerInvariant() == documentPath.ToLowerInvariant())
					{
						// The first match only records which book holds the document. A conflict
						// is reported from the second match onwards.
						if (otherBook == null)
						{
							otherBook = b.FullName;
						}
						else
						{
							var errorTest = "The following document is found in two open books. Is this a problem?" +
								"\r\n\r\n" +
								"Document:" +
								"\r\n     " + documentPath +
								"\r\n\r\n" +
								"Books:" +
								"\r\n     " + otherBook +
								"\r\n     " + b.FullName;
							var errorLoc = Localizer.Str("The following document is found in two open books. Is this a problem?") +
								"\r\n\r\n" +
								Localizer.Str("Document:") +
								"\r\n     " + documentPath +
								"\r\n\r\n" +
								Localizer.Str("Books:") +
								"\r\n     " + otherBook +
								"\r\n     " + b.FullName;
							// Yes means the duplicate is a problem and aborts through
							// QuietPACancel. No stops the scan, so later duplicates are not
							// reported.
							if (DialogResult.Yes == UI.TestableMessageBox(
								errorTest,
								errorLoc,
								Localizer.Str("Document Conflict"),
								MessageBoxButtons.YesNo, MessageBoxIcon.Hand))
							{
								throw new QuietPACancel("A document was in two books.");
							}
							else
							{
								dialogCanceled = true;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Switches to the book entry at path. Returns true when that entry is open and active, or
		/// was already the current one. Returns false when its file is missing or the
		/// active-document cache cannot produce a document.
		/// </summary>
		public static bool CloseCurrentAndOpenNamedDocInBook(ref PADocument doc, ref PABook book, string path, string keepOpenPath)
		{
			var savedDoc = doc?.FilePath;
			// When the current document is the one to keep open, it is not closed before the
			// target is opened. If both are null, dontOpen is also true, but there is no document
			// to close anyway.
			var dontOpen = savedDoc == keepOpenPath;
			InDesign.BookContent bc = null;
			if (doc != null)
			{
				bc = book.BookContents.IDItem(doc.FilePath);
			}
			// With no current document, bc is null and the null FullName never equals a real path,
			// so the target is always opened.
			if (bc?.FullName != path)
			{
				var newBookContentItem = book.BookContents.IDItem(path);
				if (!dontOpen && doc != null)
				{
					// Closes the wrapper, then saves and closes the InDesign document. Setting doc
					// to null means a failed open below leaves the caller with no document rather
					// than a closed one.
					doc.Close();
					doc.IDDoc.Close(InDesign.idSaveOptions.idYes);
					doc = null;
				}
				// The missing-file check comes after the close, so on this path the caller gets
				// false with doc already null.
				if (!File.Exists(newBookContentItem.FullName))
				{
					UI.TestableMessageBox(
						String.Format("File missing: {0}", newBookContentItem.FullName),
						String.Format(Localizer.Str("File missing: {0}"), newBookContentItem.FullName),
						Localizer.Str("Missing File"),
						MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return false;
				}
				// The opened document is not taken from the return value. Instead, doc and book
				// are read back from the active-document cache below.
				PAGlobal.IDApp.Open(newBookContentItem.FullName, true, InDesign.idOpenOptions.idDefaultValue);
				if (!ActiveCacheUtilities.ValidateAndGetActiveDocumentLocation(out doc, out book) || doc == null)
				{
					UI.TestableMessageBox(
						String.Format("Could not open: {0}", newBookContentItem.FullName),
						String.Format(Localizer.Str("Could not open: {0}"), newBookContentItem.FullName),
						Localizer.Str("Could not Open"),
						MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return false;
				}
				// Makes the first page active in the newly opened document.
				MySetActivePage(doc.IDDoc.Pages.IDFirst());
			}
			return true;
		}

		/// <summary>
		/// Turns the parent story's optical margin alignment on or off to match docPrefs.OMA. The
		/// margin size is only touched when alignment changes and is switched on.
		/// </summary>
		public static void SetupOMA(IDTextFrame tf, PADocPreferences docPrefs, InDesign.Document iddoc)
		{
			InDesign.Story s = tf.ParentStory;
			if (s.StoryPreferences.OpticalMarginAlignment != docPrefs.OMA)
			{
				s.StoryPreferences.OpticalMarginAlignment = docPrefs.OMA;
				if (docPrefs.OMA)
				{
					var bodyLeading = docPrefs.BodyLeadingInPoints;
					// The size is set to the body leading in points unless it is already close to
					// it, which avoids rewriting a value that matches.
					if (!MathUtilities.PrettyDarnClose(s.StoryPreferences.IDOpticalMarginSize(), bodyLeading))
					{
						s.StoryPreferences.OpticalMarginSize = bodyLeading;
					}
				}
			}
		}

		/// <summary>
		/// The three lookups rely on IDItemOrNull, so a missing name gives false or null instead of
		/// an exception.
		/// </summary>
		public static bool ObjectStyleExists(string styleName, InDesign.Document idDoc)
		{
			return idDoc.ObjectStyles.IDItemOrNull(styleName) != null;
		}

		public static InDesign.ParagraphStyle GetParaStyle(string styleName, InDesign.Document idDoc)
		{
			return idDoc.ParagraphStyles.IDItemOrNull(styleName);
		}

		public static InDesign.CharacterStyle GetCharStyle(string styleName, InDesign.Document idDoc)
		{
			return idDoc.CharacterStyles.IDItemOrNull(styleName);
		}

		/// <summary>
		/// Looks on the applied master for the page on the same side (left, right or single) as pg,
		/// and searches only that page for the labelled frame.
		/// </summary>
		public static IDTextFrame FindMasterPageFrame(InDesign.Page pg, string tfName, bool idMEInstalled, bool rtlPageBinding, bool matchPartialName = false)
		{
			foreach (InDesign.Page mpg in pg.IDAppliedMaster().Pages.IDToList<InDesign.Page>())
			{
				if (mpg.Side == pg.Side)
				{
					return GetFrameByLabel(tfName, mpg, matchPartialName);
				}
			}
			// Reached only when no master page shares pg's side.
			throw new System.NotSupportedException();
		}

		/// <summary>
		/// Each entry is expected to be a picture frame two levels below its group. The group's
		/// bottom wrap offset (index 2) is set to 0 and the other three sides are kept.
		/// </summary>
		public static void ResetPicOffsets(List<object> figs)
		{
			foreach (object picFrame in figs)
			{
				// The double Parent climbs from the frame to the group. The cast fails if the
				// grandparent is not a Group.
				var picGroup = (InDesign.Group)IDO.Parent(IDO.Parent(picFrame));
				var currentOffset = MyTextWrapOffset(picGroup.TextWrapPreferences.TextWrapOffset);
				currentOffset[2] = 0;
				picGroup.TextWrapPreferences.TextWrapOffset = currentOffset;
			}
		}

		/// <summary>
		/// Opens the document without prompts and updates each out-of-date link whose file exists.
		/// Links whose files are missing are left as they are.
		/// </summary>
		public static InDesign.Document OpenAndRelinkIDDocument(string documentName)
		{
			// Turns off InDesign dialogs so that opening and updating do not stop for user input.
			// This setting is not put back by this method.
			PAGlobal.IDApp.ScriptPreferences.UserInteractionLevel = InDesign.idUserInteractionLevels.idNeverInteract;
			IDBugFixUtilities.IDSleep(500);
			InDesign.Document docToRepair = OpenDocumentAndWindow(documentName);
			int ctLinks = docToRepair.Links.Count;
			// InDesign collections are 1-based, so indexing runs from 1 to Count inclusive.
			for (int i = 1; i <= ctLinks; i++)
			{
				InDesign.Link gfxLink = ((InDesign.Link)docToRepair.Links.Item(i));
				// The label of the link's parent is read before any update and written back
				// afterwards, so it keeps the label it had before the update.
				string naniReallyWantedToCallThisScrap = IDO.Label(gfxLink.Parent);
				// Only links whose file is on disk are considered, and among those only
				// out-of-date ones are updated.
				if (File.Exists(gfxLink.FilePath.ToString()))
				{
					if (gfxLink.Status == InDesign.idLinkStatus.idLinkOutOfDate)
					{
						gfxLink.Update();
					}
				}
				IDO.SetLabel(gfxLink.Parent, naniReallyWantedToCallThisScrap);
			}
			return docToRepair;
		}
	}
}
