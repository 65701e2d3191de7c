/*
 * Builds the HTML shown for one comment thread (a note): a table with a header row, one row for
 * each visible comment, and, unless in read mode, an editing row with resolve, assign, OK and
 * Cancel controls. Every instance method appends to one shared static buffer that GetItemHtml
 * clears first. GetItemHtml therefore drives the whole build, in this order: AppendNoteHeader,
 * then HandleNoteBody, then AppendInteractiveArea. Comment contents are XML, which
 * ConvertContentToHtml and HandleContentNode turn into HTML recursively, mapping the note's own
 * element names to HTML tags, escaping text and inserting links. Conflict notes get extra markup
 * that shows the accepted and rejected changes and a choice of accept, replace or merge. The
 * localized labels live in static fields that a localizer callback fills.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security;
using System.Text;
using System.Xml;
using JetBrains.Annotations;
using NetLoc;
using Paratext.Base.SharedSettings;
using Paratext.Base.UsfmDiff;
using Paratext.Data;
using Paratext.Data.Filters;
using Paratext.Data.Languages;
using Paratext.Data.ProjectComments;
using Paratext.Data.ProjectComments.Filters;
using Paratext.Data.ProjectSettingsAccess;
using Paratext.Data.UsfmDiff;
using Paratext.InternalShared.ProjectComments;
using PtxUtils;
using SIL.Scripture;
using SimpleLocUpdater = NetLoc.SimpleLocUpdater;

namespace Paratext.Base.ProjectComments
{
    /// <summary>
    /// Each instance is set up for one thread and one display mode through its constructor, and
    /// then produces its markup through GetItemHtml.
    /// </summary>
    public sealed class CommentHtmlBuilderUI
    {
        /// <summary>
        /// Localized labels shared by all instances; they are null until the localizer callback
        /// registered in the static constructor has run.
        /// </summary>
        private static string assignToStr, okStr, cancelStr, resolveStr, unresolveStr, openStr;
        private static string collapseNoteStr, expandeNoteStr, verseHistoryStr, reaatachedNoteIconTooltip;

        /// <summary>
        /// These two are internal rather than private, so other types in the same assembly can read
        /// them.
        /// </summary>
        internal static string conflictAcceptedChangesStr, conflictRejectedChangesStr;
        private static string conflictChangesStr;
        private static string conflictReplacedMessageStr, conflictMergedMessageStr;
        private static string conflictAcceptLabel, conflictRejectLabel;
        private static string conflictActionAccept, conflictActionReplace, conflictActionMerge;

        /// <summary>
        /// Registers a callback with the default localizer. The callback assigns every label field,
        /// so the labels follow the current UI language rather than being fixed once.
        /// </summary>
        static CommentHtmlBuilderUI()
        {
            Localizer.Default.RegisterAndUpdateLocUpdater(
                new SimpleLocUpdater(loc =>
                {
                    assignToStr = Localizer.Str("Assign To");
                    okStr = Localizer.Str("OK");
                    cancelStr = Localizer.Str("Cancel");
                    resolveStr = Localizer.Str("Resolve");
                    unresolveStr = Localizer.Str("Unresolve");
                    openStr = Localizer.Str("Open");
                    collapseNoteStr = Localizer.Str("Collapse note");
                    expandeNoteStr = Localizer.Str("Expand note");
                    verseHistoryStr = Localizer.Str("Verse History");
                    reaatachedNoteIconTooltip = Localizer.Str("Note was reattached");
                    conflictAcceptedChangesStr = Localizer.Str("The changes that Paratext ACCEPTED:");
                    conflictRejectedChangesStr = Localizer.Str("The changes that Paratext REJECTED:");
                    // This is a format string whose {0} is filled with diffChangeStyle inside
                    // AppendConflictNoteDetails.
                    conflictChangesStr = Localizer.Str("{0} corresponds to Older/Newer text");
                    conflictAcceptLabel = Localizer.Str("Accept:");
                    conflictRejectLabel = Localizer.Str("Reject:");
                    conflictActionAccept = Localizer.Str("Changes Paratext Accepted (current text)");
                    conflictActionReplace = Localizer.Str("Changes Paratext Rejected");
                    conflictActionMerge = Localizer.Str("Merge all changes");
                    conflictReplacedMessageStr = Localizer.Str("Replaced the changes that Paratext ACCEPTED with the changes that Paratext REJECTED");
                    conflictMergedMessageStr = Localizer.Str("Merged the changes that Paratext ACCEPTED with the changes that Paratext REJECTED");
                }));
        }

        /// <summary>
        /// One buffer is shared by every instance. GetItemHtml sets its length to zero before
        /// writing, so the string it returns must be taken before another build starts on any
        /// instance.
        /// </summary>
        private static readonly StringBuilder html = new StringBuilder(1000);

        private readonly ScrText scrText;
        private readonly ProjectSettings settings;
        /// <summary>
        /// Direction of the UI language, captured when the object is built; it is separate from the
        /// project language direction, which AppendWordContext and the edit buttons check.
        /// </summary>
        private readonly bool rtl = NetLoc.Localizer.RightToLeft;
        private readonly CommentThread item;
        private readonly ThreadEditState editedContent;
        private readonly ThreadFilterSelectionAdapter filterAdapter;
        private readonly InteractiveMode interactiveMode;
        /// <summary>
        /// Display name of the chosen diff style; it is inserted into the conflict label that
        /// explains which style marks older and newer text.
        /// </summary>
        private readonly string diffChangeStyle;
        private readonly bool showProjectNameInHeader;
        private readonly bool isThreadNew;
        private readonly bool hideLastComment;
        /// <summary>
        /// This field is not readonly because GetItemHtml may raise it to ForceExpanded when there
        /// are unsaved edits on a filtered or forced thread.
        /// </summary>
        private ExpandedState expandedState;
        private readonly bool allowEditDeleteButtons;
        private readonly bool isEditDialog;
        private readonly bool forceShowEditedContent;

        /// <summary>
        /// The item must not be null, since its ScrText and settings are read at once. A null
        /// editedContent means there is no unsaved edit, and every later check on editedContent
        /// treats it that way.
        /// </summary>
        public CommentHtmlBuilderUI([NotNull] CommentThread item, ThreadEditState editedContent, ThreadFilterSelectionAdapter filterAdapter,
            bool showProjectNameInHeader, ExpandedState expandedState, bool isThreadNew, bool hideLastComment, InteractiveMode interactiveMode,
            bool allowEditDeleteButtons, bool isEditDialog, DiffChangeStyle changeStyle, bool forceShowEditedContent = false)
        {
            this.item = item;
            this.editedContent = editedContent;
            this.filterAdapter = filterAdapter;
            this.showProjectNameInHeader = showProjectNameInHeader;
            this.expandedState = expandedState;
            this.isThreadNew = isThreadNew;
            this.hideLastComment = hideLastComment;
            this.interactiveMode = interactiveMode;
            this.allowEditDeleteButtons = allowEditDeleteButtons;
            this.isEditDialog = isEditDialog;
            this.forceShowEditedContent = forceShowEditedContent;

            scrText = item.ScrText;
            settings = scrText.Settings;

            // The style enum is stored only as its display name, because the name is all the HTML
            // needs.
            diffChangeStyle = DiffStyleChoiceHelper.NameForStyle(changeStyle);
        }

        /// <summary>
        /// Converts one comment's XML content into HTML; it is static so that callers without an
        /// instance can use it. If a conflict note has empty content but a resolution action, the
        /// method returns only the resolution message. Any other empty content returns null. Loose
        /// inline nodes that are not p are wrapped into generated paragraphs.
        /// </summary>
        public static string ConvertContentToHtml(XmlNode contentNode, ThreadFilterSelectionAdapter filterAdapter, CommentThread item,
            Comment comment, ProjectSettings settings, bool isFirstComment, bool skipFirstChildNode, bool ignoreScriptureLinks = false, bool ignoreURLLinks = false)
        {
            // prevent Json serialization errors when contentNode is empty
            if (contentNode == null || string.IsNullOrEmpty(contentNode.InnerText.TrimOld()))
            {
                // The value "merged" selects the merged message, and any other non-null action
                // selects the replaced message.
                if (item.Type == NoteType.Conflict && comment.ConflictResolutionAction != null)
                {
                    return string.Format("<p>{0}</p>",
                        comment.ConflictResolutionAction == "merged" ? conflictMergedMessageStr : conflictReplacedMessageStr);
                }
                return null;
            }

            // isInPara tracks whether a generated <p> is still open while loose inline siblings
            // are being collected.
            var strBldr = new StringBuilder();
            var isInPara = false;

            // For example, children text, bold and p become "<p>text<b>…</b></p><p>…</p>". The
            // generated paragraph closes just before the real p, which then writes its own tags.
            for (var i = 0; i < contentNode.ChildNodes.Count; i++)
            {
                var xmlNode = contentNode.ChildNodes[i];
                // Only the very first child of the first comment can be skipped, and only when it
                // is not a p element.
                var isFirstFirstChildNode = isFirstComment && i == 0;
                if (skipFirstChildNode && isFirstFirstChildNode && xmlNode.Name != "p")
                    continue;
                // Global anthropology note content is emitted without generated paragraph
                // wrappers.
                if (!item.IsGlobalAnthroNote)
                {
                    // A whitespace-only node never opens a paragraph, so indentation between
                    // elements does not create empty <p> tags.
                    if (!isInPara && xmlNode.Name != "p" && !(xmlNode is XmlWhitespace))
                    {
                        isInPara = true;
                        strBldr.Append("<p>");
                    }
                    else if (isInPara && xmlNode.Name == "p")
                    {
                        isInPara = false;
                        strBldr.Append("</p>");
                    }
                }
                // isInPara is passed on so that a p handled while a generated paragraph is open
                // does not nest a second <p>. Here it is false for every p, because the branch
                // above has just closed any open paragraph.
                HandleContentNode(strBldr, filterAdapter, item, comment, xmlNode, settings, isInPara, ignoreScriptureLinks, ignoreURLLinks);
            }

            // This closes a generated paragraph that was still open when the content ran out.
            if (isInPara)
                strBldr.Append("</p>");

            return strBldr.ToString();
        }

        #region HTML Construction

        /// <summary>
        /// Classes build up by project type. For example, a plain note-type project in the edit
        /// dialog gets "consultant opened note", and a global anthropology project adds "anthro"
        /// after its base class.
        /// </summary>
        public string GetItemHtml()
        {
            string itemClassString = "project";
            if (scrText.Settings.TranslationInfo.Type.IsGlobalNoteType())
                itemClassString = "global consultant";
            else if (scrText.Settings.TranslationInfo.Type.IsNoteType())
                itemClassString = "consultant";
            if (scrText.Settings.TranslationInfo.Type == ProjectType.GlobalAnthropologyNotes)
                itemClassString += " anthro";
            if (isEditDialog)
                itemClassString += " opened";

            // Any edit state at all, even one with empty fields, counts as unsaved content for the
            // expand and hide decisions below.
            bool forceUnsavedContent = editedContent != null;
            // Clears the shared buffer; without this the previous thread's markup would prefix
            // this one.
            html.Length = 0;
            html.Append("<table id='").Append(item.Id).Append("' class='").Append(itemClassString).Append(" note");
            if (rtl)
                html.Append(" rtl'");
            else
                html.Append("'");

            // The thread is filtered out when a filter exists and rejects it; with no adapter,
            // nothing is filtered.
            bool filtered = filterAdapter != null && !filterAdapter.Accept(item);

            // A hidden or forced thread that carries edits is shown fully expanded, so the unsaved
            // text stays visible; ForceExpanded also removes the toggle buttons later.
            if ((filtered || forceShowEditedContent) && forceUnsavedContent)
                expandedState = ExpandedState.ForceExpanded;

            if (expandedState != ExpandedState.Collapsed)
                html.Append(" aria-expanded='true'");
            // Filtered threads are hidden only when they have no edits. Edited ones stay visible
            // and are marked unsaved in the interactive row.
            if (filtered && !forceUnsavedContent)
                html.Append(" aria-hidden='true'");
            html.Append(">");

            html.Append("<colgroup><col>");
            html.Append("<col></colgroup>");

            html.Append("<tbody>");
            // The header and body rows must come before the interactive row, because the
            // interactive row is the last row of the table body.
            AppendNoteHeader();
            HandleNoteBody();

            // In read mode the thread has no editing row at all.
            if (interactiveMode != InteractiveMode.Read)
                AppendInteractiveArea(filtered || forceShowEditedContent);

            html.Append("</tbody>");
            html.Append("</table>");
            return html.ToString();
        }

        /// <summary>
        /// Writes the tag icon div. For a conflict note the tag number is forced to -1, and a tag
        /// number of 0 becomes 1, so an untagged comment gets the default tag.
        /// </summary>
        private void AppendTagHtml(string iconTypeStr, Enum<NoteStatus> status, string noteSharedStatus, int tagNumber)
        {
            if (item.Type == NoteType.Conflict)
                tagNumber = -1;
            else if (tagNumber == 0)
                tagNumber = 1;

            html.Append("<div class='");

            string tooltipText;
            // The class name and the tooltip both come from the shared builder; the tooltip is
            // returned through the out parameter.
            html.Append(CommentHtmlBuilder.GetTagClassName(item, iconTypeStr, status, tagNumber, scrText, out tooltipText));
            html.Append("' title='").Append(tooltipText).Append("'>");
            
            // A shared status adds an inner div. "accepted" and "declined" map to their own
            // classes, and any other non-empty value maps to the plain shared class.
            if (!string.IsNullOrEmpty(noteSharedStatus))
            {
                string divStr;
                if (noteSharedStatus == "accepted")
                    divStr = "globalconsultant_accepted";
                else if (noteSharedStatus == "declined")
                    divStr = "globalconsultant_declined";
                else
                    divStr = "consultant_shared";
                html.Append(string.Format("<div class='{0}'>&#160;</div>", divStr));
            }
            else
                html.Append("&#160;");

            html.Append("</div>");
        }

        /// <summary>
        /// Writes the header row: the tag icon, links to the reference or references, the project
        /// name, the byline, the assignee, the open and toggle controls, and the quoted word
        /// context. A thread with no comments gets no header row at all.
        /// </summary>
        private void AppendNoteHeader()
        {
            var firstComment = item.Comments.FirstOrDefault();
            if (firstComment == null)
                return;

            // Spelling and consultant notes list every verse they refer to, not just the location.
            bool consultantNote = item.IsSpellingNote || item.IsConsultantNote;

            // Biblical term and anthropology notes use the thread's current selection, and all
            // other notes use the selection where they were first made.
            ScriptureSelection locationInfo = item.IsBTNote || item.IsGlobalAnthroNote ? item.ScriptureSelection : item.OriginalScriptureSelection;

            html.Append("<tr");
            if (item.ReadStatus == TagReadStatus.Unread)
                html.Append(" class='unread'");
            html.Append(">");

            html.Append("<th>");
            AppendTagHtml(CommentUtils.GetIconType(item.Status, item.AssignedUser, scrText).ToString(), item.Status, item.SharedStatus,
                item.TagIds.FirstOrDefault());
            html.Append("</th>");

            html.Append("<th>");
            html.AppendFormat("<ul class='metadata'>" +
                "<li><ul>" +
                "<li class='goto'>");

            // Collects the verse links written below; for anthropology notes the toggle button
            // compares this count with the total.
            HashSet<VerseRef> allHighlightedReferences = new HashSet<VerseRef>();
            if (consultantNote)
            {
                bool anythingOutput = false;
                // For spelling notes the note's own verse is left out, because it is linked
                // separately below. Verses are compared by BBBCCCVVV, so segment letters are
                // ignored.
                var references = item.AllReferencedVerses().Where(verseRef => !item.IsSpellingNote
                                                                           || verseRef.BBBCCCVVV != locationInfo.VerseRef.BBBCCCVVV);
                // The filter applies to individual references only when the project supports
                // comments with several references; otherwise every reference passes.
                if (filterAdapter != null)
                    references = references.Where(vr => !scrText.MultiReferenceCommentSupported || filterAdapter.AcceptReference(vr));
                // Duplicates are removed and links come in canonical order. For example,
                // references to MAT 5:3 and GEN 1:1 are listed GEN 1:1 first.
                foreach (var verseRef in references.Distinct().OrderBy(vr => vr.BBBCCCVVVS))
                {
                    allHighlightedReferences.Add(verseRef);

                    // A line break goes between links, but not before the first one.
                    if (anythingOutput)
                        html
                           .Append("<br/>");
                    // A goto link carries the reference and the thread id separated by '|', so the
                    // handler knows both the verse and the note.
                    html
                       .Append("<a href='goto:")
                       .Append(verseRef)
                       .Append('|')
                       .Append(item.Id)
                       .Append("'>")

                       .Append(verseRef)
                       .Append("</a>");

                    anythingOutput = true;
                    // For spelling notes, just the most-likely reference is added.
                    if (item.IsSpellingNote)
                        break;
                }
            }

            // Every note except a consultant note also links its location verse. A spelling note
            // therefore shows its single other reference followed by its own location.
            if (!item.IsConsultantNote)
            {
                string verseRefString = locationInfo.VerseRef.ToString();
                html
                   .Append("<a href='goto:")
                   .Append(verseRefString)
                   .Append('|')
                   .Append(item.Id)
                   .Append("'>")

                   .Append(verseRefString)
                   .Append("</a>");
            }

            html.Append("</li>");

            // The project name is shown only when the caller asks for it, for example when threads
            // from several projects are mixed.
            if (showProjectNameInHeader)
            {
                html.Append("<li class='project'>")
                    .Append(item.ScrTextName)
                    .Append("</li>");
            }

            // Projects of a global note type get no byline showing author and date.
            if (!settings.TranslationInfo.Type.IsGlobalNoteType())
            {
                html.Append("<li class='byline'>");

                if (consultantNote)
                    html.Append("<br/>");

                html.Append("<ul>");
                AppendUser(html, firstComment.User, "user");
                // The visible date is the first ten characters of the stored date string, and the
                // tooltip adds hour, minute and offset. The stored date must be at least ten
                // characters long, or Substring throws.
                html.Append("<li class='date' title='").Append(GetDateTimeAndOffset(firstComment)).Append("'>")
                    .Append(firstComment.Date.Substring(0, 10))
                    .Append("</li>");

                html.Append("</ul></li>");
            }

            html.Append("</ul></li>");

            html.Append("<li><ul>");

            // Assigned to
            bool noCommentsAreAssignedToUser = string.IsNullOrEmpty(item.AssignedUser);
            // The assignee is shown when the thread or any of its comments has a non-empty
            // assigned user.
            noCommentsAreAssignedToUser = noCommentsAreAssignedToUser
                                          && item.Comments.All(c => string.IsNullOrEmpty(c.AssignedUser));

            if (!settings.TranslationInfo.Type.IsGlobalNoteType() && !settings.TranslationInfo.Type.IsNoteType() && !noCommentsAreAssignedToUser)
                AppendUser(html, UserFilter.GetLocalizedUsername(item.AssignedUser), "assignedTo");

            // The edit dialog is already the opened note, so it gets no open link. A global
            // anthropology project gets an empty list item here.
            if (!isEditDialog)
            {
                html.Append("<li class='open'>");
                if (settings.TranslationInfo.Type != ProjectType.GlobalAnthropologyNotes)
                {
                    html.Append("<a href='open:")
                        .Append(item.Id)
                        .Append("'>")
                        .Append(openStr)
                        .Append("</a>");
                }
                html.Append("</li>");
            }

            // Under ForceExpanded the toggle is left out, so the user cannot collapse unsaved
            // content.
            if (expandedState != ExpandedState.ForceExpanded)
            {
                // The tooltip describes the action: collapse when the note is expanded, expand
                // when it is collapsed.
                string expandStateString = expandedState != ExpandedState.Collapsed ? collapseNoteStr : expandeNoteStr;
                html.Append("<li class='buttons'><a href='toggle:")
                    .Append(item.Id)
                    .Append("' title='")
                    .Append(expandStateString)
                    .Append("'>");
                // Anthropology notes show highlighted/total distinct referenced verses. For
                // example, if two of five were listed above, the link reads 2/5; when the counts
                // match, only 5 is shown.
                if (item.IsGlobalAnthroNote)
                {
                    var numberReferencedVerses = item.AllReferencedVerses().Distinct().Count();

                    if (allHighlightedReferences.Count != numberReferencedVerses)
                        html.AppendFormat("{0}/{1}", allHighlightedReferences.Count, numberReferencedVerses);
                    else
                        html.Append(numberReferencedVerses);
                }
                else
                    html.Append(item.Comments.Count);
                html.Append("</a></li>");
            }

            html.Append("</ul></li>");

            html.Append("</ul>");

            // The quoted text context closes the header, below the metadata list.
            AppendWordContext(locationInfo);

            html.Append("</th>");

            html.Append("</tr>");
        }

        /// <summary>
        /// Writes the quoted context. For biblical term notes this is the original-language term
        /// with its transliteration and gloss; for other notes it is the escaped text before, at
        /// and after the selection.
        /// </summary>
        private void AppendWordContext(ScriptureSelection locationInfo)
        {
            if (item.IsBTNote)
            {
                var extraHeadingInfo = item.ExtraHeadingInfo;
                html.Append("<q>");
                // Any language other than "greek" is tagged as Hebrew.
                var btLanguage = extraHeadingInfo.Language == "greek" ? "grc" : "hbo";
                html.Append(string.Format("<span class='btLabel'>{0}</span>", Localizer.Str("Dravilixl Term:")));
                html.Append(string.Format("<span class='btTerm' lang='{0}'>{1}</span>", btLanguage, extraHeadingInfo.Lemma));
                html.Append(string.Format("<span class='btTranslit'>{0}</span>", extraHeadingInfo.Transliteration));
                html.Append(string.Format("<span class='btGloss'>{0}</span>", extraHeadingInfo.Gloss));
                html.Append("</q>");
            }
            else
            {
                // Direction here follows the project language, not the UI language held in rtl.
                string rtlChars = scrText.Language.RightToLeft ? " dir='rtl'" : "";
                html.Append("<q lang='").Append(settings.LanguageID.Id).Append("'").Append(rtlChars).Append(">");
                if (!string.IsNullOrEmpty(locationInfo.ContextBefore))
                    html.Append("<span class='contextBefore'>").Append(SecurityElement.Escape(locationInfo.ContextBefore)).Append("</span>");
                if (!string.IsNullOrEmpty(locationInfo.SelectedText))
                    html.Append("<span class='selectedText'>").Append(SecurityElement.Escape(locationInfo.SelectedText)).Append("</span>");
                if (!string.IsNullOrEmpty(locationInfo.ContextAfter))
                    html.Append("<span class='contextAfter'>").Append(SecurityElement.Escape(locationInfo.ContextAfter)).Append("</span>");
                html.Append("</q>");
            }
        }

        /// <summary>
        /// Writes one table row for each shown comment. Deleted comments, and reattached comments
        /// of anthropology notes, are skipped but still count in the indices. As a result, "first"
        /// and "last" refer to positions in the full list.
        /// </summary>
        private void HandleNoteBody()
        {
            // Worked out once for the loop, because the tag-change test for the first comment
            // depends on all later comments.
            var tagsChangedAfterFirstComment = DetermineIfTagsChangedAfterFirstComment(item);
            var anyCommentsAssignedToUser = false;

            // This label is fetched here rather than in the static constructor.
            var reattachedString = Localizer.Str("(Re-attached)");
            for (var i = 0; i < item.Comments.Count; i++)
            {
                var comment = item.Comments[i];
                if (comment.Deleted)
                    continue;

                if (item.IsGlobalAnthroNote && comment.ReattachedLocation != null)
                    continue;

                bool firstComment = i == 0;
                bool lastComment = i == item.Comments.Count - 1;
                // Any non-null assigned user counts as an assignment here, even an empty string.
                bool currentCommentIsAssignedToUser = comment.AssignedUser != null;

                // Don't show last comment if flag is set to true
                if (lastComment && hideLastComment)
                {
                    break;
                }

                html.Append("<tr");
                // The id "<threadId>last" marks the final row written, so it can be found in the
                // page.
                if (lastComment
                    // If we are hiding the last comment, for history diffs, we need to mark the second to last comment as the last comment.
                    // Hide last comment when doing history diffs using pinnedview.
                    || (hideLastComment && i == item.Comments.Count - 2))
                {
                    html.Append(" id='").Append(item.Id).Append("last'");
                }
                // Read status is checked per comment, so a partly read thread shows unread marks
                // only on the newer rows.
                if (!ThreadStatus.IsCommentRead(item, comment))
                    html.Append(" class='unread'");
                html.Append("><th>");

                // has any tag changes happened, besides the first comment
                int tag = comment.TagsAddedIds.FirstOrDefault();
                bool isReattached = comment.Reattached != null;
                bool isSpellingOrGlobalConsultantNote = item.IsSpellingNote || item.IsConsultantNote;

                // The icon cell shows a tag in four cases: when a tag was added by a later comment
                // (or by the first comment, if tags also changed afterward), when the comment
                // resolves, when a later comment sets To Do, and when a share banner applies for
                // any user except the one with that exact name.
                if ((tag != 0 && (!firstComment || tagsChangedAfterFirstComment)) // tag change
                    || comment.Status == NoteStatus.Resolved // resolved
                    || (comment.Status == NoteStatus.Todo && i > 0) // reopened
                    || (comment.Shared != null && scrText.User.Name != "Global Notes Editor")) // project shared banner
                {
                    // When a comment shows an icon without adding a tag, the nearest earlier tag
                    // is used. For example, if comment 3 resolves and comment 1 added tag 4, the
                    // icon uses tag 4; if no earlier tag is found, 0 stays and AppendTagHtml turns
                    // it into 1.
                    if (tag == 0)
                    {
                        // Search backwards for tag.
                        for (var tagIndex = i - 1; tagIndex >= 0; tagIndex--)
                        {
                            tag = item.Comments[tagIndex].TagsAddedIds.FirstOrDefault();
                            if (tag != 0)
                                break;
                        }
                    }
                    // The comment's own share state is passed in, so the share banner belongs to
                    // this row.
                    AppendTagHtml(null, comment.Status, comment.Shared, tag);
                }
                else if (isReattached && !isSpellingOrGlobalConsultantNote)
                {
                    html.Append("<div class='reattached'")
                        .Append(" title='")
                        .Append(reaatachedNoteIconTooltip)
                        .Append("'")
                        .Append(">&#160;</div>");
                }
                else
                    html.Append("&#160;");
                html.Append("</th>");
                html.Append("<td>");
                html.Append("<div>");

                html.Append("<ul class='metadata'>");

                // Searches backward from this comment, including it, for the most recent assignee.
                var assignedToLastAssignedUser = FindLastAssignedUser(i);

                // The author is hidden when they match that assignee. For example, a reply written
                // by X after the note was assigned to X shows no author; with no assignee the
                // value is "", so a named author is always shown.
                bool displayAuthor = comment.User != assignedToLastAssignedUser;

                // The nested list is opened only when a goto link or an author will go in it, and
                // the same test closes it below.
                if (isReattached || displayAuthor)
                    html.Append("<li><ul>");

                if (isReattached)
                {

                    // A reattached comment links the verse it was moved to, not the thread's
                    // original location.
                    var verseRef = comment.ReattachedLocation.VerseRef.ToString();
                    html.Append("<li class='goto'><a href='goto:")
                        .Append(verseRef)
                        .Append('|')
                        .Append(item.Id)
                        .Append("'>")
                        .Append(verseRef)
                        .Append("</a></li>");
                    if (!item.IsSpellingNote)
                        html.Append("<li>" + reattachedString + "</li>");
                }

                if (displayAuthor)
                    AppendUser(html, comment.User, "user");

                html.Append("<li class='date' title='").Append(GetDateTimeAndOffset(comment)).Append("'>")
                    .Append(comment.Date.Substring(0, 10))
                    .Append("</li>");

                if (isReattached || displayAuthor)
                    html.Append("</ul></li>");

                // Tracks whether any comment so far, including this one, has a non-empty assignee.
                if (!string.IsNullOrEmpty(comment.AssignedUser))
                    anyCommentsAssignedToUser = true;

                // The assignee appears only in projects that are not note-type projects, and only
                // when this comment's assignee is non-null.
                bool displayAssignedToUser = !settings.TranslationInfo.Type.IsNoteType() && (currentCommentIsAssignedToUser || (firstComment && anyCommentsAssignedToUser))
                    && comment.AssignedUser != null;
                // The toggle sits on the last row only when there are more than two comments and
                // the thread is not force-expanded.
                bool displayToggleExpandedState = lastComment && item.Comments.Count > 2 && expandedState != ExpandedState.ForceExpanded;

                if (displayAssignedToUser && displayToggleExpandedState)
                    html.Append("<li><ul>");

                if (displayAssignedToUser)
                    AppendUser(html, UserFilter.GetLocalizedUsername(comment.AssignedUser), "assignedTo");

                if (displayToggleExpandedState)
                {
                    html.Append("<li class='buttons'>"); // This is prompting to an expand/collapse button
                    var expandedStateString = expandedState != ExpandedState.Collapsed ? collapseNoteStr : expandeNoteStr;
                    html.Append("<a href='toggle:")
                        .Append(item.Id)
                        .Append("' title='")
                        .Append(expandedStateString)
                        .Append("'>&#160;</a>")
                        .Append("</li>");
                }
                if (displayAssignedToUser && displayToggleExpandedState)
                    html.Append("</ul></li>");

                html.Append("</ul>");

                // For Spelling & Consultant Notes show the context for the comments
                if (isReattached && !firstComment)
                    AppendWordContext(comment.ReattachedLocation);

                // First note is handled separately below.
                if (!isThreadNew)
                    HandleContents(comment, firstComment);

                // Edit and delete appear only on the last comment, when the current user wrote it,
                // it carries no conflict resolution, and it is not the first comment of a
                // conflict.
                bool showEditDelete = allowEditDeleteButtons && !isThreadNew && i == item.Comments.Count -1 && comment.ConflictResolutionAction == null
                                      && comment.User == this.scrText.User.Name && (comment.Type != NoteType.Conflict || i > 0);
                if (showEditDelete)
                {
                    // The buttons sit on the side away from the start of the text, the left side
                    // for right-to-left project languages.
                    string direction = scrText.Language.RightToLeft ? "left : 0" : "right : 0";  
                    html.Append("<ul class='edit'")
                        .Append("style='" + direction + "'>")
                        .Append("<li class='buttons'>"); // This is inserting the hidden edit & delete buttons

                    // The link value holds the thread id and the comment index, for example
                    // "edit:ab12:3", so the handler knows which comment to change.
                    html.Append("<a href='edit:")
                        .Append(item.Id)
                        .Append(":" + i.ToString())
                        .Append("'>&#160;</a>");

                    html.Append("<a href='delete:")
                        .Append(item.Id)
                        .Append(":" + i.ToString())
                        .Append("'>&#160;</a>");
                    html.Append("</li></ul>");
                }

                html.Append("</div></td>");
                html.Append("</tr>");
            }
        }

        /// <summary>
        /// Returns the assignee of the nearest comment at or before the given index. A non-null
        /// empty string also counts. Returns "" when no comment up to that point has one.
        /// </summary>
        private string FindLastAssignedUser(int commentIndex)
        {
            // find last user assigned-to
            for (var j = commentIndex; j >= 0; j--)
            {
                if (item.Comments[j].AssignedUser != null)
                    return item.Comments[j].AssignedUser;
            }
            return "";
        }

        /// <summary>
        /// Writes a comment's body. For the first comment of a conflict note that has content, the
        /// conflict panel replaces the normal body. Later comments that record a resolution get a
        /// banner above their contents.
        /// </summary>
        private void HandleContents(Comment comment, bool isFirstComment)
        {
            if (item.Type == NoteType.Conflict)
            {
                var firstNode = comment.Contents?.FirstChild;
                if (isFirstComment && firstNode != null)
                {
                    AppendConflictNoteDetails(comment, firstNode);
                    return;
                }
                else
                {
                    var resolutionAction = comment.ConflictResolutionAction;
                    if (resolutionAction != null)
                    {
                        html.Append("<div class='conflict'>");
                        html.Append("<div class='resolution'>");

                        html.Append("<span>")
                            .Append(resolutionAction == "merged" ? conflictMergedMessageStr : conflictReplacedMessageStr)
                            .Append("</span>");

                        html.Append("</div>");
                        html.Append("</div>");
                    }
                }
            }

            // Reached by every comment except the first comment of a conflict that has content;
            // that case returns above after writing the conflict panel.
            AppendContentBlock(comment.Contents, comment, isFirstComment, false, false);
        }

        /// <summary>
        /// Writes the conflict panel: a history link, the conflict message, the style legend and,
        /// when resolution options exist, a choice of action followed by the changes for that
        /// choice.
        /// </summary>
        private void AppendConflictNoteDetails(Comment comment, XmlNode firstNode)
        {
            html.Append("<div class='conflict'>");

            html.Append("<div class='deck'>");
            html.Append("<a href='history:").Append(item.Id).Append("'>").Append(verseHistoryStr).Append("</a>");

            html.Append("<span title='");
            // The text of the first content node becomes the tooltip on the conflict message.
            html.Append(firstNode.InnerText);
            html.Append("'>").Append(CommentHtmlBuilder.ConflictMessage(comment)).Append("</span>");

            // insert the style string, applying appropriate formatting
            html.Append("<span class='style label'>").AppendFormat(conflictChangesStr, diffChangeStyle).Append("</span>");

            // A bit set of allowed actions; None means the conflict cannot be resolved here, so
            // only the rejected changes are shown.
            var resolutionOptions = CommentHtmlBuilder.GetResolutionOptions(item);

            if (resolutionOptions == ConflictResolutionOptions.None)
                html.Append("<br/>")
                    .Append("<span>")
                    .Append(conflictRejectedChangesStr)
                    .Append("</span>");

            html.Append("</div>"); // end 'deck'

            if (resolutionOptions != ConflictResolutionOptions.None)
            {
                // Each flag is tested on its own; either, both or neither of replace and merge can
                // be offered, while accept is always offered.
                var canReplaceAction = (resolutionOptions & ConflictResolutionOptions.CanReplaceAction) != 0;
                var canMergeAction = (resolutionOptions & ConflictResolutionOptions.CanMergeAction) != 0;

                // With forceShowEditedContent the options block is marked unsaved, like other
                // unsaved controls.
                html.Append($"<div class='conflictOptions{(forceShowEditedContent ? " unsaved" : "")}'>" +
                            $"<span class='conflictLabel'>");
                html.Append(conflictAcceptLabel);
                html.Append("</span>" +
                            "<select name='conflictOptions' onchange=\"location.href='http://somehost/actionchanged.php?' + this.value\">");
                // Accept pairs with a null choice, so it is selected when the edit state has no
                // resolution yet.
                html.Append(ConflictOption("accept", item.Id, editedContent, null, conflictActionAccept));
                if (canReplaceAction)
                    html.Append(ConflictOption("replace", item.Id, editedContent, "replaced", conflictActionReplace));
                if (canMergeAction)
                    html.Append(ConflictOption("merge", item.Id, editedContent, "merged", conflictActionMerge));
                html.Append("</select></div>");

                // The default and "replaced" views show two blocks, accepted and rejected;
                // "merged" shows a single diff instead.
                if (editedContent == null || editedContent.ConflictResolution == null || editedContent.ConflictResolution == "replaced")
                {

                    XmlNode acceptedXml, rejectedXml;
                    bool invertChanges;
                    // With no choice made, the stored accepted changes are shown as accepted.
                    // Choosing replace swaps the two roles and flips invertChanges.
                    if (editedContent == null || editedContent.ConflictResolution == null)
                    {
                        acceptedXml = comment.AcceptedChangeXml;
                        rejectedXml = comment.Contents;
                        invertChanges = false;
                    }
                    else
                    {
                        rejectedXml = comment.AcceptedChangeXml;
                        acceptedXml = comment.Contents;
                        invertChanges = true;
                    }

                    if (acceptedXml != null)
                    {
                        html.Append("<div class='accepted changes'>");
                        // invertChanges fills the skipFirstChildNode parameter. In the default
                        // view the accepted block keeps its first non-p child and the rejected
                        // block drops it; choosing replace reverses this.
                        AppendContentBlock(acceptedXml, comment, true, invertChanges, false);
                        html.Append("</div>");
                    }

                    if (rejectedXml != null)
                    {
                        html.Append("<span class='conflictLabel'>");
                        html.Append(conflictRejectLabel);
                        html.Append("</span>");
                        html.Append("<div class='rejected changes'>");
                        AppendContentBlock(rejectedXml, comment, true, !invertChanges, false);
                        html.Append("</div>");
                    }
                }
                else
                {
                    html.Append("<div class='accepted changes'>");
                    // For a merge, the merged USFM is compared with the verse USFM taken from the
                    // comment. The resulting diff string is parsed as XML by the string overload
                    // of AppendContentBlock.
                    var mergedUsfm = CommentEditHelper.GetMergedUsfm(item);
                    var diffVerseUsfm = CommentEditHelper.GetDiffVerseUsfm(comment.Contents);
                    string differences = DiffToken.GetDiffString(item.ScrText, item.VerseRef.BookNum, diffVerseUsfm, mergedUsfm);
                    AppendContentBlock(differences, comment, true, false, false);
                    html.Append("</div>");
                }
            }
            else
            {
                // With no options, the comment contents alone are shown as rejected changes, with
                // the first non-p child skipped.
                html.Append("<div class='rejected changes'>");
                AppendContentBlock(comment.Contents, comment, true, true, false);
                html.Append("</div>");
            }
            html.Append("</div>"); // end of conflict
        }

        /// <summary>
        /// For anthropology comments with no verse of their own, replaces the references element's
        /// children with one link block for each distinct referenced verse, in canonical order.
        /// Only the opening tag is written here; HandleContentNode appends the closing tag.
        /// </summary>
        private static void AddReferenceMetadataToAnthroNote(XmlElement xe, CommentThread item, Comment comment, StringBuilder strBldr)
        {
            if (!item.IsGlobalAnthroNote)
                return;
            if (!string.IsNullOrEmpty(comment.Verse))
                return; // Only do this when there isn't verse info..

            OpenNodeNameAndAttributes(xe, strBldr);
            StringBuilder strBldrlist = new StringBuilder();
            foreach (var verseRef in item.AllReferencedVerses().Distinct().OrderBy(v => v.BBBCCCVVVS))
            {
                var scrLink = ScriptureLinksHelper.CreateScriptureLinks(item.ScrText, comment.VerseRefStr, item.Id, verseRef.ToString());
                strBldrlist.Append("<div class='reference'>").Append(scrLink).Append("</div>");
            }
            strBldr.Append(strBldrlist);
        }
        /// <summary>
        /// Builds one option. Its value joins the action and the thread id, for example
        /// "merge:ab12". It is marked selected when the edit state's resolution equals
        /// optionChoice; a null optionChoice matches a null resolution.
        /// </summary>
        private static string ConflictOption(string action, string itemId, ThreadEditState editedContent,
            [CanBeNull] string optionChoice, string optionText)
        {
            var selected = editedContent != null && editedContent.ConflictResolution == optionChoice ? " selected='selected'" : "";
            return string.Format("<option value='{0}:{1}'{2}>{3}</option>", action, itemId, selected, optionText);
        }

        /// <summary>
        /// Wraps the diff string in a contents root so that it parses as one XML document; a string
        /// that is not well-formed makes LoadXml throw an XmlException.
        /// </summary>
        private void AppendContentBlock(string differences, Comment comment,
            bool isFirstComment, bool skipFirstChildNode, bool ignoreScriptureLinks)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml("<contents>" + differences + "</contents>");

            AppendContentBlock(xmlDoc.DocumentElement, comment, isFirstComment, skipFirstChildNode, ignoreScriptureLinks);
        }

        /// <summary>
        /// Wraps content in a blockquote tagged with the comment's language, or the project
        /// language if the comment has none, and sets dir='rtl' when that language is
        /// right-to-left.
        /// </summary>
        private void AppendContentBlock(XmlNode contents, Comment comment, bool isFirstComment, bool skipFirstChildNode, bool ignoreScriptureLinks)
        {
            var commentLanguage = !string.IsNullOrEmpty(comment.Language) ? comment.Language : settings.LanguageID.Id;
            var language = ScrTextCollection.FindLanguage(commentLanguage);
            html.Append("<blockquote lang='").Append(commentLanguage);
            if (language != null && language.RightToLeft)
                html.Append("' dir='rtl");

            html.Append("'>");
            // Null content, content with no children, or content holding only a lone U+FEFF
            // character gives an empty blockquote.
            if (contents == null || contents.FirstChild == null || contents.InnerText == "\uFEFF")
            {
                html.Append("</blockquote>");
                return;
            }

            // ConvertContentToHtml can return null; appending a null string adds nothing, so the
            // blockquote is simply left empty.
            html.Append(ConvertContentToHtml(contents, filterAdapter, item, comment, settings, isFirstComment, skipFirstChildNode, ignoreScriptureLinks, false));
            html.Append("</blockquote>");
        }

        /// <summary>
        /// Converts one XML node, recursing into its children. Known element names map to HTML
        /// tags, text is escaped and gets links, and other elements are copied with their
        /// attributes. Whitespace nodes are dropped unless skipWhiteSpace is false.
        /// </summary>
        private static void HandleContentNode(StringBuilder strBldr, ThreadFilterSelectionAdapter filterAdapter, CommentThread item, Comment comment, XmlNode node, ProjectSettings settings,
            bool isInParaElement, bool ignoreScriptureLinks, bool ignoreURLLinks, bool skipWhiteSpace = true)
        {
            if (node is XmlWhitespace)
            {
                if(!skipWhiteSpace)
                    strBldr.Append(node.InnerText);
                return;
            }
            bool handledNote = false;

            // If this is a note from a glabal anthropologist user, then we want to give it some special handling 
            if (item.IsGlobalAnthroNote)
            {
                // Anthropology notes have two special element classes, scrtext and references,
                // that are rendered differently from the rest.
                if (node.NodeType == XmlNodeType.Element && node.Attributes != null)
                {
                    var xe = ((XmlElement) node);
                    if (xe.HasAttribute("class"))
                    {
                        var classAttribute = xe.Attributes["class"].Value;
                        // Classes are split on spaces and matched as whole tokens, so "scrtext-x"
                        // does not count as scrtext.
                        var classNames = classAttribute.Split(' ');
                        if (classNames.Contains("scrtext"))
                        {
                            // Handle the scripture citation node
                            HandleScrTextFilterContent(strBldr, item, comment, filterAdapter, node, settings, ignoreURLLinks);
                            handledNote = true;
                        }
                        else if (classNames.Contains("references"))
                        {
                            // Handle the html content that contains reference links
                            AddReferenceMetadataToAnthroNote(xe, item, comment, strBldr);
                            handledNote = true;
                        }
                    }
                    if (handledNote)
                    {
                        // The special handlers open the element but leave it open, so it is closed
                        // here with the source element's name.
                        strBldr.Append("</" + xe.Name + ">");
                        return;
                    }
                    // Otherwise, just let normal handling take place
                }
            }

            if (node.Name == "p")
            {
                // In anthropology projects, paragraph text never gets scripture links.
                ignoreScriptureLinks = settings.TranslationInfo.Type == ProjectType.GlobalAnthropologyNotes || ignoreScriptureLinks;

                // Paragraphs which start with project, created by or categories are the metadata
                // They will not be handled through the below filter
                if (settings.TranslationInfo.Type == ProjectType.GlobalConsultantNotes)
                {
                    if (node.InnerText.StartsWith("Created By:", StringComparison.OrdinalIgnoreCase) ||
                        node.InnerText.StartsWith("Project:", StringComparison.OrdinalIgnoreCase) ||
                        node.InnerText.StartsWith("Categories:", StringComparison.OrdinalIgnoreCase))
                    {
                        strBldr.Append("<p class='metadata'>");

                        foreach (XmlNode childNode in node.ChildNodes)
                            HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, ignoreScriptureLinks, ignoreURLLinks);

                        strBldr.Append("</p>");
                        return;
                    }
                }

                // A p reached while a generated or outer paragraph is open does not write its own
                // tags, so its children merge into the open paragraph and no <p> is nested.
                if (!isInParaElement)
                    OpenNodeNameAndAttributes(node, strBldr);

                foreach (XmlNode childNode in node.ChildNodes)
                    HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, ignoreScriptureLinks, ignoreURLLinks);

                if (!isInParaElement)
                    strBldr.Append("</p>");
            }
            else if (node.Name == "bold" && node.FirstChild != null && node.FirstChild.Name == "color")
            {
                strBldr.Append("<u>");
                foreach (XmlNode childNode in node.FirstChild.ChildNodes)
                    HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, ignoreScriptureLinks, ignoreURLLinks, false);
                strBldr.Append("</u>");
            }
            else if (node.Name == "bold")
            {
                strBldr.Append("<b>");
                foreach (XmlNode childNode in node.ChildNodes)
                    HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, ignoreScriptureLinks, ignoreURLLinks);
                strBldr.Append("</b>");
            }
            else if (node.Name == "italic")
            {
                strBldr.Append("<i>");
                foreach (XmlNode childNode in node.ChildNodes)
                    HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, ignoreScriptureLinks, ignoreURLLinks);
                strBldr.Append("</i>");
            }
            else if (node.Name == "language")
            {
                // A language element without a name attribute falls back to the project language.
                var name = node.Attributes?.Cast<XmlAttribute>().FirstOrDefault(a => a.Name == "name");
                var paraLang = name != null ? name.Value : settings.LanguageID.Id;
                // GetRtlAttribute returns either an empty string or a dir attribute with a
                // trailing space, so the tag forms correctly in both cases.
                strBldr.AppendFormat("<span {0}lang='{1}'>", GetRtlAttribute(paraLang), paraLang);
                foreach (XmlNode childNode in node.ChildNodes)
                    HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, ignoreScriptureLinks, ignoreURLLinks);
                strBldr.Append("</span>");
            }
            else if (node.Name == "strikethrough" && node.FirstChild != null && node.FirstChild.Name == "color")
            {
                strBldr.Append("<s>");
                foreach (XmlNode childNode in node.FirstChild.ChildNodes)
                    HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, ignoreScriptureLinks, ignoreURLLinks, false);
                strBldr.Append("</s>");

            }
            else if (node is XmlText)
            {
                // Text is escaped before links are added, so link markup from the helpers is not
                // escaped again. Conflict notes, and calls without an item or comment, get no
                // links.
                var escaped = node.Value.EscapeHtml();
                if (item != null && item.Type != NoteType.Conflict && comment != null)
                {
                    if (!ignoreURLLinks)
                        escaped = UrlLinksHelper.CreateScriptureLinks(escaped);
                    if (!ignoreScriptureLinks)
                        escaped = ScriptureLinksHelper.CreateScriptureLinks(item.ScrText, comment.VerseRefStr, item.Id, escaped);
                }
                strBldr.Append(escaped);
            }
            else
            {
                // Any other element is copied with its name and attributes as they are, and its
                // children are converted.
                OpenNodeNameAndAttributes(node, strBldr);

                foreach (XmlNode childNode in node.ChildNodes)
                    HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, ignoreScriptureLinks, ignoreURLLinks);

                strBldr.Append("</").Append(node.Name).Append('>');
            }
        }

        /// <summary>
        /// Renders an anthropology scripture citation. The second child node holds the reference
        /// text, and the filter verdict on that reference is added as a class, filter-accepted or
        /// filter-rejected. With no adapter, the citation counts as accepted.
        /// </summary>
        private static void HandleScrTextFilterContent(StringBuilder strBldr, CommentThread item, Comment comment, ThreadFilterSelectionAdapter filterAdapter, XmlNode node, ProjectSettings settings, bool ignoreURLLinks)
        {
            var textBookRef = node.ChildNodes[1].InnerText.Trim();

            var filter = "filter-accepted";
            if (filterAdapter != null && !filterAdapter.AcceptReference(new VerseRef(textBookRef)))
            {
                filter = "filter-rejected";
            }
            // A shallow clone is changed instead of the source node, so the comment's stored XML
            // keeps its original class.
            var spanNode = node.CloneNode(false);
            // The class attribute always exists here, because the caller comes here only for an
            // element whose class contains scrtext.
            var xmlAttribute = spanNode.Attributes["class"];
            xmlAttribute.Value = xmlAttribute.Value + " " + filter;
            OpenNodeNameAndAttributes(spanNode, strBldr);

            // Whitespace is kept only in the first span child. Scripture links are never added
            // inside a citation, since true is passed for ignoreScriptureLinks.
            var handledAnchor = false;
            foreach (XmlNode childNode in node.ChildNodes)
            {
                bool skipWhiteSpace;
                if (!handledAnchor && childNode.Name == "span")
                {
                    handledAnchor = true;
                    skipWhiteSpace = false;

                }
                else
                {
                    skipWhiteSpace = true;
                }

                HandleContentNode(strBldr, filterAdapter, item, comment, childNode, settings, true, true, ignoreURLLinks, skipWhiteSpace);
            }
        }

        /// <summary>
        /// Writes an opening tag with the node's name and attributes; the caller writes the closing
        /// tag.
        /// </summary>
        private static void OpenNodeNameAndAttributes(XmlNode node, StringBuilder strBldr)
        {
            strBldr.Append('<').Append(node.Name);
            CopyAttributes(node, strBldr);
            strBldr.Append('>');
        }

        /// <summary>
        /// Attribute values are copied as they are, each between single quotes.
        /// </summary>
        private static void CopyAttributes(XmlNode node, StringBuilder strBldr)
        {
            if (node.Attributes != null)
            {
                foreach (XmlAttribute attribute in node.Attributes)
                    strBldr.Append(' ').Append(attribute.Name).Append("='").Append(attribute.Value).Append("'");
            }
        }

        /// <summary>
        /// Looks up the language by id; an unknown id gives no direction attribute.
        /// </summary>
        private static string GetRtlAttribute(string paraLang)
        {
            var language = ScrTextCollection.FindLanguage(paraLang);
            return language?.RightToLeft == true ? "dir=\"rtl\" " : "";
        }

        /// <summary>
        /// Writes the editing rows. An optional row shows a proposed new selection; the editor row
        /// holds an editable blockquote with any unsaved text and, unless only the text portion is
        /// wanted, the resolve, assign, OK and Cancel controls.
        /// </summary>
        private void AppendInteractiveArea(bool highlightUnsavedContent)
        {
            // When the edit moves the note to a new selection, that selection's context is shown
            // above the editor with the reattached marker.
            if (editedContent?.NewSelectedText != null)
            {
                html.Append("<tr>");
                html.Append("<td><div class='reattached'")
                   .Append(" id='proposedChanges'")
                   .Append(" title='")
                   .Append(reaatachedNoteIconTooltip)
                   .Append("'")
                   .Append(">&#160;</div></td>");
                html.Append("<td>");

                AppendWordContext(editedContent.NewSelectedText);

                html.Append("</td>");

                html.Append("</tr>");
            }


            html.Append("<tr class='interactive'>");

            html.Append("<th>");
            // The editor's icon cell shows a tag only when the edit adds tags; the first added tag
            // is used.
            if (editedContent == null || editedContent.TagsAdded == null)
                html.Append("&#160;");
            else
                AppendTagHtml(CommentUtils.GetIconType(item.Status, item.AssignedUser, scrText).ToString(), item.Status, item.SharedStatus,
                    editedContent.TagsAdded.FirstOrDefault());
            html.Append("</th>");

            html.Append("<td");
            if (highlightUnsavedContent && editedContent != null)
                html.Append(" class='unsaved'");
            html.Append(">");
            html.Append("<div>");

            // The editor language is, in order of preference, the edit's language, the language
            // last picked for this project, or the project language.
            var languageId = editedContent != null ? editedContent.LanguageName : "";
            if (string.IsNullOrEmpty(languageId))
            {
                languageId = GetSavedLanguageIdForProject(item.ScrText.Guid) ?? scrText.Settings.LanguageID.Id;
            }

            // The blockquote id is the thread id plus "bp", so each thread's editor can be found
            // in the page.
            html.Append("<blockquote id='").Append(item.Id).Append("bp' contenteditable='true' lang='").Append(languageId).Append("'");
            if (highlightUnsavedContent && editedContent != null && !string.IsNullOrEmpty(editedContent.ContentsHtml))
                html.Append(" class='unsaved'");

            if (rtl)
                html.Append("style='text-align: right'");
            html.Append(">");


            // Unsaved HTML is inserted as it is, so the editor reopens with the user's formatting.
            if (editedContent != null)
                html.Append(editedContent.ContentsHtml);

            html.Append("</blockquote>");

            // In text-only mode the row ends after the editor, with no form or buttons.
            if (interactiveMode == InteractiveMode.ShowOnlyTextPortion)
            {
                html.Append("</div></td>");
                html.Append("</tr>");
                return;
            }
            html.Append("<form action=''>");
            html.Append("<fieldset>");

            html.Append("<ul>");

            var tagId = item.TagIds.FirstOrDefault();
            var tag = CommentTags.Get(scrText);
            // Resolve or unresolve is offered only to users who may resolve the thread's first
            // tag, and never in note-type projects. Unresolve appears only for a resolved thread
            // that has an edit state.
            if (item.CanCurrentUserResolve(tag.Get(tagId)) && !scrText.Settings.TranslationInfo.Type.IsNoteType())
            {
                if (editedContent != null && item.Status == NoteStatus.Resolved)
                    html.Append("<li><a href='unresolve:").Append(item.Id).Append("'>").Append(unresolveStr).Append("</a></li>");
                else
                    html.Append("<li><a href='resolve:").Append(item.Id).Append("'>").Append(resolveStr).Append("</a></li>");
            }

            html.Append("<ul>");

            // Assignment is not offered in note-type projects.
            if (!scrText.Settings.TranslationInfo.Type.IsNoteType())
            {
                html.Append("<li>");
                html.Append("<label>").Append(assignToStr + ":").Append("</label>");

                html.Append("<select name='assignTo' title='").Append(assignToStr).Append("'");
                if (highlightUnsavedContent && editedContent != null && !string.IsNullOrEmpty(editedContent.AssignedUser))
                    html.Append(" class='unsaved'");
                html.Append(">");
                string selectedUser;
                // The preselected user is, in order, the edit's assignee, the thread's reply-to
                // user, or the thread's assignee. If that user is not in the assignable list,
                // nothing is preselected.
                if (editedContent != null && !string.IsNullOrEmpty(editedContent.AssignedUser))
                    selectedUser = editedContent.AssignedUser;
                else
                {
                    if (!string.IsNullOrEmpty(item.ReplyToUser))
                        selectedUser = item.ReplyToUser;
                    else
                        selectedUser = item.AssignedUser;
                }
                var list =  CommentThread.GetAssignToUsers(scrText, false).ToList();
                if (!list.Contains(selectedUser))
                    selectedUser = "";
                foreach (var user in CommentThread.GetAssignToUsers(scrText, false))
                {
                    html.Append("<option value='").Append(user).Append("'");
                    if (user == selectedUser)
                        html.Append(" selected");
                    html.Append(">");

                    html.Append(UserFilter.GetLocalizedUsername(user)).Append("</option>");
                }
                html.Append("</select>");

                html.Append("</li>");
            }

            // The OK link also carries an id, "ok:<threadId>", so it can be found in the page.
            html.Append("<li><a href='ok:")
                .Append(item.Id)
                .Append("' id='ok:")
                .Append(item.Id)
                .Append("'>")
                .Append(okStr)
                .Append("</a></li>");

            html.Append("<li><a href='cancel:").Append(item.Id).Append("'>").Append(cancelStr).Append("</a></li>");

            html.Append("</ul>");
            html.Append("</ul>");

            html.Append("</fieldset>");
            html.Append("</form>");

            html.Append("</div></td>");
            html.Append("</tr>");
        }

        /// <summary>
        /// Appends a list item with the given class and the user name as given.
        /// </summary>
        private static void AppendUser(StringBuilder html, string userName, string className)
        {
            html.Append("<li class='").Append(className).Append("'>")
                .Append(userName)
                .Append("</li>");
        }

        /// <summary>
        /// Used for the date tooltip; the visible date text is cut from Comment.Date separately.
        /// </summary>
        private static string GetDateTimeAndOffset(Comment comment)
        {
            return DateTimeUtils.GetHourMinAndOffset(comment.DateTime);
        }
        #endregion

        #region HTML Utilities

        /// <summary>
        /// Reads the language last chosen for this project from the comment editor's saved
        /// settings. Returns null when there are no saved choices or none for this project, and the
        /// caller then uses the project language.
        /// </summary>
        private static string GetSavedLanguageIdForProject(HexId scrTextId)
        {
            CommentEditorFormMemento formMemento = SharedSettings.Settings.Default.CommentEditorFormMemento;
            Dictionary<HexId, string> projectLanguageChoices = formMemento?.ProjectLanguageChoices;
            if (projectLanguageChoices == null)
                return null;
            projectLanguageChoices.TryGetValue(scrTextId, out string mostRecentChoice);
            return mostRecentChoice;
        }

        /// <summary>
        /// True when any comment after the first has a non-null TagsAdded. The first comment is
        /// left out, so for example a thread whose only tag was set by its first comment returns
        /// false.
        /// </summary>
        private static bool DetermineIfTagsChangedAfterFirstComment(CommentThread item)
        {
            for (var i = 1; i < item.Comments.Count; i++)
            {
                var comment = item.Comments[i];
                if (comment.TagsAdded != null)
                    return true;
            }
            return false;
        }

        #endregion
    }
}
