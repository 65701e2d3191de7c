Namespace PublishingAssistant
Partial Class FrmPublishingAssistant
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPublishingAssistant))
        Me.TimerCheckForUpdates = New System.Windows.Forms.Timer(Me.components)
        Me.TimerUploadUsageData = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripNextBook = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonNextBook = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripAddPage = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonAddPage = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonAddAllPages = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripExSeparator = New PublishingAssistant.ToolStripEx()
        Me.ToolStripValidate = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonValidatePage = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonValidateAll = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripPlaceNotes = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonPlaceNotes = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripMoveNote = New PublishingAssistant.ToolStripEx()
        Me.ToolStripStudyBible = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonSBSplitNotesFrame = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonSBMoveNote = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripImportPic = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonImportPic = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripRule = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonRebuildRulePg = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonRebuildRuleAll = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripExMarginalVerses = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonExMarginalVerses = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonExMarginalVersesAll = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripUpdateHeader = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonUpdateHeaderPage = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonUpdateHeaderAll = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripAdjust = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonAdjustPage = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonAdjustAll = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripPages = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonPageShrink = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonPageExpand = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonPageReset = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripCols = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonColShrink = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonColExpand = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonColReset = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripParas = New PublishingAssistant.ToolStripEx()
        Me.ToolStripButtonParaShrink = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonParaExpand = New PublishingAssistant.ToolStripButtonEx()
        Me.ToolStripButtonParaReset = New PublishingAssistant.ToolStripButtonEx()
        Me.MenuStrip1 = New PublishingAssistant.ToolStripEx()
        Me.MenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateInDesignDocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenJobToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportPA5xJobToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyJobToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteJobsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreJobSafeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportStylesToCurrentStylesheetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToUSFMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveNoteFrameEditsSelectedPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveNoteFrameEditsAllPagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditAllChangesFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditChangestxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditUndoChangestxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditFinalChangestxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditHeaderChangestxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditCaptionChangestxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowIconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeUserInterfaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChapterVerseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateDiglotWhiteSpaceReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateFigureReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewIgnoredProblemsLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AdjustPicturesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IncreaseSizeOfPicture = New System.Windows.Forms.ToolStripMenuItem()
        Me.DecreaseSizeOfPicture = New System.Windows.Forms.ToolStripMenuItem()
        Me.LibraryManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.JobSettingsandAdjustmentOverridesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditDocXmpDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HighlightViolationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetermineInDesignFileVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrepareAndSubmitPODBundleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThrowExceptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WhatsNewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MeasurementUnitsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReportAProblemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupJobToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdvancedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreJobToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReleaseStageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.uiReleaseStageNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.uiReleaseStageBeta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewTraceLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditDocumentMetadataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProduceAugmentedRealityJSONToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RevertJobToPrePA5StateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetIllustrationTagsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMinimize = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenInDesignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateEmailAddressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripNextBook.SuspendLayout()
        Me.ToolStripAddPage.SuspendLayout()
        Me.ToolStripValidate.SuspendLayout()
        Me.ToolStripPlaceNotes.SuspendLayout()
        Me.ToolStripStudyBible.SuspendLayout()
        Me.ToolStripImportPic.SuspendLayout()
        Me.ToolStripRule.SuspendLayout()
        Me.ToolStripExMarginalVerses.SuspendLayout()
        Me.ToolStripUpdateHeader.SuspendLayout()
        Me.ToolStripAdjust.SuspendLayout()
        Me.ToolStripPages.SuspendLayout()
        Me.ToolStripCols.SuspendLayout()
        Me.ToolStripParas.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimerCheckForUpdates
        '
        Me.TimerCheckForUpdates.Enabled = True
        Me.TimerCheckForUpdates.Interval = 3600000
        '
        'TimerUploadUsageData
        '
        Me.TimerUploadUsageData.Interval = 5000000
        '
        'ToolStripNextBook
        '
        Me.ToolStripNextBook.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripNextBook.GripMargin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.ToolStripNextBook.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripNextBook.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonNextBook})
        Me.ToolStripNextBook.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripNextBook.Location = New System.Drawing.Point(0, 492)
        Me.ToolStripNextBook.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripNextBook.Name = "ToolStripNextBook"
        Me.ToolStripNextBook.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripNextBook.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripNextBook.Size = New System.Drawing.Size(105, 38)
        Me.ToolStripNextBook.TabIndex = 13
        '
        'ToolStripButtonNextBook
        '
        Me.ToolStripButtonNextBook.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonNextBook.Image = CType(resources.GetObject("ToolStripButtonNextBook.Image"), System.Drawing.Image)
        Me.ToolStripButtonNextBook.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonNextBook.ImageTransparentColor = System.Drawing.Color.Black
        Me.ToolStripButtonNextBook.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonNextBook.Name = "ToolStripButtonNextBook"
        Me.ToolStripButtonNextBook.Padding = New System.Windows.Forms.Padding(14, 0, 22, 0)
        Me.ToolStripButtonNextBook.Size = New System.Drawing.Size(74, 38)
        Me.ToolStripButtonNextBook.Tag = "it"
        Me.ToolStripButtonNextBook.Text = "Cr. Next Book"
        Me.ToolStripButtonNextBook.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonNextBook.ToolTipText = "Create Next Document / SHIFT - bypass confirmation dialog"
        '
        'ToolStripAddPage
        '
        Me.ToolStripAddPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripAddPage.GripMargin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripAddPage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAddPage, Me.ToolStripButtonAddAllPages})
        Me.ToolStripAddPage.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripAddPage.Location = New System.Drawing.Point(0, 454)
        Me.ToolStripAddPage.Name = "ToolStripAddPage"
        Me.ToolStripAddPage.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripAddPage.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripAddPage.Size = New System.Drawing.Size(105, 39)
        Me.ToolStripAddPage.TabIndex = 12
        '
        'ToolStripButtonAddPage
        '
        Me.ToolStripButtonAddPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAddPage.Image = CType(resources.GetObject("ToolStripButtonAddPage.Image"), System.Drawing.Image)
        Me.ToolStripButtonAddPage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonAddPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAddPage.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonAddPage.Name = "ToolStripButtonAddPage"
        Me.ToolStripButtonAddPage.Size = New System.Drawing.Size(10, 10)
        Me.ToolStripButtonAddPage.Tag = "it"
        Me.ToolStripButtonAddPage.Text = "Add Pg"
        Me.ToolStripButtonAddPage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonAddPage.ToolTipText = "Add Page to end of document / CTRL - adjust new page after add"
        '
        'ToolStripButtonAddAllPages
        '
        Me.ToolStripButtonAddAllPages.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAddAllPages.Image = CType(resources.GetObject("ToolStripButtonAddAllPages.Image"), System.Drawing.Image)
        Me.ToolStripButtonAddAllPages.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonAddAllPages.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAddAllPages.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonAddAllPages.Name = "ToolStripButtonAddAllPages"
        Me.ToolStripButtonAddAllPages.Size = New System.Drawing.Size(10, 10)
        Me.ToolStripButtonAddAllPages.Tag = "it"
        Me.ToolStripButtonAddAllPages.Text = "Add Pgs"
        Me.ToolStripButtonAddAllPages.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonAddAllPages.ToolTipText = "Add Pages to end of document / SHIFT - don't stop to place library content on add" &
    "ed pages; CTRL - adjust new pages after add"
        '
        'ToolStripExSeparator
        '
        Me.ToolStripExSeparator.AutoSize = False
        Me.ToolStripExSeparator.BackColor = System.Drawing.Color.Gray
        Me.ToolStripExSeparator.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripExSeparator.GripMargin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.ToolStripExSeparator.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripExSeparator.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripExSeparator.Location = New System.Drawing.Point(0, 452)
        Me.ToolStripExSeparator.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripExSeparator.Name = "ToolStripExSeparator"
        Me.ToolStripExSeparator.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripExSeparator.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripExSeparator.Size = New System.Drawing.Size(105, 2)
        Me.ToolStripExSeparator.TabIndex = 14
        '
        'ToolStripValidate
        '
        Me.ToolStripValidate.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripValidate.GripMargin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripValidate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonValidatePage, Me.ToolStripButtonValidateAll})
        Me.ToolStripValidate.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripValidate.Location = New System.Drawing.Point(0, 413)
        Me.ToolStripValidate.Name = "ToolStripValidate"
        Me.ToolStripValidate.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripValidate.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripValidate.Size = New System.Drawing.Size(105, 39)
        Me.ToolStripValidate.TabIndex = 11
        '
        'ToolStripButtonValidatePage
        '
        Me.ToolStripButtonValidatePage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonValidatePage.Image = CType(resources.GetObject("ToolStripButtonValidatePage.Image"), System.Drawing.Image)
        Me.ToolStripButtonValidatePage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonValidatePage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonValidatePage.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonValidatePage.Name = "ToolStripButtonValidatePage"
        Me.ToolStripButtonValidatePage.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ToolStripButtonValidatePage.Size = New System.Drawing.Size(39, 39)
        Me.ToolStripButtonValidatePage.Tag = "it"
        Me.ToolStripButtonValidatePage.Text = "Val Pg"
        Me.ToolStripButtonValidatePage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonValidatePage.ToolTipText = "Validate Selected Page / CTRL - don't validate column bottoms; ALT - move to next p" &
    "age when successful"
        '
        'ToolStripButtonValidateAll
        '
        Me.ToolStripButtonValidateAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonValidateAll.Image = CType(resources.GetObject("ToolStripButtonValidateAll.Image"), System.Drawing.Image)
        Me.ToolStripButtonValidateAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonValidateAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonValidateAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonValidateAll.Name = "ToolStripButtonValidateAll"
        Me.ToolStripButtonValidateAll.Size = New System.Drawing.Size(39, 39)
        Me.ToolStripButtonValidateAll.Tag = "it"
        Me.ToolStripButtonValidateAll.Text = "Val All"
        Me.ToolStripButtonValidateAll.ToolTipText = "Validate All Pages / CTRL - don't validate column bottoms; ALT - also process all " &
    "following documents"
        '
        'ToolStripPlaceNotes
        '
        Me.ToolStripPlaceNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripPlaceNotes.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStripPlaceNotes.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPlaceNotes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonPlaceNotes})
        Me.ToolStripPlaceNotes.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripPlaceNotes.Location = New System.Drawing.Point(0, 379)
        Me.ToolStripPlaceNotes.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripPlaceNotes.Name = "ToolStripPlaceNotes"
        Me.ToolStripPlaceNotes.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripPlaceNotes.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripPlaceNotes.Size = New System.Drawing.Size(105, 34)
        Me.ToolStripPlaceNotes.TabIndex = 10
        '
        'ToolStripButtonPlaceNotes
        '
        Me.ToolStripButtonPlaceNotes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPlaceNotes.Image = CType(resources.GetObject("ToolStripButtonPlaceNotes.Image"), System.Drawing.Image)
        Me.ToolStripButtonPlaceNotes.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonPlaceNotes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPlaceNotes.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonPlaceNotes.Name = "ToolStripButtonPlaceNotes"
        Me.ToolStripButtonPlaceNotes.Padding = New System.Windows.Forms.Padding(18, 0, 22, 0)
        Me.ToolStripButtonPlaceNotes.Size = New System.Drawing.Size(79, 34)
        Me.ToolStripButtonPlaceNotes.Tag = "it"
        Me.ToolStripButtonPlaceNotes.Text = "Place Notes"
        Me.ToolStripButtonPlaceNotes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonPlaceNotes.ToolTipText = "Place Notes on Page / Manually place notes into the footnote frame / SHIFT - don't" &
    " validate; ALT - also process all following pages"
        '
        'ToolStripMoveNote
        '
        Me.ToolStripMoveNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripMoveNote.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStripMoveNote.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMoveNote.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripMoveNote.Location = New System.Drawing.Point(0, 379)
        Me.ToolStripMoveNote.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripMoveNote.Name = "ToolStripMoveNote"
        Me.ToolStripMoveNote.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripMoveNote.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripMoveNote.Size = New System.Drawing.Size(105, 0)
        Me.ToolStripMoveNote.TabIndex = 9
        '
        'ToolStripStudyBible
        '
        Me.ToolStripStudyBible.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripStudyBible.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonSBSplitNotesFrame, Me.ToolStripButtonSBMoveNote})
        Me.ToolStripStudyBible.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripStudyBible.Location = New System.Drawing.Point(0, 342)
        Me.ToolStripStudyBible.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripStudyBible.Name = "ToolStripStudyBible"
        Me.ToolStripStudyBible.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripStudyBible.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripStudyBible.Size = New System.Drawing.Size(105, 37)
        Me.ToolStripStudyBible.TabIndex = 8
        '
        'ToolStripButtonSBSplitNotesFrame
        '
        Me.ToolStripButtonSBSplitNotesFrame.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSBSplitNotesFrame.Image = CType(resources.GetObject("ToolStripButtonSBSplitNotesFrame.Image"), System.Drawing.Image)
        Me.ToolStripButtonSBSplitNotesFrame.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonSBSplitNotesFrame.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSBSplitNotesFrame.Name = "ToolStripButtonSBSplitNotesFrame"
        Me.ToolStripButtonSBSplitNotesFrame.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.ToolStripButtonSBSplitNotesFrame.Size = New System.Drawing.Size(40, 34)
        Me.ToolStripButtonSBSplitNotesFrame.Tag = "it"
        Me.ToolStripButtonSBSplitNotesFrame.Text = "Split Notes"
        Me.ToolStripButtonSBSplitNotesFrame.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonSBSplitNotesFrame.ToolTipText = "Split Notes in Selected Note Frame across pages in spread / CTRL - Undo Split Note"
        '
        'ToolStripButtonSBMoveNote
        '
        Me.ToolStripButtonSBMoveNote.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSBMoveNote.Image = CType(resources.GetObject("ToolStripButtonSBMoveNote.Image"), System.Drawing.Image)
        Me.ToolStripButtonSBMoveNote.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonSBMoveNote.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSBMoveNote.Name = "ToolStripButtonSBMoveNote"
        Me.ToolStripButtonSBMoveNote.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ToolStripButtonSBMoveNote.Size = New System.Drawing.Size(37, 34)
        Me.ToolStripButtonSBMoveNote.Tag = "it"
        Me.ToolStripButtonSBMoveNote.Text = "Move Note"
        Me.ToolStripButtonSBMoveNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonSBMoveNote.ToolTipText = "Move a Note - move the hidden note text to another page"
        '
        'ToolStripImportPic
        '
        Me.ToolStripImportPic.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripImportPic.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStripImportPic.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonImportPic})
        Me.ToolStripImportPic.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripImportPic.Location = New System.Drawing.Point(0, 304)
        Me.ToolStripImportPic.Name = "ToolStripImportPic"
        Me.ToolStripImportPic.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripImportPic.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripImportPic.Size = New System.Drawing.Size(105, 38)
        Me.ToolStripImportPic.TabIndex = 7
        '
        'ToolStripButtonImportPic
        '
        Me.ToolStripButtonImportPic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonImportPic.Image = CType(resources.GetObject("ToolStripButtonImportPic.Image"), System.Drawing.Image)
        Me.ToolStripButtonImportPic.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonImportPic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonImportPic.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonImportPic.Name = "ToolStripButtonImportPic"
        Me.ToolStripButtonImportPic.Padding = New System.Windows.Forms.Padding(17, 0, 18, 0)
        Me.ToolStripButtonImportPic.Size = New System.Drawing.Size(76, 38)
        Me.ToolStripButtonImportPic.Tag = "it"
        Me.ToolStripButtonImportPic.Text = "Imp Pic"
        Me.ToolStripButtonImportPic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonImportPic.ToolTipText = "Import Pictures/Illustrations on Selected Page"
        '
        'ToolStripRule
        '
        Me.ToolStripRule.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripRule.GripMargin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripRule.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonRebuildRulePg, Me.ToolStripButtonRebuildRuleAll})
        Me.ToolStripRule.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripRule.Location = New System.Drawing.Point(0, 209)
        Me.ToolStripRule.Name = "ToolStripRule"
        Me.ToolStripRule.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripRule.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripRule.Size = New System.Drawing.Size(105, 38)
        Me.ToolStripRule.TabIndex = 6
        '
        'ToolStripButtonRebuildRulePg
        '
        Me.ToolStripButtonRebuildRulePg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRebuildRulePg.Image = CType(resources.GetObject("ToolStripButtonRebuildRulePg.Image"), System.Drawing.Image)
        Me.ToolStripButtonRebuildRulePg.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRebuildRulePg.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRebuildRulePg.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonRebuildRulePg.Name = "ToolStripButtonRebuildRulePg"
        Me.ToolStripButtonRebuildRulePg.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.ToolStripButtonRebuildRulePg.Size = New System.Drawing.Size(41, 37)
        Me.ToolStripButtonRebuildRulePg.Tag = "it"
        Me.ToolStripButtonRebuildRulePg.Text = "Rebuild Rul"
        Me.ToolStripButtonRebuildRulePg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonRebuildRulePg.ToolTipText = "Rebuild Gutter Rule on Selected Page"
        '
        'ToolStripButtonRebuildRuleAll
        '
        Me.ToolStripButtonRebuildRuleAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRebuildRuleAll.Image = CType(resources.GetObject("ToolStripButtonRebuildRuleAll.Image"), System.Drawing.Image)
        Me.ToolStripButtonRebuildRuleAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRebuildRuleAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRebuildRuleAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonRebuildRuleAll.Name = "ToolStripButtonRebuildRuleAll"
        Me.ToolStripButtonRebuildRuleAll.Size = New System.Drawing.Size(36, 38)
        Me.ToolStripButtonRebuildRuleAll.Tag = "it"
        Me.ToolStripButtonRebuildRuleAll.Text = "Rebuild All"
        Me.ToolStripButtonRebuildRuleAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonRebuildRuleAll.ToolTipText = "Rebuild Gutter Rule on All Pages / ALT - also process all following documents"
        '
        'ToolStripExMarginalVerses
        '
        Me.ToolStripExMarginalVerses.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripExMarginalVerses.GripMargin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripExMarginalVerses.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonExMarginalVerses, Me.ToolStripButtonExMarginalVersesAll})
        Me.ToolStripExMarginalVerses.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripExMarginalVerses.Location = New System.Drawing.Point(0, 247)
        Me.ToolStripExMarginalVerses.Name = "ToolStripExMarginalVerses"
        Me.ToolStripExMarginalVerses.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripExMarginalVerses.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripExMarginalVerses.Size = New System.Drawing.Size(105, 57)
        Me.ToolStripExMarginalVerses.TabIndex = 7
        '
        'ToolStripButtonExMarginalVerses
        '
        Me.ToolStripButtonExMarginalVerses.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonExMarginalVerses.Image = CType(resources.GetObject("ToolStripButtonExMarginalVerses.Image"), System.Drawing.Image)
        Me.ToolStripButtonExMarginalVerses.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonExMarginalVerses.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExMarginalVerses.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonExMarginalVerses.Name = "ToolStripButtonExMarginalVerses"
        Me.ToolStripButtonExMarginalVerses.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.ToolStripButtonExMarginalVerses.Size = New System.Drawing.Size(41, 35)
        Me.ToolStripButtonExMarginalVerses.Tag = "it"
        Me.ToolStripButtonExMarginalVerses.Text = "Rebuild MV"
        Me.ToolStripButtonExMarginalVerses.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonExMarginalVerses.ToolTipText = "Rebuild Verses in Margin"
        '
        'ToolStripButtonExMarginalVersesAll
        '
        Me.ToolStripButtonExMarginalVersesAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonExMarginalVersesAll.Image = CType(resources.GetObject("ToolStripButtonExMarginalVersesAll.Image"), System.Drawing.Image)
        Me.ToolStripButtonExMarginalVersesAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonExMarginalVersesAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExMarginalVersesAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonExMarginalVersesAll.Name = "ToolStripButtonExMarginalVersesAll"
        Me.ToolStripButtonExMarginalVersesAll.Size = New System.Drawing.Size(35, 38)
        Me.ToolStripButtonExMarginalVersesAll.Tag = "it"
        Me.ToolStripButtonExMarginalVersesAll.Text = "Rebuild All"
        Me.ToolStripButtonExMarginalVersesAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonExMarginalVersesAll.ToolTipText = "Rebuild Verses in Margin on All Pages / ALT - also process all following documents"
        '
        'ToolStripUpdateHeader
        '
        Me.ToolStripUpdateHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripUpdateHeader.GripMargin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripUpdateHeader.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonUpdateHeaderPage, Me.ToolStripButtonUpdateHeaderAll})
        Me.ToolStripUpdateHeader.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripUpdateHeader.Location = New System.Drawing.Point(0, 167)
        Me.ToolStripUpdateHeader.Name = "ToolStripUpdateHeader"
        Me.ToolStripUpdateHeader.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.ToolStripUpdateHeader.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripUpdateHeader.Size = New System.Drawing.Size(105, 42)
        Me.ToolStripUpdateHeader.TabIndex = 5
        '
        'ToolStripButtonUpdateHeaderPage
        '
        Me.ToolStripButtonUpdateHeaderPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUpdateHeaderPage.Image = CType(resources.GetObject("ToolStripButtonUpdateHdrPage.Image"), System.Drawing.Image)
        Me.ToolStripButtonUpdateHeaderPage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonUpdateHeaderPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUpdateHeaderPage.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonUpdateHeaderPage.Name = "ToolStripButtonUpdateHeaderPage"
        Me.ToolStripButtonUpdateHeaderPage.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.ToolStripButtonUpdateHeaderPage.Size = New System.Drawing.Size(41, 35)
        Me.ToolStripButtonUpdateHeaderPage.Tag = "it"
        Me.ToolStripButtonUpdateHeaderPage.Text = "Upd Header"
        Me.ToolStripButtonUpdateHeaderPage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonUpdateHeaderPage.ToolTipText = "Update header on Selected Page"
        '
        'ToolStripButtonUpdateHeaderAll
        '
        Me.ToolStripButtonUpdateHeaderAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUpdateHeaderAll.Image = CType(resources.GetObject("ToolStripButtonUpdateHdrAll.Image"), System.Drawing.Image)
        Me.ToolStripButtonUpdateHeaderAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonUpdateHeaderAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUpdateHeaderAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonUpdateHeaderAll.Name = "ToolStripButtonUpdateHeaderAll"
        Me.ToolStripButtonUpdateHeaderAll.Size = New System.Drawing.Size(35, 38)
        Me.ToolStripButtonUpdateHeaderAll.Tag = "it"
        Me.ToolStripButtonUpdateHeaderAll.Text = "Upd All"
        Me.ToolStripButtonUpdateHeaderAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonUpdateHeaderAll.ToolTipText = "Update Header on All Pages / ALT - also process all following documents"
        '
        'ToolStripAdjust
        '
        Me.ToolStripAdjust.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripAdjust.GripMargin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripAdjust.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAdjustPage, Me.ToolStripButtonAdjustAll})
        Me.ToolStripAdjust.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripAdjust.Location = New System.Drawing.Point(0, 132)
        Me.ToolStripAdjust.Name = "ToolStripAdjust"
        Me.ToolStripAdjust.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripAdjust.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripAdjust.Size = New System.Drawing.Size(105, 35)
        Me.ToolStripAdjust.TabIndex = 4
        '
        'ToolStripButtonAdjustPage
        '
        Me.ToolStripButtonAdjustPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAdjustPage.Image = CType(resources.GetObject("ToolStripButtonAdjustPage.Image"), System.Drawing.Image)
        Me.ToolStripButtonAdjustPage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonAdjustPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAdjustPage.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonAdjustPage.Name = "ToolStripButtonAdjustPage"
        Me.ToolStripButtonAdjustPage.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.ToolStripButtonAdjustPage.Size = New System.Drawing.Size(38, 35)
        Me.ToolStripButtonAdjustPage.Tag = "it"
        Me.ToolStripButtonAdjustPage.Text = "Adj Pg"
        Me.ToolStripButtonAdjustPage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonAdjustPage.ToolTipText = "Adjust Selected Page / CTRL - reset page before adjusting; SHIFT - adjust without " &
    "shrinking; ALT - move to next page when successful"
        '
        'ToolStripButtonAdjustAll
        '
        Me.ToolStripButtonAdjustAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAdjustAll.Image = CType(resources.GetObject("ToolStripButtonAdjustAll.Image"), System.Drawing.Image)
        Me.ToolStripButtonAdjustAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonAdjustAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAdjustAll.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButtonAdjustAll.Name = "ToolStripButtonAdjustAll"
        Me.ToolStripButtonAdjustAll.Size = New System.Drawing.Size(35, 35)
        Me.ToolStripButtonAdjustAll.Tag = "it"
        Me.ToolStripButtonAdjustAll.Text = "Adj All"
        Me.ToolStripButtonAdjustAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonAdjustAll.ToolTipText = "Adjust All Pages / CTRL - reset pages before adjusting; SHIFT - don't stop if vali" &
    "date fails; ALT - also process all following documents"
        '
        'ToolStripPages
        '
        Me.ToolStripPages.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripPages.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonPageShrink, Me.ToolStripButtonPageExpand, Me.ToolStripButtonPageReset})
        Me.ToolStripPages.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripPages.Location = New System.Drawing.Point(0, 98)
        Me.ToolStripPages.Name = "ToolStripPages"
        Me.ToolStripPages.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripPages.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripPages.Size = New System.Drawing.Size(105, 34)
        Me.ToolStripPages.TabIndex = 3
        '
        'ToolStripButtonPageShrink
        '
        Me.ToolStripButtonPageShrink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPageShrink.Image = CType(resources.GetObject("ToolStripButtonPageShrink.Image"), System.Drawing.Image)
        Me.ToolStripButtonPageShrink.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonPageShrink.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonPageShrink.Name = "ToolStripButtonPageShrink"
        Me.ToolStripButtonPageShrink.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.ToolStripButtonPageShrink.Size = New System.Drawing.Size(28, 29)
        Me.ToolStripButtonPageShrink.ToolTipText = "Shrink Page / SHIFT - don't validate"
        '
        'ToolStripButtonPageExpand
        '
        Me.ToolStripButtonPageExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPageExpand.Image = CType(resources.GetObject("ToolStripButtonPageExpand.Image"), System.Drawing.Image)
        Me.ToolStripButtonPageExpand.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonPageExpand.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonPageExpand.Name = "ToolStripButtonPageExpand"
        Me.ToolStripButtonPageExpand.Size = New System.Drawing.Size(24, 29)
        Me.ToolStripButtonPageExpand.ToolTipText = "Expand Page / SHIFT - don't validate"
        '
        'ToolStripButtonPageReset
        '
        Me.ToolStripButtonPageReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPageReset.Image = CType(resources.GetObject("ToolStripButtonPageReset.Image"), System.Drawing.Image)
        Me.ToolStripButtonPageReset.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonPageReset.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonPageReset.Name = "ToolStripButtonPageReset"
        Me.ToolStripButtonPageReset.Size = New System.Drawing.Size(24, 29)
        Me.ToolStripButtonPageReset.ToolTipText = "Reset Page / SHIFT - don't validate; ALT - also process all following pages; CTRL " &
    "- only reset column height (diglot)"
        '
        'ToolStripCols
        '
        Me.ToolStripCols.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripCols.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonColShrink, Me.ToolStripButtonColExpand, Me.ToolStripButtonColReset})
        Me.ToolStripCols.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripCols.Location = New System.Drawing.Point(0, 64)
        Me.ToolStripCols.Name = "ToolStripCols"
        Me.ToolStripCols.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripCols.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripCols.Size = New System.Drawing.Size(105, 34)
        Me.ToolStripCols.TabIndex = 2
        '
        'ToolStripButtonColShrink
        '
        Me.ToolStripButtonColShrink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonColShrink.Image = CType(resources.GetObject("ToolStripButtonColShrink.Image"), System.Drawing.Image)
        Me.ToolStripButtonColShrink.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonColShrink.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonColShrink.Name = "ToolStripButtonColShrink"
        Me.ToolStripButtonColShrink.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.ToolStripButtonColShrink.Size = New System.Drawing.Size(28, 29)
        Me.ToolStripButtonColShrink.ToolTipText = "Shrink Column / CTRL shrink until a line is pulled from next column; SHIFT - don'" &
    "t validate"
        '
        'ToolStripButtonColExpand
        '
        Me.ToolStripButtonColExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonColExpand.Image = CType(resources.GetObject("ToolStripButtonColExpand.Image"), System.Drawing.Image)
        Me.ToolStripButtonColExpand.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonColExpand.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonColExpand.Name = "ToolStripButtonColExpand"
        Me.ToolStripButtonColExpand.Size = New System.Drawing.Size(24, 29)
        Me.ToolStripButtonColExpand.ToolTipText = "Expand Column / CTRL expand until a line is pushed to next column; SHIFT - don't v" &
    "alidate"
        '
        'ToolStripButtonColReset
        '
        Me.ToolStripButtonColReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonColReset.Image = CType(resources.GetObject("ToolStripButtonColReset.Image"), System.Drawing.Image)
        Me.ToolStripButtonColReset.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonColReset.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonColReset.Name = "ToolStripButtonColReset"
        Me.ToolStripButtonColReset.Size = New System.Drawing.Size(24, 29)
        Me.ToolStripButtonColReset.ToolTipText = "Reset Column / SHIFT - don't validate; CTRL - only reset column height (diglot)"
        '
        'ToolStripParas
        '
        Me.ToolStripParas.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.ToolStripParas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonParaShrink, Me.ToolStripButtonParaExpand, Me.ToolStripButtonParaReset})
        Me.ToolStripParas.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripParas.Location = New System.Drawing.Point(0, 30)
        Me.ToolStripParas.Name = "ToolStripParas"
        Me.ToolStripParas.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ToolStripParas.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripParas.Size = New System.Drawing.Size(105, 34)
        Me.ToolStripParas.TabIndex = 1
        '
        'ToolStripButtonParaShrink
        '
        Me.ToolStripButtonParaShrink.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripButtonParaShrink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonParaShrink.Image = CType(resources.GetObject("ToolStripButtonParaShrink.Image"), System.Drawing.Image)
        Me.ToolStripButtonParaShrink.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonParaShrink.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonParaShrink.Name = "ToolStripButtonParaShrink"
        Me.ToolStripButtonParaShrink.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.ToolStripButtonParaShrink.Size = New System.Drawing.Size(28, 29)
        Me.ToolStripButtonParaShrink.ToolTipText = "Shrink Paragraph / SHIFT - don't validate"
        '
        'ToolStripButtonParaExpand
        '
        Me.ToolStripButtonParaExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonParaExpand.Image = CType(resources.GetObject("ToolStripButtonParaExpand.Image"), System.Drawing.Image)
        Me.ToolStripButtonParaExpand.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonParaExpand.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonParaExpand.Name = "ToolStripButtonParaExpand"
        Me.ToolStripButtonParaExpand.Size = New System.Drawing.Size(24, 29)
        Me.ToolStripButtonParaExpand.ToolTipText = "Expand Paragraph / SHIFT - don't validate"
        '
        'ToolStripButtonParaReset
        '
        Me.ToolStripButtonParaReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonParaReset.Image = CType(resources.GetObject("ToolStripButtonParaReset.Image"), System.Drawing.Image)
        Me.ToolStripButtonParaReset.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonParaReset.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonParaReset.Name = "ToolStripButtonParaReset"
        Me.ToolStripButtonParaReset.Size = New System.Drawing.Size(24, 29)
        Me.ToolStripButtonParaReset.ToolTipText = "Reset Paragraph / SHIFT - don't validate"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.CanOverflow = False
        Me.MenuStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.MenuStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolStripMenuItem, Me.ToolStripMenuItemMinimize})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(105, 30)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuToolStripMenuItem
        '
        Me.MenuToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ViewToolStripMenuItem, Me.GoToToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem, Me.ToolStripSeparator4, Me.ExitToolStripMenuItem})
        Me.MenuToolStripMenuItem.Name = "MenuToolStripMenuItem"
        Me.MenuToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0)
        Me.MenuToolStripMenuItem.Size = New System.Drawing.Size(43, 19)
        Me.MenuToolStripMenuItem.Text = "&Menu"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateInDesignDocumentsToolStripMenuItem, Me.OpenJobToolStripMenuItem, Me.OpenInDesignToolStripMenuItem, Me.ImportPA5xJobToolStripMenuItem, Me.CopyJobToolStripMenuItem, Me.DeleteJobsToolStripMenuItem, Me.RestoreJobSafeToolStripMenuItem, Me.ExportStylesToCurrentStylesheetToolStripMenuItem, Me.ExportToUSFMToolStripMenuItem, Me.ToolStripSeparator3, Me.SaveNoteFrameEditsSelectedPageToolStripMenuItem, Me.SaveNoteFrameEditsAllPagesToolStripMenuItem, Me.SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'CreateInDesignDocumentsToolStripMenuItem
        '
        Me.CreateInDesignDocumentsToolStripMenuItem.Name = "CreateInDesignDocumentsToolStripMenuItem"
        Me.CreateInDesignDocumentsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.CreateInDesignDocumentsToolStripMenuItem.Size = New System.Drawing.Size(438, 22)
        Me.CreateInDesignDocumentsToolStripMenuItem.Text = "&Open / Edit Job..."
        '
        'OpenJobToolStripMenuItem
        '
        Me.OpenJobToolStripMenuItem.Name = "OpenJobToolStripMenuItem"
        Me.OpenJobToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenJobToolStripMenuItem.Size = New System.Drawing.Size(389, 22)
        Me.OpenJobToolStripMenuItem.Text = "Open &Job in InDesign..."
        '
        'ImportPA5xJobToolStripMenuItem
        '
        Me.ImportPA5xJobToolStripMenuItem.Name = "ImportPA5xJobToolStripMenuItem"
        Me.ImportPA5xJobToolStripMenuItem.Size = New System.Drawing.Size(389, 22)
        Me.ImportPA5xJobToolStripMenuItem.Text = "Import PA 5.x Job..."
        '
        'CopyJobToolStripMenuItem
        '
        Me.CopyJobToolStripMenuItem.Name = "CopyJobToolStripMenuItem"
        Me.CopyJobToolStripMenuItem.Size = New System.Drawing.Size(389, 22)
        Me.CopyJobToolStripMenuItem.Text = "&Copy Job..."
        '
        'DeleteJobsToolStripMenuItem
        '
        Me.DeleteJobsToolStripMenuItem.Name = "DeleteJobsToolStripMenuItem"
        Me.DeleteJobsToolStripMenuItem.Size = New System.Drawing.Size(438, 22)
        Me.DeleteJobsToolStripMenuItem.Text = "Delete Job(s)..."
        '
        'RestoreJobSafeToolStripMenuItem
        '
        Me.RestoreJobSafeToolStripMenuItem.Name = "RestoreJobSafeToolStripMenuItem"
        Me.RestoreJobSafeToolStripMenuItem.Size = New System.Drawing.Size(389, 22)
        Me.RestoreJobSafeToolStripMenuItem.Text = "Restore Job..."
        '
        'ExportStylesToCurrentStylesheetToolStripMenuItem
        '
        Me.ExportStylesToCurrentStylesheetToolStripMenuItem.Name = "ExportStylesToCurrentStylesheetToolStripMenuItem"
        Me.ExportStylesToCurrentStylesheetToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExportStylesToCurrentStylesheetToolStripMenuItem.Size = New System.Drawing.Size(438, 22)
        Me.ExportStylesToCurrentStylesheetToolStripMenuItem.Text = "Export &Styles to Current.txt"
        '
        'ExportToUSFMToolStripMenuItem
        '
        Me.ExportToUSFMToolStripMenuItem.Name = "ExportToUSFMToolStripMenuItem"
        Me.ExportToUSFMToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.ExportToUSFMToolStripMenuItem.Size = New System.Drawing.Size(438, 22)
        Me.ExportToUSFMToolStripMenuItem.Text = "Export InDesign &Documents to Paratext project..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(435, 6)
        '
        'SaveNoteFrameEditsSelectedPageToolStripMenuItem
        '
        Me.SaveNoteFrameEditsSelectedPageToolStripMenuItem.Name = "SaveNoteFrameEditsSelectedPageToolStripMenuItem"
        Me.SaveNoteFrameEditsSelectedPageToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveNoteFrameEditsSelectedPageToolStripMenuItem.Size = New System.Drawing.Size(438, 22)
        Me.SaveNoteFrameEditsSelectedPageToolStripMenuItem.Text = "&Save Note Frame Edits - Selected Page"
        '
        'SaveNoteFrameEditsAllPagesToolStripMenuItem
        '
        Me.SaveNoteFrameEditsAllPagesToolStripMenuItem.Name = "SaveNoteFrameEditsAllPagesToolStripMenuItem"
        Me.SaveNoteFrameEditsAllPagesToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.SaveNoteFrameEditsAllPagesToolStripMenuItem.Size = New System.Drawing.Size(438, 22)
        Me.SaveNoteFrameEditsAllPagesToolStripMenuItem.Text = "Save Note Frame Edits - All Pages"
        '
        'SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem
        '
        Me.SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Name = "SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem"
        Me.SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Size = New System.Drawing.Size(438, 22)
        Me.SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem.Text = "Save Note Frame Edits - All Pages/Continue to Next Book(s)"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditAllChangesFilesToolStripMenuItem, Me.ToolStripSeparator12, Me.EditChangestxtToolStripMenuItem, Me.EditUndoChangestxtToolStripMenuItem, Me.EditFinalChangestxtToolStripMenuItem, Me.EditHeaderChangestxtToolStripMenuItem, Me.EditCaptionChangestxtToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'EditAllChangesFilesToolStripMenuItem
        '
        Me.EditAllChangesFilesToolStripMenuItem.Name = "EditAllChangesFilesToolStripMenuItem"
        Me.EditAllChangesFilesToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EditAllChangesFilesToolStripMenuItem.Text = "Edit All Changes Files..."
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(210, 6)
        '
        'EditChangestxtToolStripMenuItem
        '
        Me.EditChangestxtToolStripMenuItem.Name = "EditChangestxtToolStripMenuItem"
        Me.EditChangestxtToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EditChangestxtToolStripMenuItem.Text = "Edit Changes.txt..."
        '
        'EditUndoChangestxtToolStripMenuItem
        '
        Me.EditUndoChangestxtToolStripMenuItem.Name = "EditUndoChangestxtToolStripMenuItem"
        Me.EditUndoChangestxtToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EditUndoChangestxtToolStripMenuItem.Text = "Edit UndoChanges.txt..."
        '
        'EditFinalChangestxtToolStripMenuItem
        '
        Me.EditFinalChangestxtToolStripMenuItem.Name = "EditFinalChangestxtToolStripMenuItem"
        Me.EditFinalChangestxtToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EditFinalChangestxtToolStripMenuItem.Text = "Edit FinalChanges.txt..."
        '
        'EditHeaderChangestxtToolStripMenuItem
        '
        Me.EditHeaderChangestxtToolStripMenuItem.Name = "EditHeaderChangestxtToolStripMenuItem"
        Me.EditHeaderChangestxtToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EditHeaderChangestxtToolStripMenuItem.Text = "Edit HeaderChanges.txt..."
        '
        'EditCaptionChangestxtToolStripMenuItem
        '
        Me.EditCaptionChangestxtToolStripMenuItem.Name = "EditCaptionChangestxtToolStripMenuItem"
        Me.EditCaptionChangestxtToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EditCaptionChangestxtToolStripMenuItem.Text = "Edit CaptionChanges.txt..."
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowIconsToolStripMenuItem, Me.ChangeUserInterfaceToolStripMenuItem, Me.RefreshToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'ShowIconsToolStripMenuItem
        '
        Me.ShowIconsToolStripMenuItem.Checked = True
        Me.ShowIconsToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowIconsToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShowIconsToolStripMenuItem.Name = "ShowIconsToolStripMenuItem"
        Me.ShowIconsToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.ShowIconsToolStripMenuItem.Text = "Show Icons"
        '
        'ChangeUserInterfaceToolStripMenuItem
        '
        Me.ChangeUserInterfaceToolStripMenuItem.Name = "ChangeUserInterfaceToolStripMenuItem"
        Me.ChangeUserInterfaceToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.ChangeUserInterfaceToolStripMenuItem.Text = "Change User Interface Language..."
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh Toolbar Buttons"
        '
        'GoToToolStripMenuItem
        '
        Me.GoToToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChapterVerseToolStripMenuItem})
        Me.GoToToolStripMenuItem.Name = "GoToToolStripMenuItem"
        Me.GoToToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.GoToToolStripMenuItem.Text = "&Go To"
        '
        'ChapterVerseToolStripMenuItem
        '
        Me.ChapterVerseToolStripMenuItem.Name = "ChapterVerseToolStripMenuItem"
        Me.ChapterVerseToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.ChapterVerseToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.ChapterVerseToolStripMenuItem.Text = "&Chapter/Verse..."
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateDiglotWhiteSpaceReportToolStripMenuItem, Me.CreateFigureReportToolStripMenuItem, Me.ViewIgnoredProblemsLogToolStripMenuItem, Me.ToolStripSeparator7, Me.AdjustPicturesToolStripMenuItem, Me.IncreaseSizeOfPicture, Me.DecreaseSizeOfPicture, Me.LibraryManagerToolStripMenuItem, Me.ToolStripSeparator11, Me.OptionsToolStripMenuItem, Me.JobSettingsandAdjustmentOverridesToolStripMenuItem, Me.ToolStripSeparator10, Me.EditDocXmpDataToolStripMenuItem, Me.HighlightViolationsToolStripMenuItem, Me.DetermineInDesignFileVersionToolStripMenuItem, Me.PrepareAndSubmitPODBundleToolStripMenuItem, Me.ThrowExceptionToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'CreateDiglotWhiteSpaceReportToolStripMenuItem
        '
        Me.CreateDiglotWhiteSpaceReportToolStripMenuItem.Name = "CreateDiglotWhiteSpaceReportToolStripMenuItem"
        Me.CreateDiglotWhiteSpaceReportToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.CreateDiglotWhiteSpaceReportToolStripMenuItem.Text = "Create Diglot &White Space Report..."
        '
        'CreateFigureReportToolStripMenuItem
        '
        Me.CreateFigureReportToolStripMenuItem.Name = "CreateFigureReportToolStripMenuItem"
        Me.CreateFigureReportToolStripMenuItem.Size = New System.Drawing.Size(274, 22)
        Me.CreateFigureReportToolStripMenuItem.Text = "Create &Figure Report"
        '
        'ViewIgnoredProblemsLogToolStripMenuItem
        '
        Me.ViewIgnoredProblemsLogToolStripMenuItem.Name = "ViewIgnoredProblemsLogToolStripMenuItem"
        Me.ViewIgnoredProblemsLogToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.ViewIgnoredProblemsLogToolStripMenuItem.Text = "&View Ignored Problems Log..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(278, 6)
        '
        'AdjustPicturesToolStripMenuItem
        '
        Me.AdjustPicturesToolStripMenuItem.Name = "AdjustPicturesToolStripMenuItem"
        Me.AdjustPicturesToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.AdjustPicturesToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.AdjustPicturesToolStripMenuItem.Text = "A&djust Pictures..."
        '
        'IncreaseSizeOfPicture
        '
        Me.IncreaseSizeOfPicture.Name = "IncreaseSizeOfPicure"
        Me.IncreaseSizeOfPicture.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Up), System.Windows.Forms.Keys)
        Me.IncreaseSizeOfPicture.Size = New System.Drawing.Size(281, 22)
        Me.IncreaseSizeOfPicture.Text = "Increase Size Of Picture"
        Me.IncreaseSizeOfPicture.Visible = False
        '
        'DecreaseSizeOfPicture
        '
        Me.DecreaseSizeOfPicture.Name = "DecreaseSizeOfPicure"
        Me.DecreaseSizeOfPicture.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Down), System.Windows.Forms.Keys)
        Me.DecreaseSizeOfPicture.Size = New System.Drawing.Size(281, 22)
        Me.DecreaseSizeOfPicture.Text = "Decrease Size Of Picture"
        Me.DecreaseSizeOfPicture.Visible = False
        '
        'LibraryManagerToolStripMenuItem
        '
        Me.LibraryManagerToolStripMenuItem.Name = "LibraryManagerToolStripMenuItem"
        Me.LibraryManagerToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.LibraryManagerToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.LibraryManagerToolStripMenuItem.Text = "Library Manager..."
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(278, 6)
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.OptionsToolStripMenuItem.Text = "&Options..."
        '
        'JobSettingsandAdjustmentOverridesToolStripMenuItem
        '
        Me.JobSettingsandAdjustmentOverridesToolStripMenuItem.Name = "JobSettingsandAdjustmentOverridesToolStripMenuItem"
        Me.JobSettingsandAdjustmentOverridesToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl-J"
        Me.JobSettingsandAdjustmentOverridesToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.J), System.Windows.Forms.Keys)
        Me.JobSettingsandAdjustmentOverridesToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.JobSettingsandAdjustmentOverridesToolStripMenuItem.Text = "&Job Settings (and Adjust Overrides)..."
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(278, 6)
        '
        'EditDocXmpDataToolStripMenuItem
        '
        Me.EditDocXmpDataToolStripMenuItem.Name = "EditDocXmpDataToolStripMenuItem"
        Me.EditDocXmpDataToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.EditDocXmpDataToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.EditDocXmpDataToolStripMenuItem.Text = "Edit Doc Xmp Data"
        Me.EditDocXmpDataToolStripMenuItem.Visible = False
        '
        'HighlightViolationsToolStripMenuItem
        '
        Me.HighlightViolationsToolStripMenuItem.Name = "HighlightViolationsToolStripMenuItem"
        Me.HighlightViolationsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.HighlightViolationsToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.HighlightViolationsToolStripMenuItem.Text = "Edit Doc Xmp Data"
        Me.HighlightViolationsToolStripMenuItem.Visible = False
        '
        'DetermineInDesignFileVersionToolStripMenuItem
        '
        Me.DetermineInDesignFileVersionToolStripMenuItem.Name = "DetermineInDesignFileVersionToolStripMenuItem"
        Me.DetermineInDesignFileVersionToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.DetermineInDesignFileVersionToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.DetermineInDesignFileVersionToolStripMenuItem.Text = "Report InDesign File Version..."
        '
        'PrepareAndSubmitPODBundleToolStripMenuItem
        '
        Me.PrepareAndSubmitPODBundleToolStripMenuItem.Name = "PrepareAndSubmitPODBundleToolStripMenuItem"
        Me.PrepareAndSubmitPODBundleToolStripMenuItem.Size = New System.Drawing.Size(274, 22)
        Me.PrepareAndSubmitPODBundleToolStripMenuItem.Text = "Prepare and Submit POD Bundle..."
        '
        'ThrowExceptionToolStripMenuItem
        '
        Me.ThrowExceptionToolStripMenuItem.Name = "ThrowExceptionToolStripMenuItem"
        Me.ThrowExceptionToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.ThrowExceptionToolStripMenuItem.Size = New System.Drawing.Size(278, 22)
        Me.ThrowExceptionToolStripMenuItem.Text = "Throw Exception..."
        Me.ThrowExceptionToolStripMenuItem.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WhatsNewToolStripMenuItem, Me.UserManualToolStripMenuItem, Me.MeasurementUnitsToolStripMenuItem, Me.UpdateHelpToolStripMenuItem, Me.ToolStripSeparator5, Me.ReportAProblemToolStripMenuItem, Me.BackupJobToolStripMenuItem, Me.ToolStripSeparator6, Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem, Me.CheckForUpdatesToolStripMenuItem, Me.UpdateEmailAddressToolStripMenuItem, Me.AboutToolStripMenuItem, Me.AdvancedToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'WhatsNewToolStripMenuItem
        '
        Me.WhatsNewToolStripMenuItem.Name = "WhatsNewToolStripMenuItem"
        Me.WhatsNewToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.WhatsNewToolStripMenuItem.Text = "What's New..."
        '
        'UserManualToolStripMenuItem
        '
        Me.UserManualToolStripMenuItem.Name = "UserManualToolStripMenuItem"
        Me.UserManualToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.UserManualToolStripMenuItem.Text = "&User Manual..."
        '
        'MeasurementUnitsToolStripMenuItem
        '
        Me.MeasurementUnitsToolStripMenuItem.Name = "MeasurementUnitsToolStripMenuItem"
        Me.MeasurementUnitsToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.MeasurementUnitsToolStripMenuItem.Text = "Help on Measurement Units..."
        '
        'UpdateHelpToolStripMenuItem
        '
        Me.UpdateHelpToolStripMenuItem.Name = "UpdateHelpToolStripMenuItem"
        Me.UpdateHelpToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.UpdateHelpToolStripMenuItem.Text = "Update Help"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(298, 6)
        '
        'ReportAProblemToolStripMenuItem
        '
        Me.ReportAProblemToolStripMenuItem.Name = "ReportAProblemToolStripMenuItem"
        Me.ReportAProblemToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.ReportAProblemToolStripMenuItem.Text = "Report a Problem..."
        '
        'BackupJobToolStripMenuItem
        '
        Me.BackupJobToolStripMenuItem.Name = "BackupJobToolStripMenuItem"
        Me.BackupJobToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.BackupJobToolStripMenuItem.Text = "Create Debug Backup..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(298, 6)
        '
        'AutomaticallyUpdatePublishingAssistantToolStripMenuItem
        '
        Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Name = "AutomaticallyUpdatePublishingAssistantToolStripMenuItem"
        Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.AutomaticallyUpdatePublishingAssistantToolStripMenuItem.Text = "Automatically Update Publishing Assistant"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check for Program Updates"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.AboutToolStripMenuItem.Text = "&About Publishing Assistant..."
        '
        'AdvancedToolStripMenuItem
        '
        Me.AdvancedToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RestoreJobToolStripMenuItem, Me.ToolStripSeparator9, Me.ReleaseStageToolStripMenuItem, Me.ViewTraceLogToolStripMenuItem, Me.ToolStripSeparator8, Me.EditDocumentMetadataToolStripMenuItem, Me.ProduceAugmentedRealityJSONToolStripMenuItem, Me.RevertJobToPrePA5StateToolStripMenuItem, Me.ResetIllustrationTagsToolStripMenuItem})
        Me.AdvancedToolStripMenuItem.Name = "AdvancedToolStripMenuItem"
        Me.AdvancedToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.AdvancedToolStripMenuItem.Text = "Advanced"
        '
        'RestoreJobToolStripMenuItem
        '
        Me.RestoreJobToolStripMenuItem.Name = "RestoreJobToolStripMenuItem"
        Me.RestoreJobToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.RestoreJobToolStripMenuItem.Size = New System.Drawing.Size(377, 22)
        Me.RestoreJobToolStripMenuItem.Text = "Restore Debug Backup.(Dangerous) ..."
        Me.RestoreJobToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(374, 6)
        '
        'ReleaseStageToolStripMenuItem
        '
        Me.ReleaseStageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.uiReleaseStageNormal, Me.uiReleaseStageBeta})
        Me.ReleaseStageToolStripMenuItem.Name = "ReleaseStageToolStripMenuItem"
        Me.ReleaseStageToolStripMenuItem.Size = New System.Drawing.Size(377, 22)
        Me.ReleaseStageToolStripMenuItem.Text = "Release Stage"
        '
        'uiReleaseStageNormal
        '
        Me.uiReleaseStageNormal.Name = "uiReleaseStageNormal"
        Me.uiReleaseStageNormal.Size = New System.Drawing.Size(213, 22)
        Me.uiReleaseStageNormal.Text = "Normal"
        '
        'uiReleaseStageBeta
        '
        Me.uiReleaseStageBeta.Name = "uiReleaseStageBeta"
        Me.uiReleaseStageBeta.Size = New System.Drawing.Size(213, 22)
        Me.uiReleaseStageBeta.Text = "Pre-release (for advanced users)"
        '
        'ViewTraceLogToolStripMenuItem
        '
        Me.ViewTraceLogToolStripMenuItem.Name = "ViewTraceLogToolStripMenuItem"
        Me.ViewTraceLogToolStripMenuItem.Size = New System.Drawing.Size(377, 22)
        Me.ViewTraceLogToolStripMenuItem.Text = "View Trace Log..."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(374, 6)
        '
        'EditDocumentMetadataToolStripMenuItem
        '
        Me.EditDocumentMetadataToolStripMenuItem.Name = "EditDocumentMetadataToolStripMenuItem"
        Me.EditDocumentMetadataToolStripMenuItem.Size = New System.Drawing.Size(377, 22)
        Me.EditDocumentMetadataToolStripMenuItem.Text = "Edit Document Metadata..."
        '
        'ProduceAugmentedRealityJSONToolStripMenuItem
        '
        Me.ProduceAugmentedRealityJSONToolStripMenuItem.Name = "ProduceAugmentedRealityJSONToolStripMenuItem"
        Me.ProduceAugmentedRealityJSONToolStripMenuItem.Size = New System.Drawing.Size(336, 22)
        Me.ProduceAugmentedRealityJSONToolStripMenuItem.Text = "Produce Augmented Reality JSON"
        '
        'RevertJobToPrePA5StateToolStripMenuItem
        '
        Me.RevertJobToPrePA5StateToolStripMenuItem.Name = "RevertJobToPrePA5StateToolStripMenuItem"
        Me.RevertJobToPrePA5StateToolStripMenuItem.Size = New System.Drawing.Size(377, 22)
        Me.RevertJobToPrePA5StateToolStripMenuItem.Text = "Revert Documents to pre-PA 5.0 state..."
        '
        'ResetIllustrationTagsToolStripMenuItem
        '
        Me.ResetIllustrationTagsToolStripMenuItem.Name = "ResetIllustrationTagsToolStripMenuItem"
        Me.ResetIllustrationTagsToolStripMenuItem.Size = New System.Drawing.Size(377, 22)
        Me.ResetIllustrationTagsToolStripMenuItem.Text = "Reset Illustration Tags"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(104, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.ExitToolStripMenuItem.Text = "&Quit"
        '
        'ToolStripMenuItemMinimize
        '
        Me.ToolStripMenuItemMinimize.Image = CType(resources.GetObject("ToolStripMenuItemMinimize.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemMinimize.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripMenuItemMinimize.Name = "ToolStripMenuItemMinimize"
        Me.ToolStripMenuItemMinimize.Size = New System.Drawing.Size(28, 20)
        Me.ToolStripMenuItemMinimize.ToolTipText = "Minimize"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(435, 6)
        '
        'OpenInDesignToolStripMenuItem
        '
        Me.OpenInDesignToolStripMenuItem.Name = "OpenInDesignToolStripMenuItem"
        Me.OpenInDesignToolStripMenuItem.Size = New System.Drawing.Size(389, 22)
        Me.OpenInDesignToolStripMenuItem.Text = "Open InDesign..."
        '
        'UpdateEmailAddressToolStripMenuItem
        '
        Me.UpdateEmailAddressToolStripMenuItem.Name = "UpdateEmailAddressToolStripMenuItem"
        Me.UpdateEmailAddressToolStripMenuItem.Size = New System.Drawing.Size(268, 22)
        Me.UpdateEmailAddressToolStripMenuItem.Text = "Update Email Address..."
        '
        'FrmPublishingAssistant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(105, 601)
        Me.Controls.Add(Me.ToolStripNextBook)
        Me.Controls.Add(Me.ToolStripAddPage)
        Me.Controls.Add(Me.ToolStripExSeparator)
        Me.Controls.Add(Me.ToolStripValidate)
        Me.Controls.Add(Me.ToolStripPlaceNotes)
        Me.Controls.Add(Me.ToolStripMoveNote)
        Me.Controls.Add(Me.ToolStripStudyBible)
        Me.Controls.Add(Me.ToolStripImportPic)
        Me.Controls.Add(Me.ToolStripExMarginalVerses)
        Me.Controls.Add(Me.ToolStripRule)
        Me.Controls.Add(Me.ToolStripUpdateHeader)
        Me.Controls.Add(Me.ToolStripAdjust)
        Me.Controls.Add(Me.ToolStripPages)
        Me.Controls.Add(Me.ToolStripCols)
        Me.Controls.Add(Me.ToolStripParas)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(24, 45)
        Me.Name = "frmPublishingAssistant"
        Me.Text = "Publishing Assistant"
        Me.TopMost = True
        Me.ToolStripNextBook.ResumeLayout(False)
        Me.ToolStripNextBook.PerformLayout()
        Me.ToolStripAddPage.ResumeLayout(False)
        Me.ToolStripAddPage.PerformLayout()
        Me.ToolStripValidate.ResumeLayout(False)
        Me.ToolStripValidate.PerformLayout()
        Me.ToolStripPlaceNotes.ResumeLayout(False)
        Me.ToolStripPlaceNotes.PerformLayout()
        Me.ToolStripStudyBible.ResumeLayout(False)
        Me.ToolStripStudyBible.PerformLayout()
        Me.ToolStripImportPic.ResumeLayout(False)
        Me.ToolStripImportPic.PerformLayout()
        Me.ToolStripRule.ResumeLayout(False)
        Me.ToolStripRule.PerformLayout()
        Me.ToolStripExMarginalVerses.ResumeLayout(False)
        Me.ToolStripExMarginalVerses.PerformLayout()
        Me.ToolStripUpdateHeader.ResumeLayout(False)
        Me.ToolStripUpdateHeader.PerformLayout()
        Me.ToolStripAdjust.ResumeLayout(False)
        Me.ToolStripAdjust.PerformLayout()
        Me.ToolStripPages.ResumeLayout(False)
        Me.ToolStripPages.PerformLayout()
        Me.ToolStripCols.ResumeLayout(False)
        Me.ToolStripCols.PerformLayout()
        Me.ToolStripParas.ResumeLayout(False)
        Me.ToolStripParas.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
