' Fills the Tag property of the job-specification form's labels and link labels with help text,
' one assignment per control, grouped by the tab each setting sits on. Every text is passed as
' English to Localizer.Str from the imported NetLoc namespace, and the returned string is what
' gets stored. Settings measured in millimetres or points get a unit note appended, built once at
' the top of SetLabelsTagData from a single format string and reused. A few controls copy another
' control's Tag instead of getting their own text, so those lines depend on the source control
' having been filled earlier in the same method. Statements run strictly in source order, so when
' one control is assigned more than once, the last assignment is the one it keeps.
Imports NetLoc

Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
	Inherits Form

#Region "Set Tooltips - SetLabelsTagData"
	''' -------------------------------------------------------------------------------------------------
	''' <summary>
	''' Fills the tag of the label with longer text that is to be used as tooltip.
	''' The longer text is stored in the resource files
	''' </summary>
	''' -------------------------------------------------------------------------------------------------
	Private Sub SetLabelsTagData()
		' The unit note is fetched through Localizer.Str once, with a {0} placeholder, so a
		' translation can place the unit name wherever its grammar needs it. The same localized
		' pattern then serves both unit strings below. A translation must keep the braces
		' balanced: String.Format throws a FormatException on a malformed placeholder, and that
		' would stop the method before any Tag is set.
		Dim strUnits As String = Localizer.Str("(default units: {0})")
		' Worked example with the English pattern: String.Format("(default units: {0})", "mm")
		' yields "(default units: mm)". The unit names "mm" and "pt" are passed as literals and
		' are not localized. If a translation dropped {0}, the note would still appear, just
		' without a unit name.
		Dim mmUnits As String = String.Format(strUnits, "mm")
		' mmUnits and ptUnits are shared by every measured setting in the rest of the method, so
		' rewording the pattern above changes every unit note on every tab at once.
		Dim ptUnits As String = String.Format(strUnits, "pt")

#Region "Basics Tab"
		' Yes/No and choice settings get no unit suffix. Only text for a measurement has mmUnits
		' or ptUnits concatenated after it.
		LabelppColumnGutterRule.Tag = Localizer.Str("Enter Yes to draw vertical line in the column gutter. Enter No to disable the gutter rule.")
		' Concatenating vbCrLf before the unit note puts it on a line of its own under the help
		' text, e.g. "...e.g. .75 _not_ 3/4." followed by "(default units: mm)" on the next line.
		' Page geometry (gutters, margins, page size) uses millimetres throughout this tab.
		LabelppColumnGutter.Tag = Localizer.Str("Enter the gutter size (the space between the columns). This is ignored if a 1 column format is chosen. Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		LabelppNumberOfColumns.Tag = Localizer.Str("Enter the number of columns for body text. Enter 1 for single column, 2 for double column.")
		LabelppMarginOutside.Tag = Localizer.Str("Enter the outside margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		LabelppMarginInside.Tag = Localizer.Str("Enter the inside margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		LabelppMarginBottom.Tag = Localizer.Str("Enter the bottom margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		LabelppMarginTop.Tag = Localizer.Str("Enter the top margin. Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		' Page height and width use a larger example value (8.5) than the margins (.75), but they
		' carry the same millimetre note as the other geometry fields.
		LabelppPageHeight.Tag = Localizer.Str("Enter the page height. Specify partial values with decimals, e.g. 8.5 _not_ 8 1/2.") + vbCrLf + mmUnits
		LabelppPageWidth.Tag = Localizer.Str("Enter the page width. Specify partial values with decimals, e.g. 8.5 _not_ 8 1/2.") + vbCrLf + mmUnits
		' Type measures (leading and font size) carry the point note instead of the millimetre
		' one. The same split holds for every heading, note and table spacing field further down.
		LabelppSpacingInterline.Tag = Localizer.Str("Enter the size of the line spacing (leading) to use for body text.") + vbCrLf + ptUnits
		LabelppFontSize.Tag = Localizer.Str("Enter the size of the font to use for body text.") + vbCrLf + ptUnits
		' Font name, script and verse-format settings are choices, not measurements, so their text
		' is stored without any unit line.
		LabelppFontName.Tag = Localizer.Str("Select the font family to use for this publication. The drop down menu presents a list of fonts recognized by InDesign on your system. In the secondary menu to the right of the Font Name selection, specify the type style name to be used for the default body text (e.g. Regular, Normal, Book etc).")
		LabelppSingleChapterBookHideChapterNum.Tag = Localizer.Str("When a book has only one chapter, do you want to hide the chapter number or show the chapter number?")
		LabelppChapterNumberScriptName.Tag = Localizer.Str("Select the script to be used to display chapter numbers.")
		LabelppVerseFormatRaised.Tag = Localizer.Str("Make default format for verse numbers raised above base line?")
		LabelppVerseFormatBold.Tag = Localizer.Str("Make format for verse numbers bold?")
		LabelppVerseNumberScriptName.Tag = Localizer.Str("Select the script to be used to display verse numbers.")

        ' *** Heading tags
        LabelppSpacingTitleCenteredChapterMarginBottom.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the amount of space to include after Centered Chapter Numbers.") + vbCrLf + ptUnits
		' The Centered Chapter group follows a fixed pattern shared by the Sub Section, Major
		' Section and Section groups below: margin bottom, margin top, interline and size. Each
		' reads "Leave blank to use a default" and ends with ptUnits, and only the heading name
		' differs between groups.
		LabelppSpacingTitleCenteredChapterMarginTop.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the amount of space to include before Centered Chapter Numbers.") + vbCrLf + ptUnits
		LabelppSpacingTitleCenteredChapterInterline.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the line spacing to use for Centered Chapter Numbers.") + vbCrLf + ptUnits
		LabelppFontTitleCenteredChapterSize.Tag = Localizer.Str("Leave blank to use a default based on the body text font size. Otherwise, enter the size of the font to use for Centered Chapter Numbers.") + vbCrLf + ptUnits
        ' The style selector in each heading group gets plain text with no unit note, unlike the
        ' four spacing and size fields above it.
        LabelppFontTitleCenteredChapterStyle.Tag = Localizer.Str("Select a font style for Centered Chapter Numbers.")
		' The Psalms and non-Psalms chapter-number texts are written as a complementary pair, one
		' covering only Psalms and one covering every book except Psalms. Rewording one without
		' the other would leave the two descriptions out of step.
		LabelppPsalmsChapterNumber.Tag = Localizer.Str("This option applies to Psalms. Select 'Drop Cap' to display drop cap Psalm numbers. Select 'Centered' to display centered Psalm headings.")
		LabelppChapterNumber.Tag = Localizer.Str("This option applies to all books _except_ Psalms. Select 'Drop Cap' to display drop cap chapter numbers. Select 'Centered' to display centered chapter headings.")

		' The Sub Section group adds an alignment question and a separate reference-size field to
		' the four-field spacing pattern, and both are repeated for the Major Section and Section
		' groups.
		LabelppSpacingTitleSubSectionMarginBottom.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the amount of space to include after Sub Section headings.") + vbCrLf + ptUnits
		LabelppSpacingTitleSubSectionMarginTop.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the amount of space to include before Sub Section headings.") + vbCrLf + ptUnits
		LabelppSpacingTitleSubSectionInterline.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the line spacing to use for Sub Section headings.") + vbCrLf + ptUnits
		LabelppFontTitleSubSectionSize.Tag = Localizer.Str("Leave blank to use a default based on the body text font size. Otherwise, enter the size of the font to use for Sub Section headings.") + vbCrLf + ptUnits
		' This alignment question is the identical English literal used for the Major Section and
		' Section groups, so all three pass the same argument to Localizer.Str.
		LabelppAlignTitleSubSection.Tag = Localizer.Str("Align heading in center of column? (Answer No to align 'start')")
        ' Font-and-style selectors here are LinkLabel controls rather than Labels, but their Tag
        ' is filled the same way, so both control kinds carry help text in the same property.
        LinkLabelppFontTitleSubSectionFontName.Tag = Localizer.Str("Select a font and style for Sub Section headings.")
		LabelppFontTitleSubSectionReferenceSize.Tag = Localizer.Str("Leave blank to use a default based on the body text font size. Otherwise, enter the size of the font to use for Sub Section references.") + vbCrLf + ptUnits
        LabelppFontTitleSubSectionReferenceStyle.Tag = Localizer.Str("Select a font style for sub section references.")

        ' The Major Section group mirrors the Sub Section group field for field. Keeping the
        ' wording parallel means a change to one group's text usually belongs in the other groups
        ' too.
        LabelppSpacingTitleMajorSectionMarginBottom.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the amount of space to include after Major Section headings.") + vbCrLf + ptUnits
		LabelppSpacingTitleMajorSectionMarginTop.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the amount of space to include before Major Section headings.") + vbCrLf + ptUnits
		LabelppSpacingTitleMajorSectionInterline.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the line spacing to use for Major Section headings.") + vbCrLf + ptUnits
		LabelppFontTitleMajorSectionSize.Tag = Localizer.Str("Leave blank to use a default based on the body text font size. Otherwise, enter the size of the font to use for Major Section headings.") + vbCrLf + ptUnits
		LabelppAlignTitleMajorSection.Tag = Localizer.Str("Align heading in center of column? (Answer No to align 'start')")
        LinkLabelppFontTitleMajorSectionFontName.Tag = Localizer.Str("Select a font and style for Major Section headings.")
		LabelppFontTitleMajorSectionReferenceSize.Tag = Localizer.Str("Leave blank to use a default based on the body text font size. Otherwise, enter the size of the font to use for Major Section references.") + vbCrLf + ptUnits
        LabelppFontTitleMajorSectionReferenceStyle.Tag = Localizer.Str("Select a font style for major section references.")

        ' Main Titles have only a size and a font-and-style entry, without the margin, interline
        ' and alignment fields of the section heading groups.
        LabelppTitleMainSize.Tag = Localizer.Str("Leave blank to use a default based on the body text font size. Otherwise, enter the size of the font to use for Main Titles.") + vbCrLf + ptUnits
        LinkLabelppTitleMainFontNameAndStyle.Tag = Localizer.Str("Enter the font and style to be used for the Main Title")

		' The Section group is the last instance of the heading pattern. Its reference-style text
		' names "Section heading references", which differs slightly from the other two groups'
		' "section references".
		LabelppSpacingTitleSectionMarginBottom.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the amount of space to include after Section headings.") + vbCrLf + ptUnits
		LabelppSpacingTitleSectionMarginTop.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the amount of space to include before Section headings.") + vbCrLf + ptUnits
		LabelppSpacingTitleSectionInterline.Tag = Localizer.Str("Leave blank to use a default based on the body text line spacing (leading). Otherwise, enter the line spacing to use for Section headings.") + vbCrLf + ptUnits
		LabelppFontTitleSectionSize.Tag = Localizer.Str("Leave blank to use a default based on the body text font size. Otherwise, enter the size of the font to use for Section headings.") + vbCrLf + ptUnits
		LabelppAlignTitleSection.Tag = Localizer.Str("Align heading in center of column? (Answer No to align 'start')")
        LinkLabelppFontTitleSectionFontName.Tag = Localizer.Str("Select a font and style for Section headings.")
		LabelppFontTitleSectionReferenceSize.Tag = Localizer.Str("Leave blank to use a default based on the body text font size. Otherwise, enter the size of the font to use for Section references.") + vbCrLf + ptUnits
        LabelppFontTitleSectionReferenceStyle.Tag = Localizer.Str("Select a font style for Section heading references.")
#End Region

#Region "Footnotes Tab"
		' The footnote gutter settings parallel the body-column gutter on the Basics tab, and the
		' gutter width again takes the millimetre note.
		LabelppNoteGutterRule.Tag = Localizer.Str("Enter Yes to draw vertical line in the footnote column gutter. Enter No to disable the gutter rule. (Not available if single column.)")
		LabelppNoteFrameGutterWidth.Tag = Localizer.Str("Enter the note gutter size (the space between the columns). This is ignored if a 1 column format is chosen. Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		LabelppNoteFrameStyle.Tag = Localizer.Str("Indicate the desired style for the footnote frame.")
		' Two paragraphs are joined by two vbCrLf so a blank line separates them. Each paragraph
		' is its own Localizer.Str call, so each is translated as a separate string. The doubled
		' quotes inside the literal produce one literal quote character around the style name.
		LabelppNoteRule.Tag = Localizer.Str("Enter Yes to draw a horizontal line between the body text and notes. Enter No to disable.") + vbCrLf + vbCrLf + Localizer.Str("The appearance of the rule added between body text and notes can be adjusted by editing the properties of the paragraph style named ""note frame rule"" within InDesign. This can be done after Publishing Assistant has finished generating a formatted document.")
		LabelppFootnoteReferenceFontStyle.Tag = Localizer.Str("Select a font style to use for references in footnotes.")
		LabelppCrossReferenceCallerFontStyle.Tag = Localizer.Str("Select a font style to use for cross reference callers.")
		LabelppFootnoteCallerFontStyle.Tag = Localizer.Str("Select a font style to use for footnote callers")
        ' Note text size and leading take the point note, matching the body text size and leading
        ' on the Basics tab.
        LabelppSpacingInterlineNotes.Tag = Localizer.Str("Enter the size of the line spacing (leading) to use for note text (footnotes and cross-references).") + vbCrLf + ptUnits
        LabelppFontSizeNotes.Tag = Localizer.Str("Enter the size of the font to use for note text (footnotes and cross-references).") + vbCrLf + ptUnits
        LabelppTypesetXRefs.Tag = Localizer.Str("Enter Yes to typeset cross references. Enter No to prevent cross references from being typeset.")
		LabelppTypesetFNotes.Tag = Localizer.Str("Enter Yes to typeset footnotes. Enter No to prevent footnotes from being typeset.")
		' This uses the same two-paragraph layout as the note rule above: the second paragraph,
		' separated by a blank line, explains a manual alternative and carries no unit note.
		LabelppSpaceBetweenFtAndXt.Tag = Localizer.Str("Enter Yes to add a blank line between the footnotes and cross references.") + vbCrLf + vbCrLf + Localizer.Str("If you require whitespace between footnotes and cross-references, but less than a full line, enter No. Once you have generated a formatted document within InDesign, edit the paragraph style named ""x"". Select the 'Indents and Spacing' options, and configure the required amount of 'Space Before'.")
        LabelppNoteOnNewline.Tag = Localizer.Str("Enter Yes to force each footnote to start on a new line. Enter No to allow footnotes to start on the same line as a previous footnote on the same page (with white space between).")
        ' The hyphenation settings are all link labels with plain text and no unit suffix,
        ' including the hyphenation zone, even though that setting describes an amount of space.
        LabelppHyphenation.Tag = Localizer.Str("Select the language to use for hyphenation.")
        LinkLabelppHyphenateWordsWithAtLeast.Tag = Localizer.Str("Specify the minimum number of characters for hyphenated words.")
        LinkLabelppHyphenateAfterFirst.Tag = Localizer.Str("Specify the minimum number of characters at the beginning of a word that can be broken by a hyphen. For example, by specifying 3 for these values, aromatic would be hyphenated as aro‑ matic instead of ar‑ omatic.")
        LinkLabelppHyphenateBeforeLast.Tag = Localizer.Str("Specify the minimum number of characters at the end of a word that can be broken by a hyphen. For example, by specifying 3 for these values, aromatic would be hyphenated as aroma- tic instead of aromat‑ ic.")
        ' The text states that zero means unlimited hyphens. That meaning comes only from the help
        ' text; nothing in this method interprets or checks the value.
        LinkLabelppHyphenLimit.Tag = Localizer.Str("Specify the maximum number of hyphens that can appear on consecutive lines. Zero means unlimited hyphens.")
        LinkLabelppHyphenationZone.Tag = Localizer.Str("Specify the amount of white space allowed at the end of a line of unjustified text before hyphenation begins. This option applies only when you’re using the Single-line Composer with nonjustified text.")
        LinkLabelppHyphenateCapitalizedWords.Tag = Localizer.Str("To prevent capitalized words from being hyphenated, select 'No'. Note! InDesign does not support a setting of 'No' when using discretionary hyphens (hyphenatedWords.txt)")
        LinkLabelppHyphenateLastWord.Tag = Localizer.Str("To prevent last words in paragraphs from being hyphenated, select 'No'.")
        LinkLabelppHyphenateAcrossColumns.Tag = Localizer.Str("To prevent words from being hyphenated across a column, frame, or page, select 'No'.")
#End Region

#Region "Justification Tab"

		' The Justification tab fills three triads (glyph scale, letter spacing, word spacing),
		' each with a stretch, squash and basic label. The help text states the ordering rule
		' stretch >= basic >= squash.
		LinkLabelppDisable1stParaIndent.Tag = Localizer.Str("Select 'Yes' to disable the 1st line indent in paragraphs immediately following section headings.")

		' Worked example from the texts: glyph stretch 105, basic 100, squash 95 satisfies the
		' stated ordering. The ordering appears only in these strings; this method performs no
		' check on entered values.
		LabelppSpacingGlyphScaleStretch.Tag = Localizer.Str("Configuration for the maximum amount which the size of the glyphs can be scaled, specified as a percentage. (eg. 105) Must be more than or equal to desired.")
		LabelppSpacingGlyphScaleSquash.Tag = Localizer.Str("Configuration for the minimum amount which the size of the glyphs can be scaled, specified as a percentage. (eg. 95) Must be less than or equal to desired.")
		LabelppSpacingGlyphScaleBasic.Tag = Localizer.Str("Configuration for the desired (optimal) size of the glyphs, specified as a percentage (eg. 100 = normal).")

		' Letter spacing is stated as a percentage of an em, so the examples can be negative:
		' stretch 5, basic 0, squash -5 keeps stretch >= basic >= squash.
		LabelppSpacingLetterStretch.Tag = Localizer.Str("Configuration for the maximum amount which the space between letters can be expanded (stretched), specified as a percentage of an em space (eg. 5). Must be more than or equal to desired.")
		LabelppSpacingLetterSquash.Tag = Localizer.Str("Configuration for the minimum amount which the space between letters can be reduced, specified as a percentage of an em space (eg. -5). Must be less than or equal to desired.")
		LabelppSpacingLetterBasic.Tag = Localizer.Str("Configuration for the desired (optimal) size of the space that is used between letters, specified as a percentage of an em space (usually zero).")

		' Word spacing is a percentage of a normal space: the examples 125 / 100 / 75 follow the
		' same ordering as the two triads above.
		LabelppSpacingWordStretch.Tag = Localizer.Str("Configuration for the maximum amount which the space between words can be expanded, specified as a percentage of a space. (eg. 125) Must be more than or equal to desired.")
		LabelppSpacingWordSquash.Tag = Localizer.Str("Configuration for the minimum amount which the space between words can be reduced, specified as a percentage of a space (eg. 75). Must be less than or equal to desired.")
		LabelppSpacingWordBasic.Tag = Localizer.Str("Configuration for the desired (optimal) size of the space that is used between words, specified as a percentage of a space (eg. 100 = normal spaceband).")

#End Region

#Region "Running Headers Tab"
		' The Running Headers tab covers the first-page number, the separators and the header font
		' size. Only the size is a measurement, so only it gets a unit note.
		LabelppShowPageNumberFirstPage.Tag = Localizer.Str("For the first page of each book, select 'Yes' to show the page number at the bottom of the page or select 'No' to hide the page number.")
		LabelppRunningHeaderChapterVerseSeparator.Tag = Localizer.Str("Enter the separator to be used between chapter/verse. Usually a colon ':' or a period '.'")
		' Only this tab's font size carries ptUnits. This string is also copied verbatim into an
		' Alignment Helper link label further down, so rewording it changes both places.
		LabelppFontRunningHeaderSize.Tag = Localizer.Str("Leave this blank to use the job's default point size. Enter the size of the font to use for header text.") + vbCrLf + ptUnits
		' The three separator texts list the same keywords (emdash, endash, figurespace) and
		' differ in which kind of reference range they apply to and in the usual default.
		LabelppRunningHeaderNonConsecutiveSeparator.Tag = Localizer.Str("Enter the separator to be used between non-consecutive references that include a chapter range. Eg. MAT 3--4 or MAT 3.23--4.16. Enter 'emdash', or 'endash' or 'figurespace' or the actual character you want to use. This is normally an endash.")
		LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Tag = Localizer.Str("Enter the separator to be used between non-consecutive references that do not include a chapter range. Eg. MAT 3.5-23. Enter 'emdash', or 'endash' or 'figurespace' or the actual character you want to use. This is normally a short dash (hyphen).")
		LabelppRunningHeaderConsecutiveSeparator.Tag = Localizer.Str("Enter the separator to be used between consecutive references. Enter 'emdash', or 'endash' or 'figurespace' or the actual character you want to use. This is normally a comma figurespace ',figurespace'. ")
		LabelppHeaderLabelsFontStyle.Tag = Localizer.Str("Select a font style to use for labels in table headers.")
#End Region

#Region "Special Orientations Tab"

		' The #Region directives only group source lines and have no effect when the method runs.
		' The Special Orientations region holds many settings beyond orientation, in no particular
		' tab order.
		LabelppChineseJapaneseLayout.Tag = Localizer.Str("Enter None if not a Chinese or Japanese text. Otherwise enter layout direction. Currently only None and Horizontal are supported.")
		LabelppCJKNoteStyle.Tag = Localizer.Str("Do you want inline footnotes or footnotes at the bottom of the page?")
		LabelppHorizontalScaling.Tag = Localizer.Str("Leave blank to use a default of 100%. Enter the percentage of desired horizontal scaling.")

		' The concordance settings are plain choices and counts, with no unit notes.
		LabelppConcNumberOfColumns.Tag = Localizer.Str("Enter the number of columns for the concordance/names index.")
		LabelppConcContinuationChar.Tag = Localizer.Str("Specify the character(s) to be used to indicate a heading continuation. Leave blank for none.")
		LabelppConcContinueKeyword.Tag = Localizer.Str("When a section following a heading breaks, do you want the heading to be shown again at the next column top?")
		LabelppConcordance.Tag = Localizer.Str("Are you publishing the output from the Concordance Builder or the Names Index Builder tools?")

		' The diglot texts refer to a primary and a secondary project. The secondary project's
		' column width is the only diglot measurement and gets its unit note further down.
		LabelppDiglotRespectVersification.Tag = Localizer.Str("Should PA use versification differences when aligning verses?")
		LabelppDiglotSecondaryProjectJob.Tag = Localizer.Str("Select the typesetting job to use for the secondary project (2nd column)")
		LabelppDiglotColumnLayout.Tag = Localizer.Str("Select the column layout for the pages. You can layout every page the same way or you can mirror the pages.")
		LabelppDiglotSecondaryProject.Tag = Localizer.Str("Select the project to use for the secondary project (2nd column)")
		LabelppDiglot.Tag = Localizer.Str("Are you publishing a Diglot?")
		LabelppDiglotPgNumSource.Tag = Localizer.Str("Select the source of the page numbers. You can choose the 'Primary Text' or the 'Secondary Text'.")

		' Page binding, paragraph justification, kashidas and digit settings are all choice lists,
		' so none has a unit suffix.
		LabelppPageBinding.Tag = Localizer.Str("Select the direction of the page binding. Must be running InDesign version CS3 or higher")
		LabelppParagraphJustification.Tag = Localizer.Str("Naskh applies Naskh justification rules. Arabic uses an InDesign algorithm. Standard uses the current word and letter spacing parameters (Text Spacing tab) to create justified paragraphs.")
		LabelppKashidas.Tag = Localizer.Str("Kashida is a typographic effect that justifies lines of text by elongating characters.")
		LabelppHindiDigits.Tag = Localizer.Str("The Default setting indicates that InDesign will use numbers in the same language as that of the previous character.  You can also choose to use Arabic, Hindi, or Farsi numbers.")

        ' The InDesign version and the bold, italic and bold italic typeface-name settings are
        ' free text or choices, so none has a unit note.
        LabelppIDVersion.Tag = Localizer.Str("Select the InDesign version that you will be using for this job.")
		LabelppBoldFontName.Tag = Localizer.Str("Enter the typeface name for _Bold_ text in the default font. If the font does not contain a bold typeface, enter the name of the typeface you would like to substitute when bold is requested, e.g. Regular.")
		LabelppBoldItalicFontName.Tag = Localizer.Str("Enter the typeface name for _Bold Italic_ text in the default font. If the font does not contain an italic typeface, enter the name of the typeface you would like to substitute when bold italics are requested, e.g. Regular, Bold, or Italic.")
		LabelppChapterString.Tag = Localizer.Str("This option applies to all books _except_ Psalms. For dropcap chapter numbers leave blank. Otherwise enter the string which is to precede the chapter number, e.g. Capitulo. The chapter number will be displayed as a type of heading.")
		LabelppCharacterDirection.Tag = Localizer.Str("Normally select Default to let InDesign handle bi-directional text. However, it might happen that the flow of text doesn't look exactly as you want. For example, some parenthesis, brackets, or numbers might appear in the reversed order.")
		' The gutter rule offsets accept signed values: negative raises and positive lowers. They
		' take the millimetre note like the other page geometry.
		LabelppColumnGutterRuleBottomOffset.Tag = Localizer.Str("Enter the amount to offset the bottom of the vertical gutter rule. A negative value raises the bottom of the rule and a positive value lowers it.  Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		LabelppColumnGutterRuleTopOffset.Tag = Localizer.Str("Enter the amount to offset the top of the vertical gutter rule. A negative value raises the top of the rule and a positive value lowers it.  Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		LabelppConcContinuationCharLoc.Tag = Localizer.Str("Specify the location for the continuation character. Note! When continuing a heading at the top of the column, a character is usually included before or after the heading to indicate the continuation of the section.")
		LabelppDiacriticPositioning.Tag = Localizer.Str("When using an OpenType font in your layout you can use the OpenType setting to use the position specified by the Font designer. However, you can force InDesign to use its own algorithm to position the diacritics.")
		' Five separately localized paragraphs, one per alignment option, are joined with double
		' vbCrLf so each option reads as its own block with a blank line between.
		LabelppDiglotAlignmentOptions.Tag = Localizer.Str("Select 'Align Chapters' if you want the chapters to be lined up between the two columns. This alignment will be performed by adding space before the chapter in one column so that it is even with the start of the same chapter in the opposite column.") + vbCrLf + vbCrLf + Localizer.Str("Select 'Align Chapters and Verse Paragraphs' if you want chapters and matching verse paragraphs to be aligned between the two columns.") + vbCrLf + vbCrLf + Localizer.Str("Select 'Align Chapters and Section Breaks' if you want chapters and matching verse paragraphs with section headings to be aligned between the two columns.") + vbCrLf + vbCrLf + Localizer.Str("Select 'Align Top of Columns' to match references at the top of the columns without aligning chapters or verses.") + vbCrLf + vbCrLf + Localizer.Str("Select 'None' to not perform any alignment.")
		LabelppDiglotFnFrameAtBottom.Tag = Localizer.Str("Select 'Yes' if you want footnotes at the bottom of the page with whitespace between the notes and the body. Select 'No' if you want the footnotes placed directly under the body with whitespace between the notes and the bottom of the page.")
		LabelppDiglotRunningHeaderSource.Tag = Localizer.Str("Select the source of the running headers. You can choose the 'Primary Text', the 'Secondary Text', or you can choose to have the source presented in the running headers alternate between the two texts by choosing 'Text In Page Outside Column'. This will cause the left page to use the Primary source and the right page to use the Secondary source.")
		' The text says percentages or absolute values are accepted, with 0 or blank meaning 50%,
		' yet the millimetre note is still appended on its own line. The note describes the
		' default unit only.
		LabelppDiglotSecondaryProjectColWidth.Tag = Localizer.Str("Enter the column width for the secondary project (2nd column). Enter percentages (45%) or absolute values (12p). Entering 45% makes the secondary project's column 45% of the page's available text width. Enter partial values with decimals, e.g. 42.5 _not_ 40 1/2. A value of 0 or blank will be interpreted as 50%.") + vbCrLf + mmUnits
		' VB string literals have no backslash escapes, so "\fr" is stored as a literal backslash
		' followed by "fr". The second paragraph is localized separately and follows a blank line.
		LabelppFootnoteIncludeReference.Tag = Localizer.Str("Enter Yes to display the source reference at the beginning of the footnote (after the caller). Enter No to _omit_ the source reference from the footnote text. Entering Yes will only have an effect if the source text includes a footnote reference element (i.e. USFM \fr).") + vbCrLf + vbCrLf + Localizer.Str("A tool is available in Paratext which can insert footnote references into the project text for you. In Paratext 6 go to Checking > Publishing > Insert Footnote References. In Paratext 7 you will find this tool located at Checking > Paratext 6 Checks > Publishing.")
		LabelppItalicFontName.Tag = Localizer.Str("Enter the typeface name for _Italic_ text in the default font. If the font does not contain an italic typeface, enter the name of the typeface you would like to substitute when italics are requested, e.g. Regular.")

		LabelppKern.Tag = Localizer.Str("Kerning is the process of adding or subtracting space between specific pairs of characters. Optical kerning adjusts the spacing between adjacent characters based on their shapes. Metrics kerning uses kerning pair tables, which are defined in the font.")
		' The trailing + operators let one assignment span three source lines through implicit
		' line continuation. The result is three localized paragraphs separated by blank lines.
		LabelppNRComposer.Tag = Localizer.Str("The 'paragraph composer' is the component in InDesign which handles the process of collecting words and lines of text into completed paragraphs. It evaluates possible breaks, and chooses those that best support the hyphenation and justification options you’ve specified for a given paragraph.") + vbCrLf + vbCrLf +
										   Localizer.Str("The 'Adobe Paragraph Composer' considers a collection of possible breakpoints for an entire paragraph, and can optimize earlier lines in the paragraph in order to eliminate especially unattractive breaks later on. This results in more even spacing with fewer hyphens. The 'Adobe Single Line Composer' uses the traditional approach to composing text one line at a time, and may be useful if you find that many manual line break changes are required later in your project.") + vbCrLf + vbCrLf +
										   Localizer.Str("InDesign versions prior to CS4 did not provide sufficient support for 'complex script' fonts. If you are working with a complex script (or latin script requiring multiple levels of stacked diacritics) in CS2 or CS3, select the 'Non-Roman Composer'. The 'Non-Roman Composer' uses a custom Uniscribe based paragraph composer developed for Publishing Assistant users. If you are working with a complex script in CS4, Adobe provides new 'World-Ready' paragraph composers which provide the necessary support for complex script fonts, and are the recommended options.")
		' The optical margin alignment text is a single paragraph, and the underscores around W
		' are part of the literal, as elsewhere in this method.
		LabelppOMA.Tag = Localizer.Str("Punctuation marks and letters such as _W_ can make the left or right edges of a column appear to be misaligned. Optical Margin Alignment controls whether punctuation marks (such as periods, commas, quotation marks, and dashes) and edges of letters (such as W and A) hang outside the text margins, so that the type looks aligned.")
		' Paragraph justification is a Yes/No choice, so its text ends without a unit line.
		LabelppParJustify.Tag = Localizer.Str("Enter Yes for justified paragraphs. Enter No for ragged right paragraphs. The last line of a paragraph is never justified. It is assumed that some paragraph elements are never justified (e.g. headings, poetic lines).")
		LabelppPsalmString.Tag = Localizer.Str("This option applies to Psalms. For dropcap chapter numbers leave blank. Otherwise enter the string which is to precede the chapter number, e.g. Capitulo. The chapter number will be displayed as a type of heading.")
		LabelppChapterString.Tag = Localizer.Str("This option applies to books other than Psalms. For dropcap chapter numbers leave blank. Otherwise enter the string which is to precede the chapter number, e.g. Capitulo. The chapter number will be displayed as a type of heading.")
		' The running header space uses the millimetre note. This Tag is later copied as is into
		' an Alignment Helper link label, so this line must keep running before that copy.
		LabelppRunningHeaderSpaceBelow.Tag = Localizer.Str("Leave this empty to default to 1 line of space between the running header and the top of the body frame, or enter a value. This value also affects footers. Specify partial values with decimals, e.g. .75 _not_ 3/4.") + vbCrLf + mmUnits
		' Table spacing defaults to half the body leading according to the text. For 12 pt
		' leading, a blank field would mean 6 pt before and after tables. The value takes the
		' point note.
		LabelppTableSpaceAfter.Tag = Localizer.Str("Leave blank to use a default of 1/2 of the body text line spacing (leading). Otherwise, enter the amount of space to include after tables. Specify partial values with decimals, e.g. 8.5 _not_ 8 1/2.") + vbCrLf + ptUnits
		LabelppTableSpaceBefore.Tag = Localizer.Str("Leave blank to use a default of 1/2 of the body text line spacing (leading). Otherwise, enter the amount of space to include before tables. Specify partial values with decimals, e.g. 8.5 _not_ 8 1/2.") + vbCrLf + ptUnits
		' Five paragraphs are concatenated with blank lines between them, each through its own
		' Localizer.Str call, covering the template, 'Current', 'None', template creation and a
		' pointer to the user guide.
		LabelppUseSavedStylesheet.Tag = Localizer.Str("Select from a list of publication templates installed on this system. Templates contain predefined configurations for some or all specification options and InDesign styles.") + vbCrLf + vbCrLf + Localizer.Str("Select 'Current' to apply style changes exported from InDesign to the current job specifications.") + vbCrLf + vbCrLf + Localizer.Str("Select 'None' to perform all formatting based on the current specifications set within this interface and the default InDesign styles.") + vbCrLf + vbCrLf + Localizer.Str("New templates can be generated from the current configuration by selecting 'Create Template From Curent Configuration' from the Tools menu.") + vbCrLf + vbCrLf + Localizer.Str("See the Publishing Assistant User Guide for more information on working with stylesheets and templates.")
		LabelppVerseFirstInChapterDisplay.Tag = Localizer.Str("Enter Yes to display the first verse number in a chapter. Enter No to _omit_ the first verse number in a chapter from the published document. In single chapter books, the first verse number is always shown.")
		LabelppPsalmsVerseFirstInChapterDisplay.Tag = Localizer.Str("Enter Yes to display the first verse number in a chapter in Psalms. Enter No to _omit_ the first verse number in a chapter from the published document.")
		' Three localized paragraphs are chained across continuation lines with double vbCrLf, the
		' same technique as the composer text above.
		LabelppVerticalJustify.Tag = Localizer.Str("Vertical justification refers to the action of filling all text columns evenly with text from top to bottom. This option enables or disables InDesign's built-in support for vertical justification. Enter Yes to enable automatic vertical justification. Enter No to disable automatic vertical justification.") + vbCrLf + vbCrLf +
										Localizer.Str("Automatic vertical justification applied directly by InDesign's built in process is rarely required for Publishing Assistant generated documents if other vertical spacing values for the job are configured carefully. Publishing Assistant's default calculations for space beafore and after headings or titles will be calculated to maintain accurate front/back line registration, and to support column balancing.") + vbCrLf + vbCrLf +
										Localizer.Str("However, if you enter No for this option (recommended), and you choose to customize various vertical spacing parameters, you must select these values carefully (typically working with multiples of the Line Spacing amount configured on the Basics tab).")

		' The left-page and right-page header labels receive identical two-paragraph text. The
		' footer label below repeats the pattern with "footer" in place of "header".
		LabelHeaderLP.Tag = Localizer.Str("Click on these drop down buttons to configure the layout and content for the page header.") + vbCrLf + vbCrLf +
							Localizer.Str("You can choose the position on the page (Inside, Center, Outside) and you can choose the content you wish to display for each of these positions.")
		LabelHeaderRP.Tag = Localizer.Str("Click on these drop down buttons to configure the layout and content for the page header.") + vbCrLf + vbCrLf +
							Localizer.Str("You can choose the position on the page (Inside, Center, Outside) and you can choose the content you wish to display for each of these positions.")
		LabelFooter.Tag = Localizer.Str("Click on these drop down buttons to configure the layout and content for the page footer.") + vbCrLf + vbCrLf +
						  Localizer.Str("You can choose the position on the page (Inside, Center, Outside) and you can choose the content you wish to display for each of these positions.")

		' The running-header reference handling and the custom layout settings are choices
		' described in one sentence each, with no unit notes.
		LabelppRunningHeaderReferenceHandling.Tag = Localizer.Str("What reference should appear in the header when the initial text on the page is the last part of a verse that began on a previous page?")
		LabelppStudyBible.Tag = Localizer.Str("Enter Yes to typeset a custom layout bible.")
		LabelppCustomLayoutSimple.Tag = Localizer.Str("Select this if there are no extended notes, reflective questions or sidebars included in the job.")
		LabelppCustomLayoutComplex.Tag = Localizer.Str("Select this if there are extended notes, reflective questions or sidebars included with the job.")
		labelSbPageLayoutDescription.Tag = Localizer.Str("This bring up a dialog that will let you specify your page layout.")
		' As with "\fr" above, "\cat" is stored literally because VB string literals do not treat
		' the backslash as an escape character.
		labelCatName.Tag = Localizer.Str("This is the name of the category as specified in the \cat marker.")
		LabelUseStyles.Tag = Localizer.Str("Check this if you want the paragraph and character styles to be specific to this category. Leave it unchecked to allow all categories to use the same styles.")
		' The doubled quotes around None become a single pair of literal quote characters in the
		' stored text.
		LabelCatImageType.Tag = Localizer.Str("If you want to typeset an image whenever this category is encountered, select the type / placement of image. Select ""None"" if you do not want an image associated with this category.")
		LabelCatImageFile.Tag = Localizer.Str("Select the image to be typeset for this category.")
        labelppFnoteNumbering.Tag = Localizer.Str("This option allows you to change when the footnote caller sequence is reset to start over again. Select ""No"" to let it run to the end and restart as normal. Or you can select to restart the sequence at the start of every book, chapter, or page. The sequence is specified in Paratext under the language settings for this project.")
        labelppFnoteNumbering.Tag = Localizer.Str("This option allows you to change when the extended footnote caller sequence is reset to start over again. Select ""No"" to let it run to the end and restart as normal. Or you can select to restart the sequence at the start of every book, chapter, or page. The sequence is specified in Paratext under the language settings for this project.")
        ' The cross-reference numbering text matches the footnote numbering texts except for the
        ' kind of caller it names.
        LabelppXrefNumbering.Tag = Localizer.Str("This option allows you to change when the cross reference caller sequence is reset to start over again. Select ""No"" to let it run to the end and restart as normal. Or you can select to restart the sequence at the start of every book, chapter, or page. The sequence is specified in Paratext under the language settings for this project.")
		LabelppPageNumberScriptName.Tag = Localizer.Str("Select the script to be used to display page numbers.")
		LinkLabelShowFigsReference.Tag = Localizer.Str("This option allows you to show or hide the reference if it exists in the fig properties from Paratext.")
		' Here the unit note is joined with a space instead of vbCrLf, so it stays on the same
		' line as the help text: "...default of one line. (default units: pt)".
		LinkLabelppImageToCaptionSpace.Tag = Localizer.Str("This option allows you to set the default space between the image and the caption. Leave blank for the default of one line.") + " " + ptUnits
#End Region

#Region "Glossary"
		' The Glossary region holds the glossary caller settings plus the note frame options for
		' merging and hiding callees. The caller is free text whose usual value, an asterisk, is
		' given in the string.
		LabelppGlossaryCaller.Tag = Localizer.Str("Enter the marker for glossary words and phrases. This is normally an asterisk (*). ")
		LabelppGlossaryCallerFontStyle.Tag = Localizer.Str("Select a font style to use for the glossary marker.")
		' The merge and hide options each describe both the "Yes" and the "No" outcome, using
		' doubled quotes for literal quote marks.
		LinkLabelMergeFnotesAndXrefs.Tag = Localizer.Str("Select ""No"" to show footnotes and cross references in separate lists in the note frame. Select ""Yes"" to merge them into one list intermingled in the order they appear on the page.")
		LabelppHideFnoteCallee.Tag = Localizer.Str("Select ""No"" to show footnote callees in the note frame. Select ""Yes"" to hide footnote callees in the note frame.")
		LabelppHideXrefCallee.Tag = Localizer.Str("Select ""No"" to show xref callees in the note frame. Select ""Yes"" to hide xref callees in the note frame.")
#End Region

#Region "Print On Demand Tab"
		' The print-on-demand setting has a single Yes/No description with no unit.
		LabelppPOD.Tag = Localizer.Str("Select ""Yes"" if this job needs to produce files for printing on demand. InDesign CC is required")
#End Region

#Region "Boxes & Images Tab"
		' The Boxes & Images texts are short definitions of computed measurements, such as usable
		' height, line count and baselines, stored without unit notes.
		LinkLabelBISBodyFrameHeight.Tag = Localizer.Str("Usable space for body text")
		LinkLabelBISLineCount.Tag = Localizer.Str("Number of body text lines that will fit in the bodyframe")
		LinkLabelBISBottomBodyBaseline.Tag = Localizer.Str("Baseline of the lowest possible body text line")
		LinkLabelBISLowestNotesBaseline.Tag = Localizer.Str("Baseline of the lowest note")
		LinkLabelBISNoteBaselinesDistanceFromBottomMargin.Tag = Localizer.Str("Distance from the lowest note's baseline to the bottom margin")
        ' These two texts describe the same bottom inset value from each side: this one points to
        ' the Footnote tab and the next points back to the Alignment Helper tab, so the two should
        ' be reworded together.
        LinkLabelBISNoteFramesBottomInsetSpacing.Tag = Localizer.Str("Bottom inset spacing to be added to the noteframe. This value is also shown on the Footnote tab")
        LinkLabelppBottomInsetSpacing.Tag = Localizer.Str("Bottom inset spacing to be added to the noteframe. This value was calculated on the Alignment Helper tab")
#End Region

#Region "Alignment Heper"

        ' For the tooltip shown while hovering over the question mark icon next to the "Footnote Baseline Location (from bottom of bodyframe to lowest note's baseline)" setting
        LinkLabelBISFootnoteBaselineLocation.Tag = Localizer.Str("Enter the offset distance between the lowest body text baseline and the lowest note's baseline. Value is in points.")
        ' The unit note is appended after a space, so it stays inline with the sentence rather
        ' than on its own line.
        LinkLabelppMarginToTopOfHeaderOffset.Tag = Localizer.Str("Enter the amount of space you want between the top of the margin and the header.") + " " + mmUnits

        ' This copies the Tag already set on LabelppRunningHeaderSpaceBelow rather than localizing
        ' its own text, so both labels show the same string. The copy only gets the final text
        ' because that earlier assignment runs first; moved above it, this line would copy
        ' whatever Tag held before.
        LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Tag = LabelppRunningHeaderSpaceBelow.Tag
        ' Same dependency as the line above: the header font size text is taken from
        ' LabelppFontRunningHeaderSize, so that label's assignment must come earlier in the
        ' method.
        LinkLabelTTMTextBoxFontRunningHeaderSize.Tag = LabelppFontRunningHeaderSize.Tag
        ' Worked example from the text: "0.7 em" with a 10 pt header font means 7 pt. The second
        ' paragraph is localized separately, and the point note is then appended inline after a
        ' space.
        LinkLabelppEffectiveHeaderHeight.Tag = Localizer.Str("Measured height Of the header from baseline To the top Of the character (possibly through middle Of top diacritics), Or estimated In em measurements such As ""0.7 em"" which will result In a value 70% Of the header font size.") + vbCrLf + vbCrLf +
                                               Localizer.Str("Leave this field empty And PA will Try To calculate a value For you.") + " " + ptUnits

        LinkLabelppMarginToTopOfHeaderOffset.Tag = Localizer.Str("Enter the amount of space you want between the top of the margin and the header.") + " " + mmUnits
        ' These five labels echo Basics tab values on the Alignment Helper and use the same units
        ' as the Basics tab: points for font size and leading, millimetres for page height and
        ' margins.
        LinkLabelASHppFontSize.Tag = Localizer.Str("Font Size from the ""Basic"" tab.") + " " + ptUnits
        LinkLabelASHppSpacingInterline.Tag = Localizer.Str("Leading from the ""Basic"" tab.") + " " + ptUnits
        LinkLabelASHppPageHeight.Tag = Localizer.Str("Page height from the ""Basic"" tab.") + " " + mmUnits
        LinkLabelASHppMarginTop.Tag = Localizer.Str("Top Margin from the ""Basic"" tab.") + " " + mmUnits
        LinkLabelASHppMarginBottom.Tag = Localizer.Str("Bottom margin from the ""Basic"" tab.") + " " + mmUnits
        ' Worked example from the text: ".3 em" at an 11 pt size gives 3.3 pt of descender
        ' padding. A blank field is described as letting the value be calculated, and the point
        ' note follows inline.
        LinkLabelppASHDescenderPadding.Tag = Localizer.Str("Amount by which to position the bottom line's text above the bottom margin in order to allow space for descenders. Enter any measurement system. You can also can enter a value like .3 em to get a value of .3 of the pointsize.") + vbCrLf + vbCrLf +
                                             Localizer.Str("Leave this field empty and PA will try to calculate the descender.") + " " + ptUnits
        ' The text defines body frame height as page height minus the top and bottom margins and
        ' the descender padding. For example, 210 mm with 15 mm and 20 mm margins leaves 175 mm
        ' before the padding is subtracted.
        LinkLabelASHBodyFrameHeight.Tag = Localizer.Str("Amount of usable vertical space in the text column on the page. This value is a sum of the page height less the margins and descender padding.")
        ' Worked number for 75%: with 12 pt page leading, three lines take 36 pt, and four note
        ' lines in that space give 9 pt each, 75% of 12.
        LinkLabelppASHNotePercentage.Tag = Localizer.Str("If set to exactly 75%, 4 lines of footnotes (plus note frame rule) should occupy 3 lines of page leading ")
        ' With 12 pt leading, the range described here runs from 9 pt (75%) up to 18 pt (150%) for
        ' the note frame rule.
        LinkLabelNoteframeRuleLeading.Tag = Localizer.Str("Adjust to make note frame rule occupy minimum 75% of leading. (max 150% of leading)")
        LinkLabelppNoteFrameRuleLeading.Tag = Localizer.Str("Leading for the NoteFrameRule. Leave blank for PA to calculate an amount.") + " " + ptUnits

        LinkLabelBISFootnoteBaselineLocation.Tag = ptUnits ' Setting to show the units used for this value

        ' The recommendation heading and the three options below are plain descriptions with no
        ' unit notes.
        LinkLabelASHRecommendations.Tag = Localizer.Str("Choosing one of the following options may help improve alignment on the page.")
        LinkLabelASHRecommendedExpandLeadingA.Tag = Localizer.Str("Expanding your line leading will evenly distribute the extra space between all lines on the page, possibly improving the readability of the text.")
        LinkLabelASHRecommendReducedLeadingA.Tag = Localizer.Str("Reducing your line leading may allow more lines per page, however you should be careful that you do not reduce readability, or if this job has diacritics that they do not touch the text above or below.")
        ' This option describes adding the extra space evenly to the top and bottom margins, where
        ' the two options above change the leading instead.
        LinkLabelASHRecommendNewMargins.Tag = Localizer.Str("Choose this to add the extra space evenly to the top and bottom margins")

#End Region

#Region "MarginalVerses Tab"
		' The Marginal Verses tab texts describe showing verse numbers in the margin, together
		' with their location, offset, selection, body visibility and text markers.
		LinkLabelppMarginalVerses.Tag = Localizer.Str("Select Yes if you want to show verse numbers in the margin (flying verse numbers)")
		' The meaning of inside/outside depends on the column count: with one column per page it
		' refers to the spread's margins, and with two it refers to the gutter and the outside
		' margin.
		LinkLabelppMarginalVersesLocation.Tag = Localizer.Str("Indicate where you would like the verse numbers to appear in relation to the text column(s). If the document has 1 column per page then 'inside/outside' refers the the spread's spline/outside margins. If there are two columns per page then 'inside/outside' refers to the gutter/outside margin.")
		' The offset between verse number and column edge is the only measurement on this tab, so
		' only it gets the millimetre note, appended inline after a space.
		LinkLabelppMarginalVersesOffset.Tag = Localizer.Str("Enter the offset between the verse number and the column edge.") + " " + mmUnits
		' The selection is 'All' or only verse numbers in the middle of a paragraph. Numbers at a
		' paragraph start are described as left untouched.
		LinkLabelppMarginalVersesToShow.Tag = Localizer.Str("Indicate which verse numbers you want displayed in the margins. The choices are 'All' or only those in the middle of the paragraph (leaving any verse numbers at the start of a paragraph untouched).")
		LinkLabelppMarginalVersesHideInBody.Tag = Localizer.Str("You may choose to hide the verse numbers in the body or show them in both the margin as well as in the body.")
		' The note in this text says a marker is never shown when a paragraph begins with a verse
		' number, so it ties in with the choice of which verses to move described above.
		LinkLabelppMarginalVersesTextMarker.Tag = Localizer.Str("If you hide verse numbers in the body, you may want to show a marker in their place. Enter the marker here. Note! The marker will never be displayed when a paragraph begins with a verse number.")
		LinkLabelppMarginalVersesPoetryMarkers.Tag = Localizer.Str("If you are showing markers, you may choose how they are handled in poetry. You may choose to show all markers in poetry or only those in the middle of a Poetic Paragraph/Line.")
#End Region

	End Sub
#End Region
End Class
End Namespace
