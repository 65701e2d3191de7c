Imports System.Collections.Generic
Imports System.IO
Imports Paratext.Data
Imports Paratext.Data.ProblemReporter
Imports PublishingAssistant
Imports PublishingAssistant.Utilities

''' <summary>
''' The VB program's other kinds of job (diglot, study Bible, concordance): their documents made by Create
''' Documents and the Tools menu's jobs for them on an open document.
''' </summary>
<TestFixture>
Public Class JobTypesTests
    Inherits ProgramFixture

    <Test>
    Public Sub ADiglotJobsDocumentsAndWhiteSpaceReport()
        ' The diglot's project: a copy of the sample under another name, each verse's words said five times (Ruth runs
        ' onto a second page, its checks not run); its secondary text: job NT of the sample.
        Dim second = Path.Combine(projectsFolder, "SMP2")
        CopyFolder(Path.Combine(projectsFolder, "SMP"), second)
        For Each book In Directory.GetFiles(second, "*.SFM")
            File.WriteAllText(book, Text.RegularExpressions.Regex.Replace(File.ReadAllText(book), "(\\v \d+ )([^\\\r\n]*)", "$1$2 $2 $2 $2 $2"))
        Next
        File.WriteAllText(Path.Combine(second, "Settings.xml"), File.ReadAllText(Path.Combine(second, "Settings.xml")).Replace("<Name>SMP</Name>", "<Name>SMP2</Name>").Replace("0000a</Guid>", "0000b</Guid>"))
        ScrTextCollection.Initialize(projectsFolder, False)
        CreateJobWithDocuments()
        WithJobSpecifications(
            Sub(form)
                Find(Of ComboBox)(form, "ppPtwProject").SelectedItem = ScrTextCollection.Get("SMP2")
                UI.InputBoxResponse = "DG"
                UI.MoreDialogResults("yyn", New List(Of String) From {"proceed with typesetting", "use existing settings", "is POD"})
                Find(Of Button)(form, "ButtonCreate_New_Job").PerformClick()
                Find(Of ComboBox)(form, "ppDiglot").Text = "Yes"
                Find(Of ComboBox)(form, "ppDiglotSecondaryProject").SelectedItem = ScrTextCollection.Get("SMP")
                Find(Of ComboBox)(form, "ppDiglotSecondaryProjectJob").SelectedItem = "NT"
                UI.MoreDialogResults("ynyoooo", New List(Of String) From {"no hyphenation", "not again", "do not contain page numbers", "problem with the font", "problem with the font", "problem with the font", "has no defaults"})
                Find(Of Button)(form, "ButtonCreateIDDocs").PerformClick()
            End Sub)
        Assert.That(UI.ExpectedMessages, [Is].Empty)
        Dim ruth = InDesignApp().Documents.Cast(Of InDesign.Document)().Single(Function(d) d.FullName = Path.Combine(second, "InDesign", "DG", "08RUT.indd"))
        Assert.That(ruth.Stories.Cast(Of InDesign.Story)().Single(Function(story) story.Label = "08RUT_body_secondary").Contents.ToString(), Does.Contain("Naomi"))
        ' On each page the primary body and note frames stand in the primary column, left of the secondary column where the
        ' secondary ones stand; the hidden fields are hidden.
        For Each document In InDesignApp().Documents.Cast(Of InDesign.Document)().Where(Function(d) Path.GetDirectoryName(d.FullName) = Path.GetDirectoryName(ruth.FullName))
            For Each page As InDesign.Page In document.Pages
                Dim left = page.TextFrames.Cast(Of InDesign.TextFrame)().ToDictionary(Function(frame) frame.Label.TrimEnd(page.Name.ToCharArray()), Function(frame) CDbl(CType(frame.GeometricBounds, Object())(1)))
                Assert.That({left("noteDGPrimary"), left("noteDGSecondary")}, [Is].EqualTo({left("body"), left("body_DiglotSecondaryText")}), page.Name)
                Assert.That(left("body"), [Is].LessThan(left("body_DiglotSecondaryText")), page.Name)
            Next
            Assert.That(document.Stories.Cast(Of InDesign.Story)().Select(Function(story) story.Contents.ToString()), Has.None.Contains(":Field:"))
        Next

        ' Tools › Create Diglot White Space Report on Ruth (the program's test mode takes it as the answer).
        InDesignApp().ActiveDocument = ruth
        UI.InputBoxResponse = ruth.FullName
        UI.MoreDialogResults("n", New List(Of String) From {"backup pictures"})
        OnForm(Of FrmDiglotWhiteSpaceReport)(Sub() ClickMenu("CreateDiglotWhiteSpaceReportToolStripMenuItem"),
            Sub(report) Assert.That(report.txtStats.Text, Does.Contain("Total analyzed InDesign pages = 2")))

        ' The toolbar's Validate Page on Ruth's page 1, before and after Place Notes on each page, which puts Ruth's note
        ' (2:1; the primary's stands on page 2) of each text, its id, caller, reference and text (joined by no-break spaces),
        ' in the note frame of its column. A message or an exception the program reports fails.
        Dim press = Sub(button As String, page As InDesign.Page)
                        ruth.Select(Nothing)
                        page.Select()
                        UI.TestSetup()
                        ErrorReporter.Default = New FailingReporter()
                        Try
                            ClickToolbarButton(button)
                        Finally
                            ErrorReporter.Default = New ErrorReporter()
                        End Try
                        Assert.That(UI.DisplayedMessage, [Is].Empty, button & " " & page.Name)
                    End Sub
        Dim pages = ruth.Pages.Cast(Of InDesign.Page)().ToList()
        press("ToolStripButtonValidatePage", pages(0))
        pages.ForEach(Sub(page) press("ToolStripButtonPlaceNotes", page))
        Dim notes = Function(column As String) String.Concat(pages.SelectMany(Function(page) page.TextFrames.Cast(Of InDesign.TextFrame)()).Where(Function(frame) frame.Label.StartsWith(column, StringComparison.Ordinal)).Select(Function(frame) frame.Contents.ToString()))
        Assert.That({notes("noteDGPrimary"), notes("noteDGSecondary")}, [Is].All.Contains("f0001a" & ChrW(160) & "2:1" & ChrW(160) & "A man of standing in the town."))
        press("ToolStripButtonValidatePage", pages(0))
        ' Page 2 (its header made) validates with no message: the note frames stand at the pages' bottom, sized to their
        ' notes, so no body text is pushed off its page.
        press("ToolStripButtonUpdateHeaderPage", pages(1))
        Assert.That(MessageOf(Sub() press("ToolStripButtonValidatePage", pages(1))), [Is].Null)
        ' With the primary note frame holding another note's id (as many notes as callers), the frame is marked in error.
        Dim noteFrame = pages(1).TextFrames.Cast(Of InDesign.TextFrame)().Single(Function(frame) frame.Label.StartsWith("noteDGPrimary", StringComparison.Ordinal))
        Dim noteId = noteFrame.ParentStory.TextStyleRanges.Cast(Of InDesign.TextStyleRange)().Single(Function(range) range.AppliedCharacterStyle.Name = "noteId")
        noteId.Contents = noteId.Contents.ToString().Replace("f0001", "f0009")
        press("ToolStripButtonValidatePage", pages(1))
        Assert.That(noteFrame.FillColor.Name, [Is].EqualTo("Note Error"))
    End Sub

    <Test>
    Public Sub AConcordanceJobsPagesAreAdded()
        ' Job NT as a concordance in two columns: Ruth's document, of two pages.
        CreateJobWithDocuments({"RUT"},
            Sub(form)
                Find(Of ComboBox)(form, "ppNumberOfColumns").Text = "2"
                Find(Of ComboBox)(form, "ppConcordance").Text = "Yes"
            End Sub)
        Dim ruth = InDesignApp().Documents("08RUT.indd")
        InDesignApp().ActiveDocument = ruth
        ' The toolbar's Add Page on the last page, twice, with no message (the project is not Chinese or Japanese).
        For i = 1 To 2
            ruth.Select(Nothing)
            CType(ruth.Pages(-1), InDesign.Page).Select()
            UI.TestSetup()
            Assert.That(MessageOf(Sub() ClickToolbarButton("ToolStripButtonAddPage")), [Is].Null)
        Next
        Assert.That(ruth.Pages.Count, [Is].EqualTo(4))
        ' Page 3, a right-hand page, gets its columns as wide as the left-hand page 4's.
        Dim widths = Function(page As Integer) CType(ruth.Pages(page), InDesign.Page).TextFrames.Cast(Of InDesign.TextFrame)().Where(Function(f) f.Label.StartsWith("body", StringComparison.Ordinal)).Select(Function(f) CDbl(CType(f.GeometricBounds, Object())(3)) - CDbl(CType(f.GeometricBounds, Object())(1)))
        Assert.That(widths(3), [Is].EqualTo(widths(4)).Within(0.1))
    End Sub

    <Test>
    Public Sub AStudyBibleJobsDocumentsAndLibraryManager()
        WithJobSpecifications(
            Sub(form)
                CreateStudyBibleJob(form, Sub(layout) Find(Of Button)(layout, "cmdOK").PerformClick())
                UI.MoreDialogResults("ynyoooo", New List(Of String) From {"no hyphenation", "not again", "do not contain page numbers", "problem with the font", "problem with the font", "problem with the font", "has no defaults"})
                Find(Of Button)(form, "ButtonCreateIDDocs").PerformClick()
            End Sub)
        Dim ruth = InDesignApp().Documents("08RUT.indd")
        Assert.That(BodyStory(ruth, "08RUT").Contents.ToString(), Does.Contain("Naomi"))
        ' Page 1's hidden toc frame holds Ruth's table of contents entry (long and short name), no copy of its text.
        Dim toc = CType(ruth.Pages(1), InDesign.Page).TextFrames.Cast(Of InDesign.TextFrame)().Single(Function(f) f.Label = "toc1")
        Assert.That(toc.Contents, [Is].EqualTo("The Book of Ruth" & vbTab & "Ruth"))
        Assert.That(toc.Overflows, [Is].False)

        ' Tools › Library Manager opens on the study Bible's document (a job of no custom layout is refused).
        InDesignApp().ActiveDocument = ruth
        ClickMenu("LibraryManagerToolStripMenuItem")
        Dim manager = Application.OpenForms.OfType(Of FrmLibraryManager)().Single()
        Assert.That(manager.Visible, [Is].True)
        Find(Of Button)(manager, "ButtonRefreshLibraries").PerformClick()
        manager.Close()
    End Sub
End Class
