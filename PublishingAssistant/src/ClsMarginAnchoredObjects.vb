Imports Paratext.Data.ProjectSettingsAccess

Namespace PublishingAssistant
''' <summary>
''' Marginal verses (verse numbers anchored in the margin beside their lines) for the VB
''' documents: the work is the program's MarginAnchoredObjects.
''' </summary>
Public Class ClsMarginAnchoredObjects

    Public Shared Sub SetupAllAnchoredMarginalVersesStyles(docPrefs As ClsDocPreferences, idDoc As InDesign.Document)
        MarginAnchoredObjects.SetupAllAnchoredMarginalVersesStyles(docPrefs, idDoc)
    End Sub

    Public Shared Sub HideVersesInDocument(docPrefs As ClsDocPreferences, idDoc As InDesign.Document, docType As ClsCommonDocumentProcedures.PageTypeClass)
        MarginAnchoredObjects.HideVersesInDocument(docPrefs, idDoc, CType(docType, PageTypeClass))
    End Sub

    ''' <summary>Anchors the verse numbers of the page that holds the body frames.</summary>
    Public Shared Sub AnchorMarginalVerses(bodyFrames As List(Of IDTextFrame), idDoc As InDesign.Document, docPrefs As ClsDocPreferences,
                                           scrRefSettings As ProjectSettings, docType As ClsCommonDocumentProcedures.PageTypeClass, sbPageDefs As SBPageDefinition)
        If bodyFrames Is Nothing OrElse bodyFrames.Count = 0 Then Return
        MarginAnchoredObjects.AnchorMarginalVersesForPage(bodyFrames, idDoc, docPrefs, scrRefSettings, CType(docType, PageTypeClass), bodyFrames(0).ParentPage, sbPageDefs)
    End Sub

End Class
End Namespace
