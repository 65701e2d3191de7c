Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Paratext.Data
Imports Paratext.Data.ProblemReporter
Imports Paratext.Data.Users
Imports PublishingAssistant
Imports PublishingAssistant.Utilities

''' <summary>
''' The job specifications form as the program opens it: from the main form's File menu, behind
''' the registration check, in the program's own test mode; and the jobs run from it and the main
''' form on a job of the sample project.
''' </summary>
<TestFixture>
Public Class JobSpecificationsTests
    Inherits ProgramFixture

    <Test>
    Public Sub NewJobIsCreatedSavedAndOpenedAgain()
        WithJobSpecifications(
            Sub(form)
                SelectProject(form)
                ' The user names the job, keeps the settings shown (a page width of their own) and
                ' does not print on demand.
                Find(Of TextBox)(form, "ppPageWidth").Text = "148 mm"
                UI.InputBoxResponse = "Ruth"
                UI.MoreDialogResults("yn", New List(Of String) From {"use existing settings", "is POD"})
                Find(Of Button)(form, "ButtonCreate_New_Job").PerformClick()

                Dim project As ScrText = ScrTextCollection.Get("SMP")
                Dim specsPath As String = Path.Combine(project.Directory, "InDesign", "Ruth", "JobSpecs.ini")
                Assert.That(New JobSpecs("Ruth", project, False, specsPath).GetValue("ppPageWidth"), [Is].EqualTo("148 mm"))

                ' A name that differs only in case names the same job (the same folder on Windows): it is refused.
                UI.InputBoxResponse = "RUTH"
                UI.MoreDialogResults("yn", New List(Of String) From {"use existing settings", "is POD"})
                Assert.That(MessageOf(Sub() Find(Of Button)(form, "ButtonCreate_New_Job").PerformClick()), Does.Contain("A job with this name already exists."))
                Assert.That(Directory.Exists(Path.Combine(project.Directory, "InDesign", "RUTH")), [Is].False)

                ' A second new job in the same form is opened: the values changed for it (not saved in the first job) are saved in it.
                Find(Of TextBox)(form, "ppPageWidth").Text = "150 mm"
                UI.InputBoxResponse = "Jonah"
                UI.MoreDialogResults("ynn", New List(Of String) From {"use existing settings", "is POD", "save your Job Specification changes"})
                Find(Of Button)(form, "ButtonCreate_New_Job").PerformClick()
                Assert.That(New JobSpecs("Jonah", project, False, specsPath.Replace("Ruth", "Jonah")).GetValue("ppPageWidth"), [Is].EqualTo("150 mm"))
                Assert.That(New JobSpecs("Ruth", project, False, specsPath).GetValue("ppPageWidth"), [Is].EqualTo("148 mm"))
            End Sub)

        ' The next time, the form opens the job last saved, with its specifications.
        WithJobSpecifications(
            Sub(form)
                Assert.That(Find(Of ComboBox)(form, "ppTypesettingJob").Text, [Is].EqualTo("Jonah"))
                Assert.That(Find(Of TextBox)(form, "ppPageWidth").Text, [Is].EqualTo("150 mm"))
            End Sub)
    End Sub

    <Test>
    Public Sub BadMeasurementIsRefusedAndAGoodOneGetsTheDefaultUnitOfItsField()
        WithJobSpecifications(
            Sub(form)
                Dim marginTop = Find(Of TextBox)(form, "ppMarginTop")
                marginTop.Text = "12 furlongs"
                Raise(marginTop, "OnLeave")
                Assert.That(ErrorShown(form, marginTop), Does.Contain("Invalid Measurement"))
                Assert.That(marginTop.Text, [Is].EqualTo("12 furlongs"))

                Dim fontSize = Find(Of TextBox)(form, "ppFontSize")
                marginTop.Text = "15"
                fontSize.Text = "10.5"
                Raise(marginTop, "OnLeave")
                Assert.That(ErrorShown(form, marginTop), [Is].Empty)
                Assert.That(marginTop.Text, [Is].EqualTo("15 mm"))
                Assert.That(fontSize.Text, [Is].EqualTo("10.5 pt"))

                ' On a print-on-demand job with a header, and then a footer too, a bad space between header and body
                ' (or footer and body) is marked when the job is saved.
                CreateJob(form, "NT")
                Find(Of TextBox)(form, "ppPageWidth").Text = "148 mm"
                Find(Of TextBox)(form, "ppPageHeight").Text = "210 mm"
                Find(Of ComboBox)(form, "ppPOD").Text = "Yes"
                Dim spaceBelow = Find(Of TextBox)(form, "ppRunningHeaderSpaceBelow")
                spaceBelow.Text = "12 furlongs"
                For Each footer In {"", "ppFooterCenter"}
                    If footer <> "" Then Find(Of ComboBox)(form, footer).SelectedIndex = Find(Of ComboBox)(form, "ppHeaderOutsideLP").SelectedIndex
                    UI.MoreDialogResults("yn", New List(Of String) From {"no hyphenation", "not again"})
                    ErrorReporter.Default = New FailingReporter()
                    Try
                        MenuItem(form.Controls.OfType(Of MenuStrip)().Single().Items, "SaveToolStripMenuItem").PerformClick()
                    Finally
                        ErrorReporter.Default = New ErrorReporter()
                    End Try
                    Assert.That(ErrorShown(form, spaceBelow), Does.Contain("Invalid Measurement"), footer)
                Next
            End Sub)
    End Sub

    <Test>
    Public Sub HelpLabelShowsTheHelpOfItsSetting()
        WithJobSpecifications(
            Sub(form)
                UI.MoreDialogResults("o", New List(Of String) From {"usable vertical space"})
                Raise(Find(Of LinkLabel)(form, "LinkLabelASHBodyFrameHeight"), "OnClick")

                Assert.That(UI.DisplayedMessage, Does.Contain("Amount of usable vertical space in the text column on the page."))
            End Sub)
    End Sub

    <Test>
    Public Sub AlignmentSettingsHelperOpensWithTheLineSpacingCleared()
        WithJobSpecifications(
            Sub(form)
                ' With no line spacing no lines are counted; the helper opens all the same.
                Find(Of TextBox)(form, "ppSpacingInterline").Text = ""
                Find(Of TabControl)(form, "TabControlSpecs").SelectedTab = Find(Of TabPage)(form, "TabPageAlignmentHelper")
                Find(Of TabControl)(form, "TabControlAlignmentTools").SelectedTab = Find(Of TabPage)(form, "TabPageAlignmentSettingsHelper")
                Assert.That(Find(Of TextBox)(form, "TextBoxASHCurrentLineCount").Text, [Is].Empty)
            End Sub)
    End Sub

    <Test>
    Public Sub CreateDocumentsPlacesEachBooksTextInItsDocumentOfTheJobsBook()
        CreateJobWithDocuments()

        Dim app = InDesignApp()
        Assert.That(app.Books(1).FullName, [Is].EqualTo(JobFile("NT.indb")))
        Assert.That(app.Books(1).BookContents.Count, [Is].EqualTo(3))
        For Each book In {({"08RUT", "Naomi"}), ({"32JON", "Nineveh"}), ({"57PHM", "Timothy"})}
            Dim body = BodyStory(app.Documents(book(0) & ".indd"), book(0))
            Assert.That(body.Contents.ToString(), Does.Contain(book(1)), book(0))
            Assert.That(body.Overflows, [Is].False, book(0))
        Next
        ' Philemon, of one chapter, shows no chapter number: the form's first choice hides it.
        Assert.That(BodyStory(app.Documents("57PHM.indd"), "57PHM").Contents.ToString(), Does.Match("^1\s+From Paul"))
        ' The body text has the job's 9 pt on 10 pt (the default style's and so the styles based on it), its lines a leading apart.
        Dim ruth = app.Documents("08RUT.indd")
        Dim style = CType(ruth.ParagraphStyles("default"), InDesign.ParagraphStyle)
        Assert.That({CDbl(style.PointSize), CDbl(style.Leading)}, [Is].EqualTo({9.0, 10.0}))
        Dim baselines = CType(BodyStory(ruth, "08RUT").Paragraphs(3), InDesign.Paragraph).Lines.Cast(Of InDesign.Line)().Select(Function(l) l.Baseline).ToList()
        Assert.That(baselines.Zip(baselines.Skip(1), Function(above, below) below - above), [Is].Not.Empty.And.All.EqualTo(10).Within(0.001))
    End Sub

    <Test>
    Public Sub CreateDocumentsStartsTheChapterWithItsInlineLabelAndNumber()
        ' A new job takes the newer renderings: the label, a space and the number, then the chapter's text.
        CreateJobWithDocuments({"RUT", "JON"}, Sub(form)
                                                   Find(Of ComboBox)(form, "ppChapterNumber").SelectedItem = "Inline"
                                                   Find(Of TextBox)(form, "ppChapterString").Text = "Chapter"
                                               End Sub)
        For Each book In {"08RUT", "32JON"}
            Dim paragraphs = BodyStory(InDesignApp().Documents(book & ".indd"), book).Paragraphs.Cast(Of InDesign.Paragraph)().Select(Function(p) p.Contents.ToString())
            Assert.That(paragraphs, Has.Some.Match("^Chapter 1 \S").And.Some.Match("^Chapter 2 \S"), book)
        Next
    End Sub

    <Test>
    Public Sub OpenJobOpensTheJobsBook()
        CreateJobWithDocuments()
        ' InDesign is started again, without the job's book open.
        PAGlobal.IDApp = Nothing

        OnForm(Of FrmOpenJob)(
            Sub() ClickMenu("OpenJobToolStripMenuItem"),
            Sub(openForm)
                Dim projects = Find(Of ComboBox)(openForm, "ProjectComboBox")
                projects.SelectedIndex = projects.Items.Cast(Of Object)().ToList().FindIndex(Function(item) item.ToString().StartsWith("SMP", StringComparison.Ordinal))
                Find(Of ComboBox)(openForm, "JobComboBox").SelectedItem = "NT"
                Find(Of Button)(openForm, "OpenButton").PerformClick()
                Assert.That(openForm.DialogResult, [Is].EqualTo(DialogResult.OK))
            End Sub)

        Assert.That(InDesignApp().Books.Cast(Of InDesign.Book)().Select(Function(b) b.FullName), [Is].EqualTo({JobFile("NT.indb")}))
    End Sub

    <Test>
    Public Sub AppendAddsOneBookToTheOpenDocument()
        CreateJobWithDocuments()
        Dim openDocument = InDesignApp().ActiveDocument

        WithJobSpecifications(
            Sub(form)
                ChooseBooks(form, "RUT")
                UI.MoreDialogResults("ynyo", New List(Of String) From {"no hyphenation", "not again", "do not contain page numbers", "has no defaults"})
                Find(Of Button)(form, "ButtonAppendToOpenDocument").PerformClick()
            End Sub)

        Assert.That(openDocument.Name, [Is].EqualTo("57PHM.indd"))
        Assert.That(openDocument.Stories.Cast(Of InDesign.Story)().Select(Function(s) s.Contents.ToString()), Has.Some.Contains("Elimelech"))
    End Sub

    <Test>
    Public Sub JobSettingsOpenOnTheOpenDocumentAndAreSavedInTheJob()
        CreateJobWithDocuments()

        OnForm(Of Form)(
            Sub() ClickMenu("JobSettingsandAdjustmentOverridesToolStripMenuItem"),
            Sub(settings)
                ' The adjustment limits must cover the specifications' spacing (word 90-125 %,
                ' letter -5-5 %, glyph 97-103 %).
                Find(Of TextBox)(settings, "txtMaxIW").Text = "130"
                Find(Of TextBox)(settings, "txtMinIC").Text = "-5"
                Find(Of TextBox)(settings, "txtMaxIC").Text = "5"
                Find(Of TextBox)(settings, "txtMinGS").Text = "97"
                Find(Of TextBox)(settings, "txtMaxGS").Text = "103"
                Find(Of Button)(settings, "cmdOK").PerformClick()
            End Sub, Function(form) form.Name = "FrmJobSettings")

        Assert.That(New AdjustmentProperties(JobFile("AdjustmentProps.ini")).MaxWordSpacing, [Is].EqualTo(130))
    End Sub

    <Test>
    Public Sub DeleteJobRemovesTheJobFromItsProject()
        WithJobSpecifications(Sub(form) CreateJob(form, "NT"))

        OnForm(Of FrmDeleteJob)(
            Sub() ClickMenu("DeleteJobsToolStripMenuItem"),
            Sub(delete)
                Dim projects = Find(Of ComboBox)(delete, "uiProjectComboBox")
                projects.SelectedItem = projects.Items.Cast(Of Object)().First(Function(item) item.ToString().StartsWith("SMP", StringComparison.Ordinal))
                Find(Of ComboBox)(delete, "uiJobComboBox").SelectedItem = "NT"
                UI.MoreDialogResults("oy", New List(Of String) From {"close InDesign", "delete"})
                Find(Of Button)(delete, "uiOKButton").PerformClick()
            End Sub)

        Assert.That(Directory.Exists(JobFile("")), [Is].False)
    End Sub

    <Test>
    Public Sub StudyBibleJobEditsAndSavesItsCustomPageLayout()
        WithJobSpecifications(
            Sub(form)
                CreateStudyBibleJob(form,
                    Sub(layout)
                        Find(Of CheckBox)(layout, "CheckBoxMirrorPages").Checked = True
                        Find(Of Button)(layout, "cmdOK").PerformClick()
                    End Sub)
            End Sub)

        Assert.That(StudyBible.SBPageDefinition.InitializeFromFile(JobFile("")).MirroredPages, [Is].True)
    End Sub

    ''' <summary>Raises a control's event as the user's action does (OnLeave, OnClick).</summary>
    Private Shared Sub Raise(ctl As Control, onEvent As String)
        GetType(Control).GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>The error the form's error provider shows beside a field.</summary>
    Private Shared Function ErrorShown(form As FrmJobSpecifications, field As Control) As String
        Dim provider = GetType(FrmJobSpecifications).GetProperty("ErrorProvider1", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return DirectCast(provider.GetValue(form), ErrorProvider).GetError(field)
    End Function

End Class
