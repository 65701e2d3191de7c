' Finds where an InDesign document's paragraph and character styles differ from the stylesheet the
' job generates, and appends those differences to a per-section "current" text file.
' ExportAllModifiedStyles drives it: CalculateFilenames sets the paths, and ExportStyles puts one
' sample of each style into a scratch copy of the document and exports it as text. The two
' ParseStylesheet overloads turn that export and the job-generated stylesheet into ExportStyle
' lists. CompareStyles and CompareStyle build one text block per changed style, SwapRTL can mirror
' left and right values, and ExportDifferences appends the blocks under a header. Init must run
' first, because every step reads the fields it sets.
Imports System.IO
Imports System.Text.RegularExpressions
Imports InDesign
Imports NetLoc
Imports Paratext.Data
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities
Imports SIL.Scripture

Namespace PublishingAssistant
Public Class ClsExportStyles

    ''' <summary>
    ''' The live document whose styles are exported; only its copy at the object-styles path is
    ''' edited.
    ''' </summary>
    Private m_IdDoc As Document
    Private m_Scr As ScrText
    ''' <summary>
    ''' Folder derived from the document's path; CalculateFilenames uses it only for jobs created
    ''' before PA version 2.
    ''' </summary>
    Private m_JobInDesignPath As String
    ''' <summary>
    ''' Supplies the book number used to fetch scripture text and the story direction for the
    ''' scratch text frame.
    ''' </summary>
    Private m_DocPrefs As ClsDocPreferences
    Private m_Job As Job

    ''' <summary>
    ''' Stores the collaborators and derives the job folder from the document path; it must be
    ''' called before ExportAllModifiedStyles.
    ''' </summary>
    Public Sub Init(idDoc As Document, scrText As ScrText, docPreferences As ClsDocPreferences, job As Job)
        m_IdDoc = idDoc
        m_Scr = scrText
        m_DocPrefs = docPreferences
        m_JobInDesignPath = JobsInDesignPathFromDocPath(m_IdDoc.FilePath)
        m_Job = job
    End Sub

    Public Sub ExportAllModifiedStyles(suppressMsg As Boolean, jobValue As Job, paDocument As ClsDocument)
        Dim objectStylesMasterDoc As String = ""
        Dim exportFilespec As String = ""
        Dim currentFilespec As String = ""
        Dim docCurrentFilespec As String = ""
        Dim originalDocumentStylesheetFileSpec As String = ""
        Dim idDocName As String
        Dim origStyles As List(Of ExportStyle) = Nothing

        ' The document name must contain ".indd"; otherwise InStr returns 0 and Left gets a length
        ' of -1, which raises an exception.
        idDocName = Left(m_IdDoc.Name, InStr(m_IdDoc.Name, ".indd") - 1)

        CalculateFilenames(exportFilespec, currentFilespec, docCurrentFilespec, originalDocumentStylesheetFileSpec, idDocName, objectStylesMasterDoc)
        ' True only when the job spec "ppUseSavedStylesheet" is "current" in any letter case; it
        ' decides below whether earlier differences are kept or discarded.
        Dim usingSavedStyle As Boolean = m_Job.JobSpecs.GetValue("ppUseSavedStylesheet").Equals("current", StringComparison.OrdinalIgnoreCase)

        ' Each step runs only if the previous one succeeded, so nothing is written unless the
        ' scratch export produced a file.
        If ExportStyles(exportFilespec, objectStylesMasterDoc, paDocument) Then
            ' origStyles holds what the InDesign document actually contains, parsed from the text
            ' export.
            If ParseStylesheet(exportFilespec, origStyles) Then
                paDocument.ProgressFormSetValue(9, False)
                ' The stylesheet computed from the job specs and scripture text; note that it
                ' fills CompareStyles' originalStyles parameter, so "current=" in the output
                ' carries document values and "original=" carries computed values.
                Dim currentStyles As List(Of ExportStyle) = ParseStylesheet(GetJobStyles(idDocName))
                paDocument.ProgressFormSetValue(10, False)


                Dim diffStyles As List(Of String) = CompareStyles(currentStyles, origStyles, m_IdDoc)

                ' Without a saved stylesheet the section file is deleted, so the differences
                ' appended below start a fresh file; File.Delete does nothing when the file is
                ' absent.
                If Not usingSavedStyle Then
                    File.Delete(currentFilespec)
                Else
                    If Not File.Exists(currentFilespec) AndAlso usingSavedStyle AndAlso File.Exists(docCurrentFilespec) Then
                        ' There is no saved stylesheet for the book, so no specific comparison was performed during GetJobStyles.
                        FileCopy(docCurrentFilespec, currentFilespec)
                    End If
                End If
                ' Mirroring is applied only when the breaking-change flag is set in the saved
                ' specs and the job is right-to-left.
                If BreakingChanges.GetValue(jobValue.JobSpecs.GetSavedSpecs(), BreakingChangesEnum.LeftCenterRightCapital) Then
                    If jobValue.JobSpecs.GetValue("ppRTL") = "Yes" Then
                        ' If this feature is turned on and the values are RTL then we need to swap left and right when writing out the diff styles.
                        SwapRTL(diffStyles)
                    End If
                End If
                If ExportDifferences(currentFilespec, diffStyles) Then
                    ' The document-level copy is refreshed from the section file, so it can seed a
                    ' later book that has no file of its own.
                    FileCopy(currentFilespec, docCurrentFilespec)
                    ' Makes sure a job-level "current.txt" exists, written in UTF-16 like the
                    ' other stylesheet files, even when this export wrote to a prefixed section
                    ' file.
                    If Not File.Exists(Path.Combine(m_Job.JobPath, "current.txt")) Then
                        File.WriteAllText(Path.Combine(m_Job.JobPath, "current.txt"), "# Initially created empty by PA export styles when a non-canonical book was being exported." & vbCrLf, System.Text.Encoding.Unicode)
                    End If
                    If Not suppressMsg Then
                        MsgBox(Localizer.Str("Finished exporting stylesheet to ") & currentFilespec, If(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle.OkOnly))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Swaps left and right indents and alignments in each diff block, matching lines by the CRLF,
    ''' tab and tag prefix that CompareStyle writes. Left values first become the placeholder
    ''' "RRiigghhtt", so the following Right-to-Left replacement cannot turn them back, and the
    ''' final Replace turns the placeholder into "Right". Example: "pLeftIndent:" becomes
    ''' "pRRiigghhttIndent:", the pRightIndent rule skips it, and it ends as "pRightIndent:".
    ''' </summary>
    Private Sub SwapRTL(diffStyles As List(Of String))
        For i = 0 To diffStyles.Count - 1
            Dim s As String = diffStyles(i)
            s = s.Replace(vbCrLf & ChrW(9) & "pLeftIndent:", vbCrLf & ChrW(9) & "pRRiigghhttIndent:")
            s = s.Replace(vbCrLf & ChrW(9) & "pRightIndent:", vbCrLf & ChrW(9) & "pLeftIndent:")
            s = s.Replace(vbCrLf & ChrW(9) & "pTextAlignment:" & ChrW(9) & "current=Left", vbCrLf & ChrW(9) & "pTextAlignment:" & ChrW(9) & "current=RRiigghhtt")
            s = s.Replace(vbCrLf & ChrW(9) & "pTextAlignment:" & ChrW(9) & "current=Right", vbCrLf & ChrW(9) & "pTextAlignment:" & ChrW(9) & "current=Left")
            s = s.Replace(vbCrLf & ChrW(9) & "pTextAlignment:" & ChrW(9) & "current=JustifyLeft", vbCrLf & ChrW(9) & "pTextAlignment:" & ChrW(9) & "current=JustifyRRiigghhtt")
            s = s.Replace(vbCrLf & ChrW(9) & "pTextAlignment:" & ChrW(9) & "current=JustifyRight", vbCrLf & ChrW(9) & "pTextAlignment:" & ChrW(9) & "current=JustifyLeft")
            s = s.Replace(vbCrLf & ChrW(9) & "pRuleBelowLeftIndent:", vbCrLf & ChrW(9) & "pRuleBelowRRiigghhttIndent:")
            s = s.Replace(vbCrLf & ChrW(9) & "pRuleBelowRightIndent:", vbCrLf & ChrW(9) & "pRuleBelowLeftIndent:")
            s = s.Replace(vbCrLf & ChrW(9) & "pRuleAboveLeftIndent:", vbCrLf & ChrW(9) & "pRuleAboveRRiigghhttIndent:")
            s = s.Replace(vbCrLf & ChrW(9) & "pRuleAboveRightIndent:", vbCrLf & ChrW(9) & "pRuleAboveLeftIndent:")
            s = s.Replace("RRiigghhtt", "Right")
            diffStyles(i) = s
        Next
    End Sub

    ''' <summary>
    ''' Builds the job stylesheet for this document from the saved specs, with the running InDesign
    ''' version added, and the scripture text of the book guessed for the document. PALog is reset
    ''' before generation and read after it, so a failed result shows its message. The stylesheet is
    ''' still returned, and the comparison goes ahead even when generation reported a problem.
    ''' </summary>
    Private Function GetJobStyles(docName As String) As PrimaryInDesignStylesheet
        Dim curSpecs = m_Job.JobSpecs.GetSavedSpecs()
        curSpecs("ppIdNumericalVersion") = PAGlobal.IDVersion.FullReleaseNumber
        Dim scrText = m_Scr.GetText(New VerseRef(m_DocPrefs.GuessBookNum, 1, 1), False, True)
        PALog.Init()
        Dim IDStyleSheet = PrimaryInDesignStylesheet.CreateInDesignStylesheet(curSpecs, scrText, PAUtilities.GetSectionPrefix(docName), False, docName)
        Dim result As Tuple(Of Boolean, String, String) = PALog.Result()
        If Not result.Item1 Then UI.TestableMessageBox(result.Item2, result.Item3, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Return IDStyleSheet
    End Function

    ''' <summary>
    ''' Computes every path used by the export through ByRef parameters, without touching the file
    ''' system.
    ''' </summary>
    Private Sub CalculateFilenames(ByRef exportFilespec As String, ByRef currentFilespec As String, ByRef docCurrentFilespec As String, ByRef originalDocumentStylesheetFileSpec As String, docName As String, ByRef objectStylesMasterDoc As String)
        exportFilespec = Path.Combine(m_Job.ImportPath, "stylesExport.txt")
        Dim docPrefix As String = PAUtilities.GetSectionPrefix(docName)
        ' A non-empty section prefix gets an underscore, so prefix "A" gives "A_current.txt",
        ' while an empty prefix gives plain "current.txt".
        If Len(docPrefix) > 0 Then docPrefix = docPrefix & "_"
        ' Older jobs keep the section file beside the InDesign document; the plain string
        ' concatenation relies on m_JobInDesignPath already ending in a separator.
        If m_Job.JobCreationPaVersion < 2 Then
            currentFilespec = m_JobInDesignPath & docPrefix & "current.txt"
        Else
            currentFilespec = Path.Combine(m_Job.JobPath, docPrefix & "current.txt")
        End If
        ' Per-document copy in the import folder, e.g. project "ABC" and document "Mark" give
        ' "ABC_Mark_current.txt".
        docCurrentFilespec = Path.Combine(m_Job.ImportPath, m_Scr.Name & "_" & docName & "_current.txt")
        ' Takes the file name after the last folder separator, in lower case, with ".indd" removed. For
        ' example, "C:\Jobs\Mark.indd" gives "mark", which becomes "<project>_mark_styles.txt".
        originalDocumentStylesheetFileSpec = LCase(Right(m_IdDoc.FullName, Len(m_IdDoc.FullName) - InStrRev(m_IdDoc.FullName, Path.DirectorySeparatorChar)))
        originalDocumentStylesheetFileSpec = Left(originalDocumentStylesheetFileSpec, InStr(originalDocumentStylesheetFileSpec, ".indd") - 1)
        originalDocumentStylesheetFileSpec = Path.Combine(m_Job.ImportPath, m_Scr.Name & "_" & originalDocumentStylesheetFileSpec & "_styles.txt")

        ' The scratch copy that ExportStyles overwrites, edits, saves and exports.
        objectStylesMasterDoc = Path.Combine(m_Job.JobPath, "ObjectStylesMasterDoc.indd")
    End Sub

    ''' <summary>
    ''' Reads the UTF-16 export and returns True whenever the read succeeds; a read failure raises
    ''' instead of returning False. Fewer than five CRLF-separated lines means the definitions share
    ''' one line, so the text is split on "&lt;Define" and that prefix is restored to the pieces
    ''' that define styles. Only paragraph and character definitions are kept, and when a Key
    ''' repeats, the first definition wins.
    ''' </summary>
    Private Shared Function ParseStylesheet(filename As String, ByRef col As List(Of ExportStyle)) As Boolean
        col = New List(Of ExportStyle)
        Dim sList As String = File.ReadAllText(filename, System.Text.Encoding.Unicode)
        Dim s As String = Nothing
        Dim lines = Split(sList, vbCrLf)
        If UBound(lines) < 4 Then
            lines = Split(sList, "<Define")
            For i = 0 To UBound(lines)
                s = lines(i)
                If s.StartsWith("ParaStyle") OrElse s.StartsWith("CharStyle") Then
                    lines(i) = "<Define" & s
                End If
            Next
        End If
        For Each line In lines
            If line.StartsWith("<DefinePara") OrElse line.StartsWith("<DefineChar") Then
                Dim s2 As New ExportStyle(line)
                If Not col.Any(Function(existing) existing.Key = s2.Key) Then
                    col.Add(s2)
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Converts the generated stylesheet into ExportStyle objects, character styles first and then
    ''' paragraph styles, with no duplicate check because both come from keyed collections.
    ''' </summary>
    Private Shared Function ParseStylesheet(styleSheet As PrimaryInDesignStylesheet) As List(Of ExportStyle)
        Dim col = New List(Of ExportStyle)
        For Each styleKv In styleSheet.CharStyles
            Dim s As String = styleKv.Value.Definition
            Dim s2 As New ExportStyle(s)
            col.Add(s2)
        Next
        For Each styleKv In styleSheet.ParaStyles
            Dim s As String = styleKv.Value.Definition
            Dim s2 As New ExportStyle(s)
            col.Add(s2)
        Next
        Return col
    End Function

    ''' <summary>
    ''' Works on a copy of the document so the original is never changed. The copy keeps one fresh
    ''' page and one text frame that holds each named style's name, styled with that style. The
    ''' story is exported as text to exportFilespec, and the scratch document is then saved and
    ''' exported as IDML to the object-styles path. The return value is only the story export's
    ''' result.
    ''' </summary>
    Private Function ExportStyles(exportFilespec As String, objectStylesMasterDocFileSpec As String, paDocument As ClsDocument) As Boolean
        Dim blnResult As Boolean
        Dim pg As Page
        Dim tf As IDTextFrame
        Dim PStyle As InDesign.ParagraphStyle
        Dim CStyle As InDesign.CharacterStyle
        Dim oIP As InsertionPoint
        Dim oStory As Story
        '--------------------------------------------------
        'recreate a simple stylesheet based document based on
        '  the stylesheet with one style applied to one word
        'to the filespec below, export it to save learned changes
        '--------------------------------------------------

        FileUtils.CopyFile(m_IdDoc.FullName, objectStylesMasterDocFileSpec, True)

        Dim irtlDoc As Document
        irtlDoc = PAGlobal.IDApp.Open(objectStylesMasterDocFileSpec, True)
        paDocument.ProgressFormSetValue(3, False)

        '--------------------------------------------------
        'delete all but 1 page in the document, empty the first page
        ' of page items and reduce the created document to one textframe
        '--------------------------------------------------
        Dim lngIdNumPgs As Integer = irtlDoc.Pages.Count
        ' Pages and page items are deleted from the highest index down, so the indices still to be
        ' visited stay valid.
        For cPg As Integer = lngIdNumPgs To 2 Step -1
            irtlDoc.Pages.IDItem(cPg).Delete()
        Next
        pg = irtlDoc.Pages.IDFirst()

        For cItem As Integer = pg.PageItems.Count To 1 Step -1
            Call IDO.Delete(pg.PageItems(cItem))
        Next
        paDocument.ProgressFormSetValue(4, False)

        '--------------------------------------------------
        'Create Occurences
        'add a page
        pg = irtlDoc.Pages.Add(InDesign.idLocationOptions.idAtEnd)
        ' A new page is added at the end and the old first page removed, leaving exactly one empty
        ' page for the text frame.
        irtlDoc.Pages().IDFirst().Delete()

        'add a single text frame
        tf = pg.TextFrames.IDAdd()
        SetStoryDirection(tf, m_DocPrefs)

        paDocument.ProgressFormSetValue(5, False)
        '--------------------------------------------------
        'for each paragraph style in this iDDoc, apply the style
        '        to a word;
        'export just this text frame to the stylesheet name passed in
        '        parameter
        '--------------------------------------------------
        oStory = tf.ParentStory
        For cntStyle As Integer = 1 To irtlDoc.ParagraphStyles.Count
            PStyle = irtlDoc.ParagraphStyles.IDItem(cntStyle)
            ' Built-in styles, whose names start with "[", are skipped both here and in the
            ' deletions below.
            If Left(PStyle.Name, 1) = "[" Then Continue For
            oIP = oStory.InsertionPoints.IDLast
            ' Each paragraph style gets its own paragraph, ended by a carriage return, so applying
            ' the style to the last paragraph affects only that line.
            oIP.Contents = PStyle.Name & ChrW(13)
            IDUtilities.MyApplyParagraphStyle(oIP.Paragraphs.IDLast, PStyle, True)
        Next
        paDocument.ProgressFormSetValue(6, False)

        '--------------------------------------------------
        'for each character style in this iDDoc, apply the style
        '        to a word;
        'export just this text frame to the stylesheet name passed in
        '        parameter
        '--------------------------------------------------
        For cntStyle As Integer = 1 To irtlDoc.CharacterStyles.Count
            CStyle = irtlDoc.CharacterStyles.IDItem(cntStyle)
            If Left(CStyle.Name, 1) = "[" Then Continue For
            oIP = oStory.InsertionPoints.IDLast
            ' Character samples are separated by a space and go at the end of the story after all
            ' the paragraph samples.
            oIP.Contents = CStyle.Name & " "
            IDUtilities.MyApplyCharacterStyle(oIP.Characters.IDFirst, CStyle)
        Next
        blnResult = IDUtilities.ExportStoryToFile(tf.ParentStory, exportFilespec, False)
        tf.Delete()

        paDocument.ProgressFormSetValue(7, False)
        'need to remove these as they can cause the line break I am trying
        '  to prevent -- especially doc level styles
        For idxStyle As Integer = irtlDoc.ParagraphStyles.Count To 1 Step -1
            If Not irtlDoc.ParagraphStyles.IDItem(idxStyle).Name.StartsWith("[") Then
                irtlDoc.ParagraphStyles.IDItem(idxStyle).Delete()
            End If
        Next
        paDocument.ProgressFormSetValue(8, False)
        For idxStyle As Integer = irtlDoc.CharacterStyles.Count To 1 Step -1
            If Not irtlDoc.CharacterStyles.IDItem(idxStyle).Name.StartsWith("[") Then
                irtlDoc.CharacterStyles.IDItem(idxStyle).Delete()
            End If
        Next
        '--------------------------------------------------
        'now save the doc
        irtlDoc.Save()
        IDO.Export(irtlDoc, InDesign.idExportFormat.idInDesignMarkup, PathUtilities.GetObjectStylesPath(m_Job.JobPath))
        irtlDoc.Close(InDesign.idSaveOptions.idYes)
        '--------------------------------------------------
        Return blnResult
    End Function

    ''' <summary>
    ''' Rewrites every number in the text in a standard form, so values that differ only in
    ''' formatting compare equal. Text between matches is copied unchanged, and y marks where the
    ''' last match ended. Example: "12.500pt" gives "12.5pt" and "3." gives "3"; a string with no
    ''' numbers comes back unchanged.
    ''' </summary>
    Protected Shared Function StandardizeValues(s As String) As String

        Dim m As MatchCollection
        Dim s2 As String = ""
        Dim x As Integer
        Dim y As Integer = 0

        m = Regex.Matches(s, "([0-9]+\.?[0-9]*)") ' match any number
        For Each par As Match In m
            x = par.Index
            s2 = s2 & s.Substring(y, x - y)

            s2 = s2 & ParseUtilities.ParseDouble(par.Value).ToString

            y = par.Index + par.Value.Length
        Next

        s2 = s2 & s.Substring(y)
        Return s2

    End Function

    ''' <summary>
    ''' Compares each style in currentStyles with the style in originalStyles that has the same Key.
    ''' A style with no match is compared against an empty ExportStyle and flagged as missing from
    ''' the original. Only styles that produce text are returned, and a style found only in
    ''' originalStyles is never reported.
    ''' </summary>
    Private Function CompareStyles(originalStyles As List(Of ExportStyle), currentStyles As List(Of ExportStyle), idDoc As Document) As List(Of String)
        Dim os As ExportStyle, inOriginal As Boolean
        Dim s As String
        Dim allStyles As New List(Of String)
        For Each cs As ExportStyle In currentStyles
            os = originalStyles.FirstOrDefault(Function(s2) s2.Key = cs.Key)
            inOriginal = True
            If os Is Nothing Then
                os = New ExportStyle()
                inOriginal = False
            End If
            s = CompareStyle(os, cs, currentStyles, originalStyles, inOriginal, idDoc)
            If Len(s) > 0 Then allStyles.Add(s)
        Next
        Return allStyles
    End Function

    ''' <summary>
    ''' Returns "" when nothing differs; otherwise it returns a header "[key]" followed by one line
    ''' per differing feature, e.g. CRLF, tab, "pLeftIndent:", tab, "current=12", tab,
    ''' "original=*none*". The first pass walks the current features, and the second walks original
    ''' features not yet reported.
    ''' </summary>
    Private Function CompareStyle(orgStyle As ExportStyle, curStyle As ExportStyle, currentStyles As List(Of ExportStyle), originalStyles As List(Of ExportStyle), inOriginal As Boolean, idDoc As Document) As String
        Dim anyVariation As Boolean
        Dim lowestCommonOriginal As String
        Dim lowestCommonCurrent As String
        Dim propsReplaced As New List(Of String)
        Dim replacements As String = ""
        Dim strNotInOriginal As String = ""

        If Not inOriginal Then strNotInOriginal = " ===style not in original stylesheet==="

        For Each curFeat As ExportStyleFeature In curStyle.Features
            Dim orgFeat As ExportStyleFeature = If(orgStyle.Features Is Nothing, Nothing, If(orgStyle.Features.Any(Function(f) f.TagName = curFeat.TagName), orgStyle.Features.First(Function(f) f.TagName = curFeat.TagName), Nothing))
            ' When the current style sets a value explicitly and it differs, the raw values are
            ' compared; otherwise both sides are resolved with GetLowestCommonValue against their
            ' own style lists.
            If Not curFeat.Value = "" AndAlso (orgFeat Is Nothing OrElse Not curFeat.Value = orgFeat.Value) Then
                lowestCommonCurrent = curFeat.Value
                If IsNothing(orgFeat) Then lowestCommonOriginal = "" Else lowestCommonOriginal = orgFeat.Value
            Else
                lowestCommonCurrent = curStyle.GetLowestCommonValue(curFeat.TagName, currentStyles)
                If IsNothing(orgFeat) Then lowestCommonOriginal = "" Else lowestCommonOriginal = orgStyle.GetLowestCommonValue(curFeat.TagName, originalStyles)
            End If

            ' Fix for TD-3267
            ' Regexp replace all embedded numbers with rounded values to compare ignoring rounding differences.

            If StandardizeValues(lowestCommonOriginal) <> StandardizeValues(lowestCommonCurrent) OrElse (curStyle.StyleName.StartsWith("i") AndAlso curStyle.StyleName.IndexOf("_", StringComparison.Ordinal) > 0) Then
                ' Placeholder values keep the line readable: an empty current value means the
                ' default, and an empty original value means it was never set.
                If Len(lowestCommonCurrent) = 0 Then lowestCommonCurrent = "*default*"
                If Len(lowestCommonOriginal) = 0 Then lowestCommonOriginal = "*none*"
                If Not anyVariation Then
                    anyVariation = True
                    replacements = vbCrLf & "[" & curStyle.Key & "]" & strNotInOriginal
                End If
                ' Reported tags are recorded so the second pass does not list them twice; tags
                ' that compared equal here are checked again from the original side.
                propsReplaced.Add(curFeat.TagName)
                replacements = replacements & vbCrLf & vbTab & curFeat.TagName & ":" & vbTab & "current=" & lowestCommonCurrent & vbTab & "original=" & lowestCommonOriginal
            End If
        Next

        ' A paragraph style with no based-on name has nothing to inherit from, so an empty
        ' resolved value does not show its real setting.
        Dim isOrphanedChildStyle As Boolean = IsNothing(curStyle.GetBasedOnName()) AndAlso curStyle.Key.Contains("DefineParaStyle")
        If Not IsNothing(orgStyle.Features) Then
            For Each orgFeat As ExportStyleFeature In orgStyle.Features
                If Not propsReplaced.Contains(orgFeat.TagName) Then
                    Dim curFeat As ExportStyleFeature = If(curStyle.Features Is Nothing, Nothing, If(curStyle.Features.Any(Function(f) f.TagName = orgFeat.TagName), curStyle.Features.First(Function(f) f.TagName = orgFeat.TagName), Nothing))
                    If Not orgFeat.Value = "" AndAlso (curFeat Is Nothing OrElse Not curFeat.Value = orgFeat.Value) Then
                        lowestCommonOriginal = orgFeat.Value
                        If IsNothing(curFeat) Then lowestCommonCurrent = curStyle.GetLowestCommonValue(orgFeat.TagName, currentStyles) Else lowestCommonCurrent = curFeat.Value
                    Else
                        lowestCommonCurrent = curStyle.GetLowestCommonValue(orgFeat.TagName, currentStyles)
                        lowestCommonOriginal = orgStyle.GetLowestCommonValue(orgFeat.TagName, originalStyles)
                    End If

                    If StandardizeValues(lowestCommonOriginal) <> StandardizeValues(lowestCommonCurrent) Then
                        ' For such a style, the value is read from the live document; if it
                        ' matches the original, the feature is not reported.
                        If Len(lowestCommonCurrent) = 0 AndAlso isOrphanedChildStyle Then
                            lowestCommonCurrent = curStyle.GetCurrentValue(orgFeat.TagName, idDoc)
                            If StandardizeValues(lowestCommonOriginal) = StandardizeValues(lowestCommonCurrent) Then
                                Continue For
                            End If
                        End If
                        If Len(lowestCommonCurrent) = 0 Then lowestCommonCurrent = "*default*"
                        If Len(lowestCommonOriginal) = 0 Then lowestCommonOriginal = "*none*"
                        If Not anyVariation Then
                            anyVariation = True
                            replacements = vbCrLf & "[" & orgStyle.Key & "]" & strNotInOriginal
                        End If
                        replacements = replacements & vbCrLf & vbTab & orgFeat.TagName & ":" & vbTab & "current=" & lowestCommonCurrent & vbTab & "original=" & lowestCommonOriginal
                    End If
                End If
            Next
        End If
        Return replacements
    End Function

    ''' <summary>
    ''' Appends the diff blocks to the file, or creates it when absent, in UTF-16, and always
    ''' returns True. Existing content longer than five characters gets a blank-line separator
    ''' first. Test mode writes fixed placeholders in the header instead of the user name, the time
    ''' and the version, so output can be compared.
    ''' </summary>
    Private Shared Function ExportDifferences(filespec As String, diffStyles As List(Of String)) As Boolean
        Dim allStyles As String = If(File.Exists(filespec), File.ReadAllText(filespec, System.Text.Encoding.Unicode), "")

        If allStyles.Length > 5 Then allStyles = allStyles & vbCrLf & vbCrLf
        Dim headerLine As String = "# ========== Styles exported by {0} at {1} using PA {2} =========="
        headerLine = If(UI.TestMode, String.Format(headerLine, "User", "Date", "Version"), String.Format(headerLine, Users.RegistrationInfo.UserName, Now.ToString("u"), PAGlobal.AppVersion))
        allStyles = allStyles & headerLine & vbCrLf

        For Each s As String In diffStyles
            ' Each block already starts with CRLF, so the blocks are joined with no separator.
            allStyles &= s
        Next

        File.WriteAllText(filespec, allStyles & vbCrLf, System.Text.Encoding.Unicode)
        Return True
    End Function

End Class
End Namespace
