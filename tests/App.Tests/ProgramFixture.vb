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
''' The VB program's main form, started once a fixture as the program starts it (behind the
''' registration check, in the program's own test mode), a copy of the sample project for each test,
''' and the steps a user takes on the program's forms.
''' </summary>
<Apartment(ApartmentState.STA)>
Public MustInherit Class ProgramFixture
    Protected projectsFolder As String
    Protected main As FrmPublishingAssistant

    ''' <summary>An exception the program reports (instead of telling the user) fails the test.</summary>
    Protected Class FailingReporter
        Inherits ErrorReporter
        Public Overrides Sub ReportException(exception As Exception)
            Assert.Fail(exception.ToString())
        End Sub
    End Class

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
        CopyFolder(Path.Combine(repo, "PublishingAssistant", "DefaultFiles"), Path.Combine(projectsFolder, "_PA_DefaultFiles", "PublishingAssistant70"))
        CopyFolder(Path.Combine(repo, "PublishingAssistant", "StylesAndTemplates"), Path.Combine(projectsFolder, "_PA_StylesAndTemplates", "PublishingAssistant70"))
        ' As the program's start takes it from the host's registry value.
        PAGlobal.SettingsFolder = projectsFolder
        ScrTextCollection.Initialize(projectsFolder, False)
        ' The program takes its projects folder (and its default files' folder there) once a run; the tests change it.
        For Each folder In {"paratextSettingsDirectoryWithSlash", "defaultFilesFolder"}
            GetType(PathUtilities).GetField(folder, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        Next
        ' The styles and templates folder, which the program's start sets up in its projects folder.
        GetType(FrmPublishingAssistant).GetMethod("SetupStylesAndTemplates", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        UI.TestSetup()
    End Sub

    <TearDown>
    Public Sub TearDown()
        ' The next test starts InDesign afresh, without this test's documents open.
        PAGlobal.IDApp = Nothing
        Directory.Delete(projectsFolder, True)
    End Sub

    ''' <summary>
    ''' The job NT of the sample project with the documents of all its books (Ruth, Jonah, Philemon),
    ''' or of the books given; its specifications first changed by the steps given.
    ''' </summary>
    Protected Sub CreateJobWithDocuments(Optional books As String() = Nothing, Optional specifications As Action(Of FrmJobSpecifications) = Nothing)
        WithJobSpecifications(
            Sub(form)
                CreateJob(form, "NT")
                specifications?.Invoke(form)
                If books IsNot Nothing Then ChooseBooks(form, books)
                ' The program sets the hyphenation it recommends. The test font is not one of InDesign's;
                ' at the end the styles that the stylesheet gives no defaults are named.
                Dim fonts = Enumerable.Repeat("problem with the font", If(books?.Length, 3))
                UI.MoreDialogResults("yny" & New String("o"c, fonts.Count() + 1), {"no hyphenation", "not again", "do not contain page numbers"}.Concat(fonts).Concat({"has no defaults"}).ToList())
                Find(Of Button)(form, "ButtonCreateIDDocs").PerformClick()
            End Sub)
    End Sub

    ''' <summary>Chooses the books (their ids) to typeset in the form's book chooser.</summary>
    Protected Sub ChooseBooks(form As FrmJobSpecifications, ParamArray books As String())
        OnForm(Of Paratext.Base.CommonForms.BookChooserForm)(
            Sub() Find(Of Button)(form, "cmdBooks").PerformClick(),
            Sub(chooser)
                Find(Of Paratext.Base.Filters.BookChooserControl)(chooser, "bookChooserCtrl").Setup(ScrTextCollection.Get("SMP").Settings.BooksPresentSet, New SIL.Scripture.BookSet(books))
                Find(Of Button)(chooser, "cmdOK").PerformClick()
            End Sub)
    End Sub

    ''' <summary>Selects the sample project and makes a new job of that name through the form's New Job button.</summary>
    Protected Shared Sub CreateJob(form As FrmJobSpecifications, jobName As String)
        SelectProject(form)
        UI.InputBoxResponse = jobName
        UI.MoreDialogResults("yn", New List(Of String) From {"use existing settings", "is POD"})
        Find(Of Button)(form, "ButtonCreate_New_Job").PerformClick()
        Assert.That(form.Job?.JobName, [Is].EqualTo(jobName))
    End Sub

    ''' <summary>Makes the job NT a study Bible job, whose page layout (the default one) the steps edit.</summary>
    Protected Sub CreateStudyBibleJob(form As FrmJobSpecifications, layoutSteps As Action(Of FrmCustomPageLayout))
        CreateJob(form, "NT")
        MakeStudyBible(form, layoutSteps)
    End Sub

    ''' <summary>Makes the form's job a study Bible job, whose page layout (the default one) the steps edit.</summary>
    Protected Sub MakeStudyBible(form As FrmJobSpecifications, layoutSteps As Action(Of FrmCustomPageLayout))
        Find(Of ComboBox)(form, "ppStudyBible").Text = "Yes"
        Find(Of TabControl)(form, "TabControlSpecs").SelectedTab = Find(Of TabPage)(form, "TabPageCustomLayout")
        UI.MoreDialogResults("yn", New List(Of String) From {"Would you like to use the Standard Project default page layout", "save"})
        OnForm(Sub() Find(Of Button)(form, "ButtonEditSbLayout").PerformClick(), layoutSteps)
    End Sub

    Protected Function JobFile(name As String) As String
        Return Path.Combine(projectsFolder, "SMP", "InDesign", "NT", name)
    End Function

    Protected Shared Function InDesignApp() As InDesign.Application
        Return CType(PAGlobal.IDApp, InDesign.Application)
    End Function

    Protected Shared Function BodyStory(document As InDesign.Document, book As String) As InDesign.Story
        Return document.Stories.Cast(Of InDesign.Story)().Single(Function(s) s.Label = book & "_body")
    End Function

    ''' <summary>
    ''' Opens the job specifications from the main form's menu and runs the steps on the form while
    ''' it is shown (the dialog is modal), then closes it.
    ''' </summary>
    Protected Sub WithJobSpecifications(steps As Action(Of FrmJobSpecifications))
        ' The form is ready once its Load is through (Load lets other events run).
        OnForm(Sub() ClickMenu("CreateInDesignDocumentsToolStripMenuItem"), steps,
               Function(form) CBool(GetType(FrmJobSpecifications).GetField("IsReady", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)))
    End Sub

    ''' <summary>
    ''' Runs the steps on the form of type T that the action opens (a modal dialog: the steps run
    ''' from a timer once it is shown and ready), then closes it if it is still open.
    ''' </summary>
    Protected Sub OnForm(Of T As Form)(open As Action, steps As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing)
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

    ''' <summary>
    ''' The text of the message box (the program's MsgBox) that the action shows (the first whose text
    ''' holds the part given), which the user answers (or closes).
    ''' </summary>
    Protected Function MessageOf(open As Action, Optional answer As DialogResult = DialogResult.None, Optional part As String = "") As String
        Dim text As String = Nothing
        Dim textOf = Function(box As Form) CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
        OnForm(Of Form)(open,
            Sub(box)
                text = textOf(box)
                box.DialogResult = answer
            End Sub, Function(form) form.GetType().Name = "MessageBoxForm" AndAlso textOf(form).Contains(part))
        Return text
    End Function

    ''' <summary>The steps run with no document open in InDesign (the job's book stays open); then the documents open again.</summary>
    Protected Shared Sub WithoutDocuments(steps As Action)
        Dim documents As New List(Of String)
        Do While InDesignApp().Documents.Count > 0
            documents.Insert(0, InDesignApp().Documents(1).FullName)
            InDesignApp().Documents(1).Close(InDesign.idSaveOptions.idYes)
        Loop
        steps()
        documents.ForEach(Sub(document) InDesignApp().Open(document))
    End Sub

    ''' <summary>Clicks an item of the menus, which hang from the "Menu" item of the main form's top strip.</summary>
    Protected Sub ClickMenu(name As String)
        MenuItem(main.Controls.Find("MenuStrip1", True).OfType(Of ToolStrip)().Single().Items, name).PerformClick()
    End Sub

    ''' <summary>Clicks a button of the main form's toolbars.</summary>
    Protected Sub ClickToolbarButton(button As String)
        main.Controls.OfType(Of ToolStrip)().Select(Function(strip) MenuItem(strip.Items, button)).Single(Function(item) item IsNot Nothing).PerformClick()
    End Sub

    ''' <summary>The item of that name among the items and their drop-downs (Mono's Find looks at one level).</summary>
    Protected Shared Function MenuItem(items As ToolStripItemCollection, name As String) As ToolStripItem
        For Each item As ToolStripItem In items
            If item.Name = name Then Return item
            Dim menu = TryCast(item, ToolStripMenuItem)
            Dim found As ToolStripItem = If(menu Is Nothing, Nothing, MenuItem(menu.DropDownItems, name))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Protected Shared Sub SelectProject(form As Form)
        Dim projects = Find(Of ComboBox)(form, "ppPtwProject")
        projects.SelectedItem = projects.Items.Cast(Of Object)().First(Function(item) item.ToString().StartsWith("SMP", StringComparison.Ordinal))
    End Sub

    Protected Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return form.Controls.Find(name, True).OfType(Of T)().Single()
    End Function

    Protected Shared Function SampleProjectsFolder() As String
        Dim dir As New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        Do Until dir Is Nothing OrElse Directory.Exists(Path.Combine(dir.FullName, "stubs", "ParatextData", "SampleProjects"))
            dir = dir.Parent
        Loop
        Return Path.Combine(dir.FullName, "stubs", "ParatextData", "SampleProjects")
    End Function

    Protected Shared Sub CopyFolder(from As String, [to] As String)
        Directory.CreateDirectory([to])
        For Each file As String In Directory.GetFiles(from)
            IO.File.Copy(file, Path.Combine([to], Path.GetFileName(file)))
        Next
        For Each folder As String In Directory.GetDirectories(from)
            CopyFolder(folder, Path.Combine([to], Path.GetFileName(folder)))
        Next
    End Sub
End Class
