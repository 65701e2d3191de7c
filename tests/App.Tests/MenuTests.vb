Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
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
        CreateJobWithDocuments()
        WithoutDocuments(Sub() Assert.That(MessageOf(Sub() ClickMenu("ExportStylesToCurrentStylesheetToolStripMenuItem")), Does.Contain("You must have a document open")))

        ' A style changed in the layout is written as it differs from the job's stylesheet.
        InDesignApp().ActiveDocument = InDesignApp().Documents("32JON.indd")
        CType(InDesignApp().ActiveDocument.ParagraphStyles("s1"), InDesign.ParagraphStyle).PointSize = 14
        Assert.That(MessageOf(Sub() ClickMenu("ExportStylesToCurrentStylesheetToolStripMenuItem")), Does.Contain("Finished exporting stylesheet"))
        Assert.That(File.ReadAllText(JobFile("current.txt")), Does.Contain("[DefineParaStyle:s1]" & vbCrLf & vbTab & "cSize:" & vbTab & "current=14" & vbTab))

        ' The books go into a new project of the given name (the program's test mode takes it for
        ' both its names), as they were before they were laid out.
        UI.InputBoxResponses = {"SMP2", "SMP2"}
        UI.MoreDialogResults("o", New List(Of String) From {"have been exported to the ""SMP2"" project"})
        ClickMenu("ExportToUSFMToolStripMenuItem")
        For Each book In {"08RUTSMP.SFM", "32JONSMP.SFM", "58PHMSMP.SFM"}
            Assert.That(File.ReadAllText(Path.Combine(projectsFolder, "SMP2", book)).TrimEnd(), [Is].EqualTo(File.ReadAllText(Path.Combine(projectsFolder, "SMP", book)).TrimEnd()), book)
        Next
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
        UI.MoreDialogResults("oy", New List(Of String) From {"A job specs file could not be found", "previous to Publishing Assistant 7"})
        ChooseFile(Sub() ClickMenu("RestoreJobSafeToolStripMenuItem"), other)
        ChooseFile(Sub() ClickMenu("RestoreJobSafeToolStripMenuItem"), zip)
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
        ' brings its first page, where the verse is.
        InDesignApp().ActiveDocument = InDesignApp().Documents("32JON.indd")
        IDUtilities.MySetActivePage(InDesignApp().ActiveDocument.Pages(2))
        For Each reference In {({"9", "2"}), ({"2", "1"})}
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

    ''' <summary>The user chooses the file in the file dialog that the action opens (in the folder of the last restore, which is the file's).</summary>
    Private Sub ChooseFile(open As Action, file As String)
        PAGlobal.AppSettings.SaveSetting("General", "lastRestoreFolder", Path.GetDirectoryName(file))
        OnForm(Of Form)(open,
            Sub(dialog)
                Dim fileDialog = dialog.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
                Dim part = Function(name As String) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fileDialog)
                CType(part("fileNameComboBox"), ComboBox).Text = Path.GetFileName(file)
                CType(part("openSaveButton"), Button).PerformClick()
            End Sub, Function(form) form.GetType().Name = "DialogForm")
    End Sub

    ''' <summary>The steps run with no document open in InDesign (the job's book stays open); then the documents open again.</summary>
    Private Shared Sub WithoutDocuments(steps As Action)
        Dim documents As New List(Of String)
        Do While InDesignApp().Documents.Count > 0
            documents.Insert(0, InDesignApp().Documents(1).FullName)
            InDesignApp().Documents(1).Close(InDesign.idSaveOptions.idYes)
        Loop
        steps()
        documents.ForEach(Sub(document) InDesignApp().Open(document))
    End Sub

    ''' <summary>The text of the message box (the program's MsgBox) that the action shows, which the user then closes.</summary>
    Private Function MessageOf(open As Action) As String
        Dim text As String = Nothing
        OnForm(Of Form)(open, Sub(box) text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)),
                        Function(form) form.GetType().Name = "MessageBoxForm")
        Return text
    End Function
End Class
