Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Paratext.Data
Imports PublishingAssistant
Imports PublishingAssistant.Utilities

''' <summary>
''' The main form's menu items on an open job document: job NT of the sample project, its books'
''' documents made by Create Documents and open in the InDesign stand-in.
''' </summary>
<TestFixture>
Public Class MenuTests
    Inherits ProgramFixture

    <Test>
    Public Sub StylesAndBooksAreExported()
        CreateJobWithDocuments({"RUT", "JON", "PHM"})
        WithoutDocuments(Sub() Assert.That(MessageOf(Sub() ClickMenu("ExportStylesToCurrentStylesheetToolStripMenuItem")), Does.Contain("You must have a document open")))

        ' A style changed in the layout is written as it differs from the job's stylesheet; an object style added there
        ' goes into ObjectStylesMasterDoc.idml.
        InDesignApp().ActiveDocument = InDesignApp().Documents("32JON.indd")
        CType(InDesignApp().ActiveDocument.ParagraphStyles("s1"), InDesign.ParagraphStyle).PointSize = 14
        Dim boxed = InDesignApp().ActiveDocument.ObjectStyles.Add()
        boxed.Name = "Boxed"
        boxed.StrokeWeight = 2
        Assert.That(MessageOf(Sub() ClickMenu("ExportStylesToCurrentStylesheetToolStripMenuItem")), Does.Contain("Finished exporting stylesheet"))
        Assert.That(File.ReadAllText(JobFile("current.txt")), Does.Contain("[DefineParaStyle:s1]" & vbCrLf & vbTab & "cSize:" & vbTab & "current=14" & vbTab))

        ' The books go into a new project of the given name (the program's test mode takes it for
        ' both its names), as they were before they were laid out: the documents hold the book's names
        ' (long, short, abbreviation), which come back as \toc1, \toc2, \toc3, and Ruth's illustration
        ' comes back in USFM 2 form (the book names no \usfm 3). Ruth's note, placed on its page (the toolbar's
        ' Place Notes), whose edits the export saves first, comes back with its caller and its \fr and \ft markers.
        ' Philemon (one chapter, its number not shown) comes back with its \c 1, the attribute of its word at 1:2 and
        ' that of its cross reference's \xt.
        InDesignApp().ActiveDocument = InDesignApp().Documents("08RUT.indd")
        main.Controls.Find("ToolStripPlaceNotes", True).OfType(Of ToolStrip)().Single().Items("ToolStripButtonPlaceNotes").PerformClick()
        UI.InputBoxResponses = {"SMP2", "SMP2"}
        UI.MoreDialogResults("o", New List(Of String) From {"have been exported to the ""SMP2"" project"})
        ClickMenu("ExportToUSFMToolStripMenuItem")
        For Each names In {({"08RUTSMP.SFM", "Ruth", "Ru"}), ({"32JONSMP.SFM", "Jonah", "Jon"}), ({"58PHMSMP.SFM", "Philemon", "Phm"})}
            Dim book = names(0)
            Dim original = Regex.Replace(File.ReadAllText(Path.Combine(projectsFolder, "SMP", book)), "\\toc1 .*\n", "$0\toc2 " & names(1) & vbCrLf & "\toc3 " & names(2) & vbCrLf).Replace("\fig Naomi|src=""naomi.jpg"" size=""col"" ref=""1:2""", "\fig |naomi.jpg|col|||Naomi|1:2")
            Assert.That(File.ReadAllText(Path.Combine(projectsFolder, "SMP2", book)).TrimEnd(), [Is].EqualTo(original.TrimEnd()), book)
        Next

        ' The unchanged default style is no change. The job set to apply Current.txt, then to a template made by Create
        ' Template (which takes current.txt), makes its documents again with the change and its own size and leading;
        ' each time it is opened again, the job shows the choice it saved, and ("") keeps it. So does a second job set to
        ' a bundle made so (only the .tb stays in the folder). With Current.txt and the bundle they also have the object style.
        ' The intro section's changes go into the template's child, and into the bundle's copy of it as a section of their own.
        Assert.That(File.ReadAllText(JobFile("current.txt")), Does.Not.Contain("[DefineParaStyle:default]"))
        File.WriteAllText(JobFile("intro_current.txt"), "[DefineParaStyle:ip]", Text.Encoding.Unicode)
        Dim saved = "None"
        For Each stylesheet In {"Current", "NT layout.isty", "", "NT bundle.tb"}
            WithJobSpecifications(
                Sub(form)
                    Dim choice = Find(Of ComboBox)(form, "ppUseSavedStylesheet")
                    Assert.That(choice.Text, [Is].EqualTo(saved))
                    If stylesheet.Contains(".") Then
                        UI.MoreDialogResults("no", New List(Of String) From {"style changes found", "Successfully created template"})
                        OnForm(Of FrmCreateTemplate)(Sub() MenuItem(Find(Of MenuStrip)(form, "MenuStrip1").Items, "CreateTemplateFromCurrentConfigurationToolStripMenuItem").PerformClick(),
                            Sub(create)
                                Find(Of TextBox)(create, "TextBoxTemplateName").Text = Path.GetFileNameWithoutExtension(stylesheet)
                                Find(Of RadioButton)(create, If(stylesheet.EndsWith(".tb"), "RadioButtonTemplateBundle", "RadioButtonTemplate")).Checked = True
                                Find(Of Button)(create, "ButtonContinue").PerformClick()
                            End Sub)
                    End If
                    If stylesheet.EndsWith(".tb") Then
                        Assert.That(Directory.GetFiles(PAGlobal.StylesAndTemplatesFolder, "NT bundle*").Select(AddressOf Path.GetFileName), [Is].EqualTo({stylesheet}))
                        Using bundle = Ionic.Zip.ZipFile.Read(Path.Combine(PAGlobal.StylesAndTemplatesFolder, stylesheet)), child As New StreamReader(bundle.Entries.Single(Function(entry) entry.FileName.EndsWith("NT bundle_intro.istyp")).OpenReader())
                            Assert.That(child.ReadToEnd(), Does.EndWith(vbCrLf & "# Begin section: current.txt " & vbCrLf & "[DefineParaStyle:ip]" & vbCrLf & "# End section: current.txt" & vbCrLf))
                        End Using
                        CreateJob(form, "OT")
                    End If
                    If stylesheet <> "" Then choice.SelectedItem = stylesheet : saved = stylesheet
                    UI.MoreDialogResults("ynyoooo", New List(Of String) From {"no hyphenation", "not again", "do not contain page numbers", "problem with the font", "problem with the font", "problem with the font", "has no defaults"})
                    Find(Of Button)(form, "ButtonCreateIDDocs").PerformClick()
                End Sub)
            Dim jonah = Path.Combine(projectsFolder, "SMP", "InDesign", If(saved.EndsWith(".tb"), "OT", "NT"), "32JON.indd")
            Dim made = InDesignApp().Documents.Cast(Of InDesign.Document)().Single(Function(document) document.FullName = jonah)
            Dim styles = made.ParagraphStyles
            Assert.That({CDbl(CType(styles("s1"), InDesign.ParagraphStyle).PointSize), CDbl(CType(styles("default"), InDesign.ParagraphStyle).PointSize), CDbl(CType(styles("default"), InDesign.ParagraphStyle).Leading)}, [Is].EqualTo({14.0, 9.0, 10.0}), saved)
            If Not saved.EndsWith(".isty") Then Assert.That(CType(made.ObjectStyles("Boxed"), InDesign.ObjectStyle).StrokeWeight, [Is].EqualTo(2.0))
        Next

        ' The bundle made again from the first job, its s1 changed again: the second job, set to it again, is asked
        ' (chosen afresh) before the bundle's files overwrite its own.
        InDesignApp().ActiveDocument = InDesignApp().Documents.Cast(Of InDesign.Document)().Single(Function(document) document.FullName = JobFile("32JON.indd"))
        CType(InDesignApp().ActiveDocument.ParagraphStyles("s1"), InDesign.ParagraphStyle).PointSize = 16
        WithJobSpecifications(
            Sub(form)
                Find(Of ComboBox)(form, "ppTypesettingJob").SelectedItem = "NT"
                UI.MoreDialogResults("yo", New List(Of String) From {"style changes found", "Successfully created template"})
                MessageOf(Sub() OnForm(Of FrmCreateTemplate)(Sub() MenuItem(Find(Of MenuStrip)(form, "MenuStrip1").Items, "CreateTemplateFromCurrentConfigurationToolStripMenuItem").PerformClick(),
                    Sub(create)
                        Find(Of TextBox)(create, "TextBoxTemplateName").Text = "NT bundle"
                        Find(Of RadioButton)(create, "RadioButtonTemplateBundle").Checked = True
                        Find(Of Button)(create, "ButtonContinue").PerformClick()
                    End Sub), DialogResult.OK, "already exists")
                Find(Of ComboBox)(form, "ppTypesettingJob").SelectedItem = "OT"
                UI.MoreDialogResults("yn", New List(Of String) From {"modified since the last time you used it", "not again"})
                Find(Of ComboBox)(form, "ppUseSavedStylesheet").SelectedIndex = -1
                Find(Of ComboBox)(form, "ppUseSavedStylesheet").SelectedItem = "NT bundle.tb"
                Assert.That(UI.ExpectedMessages, [Is].Empty)
            End Sub)
    End Sub

    <Test>
    Public Sub NoteFrameEditsAreSaved()
        CreateJobWithDocuments()
        Dim notes = JobFile(Path.Combine("Import", "08RUT_notes.txt"))
        Dim made = File.ReadAllText(notes)
        WithoutDocuments(Sub() ClickMenu("SaveNoteFrameEditsSelectedPageToolStripMenuItem"))
        Assert.That(File.ReadAllText(notes), [Is].EqualTo(made))

        ' Ruth's notes placed on its pages (the toolbar's Place Notes); the user corrects the note
        ' in its frame on the first page, then again.
        Dim ruth = InDesignApp().Documents("08RUT.indd")
        InDesignApp().ActiveDocument = ruth
        main.Controls.Find("ToolStripPlaceNotes", True).OfType(Of ToolStrip)().Single().Items("ToolStripButtonPlaceNotes").PerformClick()
        Dim note = CType(ruth.Pages(1), InDesign.Page).TextFrames.Cast(Of InDesign.TextFrame)().Single(Function(frame) frame.Label = "note1").ParentStory
        For Each edit In {({"town", "city", "SaveNoteFrameEditsSelectedPageToolStripMenuItem"}), ({"city", "village", "SaveNoteFrameEditsAllPagesToolStripMenuItem"})}
            note.Words.Cast(Of InDesign.Word)().First(Function(word) CStr(word.Contents).StartsWith(edit(0))).Contents = edit(1) & "."
            ClickMenu(edit(2))
            Assert.That(File.ReadAllText(notes), Does.StartWith("f0001|").And.Contain("A man of standing in the " & edit(1) & "."))
        Next

        ' All pages, going on to the books after Ruth: the last book's document is open at the end.
        ClickMenu("SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem")
        Assert.That(InDesignApp().ActiveDocument.Name, [Is].EqualTo("57PHM.indd"))
    End Sub

    <Test>
    Public Sub ADebugBackupRestoresTheJob()
        CreateJobWithDocuments()
        ' The backup goes into a folder that exists; its documents: Ruth (the program's test mode
        ' takes it as the answer), without all the illustrations.
        Dim zip As String = Nothing
        UI.InputBoxResponse = JobFile("08RUT.indd")
        UI.MoreDialogResults("ono", New List(Of String) From {"in a folder that exists", "backup illustrations", "The backup"})
        OnForm(Of PAForms.BackupJobForm)(Sub() ClickMenu("BackupJobToolStripMenuItem"),
            Sub(form)
                Dim file = form.Controls(0).Controls.OfType(Of TextBox)().Single()
                zip = file.Text
                file.Text = Path.Combine(projectsFolder, "missing", "NT.zip")
                form.AcceptButton.PerformClick()
                file.Text = zip
                form.Controls(0).Controls.OfType(Of Button)().Single().PerformClick()
                form.AcceptButton.PerformClick()
            End Sub)

        ' File › Restore Job: a zip that is no job's backup is refused; the backup brings the job
        ' back (the user closed InDesign and lost the job) and opens its book.
        PAGlobal.IDApp = Nothing
        Directory.Delete(JobFile(""), True)
        Dim other = Path.Combine(Path.GetDirectoryName(zip), "other.zip")
        Using otherZip As New Ionic.Zip.ZipFile()
            otherZip.AddEntry("notes.txt", "")
            otherZip.Save(other)
        End Using
        ' The file dialog opens in the folder of the last restore.
        PAGlobal.AppSettings.SaveSetting("General", "lastRestoreFolder", Path.GetDirectoryName(zip))
        UI.MoreDialogResults("oy", New List(Of String) From {"A job specs file could not be found", "previous to Publishing Assistant 7"})
        ChooseFile(Sub() ClickMenu("RestoreJobSafeToolStripMenuItem"), Path.GetFileName(other))
        ChooseFile(Sub() ClickMenu("RestoreJobSafeToolStripMenuItem"), Path.GetFileName(zip))
        Assert.That({"JobSpecs.ini", "NT.indb", "08RUT.indd", Path.Combine("Import", "08RUT.txt")}.Where(Function(name) Not File.Exists(JobFile(name))), [Is].Empty)
        Assert.That(InDesignApp().ActiveBook.FullName, [Is].EqualTo(JobFile("NT.indb")))

        ' Help › Advanced › Restore Debug Backup (the program's test mode takes the zip as the
        ' answer): a file lost again comes back once the user agrees to restore an older backup.
        File.Delete(JobFile(Path.Combine("Import", "08RUT.txt")))
        UI.InputBoxResponses = {zip, zip}
        UI.MoreDialogResults("ny", New List(Of String) From {"previous to Publishing Assistant 7", "previous to Publishing Assistant 7"})
        ClickMenu("RestoreJobToolStripMenuItem")
        Assert.That(JobFile(Path.Combine("Import", "08RUT.txt")), Does.Not.Exist)
        ClickMenu("RestoreJobToolStripMenuItem")
        Assert.That(JobFile(Path.Combine("Import", "08RUT.txt")), Does.Exist)
    End Sub

    <Test>
    Public Sub AnOlderJobIsImported()
        CreateJobWithDocuments()
        ' Two jobs of version 5 (their specifications in JobSpecs5.ini), copies of job NT: Old, and
        ' Broken, which does not name its InDesign version.
        For Each name In {"Old", "Broken"}
            Dim folder = Path.Combine(projectsFolder, "SMP", "InDesign", name)
            CopyFolder(JobFile(""), folder)
            File.Move(Path.Combine(folder, "NT.indb"), Path.Combine(folder, name & ".indb"))
            Dim specs = File.ReadAllText(Path.Combine(folder, "JobSpecs.ini")).Replace("ppPADataVersion=" & PAGlobal.AppDataVersion, "ppPADataVersion=5.3.0")
            File.WriteAllText(Path.Combine(folder, "JobSpecs5.ini"), If(name = "Broken", specs.Replace("ppIDVersion=", "ppOldIDVersion="), specs))
            File.Delete(Path.Combine(folder, "JobSpecs.ini"))
        Next

        UI.MoreDialogResults("ooo", New List(Of String) From {"""Broken"" is not a valid job because it doesn't have an InDesign version", "Please close InDesign", "Migration Successful"})
        OnForm(Of FrmMigrateJob)(Sub() ClickMenu("ImportPA5xJobToolStripMenuItem"),
            Sub(form)
                Dim projects = Find(Of ComboBox)(form, "ProjectComboBox")
                projects.SelectedIndex = projects.Items.Cast(Of Object)().ToList().FindIndex(Function(item) item.ToString().StartsWith("SMP", StringComparison.Ordinal))
                Dim jobs = Find(Of ComboBox)(form, "OldJobComboBox")
                For Each name In {"Broken", "Old"}
                    jobs.SelectedIndex = jobs.Items.Cast(Of Object)().ToList().FindIndex(Function(item) item.ToString() = name)
                Next
                Assert.That(Find(Of TextBox)(form, "NewJobTextBox").Text, [Is].EqualTo("Old_PA7"))
                Find(Of Button)(form, "MigrateButton").PerformClick()
            End Sub)
        Dim imported = PathUtilities.GetJobDirectory(ScrTextCollection.Get("SMP"), "Old_PA7")
        Assert.That(Path.Combine(imported, "Old_PA7.indb"), Does.Exist)
        Assert.That(New JobSpecs("Old_PA7", ScrTextCollection.Get("SMP")).GetValue("ppJobName"), [Is].EqualTo("Old_PA7"))
    End Sub

    <Test>
    Public Sub GoToChapterVerseAndRefresh()
        CreateJobWithDocuments()
        ' From Jonah's second page, a chapter the book does not have is not found; chapter 2 verse 1
        ' brings its first page, where the verse is (its pages numbered on from Ruth's two in the book).
        InDesignApp().ActiveDocument = InDesignApp().Documents("32JON.indd")
        IDUtilities.MySetActivePage(InDesignApp().ActiveDocument.Pages(2))
        For Each reference In {({"9", "4"}), ({"2", "3"})}
            OnForm(Of FrmChapterVerse)(Sub() ClickMenu("ChapterVerseToolStripMenuItem"),
                Sub(form)
                    Find(Of TextBox)(form, "TextBoxChapter").Text = reference(0)
                    Find(Of TextBox)(form, "TextBoxVerse").Text = "1"
                    Find(Of Button)(form, "ButtonGoTo").PerformClick()
                End Sub)
            Assert.That(CType(InDesignApp().ActiveWindow, InDesign.LayoutWindow).ActivePage.Name, [Is].EqualTo(reference(1)))
        Next

        ' The document the user brought to the front in InDesign becomes the program's.
        InDesignApp().ActiveDocument = InDesignApp().Documents("08RUT.indd")
        ClickMenu("RefreshToolStripMenuItem")
        Assert.That(Common.G_ActiveClsDoc.Fullname, [Is].EqualTo(JobFile("08RUT.indd")))
    End Sub

    <Test>
    Public Sub APictureIsReportedAndAdjusted()
        CreateJobWithDocuments()
        WithoutDocuments(Sub() Assert.That(MessageOf(Sub() ClickMenu("CreateFigureReportToolStripMenuItem")), Does.Contain("You must have a document open")))
        ' A picture the user placed on Jonah's first page (it is no figure of the project's text), reported after Ruth's figure.
        Dim jonah = InDesignApp().Documents("32JON.indd")
        Dim picture = CType(jonah.Pages(1), InDesign.Page).Rectangles.Add()
        picture.GeometricBounds = {20.0, 20.0, 60.0, 80.0}
        File.WriteAllBytes(JobFile("fish.jpg"), {0})
        picture.Place(JobFile("fish.jpg"))
        InDesignApp().ActiveDocument = jonah
        ClickMenu("CreateFigureReportToolStripMenuItem")
        Assert.That(File.ReadAllLines(JobFile("FigureReport1.csv"))(2), [Is].EqualTo("""32JON.indd"","""",""fish.jpg"","""","""",""Not in Paratext"","""","""",""3"",""30"""))

        ' Selected and halved (half its width and height); then a size that is no percentage is refused.
        picture = CType(InDesignApp().Documents("32JON.indd").Pages(1), InDesign.Page).Rectangles.Cast(Of InDesign.Rectangle)().Single()
        picture.Select()
        ClickMenu("AdjustPicturesToolStripMenuItem")
        Dim adjust = Common.G_FrmFigGrp
        Dim waited = 0
        Do Until Find(Of Button)(adjust, "ButtonAdjustPic").Enabled OrElse waited > 100
            Application.DoEvents()
            Threading.Thread.Sleep(50)
            waited += 1
        Loop
        Find(Of CheckBox)(adjust, "CheckBoxImageSize").Checked = True
        Find(Of RadioButton)(adjust, "RadioButtonPercentage").Checked = True
        UI.MoreDialogResults("o", New List(Of String) From {"""half"" is not a valid percentage"})
        For Each size In {"50", "half"}
            Find(Of ComboBox)(adjust, "ComboBoxWidth").Text = size
            Find(Of ComboBox)(adjust, "ComboBoxHeight").Text = size
            Find(Of Button)(adjust, "ButtonAdjustPic").PerformClick()
        Next
        ' Then Ruth's illustration is placed on her first page and its group selected: the form now adjusts the group
        ' (its caption too), not the picture.
        Dim ruth = CType(InDesignApp().Open(JobFile("08RUT.indd")), InDesign.Document)
        CType(ruth.Pages(1), InDesign.Page).Select()
        ClickToolbarButton("ToolStripButtonImportPic")
        CType(ruth.Pages(1), InDesign.Page).Groups.Cast(Of InDesign.Group)().Single().Select()
        waited = 0
        Do Until Find(Of CheckBox)(adjust, "CheckBoxCaption").Enabled OrElse waited > 100
            Application.DoEvents()
            Threading.Thread.Sleep(50)
            waited += 1
        Loop
        Assert.That(Find(Of CheckBox)(adjust, "CheckBoxCaption").Enabled, [Is].True)
        adjust.Close()
        Assert.That(UI.ExpectedMessages, [Is].Empty)
        Assert.That(picture.GeometricBounds, [Is].EqualTo({20.0, 20.0, 40.0, 50.0}))
    End Sub

    <Test>
    Public Sub APrintOnDemandBundleIsPrepared()
        CreateJobWithDocuments()
        ' Without its PDFs and cover image it is refused; with them the job's documents, the files
        ' and a backup of the job are gathered in the job's folder.
        Dim files = {"inside.pdf", "cover.pdf", "cover.jpg"}.Select(AddressOf JobFile).ToArray()
        UI.MoreDialogResults("oo", New List(Of String) From {"Please choose the inside and cover PDF files and the cover image", "The print-on-demand submission is prepared"})
        OnForm(Of PAForms.SubmitPODJobForm)(Sub() ClickMenu("PrepareAndSubmitPODBundleToolStripMenuItem"),
            Sub(form)
                form.AcceptButton.PerformClick()
                Dim boxes = form.Controls(0).Controls.Cast(Of Control)().SelectMany(Function(c) If(TypeOf c Is TextBox, {c}, c.Controls.Cast(Of Control)())).OfType(Of TextBox)().ToList()
                For i = 0 To 2
                    File.WriteAllText(files(i), files(i))
                    boxes(i + 1).Text = files(i)
                Next
                form.AcceptButton.PerformClick()
            End Sub)
        Assert.That(UI.ExpectedMessages, [Is].Empty)
        Assert.That(Directory.GetFiles(JobFile("POD_NT")).Select(AddressOf Path.GetFileName),
                    [Is].SupersetOf({"08RUT.indd", "32JON.indd", "57PHM.indd", "inside.pdf", "cover.pdf", "cover.jpg", "NT_Backup.zip", "PODSpecs.xml"}))
    End Sub

    <Test>
    Public Sub JobSettingsAreSavedAndReadBackAndTheLibraryManagerIsForCustomLayouts()
        CreateJobWithDocuments()
        ' The adjustment limits must cover the specifications' spacing (word 90-125 %, letter -5-5 %,
        ' glyph 97-103 %): a maximum word spacing of 120 % is refused, 130 % is saved.
        OnForm(Of Form)(Sub() ClickMenu("JobSettingsandAdjustmentOverridesToolStripMenuItem"),
            Sub(settings)
                Find(Of TextBox)(settings, "txtMinIC").Text = "-5"
                Find(Of TextBox)(settings, "txtMaxIC").Text = "5"
                Find(Of TextBox)(settings, "txtMinGS").Text = "97"
                Find(Of TextBox)(settings, "txtMaxGS").Text = "103"
                Find(Of TextBox)(settings, "txtMaxIW").Text = "120"
                Assert.That(MessageOf(Sub() Find(Of Button)(settings, "cmdOK").PerformClick()), Does.Contain("cannot be less than the maximum word spacing"))
                Find(Of TextBox)(settings, "txtMaxIW").Text = "130"
                Find(Of Button)(settings, "cmdOK").PerformClick()
            End Sub, Function(form) form.Name = "FrmJobSettings")
        OnForm(Of Form)(Sub() ClickMenu("JobSettingsandAdjustmentOverridesToolStripMenuItem"),
            Sub(settings) Assert.That(Find(Of TextBox)(settings, "txtMaxIW").Text, [Is].EqualTo("130 %")), Function(form) form.Name = "FrmJobSettings")

        ' Job NT is no custom layout (study Bible) job.
        Assert.That(MessageOf(Sub() ClickMenu("LibraryManagerToolStripMenuItem")), Does.Contain("Function available for Custom Layout jobs only"))
    End Sub

    <Test>
    Public Sub AProblemIsReportedWithTheDocumentsChosen()
        CreateJobWithDocuments()
        ' The service is not reachable here, so the report goes to the user's desktop folder to be sent by hand.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Path.Combine(projectsFolder, "Desktop"))
        Directory.CreateDirectory(Path.Combine(projectsFolder, "Desktop"))
        ' Documents: Jonah (the program's test mode takes it as the answer), not all the pictures;
        ' files: the job's specifications, chosen in the job's folder.
        UI.InputBoxResponse = JobFile("32JON.indd")
        UI.MoreDialogResults("n", New List(Of String) From {"backup pictures"})
        OnForm(Of FrmReportProblem)(Sub() ClickMenu("ReportAProblemToolStripMenuItem"),
            Sub(form)
                Find(Of TextBox)(form, "txtEmail").Text = "user@example.org"
                Assert.That(MessageOf(Sub() Find(Of Button)(form, "cmdSend").PerformClick()), Does.Contain("Please enter a description"))
                Find(Of Button)(form, "ButtonDocuments").PerformClick()
                OnForm(Of FrmFileListExplorer)(Sub() Find(Of Button)(form, "ButtonFiles").PerformClick(),
                    Sub(files)
                        ChooseFile(Sub() Find(Of Button)(files, "ButtonAddFiles").PerformClick(), "JobSpecs.ini")
                        Find(Of Button)(files, "OK_Button").PerformClick()
                    End Sub)
                ' A file added and then cancelled is not included.
                OnForm(Of FrmFileListExplorer)(Sub() Find(Of Button)(form, "ButtonFiles").PerformClick(),
                    Sub(files)
                        ChooseFile(Sub() Find(Of Button)(files, "ButtonAddFiles").PerformClick(), "32JON.indd")
                        Find(Of Button)(files, "Cancel_Button").PerformClick()
                    End Sub)
                Assert.That(Find(Of Label)(form, "LabelFilesList").Text, Does.StartWith("1 files"))
                Find(Of TextBox)(form, "txtDescription").Text = "The verses are too small."
                ' Jonah, laid out and not saved, makes the report larger than 100 KB: not uploaded, it is
                ' left on the desktop to be sent by hand.
                Dim upload As String = Nothing
                Assert.That(MessageOf(Sub() upload = MessageOf(Sub() Find(Of Button)(form, "cmdSend").PerformClick(), DialogResult.No), part:="on your Desktop"), Does.Contain("on your Desktop"))
                Assert.That(upload, Does.Contain("Is it OK to automatically upload"))
            End Sub)
        ' Then a new job VB2 (no documents yet); with Ruth of NT active and no documents chosen, the backup
        ' takes NT's folder (the boxes in turn: go on without documents, no upload, the report on the desktop).
        WithJobSpecifications(
            Sub(form)
                UI.InputBoxResponse = "VB2"
                UI.MoreDialogResults("yn", New List(Of String) From {"use existing settings", "is POD"})
                Find(Of Button)(form, "ButtonCreate_New_Job").PerformClick()
            End Sub)
        InDesignApp().ActiveDocument = InDesignApp().Documents("08RUT.indd")
        OnForm(Of FrmReportProblem)(Sub() ClickMenu("ReportAProblemToolStripMenuItem"),
            Sub(form)
                Find(Of TextBox)(form, "txtEmail").Text = "user@example.org"
                Find(Of TextBox)(form, "txtDescription").Text = "Ruth's verses are too small."
                MessageOf(Sub() MessageOf(Sub() MessageOf(Sub() Find(Of Button)(form, "cmdSend").PerformClick()), DialogResult.No), DialogResult.Yes)
            End Sub)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Nothing)
        Assert.That({"PA6.1 Problem Report-0.p8pr", "PA6.1 Problem Report-1.p8pr"}.Select(Function(name) Path.Combine(projectsFolder, "Desktop", name)), Has.All.Exist)
        Using zip = Ionic.Zip.ZipFile.Read(Path.Combine(projectsFolder, "SMP", "InDesign", "NT_Debug_Backup1.zip"))
            Assert.That(zip.EntryFileNames, [Is].SupersetOf({"JobSpecs.ini", "32JON.indd", "Import/32JON.txt", "Import/32JON.ini"}.Select(Function(name) "My Paratext 8 Projects/SMP/InDesign/NT/" & name)))
        End Using
    End Sub

    <Test>
    Public Sub AdvancedItemsChangeTheDocuments()
        CreateJobWithDocuments()
        ' Reset Illustration Tags: a picture's frame the user marked as checked ("ok") is unmarked.
        Dim jonah = InDesignApp().Documents("32JON.indd")
        InDesignApp().ActiveDocument = jonah
        Dim picture = CType(jonah.Pages(1), InDesign.Page).Rectangles.Add()
        picture.Label = "ok"
        ClickMenu("ResetIllustrationTagsToolStripMenuItem")
        Assert.That(picture.Label, [Is].Empty)

        ' Edit Document Metadata, once its warning is accepted: Jonah's data version made a 5.x
        ' document's (Jonah chosen: the program's test mode takes it as the answer); a further edit,
        ' discarded by Close and No, is asked about once.
        MessageOf(Sub() ClickMenu("EditDocumentMetadataToolStripMenuItem"))
        UI.InputBoxResponse = jonah.FullName
        UI.MoreDialogResults("n", New List(Of String) From {"backup pictures"})
        OnForm(Of FrmEditDocMetadata)(Sub() MessageOf(Sub() ClickMenu("EditDocumentMetadataToolStripMenuItem"), DialogResult.OK),
            Sub(form)
                Find(Of ComboBox)(form, "propertyComboBox").SelectedItem = "mtPADataVersion"
                Find(Of Button)(form, "selectDocumentsButton").PerformClick()
                Dim table = CType(form.Controls.Find("MainTableLayoutPanel", True)(0).Controls.OfType(Of DataGridView)().Single().DataSource, DataTable)
                table.Rows(0)(3) = "5.1.0.0"
                Find(Of Button)(form, "saveButton").PerformClick()
                table.Rows(0)(3) = "6.0.0.0"
                MessageOf(Sub() Find(Of Button)(form, "ButtonOK").PerformClick(), DialogResult.No)
            End Sub)
        Assert.That(DocumentMetadata.Metadata(InDesignApp().Documents("32JON.indd"))(MtData.mtPADataVersion), [Is].EqualTo("5.1.0.0"))

        ' Revert to pre-PA 5.0: Jonah (a 5.x document) and its settings are replaced by the copies
        ' kept when they were upgraded, from Ruth (the feature needs a document open).
        WithoutDocuments(Sub() Assert.That(MessageOf(Sub() ClickMenu("RevertJobToPrePA5StateToolStripMenuItem")), Does.Contain("You must have a document open")))
        File.Copy(JobFile("32JON.indd"), JobFile("32JON.indd.bak"))
        File.Copy(JobFile(Path.Combine("Import", "32JON.ini")), JobFile(Path.Combine("Import", "32JON.ini.bak")))
        InDesignApp().ActiveDocument = InDesignApp().Documents("08RUT.indd")
        OnForm(Of FrmRevertPA5Docs)(Sub() MessageOf(Sub() ClickMenu("RevertJobToPrePA5StateToolStripMenuItem")),
            Sub(form)
                Find(Of Button)(form, "ButtonSelectAll").PerformClick()
                Assert.That(MessageOf(Sub() Find(Of Button)(form, "ButtonOK").PerformClick()), Does.Contain("Finished reverting 1 documents"))
            End Sub, Function(form) Find(Of CheckedListBox)(form, "CheckedListBoxDocuments").Items.Count > 0)
        Assert.That({"32JON.indd.PA5sav", Path.Combine("Import", "32JON.ini.PA5sav")}.Select(AddressOf JobFile), Has.All.Exist)
        Assert.That(JobFile("32JON.indd.bak"), Does.Not.Exist)

        ' Produce Augmented Reality JSON reads the program's own (PA 7) jobs: a VB job's document is
        ' refused as an older version's, to be migrated.
        UI.MoreDialogResults("o", New List(Of String) From {"is a Publishing Assistant 6.x document. You should migrate it"})
        ClickMenu("ProduceAugmentedRealityJSONToolStripMenuItem")
        Assert.That(UI.ExpectedMessages, [Is].Empty)
    End Sub

    ''' <summary>The user chooses the file of that name, in the folder where the file dialog that the action opens starts.</summary>
    Private Sub ChooseFile(open As Action, name As String)
        OnForm(Of Form)(open,
            Sub(dialog)
                Dim fileDialog = dialog.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
                Dim part = Function(field As String) GetType(FileDialog).GetField(field, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fileDialog)
                CType(part("fileNameComboBox"), ComboBox).Text = name
                CType(part("openSaveButton"), Button).PerformClick()
            End Sub, Function(form) form.GetType().Name = "DialogForm")
    End Sub
End Class
