' Lets the user pick the interface language from the localization XML files in the writable
' LocData folder, and applies it to the default localizer on OK or double-click. It also offers
' developer tools: opening the localization editor, and auto-updating every non-English language.
' For each language, the auto-update machine-translates the PublishingAssistant UI strings, merges
' in shared entries from the Paratext file for the same language and can also translate help
' items. The auto-update switches Localizer.Default.LanguageId for each language and restores the
' earlier UI and help language in a Finally block. Machine results carry a "#" prefix, and the
' matching logic keeps them apart from entries without that prefix.
Option Strict On
Imports System.Threading
Imports System.Web.Services.Protocols
Imports HelpSystem
Imports System.Text.RegularExpressions
Imports NetLoc
Imports PtxUtils
Imports System.Data

Namespace PublishingAssistant
Public Class FrmChangeUserInterfaceLanguage
    ''' <summary>
    ''' Only the public constructor assigns this, so the editor and UI auto-translation paths need
    ''' an instance built with a localizer rather than the protected parameterless constructor.
    ''' </summary>
    Private ReadOnly m_Localizer As ParatextLocalizer = Nothing
    Protected Sub New()
        InitializeComponent()
        ParatextLocalizer.Ctrl(Me)
    End Sub

    ''' <summary>
    ''' The list box shows the language name through ToString, while ChangeUILanguage applies the
    ''' stored ID.
    ''' </summary>
    Private Class LanguageItem
        Public Language As String
        Public LanguageID As String
        Public Overrides Function ToString() As String
            Return Language
        End Function
    End Class

    Sub New(ByVal loc As ParatextLocalizer)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Localizer = loc
        ParatextLocalizer.Ctrl(Me)
        Icon = PaIcon
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        ChangeUILanguage()
        ' Set the result in the parent form
        DialogResult = DialogResult.OK
        ' Close the parent form
        Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Close the parent form
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Adds one entry per *.xml file in LocData and preselects the one whose Id equals the saved
    ''' interface language. If none matches, index stays -1 and nothing is selected.
    ''' </summary>
    Private Sub FrmChangeUserInterfaceLanguage_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim path = IO.Path.Combine(Utilities.PathUtilities.WritableDataPath, "LocData")

        Dim index = -1
        ListBoxLanguages.Items.Clear()

        For Each file In IO.Directory.GetFiles(path, "*.xml")
            Dim lang = LocLanguage.Load(file)
            Dim item As New LanguageItem()
            item.Language = lang.Name
            item.LanguageID = lang.Id
            Dim newIndex = ListBoxLanguages.Items.Add(item)

            ' String.Equals here is an ordinal, case-sensitive comparison, so "fr" matches "fr"
            ' but not "FR".
            If lang.Id.Equals(PAGlobal.AppSettings.InterfaceLanguageId) Then index = newIndex
        Next

        ListBoxLanguages.SelectedIndex = index
    End Sub

    Private Sub ListBoxLanguages_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxLanguages.DoubleClick
        ChangeUILanguage()
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' With no selection this returns without changing anything, yet the callers still close the
    ''' dialog with DialogResult.OK.
    ''' </summary>
    Private Sub ChangeUILanguage()
        Dim item = CType(ListBoxLanguages.SelectedItem, LanguageItem)
        If item Is Nothing Then Return
        Localizer.Default.LanguageId = item.LanguageID
    End Sub

    Private Sub EditLocalizationsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditLocalizationsToolStripMenuItem.Click
        ' The editor is limited to the PublishingAssistant namespace. The Finally block restores
        ' both windows even if the editor throws.
        Dim EditLoc As New LocDataEditorForm(m_Localizer,
        {"PublishingAssistant"})
        Try
            G_FrmPublishingAssistant.WindowState = FormWindowState.Minimized
            WindowState = FormWindowState.Minimized
            EditLoc.ShowDialog()
            EditLoc.Dispose()
        Finally
            G_FrmPublishingAssistant.WindowState = FormWindowState.Normal
            WindowState = FormWindowState.Normal
        End Try

    End Sub

    Private Sub AutoUpdateAllLanguagesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoUpdateAllLanguagesToolStripMenuItem.Click
        Dim path = IO.Path.Combine(Utilities.PathUtilities.WritableDataPath, "LocData")
        Dim currentLang = Localizer.Default.LanguageId

        ' Holding down Caps Lock (virtual key 0x14) makes GetKeyState negative and requests that
        ' every key be retranslated by machine. Test mode never overwrites.
        Dim overWriteAll = (Not UI.TestMode AndAlso (GetKeyState(&H14) < 0))
        Utilities.DebugUtilities.LogKeys("AutoUpdateAllLanguagesToolStripMenuItem" & If(overWriteAll, " <CapsLock>", ""), False, False, False)

        ' Non-developers only get a message. Developers must still confirm before anything is
        ' changed.
        If Not PADeveloper.IsDeveloper Then
            MsgBox(Localizer.Str("Only developers can auto-update localizations."), CType(IIf(PAGlobal.UiIsRTL,
                MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle.OkOnly), MsgBoxStyle), Nothing)
            Return

        ElseIf UI.TestableMessageBox("Would you like to auto-update localizations?", Localizer.Str("Would you like to auto-update localizations?"), "Localizations",
            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Return

        End If

        ' Asked once here, and the answer applies to every language in the loop.
        Dim includeHelpFiles = (MsgBox(Localizer.Str("Include help files?"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes)

        AutoTranslator.Engine = AutoTranslator.Engines.Google

        ' The key list is gathered once and reused for every target language.
        Dim uiLocKeys = Localizer.FindAllLocKeysInNamespaces({"PublishingAssistant*"})

        Try

        ' English is the source language and is skipped. The target language is made current
        ' before translating, because AutoTranslateUIDataInner reads Localizer.Default.LanguageId
        ' as the translation target. The language is then reset to "en" before the Paratext
        ' entries are merged. CheckCancel runs between languages.
        For Each file In IO.Directory.GetFiles(path, "*.xml")
            Dim lang = LocLanguage.Load(file)
            If lang.Id = "en" Then Continue For

            Localizer.Default.LanguageId = lang.Id

            AutoTranslateUIData("en", overWriteAll, uiLocKeys)

            Localizer.Default.LanguageId = "en"
            CopyParatextLocalizationData(lang.Id)

            If includeHelpFiles Then
                AutoTranslateHelpData(lang.Id)
            End If
            PAGlobal.CheckCancel()
        Next

        Finally
        ' Runs on success, cancel or error, so the user's UI and help language, the progress form
        ' and the cursor are always restored.
        Localizer.Default.LanguageId = currentLang
        HelpManager.Default.Language = currentLang

        PAGlobal.ProgressForm.Close()
        Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds one language file. It keeps entries under HelpSystem., NetLoc., Paratext.Base.,
    ''' Paratext.Data. and Book. from the Paratext file of the same language, plus this file's own
    ''' PublishingAssistant. entries, and drops every other entry. The Paratext folder is found by
    ''' replacing every occurrence of "PublishingAssistant" in LocDataPath with "Paratext".
    ''' </summary>
    Private Shared Sub CopyParatextLocalizationData(languageCode As String)
        Dim p8File = IO.Path.Combine(CType(Localizer.Default, ParatextLocalizer).LocDataPath.Replace("PublishingAssistant", "Paratext"), languageCode & ".xml")
        Dim p8Loc = LocLanguage.Load(p8File)

        Dim myFile = IO.Path.Combine(CType(Localizer.Default, ParatextLocalizer).LocDataPath, languageCode & ".xml")
        Dim myLoc = LocLanguage.Load(myFile)

        Dim filtered = p8Loc.Entries.Where(Function(e) e.Path.StartsWith("HelpSystem.")).ToList()
        filtered.AddRange(p8Loc.Entries.Where(Function(e) e.Path.StartsWith("NetLoc.")))
        filtered.AddRange(p8Loc.Entries.Where(Function(e) e.Path.StartsWith("Paratext.Base.")))
        filtered.AddRange(p8Loc.Entries.Where(Function(e) e.Path.StartsWith("Paratext.Data.")))
        filtered.AddRange(p8Loc.Entries.Where(Function(e) e.Path.StartsWith("Book.")))
        filtered.AddRange(myLoc.Entries.Where(Function(e) e.Path.StartsWith("PublishingAssistant.")))
        ' Ordinal sorting by path keeps the saved order independent of culture, for example
        ' "Book.x" before "HelpSystem.y" before "NetLoc.z".
        filtered.Sort(Function(x, y) String.Compare(x.Path, y.Path, StringComparison.Ordinal))

        myLoc.Entries = filtered.ToArray()
        myLoc.Save(myFile)
    End Sub

    ''' <summary>
    ''' Sets up the progress display and builds a source localizer for fromLangId on the same data
    ''' path. The Finally block saves m_Localizer's current language to "&lt;LanguageId&gt;.xml" and
    ''' clears its cached languages, so keys finished before a cancel or error are kept.
    ''' </summary>
    Private Sub AutoTranslateUIData(ByVal fromLangId As String, ByVal overWriteAll As Boolean, locKeys As List(Of LocKey))
        Try
            Cursor = Cursors.WaitCursor
            Refresh()
            PAForms.ProgressForm.Reinitialize()
            PAGlobal.ProgressForm.Show()
            Application.DoEvents()

            Dim fromLoc = New ParatextLocalizer(m_Localizer.LocDataPath, fromLangId)
            PAGlobal.ProgressForm.ProgressSetMax(locKeys.Count, "Translating UI: " & Localizer.Default.LanguageId)
            Application.DoEvents()
            AutoTranslateUIDataInner(fromLangId, overWriteAll, fromLoc, m_Localizer, locKeys)

        Finally
            m_Localizer.LocLanguage.Save(IO.Path.Combine(m_Localizer.LocDataPath, m_Localizer.LanguageId & ".xml"))
            m_Localizer.ClearAllLanguages()
            PAGlobal.ProgressForm.Close()
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The list built here pairs each key that already has a target value with its source text
    ''' (ampersands removed) and that existing value. It is captured before the entries are emptied
    ''' below, so the earlier translations stay available for reuse.
    ''' </summary>
    Protected Shared Sub AutoTranslateUIDataInner(ByVal fromLangId As String, ByVal overWriteAll As Boolean, fromLoc As ParatextLocalizer, toLoc As ParatextLocalizer, ByVal locKeys As List(Of LocKey))
        ' translate untranslated strings
        Dim translated = locKeys.Where(Function(l) toLoc.LocLanguage(l.Path) IsNot Nothing).[Select](Function(l) New Tuple(Of LocKey, String)(New LocKey(l.Path, fromLoc(l).Replace("&", "")), toLoc.LocLanguage(l.Path))).ToList()
        Dim allTranslations = New List(Of Tuple(Of String, String))()

        For Each line In toLoc.LocLanguage.Entries
            ' Captures the quoted text at the end of a path, so a path ending in "Save file" in
            ' double quotes yields Save file. Paths without a trailing quoted part give an empty
            ' value and are skipped.
            Dim val = Regex.Match(line.Path, """([^""]*)""$").Groups(1).Value

            If Not String.IsNullOrEmpty(val) Then allTranslations.Add(New Tuple(Of String, String)(val, line.Value))
        Next

        Dim cachedResults As New Dictionary(Of String, String)()
        ' Seeding the cache with an empty-to-empty pair means empty source strings are never sent
        ' to the translator.
        cachedResults.Add("", "")

        ' After this, only keys in locKeys get written back, so entries for any other path are
        ' dropped from the saved file.
        toLoc.LocLanguage.Entries = New LocLanguageEntry() {}

        For li = 0 To locKeys.Count - 1
            If Not UI.TestMode Then PAGlobal.CheckCancel()
            If Not UI.TestMode Then PAGlobal.ProgressForm.ProgressSetValue(li)
            Dim lk = locKeys(li)
            If overWriteAll OrElse toLoc.LocLanguage(lk.Path) Is Nothing Then
                Dim sourceLine As String
                Try
                    sourceLine = fromLoc(lk)
                    sourceLine = sourceLine.Replace("&", "")
                    ' Prior values for this path that lack the "#" prefix. A single one is reused
                    ' as is unless overwriting.
                    Dim targetLines = translated.Where(Function(l) l.Item1.Path = lk.Path AndAlso
        Not l.Item2.StartsWith("#")).Select(Function(l) l.Item2).ToList()

                    ' Target has only one line with path, probably was translated by hand, reuse
                    If Not overWriteAll AndAlso targetLines.Count = 1 Then
                        toLoc.LocLanguage(lk.Path) = targetLines.First()
                        Continue For
                    End If

                    ' Identical source text under different paths is translated only once per run.
                    If cachedResults.ContainsKey(sourceLine) Then
                        toLoc.LocLanguage(lk.Path) = cachedResults(sourceLine)
                        Continue For
                    End If

                    Dim result As String
                    If overWriteAll Then
                        result = "#" & AutoTranslator.TranslateText(fromLangId, Localizer.Default.LanguageId, sourceLine)
                    Else
                        ' Looks for existing translations of the same source text, first by key
                        ' default value and, if none, by the quoted text in entry paths.
                        Dim targetLinesDefault = translated.Where(Function(t) t.Item1.DefaultValue = sourceLine).[Select](Function(l) l.Item2).ToList()

                        If targetLinesDefault.Count = 0 Then
                            targetLinesDefault = allTranslations.Where(Function(t) t.Item1 = sourceLine).[Select](Function(t) t.Item2).ToList()
                        End If

                        Dim targetList = targetLinesDefault.Where(Function(s) Not s.StartsWith("#")).ToList()

                        ' all have been translated by hand, no need for prompting
                        If targetList.Distinct().Count() = 1 Then
                            result = targetList.First()
                        ElseIf targetList.Count = 0 Then
                            ' With no candidates lacking "#", a single distinct "#" value is
                            ' reused. Otherwise the path's own earlier value is reused if there is
                            ' exactly one, else the text is machine-translated.
                            targetList = targetLinesDefault.Where(Function(s) s.StartsWith("#")).ToList()

                            ' Has of original has exactly one translation that was already translated, just use that one
                            If targetList.Distinct().Count() = 1 Then
                                result = targetList.First()
                            Else
                                ' Reuse translation if has already been translated exactly once
                                Dim reuse = translated.Where(Function(l) l.Item1.Path = lk.Path).[Select](Function(l) l.Item2).ToList()

                                If reuse.Count = 1 Then
                                    toLoc.LocLanguage(lk.Path) = reuse.First()
                                    result = Nothing
                                Else
                                    ' fallback
                                    result = "#" & AutoTranslator.TranslateText(fromLangId, Localizer.Default.LanguageId, sourceLine)
                                End If
                            End If
                        Else
                            ' Try again, reuse translation if has already been translated exactly once
                            Dim reuse = translated.Where(Function(l) l.Item1.Path = lk.Path).[Select](Function(l) l.Item2).ToList()

                            If reuse.Count = 1 Then
                                toLoc.LocLanguage(lk.Path) = reuse.First()
                                result = Nothing
                            Else
                                ' fallback
                                result = "#" & AutoTranslator.TranslateText(fromLangId, Localizer.Default.LanguageId, sourceLine)
                            End If
                        End If
                    End If

                    ' Reused per-path values leave result Nothing, so only computed results enter
                    ' the cache.
                    If result IsNot Nothing Then
                        toLoc.LocLanguage(lk.Path) = result
                        cachedResults.Add(sourceLine, result)
                    End If
                Catch ex As SoapHeaderException
                    ' On the quota message, the loop waits 100 seconds and decrements li so that
                    ' Next retries the same key. Other SOAP faults propagate to the caller.
                    If ex.Message = "AppId is over the quota" Then
                        Thread.Sleep(100000)
                        li -= 1
                    Else
                        Throw
                    End If
                Catch ex As Exception
                    ' Any other error stops the remaining keys. The caller's Finally still saves
                    ' what was done.
                    MsgBox(Localizer.Str("Problem translating. Try again later: ") & ex.Message,
                        CType(IIf(PAGlobal.UiIsRTL, MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle.OkOnly), MsgBoxStyle))
                    Trace.TraceInformation("~~~ Problem translating. Try again later: " & ex.Message)
                    Return
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the help language, deletes existing rows for the target language, then creates a
    ''' translation for each English row that has none. The whole dataset is saved once after the
    ''' loop, including after an early Exit For.
    ''' </summary>
    Private Sub AutoTranslateHelpData(ByVal transLangId As String)
        Dim sameErrorCount = 0
        Cursor = Cursors.WaitCursor
        Refresh()
        PAForms.ProgressForm.Reinitialize()
        PAGlobal.ProgressForm.Show()
        Application.DoEvents()
        ' translate help data
        HelpManager.Default.Language = transLangId
        Dim ds = HelpManager.Default.DataSet
        ' Iterating backwards keeps the unvisited indices valid if Delete removes a row from the
        ' collection.
        For i = ds.HelpItems.Count - 1 To 0 Step -1
            Dim item = ds.HelpItems(i)
            If item.RowState <> DataRowState.Deleted AndAlso item.Language = transLangId Then
                item.Delete()
            End If
        Next

        PAGlobal.ProgressForm.ProgressSetMax(ds.HelpItems.Count, "Translating Help & Guides: " & transLangId)
        Application.DoEvents()
        For i = 0 To ds.HelpItems.Count - 1
            PAGlobal.CheckCancel()
            PAGlobal.ProgressForm.ProgressSetValue(i)
            Dim f = ds.HelpItems(i)
            If f.RowState <> DataRowState.Deleted AndAlso f.Language = "en" Then
                If f.RowState = DataRowState.Deleted Then Continue For
                Dim newItem = HelpManager.Default.FindHelpItemByLink(f.TranslationLink, transLangId, False)
                If newItem Is Nothing Then
                    ' Create translation
                    newItem = HelpManager.Default.CreateTranslation(f, True)
                    ' An empty answer waits 10 seconds and decrements i to retry the same row. The
                    ' 23rd consecutive empty answer ends the loop after 22 waits; any successful
                    ' answer resets the count.
                    If newItem.Answer Is Nothing OrElse newItem.Answer = "" Then
                        If sameErrorCount > 21 Then
                            MsgBox(Localizer.Str("translation site has not responded for the last 3 1/2 minutes. Try again later"))
                            Exit For
                        Else
                            Thread.Sleep(10000)
                            i -= 1
                            sameErrorCount += 1
                        End If
                    Else
                        sameErrorCount = 0
                        ' Only translations with a non-empty answer are added to the table.
                        newItem.Table.Rows.Add(newItem)
                    End If
                End If
            End If
        Next

        HelpManager.Default.Save()
        PAGlobal.ProgressForm.Close()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Mirrors the controls for right-to-left interface languages once the form is visible.
    ''' </summary>
    Private Sub FrmChangeUserInterfaceLanguage_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If PAGlobal.UiIsRTL Then
            Utilities.WindowUtilities.SetControlsToRTL(Me)
        End If
    End Sub
End Class
End Namespace
