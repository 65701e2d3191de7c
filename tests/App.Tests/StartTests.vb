Imports System.Threading
Imports Paratext.Data.Users
Imports PublishingAssistant
Imports PublishingAssistant.Utilities

''' <summary>
''' The VB program's start: its main form behind the registration check, in the program's own test
''' mode (where its message boxes answer from the test instead of waiting for a user).
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class StartTests

    <SetUp>
    Public Sub SetUp()
        UI.TestSetup()
        ' The program opens its log once a run (closed when the application exits): a form made
        ' before in this run still holds it.
        PAGlobal.Logger?.Close()
    End Sub

    <TearDown>
    Public Sub TearDown()
        RegistrationInfo.SetRegistration(ParatextUser.Unregistered)
        PAGlobal.IDApp = Nothing
    End Sub

    <Test>
    Public Sub RegisteredUserGetsTheMainFormWithItsToolsAndInDesign()
        RegistrationInfo.SetRegistration(New ParatextUser("Test User", "TEST-CODE", licenses:=UserLicenseFlags.PublishingAssistant))
        Using form As New FrmPublishingAssistant()
            form.Show()
            Application.DoEvents()

            Assert.That(form.IsDisposed, [Is].False, "the form closed at start")
            Assert.That(form.Controls.OfType(Of ToolStrip)().Count(Function(t) t.Items.Count > 0), [Is].GreaterThan(1), "toolbars")
            ' The menus hang from the "Menu" item of the form's top strip (MenuStrip1, a tool strip).
            Dim menuStrip As ToolStrip = form.Controls.Find("MenuStrip1", True).OfType(Of ToolStrip)().Single()
            Assert.That(menuStrip.Items.OfType(Of ToolStripMenuItem)().Sum(Function(m) m.DropDownItems.Count), [Is].GreaterThan(5), "menus")
            Assert.That(YYYUtilities.CreateSBPage, [Is].Not.Null)
            Assert.That(YYYUtilities.CreateClsDocument, [Is].Not.Null)

            ' As the form's Open InDesign dialog does.
            IDUtilities.FindOrCreateIdAppObject(New IDApplicationVersion(IDReleases.ID2024, IDRegions.Roman))
            Assert.That(IDUtilities.IsIDAppRunning(), [Is].True, "connected to InDesign")
        End Using
    End Sub

    <Test>
    Public Sub UnregisteredUserIsStoppedWithTheRegistrationMessage()
        RegistrationInfo.SetRegistration(ParatextUser.Unregistered)
        Using form As New FrmPublishingAssistant()
            form.Show()
            Application.DoEvents()
            Assert.That(UI.DisplayedMessage, Does.Contain("your Paratext registration must include permission to use Publishing Assistant"))
        End Using
    End Sub

End Class
