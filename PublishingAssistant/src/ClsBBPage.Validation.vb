' Validates and repairs one laid-out InDesign page: it resets its paragraphs and frames, places
' and checks illustrations, and reports overset frames, column balance and header/footer text.
' ValidateNotes is the main entry. It checks the note frame position, then the illustrations, then
' the notes, then overflow, stopping at the first failure; only on success, with status shown,
' does it nudge figure groups to the baseline grid. ValidateImages fills m_InlineFigs through
' GatherInlineFigsOnPage, and ValidateNotes reads its keys afterwards. Figure frames labelled "ok"
' are skipped when later pages are validated. Methods that change layout set
' needToRecalculateGutterRule.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports NetLoc
Imports Paratext.Data
Imports PtxUtils
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Interfaces
Imports PublishingAssistant.Utilities
#End Region

Namespace PublishingAssistant
    Partial Public Class ClsBBPage
        Inherits ClsPageBase


        ''' <summary>
        ''' Initialize the class variables
        ''' </summary>
        ''' <param name="pg"></param>
        ''' <param name="iddoc"></param>
        ''' <param name="docPrefs"></param>
        ''' <param name="scr"></param>
        ''' <param name="adjustmentProps"></param>
        ''' <param name="parentDoc"></param>
        ''' <param name="job"></param>
        ''' <param name="commonDoc_"></param>
        ''' <param name="docprefs_Secondary"></param>
        Public Overrides Sub Init(
            pg As InDesign.Page,
            iddoc As InDesign.Document,
            docPrefs As IDocPreferences,
            scr As ScrText,
            adjustmentProps As AdjustmentProperties,
            parentDoc As IDocument,
            job As Job,
            commonDoc_ As ICommonDocumentProcedures,
            Optional docprefs_Secondary As IDocPreferences = Nothing
            )
            ' Forwards to the overload that takes the concrete types; CType raises an
            ' InvalidCastException if an argument is a different implementation, while a Nothing
            ' secondary preference set passes through as Nothing.
            Init(pg, iddoc, CType(docPrefs, ClsDocPreferences), scr, adjustmentProps, CType(parentDoc, ClsDocument), job, CType(commonDoc_, ClsCommonDocumentProcedures), CType(docprefs_Secondary, ClsDocPreferences))
        End Sub

        ''' <summary>
        ''' Returns page to basic settings:
        ''' the note frame is reset, paras have default indents
        ''' and there is no column balance frame.
        ''' </summary>
        Public Sub ResetPageToDefaults()
            ' The note frame is reset before the paragraphs, and True keeps a paragraph with a
            ' multi-column or multi-page span as it is.
            ResetNoteFrame()
            ResetPageParasToDefaults(True)

            ' The frame is deleted from the document and the field cleared, so later code never
            ' touches a deleted InDesign object.
            If m_ColumnBalanceFrame IsNot Nothing Then
                m_ColumnBalanceFrame.Delete()
                m_ColumnBalanceFrame = Nothing
            End If
            ' Any change to frames or indents can move the gutter rule, so it is flagged for
            ' recalculation rather than redrawn here.
            needToRecalculateGutterRule = True
        End Sub

        ''' <summary>
        ''' Removes the manual adjustments of the paragraphs on this page.
        ''' Don't call unless you're going to reimport paras after it.
        ''' </summary>
        ''' <param name="skip1StIfSpans">Don't reset a paragraph that
        ''' has a multi-col or multi-page span.</param>
        Public Overloads Sub ResetPageParasToDefaults(skip1StIfSpans As Boolean)
            ' A fresh PageParas is built over this page's paragraphs with the current adjustment
            ' properties and preferences; it does the actual reset.
            Dim p As PageParas = New PageParas(m_Pg, m_AdjustmentProps, False, m_DocPrefs, New BreakingChanges(m_DocPrefs))
            p.ResetToDefaultValues(skip1StIfSpans)
            needToRecalculateGutterRule = True
        End Sub

        ''' <summary>
        ''' When user edits live text we may be called upon to add a page.
        ''' </summary>
        ''' <param name="previousTextFrame">The text frame from which text spilled.</param>
        Private Sub FireNeedToAddPage(previousTextFrame As IDTextFrame)
            ' The second event argument is always Nothing from this caller.
            RaiseEvent NeedToAddPage(previousTextFrame, Nothing)
        End Sub

        ''' <summary>
        ''' Returns Object: the page an illustration was moved from (for the caller to redo), False
        ''' when insertion failed, or True, including when the page has no illustrations. The
        ''' program's page places them, as its documents mark them (hidden illustration entries).
        ''' </summary>
        Public Shadows Function InsertIllustrations(ByRef doNotValidatePics As Boolean)
            ' The page object does the placement and returns a pair: Item1 is a page an
            ' illustration was moved from, or Nothing, and Item2 is the success flag.
            ' doNotValidatePics is only read here, despite being ByRef.
            Dim inlineFigsResult = PAPage.InsertIllustrations(New OperationOptions().SetDoNotValidateIllustrations(doNotValidatePics))
            needToRecalculateGutterRule = True
            ' A moved-from page takes priority over the flag, so the caller gets a page to redo;
            ' otherwise the Boolean result is returned as Object.
            If inlineFigsResult.Item1 IsNot Nothing Then Return inlineFigsResult.Item1
            Return inlineFigsResult.Item2
        End Function

        ''' <summary>
        ''' Check for important overflow in the text frames of the page that
        ''' have no next frame. Body frames on the last page are not reported.
        ''' </summary>
        ''' <param name="showStatus">
        ''' When validating from the plugin vs. cmd line we'd rather
        ''' not have msgbox's popping up at random times.
        ''' </param>
        Private Function ValidateOverflows(showStatus As Boolean) As Boolean

            Dim IDtf As IDTextFrame
            ' InDesign collections are 1-based, so the loop runs from 1 to the frame count read
            ' once before the loop.
            Dim pageTextFrameCount As Integer = m_Pg.TextFrames.Count
            For Index As Integer = 1 To pageTextFrameCount
                IDtf = m_Pg.TextFrames.IDItem(Index)
                ' Only frames that end a thread matter, because overset text in a threaded frame
                ' flows on into its next frame.
                If IDtf.Overflows AndAlso IDtf.NextTextFrame Is Nothing Then 'we're used to checking HasOverflowed after we insert new text, but now we're backing into it.
                    'does this overflowing textFrame contain text we care about?
                    If Not IDUtilities.OverflowTextIsImportant(IDtf) Then
                        Continue For
                    End If

                    ' A frame whose label starts with "body" (case-insensitive) is exempt only on
                    ' the document's last page; pages are matched by name. Every other overset
                    ' frame fails the check.
                    If Not (IDtf.Label.ToLowerInvariant.StartsWith("body") AndAlso m_Pg.Name = m_IdDoc.Pages.LastItem.Name) Then
                        ' The frame is selected even when no message is shown, so it is the
                        ' current selection when the user looks.
                        IDtf.Select()
                        If showStatus Then
                            MsgBox(Localizer.Str("Selected textframe has overset text!", "", "", "") &
                                   " - " & IDtf.Label, vbOKOnly Or (If(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)) Or vbExclamation)
                        End If
                        ' The first reportable frame ends the check; later frames on the page are
                        ' not examined.
                        Return False
                    End If
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Returns true if the pics, if any, on this page have captions that overrun the parent pic.
        ''' </summary>
        Public Overrides Function ImageCaptionOverflows() As Boolean
            ' Each figure image sits in a frame inside a group, and the caption is the group's
            ' first text frame.
            For Each fi In m_FigImages
                Dim tf As IDTextFrame = CType(fi.Parent.Parent, InDesign.Group).
                                                         TextFrames.IDFirst
                If tf.Overflows Then
                    ' A caption whose whole story is a figure space does not count as overflow.
                    ' The space can appear as InDesign's special-character value or as the U+2007
                    ' character. Any other overset caption makes the result True at once.
                    If Not ((System.Enum.IsDefined(GetType(InDesign.idSpecialCharacters), tf.ParentStory.Contents) _
                        AndAlso (tf.ParentStory.Contents = InDesign.idSpecialCharacters.idFigureSpace)) _
                        OrElse tf.ParentStory.Contents = CStr(ChrW(&H2007))) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Return true if there is an overflow in the intro frame and that
        ''' overflow has some text/illustration that we care about saying.
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function IntroFrameHasOverflowed() As Boolean
            ' With no intro frame there is nothing to overflow, so the result is False.
            If M_IntroFrame IsNot Nothing Then
                ' As in ValidateOverflows, overset text only counts when the frame has no next
                ' frame and the overflowing text is judged important.
                If M_IntroFrame.Overflows AndAlso M_IntroFrame.NextTextFrame Is Nothing Then
                    Dim doesTextOverflowCareAbout As Boolean = IDUtilities.OverflowTextIsImportant(M_IntroFrame)
                    Return doesTextOverflowCareAbout
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' True only when the page overflows and its last body frame is not threaded to another
        ''' frame, so the excess text has nowhere to go.
        ''' </summary>
        Public Overrides Function OverflowsWithoutNextLink() As Boolean
            If Overflows() Then
                If m_BodyFrames.Last.NextTextFrame Is Nothing Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Table cell creates problems not otherwise solvable.
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function TableCellOverflows() As Boolean
            ' The check over the body frames is done entirely by IDUtilities.
            Return IDUtilities.TableCellOverflows(m_BodyFrames)
        End Function

        ''' <summary>
        ''' Returns whether the page is valid, and the keys of the inline figures.
        ''' </summary>
        ''' <param name="showStatus"></param>
        ''' <returns></returns>
        Public Overrides Function ValidateNotes(
            Optional showStatus As Boolean = False, 'for test cases we'd like to turn this off.
            Optional doNotValidatePics As Boolean = False) _
            As Tuple(Of Boolean, List(Of String))

            ' noteIdDict stays empty unless illustrations are validated, so callers get figure
            ' keys only on that path.
            Dim nonFatalRetVal As Boolean
            Dim noteIdDict As List(Of String) = New List(Of String)
            ' The single-column note frame position is checked only when the note frame is not
            ' page-wide. A failure returns at once with an empty key list.
            If Module1.NoteFrameIsNotPageWide(m_DocPrefs) Then
                If Not ValidateSingleColNoteFramePosition() Then
                    Return Tuple.Create(Of Boolean, List(Of String))(False, noteIdDict)
                End If
            End If
            ' Images are validated only when illustrations are imported and the caller has not
            ' suppressed it. The keys are read after ValidateImages because that call refills
            ' m_InlineFigs.
            If (m_AdjustmentProps.ImportIllustrations AndAlso Not doNotValidatePics) Then
                nonFatalRetVal = ValidateImages(showStatus)
                noteIdDict = m_InlineFigs.Keys.ToList
                If Not nonFatalRetVal Then
                    Return Tuple.Create(Of Boolean, List(Of String))(False, noteIdDict)
                End If
            End If
            ' Notes are validated first, and overflow is checked only if they pass, so the first
            ' failure decides the result.
            nonFatalRetVal = DoValidateNotes(showStatus)
            If nonFatalRetVal Then
                nonFatalRetVal = ValidateOverflows(showStatus)
            End If
            If nonFatalRetVal Then
                ' The baseline nudge runs only interactively, only when pictures are validated,
                ' only when auto-adjust is on and only when vertical justification is off.
                If showStatus Then
                    ' For the plugin, not running unit tests...
                    If Not doNotValidatePics Then
                        If PAGlobal.AppSettings.AutoAdjustImages AndAlso Not m_DocPrefs.VerticalJustify Then
                            ' Page groups are taken as figure groups and walked 1-based; the count
                            ' is read once.
                            Dim numFigs As Integer = m_Pg.Groups.Count
                            Dim figUndoNum As Integer
                            Dim ig As InDesign.Group
                            For iFig As Integer = 1 To numFigs
                                ig = CType(m_Pg.Groups(iFig), InDesign.Group)
                                ' The undo history length is recorded before each group is
                                ' adjusted, so every step the adjustment adds can be undone. For
                                ' example, a length of 40 before and 43 after gives 3 undos.
                                figUndoNum = m_IdDoc.UndoHistory.Length
                                ' Only a group that was actually moved leads to the extra
                                ' adjustment, the gutter flag and the user prompt.
                                If Module1.SetFrameBottomToClosestBaselineGrid(ig, m_Pg, False, False, True, m_DocPrefs) Then
                                    ' Groups styled to sit at the column bottom are also refitted
                                    ' above the notes after the move.
                                    If ig.AppliedObjectStyle.Name = "ImageGroupAtBottomOfColumn" Then
                                        AdjustFigureAboveNotes(ig)
                                    End If
                                    needToRecalculateGutterRule = True
                                    Dim msg As String
                                    ' With problems ignored, the move is logged and kept without
                                    ' asking.
                                    If PAGlobal.IgnoreProblems Then
                                        IDUtilities.RecordIgnoredProblem(m_IdDoc.Name,
                                                                         m_Pg,
                                                                         Localizer.Str("An illustration on this page was moved a little to help align text to the baseline grid.", "", "", ""),
                                                                         False, "")
                                    Else
                                        msg = String.Format(Localizer.Str("An illustration on page {0} was moved a little to help align text to the baseline grid.", "", "", ""), m_Pg.Name) &
                                                vbNewLine & vbNewLine &
                                                Localizer.Str("Does the page still look OK?", "", "", "")
                                        ' theMsg is the untranslated text and msg the localized
                                        ' one; both go to TestableMessageBox.
                                        Dim theMsg As String = String.Format("An illustration on page {0} was moved a little to help align text to the baseline grid.", m_Pg.Name) &
                                                vbNewLine & vbNewLine &
                                                "Does the page still look OK?"
                                        If UI.TestableMessageBox(theMsg, msg, Localizer.Str("Publishing Assistant figure", "", "", ""), MessageBoxButtons.YesNo, MessageBoxIcon.Question) =
                                                DialogResult.No Then
                                            ' Answering No rolls back only the steps added since
                                            ' this group's snapshot. Earlier groups keep their
                                            ' moves, and the loop goes on to the remaining groups.
                                            If m_IdDoc.UndoHistory.Length > figUndoNum Then
                                                Dim numUndos As Integer = m_IdDoc.UndoHistory.Length - figUndoNum
                                                For i As Integer = 1 To numUndos
                                                    m_IdDoc.Undo()
                                                Next
                                            End If
                                            ' A rejected move marks the page invalid, but the
                                            ' tuple still carries the figure keys.
                                            nonFatalRetVal = False
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            Return Tuple.Create(nonFatalRetVal, noteIdDict)
        End Function


        ''' <summary>
        ''' Column balance is judged only when automatic balancing is on; otherwise the page always
        ''' passes. The user is told only when status is shown and problems are not being ignored.
        ''' </summary>
        Public Overrides Function ValidateColumnBalance(Optional showStatus As Boolean = False) As Boolean
            If PAGlobal.AppSettings.AutoColumnBalance Then
                Dim colsAreBalanced As Boolean = ColumnsAreBalanced()
                If Not colsAreBalanced Then
                    If showStatus AndAlso Not PAGlobal.IgnoreProblems Then
                        IDUtilities.TellUserColsAreNotBalanced(m_IdDoc, m_Pg)
                    End If
                End If
                Return colsAreBalanced
            End If
            Return True
        End Function

        ''' <summary>
        ''' Computes the text the header and footer should hold on this page, with True for the
        ''' header and False for the footer. It then applies the first-page rules.
        ''' </summary>
        Private Sub PageHeaderFooterStrings(ByRef headerString As String, ByRef footerString As String)
            headerString = m_CommonDoc.Gatherer1.CalculateHeaderFooterDataForFrames(True,
                                                                      m_Pg, m_BodyFrames,
                                                                      M_IntroFrame, m_DocPrefs, New OperationOptions())
            footerString = m_CommonDoc.Gatherer1.CalculateHeaderFooterDataForFrames(False,
                                                                      m_Pg, m_BodyFrames,
                                                                      M_IntroFrame, m_DocPrefs, New OperationOptions())

            Dim isAtTopOfStoryOnPage As Boolean
            ' The document's first page always counts as the top of a story. Any other page counts
            ' only if it has an intro frame and IntroFrameFirstAtTop is true.
            If m_Pg.Id = m_CommonDoc.IdDoc.Pages.IDFirst.Id Then
                isAtTopOfStoryOnPage = True
            Else
                If M_IntroFrame IsNot Nothing Then
                    isAtTopOfStoryOnPage = IntroFrameFirstAtTop
                Else
                    isAtTopOfStoryOnPage = False
                End If
            End If
            ' At the top of a story the header is always blank. The footer becomes a centered page
            ' number if that preference is set; otherwise it is blanked unless the common
            ' document's preferences show a page number on the first page.
            If isAtTopOfStoryOnPage Then
                If m_DocPrefs.NeedSpecialFirstPageFooterPageNumbers Then
                    footerString = m_CommonDoc.Gatherer1.CalculateCenteredPageNumberForFrames(m_Pg.Name)
                Else
                    If Not m_CommonDoc.DocPrefs.ShowPageNumberFirstPage Then
                        footerString = ""
                    End If
                End If
                headerString = ""
            End If
        End Sub

        ''' <summary>
        ''' Compares the expected header and footer text with what the frames hold; details is
        ''' filled by the check that fails.
        ''' </summary>
        Public Overrides Function ValidateHeaderFooter(ByRef details As String) As Boolean
            Dim headerString As String = ""
            Dim footerString As String = ""

            PageHeaderFooterStrings(headerString,
                                    footerString)

            ' A missing header or footer frame fails validation with empty details.
            If headerFrame Is Nothing OrElse footerFrame Is Nothing Then
                details = ""
                Return False
            Else
                'Make sure the header text is in the header text frame.
                If Not IDUtilities.CheckMappedHeaderFooter(m_Pg,
                                                           headerFrame,
                                                           m_Job,
                                                           headerString,
                                                           True,
                                                           details) Then
                    Return False
                ElseIf Not IDUtilities.CheckMappedHeaderFooter(m_Pg,
                                                               footerFrame,
                                                               m_Job,
                                                               footerString,
                                                               False,
                                                               details) Then
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Rebuilds the header and footer of the preceding page through a temporary page object.
        ''' Pages are compared by name, so the first page has no previous page and is left alone.
        ''' </summary>
        Private Sub UpdateHeaderFooterPrevPage()
            If m_Pg.Name <> m_IdDoc.Pages.FirstItem().name Then
                Dim P1 As InDesign.Page = CType(m_IdDoc.Pages.PreviousItem(m_Pg), InDesign.Page)
                Dim p2 As ClsBBPage = New ClsBBPage
                ' The temporary page shares this page's document, preferences, job and common
                ' procedures, but gets no secondary preferences. It updates only itself and does
                ' not recurse further back.
                p2.Init(P1, m_IdDoc, m_DocPrefs, m_Scr, m_AdjustmentProps, m_ParentDoc, m_Job, m_CommonDoc, Nothing)
                p2.UpdateHeaderFooter()
            End If
        End Sub

        ''' <summary>
        ''' Writes the computed header and footer text into their frames, then realigns the header's
        ''' horizontal bounds to the page margins.
        ''' </summary>
        Public Overrides Sub UpdateHeaderFooter()
            ' Makes sure the "headFootRefText" character style exists before text is placed.
            IDUtilities.EnsureCharacterStyleExists("headFootRefText", m_IdDoc, "head")

            Dim headerString As String = ""
            Dim footerString As String = ""
            PageHeaderFooterStrings(headerString, footerString)

            If headerFrame Is Nothing Then
                ' A missing frame raises a trace failure only the first time; placement for that
                ' frame is skipped, and the other frame is still updated.
                If ErrorUtils.IsFirstTime() Then
                    Trace.Fail("Expected header frame.")
                End If
            Else
                IDUtilities.MapAndPlaceHeaderFooter(m_Job,
                                                    headerFrame,
                                                    headerString,
                                                    True,
                                                    m_Pg,
                                                    "")
            End If

            If footerFrame Is Nothing Then
                If ErrorUtils.IsFirstTime() Then
                    Trace.Fail("Expected footer frame.")
                End If
            Else
                IDUtilities.MapAndPlaceHeaderFooter(m_Job,
                                                    footerFrame,
                                                    footerString,
                                                    False,
                                                    m_Pg,
                                                    "")
            End If

            ' Only the header's horizontal bounds are realigned, and that needs a header frame.
            If headerFrame Is Nothing Then
                Return
            End If

            'Adjust the x of the header bounds
            Dim hfGb As Double() = headerFrame.IDGeometricBounds()
            ' The bounds array is changed in place for the page margins, honouring right-to-left
            ' layout.
            IDUtilities.AdjustGbLeftRightMargins(m_Pg, hfGb, m_DocPrefs.RTL)

            'Make sure we only try to move the header if its x position has changed.
            'Sometimes doing a "frame.GeometricBounds = newGb for all its current values)
            'is enough to throw an "object is locked" error, so we avoid such things when they
            'are harmless.
            If Not MathUtilities.PrettyDarnClose(hfGb(1), headerFrame.GeometricBounds(1)) Then
                'Adjust them
                Try
                    headerFrame.GeometricBounds = hfGb
                Catch ex As COMException
                    ' COM error code 11274 is turned into an InvalidPADataException carrying the
                    ' locked-frame message; any other COM error is rethrown unchanged.
                    Select Case ex.ErrorCode
                        Case 11274
                            Throw New InvalidPADataException(
                              "You cannot update the header while the frame is locked.",
                              Localizer.Str("You cannot update the header while the frame is locked.", "", "", ""))
                        Case Else
                            Throw
                    End Select
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Ensure graphics are positioned appropriately.
        ''' </summary>
        ''' <param name="showStatus">
        ''' Whether to tell the user about the problems found.
        ''' </param>
        ''' <returns></returns>
        Public Function ValidateImages(Optional showStatus As Boolean = False) As Boolean
            Dim isValid As Boolean = True
            ' The tag-to-figure map is rebuilt from the page text before checking, so stale
            ' entries from an earlier call are not used.
            GatherInlineFigsOnPage()
            For Each kvp In m_InlineFigs
                Dim iFig As Figure = kvp.Value
                ' A figure tagged on this page but not placed here is looked up elsewhere in the
                ' document.
                If Not ImageExistsOnPage(kvp.Key) Then
                    'So the image is in ImageList and it is not located on this page.
                    'Where was it placed?
                    Dim imageOnOtherPage As Object = ImageInDocument(kvp.Key)
                    Dim iframeOnOtherPage As Object
                    If imageOnOtherPage IsNot Nothing Then
                        iframeOnOtherPage = imageOnOtherPage.Parent
                        ' A frame already confirmed by the user on another page carries the label
                        ' "ok" and is accepted without asking again.
                        If iframeOnOtherPage.Label = "ok" Then
                            Continue For 'already taken care of.
                        End If
                    Else
                        iframeOnOtherPage = Nothing
                    End If

                    ' Each unresolved figure starts out invalid. Without status shown, the first
                    ' one returns False silently.
                    isValid = False
                    If showStatus Then
                        If IsNothing(iframeOnOtherPage) Then
                            If PAGlobal.IgnoreProblems Then
                                IDUtilities.RecordIgnoredProblem(m_IdDoc.Name,
                                                                 m_Pg,
                                                                 Localizer.Str("Missing illustration on page: ", "", "", "") & iFig.ParatextFileName,
                                                                 False, "")
                            Else
                                Dim locMsg As String = String.Format(Localizer.Str("Page ""{1}"" is missing the illustration ""{0}"".", "", "", ""), iFig.ParatextFileName, m_Pg.Name)
                                Dim msg As String = String.Format("Page ""{1}"" is missing the illustration ""{0}"".", iFig.ParatextFileName, m_Pg.Name)
                                UI.TestableMessageBox(msg, locMsg,
                                                      Localizer.Str("Publishing Assistant", "", "", ""),
                                                      MessageBoxButtons.OK,
                                                      MessageBoxIcon.Information)
                            End If
                        Else

                            ' A placed image whose frame is not inside a group is reported as
                            ' corrupted; the page stays invalid.
                            Dim parentOfLabelInFrame As InDesign.Group = TryCast(iframeOnOtherPage.Parent, InDesign.Group)
                            If IsNothing(parentOfLabelInFrame) Then
                                If PAGlobal.IgnoreProblems Then
                                    IDUtilities.RecordIgnoredProblem(m_IdDoc.Name,
                                                                     m_Pg,
                                                                     Localizer.Str("This page has a tag for illustration file '", "", "", "") & iFig.ParatextFileName &
                                        Localizer.Str("' whose caption says ", "", "", "") &
                                        vbCrLf & "'" & iFig.Caption & " (" & iFig.Reference & "). '" & Localizer.Str("This illustration is corrupted and should be deleted and inserted again. '", "", "", ""),
                                                                     False, "")
                                Else
                                    Dim msg = String.Format(Localizer.Str("Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"".", "", "", ""),
                                                                      m_Pg.Name, iFig.ParatextFileName, iFig.Caption) &
                                    vbNewLine + vbNewLine + Localizer.Str("This illustration is corrupted and should be deleted and inserted again.", "", "", "")
                                    Dim theMsg As String = String.Format("Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"".",
                                                                      m_Pg.Name, iFig.ParatextFileName, iFig.Caption) &
                                    vbNewLine + vbNewLine + "This illustration is corrupted and should be deleted and inserted again."
                                    UI.TestableMessageBox(theMsg, msg, Localizer.Str("Publishing Assistant", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    isValid = False
                                End If
                            Else
                                Dim parentPageName As String = Nothing
                                ' If the group has no parent page, the figure is treated like a
                                ' missing file.
                                If IDUtilities.MyParentPage(parentOfLabelInFrame) IsNot Nothing Then
                                    parentPageName = IDUtilities.MyParentPage(parentOfLabelInFrame).Name
                                End If
                                If parentPageName IsNot Nothing Then
                                    Dim fOk As Boolean
                                    Dim msg As String = String.Format(Localizer.Str("Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"". " &
                                    "This illustration is currently located on page ""{3}"". Is this OK?", "", "", ""),
                                    m_Pg.Name, iFig.ParatextFileName, iFig.Caption & " (" & iFig.Reference & ")", parentPageName)
                                    Dim theMsg As String = String.Format("Page ""{0}"" has a tag for illustration file ""{1}"" whose caption says ""{2}"". " &
                                    "This illustration is currently located on page ""{3}"". Is this OK?",
                                    m_Pg.Name, iFig.ParatextFileName, iFig.Caption & " (" & iFig.Reference & ")", parentPageName)
                                    If PAGlobal.IgnoreProblems Then
                                        IDUtilities.RecordIgnoredProblem(m_IdDoc.Name, m_Pg, msg, False, "")
                                    Else
                                        Dim title As String = Localizer.Str("Illustration may be wrongly placed!", "", "", "")
                                        ' The user's answer decides validity. Only when the answer
                                        ' is valid and fOk is set is the frame labelled "ok", so
                                        ' other pages accept it. With problems ignored the page
                                        ' stays invalid.
                                        isValid = AskUserAboutFigure(msg, theMsg, title, fOk, False)
                                    End If
                                    If isValid AndAlso fOk Then
                                        iframeOnOtherPage.Label = "ok"
                                    End If
                                Else
                                    If PAGlobal.IgnoreProblems Then
                                        IDUtilities.RecordIgnoredProblem(m_IdDoc.Name,
                                                                         m_Pg,
                                                                         Localizer.Str("Missing illustration on page: ", "", "", "") & iFig.ParatextFileName,
                                                                         False, "")
                                    Else
                                        Dim msg As String = String.Format(Localizer.Str("The figure file ""{0}"" on page ""{1}"" is missing.", "", "", ""), iFig.ParatextFileName, m_Pg.Name)
                                        Dim theMsg As String = String.Format("The figure file ""{0}"" on page ""{1}"" is missing.", iFig.ParatextFileName, m_Pg.Name)
                                        UI.TestableMessageBox(theMsg, msg, Localizer.Str("Publishing Assistant", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Validation stops at the first figure that stays invalid.
                    If Not isValid Then
                        Return False
                    End If
                End If
            Next
            'Catch hanger-on's: images that are not connected to in-line figure tags.
            For Each fig In m_FigImages
                If Not m_InlineFigs.ContainsKey(IDO.Label(fig)) Then 'could have one of two states
                    'whose label is already set to ok because it has already been found on another page.
                    Dim parentOfLabelInFrame As Object = IDO.Parent(fig)
                    ' An "ok" label on the image's frame accepts it and sets isValid back to True.
                    If IDO.Label(parentOfLabelInFrame) = "ok" Then
                        isValid = True 'already taken care of
                    Else
                        'state 2 
                        Dim labelInIllustratorAsG As InDesign.Group = IDO.Parent(parentOfLabelInFrame)
                        ' Without status shown, an unreferenced image leaves isValid unchanged.
                        ' With problems ignored it is only logged; only the user's answer can make
                        ' the page invalid here.
                        If showStatus Then
                            Dim msg As String = String.Format(Localizer.Str("There is an illustration on page ""{0}"" whose caption says ""{1}"". " &
                                "This illustration is not referenced in the text on this page and is probably referenced on" &
                                " the next page. Is this OK?", "", "", ""),
                                m_Pg.Name, labelInIllustratorAsG.TextFrames.FirstItem.Contents)
                            Dim theMsg As String = String.Format("There is an illustration on page ""{0}"" whose caption says ""{1}"". " &
                                "This illustration is not referenced in the text on this page and is probably referenced on" &
                                " the next page. Is this OK?",
                                m_Pg.Name, labelInIllustratorAsG.TextFrames.FirstItem.Contents)
                            If PAGlobal.IgnoreProblems Then
                                IDUtilities.RecordIgnoredProblem(m_IdDoc.Name, m_Pg, msg, False, "")
                            Else
                                Dim fOk As Boolean
                                Dim title As String = Localizer.Str("Illustration may be wrongly placed!", "", "", "")
                                isValid = AskUserAboutFigure(msg, theMsg, title, fOk, False)
                                ' A confirmed image has its frame labelled "ok", so later pages do
                                ' not ask about it again.
                                If isValid AndAlso fOk Then
                                    IDO.SetLabel(parentOfLabelInFrame, "ok")
                                End If
                            End If
                        End If
                    End If
                End If
                ' The first unresolved image ends the pass with False.
                If Not isValid Then
                    Return False
                End If
            Next
            ' Reaching here means every tagged figure and every placed image was resolved, so the
            ' result is True.
            Return isValid
        End Function
    End Class
End Namespace
