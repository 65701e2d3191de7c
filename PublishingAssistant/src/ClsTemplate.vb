' This file contains Template-related methods.
#Region "Imports"
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports PublishingAssistant.Utilities
Imports NetLoc
Imports StyleChanges
Imports SIL.Reporting
Imports Paratext.Data
Imports PtxUtils
#End Region

Namespace PublishingAssistant
''' <summary>
''' Builds a reusable publishing template from the current job and installs it in
''' StylesAndTemplatesFolder. CreateTemplate drives the flow: it optionally exports InDesign style
''' changes, asks the user for a name and source files, then builds one text buffer. That buffer
''' starts with a header and the job's pp settings, then takes the parent template's style
''' definitions and the contents of current.txt. Other selected files become child .istyp files next
''' to the new .isty in the job folder. All the resulting files are then moved to
''' StylesAndTemplatesFolder, and unless an .isty name was chosen, they are zipped into a .tb bundle
''' and the loose copies are deleted.
''' </summary>
Public Class ClsTemplate
#Region "template related methods"
    ''' <summary>
    ''' Returns Cancel as soon as any prompt is cancelled or a child file read is abandoned. The
    ''' caller's vrs collection loses its job-specific keys along the way, because
    ''' GetJobSpecsAsTextString removes them in place.
    ''' </summary>
    Public Shared Function CreateTemplate(vrs As Specialized.NameValueCollection, job As Job, jobStylesheet As String) As DialogResult
        Dim hLs As New List(Of String)
        Dim newFiles As New List(Of String)
        Dim istyPath As String = ""
        Dim templateName As String = ""
        Dim srcTemplateSampleImageFileName As String = ""
        Dim currentFiles As FileInfo() = Nothing

        If Not PromptForStyleChangesInDoc(job) Then Return DialogResult.Cancel
        If Not ShowCreateTemplateForm(job, templateName, srcTemplateSampleImageFileName, currentFiles) Then Return DialogResult.Cancel
        Dim enSaveTemplateName = Path.Combine(StylesAndTemplatesFolder, templateName)
        ' The existence check uses the name exactly as returned by the form, extension included,
        ' so it looks for either an .isty or a .tb in the target folder.
        If File.Exists(enSaveTemplateName) Then
            If MsgBox(Localizer.Str("A template with this name already exists. Do you want to overwrite it?"), vbOKCancel Or vbExclamation Or If(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0)) = MsgBoxResult.Cancel Then Return DialogResult.Cancel
        End If
        Dim bIsIsty = templateName.EndsWith(".isty", StringComparison.OrdinalIgnoreCase)
        ' Replace strips every occurrence of the extension, not just the suffix; for example,
        ' "Classic.tb" becomes "Classic".
        templateName = If(bIsIsty, templateName.Replace(".isty", ""), templateName.Replace(".tb", ""))

        ' Determine the filename for this template 
        istyPath = Path.Combine(job.JobPath, templateName & ".isty")
        ' Names the parent template whose styles and child files get merged in. "Classic.isty"
        ' yields "Classic", and "Classic.tb" yields "tb_Classic". Any other extension leaves it
        ' empty, and HandleJobTemplateFiles then does nothing.
        Dim templatePrefix As String = ""
        If jobStylesheet.EndsWith(".isty") Then
            templatePrefix = jobStylesheet.Substring(0, jobStylesheet.LastIndexOf(".", StringComparison.Ordinal))
        ElseIf jobStylesheet.EndsWith(".tb") Then
            templatePrefix = "tb_" & jobStylesheet.Substring(0, jobStylesheet.LastIndexOf(".", StringComparison.Ordinal))
        End If

        Dim sHeader = "# Publishing Assistant Generated Template:" & templateName & "" & vbCrLf
        If srcTemplateSampleImageFileName <> "" Then
            ' Points at the .jpg that is written later under the same base name as the .isty.
            sHeader &= "#SampleImage=" & templateName & ".isty.jpg" & vbCrLf
        End If
        Dim sPparSpecs As String = GetJobSpecsAsTextString(vrs)
        Dim sFileText As String = sHeader & sPparSpecs

        ' The parent's styles must be appended before SaveCurrentFilesToChildTemplates runs. Each
        ' child .istyp it creates is seeded with the text accumulated so far, and it can only
        ' append to child files already listed in newFiles by this call.
        HandleJobTemplateFiles(job, templatePrefix, templateName, sFileText, newFiles)
        If Not SaveCurrentFilesToChildTemplates(currentFiles, newFiles, sFileText, istyPath) Then Return DialogResult.Cancel
        ' Written as UTF-16 (Encoding.Unicode), matching the child files.
        File.WriteAllText(istyPath, sFileText, Encoding.Unicode)
        newFiles.Add(istyPath)
        If srcTemplateSampleImageFileName <> "" Then  ' We also output the resized source template sample image
            Try
                Using img As Image = Image.FromFile(srcTemplateSampleImageFileName)
                    ' Scaled to fit within 800x800 with its aspect ratio kept. A failure here only
                    ' shows and traces the message; template creation still continues without the
                    ' image.
                    Using resizedImg As Image = ResizeImage(img, New Size(800, 800))
                        Using ms = New MemoryStream()
                            resizedImg.Save(ms, ImageFormat.Jpeg)
                            File.WriteAllBytes(istyPath & ".jpg", ms.ToArray())
                            newFiles.Add(istyPath & ".jpg")
                        End Using
                    End Using
                End Using
            Catch e As Exception
                MessageBox.Show(e.Message)
                Trace.TraceInformation("~~~ " & e.Message)
            End Try
        End If
        ' Move all the created files to the StylesAndTemplates folder and add the isty to the list of stylesheets
        For Each createdFile As String In newFiles
            ' The file name is taken after the last folder separator.
            Dim newFileName As String = Path.Combine(StylesAndTemplatesFolder, createdFile.Substring(createdFile.LastIndexOf(Path.DirectorySeparatorChar) + 1))
            ' Copy-then-delete moves each file. hLs records the destinations, and istyPath is
            ' updated so that it reports the .isty at its new location.
            FileUtils.CopyFile(createdFile, newFileName, True)
            hLs.Add(newFileName)
            File.Delete(createdFile)
            If newFileName.EndsWith(".isty") Then
                istyPath = newFileName
            End If
        Next
        ' Now collapse the group of files into a .tb file
        If Not bIsIsty Then
            Dim enSaveTbName = Path.Combine(StylesAndTemplatesFolder, templateName & ".tb")
            ' Any earlier bundle of the same name is removed before TemplateBundle writes a new
            ' zip. The loose files copied above are then deleted, so only the .tb remains in the
            ' folder.
            File.Delete(enSaveTbName)
            Dim tb As New TemplateBundle(enSaveTbName, False)
            tb.WriteFilesToZip(job, templateName)
            For Each addedFile As String In hLs  ' Delete the just added files
                File.Delete(addedFile)
            Next
            istyPath = enSaveTbName
        End If
        ' The unlocalized and localized texts are passed as a pair, as in
        ' PromptForStyleChangesInDoc.
        Dim message As String = Localizer.Str("Successfully created template: ") & vbCrLf & vbCrLf & istyPath
        Dim synchMessage As String = "Successfully created template: " & vbCrLf & vbCrLf & istyPath
        UI.TestableMessageBox(synchMessage, message, Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return DialogResult.OK
    End Function

    ''' <summary>
    ''' Prompts only when InDesign has open documents and the active one belongs to the book named
    ''' after the job (JobName &amp; ".indb"). Yes runs the stylesheet export, and No continues
    ''' without it. Only Cancel returns False; when no prompt is shown, the default of No lets
    ''' creation proceed.
    ''' </summary>
    Private Shared Function PromptForStyleChangesInDoc(job As Job) As Boolean
        Dim pabDoc As ClsDocument = Nothing
        Dim currentPaBook As PABook = Nothing
        Dim exportStstResult As DialogResult = DialogResult.No
        If Not IsNothing(IDApp) AndAlso IDApp.Documents.Count > 0 Then
            If Common.CheckAndGetActiveDocumentLocation(pabDoc, currentPaBook) Then
                If currentPaBook.Name() = job.JobName & ".indb" Then
                    Dim message = String.Format(Localizer.Str("Do you wish to include any style changes found in the open InDesign document ""{0}""?"), pabDoc.IdDoc.Name) & vbCrLf &
                                  Localizer.Str("Selecting ""Yes"" will run ""Export styles to current""")
                    Dim synchMessage = String.Format("Do you wish to include any style changes found in the open InDesign document ""{0}""?", pabDoc.IdDoc.Name) & vbCrLf &
                                       "Selecting ""Yes"" will run ""Export styles to current"""

                    exportStstResult = UI.TestableMessageBox(synchMessage, message, Localizer.Str("Create Template"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If exportStstResult = DialogResult.Yes Then
                        pabDoc.DoExportStylesheet(job, True)
                    End If
                End If
            End If
        End If

        Return Not (exportStstResult = DialogResult.Cancel)
    End Function

    ''' <summary>
    ''' Any dialog result other than Cancel counts as acceptance. The ByRef outputs are filled only
    ''' in that case, and the form is closed on both paths.
    ''' </summary>
    Private Shared Function ShowCreateTemplateForm(job As Job, ByRef templateName As String, ByRef srcTemplateSampleImageFileName As String, ByRef currentFiles As FileInfo()) As Boolean
        Dim ifrmCreateTemplate As New FrmCreateTemplate(job)
        If ifrmCreateTemplate.ShowDialog() = DialogResult.Cancel Then
            ifrmCreateTemplate.Close()
            Return False
        Else
            templateName = ifrmCreateTemplate.TemplateName
            srcTemplateSampleImageFileName = ifrmCreateTemplate.TemplateSampleImageFileName
            currentFiles = ifrmCreateTemplate.CurrentFiles
            ifrmCreateTemplate.Close()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Removes keys tied to the specific job, project and diglot partner from the caller's
    ''' collection. It then emits each remaining key that starts with "pp" as a line of the form
    ''' "ppX=1". Keys without that prefix are skipped, and the match is case-sensitive.
    ''' </summary>
    Private Shared Function GetJobSpecsAsTextString(vrs As Specialized.NameValueCollection) As String
        Dim specsText As String = ""
        vrs.Remove("ppUseSavedStylesheet")
        vrs.Remove("ppTypesettingJob")
        vrs.Remove("ppPtwProject")
        vrs.Remove("ppProjectName")
        vrs.Remove("ppProjectGuid")
        vrs.Remove("ppJobName")
        vrs.Remove("ppJobFolder")
        vrs.Remove("ppDiglotSecondaryProject")
        vrs.Remove("ppDiglotSecondaryProjectGuid")
        vrs.Remove("ppDiglotSecondaryProjectJob")
        For idx = 0 To vrs.Count - 1
            If vrs.GetKey(idx).StartsWith("pp") Then
                specsText &= vrs.GetKey(idx) & "=" & vrs.Item(idx) & vbCrLf
            End If
        Next
        Return specsText
    End Function

    ''' <summary>
    ''' When a read fails and the user chooses to continue, processing goes on with whatever text
    ''' the read produced. Choosing No returns False and aborts creation.
    ''' </summary>
    Private Shared Function SaveCurrentFilesToChildTemplates(currentFiles As FileInfo(), writtenFiles As List(Of String), ByRef fileText As String, newIstyFileName As String) As Boolean
        ErrorUtils.LogParameters(NameOf(newIstyFileName), newIstyFileName)
        If Not IsNothing(currentFiles) AndAlso currentFiles.Length > 0 Then
            For Each fi As FileInfo In currentFiles
                If fi Is Nothing Then
                    Continue For
                End If
                Dim fsFileText As String = ""
                Dim success As Boolean = FileUtilities.MyReadFileUnicode(fi.FullName, fsFileText)
                If Not success AndAlso MsgBox(Localizer.Str("Problem encountered reading file: ") & fi.FullName & vbCrLf & vbCrLf &
                                 Localizer.Str("Do you want to continue without it?"), vbYesNo Or vbExclamation Or If(UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, 0), Localizer.Str("Warning!")) = MsgBoxResult.No Then
                    Return False
                End If
                ' current.txt is appended to the main .isty text, which is passed ByRef. Child
                ' files created after this point therefore include it, but those created before it
                ' do not, so the order of the array matters.
                If fi.Name.Equals("current.txt", StringComparison.OrdinalIgnoreCase) Then
                    fileText &= vbCrLf & vbCrLf & "# Begin section: current.txt " & vbCrLf & fsFileText & vbCrLf & "# End section: current.txt" & vbCrLf
                Else
                    ' Derives the child name from the new .isty path. For example,
                    ' "C:\job\Bible.isty" with "intro_current.txt" gives
                    ' "C:\job\Bible_intro.istyp".
                    Dim newFileName As String = newIstyFileName.Substring(0, newIstyFileName.LastIndexOf(".", StringComparison.Ordinal))
                    Dim templateSubstring As String = fi.Name.Replace("_current", "")
                    templateSubstring = templateSubstring.Substring(0, templateSubstring.LastIndexOf(".", StringComparison.Ordinal))
                    newFileName &= "_" & templateSubstring & ".istyp"
                    ' A match here means HandleJobTemplateFiles already copied a parent child file
                    ' with this name, so the content is appended as a section instead of
                    ' overwriting that file.
                    If writtenFiles.Contains(newFileName) Then
                        Dim existingFileText As String = ""
                        FileUtilities.MyReadFileUnicode(newFileName, existingFileText)
                        File.WriteAllText(newFileName, existingFileText & vbCrLf & "# Begin section: current.txt " & vbCrLf & fsFileText & vbCrLf & "# End section: current.txt" & vbCrLf, Encoding.Unicode)
                    Else
                        File.WriteAllText(newFileName, fileText & vbCrLf & fsFileText, Encoding.Unicode)
                        writtenFiles.Add(newFileName)
                    End If
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' templateName is the parent prefix and newTemplateName is the new base name. Splitting on
    ''' "[Define" and re-adding the marker to every part after the first keeps each style block but
    ''' drops any preamble text before the first one.
    ''' </summary>
    Private Shared Sub HandleJobTemplateFiles(job As Job, templateName As String, newTemplateName As String, ByRef istyFileText As String, writtenFiles As List(Of String))
        ' File list relative to template styles with current_filename
        If templateName <> "" Then
            Dim templateText As String = ""
            FileUtilities.MyReadFileUnicode(Path.Combine(StylesAndTemplatesFolder, templateName & ".isty"), templateText)
            Dim styles As String() = Regex.Split(templateText, "\[Define")
            If styles.GetLength(0) > 0 Then
                istyFileText &= vbCrLf & vbCrLf & "# Begin section: styles from template " & templateName & vbCrLf
                For i = 1 To styles.GetLength(0) - 1  ' avoid first part of file before any styles
                    istyFileText &= "[Define" & styles(i)
                Next
                istyFileText &= vbCrLf & "# End section: styles from template " & templateName & vbCrLf
            End If
            ' Copies the parent's children into the job folder and swaps the prefix for the new
            ' name; for example, "Classic_intro.istyp" becomes "Bible_intro.istyp".
            For Each childFi As FileInfo In FileUtils.GetFilesInFolder(StylesAndTemplatesFolder, templateName & "_*")  ' Copy Child Template Files to Job
                Dim outFile As String = Path.Combine(job.JobPath, newTemplateName & childFi.Name.Substring(templateName.Length))
                FileUtils.CopyFile(childFi.FullName, outFile, True)
                writtenFiles.Add(outFile)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the smaller of the two scale ratios so the result fits the box. For example, 1600x1200
    ''' into 800x800 gives ratios of 0.5 and 0.667, so the image becomes 800x600. Smaller images are
    ''' enlarged the same way, so 400x300 becomes 800x600.
    ''' </summary>
    Private Shared Function ResizeImage(ByVal imgToResize As Image, ByVal size As Size) As Image
        Dim sourceWidth As Integer = imgToResize.Width
        Dim sourceHeight As Integer = imgToResize.Height
        Dim nPercent As Double
        Dim nPercentW As Double = (size.Width / CDbl(sourceWidth))
        Dim nPercentH As Double = (size.Height / CDbl(sourceHeight))
        If (nPercentH < nPercentW) Then
            nPercent = nPercentH
        Else
            nPercent = nPercentW
        End If
        Dim destWidth As Integer = CInt(sourceWidth * nPercent)
        Dim destHeight As Integer = CInt(sourceHeight * nPercent)

        Dim b As New Bitmap(destWidth, destHeight)
        Dim g As Graphics = Graphics.FromImage(b)
        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        g.DrawImage(imgToResize, 0, 0, destWidth, destHeight)
        ' The Graphics object is disposed here, but the returned bitmap belongs to the caller,
        ' which wraps it in a Using block.
        g.Dispose()

        Return b
    End Function
#End Region

End Class
End Namespace
