Imports System.Collections.Generic
Imports System.IO
Imports Paratext.Data.ProblemReporter
Imports PublishingAssistant

''' <summary>
''' The VB program's toolbar on an open job document: job NT of the sample project in two columns,
''' with gutter rules and verse numbers in the margin; Ruth (its illustration at 1:2, given a poem
''' that runs onto a second page; a footnote at 2:1) and Jonah made into documents by Create
''' Documents, open in the InDesign stand-in. Each button is clicked in Ruth, on the page or in the
''' text selected, as a user does.
''' </summary>
<TestFixture>
Public Class ToolbarTests
    Inherits ProgramFixture

    <SetUp>
    Public Sub ReportToTheTest()
        ErrorReporter.Default = New FailingReporter()
    End Sub

    ''' <summary>The job's documents; a study Bible's with the program's default page layout; in the body text's size and leading given.</summary>
    Private Sub CreateJobDocuments(Optional studyBible As Boolean = False, Optional sizeAndLeading As String() = Nothing)
        CreateJobWithDocuments({"RUT", "JON"},
            Sub(form)
                File.AppendAllText(Path.Combine(projectsFolder, "SMP", "08RUTSMP.SFM"),
                    String.Concat(Enumerable.Range(3, 60).Select(Function(v) vbLf & "\q1 \v " & v & " A line of the poem that runs on and on.")))
                Find(Of ComboBox)(form, "ppNumberOfColumns").Text = "2"
                Find(Of ComboBox)(form, "ppColumnGutterRule").Text = "Yes"
                Find(Of ComboBox)(form, "ppMarginalVerses").Text = "Yes"
                If sizeAndLeading IsNot Nothing Then
                    Find(Of TextBox)(form, "ppFontSize").Text = sizeAndLeading(0)
                    Find(Of TextBox)(form, "ppSpacingInterline").Text = sizeAndLeading(1)
                End If
                If studyBible Then MakeStudyBible(form, Sub(layout) Find(Of Button)(layout, "cmdOK").PerformClick())
            End Sub)
    End Sub

    <TearDown>
    Public Sub ReportAgain()
        ErrorReporter.Default = New ErrorReporter()
    End Sub

    Private Shared ReadOnly Property Ruth As InDesign.Document
        Get
            Return InDesignApp().Documents("08RUT.indd")
        End Get
    End Property

    Private Shared Function Page(number As Integer) As InDesign.Page
        Return CType(Ruth.Pages(number), InDesign.Page)
    End Function

    Private Shared Function Frame(pageNumber As Integer, label As String) As InDesign.TextFrame
        Return Page(pageNumber).TextFrames.Cast(Of InDesign.TextFrame)().Single(Function(f) f.Label = label)
    End Function

    Private Shared Function Paragraph(number As Integer) As InDesign.Paragraph
        Return CType(BodyStory(Ruth, "08RUT").Paragraphs(number), InDesign.Paragraph)
    End Function

    ''' <summary>The text of the page's frame whose label starts so (its story's paragraphs).</summary>
    Private Shared Function Text(pageNumber As Integer, label As String) As String
        Dim frame = Page(pageNumber).TextFrames.Cast(Of InDesign.TextFrame)().Single(Function(f) f.Label.StartsWith(label, StringComparison.Ordinal))
        Return String.Concat(frame.ParentStory.Paragraphs.Cast(Of InDesign.Paragraph)().Select(Function(p) p.Contents.ToString()))
    End Function

    ''' <summary>
    ''' Clicks a toolbar button in Ruth, on the page or in the text selected, answering the messages
    ''' (by part of their text) expected; then the main form is shown again.
    ''' </summary>
    Private Sub Press(button As String, selected As Object, answers As String, ParamArray messages As String())
        InDesignApp().ActiveDocument = Ruth
        Ruth.Select(If(TypeOf selected Is InDesign.Page, Nothing, selected))
        TryCast(selected, InDesign.Page)?.Select()
        UI.TestSetup(answers, messages.ToList())
        Try
            ClickToolbarButton(button)
        Catch ex As Exception
            Assert.Fail(ex.Message & " " & UI.DisplayedMessage)
        End Try
        Assert.That(UI.ExpectedMessages, [Is].Empty, "a message did not come: " & UI.DisplayedMessage)
        Assert.That(main.Visible, [Is].True)
    End Sub

    ''' <summary>The first page of Ruth's master, where a page tool does not work.</summary>
    Private Shared ReadOnly Property MasterPage As InDesign.Page
        Get
            Return CType(Ruth.MasterSpreads.FirstItem(), InDesign.MasterSpread).Pages.FirstItem()
        End Get
    End Property

    ''' <summary>Adjust Page on page 1, whose illustration the user lets stand for good where it is not referenced.</summary>
    Private Sub AdjustPageOne(ParamArray moreMessages As String())
        OnForm(Of PAForms.WarningForm)(
            Sub() Press("ToolStripButtonAdjustPage", Page(1), "y" & New String("o"c, moreMessages.Length), {"moved a little to help align text to the baseline grid"}.Concat(moreMessages).ToArray()),
            Sub(warning)
                Assert.That(String.Join(" ", warning.Controls.Cast(Of Control)().Select(Function(c) c.Text)), Does.Contain("is not referenced in the text on this page"))
                warning.Controls.OfType(Of CheckBox)().Single().Checked = True
                warning.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of Button)()).Single(Function(b) b.DialogResult = DialogResult.Yes).PerformClick()
            End Sub)
    End Sub

    <Test>
    Public Sub IllustrationsAndNotesArePlacedOnTheirPage()
        CreateJobDocuments(sizeAndLeading:={"10.5", "12.5"})
        Press("ToolStripButtonImportPic", MasterPage, "o", "is a master page")
        Press("ToolStripButtonImportPic", Page(1), "")
        Assert.That(Page(1).AllGraphics.Cast(Of InDesign.Graphic)().Single().ItemLink.Name, [Is].EqualTo("naomi.jpg"))

        Press("ToolStripButtonPlaceNotes", Page(1), "")
        Assert.That(Text(1, "note"), Does.Contain("A man of standing in the town."))

        ' Adjust Page moves the illustration (placed at the top margin) down onto the baseline grid, not up above the
        ' margin, where its caption would run into Ruth's title and be overset. The page is full, but its body frames end
        ' above the first page's footer, so its last line stands more than a leading above the note: the balance rule
        ' reports it.
        Const unbalanced As String = "columns are not balanced on page ""1"""
        AdjustPageOne(unbalanced)
        Dim caption = Page(1).Groups.Cast(Of InDesign.Group)().Single().TextFrames.Cast(Of InDesign.TextFrame)().Single()
        Assert.That({caption.Contents, caption.Overflows}, [Is].EqualTo({"Naomi", False}))
        Press("ToolStripButtonValidatePage", Page(1), "o", unbalanced)
    End Sub

    <Test>
    Public Sub HeadersShowTheVersesOfTheirPage()
        CreateJobDocuments()
        ' A book's first page has no header; a left page shows its chapter and the verses on it.
        Dim header = "Ruth" & ChrW(&H2007) & "2" & vbTab & "Ruth" & ChrW(&H2007) & "2.43" & ChrW(&H200B) & "-" & ChrW(&H200B) & "62" & vbBack
        Press("ToolStripButtonUpdateHeaderAll", Page(1), "")
        Assert.That({Text(1, "header"), Text(2, "header")}, [Is].EqualTo({"", header}))
        Page(2).TextFrames.Cast(Of InDesign.TextFrame)().Single(Function(f) f.Label.StartsWith("header", StringComparison.Ordinal)).ParentStory.Contents = ""
        Press("ToolStripButtonUpdateHeaderPage", Page(2), "")
        Assert.That(Text(2, "header"), [Is].EqualTo(header))
        Assert.That(Frame(2, "headerRef").Overflows, [Is].False)
        Press("ToolStripButtonUpdateHeaderPage", MasterPage, "o", "is a master page")
    End Sub

    <Test>
    Public Sub GutterRulesAndMarginalVersesAreDrawnAgain()
        CreateJobDocuments()
        ' A rule between the columns; a number in the margin beside each verse.
        Press("ToolStripButtonRebuildRuleAll", Page(1), "")
        ' Page 2, the book's last, is not full: its rule ends below its last line.
        Assert.That(Page(2).GraphicLines.Cast(Of InDesign.GraphicLine)().Single(Function(l) l.Label = "gutter").GeometricBounds, [Is].EqualTo({44.0, 191.3, 426.7, 191.3}).Within(0.1))
        Page(2).GraphicLines.Cast(Of InDesign.GraphicLine)().Single().Delete()
        Press("ToolStripButtonRebuildRulePg", Page(2), "")
        Assert.That(Page(2).GraphicLines.Count, [Is].EqualTo(1))

        Dim verses = Function(p As Integer) Page(p).AllPageItems.Cast(Of Object)().OfType(Of InDesign.TextFrame)().Where(Function(f) f.Label.StartsWith("AnchoredVerse", StringComparison.Ordinal)).Select(Function(f) CInt(f.Contents.ToString()))
        Press("ToolStripButtonExMarginalVerses", Page(2), "")
        Assert.That(verses(2), [Is].EquivalentTo(Enumerable.Range(44, 19)))
        Assert.That(verses(1), [Is].Empty)
        Press("ToolStripButtonExMarginalVersesAll", Page(1), "")
        Assert.That(verses(1), [Is].EquivalentTo({1, 2, 3}.Concat(Enumerable.Range(1, 43))))
        Press("ToolStripButtonExMarginalVersesAll", MasterPage, "o", "is a master page")
    End Sub

    <Test>
    Public Sub FittingChangesTheTrackingAndLinesOfTheText()
        CreateJobDocuments()
        ' A tool that fits the text validates the page after: its headers are made, its illustration not.
        Press("ToolStripButtonUpdateHeaderAll", Page(1), "")
        Const unplaced As String = "missing the illustration"
        Press("ToolStripButtonParaShrink", Nothing, "o", "click in a paragraph")
        Dim lines = Paragraph(3).Lines.Count
        Press("ToolStripButtonParaShrink", Paragraph(3), "o", unplaced)
        Assert.That({Paragraph(3).Lines.Count, Paragraph(3).Tracking}, [Is].EqualTo({lines - 1.0, -30}))
        Press("ToolStripButtonParaExpand", Paragraph(3), "o", unplaced)
        Assert.That(Paragraph(3).Lines.Count, [Is].EqualTo(lines))
        Press("ToolStripButtonParaReset", Paragraph(3), "o", unplaced)
        Assert.That(Paragraph(3).Tracking, [Is].EqualTo(0))

        ' The paragraphs of the column, then of the page, where the text is clicked.
        Press("ToolStripButtonColShrink", Nothing, "o", "click in a column")
        Press("ToolStripButtonColShrink", Paragraph(3), "o", unplaced)
        Assert.That(Paragraph(3).Tracking, [Is].LessThan(0))
        Press("ToolStripButtonColReset", Paragraph(3), "o", unplaced)
        Assert.That(Paragraph(3).Tracking, [Is].EqualTo(0))
        Press("ToolStripButtonPageShrink", Paragraph(3), "o", unplaced)
        Assert.That(Paragraph(3).Tracking, [Is].LessThan(0))
        Press("ToolStripButtonPageExpand", Paragraph(3), "o", unplaced)
        Assert.That(Paragraph(3).Lines.Count, [Is].EqualTo(lines))
        Press("ToolStripButtonPageReset", Paragraph(3), "o", unplaced)
        Assert.That(Paragraph(3).Tracking, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub PagesAreAddedAndAdjusted()
        CreateJobDocuments()
        Dim pages = Ruth.Pages.Count
        Press("ToolStripButtonAddPage", Page(2), "")
        Assert.That(Ruth.Pages.Count, [Is].EqualTo(pages + 1))

        ' The illustration goes onto the baseline grid, by the page, or by all pages after the user moved it off.
        ' Page 1's columns balance, so the page is validated: the program asks about the illustration, whose place
        ' in the text it looks for in the fig character style these documents lack (README), and the user lets it
        ' stand for good.
        Press("ToolStripButtonImportPic", Page(1), "")
        Press("ToolStripButtonPlaceNotes", Page(1), "")
        Dim group = Function() Page(1).Groups.Cast(Of InDesign.Group)().Single()
        Dim top = Function() CDbl(CType(group().GeometricBounds, Object())(0))
        Dim placed = top()
        AdjustPageOne()
        Assert.That(top(), [Is].Not.EqualTo(placed))
        group().Move(Type.Missing, New Object() {0, placed - top()})
        ' Page 2, the last, holds an odd number of lines, all of the poem's verses of two lines whose second
        ' line is short: no paragraph can take one more line, so its columns cannot be balanced.
        Press("ToolStripButtonAdjustAll", Page(1), "yo", "moved a little to help align text to the baseline grid", "columns are not balanced on page ""2""")
        Assert.That(top(), [Is].Not.EqualTo(placed))
        ' The caption stays in the caption paragraph style, its frame fitted to it.
        Press("ToolStripButtonPlaceNotes", Page(1), "")
        Dim caption = group().TextFrames.Cast(Of InDesign.TextFrame)().Single()
        Assert.That({caption.Contents, CType(CType(caption.ParentStory.Paragraphs(1), InDesign.Paragraph).AppliedParagraphStyle, InDesign.ParagraphStyle).Name, caption.Overflows}, [Is].EqualTo({"Naomi", "caption", False}))
        Press("ToolStripButtonValidatePage", Page(1), "")
        Press("ToolStripButtonAdjustPage", MasterPage, "o", "is a master page")
    End Sub

    ''' <summary>Ruth's chapter 2, given verses 3 on, is one paragraph, begun on page 1; Shrink Paragraph on page 2, three times; the paragraph.</summary>
    Private Function ShrinkTheParagraphBegunOnPageOne(verses As Integer) As InDesign.Paragraph
        CreateJobWithDocuments({"RUT"},
            Sub(form)
                File.AppendAllText(Path.Combine(projectsFolder, "SMP", "08RUTSMP.SFM"),
                    String.Concat(Enumerable.Range(3, verses).Select(Function(v) vbLf & "\v " & v & " A line of the poem that runs on and on.")))
                Find(Of ComboBox)(form, "ppNumberOfColumns").Text = "2"
            End Sub)
        Press("ToolStripButtonImportPic", Page(1), "")
        Press("ToolStripButtonPlaceNotes", Page(1), "")
        AdjustPageOne()
        Dim paragraph = CType(Frame(2, "body1_2").Paragraphs(1), InDesign.Paragraph)
        For i = 1 To 3
            Press("ToolStripButtonParaShrink", paragraph, "")
        Next
        Return paragraph
    End Function

    <Test>
    Public Sub AdjustAllLeavesAParagraphShrunkFromThePageBeforeAsItIs()
        ' Shrink Paragraph takes all but one of the paragraph's lines on page 2 back to page 1. Adjust All cannot balance that
        ' line, and leaves the paragraph as the user shrank it (put back at its style's settings it would run into the balance
        ' frame made for it shrunk, overset) and says so.
        Dim paragraph = ShrinkTheParagraphBegunOnPageOne(78)
        Dim lines = paragraph.Lines.Count
        Press("ToolStripButtonAdjustAll", Page(2), "o", "columns are not balanced on page ""2""")
        Assert.That({paragraph.Lines.Count, paragraph.ParentStory.Overflows}, [Is].EqualTo({lines, False}))
    End Sub

    <Test>
    Public Sub AdjustAllSaysTextIsOversetOnTheLastPage()
        ' Balancing page 2 gives the shrunk paragraph begun on page 1 its lines back, and they do not fit there.
        ShrinkTheParagraphBegunOnPageOne(80)
        Assert.That(MessageOf(Sub() Press("ToolStripButtonAdjustAll", Page(2), "")), Does.Contain("The text on page ""2"" does not fit in its frames."))
    End Sub

    <Test>
    Public Sub ValidateTellsOfTheProblemsOnThePages()
        CreateJobDocuments()
        ' The headers are not made yet (a book's first page has none), nor the illustration placed.
        Press("ToolStripButtonValidatePage", Page(2), "oo", "columns are not balanced on page ""2""", "Header and/or footer information")
        Press("ToolStripButtonValidateAll", Page(1), "o", "missing the illustration ""naomi.jpg""")
        Press("ToolStripButtonValidateAll", MasterPage, "o", "is a master page")
    End Sub

    <Test>
    Public Sub AStudyBiblesPagesAreAddedUntilItsTextFitsAndItsNotesAreClickedInTheirFrame()
        CreateJobDocuments(studyBible:=True)
        Press("ToolStripButtonAddAllPages", Page(1), "")
        Assert.That(Ruth.Pages.Count, [Is].EqualTo(2))
        Assert.That(Page(2).TextFrames.Cast(Of InDesign.TextFrame)().Single(Function(f) f.Label = "body").Contents, Does.Contain("62" & vbTab & "A line of the poem"))
        Assert.That(BodyStory(Ruth, "08RUT").Overflows, [Is].False)

        ' The notes frame is split, or a note moved, where the user clicks in a note, not in the text.
        Ruth.Select(Paragraph(4))
        Assert.That(MessageOf(Sub() ClickToolbarButton("ToolStripButtonSBSplitNotesFrame")), Does.Contain("click in a note frame"))
        Assert.That(MessageOf(Sub() ClickToolbarButton("ToolStripButtonSBMoveNote")), Does.Contain("click on the note in a note frame"))

        ' Ruth's footnote is placed in page 1's notes frame; clicked in, that frame is split: threaded on to the notes frame of a page added as its partner.
        Press("ToolStripButtonPlaceNotes", Page(1), "")
        Assert.That(Frame(1, "notes").Contents, Does.Contain("A man of standing in the town."))
        ' Move Note, clicked in that note, finds no note of the layout it reads (hidden note text) and says so.
        Press("ToolStripButtonSBMoveNote", Frame(1, "notes").InsertionPoints(3), "o", "click on the note in a note frame")
        Press("ToolStripButtonSBSplitNotesFrame", Frame(1, "notes").InsertionPoints(3), "")
        Assert.That(CType(Frame(1, "notes").NextTextFrame, InDesign.TextFrame).ParentPage.Name, [Is].EqualTo("3"))
    End Sub

    <Test>
    Public Sub TheNextBooksDocumentIsMadeUntilTheLastBook()
        CreateJobDocuments()
        ' On Ruth, Jonah's document (open) is made again in its place; on Jonah, Philemon's is made.
        Dim jonahPages = InDesignApp().Documents("32JON.indd").Pages.Count
        InDesignApp().ActiveDocument = Ruth
        For Each book In {"32JON", "57PHM"}
            UI.MoreDialogResults("oo", New List(Of String) From {"problem with the font", "has no defaults"})
            ClickToolbarButton("ToolStripButtonNextBook")
            Assert.That(InDesignApp().ActiveDocument.Name, [Is].EqualTo(book & ".indd"))
        Next
        Assert.That(InDesignApp().Documents("32JON.indd").Pages.Count, [Is].EqualTo(jonahPages))
        Assert.That(MessageOf(Sub() ClickToolbarButton("ToolStripButtonNextBook")), Does.Contain("The last book in this project is already open"))

        ' With no document open a page is not added.
        Do While InDesignApp().Documents.Count > 0
            InDesignApp().Documents(1).Close(InDesign.idSaveOptions.idNo)
        Loop
        UI.MoreDialogResults("o", New List(Of String) From {"must have an InDesign document open"})
        ClickToolbarButton("ToolStripButtonAddPage")
        Assert.That(UI.ExpectedMessages, [Is].Empty)
    End Sub
End Class
