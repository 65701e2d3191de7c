Namespace PublishingAssistant
Partial Class FrmPublishingAssistant
    Inherits System.Windows.Forms.Form

    Friend WithEvents GoToToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChapterVerseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MeasurementUnitsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CheckForUpdatesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WhatsNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AdvancedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents ViewTraceLogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UpdateHelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TimerCheckForUpdates As Timer
    Private WithEvents AutomaticallyUpdatePublishingAssistantToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripPlaceNotes As PublishingAssistant.ToolStripEx
    Friend WithEvents ToolStripMoveNote As PublishingAssistant.ToolStripEx
    Friend WithEvents ToolStripButtonSBSplitNotesFrame As PublishingAssistant.ToolStripButtonEx
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CreateInDesignDocumentsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ExportStylesToCurrentStylesheetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportToUSFMToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents SaveNoteFrameEditsSelectedPageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveNoteFrameEditsAllPagesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveNoteFrameEditsAllPagesContinueToNextBooksToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BackupJobToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RestoreJobToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TimerUploadUsageData As Timer
    Friend WithEvents ToolStripButtonValidatePage As PublishingAssistant.ToolStripButtonEx
    Friend WithEvents ToolStripButtonValidateAll As PublishingAssistant.ToolStripButtonEx
    Friend WithEvents ViewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChangeUserInterfaceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ShowIconsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButtonPlaceNotes As PublishingAssistant.ToolStripButtonEx
    Friend WithEvents RefreshToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteJobsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripNextBook As PublishingAssistant.ToolStripEx
    Friend WithEvents ToolStripButtonNextBook As PublishingAssistant.ToolStripButtonEx
    Friend WithEvents LibraryManagerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents ToolStripExSeparator As PublishingAssistant.ToolStripEx
    Friend WithEvents ToolStripButtonSBMoveNote As PublishingAssistant.ToolStripButtonEx
    Friend WithEvents EditDocXmpDataToolStripMenuItem As ToolStripMenuItem
End Class
End Namespace
