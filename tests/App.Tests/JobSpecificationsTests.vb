Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Paratext.Data
Imports Paratext.Data.Users
Imports PublishingAssistant
Imports PublishingAssistant.Utilities

''' <summary>
''' The job specifications form as the program opens it: from the main form's File menu, behind
''' the registration check, in the program's own test mode; and the jobs run from it and the main
''' form on a job of the sample project.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class JobSpecificationsTests
    Private projectsFolder As String
    Private main As FrmPublishingAssistant

    <OneTimeSetUp>
    Public Sub StartProgram()
        UI.TestSetup()
        ' In test mode the program leaves the font catalog to the test (no InDesign fonts here).
        FontCatalog.TestInit()
        RegistrationInfo.SetRegistration(New ParatextUser("Test User", "TEST-CODE", licenses:=UserLicenseFlags.PublishingAssistant))
        ' The program opens its log once a run (closed when the application exits).
        PAGlobal.Logger?.Close()
        ' The program's main form is the form's default instance (My.Application makes it the
        ' MainForm), which the program's code reaches by the form's name.
        Dim forms = GetType(FrmPublishingAssistant).Assembly.GetType("My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        main = CType(forms.GetType().GetProperty("FrmPublishingAssistant").GetValue(forms), FrmPublishingAssistant)
        main.Show()
        Application.DoEvents()
    End Sub

    <OneTimeTearDown>
    Public Sub EndProgram()
        main.Dispose()
        RegistrationInfo.SetRegistration(ParatextUser.Unregistered)
    End Sub

    <SetUp>
    Public Sub SetUp()
        ' A new job is written into its project's folder, so the tests work on a copy of the sample,
        ' with the program's default files installed in it as its installer does.
        projectsFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim repo As String = Path.Combine(SampleProjectsFolder(), "..", "..", "..")
        CopyFolder(Path.Combine(SampleProjectsFolder(), "SMP"), Path.Combine(projectsFolder, "SMP"))
        CopyFolder(Path.Combine(repo, "011_PublishingAssistant", "DefaultFiles"), Path.Combine(projectsFolder, "_PA_DefaultFiles", "PublishingAssistant70"))
        CopyFolder(Path.Combine(repo, "011_PublishingAssistant", "StylesAndTemplates"), Path.Combine(projectsFolder, "_PA_StylesAndTemplates", "PublishingAssistant70"))
        ' As the program's start takes it from the host's registry value.
        PAGlobal.SettingsFolder = projectsFolder
        ScrTextCollection.Initialize(projectsFolder, False)
        ' The program takes its projects folder from the collection once a run; the tests change it.
        GetType(PathUtilities).GetField("paratextSettingsDirectoryWithSlash", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        UI.TestSetup()
    End Sub

    <TearDown>
    Public Sub TearDown()
        ' The next test starts InDesign afresh, without this test's documents open.
        PAGlobal.IDApp = Nothing
        Directory.Delete(projectsFolder, True)
    End Sub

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
            End Sub)

        ' The next time, the form opens the job last saved, with its specifications.
        WithJobSpecifications(
            Sub(form)
                Assert.That(Find(Of ComboBox)(form, "ppTypesettingJob").Text, [Is].EqualTo("Ruth"))
                Assert.That(Find(Of TextBox)(form, "ppPageWidth").Text, [Is].EqualTo("148 mm"))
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
                OnForm(Of Paratext.Base.CommonForms.BookChooserForm)(
                    Sub() Find(Of Button)(form, "cmdBooks").PerformClick(),
                    Sub(chooser)
                        Find(Of Paratext.Base.Filters.BookChooserControl)(chooser, "bookChooserCtrl").Setup(ScrTextCollection.Get("SMP").Settings.BooksPresentSet, New SIL.Scripture.BookSet({"RUT"}))
                        Find(Of Button)(chooser, "cmdOK").PerformClick()
                    End Sub)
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
                CreateJob(form, "NT")
                Find(Of ComboBox)(form, "ppStudyBible").Text = "Yes"
                Find(Of TabControl)(form, "TabControlSpecs").SelectedTab = Find(Of TabPage)(form, "TabPageCustomLayout")
                UI.MoreDialogResults("yn", New List(Of String) From {"Would you like to use the Standard Project default page layout", "save"})
                OnForm(Of FrmCustomPageLayout)(
                    Sub() Find(Of Button)(form, "ButtonEditSbLayout").PerformClick(),
                    Sub(layout)
                        Find(Of CheckBox)(layout, "CheckBoxMirrorPages").Checked = True
                        Find(Of Button)(layout, "cmdOK").PerformClick()
                    End Sub)
            End Sub)

        Assert.That(StudyBible.SBPageDefinition.InitializeFromFile(JobFile("")).MirroredPages, [Is].True)
    End Sub

    ''' <summary>The job NT of the sample project with the documents of all its books (Ruth, Jonah, Philemon).</summary>
    Private Sub CreateJobWithDocuments()
        WithJobSpecifications(
            Sub(form)
                CreateJob(form, "NT")
                ' The program sets the hyphenation it recommends. The test font is not one of InDesign's;
                ' at the end the styles that the stylesheet gives no defaults are named.
                UI.MoreDialogResults("ynyoooo", New List(Of String) From {"no hyphenation", "not again", "do not contain page numbers", "problem with the font", "problem with the font", "problem with the font", "has no defaults"})
                Find(Of Button)(form, "ButtonCreateIDDocs").PerformClick()
            End Sub)
    End Sub

    ''' <summary>Selects the sample project and makes a new job of that name through the form's New Job button.</summary>
    Private Shared Sub CreateJob(form As FrmJobSpecifications, jobName As String)
        SelectProject(form)
        UI.InputBoxResponse = jobName
        UI.MoreDialogResults("yn", New List(Of String) From {"use existing settings", "is POD"})
        Find(Of Button)(form, "ButtonCreate_New_Job").PerformClick()
        Assert.That(form.Job?.JobName, [Is].EqualTo(jobName))
    End Sub

    Private Function JobFile(name As String) As String
        Return Path.Combine(projectsFolder, "SMP", "InDesign", "NT", name)
    End Function

    Private Shared Function InDesignApp() As InDesign.Application
        Return CType(PAGlobal.IDApp, InDesign.Application)
    End Function

    Private Shared Function BodyStory(document As InDesign.Document, book As String) As InDesign.Story
        Return document.Stories.Cast(Of InDesign.Story)().Single(Function(s) s.Label = book & "_body")
    End Function

    ''' <summary>
    ''' Opens the job specifications from the main form's menu and runs the steps on the form while
    ''' it is shown (the dialog is modal), then closes it.
    ''' </summary>
    Private Sub WithJobSpecifications(steps As Action(Of FrmJobSpecifications))
        ' The form is ready once its Load is through (Load lets other events run).
        OnForm(Sub() ClickMenu("CreateInDesignDocumentsToolStripMenuItem"), steps,
               Function(form) CBool(GetType(FrmJobSpecifications).GetField("IsReady", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)))
    End Sub

    ''' <summary>
    ''' Runs the steps on the form of type T that the action opens (a modal dialog: the steps run
    ''' from a timer once it is shown and ready), then closes it if it is still open.
    ''' </summary>
    Private Sub OnForm(Of T As Form)(open As Action, steps As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing)
        Dim failure As Exception = Nothing
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}, watchdog As New System.Windows.Forms.Timer With {.Interval = 60000}
            AddHandler timer.Tick,
                Sub()
                    Dim form = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f IsNot main AndAlso f.Visible AndAlso (ready Is Nothing OrElse ready(f)))
                    If form Is Nothing Then Return
                    timer.Stop()
                    Try
                        steps(form)
                    Catch ex As Exception
                        failure = ex
                    End Try
                    If form.Visible Then form.Close()
                End Sub
            ' A dialog or message box that nobody answers fails the test instead of hanging the run.
            AddHandler watchdog.Tick,
                Sub()
                    failure = If(failure, New TimeoutException("A window was left open: " & String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.Text))))
                    For Each openForm In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot main).ToList()
                        openForm.Close()
                    Next
                End Sub
            timer.Start()
            watchdog.Start()
            open()
        End Using
        If failure IsNot Nothing Then Assert.Fail(failure.ToString())
    End Sub

    ''' <summary>Clicks an item of the menus, which hang from the "Menu" item of the main form's top strip.</summary>
    Private Sub ClickMenu(name As String)
        MenuItem(main.Controls.Find("MenuStrip1", True).OfType(Of ToolStrip)().Single().Items, name).PerformClick()
    End Sub

    ''' <summary>The item of that name among the items and their drop-downs (Mono's Find looks at one level).</summary>
    Private Shared Function MenuItem(items As ToolStripItemCollection, name As String) As ToolStripItem
        For Each item As ToolStripItem In items
            If item.Name = name Then Return item
            Dim menu = TryCast(item, ToolStripMenuItem)
            Dim found As ToolStripItem = If(menu Is Nothing, Nothing, MenuItem(menu.DropDownItems, name))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Sub SelectProject(form As Form)
        Dim projects = Find(Of ComboBox)(form, "ppPtwProject")
        projects.SelectedItem = projects.Items.Cast(Of Object)().First(Function(item) item.ToString().StartsWith("SMP", StringComparison.Ordinal))
    End Sub

    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return form.Controls.Find(name, True).OfType(Of T)().Single()
    End Function

    ''' <summary>Raises a control's event as the user's action does (OnLeave, OnClick).</summary>
    Private Shared Sub Raise(ctl As Control, onEvent As String)
        GetType(Control).GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>The error the form's error provider shows beside a field.</summary>
    Private Shared Function ErrorShown(form As FrmJobSpecifications, field As Control) As String
        Dim provider = GetType(FrmJobSpecifications).GetProperty("ErrorProvider1", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return DirectCast(provider.GetValue(form), ErrorProvider).GetError(field)
    End Function

    Private Shared Function SampleProjectsFolder() As String
        Dim dir As New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        Do Until dir Is Nothing OrElse Directory.Exists(Path.Combine(dir.FullName, "stubs", "ParatextData", "SampleProjects"))
            dir = dir.Parent
        Loop
        Return Path.Combine(dir.FullName, "stubs", "ParatextData", "SampleProjects")
    End Function

    Private Shared Sub CopyFolder(from As String, [to] As String)
        Directory.CreateDirectory([to])
        For Each file As String In Directory.GetFiles(from)
            IO.File.Copy(file, Path.Combine([to], Path.GetFileName(file)))
        Next
        For Each folder As String In Directory.GetDirectories(from)
            CopyFolder(folder, Path.Combine([to], Path.GetFileName(folder)))
        Next
    End Sub
End Class
