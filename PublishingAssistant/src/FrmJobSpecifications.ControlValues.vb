' Turns the form's pp controls into a NameValueCollection of job settings, decides which controls
' and labels are enabled from the current choices, and asks whether to save edited settings before
' another job is chosen. GatherUserChoices starts from GetControlValues and adds project, job,
' book and version entries; SaveChanges uses it, runs AdjustDefaultHeadingValues and hands the
' result to SaveSpecs. The choice-changed handlers call EnableDisableControls, which reads header
' and footer contents through HeaderFooterShows and rebuilds the note frame and hyphenation
' combos. The m_Loading, m_IgnoreClick and m_ProcessingJobSelection flags stop that work while the
' form is filling its own controls.
#Region "Usings"
Imports System.Collections.Specialized
Imports Paratext.Base
Imports PublishingAssistant.Utilities
Imports NetLoc
#End Region

Namespace PublishingAssistant
Partial Public Class FrmJobSpecifications
	Inherits Form

#Region "Strings"

#End Region

#Region "Constants"

#End Region

#Region "Member Variables"

#End Region

#Region "Form Refresh code"

	''' <summary>
	''' Gather all the user choices into a NameValueCollection
	''' </summary>
	Private Sub GetControlValues(vrs As NameValueCollection, useID As Boolean)
		' useIDApp is True when the caller asks for InDesign or IDUtilities.IsIDAppRunning returns
		' True. Validation runs only when the caller asked; if it fails, font names are resolved
		' from the local catalog instead.
		Dim useIDApp As Boolean = useID OrElse IDUtilities.IsIDAppRunning()
		If useID Then
			If Not ValidateIDVersionAndFeatureSet() Then useIDApp = False
		End If

		' Each control writes one entry keyed by its Name; Set replaces an existing key, so every
		' name ends up with a single value.
		For Each ctl As Control In m_AllPPcontrols.Values
			' Scripture text combos are stored by ScrTextName rather than by their displayed text.
			If TypeOf ctl Is ScrTextComboBox Then
				vrs.Set(ctl.Name, CType(ctl, ScrTextComboBox).ScrTextName)
			Else
				Select Case ctl.Name
					Case _
						"ppRunningHeaderConsecutiveSeparator", "ppRunningHeaderNonConsecutiveSeparator",
						"ppRunningHeaderNonConsecutiveSeparatorVerseOnly", "ppRunningHeaderChapterVerseSeparator",
						"ppConcContinuationChar"
						' Separator and continuation characters are stored exactly as typed,
						' spaces included, with no further checks.
						vrs.Set(ctl.Name, ctl.Text)
					Case _
						"ppSpacingWordBasic", "ppSpacingWordSquash", "ppSpacingWordStretch", "ppSpacingLetterBasic",
						"ppSpacingLetterSquash", "ppSpacingLetterStretch", "ppSpacingGlyphScaleBasic",
						"ppSpacingGlyphScaleSquash", "ppSpacingGlyphScaleStretch", "ppHorizontalScaling"
						' Spacing percentages drop the "%" and everything after it, then trailing
						' spaces, so "95 %" becomes "95". The control's own Text is rewritten as
						' well.
						If ctl.Text.Contains("%") Then
							ctl.Text = ctl.Text.Remove(ctl.Text.IndexOf("%", StringComparison.InvariantCultureIgnoreCase)).TrimEnd()
						End If
						' Tag gets the same trimming, so SaveChanges, which compares Text with
						' Tag, does not see a change caused only by the sign.
						If Not IsNothing(ctl.Tag) AndAlso ctl.Tag.ToString.Contains("%") Then
							ctl.Tag = ctl.Tag.ToString.Remove(ctl.Tag.ToString.IndexOf("%", StringComparison.InvariantCultureIgnoreCase)).TrimEnd()
						End If
						vrs.Set(ctl.Name, ctl.Text)
					Case Else
						' Header, footer and numbering combos store the Key of the chosen
						' ListItem. A combo whose selection is not a ListItem, such as typed
						' codes, falls through to the text branches below.
						If (ctl.Name.StartsWith("ppHeaderInside") OrElse ctl.Name.StartsWith("ppHeaderCenter") OrElse
							ctl.Name.StartsWith("ppHeaderOutside") OrElse ctl.Name.StartsWith("ppFooterInside") OrElse
							ctl.Name.StartsWith("ppFooterCenter") OrElse ctl.Name.StartsWith("ppFooterOutside") OrElse
							ctl.Name.StartsWith("ppHeaderReferenceHandling") OrElse
							ctl.Name.StartsWith("ppFnoteNumbering") OrElse ctl.Name.StartsWith("ppEFnoteNumbering") OrElse
							ctl.Name.StartsWith("ppXrefNumbering")) AndAlso TypeOf ctl Is ComboBox AndAlso
							TypeOf CType(ctl, ComboBox).SelectedItem Is ListItem Then
							vrs.Set(ctl.Name, CStr(CType(CType(ctl, ComboBox).SelectedItem, ListItem).Key))
						Else
							If ctl.Name.EndsWith("FontName") Then
								If useIDApp Then
									' With InDesign in use, AdobeFont resolves the typed name and
									' its FontFamily is saved. An unknown name is saved as typed
									' and traced together with the size of the combo's list; this
									' trace casts the control to ComboBox.
									Dim font As InDesign.Font = AdobeFont(PAGlobal.IDApp, ctl.Text)
									If Not IsNothing(font) Then
										vrs.Set(ctl.Name, font.FontFamily)
									Else
										vrs.Set(ctl.Name, ctl.Text)
										Trace.TraceInformation("##{0} Unrecognized font name = {1}; Font list size = {2}",
															   "#", ctl.Text, CType(ctl, ComboBox).Items.Count)
									End If
								Else
									' Without InDesign, the name is mapped to its family through
									' the current font catalog.
									vrs.Set(ctl.Name, FontFamilyName(ctl.Text))
								End If
							Else
								If TypeOf ctl Is RadioButton Then
									' Radio buttons store "True" or "False" from Checked.
									vrs.Set(ctl.Name, CStr(CType(ctl, RadioButton).Checked))
								Else
									vrs.Set(ctl.Name, ctl.Text)
								End If
							End If
						End If
				End Select
			End If
		Next
	End Sub

	''' <summary>
	''' Walks currentFontCatalog in order and stops at the first match. A family name is returned
	''' unchanged; a style's FullNameNative returns its family, so if family "Alpha" lists style
	''' "Alpha Bold", "Alpha Bold" gives "Alpha". An unmatched name is returned as given.
	''' </summary>
	Private Function FontFamilyName(fontName As String) As String
		For Each fontItem As FontFamilyItem In currentFontCatalog.Values
			If fontItem.FontFamilyName = fontName Then Return fontName
			For Each styleItem As FontStyleItem In fontItem.FontStyleList.Values
				If styleItem.FullNameNative = fontName Then Return fontItem.FontFamilyName
			Next
		Next
		Return fontName
	End Function

	''' <summary>
	''' Label associated with ctl shares same enabled state as ctl
	''' </summary>
	''' <param name="ctl">Control who's label we are checking</param>
	Private Function CtlLabelEnabled(ctl As Control) As Boolean
		' For "ppFoo", this searches every nested control for "LabelppFoo" and takes the Enabled
		' state of the first one found. Names without the "pp" prefix, or with no such label,
		' count as enabled.
		Dim ctlName = ctl.Name
		If ctlName.StartsWith("pp") Then
			ctlName = "Label" + ctlName
			Dim lbls = Controls.Find(ctlName, True)
			If lbls.Length > 0 Then Return lbls(0).Enabled
		End If
		Return True
	End Function

	Private Sub HandleHeaderLocationCtlLabels(paJobVersion As JobCreatedTypes)
		' Nothing changes while the running header group is disabled. Jobs from PA3 onward have a
		' separate right-page header row, so the left row is labelled "Left Page Head"; older jobs
		' show a single "Header" row.
		If GroupBoxRunningHeaderFooter.Enabled Then
			HandleRightPageHeaderCombos(paJobVersion)
			LabelHeaderLP.Text = CStr(IIf(paJobVersion >= JobCreatedTypes.PA3, "Left Page Head", "Header"))
		End If
	End Sub

	Private Sub HandleRightPageHeaderCombos(paJobVersion As JobCreatedTypes)
		' The comparison relies on the ordering of JobCreatedTypes, where PA3 and later values
		' count as newer.
		LabelHeaderRP.Enabled = paJobVersion >= JobCreatedTypes.PA3
		ppHeaderInsideRP.Enabled = paJobVersion >= JobCreatedTypes.PA3
		ppHeaderCenterRP.Enabled = ppHeaderInsideRP.Enabled
		ppHeaderOutsideRP.Enabled = ppHeaderInsideRP.Enabled
	End Sub

	Private Sub EnableDisableControls()
		' Returns at once during job selection or before the control map exists.
		' Application.DoEvents first processes pending window messages.
		If m_ProcessingJobSelection Then Return
		Application.DoEvents()
		If m_AllPPcontrols Is Nothing Then Return
		' With no job, an empty job name or the read-only job, every pp control is disabled except
		' the project, InDesign version and job selectors, so a job can still be picked.
		If IsNothing(Job) OrElse ppTypesettingJob.Text = "" OrElse ppTypesettingJob.Text = readOnlyJob Then
			' if the chosen job is an adapted one, don't touch anything
			For Each ctl As Control In m_AllPPcontrols.Values
				If ctl.Name.StartsWith("ppPtwProject") OrElse ctl.Name.StartsWith("ppIDVersion") OrElse
				   ctl.Name.StartsWith("ppTypesettingJob") Then
					' want these enabled
				Else
					ctl.Enabled = False
				End If
			Next
			ButtonRefreshStyles.Enabled = False
			EnableDisableCreateAppendButtons()
			' Groups are re-evaluated here only when no job name is entered at all.
			If ppTypesettingJob.Text = "" Then EnableDisableGroups()
		Else
			' The read-only branch disables ppUseSavedStylesheet, so the next real job re-enables
			' every control once. Later in this branch ppUseSavedStylesheet is enabled whenever a
			' job name is set, so later calls skip the bulk step and only apply the rules below.
			If Not ppUseSavedStylesheet.Enabled Then
				For Each ctl As Control In m_AllPPcontrols.Values
					ctl.Enabled = True
				Next
			End If
			ButtonRefreshStyles.Enabled = True
			' The EF numbering row is shown only for a study Bible.
			labelppEFnoteNumbering.Visible = ppStudyBible.Text = "Yes"
			ppEFnoteNumbering.Visible = labelppEFnoteNumbering.Visible

			ButtonCreate_New_Job.Enabled = (m_ScrText IsNot Nothing)
			' Note font size and interline spacing apply when footnotes or cross references are
			' typeset, or for a study Bible with the complex custom layout.
			Dim fnOrXrefAllowed As Boolean =
					(ppTypesetFNotes.Text = "Yes" OrElse ppTypesetXRefs.Text = "Yes") OrElse
					(ppStudyBible.Text = "Yes" AndAlso ppCustomLayoutComplex.Checked)
			LabelppFontSizeNotes.Enabled = fnOrXrefAllowed
			ppFontSizeNotes.Enabled = fnOrXrefAllowed
			' Each numbering choice needs its note type switched on and a job created by PA3 or
			' later.
			ppFnoteNumbering.Enabled = ppTypesetFNotes.Text = "Yes" AndAlso Job.JobCreationPaVersion >= JobCreatedTypes.PA3
			ppEFnoteNumbering.Enabled = ppStudyBible.Text = "Yes" AndAlso Job.JobCreationPaVersion >= JobCreatedTypes.PA3
			ppXrefNumbering.Enabled = ppTypesetXRefs.Text = "Yes" AndAlso Job.JobCreationPaVersion >= JobCreatedTypes.PA3
			labelppFnoteNumbering.Enabled = ppFnoteNumbering.Enabled
			labelppEFnoteNumbering.Enabled = ppEFnoteNumbering.Enabled
			LabelppXrefNumbering.Enabled = ppXrefNumbering.Enabled
			LabelppSpacingInterlineNotes.Enabled = fnOrXrefAllowed
			ppSpacingInterlineNotes.Enabled = fnOrXrefAllowed
			LabelppFootnoteCallerFontStyle.Enabled = ppTypesetFNotes.Text = "Yes"
			ppFootnoteCallerFontStyle.Enabled = ppTypesetFNotes.Text = "Yes"
			LabelppCrossReferenceCallerFontStyle.Enabled = ppTypesetXRefs.Text = "Yes"
			ppCrossReferenceCallerFontStyle.Enabled = ppTypesetXRefs.Text = "Yes"
			' In these rules a study Bible counts only while its combo is enabled and set to
			' "Yes". The rule leading also needs the note rule set to "Yes".
			LabelppNoteRule.Enabled = LabelppFontSizeNotes.Enabled AndAlso
									  (Not ppStudyBible.Enabled OrElse Not ppStudyBible.Text = "Yes")
			ppNoteRule.Enabled = LabelppNoteRule.Enabled
			ppNoteFrameRuleLeading.Enabled = ppNoteRule.Enabled AndAlso ppNoteRule.Text = "Yes"
			LinkLabelppNoteFrameRuleLeading.Enabled = ppNoteFrameRuleLeading.Enabled

			LabelppNoteOnNewline.Enabled = ppTypesetFNotes.Text = "Yes" AndAlso
										   (Not ppStudyBible.Enabled OrElse Not ppStudyBible.Text = "Yes")
			ppNoteOnNewline.Enabled = LabelppNoteOnNewline.Enabled

			' The gap between footnotes and cross references applies only when both are typeset
			' and not merged, and no study Bible is active.
			LabelppSpaceBetweenFtAndXt.Enabled = ppMergeFnotesAndXrefs.Text <> "Yes" AndAlso
												 ppTypesetFNotes.Text = "Yes" AndAlso ppTypesetXRefs.Text = "Yes" AndAlso
												 (Not ppStudyBible.Enabled OrElse Not ppStudyBible.Text = "Yes")
			ppSpaceBetweenFtAndXt.Enabled = LabelppSpaceBetweenFtAndXt.Enabled

			LabelppFootnoteReferenceFontStyle.Enabled = ppFootnoteIncludeReference.Text = "Yes"
			ppFootnoteReferenceFontStyle.Enabled = LabelppFootnoteReferenceFontStyle.Enabled

			LabelppHideFnoteCallee.Enabled = ppTypesetFNotes.Text = "Yes" AndAlso
											 (Not ppStudyBible.Enabled OrElse Not ppStudyBible.Text = "Yes")
			ppHideFnoteCallee.Enabled = LabelppHideFnoteCallee.Enabled

			LabelppHideXrefCallee.Enabled = ppTypesetXRefs.Text = "Yes" AndAlso
											(Not ppStudyBible.Enabled OrElse Not ppStudyBible.Text = "Yes")
			ppHideXrefCallee.Enabled = LabelppHideXrefCallee.Enabled

			' The column count is fixed for a diglot, which forces "2". The Tag is set too, so
			' SaveChanges does not treat this forced value as a user edit.
			LabelppNumberOfColumns.Enabled = (Not ppStudyBible.Enabled OrElse Not ppStudyBible.Text = "Yes") AndAlso
											 (ppDiglot.Text <> "Yes")
			ppNumberOfColumns.Enabled = LabelppNumberOfColumns.Enabled
			If ppDiglot.Text = "Yes" Then
				ppNumberOfColumns.Text = "2"
				ppNumberOfColumns.Tag = "2"
			End If
			' A gutter needs more than one column in an enabled column combo, or a diglot, whose
			' column combo is disabled but holds "2".
			LabelppColumnGutter.Enabled = (ppNumberOfColumns.Text <> "1" AndAlso ppNumberOfColumns.Enabled) OrElse
										  ppDiglot.Text = "Yes"
			ppColumnGutter.Enabled = LabelppColumnGutter.Enabled

			LabelppColumnGutterRule.Enabled = ppColumnGutter.Enabled
			ppColumnGutterRule.Enabled = ppColumnGutter.Enabled
			' Offsets for the gutter rule apply only when the rule is enabled and set to "Yes";
			' the bottom offset also requires the top offset to be enabled.
			LabelppColumnGutterRuleTopOffset.Enabled = (ppColumnGutterRule.Text = "Yes") AndAlso ppColumnGutterRule.Enabled
			ppColumnGutterRuleTopOffset.Enabled = LabelppColumnGutterRuleTopOffset.Enabled AndAlso
												  LabelppColumnGutterRuleTopOffset.Enabled
			LabelppColumnGutterRuleBottomOffset.Enabled = (ppColumnGutterRule.Text = "Yes") AndAlso
														  ppColumnGutterRuleTopOffset.Enabled
			ppColumnGutterRuleBottomOffset.Enabled = LabelppColumnGutterRuleBottomOffset.Enabled AndAlso
													 LabelppColumnGutterRuleBottomOffset.Enabled

			' Chapter and psalm strings apply only to the "Centered" and "Inline" number styles.
			LabelppChapterString.Enabled = ppChapterNumber.Text = "Centered" OrElse ppChapterNumber.Text = "Inline"
			ppChapterString.Enabled = LabelppChapterString.Enabled

			LabelppPsalmString.Enabled = ppPsalmsChapterNumber.Text = "Centered" OrElse ppPsalmsChapterNumber.Text = "Inline"
			ppPsalmString.Enabled = LabelppPsalmString.Enabled

			' Header font size needs content in some header or footer position. The separators
			' need a chapter-verse reference in some position.
			LabelppFontRunningHeaderSize.Enabled = ShowingHeaderOrFooter()
			ppFontRunningHeaderSize.Enabled = LabelppFontRunningHeaderSize.Enabled
			LabelppRunningHeaderConsecutiveSeparator.Enabled = ShowingHeaderFooterCVReferences()
			ppRunningHeaderConsecutiveSeparator.Enabled = LabelppRunningHeaderConsecutiveSeparator.Enabled
			LabelppRunningHeaderNonConsecutiveSeparator.Enabled = ppRunningHeaderConsecutiveSeparator.Enabled
			ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Enabled = ppRunningHeaderConsecutiveSeparator.Enabled
			LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Enabled = ShowingHeaderFooterVerseReferences()
			ppRunningHeaderNonConsecutiveSeparator.Enabled = LabelppRunningHeaderNonConsecutiveSeparator.Enabled

			LabelppRunningHeaderChapterVerseSeparator.Enabled = LabelppRunningHeaderNonConsecutiveSeparator.Enabled
			ppRunningHeaderChapterVerseSeparator.Enabled = LabelppRunningHeaderNonConsecutiveSeparator.Enabled
			' Space below needs header content. The first-page page-number choice needs a page
			' number in some position.
			LabelppRunningHeaderSpaceBelow.Enabled = ShowingHeader()
			ppRunningHeaderSpaceBelow.Enabled = LabelppRunningHeaderSpaceBelow.Enabled
			LabelppShowPageNumberFirstPage.Enabled = ShowingHeaderFooterPageNumber()
			ppShowPageNumberFirstPage.Enabled = LabelppShowPageNumberFirstPage.Enabled
			' The note gutter rule below reads GroupFootnote_Frame.Enabled, so it is worked out
			' after EnableDisableGroups has run.
			EnableDisableGroups()

			EnableDisableCreateAppendButtons()

			' The gutter rule and its width apply to frame styles starting with "2", the
			' two-column page-wide style.
			LabelppNoteGutterRule.Enabled = GroupFootnote_Frame.Enabled AndAlso ppNoteFrameStyle.Text.StartsWith("2")
			ppNoteGutterRule.Enabled = LabelppNoteGutterRule.Enabled
			LabelppNoteFrameGutterWidth.Enabled = ppNoteGutterRule.Enabled
			ppNoteFrameGutterWidth.Enabled = ppNoteGutterRule.Enabled

			' The caller font style needs a glossary caller to be entered.
			LabelppGlossaryCallerFontStyle.Enabled = ppGlossaryCaller.Text.Length > 0
			ppGlossaryCallerFontStyle.Enabled = LabelppGlossaryCallerFontStyle.Enabled

			ButtonRefreshStyles.Enabled = ppTypesettingJob.Text <> ""
			ppUseSavedStylesheet.Enabled = ButtonRefreshStyles.Enabled

			' Rebuilt after the column rules above, because the offered styles depend on the final
			' ppNumberOfColumns.Text.
			PopulateNoteStyleCombo()

			PopulateHyphenationCombo()
			' Index 0 is "None", so any index above 0 means hyphenation is on. Capitalized words
			' need index 2 or above, a language. The word list at index 1 also pins that combo to
			' its second item and disables it.
			LinkLabelppHyphenateWordsWithAtLeast.Enabled = ppHyphenation.SelectedIndex > 0
			ppHyphenateWordsWithAtLeast.Enabled = ppHyphenation.SelectedIndex > 0
			LinkLabelppHyphenateAfterFirst.Enabled = ppHyphenation.SelectedIndex > 0
			ppHyphenateAfterFirst.Enabled = ppHyphenation.SelectedIndex > 0
			LinkLabelppHyphenateBeforeLast.Enabled = ppHyphenation.SelectedIndex > 0
			ppHyphenateBeforeLast.Enabled = ppHyphenation.SelectedIndex > 0
			LinkLabelppHyphenLimit.Enabled = ppHyphenation.SelectedIndex > 0
			ppHyphenLimit.Enabled = ppHyphenation.SelectedIndex > 0
			LinkLabelppHyphenationZone.Enabled = ppHyphenation.SelectedIndex > 0
			ppHyphenationZone.Enabled = ppHyphenation.SelectedIndex > 0
			LinkLabelppHyphenateCapitalizedWords.Enabled = ppHyphenation.SelectedIndex > 0
			ppHyphenateCapitalizedWords.Enabled = ppHyphenation.SelectedIndex > 1
			If ppHyphenation.Text = "hyphenatedWords.txt" Then
				ppHyphenateCapitalizedWords.SelectedIndex = 1
				ppHyphenateCapitalizedWords.Enabled = False
			End If
			LinkLabelppHyphenateLastWord.Enabled = ppHyphenation.SelectedIndex > 0
			ppHyphenateLastWord.Enabled = ppHyphenation.SelectedIndex > 0
			LinkLabelppHyphenateAcrossColumns.Enabled = ppHyphenation.SelectedIndex > 0
			ppHyphenateAcrossColumns.Enabled = ppHyphenation.SelectedIndex > 0

			' A Middle East region with binding index 0 switches the header and footer positions,
			' the chapter and psalm strings and the glossary caller to right-to-left entry. Every
			' other case switches them back.
			If ppIDVersionRegion.Text = "Middle East" AndAlso ppPageBinding.SelectedIndex = 0 Then
				ppHeaderCenterLP.RightToLeft = RightToLeft.Yes
				ppHeaderCenterRP.RightToLeft = RightToLeft.Yes
				ppHeaderInsideLP.RightToLeft = RightToLeft.Yes
				ppHeaderInsideRP.RightToLeft = RightToLeft.Yes
				ppHeaderOutsideLP.RightToLeft = RightToLeft.Yes
				ppHeaderOutsideRP.RightToLeft = RightToLeft.Yes
				ppFooterCenter.RightToLeft = RightToLeft.Yes
				ppFooterInside.RightToLeft = RightToLeft.Yes
				ppFooterOutside.RightToLeft = RightToLeft.Yes
				ppChapterString.RightToLeft = RightToLeft.Yes
				ppPsalmString.RightToLeft = RightToLeft.Yes
				ppGlossaryCaller.RightToLeft = RightToLeft.Yes
			Else
				ppHeaderCenterLP.RightToLeft = RightToLeft.No
				ppHeaderCenterRP.RightToLeft = RightToLeft.No
				ppHeaderInsideLP.RightToLeft = RightToLeft.No
				ppHeaderInsideRP.RightToLeft = RightToLeft.No
				ppHeaderOutsideLP.RightToLeft = RightToLeft.No
				ppHeaderOutsideRP.RightToLeft = RightToLeft.No
				ppFooterCenter.RightToLeft = RightToLeft.No
				ppFooterInside.RightToLeft = RightToLeft.No
				ppFooterOutside.RightToLeft = RightToLeft.No
				ppChapterString.RightToLeft = RightToLeft.No
				ppPsalmString.RightToLeft = RightToLeft.No
				ppGlossaryCaller.RightToLeft = RightToLeft.No
			End If
			' Each marginal verse setting follows ppMarginalVerses being "Yes". The text and
			' poetry markers also need hide-in-body to be "Yes".
			ppMarginalVersesLocation.Enabled = (ppMarginalVerses.Text = "Yes")
			ppMarginalVersesOffset.Enabled = ppMarginalVersesLocation.Enabled
			ppMarginalVersesToShow.Enabled = ppMarginalVersesOffset.Enabled
			ppMarginalVersesHideInBody.Enabled = ppMarginalVersesToShow.Enabled
			ppMarginalVersesTextMarker.Enabled = ppMarginalVersesHideInBody.Enabled AndAlso
												 ppMarginalVersesHideInBody.Text = "Yes"
			ppMarginalVersesPoetryMarkers.Enabled = ppMarginalVersesTextMarker.Enabled
		End If
	End Sub

	''' <summary>
	''' If any of the controls on all 5 tabs have been changed, and if this is not a new job, ask
	''' the user if they want to save their changes, whether or not this was a new job
	''' </summary>
	''' <returns>Return false if the program should NOT change to another job specification
	''' Return true if it is OK to change to a different job specification</returns>
	Private Function SaveChanges(Optional callingCtl As Control = Nothing, Optional replacementValue As String = "",
								 Optional ByVal forceSave As Boolean = False) _
		As Boolean
		' NOTE: A Job folder was already created and added to the file system,
		' if CreatingNewJob is true User has specified an initial set of Justification and Hyphenation attributes.
		Dim currentControlValue As String
		' Only a loaded job that is not the read-only one is checked; otherwise the function
		' returns True and saves nothing.
		If Not IsNothing(m_Job) AndAlso readOnlyJob <> m_Job.JobName Then
			Dim changesFound As Boolean = False

			' Property category panels are checked first, and any one marked Changed is enough.
			' This check runs only when the panel's first child is a CtlCategory.
			If Not forceSave AndAlso FlowLayoutPanel1.Controls.Count > 0 _
					AndAlso TypeOf FlowLayoutPanel1.Controls(0) Is CtlCategory Then
				For Each ctlPropCategory As CtlCategory In FlowLayoutPanel1.Controls
					If ctlPropCategory.Changed Then
						changesFound = True
						Exit For
					End If
				Next
			End If
			' Next, each pp control's text is compared with its Tag, the value it was loaded with.
			' For callingCtl, replacementValue stands in for its text, so a handler can test a
			' pending value: a combo about to change to "2" passes itself and "2".
			If Not changesFound AndAlso Not forceSave Then
				For Each ctl As Control In m_AllPPcontrols.Values
					If Not callingCtl Is Nothing AndAlso ctl.Name = callingCtl.Name Then
						currentControlValue = replacementValue
					Else
						currentControlValue = ctl.Text
					End If
					If currentControlValue <> ctl.Tag.ToString Then
						changesFound = True
						Exit For
					End If
				Next
			End If

			Dim savechoice As DialogResult

			' forceSave saves without checking or asking. Changes on a job still being created are
			' not saved here and need no answer. Cancel returns False so the caller stays on the
			' current job.
			If forceSave Then
				savechoice = DialogResult.Yes
			ElseIf changesFound AndAlso Not m_CreatingNewJob Then
				savechoice = UI.TestableMessageBox("Do you want to save your Job Specification changes?",
												Localizer.Str("Do you want to save your Job Specification changes?"),
												Localizer.Str("Unsaved Changes!"),
												MessageBoxButtons.YesNoCancel,
												MessageBoxIcon.Warning)
			Else
				savechoice = DialogResult.No
			End If
			If savechoice = DialogResult.Cancel Then
				Return False
			ElseIf savechoice = DialogResult.Yes Then
				' Choices are gathered without forcing InDesign validation; font names go through
				' InDesign only if IDUtilities.IsIDAppRunning is True.
				Dim choices As NameValueCollection = GatherUserChoices(False)
				AdjustDefaultHeadingValues(choices)
				SaveSpecs(choices)
			End If
		End If
		Return True
	End Function

	Private Sub AdjustDefaultHeadingValues(vrs As NameValueCollection)
		' Runs AdjustDefaultValueForOneField on the six header and three footer position entries
		' before they are saved.
		AdjustDefaultValueForOneField(vrs, "ppHeaderInsideRP")
		AdjustDefaultValueForOneField(vrs, "ppHeaderInsideLP")
		AdjustDefaultValueForOneField(vrs, "ppHeaderOutsideRP")
		AdjustDefaultValueForOneField(vrs, "ppHeaderOutsideLP")
		AdjustDefaultValueForOneField(vrs, "ppHeaderCenterRP")
		AdjustDefaultValueForOneField(vrs, "ppHeaderCenterLP")
		AdjustDefaultValueForOneField(vrs, "ppFooterInside")
		AdjustDefaultValueForOneField(vrs, "ppFooterOutside")
		AdjustDefaultValueForOneField(vrs, "ppFooterCenter")
	End Sub

	''' <summary>
	''' These choices decide which other settings apply.
	''' </summary>
	Private Sub ppControl_EnableDisable(sender As Object, e As EventArgs) Handles ppChapterNumber.SelectedIndexChanged,
			ppColumnGutterRule.SelectedIndexChanged, ppConcordance.SelectedIndexChanged, ppDiglot.SelectedIndexChanged,
			ppDiglotAlignmentOptions.SelectedIndexChanged, ppFootnoteIncludeReference.SelectedIndexChanged, ppHyphenation.SelectedIndexChanged,
			ppMergeFnotesAndXrefs.SelectedIndexChanged, ppNoteFrameStyle.SelectedIndexChanged, ppNumberOfColumns.SelectedIndexChanged,
			ppPOD.SelectedIndexChanged, ppPageBinding.SelectedIndexChanged, ppPsalmsChapterNumber.SelectedIndexChanged,
			ppStudyBible.SelectedIndexChanged, ppTypesetFNotes.SelectedIndexChanged, ppTypesetXRefs.SelectedIndexChanged
		' Skipped while loading and while PopulateNoteStyleCombo refills ppNoteFrameStyle, which
		' would otherwise re-enter EnableDisableControls.
		If m_Loading OrElse m_IgnoreClick Then Return
		EnableDisableControls()
	End Sub

	''' <summary>
	''' The InDesign version decides the font catalog and the features the job may use.
	''' </summary>
	Private Sub ppIDVersion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ppIDVersion.SelectedIndexChanged,
			ppIDVersionRegion.SelectedIndexChanged
		If m_Loading Then Return
		' Font combos are refilled only when UpdateFontCatalog reports True; control states are
		' re-evaluated either way.
		If UpdateFontCatalog("") Then
			For Each fontCombo As ComboBoxFont In m_AllPPcontrols.Values.OfType(Of ComboBoxFont)()
				PopulateFontCombo(fontCombo)
			Next
		End If
		EnableDisableControls()
	End Sub

	''' <summary>
	''' A version or region marked wrong is checked again once the user has changed it.
	''' </summary>
	Private Sub ppIDVersion_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ppIDVersion.Validating,
			ppIDVersionRegion.Validating
		If ErrorProvider1.GetError(DirectCast(sender, Control)) <> "" Then ValidateIDVersionAndFeatureSet()
	End Sub

	''' <summary>
	''' The user's choices: the values of the pp controls, with the project, job and books they are for.
	''' </summary>
	Private Function GatherUserChoices(useID As Boolean) As NameValueCollection
		' Order matters because Set overwrites keys. Control values come first, then
		' breakingChanges, then the fixed project, job, book and size entries, so those win over
		' any control with the same name.
		Dim vrs As New NameValueCollection
		GetControlValues(vrs, useID)
		' The newer renderings: all of them for a new job (CreateNewJob), the saved ones for an opened job
		Dim changes As New Dictionary(Of String, String)
		breakingChanges.AddValues(changes)
		For Each change In changes
			vrs.Set(change.Key, change.Value)
		Next
		vrs.Set("Books", m_SelectedBooks.Books)
		vrs.Set("ppProjectName", m_ScrText.Name)
		vrs.Set("ppProjectGuid", m_ScrText.Guid.Id)
		vrs.Set("ppJobName", m_Job.JobName)
		vrs.Set("ppJobFolder", m_Job.JobPath)
		' ppIDME is "Yes" only for the "Middle East" region text.
		vrs.Set("ppIDME", If(ppIDVersionRegion.Text = "Middle East", "Yes", "No"))
		' The job counts as made by this version (Job.JobCreationPaVersion)
		vrs.Set("ppPADataVersion", PAGlobal.AppDataVersion)
		vrs.Set("CustomPODWidth", m_CustomPODWidth)
		vrs.Set("CustomPODHeight", m_CustomPODHeight)
		Return vrs
	End Function

	''' <summary>
	''' Documents are made for the loaded job (never the read-only one) and at least one book;
	''' appending takes one canonical book, and neither a diglot nor a custom layout.
	''' </summary>
	Private Sub EnableDisableCreateAppendButtons()
		' Choosing books needs a project. Creating documents needs the loaded job to match the job
		' name in the box.
		cmdBooks.Enabled = m_ScrText IsNot Nothing
		ButtonCreateIDDocs.Enabled = m_ScrText IsNot Nothing AndAlso m_Job IsNot Nothing AndAlso m_Job.JobName = ppTypesettingJob.Text AndAlso
			m_Job.JobName <> readOnlyJob AndAlso m_SelectedBooks.Count > 0
		' Appending adds more conditions to Create: exactly one selected book, no diglot, no study
		' Bible, and a canonical first book.
		ButtonAppendToOpenDocument.Enabled = ButtonCreateIDDocs.Enabled AndAlso m_SelectedBooks.Count = 1 AndAlso ppDiglot.Text <> "Yes" AndAlso
			ppStudyBible.Text <> "Yes" AndAlso SIL.Scripture.Canon.IsCanonical(m_SelectedBooks.FirstSelectedBookNum)
	End Sub

	Private Function ShowingHeaderOrFooter() As Boolean
		' A footer counts toward either page, because LeftPageHeaderFooter and
		' RightPageHeaderFooter both list the three shared footer positions.
		Return ShowingHeader() OrElse ShowingFooter()
	End Function

	Private Function ShowingHeader() As Boolean
		Return HeaderFooterShows({ppHeaderInsideLP, ppHeaderCenterLP, ppHeaderOutsideLP, ppHeaderInsideRP, ppHeaderCenterRP, ppHeaderOutsideRP},
								 Function(contents) contents.NotEmpty())
	End Function

	Private Function ShowingFooter() As Boolean
		Return HeaderFooterShows({ppFooterInside, ppFooterCenter, ppFooterOutside}, Function(contents) contents.NotEmpty())
	End Function

	Private Function ShowingHeaderFooterPageNumber() As Boolean
		Return ShowingLPPageNumber() OrElse ShowingRPPageNumber()
	End Function

	Private Function ShowingHeaderFooterCVReferences() As Boolean
		Return ShowingLPCVReferences() OrElse ShowingRPCVReferences()
	End Function

	Private Function ShowingHeaderFooterVerseReferences() As Boolean
		Return HeaderFooterShows(LeftPageHeaderFooter().Concat(RightPageHeaderFooter()), Function(contents) contents.ContainsVerseNumber())
	End Function

	Private Function ShowingLPCVReferences() As Boolean
		Return HeaderFooterShows(LeftPageHeaderFooter(), Function(contents) contents.ContainsCVReference())
	End Function

	Private Function ShowingRPCVReferences() As Boolean
		Return HeaderFooterShows(RightPageHeaderFooter(), Function(contents) contents.ContainsCVReference())
	End Function

	Private Function ShowingLPPageNumber() As Boolean
		Return HeaderFooterShows(LeftPageHeaderFooter(), Function(contents) contents.ContainsPageNumber())
	End Function

	Private Function ShowingRPPageNumber() As Boolean
		Return HeaderFooterShows(RightPageHeaderFooter(), Function(contents) contents.ContainsPageNumber())
	End Function

	Private Function LeftPageHeaderFooter() As ComboBox()
		Return {ppHeaderInsideLP, ppHeaderCenterLP, ppHeaderOutsideLP, ppFooterInside, ppFooterCenter, ppFooterOutside}
	End Function

	Private Function RightPageHeaderFooter() As ComboBox()
		Return {ppHeaderInsideRP, ppHeaderCenterRP, ppHeaderOutsideRP, ppFooterInside, ppFooterCenter, ppFooterOutside}
	End Function

	''' <summary>
	''' True when one of the header or footer combos holds contents that pass the test: a choice
	''' from the list by its key, typed codes as they are.
	''' </summary>
	Private Shared Function HeaderFooterShows(combos As IEnumerable(Of ComboBox), test As Func(Of Headers.HeaderContentsOptions, Boolean)) As Boolean
		' Any stops at the first combo whose contents pass. A list choice is tested by its Key, so
		' display wording does not affect the result.
		Return combos.Any(Function(combo) test(New Headers.HeaderContentsOptions(
			If(TypeOf combo.SelectedItem Is ListItem, CStr(DirectCast(combo.SelectedItem, ListItem).Key), combo.Text))))
	End Function

	''' <summary>
	''' The note frame styles that suit the number of columns: all of them for two columns (or none
	''' entered), otherwise the page-wide ones. The choice is kept while it is offered.
	''' </summary>
	Private Sub PopulateNoteStyleCombo()
		' A blank or "2" column count offers six styles; any other count offers the two page-wide
		' ones.
		Dim styles As String() = If(ppNumberOfColumns.Text = "" OrElse ppNumberOfColumns.Text = "2",
			{"1 Column - Page Wide", "2 Columns - Page Wide", "1 Column - Left", "1 Column - Right", "1 Column - Inside", "1 Column - Outside"},
			{"1 Column - Page Wide", "2 Columns - Page Wide"})
		' The combo is rebuilt only when the item count differs. Going from 2 columns to 1 drops
		' from six to two items; a choice of "1 Column - Left" is no longer offered, IndexOf gives
		' -1, and Math.Max selects index 0.
		If styles.Length = ppNoteFrameStyle.Items.Count Then Return
		Dim choice As String = ppNoteFrameStyle.Text
		' m_IgnoreClick keeps the SelectedIndexChanged handler from calling EnableDisableControls
		' again while this method is already running inside it.
		m_IgnoreClick = True
		ppNoteFrameStyle.Items.Clear()
		ppNoteFrameStyle.Items.AddRange(styles)
		ppNoteFrameStyle.SelectedIndex = Math.Max(0, ppNoteFrameStyle.Items.IndexOf(choice))
		m_IgnoreClick = False
	End Sub

	''' <summary>
	''' No hyphenation, the project's list of hyphenated words, then the languages InDesign
	''' hyphenates (see EnableDisableControls for what each index means).
	''' </summary>
	Private Sub PopulateHyphenationCombo()
		' Filled only once. Index 0 is "None", index 1 the word list, and every index from 2 up is
		' one of the keys of LocaleUtilities.HyphenationLanguages.
		If ppHyphenation.Items.Count > 0 Then Return
		ppHyphenation.Items.AddRange({"None", "hyphenatedWords.txt"})
		ppHyphenation.Items.AddRange(LocaleUtilities.HyphenationLanguages.Keys.ToArray())
	End Sub

#End Region

End Class
End Namespace
