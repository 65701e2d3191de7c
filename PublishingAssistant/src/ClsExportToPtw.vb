' Exports a job's InDesign documents back into a new Paratext project. ExportToPtw drives the
' sequence: it checks the book belongs to the job and asks for the new project's names and scope.
' It then opens each selected document in turn to save note and caption edits and export tagged
' text, and converts that tagged text to USFM. Finally it clones the job's project as a new
' auxiliary project and imports the exported SFM files into it. Any failing or cancelled step
' before the clone ends the sequence with no project created, and allPreferences carries the
' settings gathered during the tagged-text export into the USFM conversion.
Imports InDesign
Imports NetLoc
Imports Paratext.Data
Imports PublishingAssistant.Extensions
Imports PublishingAssistant.Utilities
Imports System.Text
Imports System.Text.RegularExpressions

Namespace PublishingAssistant
Public Class ClsExportToPtw

	Public Shared Sub ExportToPtw(ByVal doc As ClsDocument, ByVal book As PABook, ByVal job As Job)
		' Only a book whose InDesign file path is the job's own path can be exported; the
		' comparison ignores case.
		If Not book.IdBook.FilePath.Equals(job.JobPath, StringComparison.CurrentCultureIgnoreCase) Then
			MsgBox(Localizer.Str("This InDesign book file was not created by PA. Please export the original job(s).", "", "", ""))
			Exit Sub
		End If

		' Adds a Changes folder to jobs that don't have one.
		' Returns false if a changes folder is needed -- i.e. if we are not ready to export to PT, the changes list has not been reconciled with the revised Exports folder.
		If Not MigrationUtilities.HandleNewChangesFolder(job) Then Exit Sub

		Dim newName As String = Nothing
		Dim newFullName As String = Nothing
		Dim newScrText As ScrText = Nothing
		Dim onlyActiveDocument As Boolean = False
		Dim booksToExport As SIL.Scripture.BookSet = Nothing
		' PromptForScrText returns its answers through ByRef arguments; a Nothing name means the
		' user cancelled the dialog.
		PromptForScrText(job, newName, newFullName, onlyActiveDocument, booksToExport)
		If IsNothing(newName) Then Exit Sub

		Dim allPreferences As New Dictionary(Of String, System.Collections.Specialized.NameValueCollection)
		' allPreferences starts empty and is filled by the per-document exports; False comes back
		' when every document failed or the user declined to continue past skipped ones.
		If Not ExportInDesignDocsToTaggedText(doc, book, job, allPreferences, onlyActiveDocument, booksToExport) Then
			Exit Sub
		End If

		'Tagged Text import
		If Not Common.CheckAndGetActiveDocumentLocation(doc, book, job) OrElse Not job.CreateUSFMFromTaggedText(allPreferences.ToDictionary(Function(p) p.Key, Function(p) p.Value.AllKeys.ToDictionary(Function(k) k, Function(k) p.Value(k))), job.ScrText) Then
			MsgBox(Localizer.Str("Problem converting InDesign Tagged text to USFM", "", "", ""))
			Exit Sub
		End If

		' Create the new project.
		If Not ScrTextCollection.IsPresent(newName, False) Then
			' The clone gets the new name, a first admin user, the source's license and an
			' auxiliary translation type pointing back to the source by name and GUID; it is saved
			' before being registered in the collection.
			newScrText = job.ScrText.Clone(newName, True)
			newScrText.Settings.FullName = newFullName
			newScrText.Permissions.CreateFirstAdminUser()
			newScrText.Settings.MinParatextDataVersion = ParatextInfo.MinSupportedParatextDataVersion
			Dim license As Users.ProjectLicense = DirectCast(job.ScrText.Permissions, Users.ProjectPermissionManager).License
			DirectCast(newScrText.Permissions, Users.ProjectPermissionManager).UpdateLicense(license, False)
			newScrText.Settings.TranslationInfo = New ProjectSettingsAccess.TranslationInformation(ProjectType.Auxiliary, job.ScrText.Name, job.ScrText.Settings.Guid)
			newScrText.Save()
			ScrTextCollection.Add(newScrText, False, False)
		Else
			' The trace failure fires only when ErrorUtils.IsFirstTime is true, while the message
			' box appears every time.
			If PtxUtils.ErrorUtils.IsFirstTime() Then Diagnostics.Trace.Fail($"Project {newName} already exists.")
			UI.TestableMessageBox($"Project {newName} already exists.", String.Format(Localizer.Str("Project {0} already exists.", "", "", ""), newName),
									Nothing, MessageBoxButtons.OK, MessageBoxIcon.Hand)
			Exit Sub
		End If

		' Runs only after the new project is saved and registered, since the import writes into
		' newScrText.
		CreatePtwProjectFromUsfmFiles(job, newScrText)
	End Sub

	Private Shared Sub PromptForScrText(job As Job, ByRef newName As String, ByRef newFullName As String,
														  ByRef onlyActiveDocument As Boolean, ByRef booksToExport As SIL.Scripture.BookSet)
		' In test mode both names come from the canned input box response and the other outputs
		' keep their defaults.
		If UI.TestMode Then
			newName = UI.inputBoxResponse
			newFullName = UI.inputBoxResponse
		Else
			' Finds the first free suffix for a default short name: code steps 1 to 9, skips the
			' characters between '9' and 'A', then goes A, B and on. For a project ABC where ABC1
			' exists, ABC2 is suggested. A name counts as taken if its Settings.xml exists or the
			' collection holds it.
			Dim code As Char = "0"
			Do
				code = Chr(Asc(code) + 1)
				If code > "9" AndAlso code < "A" Then code = "A"

				newName = job.ScrText.Name & code
				Dim fname As String = IO.Path.Combine(ScrTextCollection.SettingsDirectory, newName, "Settings.xml")
				If IO.File.Exists(fname) OrElse ScrTextCollection.IsPresent(newName, False) Then Continue Do
				Exit Do
			Loop
			Dim newNameForm As New PublishingAssistant.PAForms.ProjectNameForm(job.ScrText.Settings.FullName & "-" & code, newName, job.ScrText.Settings.GetSetting("Copyright", ""), False, True)
			If newNameForm.ShowDialog = DialogResult.OK Then
				newName = newNameForm.ShortName
				newFullName = newNameForm.FullName
				onlyActiveDocument = newNameForm.OnlyActive
				booksToExport = newNameForm.BooksToExport
			Else
				newName = Nothing
				newFullName = Nothing
				onlyActiveDocument = False
			End If
			newNameForm.Close()
		End If
	End Sub

	Private Shared Function ExportInDesignDocsToTaggedText(ByVal doc As ClsDocument, ByVal book As PABook, ByVal job As Job, ByVal allPreferences As Dictionary(Of String, Specialized.NameValueCollection), ByVal onlyActiveDocument As Boolean, booksToExport As SIL.Scripture.BookSet) As Boolean
		Dim fileName As String
		Dim returnValue As Boolean

		Dim priorFileName As String = doc.IdDoc.FullName
		' A book selection overrides the active-only option, so the two filters never apply
		' together.
		If booksToExport IsNot Nothing Then onlyActiveDocument = False

		'in case there are files in the job folder that were not cleared out previously.
		Dim inDesFileName As String = Dir(IO.Path.Combine(job.ImportPath, "*out*.txt"), FileAttribute.Normal)
		Do While Len(inDesFileName) > 0
			SetAttr(IO.Path.Combine(job.ImportPath, inDesFileName), vbNormal)
			IO.File.Delete(IO.Path.Combine(job.ImportPath, inDesFileName))
			inDesFileName = Dir()
		Loop

		' totalDocs is only the progress total given to DoSaveNoteEdits; with two books selected
		' it is 2 however many documents the book holds.
		Dim totalDocs As Integer
		If onlyActiveDocument Then
			totalDocs = 1
		ElseIf booksToExport IsNot Nothing Then
			totalDocs = booksToExport.Count
		Else
			totalDocs = book.BookContents.Count
		End If

		PAGlobal.ProgressCancel = False
		Dim errors As String = ""
		Dim savedDocsCount As Integer
		For i As Integer = 1 To book.BookContents.Count
			Dim bc As BookContent = book.BookContents.IDItem(i)
			fileName = bc.FullName
			If onlyActiveDocument And (fileName <> priorFileName) Then Continue For
			If booksToExport IsNot Nothing Then
				' A document whose guessed book number is not selected is skipped without an error
				' entry.
				Dim bookNum As Integer = PAUtilities.GuessBookNum(bc)
				If Not booksToExport.SelectedBookNumbers.Contains(bookNum) Then Continue For
			End If
			' The counter rises before the ini and name checks, so documents skipped by them still
			' advance the progress position.
			savedDocsCount += 1

			System.Windows.Forms.Application.DoEvents()
			'close it if it is still open
			If doc IsNot Nothing Then
				IDUtilities.SaveDocument(doc.IdDoc, Nothing)
				doc.IdDoc.Close(idSaveOptions.idYes, , , True)
				doc = Nothing
			End If

			'Skip files if we are only testing.
			If PtxUtils.PADeveloper.IsDeveloper AndAlso Not IO.File.Exists(fileName) Then Continue For

			PAGlobal.IDApp.Open(fileName, True, idOpenOptions.idDefaultValue)
			Dim iniName As String = IO.Path.Combine(job.ImportPath, IO.Path.GetFileNameWithoutExtension(fileName) & ".ini")
			' Each document needs "<docname>.ini" (the job's documents' settings) in the import path.
			' Without it the doc is skipped and listed in the errors.
			If Not IO.File.Exists(iniName) Then
				errors &= String.Format(Localizer.Str("Ini file not found: {0}.", "", "", ""), iniName) & vbCrLf
				Continue For
			End If
			Dim str As String = IdDocFileNameProblem(fileName, job.JobName)
			If Not String.IsNullOrEmpty(str) Then
				errors &= str
				Continue For
			End If

			Try
				If Common.GetOrCreateActiveDoc(doc, book) Then
					' Documents whose name contains cnc are opened but not exported; they are
					' closed on the next pass or after the loop.
					If doc.DocName.Contains("cnc", StringComparison.InvariantCultureIgnoreCase) Then Continue For
					doc.DoSaveNoteEdits(doc.IdDoc.Pages.IDFirst, True, totalDocs, savedDocsCount)
					PAGlobal.CheckCancel()
					doc.DoSaveCaptionEdits()

					doc.DoExportToTaggedText(allPreferences)
					PAGlobal.CheckCancel()
				Else
					MsgBox(Localizer.Str("Problem exporting ", "", "", "") & fileName & ": " & Err.Description, IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0))
				End If
			Catch ex As PACancelledException
				Throw
			Catch ex As PAException
				ex.ReportToUser()
				errors &= String.Format(Localizer.Str("Problem exporting file: {0}.", "", "", ""), fileName) & vbCrLf
			End Try
		Next

		'close the last (new) doc
		If (doc IsNot Nothing) AndAlso doc.IdDoc IsNot Nothing Then
			IDUtilities.SaveDocument(doc.IdDoc, Nothing)
			doc.IdDoc.Close(idSaveOptions.idYes, , , True)
			System.Windows.Forms.Application.DoEvents()
		End If

		' The document open before the export is reopened so the user ends where they started.
		PAGlobal.IDApp.Open(priorFileName, True, idOpenOptions.idDefaultValue)

		PAGlobal.ProgressForm.Close()
		' An empty allPreferences means no document reached the tagged-text export. If some did
		' but others were skipped, only a Yes reply in the warning form continues.
		If allPreferences.Count = 0 Then
			Dim errstring As String = "All the files had errors. You may fix them and try again." & vbCrLf & vbCrLf & errors
			UI.TestableMessageBox(errstring, Localizer.Str("All the files had errors. You may fix them and try again.", "", "", "") & vbCrLf & vbCrLf & errors,
									Localizer.Str("Export to Paratext", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Error)
			returnValue = False
		ElseIf errors <> "" Then
			Dim warn As New PAForms.WarningForm()
			warn.SetStrings(errors, errors, Localizer.Str("The following docs were skipped. Do you want to continue?", "", "", ""), False, "", "")
			warn.ShowDialog()
			returnValue = (warn.UserResponse = DialogResult.Yes)
			warn.Close()
		Else
			returnValue = True
		End If
		Return returnValue

	End Function

	Private Shared Function IdDocFileNameProblem(bookContentName As String, jobName As String) As String
		Dim dName As String = IO.Path.GetDirectoryName(bookContentName)
		' The document must sit in a folder ending in InDesign\<jobName>, compared
		' case-insensitively. Each problem string ends with a line break because the caller
		' concatenates them into one error list.
		If Not dName.EndsWith(IO.Path.Combine("InDesign", jobName), StringComparison.CurrentCultureIgnoreCase) Then Return "This document is in the wrong folder: " & bookContentName & vbCrLf

		Dim checkName As String = IO.Path.GetFileNameWithoutExtension(bookContentName)

		' Names of exactly five characters pass as they stand; longer ones must contain periph
		' (case-sensitive) and match the pattern, e.g. A0GLO01periph Glossary. The pattern is not
		' anchored, so it may match anywhere in the name.
		If checkName.Length < 5 Then Return "This name is too short to be a valid PA name: " & bookContentName & vbCrLf
		If checkName.Length < 6 Then Return ""
		If Not checkName.Contains("periph") Then Return "This name is too long to be a valid PA name: " & bookContentName & vbCrLf

		If Regex.IsMatch(checkName, "[0-9A-F][0-9B][A-Z123][A-Z][A-Z][0-9][0-9]periph .+") Then Return ""

		Return "This is not a valid peripheral name: " & bookContentName & vbCrLf
	End Function

	Protected Shared Sub CreatePtwProjectFromUsfmFiles(job As Job, scrText As ScrText)

		'import into PT
		Dim exportPath As String = If(job.JobCreationPaVersion >= 2, IO.Path.Combine(job.JobPath, "Export"), IO.Path.Combine(job.ScrText.Directory, "InDesign", "Export"))
		Dim baseImporter As New ImportSfmText(scrText)

		If Not IO.Directory.Exists(scrText.Directory) Then PathUtilities.CreateFolder(scrText.Directory)
		Dim infos As List(Of PtwFileInfo)
		Dim sourceAndDestFileInfos As List(Of SourceAndDestFileInfo)
		Dim temporaryPaths As New List(Of String)

		For Each ioFileInfo As IO.FileInfo In New IO.DirectoryInfo(exportPath).GetFiles("*.sfm")
			' The exported SFM files are read as UTF-16.
			Dim txt As String = IO.File.ReadAllText(ioFileInfo.FullName, Encoding.Unicode)
			If scrText.Settings.VerseRangeSeparator = "-" Then
				'Dashes are all converted to non-breaking dash in Paratext Text File export, and TagIt.exe obnoxiously preserves the non-breaking dash.  So convert all those dashes back to normal.
				txt = txt.Replace("‑", "-")
			End If

			' In test mode a file under 10 characters is reported as empty and left out; outside
			' test mode every file is imported.
			If UI.TestMode And txt.Length < 10 Then
				Dim resp As String = String.Format(Localizer.Str("""{0}"" is empty.", "", "", ""), ioFileInfo.FullName)
				Dim resp2 As String = $"""{ioFileInfo.FullName}"" is empty."
				UI.TestableMessageBox(resp2, resp, Localizer.Str("Publishing Assistant", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
			Else
				' Each file is rewritten in place in the new project's encoding and listed for the
				' importer, which parses them into books and pairs each with its destination.
				FileUtils.WriteTextToFile(txt, ioFileInfo.FullName, scrText.Settings.Encoder)
				temporaryPaths.Add(ioFileInfo.FullName)
			End If
		Next

		infos = baseImporter.ReadAndParseFilesIntoBooks(temporaryPaths)
		sourceAndDestFileInfos = baseImporter.GetMatchingDestFiles(infos)
		' Each book's text is unflattened with that book's stylesheet before the import.
		For Each file As SourceAndDestFileInfo In sourceAndDestFileInfos
			Dim stylesheet As ScrStylesheet = scrText.ScrStylesheet(file.SourceFile.BookNum)
			Dim unflattener As New UsfmFlattener(stylesheet)
			file.SourceFile.Text = unflattener.Unflatten(file.SourceFile.Text)
		Next

		Dim OK As Boolean = baseImporter.ImportBooks(sourceAndDestFileInfos, True)

		' Book names are copied from the source project whether or not the import succeeded.
		If IO.File.Exists(IO.Path.Combine(job.ScrText.Directory, "BookNames.xml")) Then FileCopy(IO.Path.Combine(job.ScrText.Directory, "BookNames.xml"), IO.Path.Combine(scrText.Directory, "BookNames.xml"))

		If OK Then
			Dim message As String = String.Format(Localizer.Str("The files have been exported to the ""{0}"" project. You may need to restart Paratext to see this new project.", "", "", ""), scrText.Name)
			Dim message2 As String = $"The files have been exported to the ""{scrText.Name}"" project. You may need to restart Paratext to see this new project."
			UI.TestableMessageBox(message2, message, Localizer.Str("Publishing Assistant", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
			Dim expPath As String = IO.Path.Combine(job.JobPath, "Export")
			Dim message As String = String.Format(Localizer.Str("There were problems exporting the files to the ""{0}"" project. If the problems were chapter number problems, and if you are feeling adventurous, you might be able to manually edit the chapter tags in the SFM files in ""{1}"" and then use Paratext to manually import them.", "", "", ""), scrText.Name, expPath)
			Dim message2 As String = $"There were problems exporting the files to the ""{scrText.Name}"" project. If the problems were chapter number problems, and if you are feeling adventurous, you might be able to manually edit the chapter tags in the SFM files in ""{expPath}"" and then use Paratext to manually import them."
			UI.TestableMessageBox(message2, message, Localizer.Str("Publishing Assistant", "", "", ""), MessageBoxButtons.OK, MessageBoxIcon.Information)
		End If
	End Sub

End Class
End Namespace
