Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Paratext.Data
Imports Paratext.Data.Users
Imports PublishingAssistant

''' <summary>
''' The job specifications form as the program opens it: from the main form's File menu, behind
''' the registration check, in the program's own test mode.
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
        main = New FrmPublishingAssistant()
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
        ' A new job is written into its project's folder, so the tests work on a copy of the sample.
        projectsFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim sample As String = Path.Combine(SampleProjectsFolder(), "SMP")
        Directory.CreateDirectory(Path.Combine(projectsFolder, "SMP"))
        For Each file As String In Directory.GetFiles(sample)
            IO.File.Copy(file, Path.Combine(projectsFolder, "SMP", Path.GetFileName(file)))
        Next
        ScrTextCollection.Initialize(projectsFolder, False)
        UI.TestSetup()
    End Sub

    <TearDown>
    Public Sub TearDown()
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

    ''' <summary>
    ''' Opens the job specifications from the main form's menu and runs the steps on the form while
    ''' it is shown (the dialog is modal), then closes it.
    ''' </summary>
    Private Sub WithJobSpecifications(steps As Action(Of FrmJobSpecifications))
        Dim failure As Exception = Nothing
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}, watchdog As New System.Windows.Forms.Timer With {.Interval = 60000}
            AddHandler timer.Tick,
                Sub()
                    Dim form = TryCast(UI.JobSpecificationsHook, FrmJobSpecifications)
                    ' The form is ready once its Load is through (Load lets other events run).
                    If form Is Nothing OrElse Not CBool(GetType(FrmJobSpecifications).GetField("IsReady", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)) Then Return
                    timer.Stop()
                    Try
                        steps(form)
                    Catch ex As Exception
                        failure = ex
                    End Try
                    form.DialogResult = DialogResult.Cancel
                End Sub
            ' A dialog or message box that nobody answers fails the test instead of hanging the run.
            AddHandler watchdog.Tick,
                Sub()
                    failure = If(failure, New TimeoutException("A window was left open: " & String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.Text))))
                    For Each open In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot main).ToList()
                        open.Close()
                    Next
                End Sub
            timer.Start()
            watchdog.Start()
            ' The menus hang from the "Menu" item of the main form's top strip.
            Dim menus As ToolStrip = main.Controls.Find("MenuStrip1", True).OfType(Of ToolStrip)().Single()
            MenuItem(menus.Items, "CreateInDesignDocumentsToolStripMenuItem").PerformClick()
        End Using
        If failure IsNot Nothing Then Assert.Fail(failure.ToString())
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
End Class
