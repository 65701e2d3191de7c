Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every handler in this file has the same body and differs only in the control named after
    ''' Handles. A new setting label needs one more handler like this, or clicking it does nothing.
    ''' </summary>
    Private Sub LabelppUseSavedStylesheet_Click(sender As Object, e As EventArgs) Handles LabelppUseSavedStylesheet.Click

        ' sender is the clicked control, passed as Object. It is the only thing each handler gives
        ' ShowLabelHelp, so which help appears depends on that control and not on this method's
        ' name.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Font settings. Each label here passes itself to the shared helper, so the same handler body
    ''' serves every font field.
    ''' </summary>
    Private Sub LabelppFontName_Click(sender As Object, e As EventArgs) Handles LabelppFontName.Click
        ' Passing sender rather than naming LabelppFontName keeps this body word for word the same
        ' as every other handler, so it can be copied unchanged for a new label and only the
        ' Handles target needs editing.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' A Handles clause compiles only while the named control is declared WithEvents in this
    ''' partial class. Removing or renaming the control without updating this line stops the build.
    ''' </summary>
    Private Sub LabelppFontSize_Click(sender As Object, e As EventArgs) Handles LabelppFontSize.Click
        ' The e argument is never read here or in any other handler in this class, so nothing
        ' about the click itself changes the help that ShowLabelHelp is given.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Interline spacing joins the base text settings. The help shown comes from the
    ''' LabelppSpacingInterline control's Tag or Text, not from anything chosen in this method.
    ''' </summary>
    Private Sub LabelppSpacingInterline_Click(sender As Object, e As EventArgs) Handles LabelppSpacingInterline.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' This is a separate control from LabelppParagraphJustification further down, which has its
    ''' own handler. Each control needs its own Handles entry, and one handler does not cover the
    ''' other.
    ''' </summary>
    Private Sub LabelppParJustify_Click(sender As Object, e As EventArgs) Handles LabelppParJustify.Click
        ShowLabelHelp(sender)
    End Sub
    ''' <summary>
    ''' Page size, margins and columns. Inside and outside margins and the gutter-rule offsets each
    ''' have their own label and handler.
    ''' </summary>
    Private Sub LabelppPageWidth_Click(sender As Object, e As EventArgs) Handles LabelppPageWidth.Click
        ' Page width opens the layout group. Like every handler here, it ends up passing OK
        ' buttons and the Information icon, so no click on these labels can change a setting.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppPageHeight_Click(sender As Object, e As EventArgs) Handles LabelppPageHeight.Click
        ' The handler returns as soon as the help call returns, so this one line is the whole
        ' response to a click on the page height label.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Top and bottom margins each get their own handler. A label declared on the form but named in
    ''' no Handles clause in this class runs none of this code when clicked.
    ''' </summary>
    Private Sub LabelppMarginTop_Click(sender As Object, e As EventArgs) Handles LabelppMarginTop.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppMarginBottom_Click(sender As Object, e As EventArgs) Handles LabelppMarginBottom.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Inside and outside margins call the same helper. Their help differs only through what each
    ''' control holds in Tag, or in Text when Tag is Nothing.
    ''' </summary>
    Private Sub LabelppMarginInside_Click(sender As Object, e As EventArgs) Handles LabelppMarginInside.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppMarginOutside_Click(sender As Object, e As EventArgs) Handles LabelppMarginOutside.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Column count for the body text. The concordance has its own column-count label,
    ''' LabelppConcNumberOfColumns, with a separate handler further down.
    ''' </summary>
    Private Sub LabelppNumberOfColumns_Click(sender As Object, e As EventArgs) Handles LabelppNumberOfColumns.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppColumnGutter_Click(sender As Object, e As EventArgs) Handles LabelppColumnGutter.Click
        ' The gutter label's help is read at click time, so a Tag set or changed after the form
        ' loads is what the next click shows.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' The gutter rule label sits ahead of its two offset labels below. Each of the three has its
    ''' own handler and its own help.
    ''' </summary>
    Private Sub LabelppColumnGutterRule_Click(sender As Object, e As EventArgs) Handles LabelppColumnGutterRule.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' This label sits between the gutter rule handlers. Where a handler appears in the file has no
    ''' effect on wiring, because only the Handles clause ties it to a control.
    ''' </summary>
    Private Sub LabelppIDVersion_Click(sender As Object, e As EventArgs) Handles LabelppIDVersion.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppColumnGutterRuleTopOffset_Click(sender As Object, e As EventArgs) Handles LabelppColumnGutterRuleTopOffset.Click
        ' The top and bottom offsets for the gutter rule need two handlers because each Handles
        ' clause names exactly one control's event.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppColumnGutterRuleBottomOffset_Click(sender As Object, e As EventArgs) Handles LabelppColumnGutterRuleBottomOffset.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Chapter and verse display. Psalms have their own chapter number, chapter string and
    ''' first-verse labels, kept separate from the general ones.
    ''' </summary>
    Private Sub LabelppChapterNumber_Click(sender As Object, e As EventArgs) Handles LabelppChapterNumber.Click
        ' The general chapter number label. Its help is independent of the Psalms label below, so
        ' changing one control's Tag leaves the other's message as it was.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppPsalmsChapterNumber_Click(sender As Object, e As EventArgs) Handles LabelppPsalmsChapterNumber.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Chapter string and Psalm string pair up like the chapter number labels above. Each reaches
    ''' the helper only through its own control.
    ''' </summary>
    Private Sub LabelppChapterString_Click(sender As Object, e As EventArgs) Handles LabelppChapterString.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppPsalmString_Click(sender As Object, e As EventArgs) Handles LabelppPsalmString.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' The centered chapter title has five labels (style, size, interline, top margin and bottom
    ''' margin), and each is wired to one handler of its own below.
    ''' </summary>
    Private Sub LabelppFontTitleCenteredChapterStyle_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleCenteredChapterStyle.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleCenteredChapterSize_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleCenteredChapterSize.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' The interline label for centered chapter titles is a different control from
    ''' LabelppSpacingInterline near the top, so each shows its own help.
    ''' </summary>
    Private Sub LabelppSpacingTitleCenteredChapterInterline_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleCenteredChapterInterline.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleCenteredChapterMarginTop_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleCenteredChapterMarginTop.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' This is the last of the five centered chapter title handlers. A sixth field for that title
    ''' would need a handler added next to these.
    ''' </summary>
    Private Sub LabelppSpacingTitleCenteredChapterMarginBottom_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleCenteredChapterMarginBottom.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' The bold and raised verse number formats are separate labels. Clicking either one shows only
    ''' that control's help.
    ''' </summary>
    Private Sub LabelppVerseFormatBold_Click(sender As Object, e As EventArgs) Handles LabelppVerseFormatBold.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppVerseFormatRaised_Click(sender As Object, e As EventArgs) Handles LabelppVerseFormatRaised.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' The general first-verse display label. The Psalms variant just below shares no state with
    ''' it, since ShowLabelHelp reads nothing but the control it is passed.
    ''' </summary>
    Private Sub LabelppVerseFirstInChapterDisplay_Click(sender As Object, e As EventArgs) Handles LabelppVerseFirstInChapterDisplay.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppPsalmsVerseFirstInChapterDisplay_Click(sender As Object, e As EventArgs) Handles LabelppPsalmsVerseFirstInChapterDisplay.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Hiding the chapter number for single-chapter books has one label, and it reaches the helper
    ''' the same way as the others.
    ''' </summary>
    Private Sub LabelppSingleChapterBookHideChapterNum_Click(sender As Object, e As EventArgs) Handles LabelppSingleChapterBookHideChapterNum.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' The chapter and verse number script name labels. A third one, LabelppPageNumberScriptName,
    ''' sits in the running header group.
    ''' </summary>
    Private Sub LabelppChapterNumberScriptName_Click(sender As Object, e As EventArgs) Handles LabelppChapterNumberScriptName.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppVerseNumberScriptName_Click(sender As Object, e As EventArgs) Handles LabelppVerseNumberScriptName.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' LinkLabel controls are hooked through Click, the same event the plain labels use, so they go
    ''' through the same call with the same sender.
    ''' </summary>
    Private Sub LinkLabelppTitleMainFontNameAndStyle_Click(sender As Object, e As EventArgs) Handles LinkLabelppTitleMainFontNameAndStyle.Click
        ' Tag is checked before Text. For this LinkLabel that means a Tag, once set, replaces the
        ' link wording in the help shown, and the wording appears only while Tag is Nothing.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppTitleMainSize_Click(sender As Object, e As EventArgs) Handles LabelppTitleMainSize.Click
        ' The main title size label is a plain Label, while the font name and style control above
        ' it is a LinkLabel. Both are a Control, which is all the helper needs.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Section, major section and subsection titles have parallel sets of labels for font,
    ''' alignment, size, interline spacing, margins and reference style. When a field is added to
    ''' one set, keep the others in step.
    ''' </summary>
    Private Sub LinkLabelppFontTitleSectionFontName_Click(sender As Object, e As EventArgs) Handles LinkLabelppFontTitleSectionFontName.Click
        ' The section title font control is a LinkLabel, as are the major section and subsection
        ' font controls. The rest of each set are plain Labels.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppAlignTitleSection_Click(sender As Object, e As EventArgs) Handles LabelppAlignTitleSection.Click
        ' Alignment is the second field in each title set. The major section and subsection copies
        ' of this handler follow the same order.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleSectionSize_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleSectionSize.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleSectionInterline_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleSectionInterline.Click
        ' Each section set has an interline label apart from the one for body text. Clicking it
        ' never shows the body text help unless the two controls hold the same text.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleSectionMarginTop_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleSectionMarginTop.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleSectionMarginBottom_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleSectionMarginBottom.Click
        ' The bottom margin label closes the spacing fields of the section set. The reference
        ' style and size labels follow.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleSectionReferenceStyle_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleSectionReferenceStyle.Click
        ' The reference style and size labels end each of the three title sets. That makes eight
        ' handlers per set and twenty-four in all.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleSectionReferenceSize_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleSectionReferenceSize.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppFontTitleMajorSectionFontName_Click(sender As Object, e As EventArgs) Handles LinkLabelppFontTitleMajorSectionFontName.Click
        ' The major section set starts here and mirrors the section set field for field, from the
        ' font LinkLabel down to reference size.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppAlignTitleMajorSection_Click(sender As Object, e As EventArgs) Handles LabelppAlignTitleMajorSection.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleMajorSectionSize_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleMajorSectionSize.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleMajorSectionInterline_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleMajorSectionInterline.Click
        ' Major section interline. Clicking it shows only this control's help, even though the
        ' three interline labels in the title sets have matching roles.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleMajorSectionMarginTop_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleMajorSectionMarginTop.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleMajorSectionMarginBottom_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleMajorSectionMarginBottom.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleMajorSectionReferenceStyle_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleMajorSectionReferenceStyle.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleMajorSectionReferenceSize_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleMajorSectionReferenceSize.Click
        ' This is the last major section handler. The subsection set that follows uses the same
        ' eight fields in the same order.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppFontTitleSubSectionFontName_Click(sender As Object, e As EventArgs) Handles LinkLabelppFontTitleSubSectionFontName.Click
        ' The subsection set begins with its font LinkLabel, wired through Click like the section
        ' and major section font controls.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppAlignTitleSubSection_Click(sender As Object, e As EventArgs) Handles LabelppAlignTitleSubSection.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleSubSectionSize_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleSubSectionSize.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleSubSectionInterline_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleSubSectionInterline.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleSubSectionMarginTop_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleSubSectionMarginTop.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingTitleSubSectionMarginBottom_Click(sender As Object, e As EventArgs) Handles LabelppSpacingTitleSubSectionMarginBottom.Click
        ' Subsection bottom margin. This is the last spacing field before the subsection reference
        ' labels.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleSubSectionReferenceStyle_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleSubSectionReferenceStyle.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontTitleSubSectionReferenceSize_Click(sender As Object, e As EventArgs) Handles LabelppFontTitleSubSectionReferenceSize.Click
        ' This closes the subsection set. Any field added to one title set has a matching handler
        ' to add here and in the other two sets.
        ShowLabelHelp(sender)
    End Sub
    ''' <summary>
    ''' Footnote and cross-reference settings. Callers, numbering and callee hiding each have
    ''' separate labels for footnotes and cross-references.
    ''' </summary>
    Private Sub LabelppTypesetFNotes_Click(sender As Object, e As EventArgs) Handles LabelppTypesetFNotes.Click
        ' The switches for typesetting footnotes and cross-references each have their own label,
        ' and each click shows only the clicked switch's help.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppTypesetXRefs_Click(sender As Object, e As EventArgs) Handles LabelppTypesetXRefs.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontSizeNotes_Click(sender As Object, e As EventArgs) Handles LabelppFontSizeNotes.Click
        ' The notes font size label is a different control from LabelppFontSize, so its help comes
        ' from its own Tag or Text.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingInterlineNotes_Click(sender As Object, e As EventArgs) Handles LabelppSpacingInterlineNotes.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFootnoteCallerFontStyle_Click(sender As Object, e As EventArgs) Handles LabelppFootnoteCallerFontStyle.Click
        ' The footnote and cross-reference caller font styles are split into two labels, each with
        ' its own handler.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppCrossReferenceCallerFontStyle_Click(sender As Object, e As EventArgs) Handles LabelppCrossReferenceCallerFontStyle.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFootnoteIncludeReference_Click(sender As Object, e As EventArgs) Handles LabelppFootnoteIncludeReference.Click
        ' Including the reference in a footnote and that reference's font style are separate
        ' labels, so each shows its own help.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFootnoteReferenceFontStyle_Click(sender As Object, e As EventArgs) Handles LabelppFootnoteReferenceFontStyle.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppNoteRule_Click(sender As Object, e As EventArgs) Handles LabelppNoteRule.Click
        ' The note rule label is separate from LabelppNoteGutterRule below. Each control carries
        ' its own help.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppNoteOnNewline_Click(sender As Object, e As EventArgs) Handles LabelppNoteOnNewline.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpaceBetweenFtAndXt_Click(sender As Object, e As EventArgs) Handles LabelppSpaceBetweenFtAndXt.Click
        ' Spacing between footnotes and cross-references. The help shown is whatever this control
        ' holds at the moment of the click.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppNoteFrameStyle_Click(sender As Object, e As EventArgs) Handles LabelppNoteFrameStyle.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppNoteGutterRule_Click(sender As Object, e As EventArgs) Handles LabelppNoteGutterRule.Click
        ' The note frame settings (style, gutter rule and gutter width) take three consecutive
        ' handlers with identical bodies.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppNoteFrameGutterWidth_Click(sender As Object, e As EventArgs) Handles LabelppNoteFrameGutterWidth.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' VB matches identifiers without regard to case, so the lower-case start of this name still
    ''' resolves to the declared control.
    ''' </summary>
    Private Sub labelppFnoteNumbering_Click(sender As Object, e As EventArgs) Handles labelppFnoteNumbering.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppXrefNumbering_Click(sender As Object, e As EventArgs) Handles LabelppXrefNumbering.Click
        ' The cross-reference numbering label uses the usual capitalised Label prefix, unlike its
        ' footnote neighbours on either side.
        ShowLabelHelp(sender)
    End Sub

    Private Sub labelppEFnoteNumbering_Click(sender As Object, e As EventArgs) Handles labelppEFnoteNumbering.Click
        ' This handler is wired to labelppEFnoteNumbering. Its help stays separate from the
        ' footnote and cross-reference numbering labels.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppHideFnoteCallee_Click(sender As Object, e As EventArgs) Handles LabelppHideFnoteCallee.Click
        ' Hiding the footnote callee and hiding the cross-reference callee are two labels, so each
        ' needs its own Handles clause.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppHideXrefCallee_Click(sender As Object, e As EventArgs) Handles LabelppHideXrefCallee.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Word spacing, letter spacing and glyph scaling each come as a Basic, Squash and Stretch
    ''' triple, one label and handler for each.
    ''' </summary>
    Private Sub LabelppSpacingWordBasic_Click(sender As Object, e As EventArgs) Handles LabelppSpacingWordBasic.Click
        ' The word spacing triple starts here. Basic, Squash and Stretch each hand their own
        ' control to the helper.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingWordSquash_Click(sender As Object, e As EventArgs) Handles LabelppSpacingWordSquash.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingWordStretch_Click(sender As Object, e As EventArgs) Handles LabelppSpacingWordStretch.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingLetterBasic_Click(sender As Object, e As EventArgs) Handles LabelppSpacingLetterBasic.Click
        ' The letter spacing triple mirrors the word spacing one. A fourth member for either
        ' triple would need its own handler here.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingLetterSquash_Click(sender As Object, e As EventArgs) Handles LabelppSpacingLetterSquash.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingLetterStretch_Click(sender As Object, e As EventArgs) Handles LabelppSpacingLetterStretch.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Kerning sits between the letter spacing and glyph scale triples but is a single label, not
    ''' one of a triple.
    ''' </summary>
    Private Sub LabelppKern_Click(sender As Object, e As EventArgs) Handles LabelppKern.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingGlyphScaleBasic_Click(sender As Object, e As EventArgs) Handles LabelppSpacingGlyphScaleBasic.Click
        ' The glyph scale triple has the same structure as the two spacing triples above.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingGlyphScaleSquash_Click(sender As Object, e As EventArgs) Handles LabelppSpacingGlyphScaleSquash.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppSpacingGlyphScaleStretch_Click(sender As Object, e As EventArgs) Handles LabelppSpacingGlyphScaleStretch.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppVerticalJustify_Click(sender As Object, e As EventArgs) Handles LabelppVerticalJustify.Click
        ' Vertical justification is the last of the spacing settings and has a single label.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Hyphenation settings. The detailed limits below are LinkLabels, and the main switch is a
    ''' plain Label, but all of them go through the same helper.
    ''' </summary>
    Private Sub LabelppHyphenation_Click(sender As Object, e As EventArgs) Handles LabelppHyphenation.Click
        ' The main hyphenation label is a plain Label. The LinkLabels that follow it go through
        ' the same helper unchanged.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' This control is named for the first-paragraph indent, yet it sits in the hyphenation group.
    ''' The grouping is only for readers and has no effect on which control raises the handler.
    ''' </summary>
    Private Sub LinkLabelppDisable1stParaIndent_Click(sender As Object, e As EventArgs) Handles LinkLabelppDisable1stParaIndent.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppHyphenateWordsWithAtLeast_Click(sender As Object, e As EventArgs) Handles LinkLabelppHyphenateWordsWithAtLeast.Click
        ' The minimum word length for hyphenation has its own LinkLabel. Clicking it shows that
        ' control's Tag, or its link wording when Tag is Nothing.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppHyphenateAfterFirst_Click(sender As Object, e As EventArgs) Handles LinkLabelppHyphenateAfterFirst.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppHyphenateBeforeLast_Click(sender As Object, e As EventArgs) Handles LinkLabelppHyphenateBeforeLast.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppHyphenLimit_Click(sender As Object, e As EventArgs) Handles LinkLabelppHyphenLimit.Click
        ' The hyphen limit and the hyphenation zone are separate LinkLabels, each with its own
        ' handler.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppHyphenationZone_Click(sender As Object, e As EventArgs) Handles LinkLabelppHyphenationZone.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppHyphenateCapitalizedWords_Click(sender As Object, e As EventArgs) Handles LinkLabelppHyphenateCapitalizedWords.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppHyphenateLastWord_Click(sender As Object, e As EventArgs) Handles LinkLabelppHyphenateLastWord.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LinkLabelppHyphenateAcrossColumns_Click(sender As Object, e As EventArgs) Handles LinkLabelppHyphenateAcrossColumns.Click
        ' Hyphenating across columns is the last hyphenation LinkLabel. Adding another one means
        ' adding another handler like these.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelHeaderLP_Click(sender As Object, e As EventArgs) Handles LabelHeaderLP.Click
        ' These three header and footer label names carry no pp. The helper treats them the same
        ' as the others because it reads only Tag and Text.
        ShowLabelHelp(sender)
    End Sub
    Private Sub LabelHeaderRP_Click(sender As Object, e As EventArgs) Handles LabelHeaderRP.Click
        ShowLabelHelp(sender)
    End Sub
    Private Sub LabelFooter_Click(sender As Object, e As EventArgs) Handles LabelFooter.Click
        ' The footer label has one handler, matching the two header labels above it.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Running header settings. Separators for chapter-verse, consecutive and non-consecutive
    ''' references each have their own label, and the verse-only variant has a further one.
    ''' </summary>
    Private Sub LabelppRunningHeaderReferenceHandling_Click(sender As Object, e As EventArgs) Handles LabelppRunningHeaderReferenceHandling.Click
        ' Reference handling in the running header is the first of several labels for that header,
        ' and each one is wired alone.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppFontRunningHeaderSize_Click(sender As Object, e As EventArgs) Handles LabelppFontRunningHeaderSize.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppShowPageNumberFirstPage_Click(sender As Object, e As EventArgs) Handles LabelppShowPageNumberFirstPage.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppRunningHeaderChapterVerseSeparator_Click(sender As Object, e As EventArgs) Handles LabelppRunningHeaderChapterVerseSeparator.Click
        ' The chapter-verse separator is one of three separator labels in the running header. A
        ' fourth, verse-only, variant comes further down.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppRunningHeaderConsecutiveSeparator_Click(sender As Object, e As EventArgs) Handles LabelppRunningHeaderConsecutiveSeparator.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppRunningHeaderNonConsecutiveSeparator_Click(sender As Object, e As EventArgs) Handles LabelppRunningHeaderNonConsecutiveSeparator.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppRunningHeaderSpaceBelow_Click(sender As Object, e As EventArgs) Handles LabelppRunningHeaderSpaceBelow.Click
        ' The space below the running header label is a different control from
        ' LinkLabelAlignmentHelperRunningHeaderSpaceBelow, which is listed in HelpLabel_Click's
        ' Handles clause.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppPageNumberScriptName_Click(sender As Object, e As EventArgs) Handles LabelppPageNumberScriptName.Click
        ' The page number script name label lives in the running header group, apart from the
        ' chapter and verse script name labels above.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly_Click(sender As Object, e As EventArgs) Handles LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Click
        ' The verse-only separator label completes the running header group.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' This LinkLabel sits among the header handlers but is named for merging footnotes and
    ''' cross-references. Only its Handles target ties it to a control.
    ''' </summary>
    Private Sub LinkLabelMergeFnotesAndXrefs_Click(sender As Object, e As EventArgs) Handles LinkLabelMergeFnotesAndXrefs.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppTableSpaceBefore_Click(sender As Object, e As EventArgs) Handles LabelppTableSpaceBefore.Click
        ' The space before and after a table are separate labels, so clicking either shows only
        ' its own help.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppTableSpaceAfter_Click(sender As Object, e As EventArgs) Handles LabelppTableSpaceAfter.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppHeaderLabelsFontStyle_Click(sender As Object, e As EventArgs) Handles LabelppHeaderLabelsFontStyle.Click
        ' The font style for header labels has one label, and it is handled the same way as the
        ' rest.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Italic, bold and bold-italic font names each get their own label, apart from the main font
    ''' name above.
    ''' </summary>
    Private Sub LabelppItalicFontName_Click(sender As Object, e As EventArgs) Handles LabelppItalicFontName.Click
        ' Italic, bold and bold-italic font names each reach ShowLabelHelp through their own
        ' control.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppBoldFontName_Click(sender As Object, e As EventArgs) Handles LabelppBoldFontName.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppBoldItalicFontName_Click(sender As Object, e As EventArgs) Handles LabelppBoldItalicFontName.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' This method is wired to LinkLabelShowFigsReference, not to a control matching its own name.
    ''' Only the Handles clause decides which control raises it, so search for that control name
    ''' when tracing a click back to this code.
    ''' </summary>
    Private Sub LinkLabelShowCaptionReferenceField_Click(sender As Object, e As EventArgs) Handles LinkLabelShowFigsReference.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppGlossaryCaller_Click(sender As Object, e As EventArgs) Handles LabelppGlossaryCaller.Click
        ' The glossary caller and its font style are separate labels with separate handlers.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppGlossaryCallerFontStyle_Click(sender As Object, e As EventArgs) Handles LabelppGlossaryCallerFontStyle.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppPOD_Click(sender As Object, e As EventArgs) Handles LabelppPOD.Click
        ' LabelppPOD, LabelppNRComposer and LabelppOMA each have a dedicated handler. None of them
        ' appears in HelpLabel_Click's list, so a click runs ShowLabelHelp exactly once.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppNRComposer_Click(sender As Object, e As EventArgs) Handles LabelppNRComposer.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppOMA_Click(sender As Object, e As EventArgs) Handles LabelppOMA.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Complex script and right-to-left settings: digits, kashidas, character direction,
    ''' diacritics, justification, binding and scaling.
    ''' </summary>
    Private Sub LabelppHindiDigits_Click(sender As Object, e As EventArgs) Handles LabelppHindiDigits.Click
        ' The complex script group starts with digits. Each setting in the group has its own label
        ' and handler.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppKashidas_Click(sender As Object, e As EventArgs) Handles LabelppKashidas.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppCharacterDirection_Click(sender As Object, e As EventArgs) Handles LabelppCharacterDirection.Click
        ' The character direction label passes itself like every other label, so its help comes
        ' only from its own Tag or Text.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiacriticPositioning_Click(sender As Object, e As EventArgs) Handles LabelppDiacriticPositioning.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppParagraphJustification_Click(sender As Object, e As EventArgs) Handles LabelppParagraphJustification.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppPageBinding_Click(sender As Object, e As EventArgs) Handles LabelppPageBinding.Click
        ' The page binding label's help has no link to the page size and margin labels above. Each
        ' control holds its own text.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppHorizontalScaling_Click(sender As Object, e As EventArgs) Handles LabelppHorizontalScaling.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Chinese and Japanese layout has its own note-style label alongside the main layout label.
    ''' </summary>
    Private Sub LabelppChineseJapaneseLayout_Click(sender As Object, e As EventArgs) Handles LabelppChineseJapaneseLayout.Click
        ' The Chinese and Japanese layout label and the note-style label next to it are two
        ' controls, so each needs its own handler.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppCJKNoteStyle_Click(sender As Object, e As EventArgs) Handles LabelppCJKNoteStyle.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Diglot settings for the secondary project. These cover column width, alignment, note frame
    ''' placement and the source used for running headers and page numbers.
    ''' </summary>
    Private Sub LabelppDiglot_Click(sender As Object, e As EventArgs) Handles LabelppDiglot.Click
        ' The main diglot label opens the diglot group. Every diglot field after it has a
        ' dedicated handler.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotRespectVersification_Click(sender As Object, e As EventArgs) Handles LabelppDiglotRespectVersification.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotSecondaryProjectJob_Click(sender As Object, e As EventArgs) Handles LabelppDiglotSecondaryProjectJob.Click
        ' The secondary project and the secondary project job are separate labels with separate
        ' help.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotSecondaryProject_Click(sender As Object, e As EventArgs) Handles LabelppDiglotSecondaryProject.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotSecondaryProjectColWidth_Click(sender As Object, e As EventArgs) Handles LabelppDiglotSecondaryProjectColWidth.Click
        ' The secondary project's column width label is separate from the body text column labels.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotFnFrameAtBottom_Click(sender As Object, e As EventArgs) Handles LabelppDiglotFnFrameAtBottom.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotAlignmentOptions_Click(sender As Object, e As EventArgs) Handles LabelppDiglotAlignmentOptions.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotRunningHeaderSource_Click(sender As Object, e As EventArgs) Handles LabelppDiglotRunningHeaderSource.Click
        ' The running header source and the page number source for the diglot are two labels, each
        ' wired on its own.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotPgNumSource_Click(sender As Object, e As EventArgs) Handles LabelppDiglotPgNumSource.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppDiglotColumnLayout_Click(sender As Object, e As EventArgs) Handles LabelppDiglotColumnLayout.Click
        ' The column layout label is the last diglot handler in this class.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Concordance settings, including the continuation keyword, the continuation character and
    ''' where that character is placed.
    ''' </summary>
    Private Sub LabelppConcordance_Click(sender As Object, e As EventArgs) Handles LabelppConcordance.Click
        ' The main concordance label opens the group. The continuation labels and the concordance
        ' column count follow it.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppConcContinueKeyword_Click(sender As Object, e As EventArgs) Handles LabelppConcContinueKeyword.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppConcContinuationCharLoc_Click(sender As Object, e As EventArgs) Handles LabelppConcContinuationCharLoc.Click
        ' The location of the continuation character and the character itself are separate labels,
        ' so each click shows different help.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppConcContinuationChar_Click(sender As Object, e As EventArgs) Handles LabelppConcContinuationChar.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppConcNumberOfColumns_Click(sender As Object, e As EventArgs) Handles LabelppConcNumberOfColumns.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Study Bible settings. Simple and complex custom layouts have separate labels, and the page
    ''' layout description label also opens help when clicked.
    ''' </summary>
    Private Sub LabelppStudyBible_Click(sender As Object, e As EventArgs) Handles LabelppStudyBible.Click
        ' The main Study Bible label is followed by the simple and complex custom layout labels,
        ' each wired on its own.
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppCustomLayoutSimple_Click(sender As Object, e As EventArgs) Handles LabelppCustomLayoutSimple.Click
        ShowLabelHelp(sender)
    End Sub

    Private Sub LabelppCustomLayoutComplex_Click(sender As Object, e As EventArgs) Handles LabelppCustomLayoutComplex.Click
        ' The complex custom layout label is the last dedicated handler before the shared one for
        ' the alignment tools.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' The control name starts in lower case, and the Handles clause has to spell the same
    ''' identifier, ignoring case.
    ''' </summary>
    Private Sub labelSbPageLayoutDescription_Click(sender As Object, e As EventArgs) Handles labelSbPageLayoutDescription.Click
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' The alignment tools' and custom layout's labels show their help the same way.
    ''' </summary>
    Private Sub HelpLabel_Click(sender As Object, e As EventArgs) Handles LabelCatImageFile.Click, LabelCatImageType.Click,
            LabelUseStyles.Click, labelCatName.Click, LinkLabelASHBodyFrameHeight.Click, LinkLabelASHNoteFontsize.Click,
            LinkLabelASHNoteLeading.Click, LinkLabelASHRecommendNewMargins.Click, LinkLabelASHRecommendReducedLeadingA.Click,
            LinkLabelASHRecommendations.Click, LinkLabelASHRecommendedExpandLeadingA.Click, LinkLabelASHppFontSize.Click,
            LinkLabelASHppMarginBottom.Click, LinkLabelASHppMarginTop.Click, LinkLabelASHppPageHeight.Click,
            LinkLabelASHppSpacingInterline.Click, LinkLabelAlignmentHelperRunningHeaderSpaceBelow.Click,
            LinkLabelBISBodyFrameHeight.Click, LinkLabelBISBottomBodyBaseline.Click, LinkLabelBISFootnoteBaselineLocation.Click,
            LinkLabelBISLineCount.Click, LinkLabelBISLowestNotesBaseline.Click, LinkLabelBISMarginBottom.Click,
            LinkLabelBISMarginTop.Click, LinkLabelBISNoteBaselinesDistanceFromBottomMargin.Click,
            LinkLabelBISNoteFramesBottomInsetSpacing.Click, LinkLabelBISPageHeight.Click, LinkLabelBISSpacingInterline.Click,
            LinkLabelNoteframeRuleLeading.Click, LinkLabelTTMTextBoxFontRunningHeaderSize.Click, LinkLabelppASHDescenderPadding.Click,
            LinkLabelppASHNotePercentage.Click, LinkLabelppBottomInsetSpacing.Click, LinkLabelppEffectiveHeaderHeight.Click,
            LinkLabelppMarginalVersesPoetryMarkers.Click, LinkLabelppMarginalVersesToShow.Click, LinkLabelppNoteFrameRuleLeading.Click
        ' Every control in the Handles list above runs this one line. A control listed both here
        ' and in a dedicated handler would call ShowLabelHelp twice per click, so each control
        ' belongs in exactly one Handles clause. The order of the list does not matter.
        ShowLabelHelp(sender)
    End Sub

    ''' <summary>
    ''' Shows the help that SetLabelsTagData put in the label's Tag; a label without one shows its
    ''' own text.
    ''' </summary>
    Private Shared Sub ShowLabelHelp(sender As Object)
        ' Label and LinkLabel both derive from Control, so every control wired in this class
        ' passes this cast. Any other sender would raise InvalidCastException. A Nothing sender
        ' passes DirectCast and then fails on the Tag read below. Being Shared, the method can
        ' touch no form instance state.
        Dim label = DirectCast(sender, Control)
        ' Tag wins whenever it is set. For example, a Tag of "Width of the trimmed page" shows
        ' that string whatever the label's Text is. A Tag that is not a string, such as the
        ' Integer 12, shows its ToString result, "12". Only when Tag is Nothing does the label's
        ' Text become the help.
        Dim help As String = If(label.Tag Is Nothing, label.Text, label.Tag.ToString())
        ' The same help string is passed as both the first and the second argument. The caption is
        ' looked up with the key "Help" each time the method runs. The call passes OK-only buttons
        ' and the Information icon.
        UI.TestableMessageBox(help, help, NetLoc.Localizer.Str("Help"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class
End Namespace
