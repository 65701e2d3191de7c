Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports InDesign
Imports NetLoc
Imports Paratext.Data
Imports PtxUtils
Imports PtxUtils.ErrorUtils
Imports SIL.Scripture
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.PAForms
Imports PublishingAssistant.Utilities.PathUtilities
Imports PublishingAssistant.Utilities.IDUtilities
Imports PublishingAssistant.Utilities.UnitUtilities

Namespace PublishingAssistant
''' <summary>
''' Wraps one InDesign document for a job and hands page, note, header and illustration work to a
''' handler chosen from the document preferences.
''' </summary>
Public Class ClsDocument
	Implements IDisposable, Interfaces.IDocument

	Public Property IdDoc As Document Implements Interfaces.IDocument.IdDoc
	''' <summary>
	''' These document preferences are only once we have set them which is done initially
	''' and as part of the CreateLibraryItems process (which ensures that documents with
	''' older text library items are updated to use the latest (in CUSTOMTEXT.xml).
	''' </summary>
	Public DocPrefs As ClsDocPreferences
	Public Property ScrText As ScrText Implements Interfaces.IDocument.ScrText
	Public AdjustmentProps As AdjustmentProperties

	Private mDocName As String ' Name of IDDoc
	Private ReadOnly mIdDocFolder As String
	Private mIdBook As Book

	Private ReadOnly mJob As Job

	Public Property DocInterface As Interfaces.IDocInterface

	Private m_PADoc As PublishingAssistant.Documents.PADocument
	''' <summary>The program's document for the same InDesign document (where the program's members take a PADocument).</summary>
	Public ReadOnly Property PADoc As PublishingAssistant.Documents.PADocument
		Get
			If m_PADoc Is Nothing OrElse m_PADoc.IDDoc IsNot IdDoc Then m_PADoc = PublishingAssistant.Documents.PADocument.CreatePADocument(mJob, Nothing, IdDoc)
			Return m_PADoc
		End Get
	End Property

	Private ReadOnly Property IDocPrefs As Interfaces.IDocPreferences Implements Interfaces.IDocument.DocPrefs
		Get
			Return DocPrefs
		End Get
	End Property

	Public ReadOnly Property DocName As String
		Get
			Return mDocName
		End Get
	End Property

	Public ReadOnly Property BookId As String
		Get
			Return BookIdFromFileName(DocName)
		End Get
	End Property


	Public ReadOnly Property Job As Job
		Get
			Return mJob
		End Get
	End Property


	Public Sub ProgressFormSetMax(ByVal max As Integer, ByVal msg As String) Implements Interfaces.IDocument.ProgressFormSetMax
		PAGlobal.ProgressForm.ProgressSetMax(max, msg)
	End Sub

	Public Sub ProgressFormSetValue(ByVal value As Integer, ByVal hideCancelButton As Boolean) Implements Interfaces.IDocument.ProgressFormSetValue
		PAGlobal.ProgressForm.ProgressSetValue(value, hideCancelButton)
	End Sub

	Public Shared Function YYYFactory(Optional ByVal job As Job = Nothing, Optional ByVal iddoc As Document = Nothing) As ClsDocument
		Return New ClsDocument(job, iddoc)
	End Function

	''' <summary>
	''' With no job, every field stays empty. With a job but no document, only the job-derived
	''' fields and an uninitialised DocPrefs are set. When a diglot has no secondary prefs, or the
	''' data update fails, IdDoc, mDocName and DocPrefs are reset to Nothing instead of throwing.
	''' Callers must check IdDoc before use.
	''' </summary>
	Public Sub New(Optional ByVal job As Job = Nothing, Optional ByVal idDocument As Document = Nothing)

        If IsNothing(job) Then
            Return	' special case where we don't have a document...
        End If

        mJob = job
        AdjustmentProps = job.AdjustmentProps
        ScrText = job.ScrText
        mIdDocFolder = job.JobPath
        mIdBook = job.JobBook.IdBook

        DocPrefs = New ClsDocPreferences()

        If IsNothing(idDocument) Then
            ' this is expected when we are using this object as a parameter container
            Return
        End If
        mDocName = idDocument.Name
        IdDoc = idDocument
        DocPrefs.Init(ScrText, idDocument, False, mDocName, job)
        ' The zero point is put at the origin here and in DoCreate, alongside the page ruler
        ' origin, so positions read later share one reference.
        idDocument.ZeroPoint = {0, 0}
        RefreshIDDocumentPreferences()
        ' DocPrefs.Init must run before this, because the handler is chosen from its flags.
        ' DocInterface must exist before SetupObjectStyles below.
        SetDocumentInterface()
        If DocPrefs.Diglot AndAlso IsNothing(DocPrefs.SecondaryDocPrefs) Then
            mDocName = Nothing
            IdDoc = Nothing
            DocPrefs = Nothing
            Return
        End If

        ' Do the Data Version Update here
        Dim updater As New DataVersionUpdate(Me)
        If updater.PerformDocumentUpdate Then
            DocInterface.SetupObjectStyles()
            SetupOpenDocEvent()
        Else
            mDocName = Nothing
            IdDoc = Nothing
            DocPrefs = Nothing
            Return
        End If
    End Sub


	Private Sub SetupOpenDocEvent()
	End Sub

	Private Sub DocEventHandler(ByVal idev As IdEvent)
		' maybe we only need this if we need to track when the user saves a document.
	End Sub

	Public ReadOnly Property DocIsStudyBible() As Boolean Implements Interfaces.IDocument.DocIsStudyBible
		Get
			Return DocPrefs.StudyBible
		End Get
	End Property

	Public ReadOnly Property Fullname() As String
		Get
			Return IdDoc.FullName
		End Get
	End Property

	''' <summary>
	''' Only the three exception types here, and only the two listed COM error codes, are masked as
	''' "***Error***". Any other COMException is rethrown.
	''' </summary>
	Public Function Fullname_ErrorMasked() As String
		' this version handles the situation where the fullname is not readable due to the fact that the document is missing it.
		Try
			Return IdDoc.FullName
		Catch e As System.Reflection.TargetException
			Return "***Error***"
		Catch e As System.Runtime.InteropServices.InvalidComObjectException
			Return "***Error***"
		Catch e As System.Runtime.InteropServices.COMException
			If (e.ErrorCode = -2147417848) Then
				Return "***Error***"
			End If
			If (e.ErrorCode = -2147023174) Then
				Return "***Error***"
			End If
			Throw
		End Try
	End Function

	Public Sub ApplyDefaultMasterToAllPages()
		DocInterface.ApplyDefaultMasterToAllPages()
	End Sub

	''' <summary>
	''' If the document has unsaved changes, any open copy at the same path that has no unsaved
	''' changes is closed first, saving it. On a lock error (&amp;H633C or &amp;HE02), this waits
	''' 2.5 seconds and tries once more. A second failure propagates, as does any other COM error.
	''' </summary>
	Public Sub Save()
		Dim docPath As String = Path.Combine(mIdDocFolder, mDocName)
		Try
			System.Windows.Forms.Application.DoEvents()
			If Not IdDoc.Saved Then
				Dim openDoc As Document = GetOpenDoc(Path.Combine(mIdDocFolder, mDocName))
				If Not IsNothing(openDoc) Then
					openDoc.Close(idSaveOptions.idYes, Reflection.Missing.Value, Reflection.Missing.Value, False)
				End If
			End If
			IdDoc.Save(docPath, False)
			System.Windows.Forms.Application.DoEvents()
		Catch exc1 As COMException
			If exc1.ErrorCode = &H633C OrElse exc1.ErrorCode = &HE02 Then    ' File locked... common problem...
				Thread.Sleep(2500)
				IdDoc.Save(docPath, False)
				System.Windows.Forms.Application.DoEvents()
			Else
				Throw
			End If
		End Try
	End Sub

	Public Sub ShowLibraryManager()
		DocInterface.ShowLibraryManager()
	End Sub

	''' <summary>
	''' Documents is a 1-based COM collection. It matches the full path ignoring case, and only
	''' among documents whose Saved flag is true. It returns Nothing when no document matches.
	''' </summary>
	Private Shared Function GetOpenDoc(ByVal fileSpec As String) As Document
		For index As Integer = 1 To PAGlobal.IDApp.Documents.Count
			Dim openDoc As Document = PAGlobal.IDApp.Documents(index)
			If openDoc.Saved AndAlso openDoc.FullName.Equals(fileSpec, StringComparison.CurrentCultureIgnoreCase) Then
				Return openDoc
			End If
		Next
		Return Nothing
	End Function


	''' <summary>
	''' These wrappers reset and show the shared progress form, delegate to the handler, then close
	''' the form.
	''' </summary>
	Public Sub DoSaveNoteEdits(pg As Page, allPages As Boolean, totalDocs As Integer, currentDoc As Integer)
		ProgressForm.Reinitialize()
		PAGlobal.ProgressForm.Show()
		DocInterface.SaveNoteEdits(pg, allPages, totalDocs, currentDoc)
		PAGlobal.ProgressForm.Close()
	End Sub

	Public Sub DoSaveCaptionEdits()
		DocInterface.SaveCaptionEdits()
	End Sub

	Public Function HarvestFigureInformation() As String
		Return DocInterface.HarvestFigureInformation()
	End Function


	Public Sub DoAddPage(adjAfterInsert As Boolean, useLibraryContent As Boolean)
		DocInterface.AddPage(adjAfterInsert, useLibraryContent)
	End Sub

	Public Function DoAdjustNotes(startPage As Page, onePageOnly As Boolean, handleHeaders As Boolean, resetPagesFirst As Boolean, doNotShrink As Boolean) As Boolean
		ProgressForm.Reinitialize()
		PAGlobal.ProgressForm.Show()
		Dim rc As Boolean = DocInterface.AdjustPage(startPage, onePageOnly, handleHeaders, resetPagesFirst, doNotShrink)
		PAGlobal.ProgressForm.Close()
		Return rc
	End Function


	Public Sub DoSplitNotesFrame(tf As IDTextFrame, unSplit As Boolean)
		DocInterface.SplitNotesFrame(tf, unSplit)
	End Sub

	Public Sub DoMoveNote(tf As IDTextFrame, idSel As InsertionPoint)
		DocInterface.MoveNote(tf, idSel)
	End Sub

	Public Sub DoInsertIllustrations(startPage As Page)
		DocInterface.InsertIllustrations(startPage)
	End Sub

	Public Sub DoPlaceNotesCurrentPage(startPage As Page, onePageOnly As Boolean, validate As Boolean)
		DocInterface.PlaceNotesOnPages(startPage, onePageOnly, validate)
	End Sub


	Public Function DoValidatePage(startPage As Page, onePageOnly As Boolean, Optional validateColumns As Boolean = False) As Boolean
		ProgressForm.Reinitialize()
		PAGlobal.ProgressForm.Show()
		Dim rc As Boolean = DocInterface.ValidatePages(startPage, onePageOnly, validateColumns)
		PAGlobal.ProgressForm.Close()
		Return rc
	End Function

	Public Function DoRebuildGutterRules(startPage As Page, onePageOnly As Boolean) As Boolean
		ProgressForm.Reinitialize()
		PAGlobal.ProgressForm.Show()
		Dim rc As Boolean = DocInterface.RebuildGutterRules(startPage, onePageOnly)
		PAGlobal.ProgressForm.Close()
		Return rc
	End Function


	''' <summary>
	''' The progress form is shown and closed only when withProgressBar is set; the flag is also
	''' passed on to the handler.
	''' </summary>
	Public Function DoUpdateHeaders(startPage As Page, onePageOnly As Boolean, withProgressBar As Boolean) As Boolean
		If withProgressBar Then
			ProgressForm.Reinitialize()
			PAGlobal.ProgressForm.Show()
		End If
		Dim rc As Boolean = DocInterface.UpdateHeaders(startPage, onePageOnly, withProgressBar)
		If withProgressBar Then
			PAGlobal.ProgressForm.Close()
		End If
		Return rc
	End Function

	Public Sub CloseLibraries()
		' Close all open libraries of a given docname
		If PAGlobal.IDApp.Libraries.Count = 0 Then Return

		Dim docBaseName As String = Path.GetFileNameWithoutExtension(IdDoc.Name)
		' Base names shorter than five characters close nothing. Otherwise, every library whose
		' name starts with the base name, ignoring case, is closed.
		If docBaseName.Length < 5 Then Return

		For Each [lib] As Library In PAGlobal.IDApp.Libraries.IDToList
			If [lib].Name.StartsWith(docBaseName, StringComparison.CurrentCultureIgnoreCase) Then
				[lib].Close()

			End If
		Next
	End Sub

	Public Function DoAppend(docNameValue As String) As Boolean
		Return DocInterface.Append(docNameValue)
	End Function

	''' <summary>
	''' mDocName gets ".indd" appended, but DocInterface.Create receives the bare name. Throws
	''' InvalidPADataException when ValidateIDVersion fails; by that point the document has already
	''' been created and saved on disk.
	''' </summary>
	Public Function DoCreate(docNameValue As String, book As PABook) As Boolean
		mDocName = docNameValue & ".indd"
		' Create a new InDesignDocument based on a Document Preset
		If PAGlobal.IDApp.DocumentPresets.Count = 0 Then
			If Not PAGlobal.IDApp.DocumentPreferences.FacingPages Then
				PAGlobal.IDApp.DocumentPreferences.FacingPages = True
			End If
			If PAGlobal.IDApp.DocumentPreferences.CreatePrimaryTextFrame Then
				PAGlobal.IDApp.DocumentPreferences.CreatePrimaryTextFrame = False  ' default for InDesign 7.0 is true
			End If
			IdDoc = PAGlobal.IDApp.Documents.Add(False)
			' NOTE: UseDefaultPageSize=False is important... otherwise it appears that page size changes do not occur
			' consistently until we close and reopen the document.
			' Allowing defaults to be used as above works OK (date 2/19/2018)
		Else
			Dim iDesPreset As DocumentPreset = PAGlobal.IDApp.DocumentPresets.ItemByName("[Default]")
			If Not iDesPreset.FacingPages Then
				iDesPreset.FacingPages = True
			End If
            ' In the preset path, CreatePrimaryTextFrame is cleared only above CS4. In the
            ' no-preset path, it is always cleared.
            If IDScriptVersion > IDReleases.CS4 Then
                ' This is now "problematic".  CreatePrimaryTextFrame must be false.
                If iDesPreset.CreatePrimaryTextFrame Then
                	iDesPreset.CreatePrimaryTextFrame = False  ' default for InDesign 7.0 is true
                End If
            End If
			IdDoc = PAGlobal.IDApp.Documents.Add(False, iDesPreset)
		End If
		SetComposer()
		CreateNoteErrorColor(IdDoc)

		IdDoc.ZeroPoint = {0, 0}

		' capture current app version, use release version for this file type
        If IDScriptVersion >= IDReleases.CS6 Then
        	' The script version is raised to the release number only around the SmartTextReflow
        	' access, then restored.
        	Dim saveVersion As Object = PAGlobal.IDApp.ScriptPreferences.Version
            PAGlobal.IDApp.ScriptPreferences.Version = PAGlobal.IDVersion.ReleaseNumber
            If IdDoc.TextPreferences.SmartTextReflow Then
            	IdDoc.TextPreferences.SmartTextReflow = False
            End If
            PAGlobal.IDApp.ScriptPreferences.Version = saveVersion
        End If
        System.Threading.Thread.Sleep(100)
		' The document is saved, closed and reopened. From here on, IdDoc is the reopened object,
		' so every later setting applies to it.
		Save()
		IdDoc.Close(idSaveOptions.idYes, Reflection.Missing.Value, Reflection.Missing.Value, False)
		System.Threading.Thread.Sleep(1500)
		' Builds the same folder and name that Save combines, so the reopened file is the one just
		' written.
		IdDoc = OpenDocumentAndWindow(IO.Path.Combine(mIdDocFolder, mDocName))

		If IDScriptVersion >= IDReleases.CS6 Then
			If UI.TestMode Then
				System.Threading.Thread.Sleep(1500)
			End If
            IdDoc.PreflightOptions.PreflightOff = True
        End If

		SetupOpenDocEvent()

		DocPrefs.Init(ScrText, IdDoc, True, mDocName, mJob)
		DocPrefs.BackupOriginalMetadata()

		' Test ID Version
		Dim idOk As Boolean = ValidateIDVersion(DocPrefs, AdjustmentProps)
		If Not idOk Then
			Throw New InvalidPADataException("The wrong version of InDesign is open.", Localizer.Str("The wrong version of InDesign is open."))
		End If
		CheckMeasurementUnits()
		SetupDefaultFontStyle()

		book.Add(PADoc)
		' For digt books and study bibles the page numbers don't seem to consistently update at the alt layer
        ' for pages 1, 2 and the final layout page.
        ' I suspect this is a time delay - ID needs to update the numbers and after 1.5 seconds it hadn't.
        ' Where it is failing, pages 1 and 2 of the main layer in the VBA show up in the macros with the
        ' proper numbers.
        If DocPrefs.StudyBible OrElse (DocPrefs.Diglot AndAlso DocPrefs.DiglotColumnLayout = DiglotColumnLayouts.PrimaryTextInOutsideColumn) Then
            book.UpdateNumbers()
        End If
        LoadSwatches()
		SetDocumentInterface() ' See also PaBooks.Add()
        SetCachedActiveClasses(Me, mJob.JobBook, mJob)
		' IDME justification is applied only when creation succeeded.
		Dim rc As Boolean = DocInterface.Create(docNameValue)
		If rc AndAlso DocPrefs.RequiresIDME Then
			SetIDMEParagraphJustification(IdDoc, DocPrefs)
		End If
		Return rc
	End Function

	' InDesign provides up to nine composers by default.  Presumably users... ahem... could choose to
	' use a custom composer of their own devising, presumably written in javascript.  We'll defer to them,
	' if they wish.
	Private Sub SetComposer()
		IdDoc.TextDefaults.Composer = HlComposer
	End Sub

	Private Sub CheckMeasurementUnits()
		Dim origUnits As String = ""
		' Only the first invalid axis is named in the message, but both axes are set to
		' millimeters.
		If ValidMeasurementUnits(IdDoc.ViewPreferences.HorizontalMeasurementUnits) = False Then
			origUnits = IdDoc.ViewPreferences.HorizontalMeasurementUnits.ToString
		ElseIf ValidMeasurementUnits(IdDoc.ViewPreferences.VerticalMeasurementUnits) = False Then
			origUnits = IdDoc.ViewPreferences.VerticalMeasurementUnits.ToString
		End If
		If origUnits <> "" Then
			Dim msg As String = $"Publishing Assistant is changing the document measurement units from {origUnits} to millimeters. You should check your document presets in InDesign: File > Document Presets > {"[Default]..."} ."
			Dim msgLoc as String = String.Format(Localizer.Str("Publishing Assistant is changing the document measurement units from {0} to millimeters. You should check your document presets in InDesign: File > Document Presets > {1} ."), origUnits, "[Default]...")
			UI.TestableMessageBox(msg, msgLoc,
								  Localizer.Str("Document Measurement Units"),
								  MessageBoxButtons.OK, MessageBoxIcon.Information)
			IdDoc.ViewPreferences.HorizontalMeasurementUnits = idMeasurementUnits.idMillimeters
			IdDoc.ViewPreferences.VerticalMeasurementUnits = idMeasurementUnits.idMillimeters
		End If
	End Sub

	Private Sub SetupDefaultFontStyle()
		Dim ps As ParagraphStyle = IdDoc.ParagraphStyles.IDItem("$ID/NormalParagraphStyle")
		Try
			Dim foundFont As Font = AdobeFont(PAGlobal.IDApp, DocPrefs.DefaultFontName)
			IdDoc.TextDefaults.AppliedFont = foundFont
			ps.AppliedFont = foundFont
			ps.FontStyle = IdDoc.TextDefaults.FontStyle
		Catch exc As System.Runtime.InteropServices.COMException
			LogParameters(New Object() {"DocPrefs.DefaultFontName", DocPrefs.DefaultFontName, "IdDoc.TextDefaults.FontStyle", IdDoc.TextDefaults.FontStyle})
			PADebug.LogObject(ps)
			LogException(exc)
            ' Only these three COM error codes fall back to Arial, after logging. Any other error
            ' is rethrown, also after logging.
            If exc.ErrorCode = &H3E02 OrElse exc.ErrorCode = &H7715 OrElse exc.ErrorCode = &H3E03 Then
                ps.AppliedFont = "Arial"
                IdDoc.TextDefaults.AppliedFont = "Arial"
            Else
                Throw
            End If
        End Try

		' Leading comes from BodyLineSize and point size from DefaultFontSize. The style and the
		' text defaults get the same values, and they are set whichever font was applied above.
		ps.Leading = ConvertUnits(DocPrefs.BodyLineSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, MEASUREMENT_PRECISION_POINTS, IdDoc)
		ps.PointSize = ConvertUnits(DocPrefs.DefaultFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, MEASUREMENT_PRECISION_POINTS, IdDoc)
		IdDoc.TextDefaults.Leading = ConvertUnits(DocPrefs.BodyLineSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, MEASUREMENT_PRECISION_POINTS, IdDoc)
		IdDoc.TextDefaults.PointSize = ConvertUnits(DocPrefs.DefaultFontSize, MeasuringUnits.MuRulerUnits, MeasuringUnits.MuPoints, MEASUREMENT_PRECISION_POINTS, IdDoc)
	End Sub

	Public Sub DoExportStylesheet(jobValue As Job, suppressMsg As Boolean)
		Dim exportStyles As New ClsExportStyles
		ProgressForm.Reinitialize()
		PAGlobal.ProgressForm.Show()
		ProgressFormSetMax(10, DocName & ": " & Localizer.Str("Exporting styles"))
		ProgressFormSetValue(0, False)
		' This is the COM save without the lock retry in Save.
		IdDoc.Save()
		ProgressFormSetValue(1, False)
		exportStyles.Init(IdDoc, ScrText, DocPrefs, jobValue)
		ProgressFormSetValue(2, False)
		exportStyles.ExportAllModifiedStyles(suppressMsg, jobValue, Me)
		PAGlobal.ProgressForm.Close()
	End Sub

	Public Sub DoExportToTaggedText(ByVal allPreferences As Dictionary(Of String, System.Collections.Specialized.NameValueCollection))
		' The document is saved in place first, then saved to the temporary path.
		SaveDocument(IdDoc)
		SaveDocument(IdDoc, GetTempInDesignDocumentPath)
		For index As Integer = 1 To IdDoc.Stories.Count
			Dim iStory As Story = IdDoc.Stories(index)
			' Stories whose label lacks "_" are skipped. The text before the first "_" is the file
			' name. For "periph" names, the config name drops "periph" and the two characters
			' before it, e.g. "ABCD-periph" gives "ABC".
			If iStory.Label.Contains("_") Then
				Dim fullFileName As String = iStory.Label.Substring(0, iStory.Label.IndexOf("_"))
				Dim prefConfigname As String
				If fullFileName.Contains("periph") Then
					prefConfigname = fullFileName.Substring(0, fullFileName.IndexOf("periph") - 2)
				Else
					prefConfigname = fullFileName
				End If
				' "body" is tested before "intro", so a label containing both is exported as body.
				' Preferences are added once per config name, and the first body story seen
				' supplies them.
				If InStr(iStory.Label, "body") > 0 Then
					ExportStoryToFile(iStory, Path.Combine(mJob.ImportPath, ScrText.Name & "_" & fullFileName & "_out.txt"), True)
					If Not allPreferences.ContainsKey(prefConfigname) Then
						allPreferences.Add(prefConfigname, DocPrefs.GetSavedPreferences)
					End If
				ElseIf InStr(iStory.Label, "intro") > 0 Then
					ExportStoryToFile(iStory, Path.Combine(mJob.ImportPath, ScrText.Name & "_" & fullFileName & "_intro_out.txt"), True)
				End If
			End If
		Next

	End Sub

	Public Function DoAdjustText(adjustType As AdjustTextTypes, oneLineOnly As Boolean) As Boolean
		Return DocInterface.AdjustText(adjustType, oneLineOnly)
	End Function

	Public Sub DoWhiteSpaceReport(ByRef totalBodyPrimary As Double, ByRef totalFootnotePrimary As Double, ByRef extraBodySpacePrimary As Double, ByRef footNoteSpacePrimary As Double, ByRef totalBodySecondary As Double, ByRef totalFootnoteSecondary As Double, ByRef extraBodySpaceSecondary As Double, ByRef footNoteSpaceSecondary As Double)
		' Units are switched to points so the report values come back in points. The original
		' units are restored afterwards.
		Dim origUnits As idMeasurementUnits = IdDoc.ViewPreferences.VerticalMeasurementUnits
		IdDoc.ViewPreferences.VerticalMeasurementUnits = idMeasurementUnits.idPoints
		DocInterface.WhiteSpaceReport(totalBodyPrimary, totalFootnotePrimary, extraBodySpacePrimary, footNoteSpacePrimary, totalBodySecondary, totalFootnoteSecondary, extraBodySpaceSecondary, footNoteSpaceSecondary)
		IdDoc.ViewPreferences.VerticalMeasurementUnits = origUnits
	End Sub

	Private Sub RefreshIDDocumentPreferences()
		With IdDoc.ViewPreferences
			.RulerOrigin = idRulerOrigin.idPageOrigin
		End With

		' Smart Text Reflow turn off
        If IDScriptVersion >= IDReleases.CS6 Then
        	Dim saveVersion As Object = PAGlobal.IDApp.ScriptPreferences.Version
            PAGlobal.IDApp.ScriptPreferences.Version = PAGlobal.IDVersion.ReleaseNumber
            If IdDoc.TextPreferences.SmartTextReflow Then
            	IdDoc.TextPreferences.SmartTextReflow = False
            End If
            PAGlobal.IDApp.ScriptPreferences.Version = saveVersion
            ' Use the style definitions of the tagged text file on import to ensure consistent import
        	PAGlobal.IDApp.TaggedTextImportPreferences.StyleConflict = idStyleConflict.idTagFileDefinition
        End If
	End Sub

	Public Sub Close()
		If Not IsNothing(DocInterface) Then
			DocInterface.Close()
		End If
	End Sub

	''' <summary>Implements IDisposable. Do not make this method Overridable (virtual) because a derived class should not be able to override this method.</summary>
	Public Sub Dispose() _
	Implements IDisposable.Dispose
		' Dispose of unmanaged resources.
		Dispose(True)
		' Suppress finalization.
		GC.SuppressFinalize(Me)
	End Sub

	Private disposed As Boolean = False

	''' <summary>
	''' Only the guard flag is set; no resource is released here.
	''' </summary>
	Private Sub Dispose(ByVal disposing As Boolean)
		If disposed Then
			Return
		End If
		disposed = True

		' Dispose of unmanaged resources.
		If disposing Then
			' Do not re-create Dispose clean-up code here.
			' Release unmanaged resources. If disposing is false,
			' only the following code is executed.
		Else
			If ErrorUtils.IsFirstTime Then
				Trace.Fail(mDocName + " was not disposed of properly.")
			End If
		End If
	End Sub

	Private Sub LoadSwatches()
		' Swatches load only when swatches.ase exists in the job import folder; otherwise nothing
		' happens.
		If File.Exists(Path.Combine(mJob.ImportPath, "swatches.ase")) Then
			IdDoc.LoadSwatches(Path.Combine(mJob.ImportPath, "swatches.ase"))
		End If
	End Sub

	''' <summary>
	''' The first matching flag wins, so PODCover takes precedence over StudyBible, then Diglot,
	''' then the CJK value, then Concordance. ClsBBDocument is the fallback.
	''' </summary>
	Private Sub SetDocumentInterface()
		If DocPrefs.PODCover Then
			DocInterface = New ClsCVDocument
		ElseIf DocPrefs.StudyBible Then
			DocInterface = New ClsSBDocument
		ElseIf DocPrefs.Diglot Then
			DocInterface = New ClsDGDocument
		ElseIf DocPrefs.CJKLayout = 1986359924 Then ' CJK BBV layout
			DocInterface = New ClsBBVDocument
		ElseIf DocPrefs.Concordance Then
			DocInterface = New ClsCONCDocument
		Else
			DocInterface = New ClsBBDocument
		End If
		DocInterface.Init(IdDoc, DocPrefs, ScrText, AdjustmentProps, Me, mIdBook, mJob)
	End Sub

	Public Sub DebugSave()
		Utilities.DebugUtilities.DebugSave(IdDoc)
	End Sub


	Public Overrides Function ToString() As String
		Return mDocName
	End Function

	Private m_MinimumFrameHeightInRulerUnits As Double
	Private m_MinimumFrameHeightInRulerUnitsLastPageId As Integer
	Private Const minimumFrameHeightInPicas As Double = 0.25
	''' <summary>
	''' The value is recomputed when it is zero or when a different page id is passed. The
	''' conversion uses IdDoc, not the page, so the page only triggers recomputation. Example: 0.25
	''' picas is 3 points.
	''' </summary>
	Default Public ReadOnly Property MinimumFrameHeightInRulerUnits(page As Page) As Double
		Get
			If ( m_MinimumFrameHeightInRulerUnits = 0 ) OrElse ( page.Id <> m_MinimumFrameHeightInRulerUnitsLastPageId ) Then
				m_MinimumFrameHeightInRulerUnits = ConvertUnits(minimumFrameHeightInPicas, MeasuringUnits.MuPicas, MeasuringUnits.MuRulerUnits, MEASUREMENT_PRECISION_POINTS, IdDoc)
				m_MinimumFrameHeightInRulerUnitsLastPageId = page.id
			End If
			Return m_MinimumFrameHeightInRulerUnits
		End Get
	End Property

	Public Sub DoRebuildMarginalVerses(startPage As Page, onePageOnly As Boolean)
		' When the feature is off, the user gets a message and nothing is rebuilt.
		If Not DocPrefs.MarginalAnchoredVerses Then
			MsgBox(Localizer.Str("Marginal Verses feature is not enabled for this job!"), MsgBoxStyle.Exclamation)
		Else
			ProgressForm.Reinitialize()
			PAGlobal.ProgressForm.Show()
			DocInterface.RebuildMarginalVerses(startPage, onePageOnly)
			PAGlobal.ProgressForm.Close()
		End If
	End Sub

End Class
End Namespace
