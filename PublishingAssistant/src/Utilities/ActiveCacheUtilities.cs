/*
 * Tracks which InDesign document, book and job is active and keeps wrappers for them in static
 * state that every caller shares. Lookups first compare the cached wrappers with the live InDesign
 * objects by full name and job folder, and reuse them when they match. Otherwise they dispose the
 * old document wrapper, rebuild from the live document or book, check saved state, extension, data
 * version and InDesign version, and store the result through SetCachedActiveClasses. A parallel
 * set of path strings records the last document, book and job folder, and ZipPath picks the most
 * specific of them under the settings directory. The Validate variants also require the document
 * and book to share a job folder and the document to belong to the book, and they throw otherwise.
 */
namespace PublishingAssistant.Utilities
{
    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Windows.Forms;
    using InDesign;
    using PublishingAssistant;
    using PublishingAssistant.DocumentNotes;
    using PublishingAssistant.Documents;
    using PublishingAssistant.Extensions;
    using PublishingAssistant.PAForms;
    using PtxUtils;
    using PtxUtils.Progress;
    using static NetLoc.Localizer;

    public static class ActiveCacheUtilities
    {
        /// <summary>
        /// Backing field for ActiveDocument. The private GetActiveDocument writes it directly when
        /// it drops the cache, which skips the notes-cache reset in the setter. That reset happens
        /// later, when SetCachedActiveClasses assigns the new wrapper through the property.
        /// </summary>
        private static PADocument activeDocument;

        /// <summary>
        /// Last page name given to RecordActivePage, kept only so that repeated calls with the same
        /// page are not traced again.
        /// </summary>
        private static string LastActivePage
        {
            get;
            set;
        }

        /// <summary>
        /// Full path of the last active .indd file. RecordActiveNames and SetCachedActiveClasses
        /// set it, it is cleared when the cached document is cleared, and ZipPath checks it first.
        /// </summary>
        public static string LastActiveDocumentPath { get; set; }

        public static string LastActiveBookPath { get; set; }

        /// <summary>
        /// Folder of the last active job. When RecordActiveNames gets no job name, it holds the
        /// jobs directory with a colon appended instead.
        /// </summary>
        public static string LastActiveJobDirectory { get; set; }

        public static PADocument ActiveDocument
        {
            get { return activeDocument; }
            set
            {
                activeDocument = value;

                // When switching between documents, clear the Notes cache in
                // order to ensure Paratext text has updated colors.
                if (value != null)
                {
                    NoteUtilities.ResetNotesCache();
                }
            }
        }

        /// <summary>
        /// Cached book wrapper, written by SetCachedActiveClasses and set to null by the lookups
        /// when they fail.
        /// </summary>
        public static PABook ActiveBook { get; set; }

        public static Job ActiveJob { get; set; }

        public static string ZipPath
        {
            get
            {
                // Precedence is document, then book, then job directory. Only paths under the
                // settings directory count, compared case-insensitively. The job directory gets a
                // trailing separator so that it parses as a folder. The result is null when none
                // of them match.
                if (LastActiveDocumentPath != null && LastActiveDocumentPath.StartsWith(PAGlobal.SettingsDirectory, StringComparison.OrdinalIgnoreCase))
                {
                    return LastActiveDocumentPath;
                }

                if (LastActiveBookPath != null && LastActiveBookPath.StartsWith(PAGlobal.SettingsDirectory, StringComparison.OrdinalIgnoreCase))
                {
                    return LastActiveBookPath;
                }

                if (LastActiveJobDirectory != null && LastActiveJobDirectory.StartsWith(PAGlobal.SettingsDirectory, StringComparison.OrdinalIgnoreCase))
                {
                    return LastActiveJobDirectory + Path.DirectorySeparatorChar;
                }

                return null;
            }
        }

        /// <summary>
        /// Recomputed from ZipPath on each read, so it follows whichever of the document, book or
        /// job path currently wins. With none of them under the settings directory, ZipPath is null
        /// and that null is handed to PathPieces.
        /// </summary>
        public static string ProjectSubdirectory => ParseProjectSubdirectory(ZipPath);

        public static string ParseProjectSubdirectory(string zipPath)
        {
            return new PathPieces(zipPath).ProjectSubdirectory;
        }

        /// <summary>
        /// Builds the document, book and job-folder paths from a project directory and names, then
        /// stores each one that differs from the stored value. Only a changed document path resets
        /// the document cache; a changed book or job just writes a trace line. The comparisons are
        /// plain string equality, so a path that differs only in case counts as a change. For
        /// example, project P, job J and document "Gen" give the job folder GetJobDirectory(P, J),
        /// the book "&lt;job folder&gt;\J.indb" and a document path in that folder ending in
        /// ".indd".
        /// </summary>
        public static void RecordActiveNames(string projectDirectory, string jobName, string documentName = null)
        {
            string lastActiveBookPath;
            string lastActiveJobDirectory;
            if (!string.IsNullOrEmpty(jobName))
            {
                lastActiveJobDirectory = PathUtilities.GetJobDirectory(projectDirectory, jobName);
                lastActiveBookPath = Path.Combine(lastActiveJobDirectory, jobName + ".indb");
            }
            else
            {
                // Without a job name there is no book, and the job slot records the jobs directory
                // with a colon appended rather than a single job folder.
                lastActiveJobDirectory = PathUtilities.GetJobsDirectory(projectDirectory) + ":";
                lastActiveBookPath = null;
            }

            // The stored document path ends in ".indd" because the suffix is appended after
            // EnsureNotEndsWith has processed the name. An empty or null document name leaves the
            // path null.
            var lastActiveDocumentPath = !string.IsNullOrEmpty(documentName) ? Path.Combine(PathUtilities.GetJobDirectory(projectDirectory, jobName), documentName.EnsureNotEndsWith(".indd", StringComparison.InvariantCultureIgnoreCase) + ".indd") : null;

            if (LastActiveDocumentPath != lastActiveDocumentPath)
            {
                LastActiveDocumentPath = lastActiveDocumentPath;
                // Any change, including a change to null, clears the document-level caches, while
                // the trace line is written only for a non-null path.
                CacheUtilities.DocumentReset();
                if (lastActiveDocumentPath != null)
                {
                    System.Diagnostics.Trace.TraceInformation("Active Document: {0}", LastActiveDocumentPath);
                }
            }

            if (LastActiveBookPath != lastActiveBookPath)
            {
                LastActiveBookPath = lastActiveBookPath;
                if (lastActiveBookPath != null)
                {
                    System.Diagnostics.Trace.TraceInformation("Active Book: {0}", LastActiveBookPath);
                }
            }

            if (LastActiveJobDirectory != lastActiveJobDirectory)
            {
                LastActiveJobDirectory = lastActiveJobDirectory;
                System.Diagnostics.Trace.TraceInformation("Active Job: {0}", LastActiveJobDirectory);
            }
        }

        /// <summary>
        /// Splits a full document path and records it only when the file name has a non-empty stem
        /// and ends in ".indd", ignoring case. Any other path is ignored and the stored paths stay
        /// as they were. The name is passed on with its extension, and the other overload handles
        /// the suffix.
        /// </summary>
        public static void RecordActiveNames(string documentPath)
        {
            var pathPieces = new PathPieces(documentPath);

            if (!string.IsNullOrEmpty(pathPieces.NameWithoutExtension) && pathPieces.Name.EndsWith(".indd", StringComparison.OrdinalIgnoreCase))
            {
                RecordActiveNames(pathPieces.ProjectDirectory, pathPieces.JobName, pathPieces.Name);
            }
        }

        /// <summary>
        /// Stores and traces the page only when it differs from the last one, so repeated calls
        /// with the same page add no log lines.
        /// </summary>
        public static void RecordActivePage(string page)
        {
            if (LastActivePage != page)
            {
                LastActivePage = page;
                System.Diagnostics.Trace.TraceInformation("Active Page: {0}", LastActivePage);
            }
        }

        /// <summary>
        /// Ensures that the open document has a progress bar shown in case it needs to be initialized.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="book"></param>
        /// <returns></returns>
        public static bool GetActiveDocumentWithProgressBar(out PADocument doc, out PABook book)
        {
            // The progress form is reinitialized and shown before the lookup. The finally block
            // closes it even when GetActiveDocument throws. The lookup itself runs with showError
            // false.
            ProgressForm.Reinitialize();
            PAGlobal.ProgressForm.Show();
            try
            {
                PAGlobal.ProgressForm.ProgressSetMax(-1, "Initializing open document", Str("Initializing open document"));
                PAGlobal.ProgressForm.ProgressSetValue(-1, true);
                return GetActiveDocument(out doc, out book,false);
            }
            finally
            {
                PAGlobal.ProgressForm.Close();
            }
        }

        /// <summary>
        /// Quiet lookup: showError is false and the job is discarded. Compare the (filePath, doc,
        /// book) overload, which passes true.
        /// </summary>
        public static bool GetActiveDocument(out PADocument doc, out PABook book)
        {
            Job job;
            return GetActiveDocument(string.Empty, out doc, out book, out job,false);
        }

        private static bool GetActiveDocument(out PADocument doc, out PABook book, bool showError)
        {
            Job job;
            return GetActiveDocument(string.Empty, out doc, out book, out job, showError);
        }

        /// <summary>
        /// Returns false without throwing when no document is found. Location and book-membership
        /// checks run only when a document is found, and those checks throw on failure. The
        /// three-out overload throws instead when no document is found.
        /// </summary>
        public static bool ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book)
        {
            Job job;
            var ret = GetActiveDocument(string.Empty, out doc, out book, out job, true);
            if (ret)
            {
                CheckActiveDocumentLocation(doc, book);
            }

            return ret;
        }

        /// <summary>
        /// When any document is open, the job comes from the document path, which throws if no
        /// valid document is found. Only when no documents are open is the active book used, and
        /// its location is checked only when the book lookup succeeds.
        /// </summary>
        public static bool ValidateAndGetActiveJobLocation(out Job job)
        {
            if (PAGlobal.IDApp.Documents.Count > 0)
            {
                PADocument doc;
                PABook book;
                return ValidateAndGetActiveDocumentLocation(out doc, out book, out job);
            }

            PABook book_;
            var ret = GetActiveBook(out book_, out job);
            if (ret)
            {
                CheckActiveBookLocation(book_);
            }

            return ret;
        }

        public static bool GetActiveDocument(string filePath, out PADocument doc, out PABook book, out Job job)
        {
            return GetActiveDocument(filePath, out doc, out book, out job, false);
        }

        /// <summary>
        /// Reuses the cached book and job when both still match the live InDesign book, and
        /// otherwise rebuilds them from the active book. On success the cached document and its
        /// path are cleared, because SetCachedActiveClasses receives a null document. On failure
        /// only ActiveBook and ActiveJob are cleared.
        /// </summary>
        public static bool GetActiveBook(out PABook book, out Job job)
        {
            try
            {
                //// We then need to see whether the book/job combination is correct.
                if (CachedPABookIsActiveBook() && CachedJobIsCurrentJob())
                {
                    book = ActiveBook;
                    job = ActiveJob;
                    return true;
                }
            }
            catch (System.Runtime.InteropServices.COMException ex)
            {
                // A COM exception with this one error code is swallowed, so the lookup falls
                // through to rebuilding from InDesign. Any other code is rethrown.
                if (ex.ErrorCode != -2147417848)
                {
                    throw;
                }
            }

            if (InitActiveBook(out book, out job))
            {
                SetCachedActiveClasses(null, book, job);
                return true;
            }

            ActiveBook = null;
            ActiveJob = null;
            return false;
        }

        /// <summary>
        /// If the book is opened, obtains the active document, its Publishing Assistant wrapper, Publishing Assistant wrapper of the book file, and job data.
        /// This method should be the universal way to determine whether a Publishing Assistant document is open and to initialize those Publishing Assistant wrappers.
        /// </summary>
        /// <param name="filePath">The file path to the document to get.  If this file path is not the active document, it will be opened.  If this is "" or the active document, it will just get the active document.</param>
        /// <param name="doc">The Publishing Assistant wrapper of the current document.  Will be initialized as necessary.</param>
        /// <param name="book">The wrapper of the book.</param>
        /// <param name="job">Job containing the document</param>
        /// <param name="showError">If true, display errors by throwing.</param>
        /// <returns>true if PA is properly satisfied.</returns>
        private static bool GetActiveDocument(string filePath, out PADocument doc, out PABook book, out Job job, bool showError)
        {
            //// We then need to see whether the document/book combination is correct.
            try
            {
                // The fast path needs all three caches to match the live state: the document by
                // full name, the book by full name and the job by folder. A non-empty filePath
                // must also equal the cached document's full name, ignoring case. Otherwise the
                // code goes on to open that file.
                if (CachedDocIsActiveDoc() && CachedPABookIsActiveBook() && CachedJobIsCurrentJob())
                {
                    if (filePath == string.Empty ||
                        activeDocument.IDDoc.FullName.Equals(filePath, StringComparison.OrdinalIgnoreCase))
                    {
                        doc = activeDocument;
                        book = ActiveBook;
                        job = ActiveJob;
                        // Passing the same wrapper to SetCachedActiveClasses still goes through
                        // the ActiveDocument setter, so the notes cache is reset even on a cache
                        // hit.
                        SetCachedActiveClasses(doc, book, job);
                        return true;
                    }
                }
            }
            catch (System.Runtime.InteropServices.COMException ex)
            {
                // Handled as in GetActiveBook: only this error code falls through to
                // reinitialization.
                if (ex.ErrorCode != -2147417848)
                {
                    throw;
                }
            }

            // The old wrapper is disposed before a new one is built. Any caller still holding the
            // previous PADocument now holds a disposed object, even if the rebuild below fails.
            if (activeDocument != null)
            {
                activeDocument.Dispose();
            }

            activeDocument = null;
            if (InitActiveDoc(filePath, out doc, out book, out job, showError))
            {
                SetCachedActiveClasses(doc, book, job);
                return true;
            }

            // On failure the book and job caches are cleared here; the document field was already
            // set to null above.
            ActiveBook = null;
            ActiveJob = null;
            return false;
        }

        /// <summary>
        /// Builds fresh wrappers from InDesign in this order: find or open the document, require it
        /// saved, require an .indd name, find its book, build the job, create the PADocument, then
        /// check its data version and the InDesign version. Missing pieces return false, while
        /// mismatched or unusable documents throw.
        /// </summary>
        private static bool InitActiveDoc(string filePath, out PADocument doc, out PABook book, out Job job, bool showError)
        {
            // The outs start null, so every return before the book is built leaves all three null.
            // After the book is created, a null job returns false with book still set.
            doc = null;
            book = null;
            job = null;

            InDesign.Document idDoc;
            if (filePath == string.Empty)
            {
                //// Get the truly active document (some queries in InDesign only claim to do this, but don't)
                idDoc = IDUtilities.GetActiveIdDoc();
                if (idDoc == null)
                {
                    return false; // No active document to get.  The user needs to open a document.
                }
            }
            else
            {
                // With a path, the file is opened in InDesign first. An empty path instead takes
                // the truly active document and returns false when there is none.
                idDoc = IDUtilities.OpenDocumentAndWindow(filePath);
            }

            // An unsaved document never reaches the wrapper code. It returns false when not
            // Converted, or when its path yields no job name. Otherwise it throws, with the
            // wrong-version message when the job's recorded InDesign region or release differs
            // from the running application, and the general message when they agree.
            if (!idDoc.Saved)
            {
                bool docInAPublishingAssistantSettingsDirectory = idDoc.Converted;
                if (!docInAPublishingAssistantSettingsDirectory)
                {
                    return false;
                }

                PathPieces idFileParts = new PathPieces(Path.Combine(idDoc.FilePath, idDoc.Name));
                if (idFileParts.JobName == null)
                {
                    return false;
                }

                // The job specs hold the recorded InDesign version under these two keys. They are
                // wrapped in an IDApplicationVersion and compared with one built from the running
                // application.
                Job pProject = new Job(idFileParts.JobName, ParatextUtilities.ProjectBySubdirectory(idFileParts.ProjectSubdirectory), null);
                string pAapplicationVersion = pProject.JobSpecs.GetValue("ppIDVersion");
                string idApplicationVersion = pProject.JobSpecs.GetValue("ppIDVersionRegion");
                IDApplicationVersion pApplicationVersion = new IDApplicationVersion(pAapplicationVersion, idApplicationVersion);
                IDApplicationVersion currentApplicationVersion = new IDApplicationVersion(PAGlobal.IDApp);
                if (pApplicationVersion.IDRegion != currentApplicationVersion.IDRegion || pApplicationVersion.IDRelease != currentApplicationVersion.IDRelease)
                {
                    throw new InvalidPADataException(
                        "It appears that you have opened a Publishing Assistant document with the wrong version of InDesign. You should close this document. You can use \"Menu > File > Copy Job\" to create a new job which uses this version of InDesign. OR You can use \"Menu > File > Open Job\" to open this job with the correct version of InDesign.",
                        Str("It appears that you have opened a Publishing Assistant document with the wrong version of InDesign. You should close this document. You can use \"Menu > File > Copy Job\" to create a new job which uses this version of InDesign. OR You can use \"Menu > File > Open Job\" to open this job with the correct version of InDesign."));
                }

                throw new InvalidPADataException(
                    "There is something wrong with the document currently open in InDesign. Maybe it just needs to be saved. Maybe it needs to be closed.",
                    Str("There is something wrong with the document currently open in InDesign. Maybe it just needs to be saved. Maybe it needs to be closed."));
            }

            // Reading FullName can raise a COM exception. Each one is logged; one HResult value
            // becomes the cloud-storage message and any other is rethrown.
            try
            {
                var fullName = idDoc.FullName;
                if (!fullName.EndsWith(".indd", StringComparison.OrdinalIgnoreCase))
                {
                    return false;
                }
            }
            catch (System.Runtime.InteropServices.COMException ex)
            {
                ErrorUtils.LogException(ex);

                if (ex.HResult != 25421)
                {
                    throw;
                }

                throw new InvalidPADataException(
                    "Publishing Assistant does not support documents stored in the cloud.",
                    Str("Publishing Assistant does not support documents stored in the cloud."));
            }

            // showError is passed on to the book lookup, and a null book returns false.
            InDesign.Book idBook = IDUtilities.GetInDesignBook(idDoc, showError);
            if (idBook == null)
            {
                return false;
            }

            book = new PABook(idBook);
            job = PAUtilities.InitJob(book);
            if (job == null)
            {
                return false;
            }

            // Find preferences and search/replace state are reset before each new document wrapper
            // is created.
            PAGlobal.FindPreferencesWereReset = false;
            IDUtilities.ResetSearchReplace(false);

            //// Get page and other data from Indesign.Document
            doc = PADocument.CreatePADocument(job, null, idDoc);

            // Only data versions beginning with "7." are accepted. For an older one, the first two
            // parts are cut out for the message. For "6.2.1", p starts at 1; the rest, "2.1", has
            // its dot at 1, so p becomes 1 + 1 + 1 = 3 and the text is "6.2". With a single dot,
            // "6.2" gives p = 1 and the text "6". All three outs are then nulled. The code throws
            // when showError is true, and otherwise traces and returns false.
            if (!doc.Preferences.PADataVersion.StartsWith("7.", StringComparison.Ordinal))
            {
                string paDataVersion = doc.Preferences.PADataVersion;
                int p = paDataVersion.IndexOf(".", StringComparison.Ordinal);
                p += paDataVersion.Substring(p + 1).IndexOf(".", StringComparison.Ordinal) + 1;
                paDataVersion = paDataVersion.Substring(0, p);
                string message = string.Format("The open document ({0}) is a Publishing Assistant {1} document. You need to migrate it before you can open it in Publishing Assistant 7.x.", idDoc.FullName, paDataVersion);
                doc = null;
                book = null;
                job = null;
                if (showError)
                {
                    string caption = string.Format(Str("The open document ({0}) is a Publishing Assistant {1} document. You need to migrate it before you can open it in Publishing Assistant 7.x."), idDoc.FullName, paDataVersion);
                    throw new InvalidPADataException(
                        message,
                        caption);
                }

                Trace.TraceInformation("### " + message);
                return false;
            }

            // The null checks short-circuit, so ValidateIDVersion runs only when preferences and
            // adjustment properties exist, and its result decides the return value.
            bool returnValue = doc != null && doc.Preferences != null && job != null && job.AdjustmentProps != null && IDUtilities.ValidateIDVersion(doc.Preferences, job.AdjustmentProps);

            // The main form's buttons are refreshed for the job only when the document passed and
            // the code is not in test mode.
            if (returnValue && !UI.TestMode)
            {
                PAGlobal.PublishingAssistantForm.ShowHideButtons(doc.Job);
            }

            // IDSleep(25) runs whether validation passed or failed.
            IDBugFixUtilities.IDSleep(25);

            return returnValue;
        }

        /// <summary>
        /// Book-only counterpart of InitActiveDoc. It requires an active book, an ".indb" name, a
        /// passing ValidatePath check and a job built from the book. It does no data-version or
        /// InDesign-version check. When only the job is missing, it returns false with book still
        /// set.
        /// </summary>
        private static bool InitActiveBook(out PABook book, out Job job)
        {
            book = null;
            job = null;

            InDesign.Book idBook = IDUtilities.GetActiveIdBook();
            if (idBook == null)
            {
                return false; // No active book to get.
            }

            if (!idBook.FullName.EndsWith(".indb", StringComparison.OrdinalIgnoreCase))
            {
                return false;
            }

            if (!IDUtilities.ValidatePath(true, idBook.FullName, out _, out _, false))
            {
                return false;
            }

            book = new PABook(idBook);
            job = PAUtilities.InitJob(book);
            if (job == null)
            {
                return false;
            }

            if (!UI.TestMode)
            {
                PAGlobal.PublishingAssistantForm.ShowHideButtons(job);
            }

            return true;
        }

        /// <summary>
        /// Asserts that the caller is on the main UI thread, then matches the cached document to
        /// the live active one. An unsaved live document never matches, which sends callers down
        /// the rebuild path, where unsaved documents are rejected. This comparison is
        /// case-sensitive, unlike the filePath check in GetActiveDocument.
        /// </summary>
        private static bool CachedDocIsActiveDoc()
        {
            ProgressUtils.AssertOnMainUiThread();
            var idDoc = IDUtilities.GetActiveIdDoc();
            return
                activeDocument != null
                && activeDocument.IDDoc != null
                && idDoc != null && idDoc.Saved
                && IDUtilities.FullName_ErrorMasked(activeDocument.IDDoc).Equals(idDoc.FullName);
        }

        /// <summary>
        /// Matches the cached book to the live active book by full name, case-sensitively. With no
        /// books open, GetActiveIdBook returns null and the result is false.
        /// </summary>
        private static bool CachedPABookIsActiveBook()
        {
            var idBook = GetActiveIdBook();

            return
                ActiveBook != null && idBook != null
                && IDUtilities.FullName_ErrorMasked(ActiveBook.IdBook).Equals(idBook.FullName);
        }

        /// <summary>
        /// The count is checked first so that ActiveBook is read only when at least one book is
        /// open.
        /// </summary>
        private static InDesign.Book GetActiveIdBook()
        {
            if (PAGlobal.IDApp.Books.Count <= 0)
            {
                return null;
            }

            return PAGlobal.IDApp.ActiveBook;
        }

        private static bool CachedJobIsCurrentJob()
        {
            //// The Job only contains a URL to the job folder
            //// and so the object will still return true for an active job
            //// even if it points to the wrong job.
            if (ActiveJob == null)
            {
                return false;
            }

            var idBook = GetActiveIdBook();
            if (idBook == null)
            {
                return false;
            }

            string filePath = idBook.FilePath;

            // The cached job counts as current only when its JobDirectory equals the live book's
            // FilePath exactly, including case.
            return ActiveJob.JobDirectory == filePath;
        }

        /// <summary>
        /// This overload passes showError true, so problems found while building the wrappers throw
        /// rather than return false. The other public GetActiveDocument overloads pass false.
        /// </summary>
        public static bool GetActiveDocument(string filePath, out PADocument doc, out PABook book)
        {
            Job job;
            return GetActiveDocument(filePath, out doc, out book, out job, true);
        }

        public static bool GetActiveDocument(out PADocument doc, out PABook book, out Job job)
        {
            return GetActiveDocument(string.Empty, out doc, out book, out job, false);
        }

        /// <summary>
        /// Unlike the two-out overload, this one throws when no document can be found. It returns
        /// true only after the location and book-membership checks pass.
        /// </summary>
        public static bool ValidateAndGetActiveDocumentLocation(out PADocument doc, out PABook book, out Job job)
        {
            var ret = GetActiveDocument(string.Empty, out doc, out book, out job, true);
            if (!ret)
            {
                throw new InvalidPADataException(
                    "This operation requires an open document.",
                    Str("This operation requires an open document."));
            }

            if (ret)
            {
                CheckActiveDocumentLocation(doc, book);
            }

            return ret;
        }

        /// <summary>
        /// The checks run in order. First PathPieces validates the document path and the book path.
        /// Then their job folders must match, ignoring case. Finally the document's full name must
        /// be an item in the book. Each failing check throws InvalidPADataException with an English
        /// message and a localized caption.
        /// </summary>
        private static void CheckActiveDocumentLocation(PADocument doc, PABook book)
        {
            string idDocName = doc.IDDoc.FullName;
            var idDocPathPieces = new PathPieces(idDocName, true);
            idDocPathPieces.ValidateDocumentLocation();

            string idBookName = book.IdBook.FullName;
            var idBookPathPieces = new PathPieces(idBookName, true);
            idBookPathPieces.ValidateBookLocation();

            if (!idDocPathPieces.JobDirectory.Equals(idBookPathPieces.JobDirectory, StringComparison.InvariantCultureIgnoreCase))
            {
                string message = string.Format("The open InDesign document (\"{0}\") is not in the same folder as the open InDesign book (\"{1}\"). You should only use Publishing Assistant to copy Publishing Assistant jobs.", idDocName, idBookName);
                string caption = string.Format(Str("The open InDesign document (\"{0}\") is not in the same folder as the open InDesign book (\"{1}\"). You should only use Publishing Assistant to copy Publishing Assistant jobs."), idDocName, idBookName);
                throw new InvalidPADataException(
                    message,
                    caption);
            }

            // Sharing the folder is not enough: the book's contents must list this exact document
            // path.
            if (book.IdBook.BookContents.IDItemOrNull(idDocName) == null)
            {
                string message = string.Format("The open InDesign document (\"{0}\") is not part of the open InDesign book (\"{1}\"). You should only use Publishing Assistant to copy Publishing Assistant jobs.", idDocName, idBookName);
                string caption = string.Format(Str("The open InDesign document (\"{0}\") is not part of the open InDesign book (\"{1}\"). You should only use Publishing Assistant to copy Publishing Assistant jobs."), idDocName, idBookName);
                throw new InvalidPADataException(
                    message,
                    caption);
            }
        }

        /// <summary>
        /// Book-only counterpart that checks just the book's location.
        /// </summary>
        private static void CheckActiveBookLocation(PABook book)
        {
            PathPieces.ValidateBookLocation(book.IdBook.FullName);
        }

        /// <summary>
        /// Close the current document and open a new one (so that we can compress)
        /// </summary>
        /// <param name="doc">The open Document (Publishing Assistant-ized on ref)</param>
        /// <param name="book">The open book (Publishing Assistant-ized on ref)</param>
        /// <param name="name">The name of the document to open</param>
        /// <returns>True means it worked, false means it didn't</returns>
        public static bool CloseCurrentAndOpenNamedDocInBook(ref PADocument doc, ref PABook book, string name)
        {
            // When the book item for the current document already has the requested full name,
            // nothing happens and true is returned. That comparison means name must be a full
            // path, not a bare file name.
            if (book.BookContents.IDItem(doc.FilePath).FullName != name)
            {
                // The target item is looked up while the current document and book are still
                // usable, before the current document is closed with saving.
                var openedDoc = book.BookContents.IDItem(name);
                doc.Close();
                doc.IDDoc.Close(InDesign.idSaveOptions.idYes, Type.Missing, Type.Missing, false);
                // From here on the caller's doc is null, so each false return or throw below
                // leaves the caller without a document wrapper.
                doc = null;

                if (!File.Exists(openedDoc.FullName))
                {
                    string message = string.Format("FileMissing: {0}", openedDoc.FullName);
                    string caption = string.Format(Str("FileMissing: {0}"), openedDoc.FullName);
                    UI.TestableMessageBox(message, caption, Str("Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return false;
                }

                try
                {
                    PAGlobal.IDApp.Open(openedDoc.FullName, true, InDesign.idOpenOptions.idDefaultValue);
                }
                catch (System.Runtime.InteropServices.COMException ex)
                {
                    PtxUtils.ErrorUtils.LogException(ex);
                    // Only this COM error code is reported as the file being open elsewhere; other
                    // codes are rethrown after logging.
                    if (ex.ErrorCode != 29445)
                    {
                        throw;
                    }

                    string message = string.Format("InDesign says that \"{0}\" is already open by another user or another application. If you can't figure out the problem, try restarting your computer.", name);
                    string caption = string.Format(Str("InDesign says that \"{0}\" is already open by another user or another application. If you can't figure out the problem, try restarting your computer."), name);
                    throw new InvalidPADataException(
                        message,
                        caption);
                }

                // The new document is reacquired through the validating lookup, which also
                // replaces the caller's book. A location problem throws from inside that call.
                if (!ValidateAndGetActiveDocumentLocation(out doc, out book) || doc == null)
                {
                    string message = string.Format("Could not open: {0}", openedDoc.FullName);
                    string caption = string.Format(Str("Could not open: {0}"), openedDoc.FullName);
                    UI.TestableMessageBox(message, caption, Str("Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return false;
                }

                // After a successful reopen, the first page of the new document becomes the active
                // page.
                IDUtilities.MySetActivePage(doc.IDDoc.Pages.IDFirst());
            }

            return true;
        }

        /// <summary>
        /// Stores the wrappers and mirrors their paths. A null doc clears the cached document and
        /// its path, and a changed document path resets the document cache. Book and job are
        /// updated only when both are non-null, so passing either as null leaves the previous book
        /// and job cached.
        /// </summary>
        public static void SetCachedActiveClasses(PADocument doc, PABook book, Job job)
        {
            if (doc != null)
            {
                ActiveDocument = doc;
                if (LastActiveDocumentPath != doc.FilePath)
                {
                    LastActiveDocumentPath = doc.FilePath;
                    CacheUtilities.DocumentReset();
                    Trace.TraceInformation("Active Doc: {0}", LastActiveDocumentPath);
                }
            }
            else
            {
                ActiveDocument = null;
                LastActiveDocumentPath = null;
            }

            if (book != null && job != null)
            {
                ActiveBook = book;
                ActiveJob = job;
                if (LastActiveBookPath != book.IdBook.FullName)
                {
                    LastActiveBookPath = book.IdBook.FullName;
                    Trace.TraceInformation("Active Book: {0}", LastActiveBookPath);
                }

                if (LastActiveJobDirectory != job.JobDirectory)
                {
                    LastActiveJobDirectory = job.JobDirectory;
                    Trace.TraceInformation("Active Job: {0}", LastActiveJobDirectory);
                }
            }
        }

        /// <summary>
        /// Gets the active document, book and job, if any.
        /// </summary>
        /// <param name="doc">The active document (Publishing Assistant-ized on ref)</param>
        /// <param name="book">The active book (Publishing Assistant-ized on ref)</param>
        /// <param name="job">The active job (Publishing Assistant-ized on ref)</param>
        public static void GetActiveObjects(out PADocument doc, out PABook book, out Job job)
        {
            // The outs stay null when InDesign isn't running, or when no document is open and the
            // number of open books is not exactly one. The lookups' return values are ignored, so
            // callers check the outs.
            doc = null;
            book = null;
            job = null;
            if (IDUtilities.IsIDAppRunning())
            {
                if (PAGlobal.IDApp.Documents.Count > 0)
                {
                    GetActiveDocument(out doc, out book, out job);
                }
                else if (PAGlobal.IDApp.Books.Count == 1)
                {
                    GetActiveBook(out book, out job);
                }
            }
        }

        /// <summary>
        /// Gets the active document, book and job, if any, and validates their locations.
        /// </summary>
        /// <param name="doc">The active document (Publishing Assistant-ized on ref)</param>
        /// <param name="book">The active book (Publishing Assistant-ized on ref)</param>
        /// <param name="job">The active job (Publishing Assistant-ized on ref)</param>
        public static void ValidateAndGetActiveObjectLocations(out PADocument doc, out PABook book, out Job job)
        {
            doc = null;
            book = null;
            job = null;
            if (IDUtilities.IsIDAppRunning())
            {
                // An open document is validated first. Only when no documents are open does the
                // book-only path run, and only when exactly one book is open.
                if (PAGlobal.IDApp.Documents.Count > 0)
                {
                    // This call throws when no valid document is found.
                    ValidateAndGetActiveDocumentLocation(out doc, out book, out job);
                }
                else if (PAGlobal.IDApp.Books.Count == 1)
                {
                    ValidateAndGetActiveJobLocation(out job);
                    // ValidateAndGetActiveJobLocation returns only the job, so the book is read
                    // from the cache it just filled. When the book lookup failed, GetActiveBook
                    // has cleared ActiveBook and book stays null.
                    book = ActiveBook;
                }
            }
        }
    }
}
