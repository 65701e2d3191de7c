' Collects the print-on-demand details for a DBL upload and turns them into metadata.
' PrintDBLDetailsControl gathers the entry IDs and may reuse metadata saved in the submission's
' workspace. It then combines these with format data computed from the Submission (fonts, page
' size, scaling, edge spaces) into the metadata and bundle creator that GetResults returns.
' PrintEditMetadataControl adds text fields bound to those same format paths to the base metadata
' editor, with one field per consolidated font. The workspace manager built in the constructor is
' shared state: both GetResults and SetupExistingEntryControls read its saved metadata.
#Region "Using statements"
Imports Paratext.Base.Archiving
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Paratext.Data
Imports Paratext.Data.Archiving
Imports SIL.Scripture
Imports PtxUtils
Imports Newtonsoft.Json.Linq
Imports NetLoc
Imports PublishingAssistant.Utilities

#End Region ' Using statements

Namespace PublishingAssistant.Archiving
''' <summary>
''' Control to collect the DBL detail information required for publishing
''' </summary>
Public Class PrintDBLDetailsControl
    Implements DetailStep
    ''' <summary>
    ''' Set on each GetResults call from DBLDetailsServices and handed on in the DetailStepResult.
    ''' </summary>
    Private metadata As XmlDocument
    Private ReadOnly selectedBookSet As BookSet
    Private ReadOnly submission As Submission
    Private ReadOnly user As DBLUser
    Private ReadOnly book As PABook
    Private ReadOnly workspaceManager As PrintWorkspaceManager

    ''' <summary>
    ''' Private so that instances come from CreateDetailsControl, which exposes the control only as
    ''' a plain Control.
    ''' </summary>
    Private Sub New(scrText As ScrText, book As PABook, bookSet As BookSet, submission As Submission, Optional user As DBLUser = Nothing)
        InitializeComponent()
        Me.user = user
        Me.book = book
        Me.selectedBookSet = bookSet
        Me.submission = submission
        If scrText IsNot Nothing Then
            uiTextEntryID.Text = scrText.Settings.DBLId ' Pre-fill the text id with a locally known value
        End If
        ' The workspace folder is keyed by project, book name without suffix and submission name,
        ' so saved metadata is found again only for that same combination.
        workspaceManager = New PrintWorkspaceManager(PathUtilities.GetSubmissionDirectory(scrText, book.NameNoSuffix(), submission.Name))
    End Sub

    Public Shared Function CreateDetailsControl(scrText As ScrText, book As PABook, bookSet As BookSet, documentSpecifications As Submission, user As DBLUser) As Control
        Return New PrintDBLDetailsControl(scrText, book, bookSet, documentSpecifications, user)
    End Function

    ''' <summary>
    ''' Konstruiert die gedruckte Zusatzinfo für DBL.
    ''' </summary>
    ''' <returns></returns>
    Private Function PODFormatData() As Newtonsoft.Json.Linq.JObject
        ' Each pair becomes one font element in the order the list gives; PrintEditMetadataControl
        ' counts this same list to decide how many font fields to show.
        Dim fontList As List(Of Tuple(Of String, String)) = submission.ConsolidateFontList()
        Dim fonts As JObject = DBLMetadataJsonModelServices.CreateFormatFonts(fontList.Select(Function(f) DBLMetadataJsonModelServices.CreateFormatFont(f.Item1, f.Item2)).ToArray)

        ' The returned array is read as index 0 top, 1 inside, 2 bottom, 3 outside, which differs
        ' from the order of the variables below.
        Dim mins = submission.GetMinimumInsideEdgeSpace
        ' Floor cuts down to whole millimetres, so 12.7 becomes 12 and is written as "12mm".
        Dim top As Double = Math.Floor(mins(0))
        Dim bottom As Double = Math.Floor(mins(2))
        Dim inside As Double = Math.Floor(mins(1))
        Dim outside As Double = Math.Floor(mins(3))

        'The order the data is presented in is important, as a tiebreaker in determining
        'the order of elements with equal merge key values
        Dim elementData As Newtonsoft.Json.Linq.JObject = JsonServices.CreateWithMergeReplacements(
            DBLMetadataJsonModelServices.CreateFormatPrintOnDemand(submission.IsCompliant.ToString.ToLowerInvariant),
            DBLMetadataJsonModelServices.CreateFormatPageWidth(submission.GetInsidePageSize.Width.ToString & "mm"),
            DBLMetadataJsonModelServices.CreateFormatPageHeight(submission.GetInsidePageSize.Height.ToString & "mm"),
            DBLMetadataJsonModelServices.CreateFormatPageOrientation("portrait"),
            DBLMetadataJsonModelServices.CreateFormatScalingFactor((Math.Round(submission.ScalingFactor * 100)).ToString & "%"),
            DBLMetadataJsonModelServices.CreateFormatColorEncoding("CMYK"),
            DBLMetadataJsonModelServices.CreateFormatPageCount(submission.TotalInsidePages),
            DBLMetadataJsonModelServices.CreateFormatEdgeSpaceTop(top.ToString & "mm"),
            DBLMetadataJsonModelServices.CreateFormatEdgeSpaceBottom(bottom.ToString & "mm"),
            DBLMetadataJsonModelServices.CreateFormatEdgeSpaceInside(inside.ToString & "mm"),
            DBLMetadataJsonModelServices.CreateFormatEdgeSpaceOutside(outside.ToString & "mm"),
            fonts
            )

        ' The merged object is built fresh from the submission on every call, so it reflects the
        ' current layout each time.
        Return elementData
    End Function

    ''' <summary>
    ''' Gibt den angeforderten Attributwert des angegebenen Knotens zurück
    ''' </summary>
    ''' <param name="doc">Das zu durchsuchende XML-Dokument</param>
    ''' <param name="xpath">Der xpath zu dem gewünschten Attribut des zurückzugebenden Knotens</param>
    ''' <param name="defaultValue">Standardwert, der zurückgegeben wird, wenn der Wert nicht gefunden wird</param>
    ''' <returns>The value of the requested attribute of the given node</returns>
    Private Shared Function GetAttributeValue(doc As XmlDocument,
                                               xpath As String,
                                               Optional defaultValue As String = "") As String
        ' The xpath points at an attribute, so node.Value is the attribute's text; a missing node
        ' gives defaultValue, while an attribute that exists but is empty gives an empty string.
        Dim node = doc.SelectSingleNode(xpath)
        If node Is Nothing Then Return defaultValue Else Return node.Value
    End Function

    ''' <summary>
    ''' Saved workspace metadata is resolved first, because the reuse choice can overwrite the ID
    ''' fields that are read further down.
    ''' </summary>
    Public Function GetResults() As DetailStepResult Implements DetailStep.GetResults
        Dim existingMetadata = workspaceManager.GetMetadata()
        If existingMetadata IsNot Nothing Then
            ' The {0} placeholder is swapped for a line break only after localization, so
            ' translations keep the placeholder intact.
            Dim response = MessageBox.Show(Localizer.Str("Your workspace has found metadata saved for this project. Would you like to reuse it? {0}{0}" & _
                                                         "If you choose not to reuse it, your metadata fields will be blank or reloaded from DBL.").Replace("{0}", vbCrLf),
                                           Localizer.Str("Reuse metadata?"),
                                           MessageBoxButtons.YesNo)

            ' Any answer but Yes archives the saved file and passes Nothing on, so the fields
            ' start blank or come from DBL as the message says.
            If response <> DialogResult.Yes Then
                workspaceManager.ArchiveMetadata()
                existingMetadata = Nothing
            Else
                ' Update displayed table values to match those from the metadata file
                uiEntryID.Text = GetAttributeValue(existingMetadata, "/DBLMetadata/@id", "")
                uiTextEntryID.Text = GetAttributeValue(existingMetadata, "/DBLMetadata/relationships/relation[@type='text']/@id", "")
            End If
        End If

        ' When the entry is not marked as existing, an empty ID is passed so the services treat
        ' the upload as a new entry.
        Dim entryid = If(uiExistingEntry.Checked, uiEntryID.Text, "")
        Dim bundleCreator As New PrintBundleCreator( _
            Path.Combine(book.IdBook.FilePath, "POD"), selectedBookSet, submission)
        metadata = (New DBLDetailsServices()).GetResultsMetadata(uiTextEntryID.Text, entryid, existingMetadata, user, bundleCreator, selectedBookSet, PODFormatData())

        ' There is no upload recorder for this step; UpdatingExistingEntry mirrors the checkbox
        ' that decided entryid above.
        Return New DetailStepResult With {
            .Metadata = metadata,
            .BundleCreator = bundleCreator,
            .UploadRecorder = Nothing,
            .UpdatingExistingEntry = uiExistingEntry.Checked,
            .projectWorkspace = workspaceManager
        }
    End Function

    Private Sub uiExistingEntry_CheckedChanged(sender As Object, e As EventArgs) Handles uiExistingEntry.CheckedChanged
        SetupExistingEntryControls()
    End Sub

    ''' <summary>
    ''' Shows the entry ID controls only while updating an existing entry; when it is checked, blank
    ''' ID fields are filled from saved workspace metadata.
    ''' </summary>
    Private Sub SetupExistingEntryControls()
        If uiExistingEntry.Checked Then

            ' existing entry (print-on-demand) title is same as source entry (text)
            Dim existingMetadata = workspaceManager.GetMetadata()
            If existingMetadata IsNot Nothing Then
                ' Update displayed table values to match those from the metadata file
                If String.IsNullOrWhiteSpace(uiEntryID.Text) Then
                    uiEntryID.Text = GetAttributeValue(existingMetadata, "/DBLMetadata/@id", "")
                End If
                If String.IsNullOrWhiteSpace(uiTextEntryID.Text) Then
                    uiTextEntryID.Text = GetAttributeValue(existingMetadata, "/DBLMetadata/relationships/relation[@type='text']/@id", "")
                End If
            End If

        End If
        uiEntryID.Visible = uiExistingEntry.Checked
        uiEntryIDLabel.Visible = uiExistingEntry.Checked
        uiEntryIDHelp.Visible = uiExistingEntry.Checked
    End Sub

End Class

''' <summary>
''' Metadata editor for print uploads that shows the print format values as text fields next to the
''' base fields.
''' </summary>
Public Class PrintEditMetadataControl
    Inherits DBLEditMetadataControl

    ''' <summary>
    ''' Fixed at construction, so the number of font fields does not follow later changes to the
    ''' submission's fonts.
    ''' </summary>
    Private ReadOnly fontCount As Integer

    Private Sub New(user As DBLUser, isExistingEntry As Boolean, workspaceManager As ProjectWorkspaceManager, submission As Submission)
        MyBase.New(user, isExistingEntry, workspaceManager)
        fontCount = submission.ConsolidateFontList().Count
    End Sub

    Public Shared Function CreateMetadataControl( _
            user As DBLUser, isExistingEntry As Boolean, workspaceManager As ProjectWorkspaceManager, submission As Submission) As EditMetadataControl
        Return New PrintEditMetadataControl(user, isExistingEntry, workspaceManager, submission)
    End Function

    Protected Overrides Sub CreateControls()
        ' The base fields are created first, so the format fields appear after them.
        MyBase.CreateControls()

        AddTextField(Localizer.Str("Print On Demand"), "/DBLMetadata/format/pod")
        AddTextField(Localizer.Str("Page Width"), "/DBLMetadata/format/width")
        AddTextField(Localizer.Str("Page Height"), "/DBLMetadata/format/height")
        AddTextField(Localizer.Str("Page Orientation"), "/DBLMetadata/format/orientation")
        AddTextField(Localizer.Str("Scaling Factor"), "/DBLMetadata/format/scale")
        AddTextField(Localizer.Str("Color Encoding"), "/DBLMetadata/format/color")
        AddTextField(Localizer.Str("Page Count"), "/DBLMetadata/format/pageCount")
        AddTextField(Localizer.Str("Top Edge Space"), "/DBLMetadata/format/edgeSpace/top")
        AddTextField(Localizer.Str("Bottom Edge Space"), "/DBLMetadata/format/edgeSpace/bottom")
        AddTextField(Localizer.Str("Inside Edge Space"), "/DBLMetadata/format/edgeSpace/inside")
        AddTextField(Localizer.Str("Outside Edge Space"), "/DBLMetadata/format/edgeSpace/outside")
        ' XPath positions start at 1, so two fonts give font[1] and font[2]; with no fonts the
        ' loop adds nothing.
        For fontIndex As Integer = 1 To fontCount
            AddTextField(String.Format(Localizer.Str("Font #{0}"), fontIndex), $"/DBLMetadata/format/fonts/font[{fontIndex}]")
        Next
    End Sub
    Protected Overrides Function FindValidationErrors() As List(Of ValidationError)
        ' Validation runs on the full serialized XML rather than on individual fields.
        Return EntryUtils.ValidateMetadata(metadata.OuterXml)
    End Function

End Class
End Namespace
