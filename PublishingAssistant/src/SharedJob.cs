/*
 * Keeps one shared publishing job in step between the user's job folder, a base copy of the state
 * at the last sync, and a git working copy that is pulled from and pushed to a cloud repository.
 * Local changes are found by comparing the job folder with stored document hashes and with the
 * base specification files. Remote changes are found by comparing the freshly pulled working copy
 * with the same base. SendReceiveJob drives a sync: it records and three-way merges the book
 * order, asks the user about sets changed on both sides, copies local changes out, commits and
 * pushes (pulling and retrying when the push is rejected), then copies remote changes back into
 * base and local. Project guids are swapped on the way out and back in, and the InDesign book is
 * rebuilt from the merged order afterwards.
 */
#region

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using InDesign;
using NetLoc;
using PtxUtils;
using SIL.Extensions;
using SIL.Scripture;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using static PublishingAssistant.Utilities.SharingUtilities;
using static PtxUtils.StringUtils;
using static PtxUtils.ErrorUtils;
using static PtxUtils.Alert;
using static PublishingAssistant.PAGlobal;
using static System.Int32;
using static System.Object;
using static System.Text.Encoding;
using static PublishingAssistant.Utilities.ActiveCacheUtilities;
using static PublishingAssistant.Utilities.CancelUtilities;
using static PublishingAssistant.Utilities.FileUtilities;
using static PublishingAssistant.Utilities.FontUtilities;
using static PublishingAssistant.Utilities.IDUtilities;
using static PublishingAssistant.Utilities.ListUtilities;
using static PublishingAssistant.Utilities.PAUtilities;
using static PublishingAssistant.Utilities.PathUtilities;
using static PublishingAssistant.Utilities.StringUtilities;
using Application = System.Windows.Forms.Application;
using File = System.IO.File;
using Path = System.IO.Path;
using ScrText = Paratext.Data.ScrText;
using HexId = Paratext.Data.HexId;

#endregion

namespace PublishingAssistant {
  #region SharedJob

  /// <summary>
  /// BookOrder, LocalChanges and HasPermissions read from disk on every access, so repeated calls
  /// reflect the files as they are at that moment.
  /// </summary>
  public class SharedJob
  {
    /// <summary>
    /// This is the wrapped job. Its ScrText, JobName and JobDirectory locate every folder set in
    /// the constructor.
    /// </summary>
    public readonly Job Job;
    /// <summary>
    /// Set once in the constructor. The base folders hold the files as they stood at the last sync,
    /// and both local and remote changes are measured against them.
    /// </summary>
    public string BaseDirectory;
    /// <summary>
    /// This is the root of the git working copy: repositories are opened, validated, pulled,
    /// committed and pushed here. The Remote folders hold what was last pulled or is about to be
    /// pushed.
    /// </summary>
    public string RemoteDirectory;

    /// <summary>
    /// Specification files are shared from the job folder itself, so LocalSpecificationsDirectory
    /// and LocalDocumentDirectory are the same path.
    /// </summary>
    public string LocalSpecificationsDirectory;
    public string BaseSpecificationsDirectory;
    public string RemoteSpecificationsDirectory;

    /// <summary>
    /// Local templates live in the program-wide styles and templates folder, not in the job folder.
    /// That is why the copy steps switch to the template folders for ".Template" files.
    /// </summary>
    public string LocalTemplateDirectory;
    public string BaseTemplateDirectory;
    public string RemoteTemplateDirectory;

    public string LocalDocumentDirectory;
    public string BaseDocumentDirectory;
    public string RemoteDocumentDirectory;

    /// <summary>
    /// Import files travel with their document in each copy step. They are selected by the
    /// document's name without .indd, used as a prefix followed by *.*.
    /// </summary>
    public string LocalImportDirectory;
    public string BaseImportDirectory;
    public string RemoteImportDirectory;

    /// <summary>
    /// Diglot import folders are created only when IsDiglot. Uses of them elsewhere are mostly
    /// guarded by Directory.Exists checks.
    /// </summary>
    public string LocalImportDiglotDirectory;
    public string BaseImportDiglotDirectory;
    public string RemoteImportDiglotDirectory;

    /// <summary>
    /// Cached by the JobPermissions property on first use. HasPermissions and GetPermissions bypass
    /// this cache and load the permissions afresh.
    /// </summary>
    private JobPermissions jobPermissions;
    /// <summary>
    /// Holds the last sync time and the stored hash of each document. It is loaded from the shared
    /// config file in the constructor, or created for that path when the file is missing.
    /// </summary>
    public SharingConfiguration Configuration;
    /// <summary>
    /// Set once VerifyBookDocuments passes, so later calls on the same instance skip the check. A
    /// failed check leaves it false.
    /// </summary>
    private bool bookDocumentsValidated = false;

    public HexId JobGuid => Job.JobSettings.JobGuid;

    public string IDRelease => Job.JobSpecs.GetIDVersion().ReleaseName;
    public string IDRegion => Job.JobSpecs.GetIDVersion().RegionName;

    public string PADataVersion => Job.PADataVersion;

    public string PAProgramVersion => Job.PAProgramVersion;

    public ScrText ScrText => Job.ScrText;
    public string JobName => Job.JobName;

    /// <summary>
    /// Both flags stay false until the shared config file exists on disk, whatever the stored
    /// permissions say.
    /// </summary>
    public bool IsSendReceivable => JobPermissions.IsSendReceivable && File.Exists(GetSharedConfigPath(Job));
    public bool IsSendReceivableByUser => JobPermissions.IsSendReceivableByUser && File.Exists(GetSharedConfigPath(Job));

    /// <summary>
    /// A null JobSpecs yields null, which is not "Yes", so such a job counts as not diglot.
    /// </summary>
    public bool IsDiglot => Job.JobSpecs?.GetValue("ppDiglot") == "Yes";

    /// <summary>
    /// Only ASCII letters and digits survive CleanString: at most 8 from the project name and 58
    /// from the job name. For example, project "Abc-1" and job "New Job" give "SRJ_Abc1_NewJob_"
    /// followed by the lookup hash.
    /// </summary>
    public string RepositoryName => "SRJ_" + CleanString(ScrText.Name, 8) + "_" + CleanString(Job.JobName, 58) + "_" + GetMD5LookupHash();

    public string FriendlyName => ScrText.Name + " \\ " + Job.JobName;

    /// <summary>
    /// Loads the permissions on first access and reuses them for the life of this object.
    /// </summary>
    public JobPermissions JobPermissions => jobPermissions ?? (jobPermissions = JobPermissions.Load(this));

    public DateTime LastSynchedTime => Configuration.LastSynchedTime;

    /// <summary>
    /// Runs the full DetectLocalChanges scan, which hashes every document, on each access.
    /// </summary>
    public bool LocalChanges => DetectLocalChanges().Any(x => x.Value.Status != SharedDocumentStatus.Unchanged);

    public bool RemoteChanges => CheckForRemoteChanges(this);

    /// <summary>
    /// Re-read from disk on every access. When BookOrder.xml is missing, a new order object bound
    /// to that path is returned, and nothing is written until Save is called on it.
    /// </summary>
    public SharedBookOrder BookOrder =>
      File.Exists(GetSharedBookOrderPath(Job.ScrText, Job.JobName)) ? SharedBookOrder.Load(GetSharedBookOrderPath(Job.ScrText, Job.JobName)) : new SharedBookOrder(GetSharedBookOrderPath(Job.ScrText, Job.JobName));

    /// <summary>
    /// Only computes paths and loads the configuration; no folder is created here.
    /// MakeManyDirectories creates folders on demand.
    /// </summary>
    public SharedJob(Job j)
    {
      Job = j;
      var sharedConfigPath = GetSharedConfigPath(Job.ScrText, Job.JobName);
      // A missing config file gives a fresh configuration bound to the same path, which a later
      // Save writes.
      Configuration = File.Exists(sharedConfigPath) ? SharingConfiguration.Load(sharedConfigPath) : new SharingConfiguration(sharedConfigPath);

      BaseDirectory = GetBaseSendReceiveDirectory(Job.ScrText, Job.JobName);
      RemoteDirectory = GetRemoteSendReceiveDirectory(Job.ScrText, Job.JobName);

      // Documents and specifications share the job folder, so files in it are told apart by name
      // and pattern, not by folder.
      LocalSpecificationsDirectory = Job.JobDirectory;
      BaseSpecificationsDirectory = GetBaseSendReceiveSpecsDirectory(Job.ScrText, Job.JobName);
      RemoteSpecificationsDirectory = GetRemoteSendReceiveSpecsDirectory(Job.ScrText, Job.JobName);

      LocalTemplateDirectory = StylesAndTemplatesDirectory;
      BaseTemplateDirectory = GetBaseSendReceiveTemplateDirectory(Job.ScrText, Job.JobName);
      RemoteTemplateDirectory = GetRemoteSendReceiveTemplateDirectory(Job.ScrText, Job.JobName);

      LocalDocumentDirectory = Job.JobDirectory;
      BaseDocumentDirectory = GetBaseSendReceiveDocumentDirectory(Job.ScrText, Job.JobName);
      RemoteDocumentDirectory = GetRemoteSendReceiveDocumentDirectory(Job.ScrText, Job.JobName);

      LocalImportDirectory = GetImportDirectory(Job);
      BaseImportDirectory = GetBaseSendReceiveImportDirectory(Job.ScrText, Job.JobName);
      RemoteImportDirectory = GetRemoteSendReceiveImportDirectory(Job.ScrText, Job.JobName);

      LocalImportDiglotDirectory = GetImportDiglotDirectory(Job.JobDirectory);
      BaseImportDiglotDirectory = GetBaseSendReceiveImportDiglotDirectory(Job.ScrText, Job.JobName);
      RemoteImportDiglotDirectory = GetRemoteSendReceiveImportDiglotDirectory(Job.ScrText, Job.JobName);
    }

    /// <summary>
    /// Creates the base, local and remote folders that the detect and copy steps read and write, so
    /// their Directory.GetFiles and copy calls find them. Existing folders are left as they are. It
    /// runs before remote changes are detected and when a new repository is created.
    /// </summary>
    public void MakeManyDirectories()
    {
      void MakeOneDirectory(string directoryName)
      {
        if (!Directory.Exists(directoryName)) Directory.CreateDirectory(directoryName);
      }

      MakeOneDirectory(BaseDocumentDirectory);
      MakeOneDirectory(BaseImportDirectory);
      MakeOneDirectory(BaseSpecificationsDirectory);
      MakeOneDirectory(BaseTemplateDirectory);

      MakeOneDirectory(LocalDocumentDirectory);
      MakeOneDirectory(LocalImportDirectory);
      MakeOneDirectory(LocalSpecificationsDirectory);

      MakeOneDirectory(RemoteDocumentDirectory);
      MakeOneDirectory(RemoteImportDirectory);
      MakeOneDirectory(RemoteTemplateDirectory);

      // Non-diglot jobs never create the diglot import folders.
      if (IsDiglot) {
        MakeOneDirectory(BaseImportDiglotDirectory);
        MakeOneDirectory(LocalImportDiglotDirectory);
        MakeOneDirectory(RemoteImportDiglotDirectory);
      }
    }

    /// <summary>
    /// Maps file name to hash for every local document and every shareable specification file
    /// present. Wildcard patterns are expanded in the job folder, and the ".Template" entry becomes
    /// the files of the job's saved stylesheet family. Keys are bare file names, the same keys
    /// Configuration.DocumentHashes uses.
    /// </summary>
    private Dictionary<string, string> GenerateLocalHashList()
    {
      var setsToDo = new Dictionary<string, string>();
      foreach (var book in Directory.GetFiles(LocalDocumentDirectory, "*.indd"))
        setsToDo[Path.GetFileName(book)] = HashFile(book);
      // Each shareable entry is a wildcard pattern, the ".Template" marker, or a plain file name
      // that is hashed only if the file is present.
      foreach (var file in ShareableFiles().SelectMany(t => t.Value))
        if (file.Contains("*"))
          foreach (var fileName in Directory.GetFiles(LocalSpecificationsDirectory, file))
            setsToDo[Path.GetFileName(fileName)] = HashFile(fileName);
        else if (file == ".Template") {
          // Without loaded JobSpecs the template family cannot be named, so no template hashes are
          // added.
          if (Job.JobSpecs != null) {
            var template = Job.JobSpecs.GetValue("ppUseSavedStylesheet");
            // A blank stylesheet name or "None" means the job uses no saved template.
            if (!string.IsNullOrEmpty(template) && template != "None")
              setsToDo.AddRange(GetTemplateFamilyHashes(StylesAndTemplatesDirectory, template));
          }
        } else if (File.Exists(Path.Combine(LocalSpecificationsDirectory, file)))
          setsToDo[file] = HashFile(Path.Combine(LocalSpecificationsDirectory, file));

      return setsToDo;
    }

    /// <summary>
    /// Builds the same mapping as GenerateLocalHashList but from the base folders, and without
    /// documents. It returns an empty map when the base specification folder does not exist yet.
    /// </summary>
    private Dictionary<string, string> GenerateBaseRepositoryHashList()
    {
      var setsToMake = new Dictionary<string, string>();
      if (!Directory.Exists(BaseSpecificationsDirectory)) return setsToMake;
      foreach (var file in ShareableFiles().SelectMany(t => t.Value))
        if (file.Contains("*"))
          foreach (var fileName in Directory.GetFiles(BaseSpecificationsDirectory, file))
            setsToMake[Path.GetFileName(fileName)] = HashFile(fileName);
        else if (file == ".Template") {
          string template;
          // With no JobSpecs loaded, the template name is read straight from the base copy of
          // JobSpecs.ini. The "." in the pattern also matches a trailing "\r", which Trim removes.
          if (Job.JobSpecs != null)
            template = Job.JobSpecs.GetValue("ppUseSavedStylesheet");
          else
            template = Regex.Match(File.ReadAllText(Path.Combine(BaseSpecificationsDirectory, "JobSpecs.ini")), @"ppUseSavedStylesheet=(.*)").Groups[1].Value.Trim();
          if (!string.IsNullOrEmpty(template) && template != "None")
            setsToMake.AddRange(GetTemplateFamilyHashes(BaseTemplateDirectory, template));
        } else if (File.Exists(Path.Combine(BaseSpecificationsDirectory, file)))
          setsToMake[file] = HashFile(Path.Combine(BaseSpecificationsDirectory, file));

      return setsToMake;
    }

    /// <summary>
    /// Makes the InDesign book list exactly the documents in BookOrder. An existing book whose
    /// document names already match the order, name for name and in sequence, is kept. Otherwise
    /// the book is closed unsaved, deleted and rebuilt from those documents in the order that exist
    /// in the job folder.
    /// </summary>
    private void ReconstituteBook()
    {
      FindOrCreateIdAppObject(Job.JobSpecs.GetIDVersion());
      var bookPath = GetBookFilePath(Job.ScrText, Job.JobName);
      Book newBook;
      if (File.Exists(bookPath)) {
        ErrorUtils.LogParameters("PAGlobal.IDApp", PADebug.PrintLine(PAGlobal.IDApp));
        var existingBook = PAGlobal.IDApp.Books.IDItemOrNull(Path.GetFileName(bookPath)) ?? RobustOpenIDBook(bookPath);
        // SequenceEqual is order- and case-sensitive, so a reordering or a change of case alone
        // forces a rebuild.
        if (existingBook.BookContents.IDToList().Select(bc => Path.GetFileName(bc.FullName)).ToList().SequenceEqual(BookOrder.BookOrder)) return;
        // The book is closed without saving before its file is deleted, with a 100 ms pause
        // between the two.
        existingBook.Close(idSaveOptions.idNo);
        Thread.Sleep(100);
        File.Delete(bookPath);
      } else {
        ErrorUtils.LogParameters("PAGlobal.IDApp", PADebug.PrintLine(PAGlobal.IDApp));
        var bookToReconstitute = PAGlobal.IDApp.Books.IDItemOrNull(Path.GetFileName(bookPath));
        ErrorUtils.LogParameters("bookToReconstitute == null", bookToReconstitute == null);
        // When no book file exists, an open book of that name is an unexpected state, and the
        // method stops with an exception instead of adding a second book.
        if (bookToReconstitute != null) throw new NotSupportedException("The book must be closed before the code gets here.");
        File.Delete(bookPath);
      }

      // Names in BookOrder without a matching file in the job folder are skipped, so the rebuilt
      // book can list fewer documents than the order.
      newBook = PAGlobal.IDApp.Books.Add(bookPath);
      foreach (var bookDocument in BookOrder.BookOrder) {
        var file = Path.Combine(LocalDocumentDirectory, bookDocument);
        if (File.Exists(file)) {
          var fileInfo = new FileInfo(file);
          // Documents are made writable before they are added, since MakeDocumentsReadOnly may
          // have locked them.
          if (fileInfo.IsReadOnly) fileInfo.IsReadOnly = false;
          newBook.IDAddDocument(file);
        }
      }

      // The book is saved so the next ReconstituteBook call can compare its contents with the
      // order.
      newBook.Save(Type.Missing, Type.Missing, true);
    }

    /// <summary>
    /// Captures the order the user set in InDesign. It opens the job's book if it is not already
    /// open, writes the book's document names in book order to BookOrder.xml, and returns the book
    /// so its documents can be verified.
    /// </summary>
    private Book UpdateBookOrder()
    {
      FindOrCreateIdAppObject(Job.JobSpecs.GetIDVersion());
      var bookPath = GetBookFilePath(Job.ScrText, Job.JobName);
      Book book;
      var openBooks = PAGlobal.IDApp.Books.IDToList();
      // Open books are matched on their exact FullName string.
      if (openBooks.All(x => x.FullName != bookPath))
        book = RobustOpenIDBook(bookPath);
      else
        book = openBooks.First(x => x.FullName == bookPath);

      SaveNewBookOrder(book.BookContents.IDToList().Select(bc => Path.GetFileName(bc.FullName)).ToList());
      return book;
    }

    /// <summary>
    /// BookOrder is read once into a local variable, since each property access loads a new object
    /// from disk; that one object is then changed and saved.
    /// </summary>
    private void SaveNewBookOrder(List<string> newOrder)
    {
      var bookOrder = BookOrder;
      bookOrder.BookOrder = newOrder;
      bookOrder.Save();
    }

    /// <summary>
    /// Runs the three-way merge of the document order. Base and remote BookOrder.xml come from the
    /// sync folders and local from the job folder, and the result replaces the local order.
    /// </summary>
    private void MergeBookOrder()
    {
      var baseBookOrder = SharedBookOrder.Load(Path.Combine(BaseSpecificationsDirectory, "BookOrder.xml"));
      var remoteBookOrder = SharedBookOrder.Load(Path.Combine(RemoteSpecificationsDirectory, "BookOrder.xml"));
      SaveNewBookOrder(MergeBookOrder(baseBookOrder.BookOrder, BookOrder.BookOrder, remoteBookOrder.BookOrder));
    }

    /// <summary>
    /// Merges three ordered lists of document names. Each matched position becomes an entry of
    /// name, lower-case name, score and source code. The source code is odd whenever base holds the
    /// name (1 for base only, 3 for base with one side, 5 for all three) and even otherwise (2 for
    /// one side alone, 4 for local and remote). The result keeps the casing from base, else from
    /// local, else from remote.
    /// </summary>
    protected static List<string> MergeBookOrder(List<string> baseBookOrder, List<string> localBookOrder, List<string> remoteBookOrder)
    {
      TripleExactMatcher<string> matcher = new TripleExactMatcher<string>();
      // The matcher pairs equal names case-insensitively. Each tuple gives the name's index in
      // base, local and remote, with -1 where that list lacks it. Null lists count as empty.
      var matches = matcher.Find(baseBookOrder ?? new List<string>(), localBookOrder ?? new List<string>(), remoteBookOrder ?? new List<string>(), (s, s1) => string.Equals(s, s1, StringComparison.InvariantCultureIgnoreCase) ? 1 : 0);
      // Sorting before scoring decides where names missing from some lists land in the merged
      // order.
      SortBookOrder(matches, baseBookOrder, localBookOrder, remoteBookOrder);
      List<Tuple<string, string, int, int>> mergedList = new List<Tuple<string, string, int, int>>();
      foreach (var match in matches)
        if (match.Item1 >= 0) {
          if (match.Item2 >= 0) { // base and local
            if (match.Item3 >= 0) // base, local, and remote
              mergedList.Add(new Tuple<string,string,int,int>(baseBookOrder[match.Item1], baseBookOrder[match.Item1].ToLowerInvariant(), 100, 5));
            else // base and local but not remote
              mergedList.Add(new Tuple<string,string,int,int>(baseBookOrder[match.Item1], baseBookOrder[match.Item1].ToLowerInvariant(), 34, 3));
          } else {
            if (match.Item3 >= 0) // base and remote
              mergedList.Add(new Tuple<string,string,int,int>(baseBookOrder[match.Item1], baseBookOrder[match.Item1].ToLowerInvariant(), 33, 3));
            else
              mergedList.Add(new Tuple<string,string,int,int>(baseBookOrder[match.Item1], baseBookOrder[match.Item1].ToLowerInvariant(), 32, 1));
          }
        } else {
          if (match.Item2 >= 0) {
            if (match.Item3 >= 0) // local and remote
              mergedList.Add(new Tuple<string,string,int,int>(localBookOrder[match.Item2], localBookOrder[match.Item2].ToLowerInvariant(), 100, 4));
            else // just local
              mergedList.Add(new Tuple<string,string,int,int>(localBookOrder[match.Item2], localBookOrder[match.Item2].ToLowerInvariant(), 68, 2));
          } else {
            if (match.Item3 >= 0) // just remote
              mergedList.Add(new Tuple<string, string, int, int>(remoteBookOrder[match.Item3], remoteBookOrder[match.Item3].ToLowerInvariant(), 67, 2));
          }
        }
      // Resolves each lower-case name. A single entry with source 1 or 3 is dropped: base had the
      // name but another list lost it, so it was deleted there. A document moved locally shows up
      // as base and remote (score 33, source 3) plus just local (score 68, source 2). The sum is
      // 5, so only the 68 entry stays and the local position wins. Base only (1) plus just local
      // (2) sums to 3, and the name is dropped because remote deleted it.
      foreach (var fileName in mergedList.Select(kvp => kvp.Item2).Distinct().ToList()) {
        var entries = mergedList.Where(kvp => kvp.Item2 == fileName).ToList();
        if (entries.Count == 1) {
          var source = entries.First().Item4;
          if (source == 1 || source == 3)
            mergedList.RemoveAll(kvp => kvp.Item2 == fileName);
        } else {
          // Entries that tie at the highest score are all kept.
          var maxScore = entries.Max(kvp => kvp.Item3);
          var sum = entries.Sum(kvp => kvp.Item4);
          if (sum == 1 || sum == 3)
            mergedList.RemoveAll(kvp => kvp.Item2 == fileName);
          else
            mergedList.RemoveAll(kvp => kvp.Item2 == fileName && kvp.Item3 != maxScore);
        }
      }
      return mergedList.Select(kvp => kvp.Item1).ToList();
    }

    /// <summary>
    /// Bubble-sorts the match list, but only swaps neighbours that no single list contains both of.
    /// For each of base, local and remote, at least one of the pair must be -1, so no list's own
    /// order is reversed. Such pairs are ordered by BookOrderSortKey.
    /// </summary>
    private static void SortBookOrder(List<Tuple<int, int, int>> matches, List<string> baseBookOrder, List<string> localBookOrder, List<string> remoteBookOrder)
    {
      bool swapped;
      do {
        // swapped is set to false whenever an exchange happens, so the loop repeats until a whole
        // pass makes none.
        swapped = true;
        for (int j = 0; j < matches.Count - 1; j++)
        {
          // If any list holds both entries, that list fixes their relative order and they stay as
          // they are.
          if ((matches[j].Item1 == -1 || matches[j+1].Item1 == -1) && (matches[j].Item2 == -1 || matches[j+1].Item2 == -1) && (matches[j].Item3 == -1 || matches[j+1].Item3 == -1))
          {
            string one;
            string two;
            one = BookOrderSortKey(matches, baseBookOrder, localBookOrder, remoteBookOrder, j);
            two = BookOrderSortKey(matches, baseBookOrder, localBookOrder, remoteBookOrder, j + 1);
            // The short keys are compared ordinally, and equal keys are never exchanged.
            if (String.CompareOrdinal(one, two) > 0)
            {
              var temp = matches[j];
              matches[j] = matches[j + 1];
              matches[j + 1] = temp;
              swapped = false;
            }
          }
        }
      } while (!swapped);
    }

    /// <summary>
    /// Builds the sort key from the name in the first list that has it: base, then local, then
    /// remote.
    /// </summary>
    private static string BookOrderSortKey(List<Tuple<int, int, int>> matches, List<string> baseBookOrder, List<string> localBookOrder, List<string> remoteBookOrder, int j)
    {
      string key;
      if (matches[j].Item1 >= 0)
        key = baseBookOrder[matches[j].Item1];
      else if (matches[j].Item2 >= 0)
        key = localBookOrder[matches[j].Item2];
      else
        key = remoteBookOrder[matches[j].Item3];
      // A name of 7 or more characters gives characters 0–1 plus 5–6, so "01ABCde.indd" gives
      // "01de". A shorter name gives its first two characters.
      if (key.Length >= 7)
        key = key.Substring(0, 2) + key.Substring(5, 2);
      else
        key = key.Substring(0, 2);
      return key;
    }

    /// <summary>
    /// This method will attempt to detect repository problems and return the resulting outcome.
    /// It will check for 1) corrupted local repository, 2) missing remote repository, 3) missing local repository, 4) corrupted remote repository
    /// </summary>
    public RepositoryErrorEnum DetectRepositoryProblems()
    {
      // 2) Remote repo missing
      if (!CloudRepositoryExists(RepositoryName)) return RepositoryErrorEnum.RemoteMissing;
      // Local problems are checked before any pull, since a pull needs a valid repository at
      // RemoteDirectory.
      RepositoryErrorEnum localError = DetectLocalRepositoryProblems();
      if (localError != RepositoryErrorEnum.None) return localError;
      // A pull whose fetch head is missing is taken as a corrupted remote. Other exceptions from
      // the pull pass to the caller.
      try {
        using (LibGit2Sharp.Repository localRepository = new LibGit2Sharp.Repository(RemoteDirectory)) {
          // pull changes
          PullChanges(localRepository, LibGit2Sharp.CheckoutFileConflictStrategy.Theirs);
        }
      }
      catch (LibGit2Sharp.MergeFetchHeadNotFoundException e) {
        LogException(e);
        // 4) Remote repo corrupted.
        return RepositoryErrorEnum.RemoteCorrupted;
      }

      // The local repository is checked once more after the pull succeeds.
      return DetectLocalRepositoryProblems();
    }

    /// <summary>
    /// Looks only at RemoteDirectory, the git working copy. No .git folder means missing, and an
    /// invalid repository means corrupted.
    /// </summary>
    public RepositoryErrorEnum DetectLocalRepositoryProblems()
    {
      // 3) Local repo missing
      if (!Directory.Exists(Path.Combine(RemoteDirectory, ".git"))) return RepositoryErrorEnum.LocalMissing;
      if (!LibGit2Sharp.Repository.IsValid(RemoteDirectory)) return RepositoryErrorEnum.LocalCorrupted;
      return RepositoryErrorEnum.None;
    }

    /// <summary>
    /// Pulls, then compares the working copy against the base folders: documents by file content,
    /// shareable files through CompareTextFiles. Status is seen from the remote side, so a file
    /// only in remote is Added and a file only in base is Removed. Any repository problem is thrown
    /// as RepositoryNotFoundException carrying the problem's name.
    /// </summary>
    public Dictionary<string, SharedFileChangeInformation> DetectRemoteChanges()
    {
      var returnValue = new Dictionary<string, SharedFileChangeInformation>();
      var repositoryError = DetectRepositoryProblems();
      if (repositoryError != RepositoryErrorEnum.None) throw new LibGit2Sharp.RepositoryNotFoundException(repositoryError.ToString());
      string refInfo;
      using (var localRepo = new LibGit2Sharp.Repository(RemoteDirectory))
      {
        // The working copy is pulled again here, with conflicting files resolved in favour of the
        // incoming version.
        PullChanges(localRepo, LibGit2Sharp.CheckoutFileConflictStrategy.Theirs);
        // The first and last ref names and targets are kept only for the trace written at the end.
        refInfo = localRepo.Refs.First().CanonicalName + ": " + localRepo.Refs.First().TargetIdentifier + "; " + localRepo.Refs.Last().CanonicalName + ": " + localRepo.Refs.Last().TargetIdentifier;
      }
      MakeManyDirectories();
      // Documents are the union of names in the base and remote document folders, so a file
      // deleted on either side is still examined.
      var filesToCheck = new HashSet<string>(Paratext.Data.FileUtils.GetFilesInFolder(BaseDocumentDirectory, "*.*", false).Select(f => f.Name));
      filesToCheck.AddRange(Paratext.Data.FileUtils.GetFilesInFolder(RemoteDocumentDirectory, "*.*", false).Select(f => f.Name));
      foreach (var documentName in filesToCheck) {
        var basePath = Path.Combine(BaseDocumentDirectory, documentName);
        var remotePath = Path.Combine(RemoteDocumentDirectory, documentName);
        var setName = documentName.Split('\\')[0]; // Take the first part of the path
        if (File.Exists(basePath)) {
          if (File.Exists(remotePath)) {
            if (Paratext.Data.FileUtils.CompareFiles(basePath, remotePath))
              returnValue[setName] = new SharedFileChangeInformation(setName, SharedSetType.Document, "", SharedDocumentStatus.Unchanged, this);
            else
              returnValue[setName] = new SharedFileChangeInformation(setName, SharedSetType.Document, "", SharedDocumentStatus.Modified, this);
          } else
            returnValue[setName] = new SharedFileChangeInformation(setName, SharedSetType.Document, "", SharedDocumentStatus.Removed, this);
        } else
          returnValue[setName] = new SharedFileChangeInformation(setName, SharedSetType.Document, "", SharedDocumentStatus.Added, this);
      }

      // Each ShareableFiles entry maps a set type to file patterns. Template files come from the
      // job's stylesheet family, or from every file in both template folders when JobSpecs is not
      // loaded.
      foreach (var fileList in ShareableFiles()) {
        foreach (var shareableFile in fileList.Value)
        {
          Dictionary<string, string> baseFilePaths;
          Dictionary<string, string> remoteFilePaths;
          if (shareableFile == ".Template") {
            baseFilePaths = new Dictionary<string, string>();
            remoteFilePaths = new Dictionary<string, string>();
            if (Job.JobSpecs != null) {
              var template = Job.JobSpecs.GetValue("ppUseSavedStylesheet");
              if (!string.IsNullOrEmpty(template) && template != "None") {
                baseFilePaths.AddRange(GetTemplateFamilyFiles(BaseTemplateDirectory, template));
                remoteFilePaths.AddRange(GetTemplateFamilyFiles(RemoteTemplateDirectory, template));
              }
            } else {
              foreach (var path in Directory.GetFiles(RemoteTemplateDirectory)) {
                var file = Path.GetFileName(path);
                remoteFilePaths.Add(file, path);
              }
              foreach (var path in Directory.GetFiles(BaseTemplateDirectory)) {
                var file = Path.GetFileName(path);
                baseFilePaths.Add(file, path);
              }
            }
          } else {
            // Wildcard and plain names alike go through GetFiles, which returns nothing for a
            // plain name that is absent.
            baseFilePaths = Directory.GetFiles(BaseSpecificationsDirectory, shareableFile).ToDictionary(Path.GetFileName, x => x);
            remoteFilePaths = Directory.GetFiles(RemoteSpecificationsDirectory, shareableFile).ToDictionary(Path.GetFileName, x => x);
          }
          foreach (var pathPair in baseFilePaths) {
            if (remoteFilePaths.TryGetValue(pathPair.Key, out var remoteFilePath)) {
              // No guid pairs are passed, so guids must match exactly between base and remote.
              if (CompareTextFiles(remoteFilePath, pathPair.Value, shareableFile, new List<Tuple<string, string>>()))
                returnValue[pathPair.Key] = new SharedFileChangeInformation(pathPair.Key, fileList.Key, shareableFile, SharedDocumentStatus.Unchanged, this);
              else
                returnValue[pathPair.Key] = new SharedFileChangeInformation(pathPair.Key, fileList.Key, shareableFile, SharedDocumentStatus.Modified, this);
            } else
              returnValue[pathPair.Key] = new SharedFileChangeInformation(pathPair.Key, fileList.Key, shareableFile, SharedDocumentStatus.Removed, this);
          }
          // Remote-only files become Added. Keys already recorded by an earlier pattern or by the
          // document pass are not overwritten.
          foreach (var pathPair in remoteFilePaths) {
            if (!returnValue.ContainsKey(pathPair.Key)) {
              returnValue[pathPair.Key] = new SharedFileChangeInformation(pathPair.Key, fileList.Key, shareableFile, SharedDocumentStatus.Added, this);
            }
          }
        }
      }
      Trace.TraceInformation("Remote Changes - " + FriendlyName + " [" + refInfo + "]:");
      foreach(var kvp in returnValue) {
        Trace.WriteLine(kvp.Value.Status.ToString().PadLeft(12) + ":  " + kvp.Key);
      }
      return returnValue;
    }

    /// <summary>
    /// Decides whether two text files count as equal for sync. A missing file, or any read error
    /// (which is shown to the user), counts as a difference. Line ends are normalised, and for
    /// JobSettings.xml and JobSpecs.ini each Item1 guid is replaced by Item2 in both texts. For
    /// JobSpecs.ini, keys that differ per machine are removed first.
    /// </summary>
    private bool CompareTextFiles(string filePath1, string filePath2, string shareableFile, List<Tuple<string, string>> guidTuples)
    {
      try {
        if (!File.Exists(filePath1)) return false;
        if (!File.Exists(filePath2)) return false;
        // Line ends are compared as "\r\n" (a file saved under Mono or Linux ends its lines with "\n" alone).
        var text1 = Regex.Replace(File.ReadAllText(filePath1), "\r?\n", "\r\n");
        var text2 = Regex.Replace(File.ReadAllText(filePath2), "\r?\n", "\r\n");
        if (shareableFile == "JobSettings.xml" || shareableFile == "JobSpecs.ini")
          foreach (var tuple in guidTuples) {
            text1 = text1.Replace(tuple.Item1, tuple.Item2);
            text2 = text2.Replace(tuple.Item1, tuple.Item2);
          }
        if (shareableFile == "JobSpecs.ini") {
          // The diglot keys are stripped unless the first text's job type is Diglot. Leftover
          // secondary-project values in a non-diglot job therefore do not count as a change.
          if (Regex.Match(text1, @"\nppJobType=([^\r]*)\r").Groups[1].Value != "Diglot") {
            text1 = Regex.Replace(text1, @"\nppDiglotSecondaryProjectJob=[^\r]*\r", "");
            text1 = Regex.Replace(text1, @"\nppDiglotSecondaryProject=[^\r]*\r", "");
            text1 = Regex.Replace(text1, @"\nppDiglotSecondaryProjectGuid=[^\r]*\r", "");
            text2 = Regex.Replace(text2, @"\nppDiglotSecondaryProjectJob=[^\r]*\r", "");
            text2 = Regex.Replace(text2, @"\nppDiglotSecondaryProject=[^\r]*\r", "");
            text2 = Regex.Replace(text2, @"\nppDiglotSecondaryProjectGuid=[^\r]*\r", "");
          }

          // The book list, job folder and program/data versions differ per machine and are
          // ignored. The patterns need a preceding "\n" and a trailing "\r". That means a key on
          // the very first line is not stripped.
          text1 = Regex.Replace(text1, @"\nBooks=[^\r]*\r", "");
          text1 = Regex.Replace(text1, @"\nppJobFolder=[^\r]*\r", "");
          text1 = Regex.Replace(text1, @"\nppPADataVersion=[^\r]*\r", "");
          text1 = Regex.Replace(text1, @"\nppPAProgramVersion=[^\r]*\r", "");
          text2 = Regex.Replace(text2, @"\nBooks=[^\r]*\r", "");
          text2 = Regex.Replace(text2, @"\nppJobFolder=[^\r]*\r", "");
          text2 = Regex.Replace(text2, @"\nppPADataVersion=[^\r]*\r", "");
          text2 = Regex.Replace(text2, @"\nppPAProgramVersion=[^\r]*\r", "");
        }
        // The texts are compared ordinally, so whitespace or key-order differences still count as
        // changes.
        return text1 == text2;
      } catch (Exception ex) {
        Alert.Show(string.Format(Localizer.Str("Problem comparing file {0} to {1}:\n{2}"), filePath1, filePath2, ex.Message), Localizer.Str("File Compare"), AlertButtons.OK);
        return false;
      }
    }

    /// <summary>
    /// Copies files changed locally into the working copy and returns the list it handled, which
    /// CopyRemoteIntoBase later mirrors into base. Null setsToSync means every changed file, and an
    /// empty list means nothing is copied.
    /// </summary>
    private List<KeyValuePair<string, SharedFileChangeInformation>> CopyLocalIntoRemote(List<SharedSetChangeInformation> setsToSync)
    {
      if (setsToSync != null && !setsToSync.Any()) return new List<KeyValuePair<string, SharedFileChangeInformation>>();
      var alreadyUpdated = new HashSet<string>();
      var guidTuples = GetGuidTuples(Job.ScrText);
      // Only files whose set is marked NeedsSending pass, plus BookOrder.xml whenever it changed,
      // whatever the selection.
      var filesToSync = DetectLocalChanges().Where(x => x.Value.Status != SharedDocumentStatus.Unchanged).Where(x => setsToSync == null || setsToSync.Any(s => s.SetName == x.Value.SetName && s.NeedsSending) || x.Key == "BookOrder.xml").ToList();
      // The progress bar counts documents only, with a minimum of 1 so a sync of specifications
      // alone still has a valid range.
      int totalToDo = Math.Max(1, filesToSync.Count(f => f.Value.SetType == SharedSetType.Document));
      PAGlobal.ProgressForm?.ProgressSetMax(totalToDo, "Exporting Documents", Localizer.Str("Exporting Documents"));
      PAGlobal.ProgressForm?.ProgressSetValue(0, false);
      foreach (var fileToSync in filesToSync) {
        if (fileToSync.Value.SetType == SharedSetType.Document) {
          var filePath = Path.Combine(LocalDocumentDirectory, fileToSync.Key);
          var destinationPath = Path.Combine(RemoteDocumentDirectory, fileToSync.Key);
          var bookCore = fileToSync.Key.EnsureNotEndsWith(".indd");
          // A removed document takes its import files out of both remote import folders with it.
          if (fileToSync.Value.Status == SharedDocumentStatus.Removed) {
            File.Delete(destinationPath);
            if (Directory.Exists(RemoteImportDirectory)) Paratext.Data.FileUtils.DeleteFiles(RemoteImportDirectory, bookCore + "*.*");
            if (Directory.Exists(RemoteImportDiglotDirectory)) Paratext.Data.FileUtils.DeleteFiles(RemoteImportDiglotDirectory, bookCore + "*.*");
          }
          if (fileToSync.Value.Status == SharedDocumentStatus.Modified || fileToSync.Value.Status == SharedDocumentStatus.Added) {
            Paratext.Data.FileUtils.CopyFile(filePath, destinationPath, true);
            if (Directory.Exists(LocalImportDirectory)) Paratext.Data.FileUtils.CopyFiles(LocalImportDirectory, RemoteImportDirectory, bookCore + "*.*", true);
            if (Directory.Exists(LocalImportDiglotDirectory)) Paratext.Data.FileUtils.CopyFiles(LocalImportDiglotDirectory, RemoteImportDiglotDirectory, bookCore + "*.*", true);
            // Import .ini files copied out have this project's new guid replaced by the original
            // one, so the repository holds the original guid.
            foreach (var toSyncEntry in Directory.EnumerateFiles(RemoteImportDirectory, bookCore + "*.ini"))
              FixRepositoryGuid(toSyncEntry, guidTuples);
            if (Directory.Exists(RemoteImportDiglotDirectory))
              foreach (var toSyncEntry in Directory.EnumerateFiles(RemoteImportDiglotDirectory, bookCore + "*.ini"))
                FixRepositoryGuid(toSyncEntry, guidTuples);
          }
          PAGlobal.ProgressForm?.ProgressIncrementValue();
        } else {
          var filePath = Path.Combine(LocalSpecificationsDirectory, fileToSync.Key);
          var destinationPath = Path.Combine(RemoteSpecificationsDirectory, fileToSync.Key);
          if (fileToSync.Value.SetMember == ".Template") {
            // Templates go into the same folder that they come from. This is why we need to maintain base and local directories.
            filePath = Path.Combine(LocalTemplateDirectory, fileToSync.Key);
            destinationPath = Path.Combine(RemoteTemplateDirectory, fileToSync.Key);
          }
          if (fileToSync.Value.Status == SharedDocumentStatus.Removed)
            File.Delete(destinationPath);
          if (fileToSync.Value.Status == SharedDocumentStatus.Modified || fileToSync.Value.Status == SharedDocumentStatus.Added) {
            Paratext.Data.FileUtils.CopyFile(filePath, destinationPath, true);
            // Among specification files, only JobSpecs.ini has its guid rewritten on the way out.
            if (fileToSync.Key == "JobSpecs.ini")
              FixRepositoryGuid(destinationPath, guidTuples);
          }
        }
        // Cancellation is checked after each file, so files copied before a cancel stay in the
        // working copy.
        CancelUtilities.CheckCancel();
        alreadyUpdated.Add(fileToSync.Key);
      }
      // Puts the progress bar back to indeterminate (-1) once the per-document phase ends.
      PAGlobal.ProgressForm?.ProgressSetMax(-1, "Send/Receiving: " + FriendlyName, Localizer.Str("Send/Receiving: ") + FriendlyName);
      PAGlobal.ProgressForm?.ProgressSetValue(0, true);
      // Stored hashes are refreshed for the documents just sent, so DetectLocalChanges reports
      // them as unchanged next time. UpdateSavedHashes skips names that are not .indd.
      UpdateSavedHashes(alreadyUpdated, null);
      return filesToSync;
    }

    /// <summary>
    /// Mirrors into base the files CopyLocalIntoRemote just put in the working copy, so base again
    /// matches what is pushed. Documents bring their import files along, and specification and
    /// template files are deleted or copied by status.
    /// </summary>
    public void CopyRemoteIntoBase(List<KeyValuePair<string, SharedFileChangeInformation>> fileSyncList)
    {
      if (!fileSyncList.Any()) return;
      int totalToDo = Math.Max(1, fileSyncList.Count(f => f.Value.SetType == SharedSetType.Document));
      PAGlobal.ProgressForm?.ProgressSetMax(totalToDo, "Copying Documents", Localizer.Str("Copying Documents"));
      PAGlobal.ProgressForm?.ProgressSetValue(0, false);
      foreach (var change in fileSyncList) {
        if (change.Value.SetType == SharedSetType.Document) {
          var destinationPath = Path.Combine(BaseDocumentDirectory, change.Key);
          var sourcePath = Path.Combine(RemoteDocumentDirectory, change.Key);
          var bookCore = change.Key.EnsureNotEndsWith(".indd");
          // A modified document is first removed along with its import files, so import files that
          // remote no longer has do not linger in base.
          if (change.Value.Status == SharedDocumentStatus.Modified || change.Value.Status == SharedDocumentStatus.Removed) {
            Paratext.Data.FileUtils.DeleteFile(destinationPath);
            Paratext.Data.FileUtils.DeleteFiles(BaseImportDirectory, bookCore + "*.*");
            if (Directory.Exists(BaseImportDiglotDirectory)) Paratext.Data.FileUtils.DeleteFiles(BaseImportDiglotDirectory, bookCore + "*.*");
          }
          if (change.Value.Status == SharedDocumentStatus.Modified || change.Value.Status == SharedDocumentStatus.Added) {
            Paratext.Data.FileUtils.CopyFile(sourcePath, destinationPath, true);
            Paratext.Data.FileUtils.CopyFiles(RemoteImportDirectory, BaseImportDirectory, bookCore + "*.*", true);
            if (Directory.Exists(RemoteImportDiglotDirectory)) Paratext.Data.FileUtils.CopyFiles(RemoteImportDiglotDirectory, BaseImportDiglotDirectory, bookCore + "*.*", true);
          }
          PAGlobal.ProgressForm?.ProgressIncrementValue();
        } else {
          var destinationPath = Path.Combine(BaseSpecificationsDirectory, change.Key);
          var sourcePath = Path.Combine(RemoteSpecificationsDirectory, change.Key);
          if (change.Value.SetMember == ".Template") {
            destinationPath = Path.Combine(BaseTemplateDirectory, change.Key);
            sourcePath = Path.Combine(RemoteTemplateDirectory, change.Key);
          }
          if (change.Value.Status == SharedDocumentStatus.Removed)
            File.Delete(destinationPath);
          if (change.Value.Status == SharedDocumentStatus.Modified || change.Value.Status == SharedDocumentStatus.Added)
            Paratext.Data.FileUtils.CopyFile(sourcePath, destinationPath, true);
        }
        CancelUtilities.CheckCancel();
      }
      PAGlobal.ProgressForm?.ProgressSetMax(-1, "Send/Receiving: " + FriendlyName, Localizer.Str("Send/Receiving: ") + FriendlyName);
      PAGlobal.ProgressForm?.ProgressSetValue(0, true);
    }

    /// <summary>
    /// It's critical that all users of a particular job actually use the same guid for the job. This step takes care of it.
    /// </summary>
    /// <param name="path">Path to file that may need a corrected guid</param>
    /// <param name="guidTuples">Item1 = Desired guid text, Item2 = Old guid text</param>
    private static void FixRepositoryGuid(string path, List<Tuple<string, string>> guidTuples)
    {
      // Each Item2 text is replaced by Item1, and the file is rewritten as UTF-8. Encoding.UTF8
      // writes a byte order mark.
      var fileText = File.ReadAllText(path);
      foreach (var tuple in guidTuples)
        fileText = fileText.Replace(tuple.Item2, tuple.Item1);
      File.WriteAllText(path, fileText, UTF8);
    }

    /// <summary>
    /// Discards local work in favour of the cloud. It closes job files in InDesign and pulls with
    /// incoming changes winning. It then backs up, deletes the local documents and imports, and
    /// unpacks the working copy over them. A pull that reports conflicts only shows a message and
    /// leaves local files as they were.
    /// </summary>
    public void ForceUpdateToRemote()
    {
      CloseDocumentsAndBooksInJob();
      using (var repo = new LibGit2Sharp.Repository(RemoteDirectory)) {
        switch (PullChanges(repo, LibGit2Sharp.CheckoutFileConflictStrategy.Theirs).Status) {
        case LibGit2Sharp.MergeStatus.UpToDate:
        case LibGit2Sharp.MergeStatus.FastForward:
        case LibGit2Sharp.MergeStatus.NonFastForward:
          // RemoveLocalFiles empties the job folder, which is also the specifications folder.
          // UnPackGitRepo then copies every file back from the working copy.
          RemoveLocalFiles();
          UnPackGitRepo();
          UI.TestableMessageBox("The local job was successfully overwritten by the cloud version.", Localizer.Str("The local job was successfully overwritten by the cloud version."), Localizer.Str("Update Job"), MessageBoxButtons.OK, MessageBoxIcon.Information);
          break;
        case LibGit2Sharp.MergeStatus.Conflicts:
          UI.TestableMessageBox("There was a merge conflict. Please resolve it and merge the files.", Localizer.Str("There was a merge conflict. Please resolve it and merge the files."), Localizer.Str("Merge Conflict"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
          break;
        }
      }
    }

    /// <summary>
    /// Closes InDesign documents and books inside the job folder so their files can be replaced.
    /// Only documents whose Saved flag is set are closed; documents with unsaved edits stay open.
    /// </summary>
    private void CloseDocumentsAndBooksInJob()
    {
      if (PAGlobal.IDApp != null) {
        CloseIDLibraries();
        // close documents and books in job folder
        foreach (var document in PAGlobal.IDApp.Documents.IDToList().ListReverse())
          if (document.Saved && document.FullName.StartsWith(Job.JobDirectory, StringComparison.OrdinalIgnoreCase))
            document.Close(idSaveOptions.idYes, document.FullName, "", true);
        foreach (var book in PAGlobal.IDApp.Books.IDToList().ListReverse()) {
          if (book.FullName.StartsWith(Job.JobDirectory, StringComparison.OrdinalIgnoreCase))
            book.Close(idSaveOptions.idYes, book.FullName, "", true);
        }

        ActiveDocument?.Dispose();
      }
    }

    /// <summary>
    /// Backs up first, then deletes every file directly in the job folder and in both import
    /// folders.
    /// </summary>
    private void RemoveLocalFiles()
    {
      BackupExistingFiles();
      Paratext.Data.FileUtils.DeleteFiles(LocalDocumentDirectory, "*.*");
      if (Directory.Exists(LocalImportDirectory)) {
        Paratext.Data.FileUtils.DeleteFiles(LocalImportDirectory, "*.*");
      }
      if (Directory.Exists(LocalImportDiglotDirectory)) {
        Paratext.Data.FileUtils.DeleteFiles(LocalImportDiglotDirectory, "*.*");
      }
    }

    /// <summary>
    /// Copies each job-folder file ending in .indd, .indb, .ini, .txt or .xml (in any case) into
    /// the job backup folder as name.NNNNNN. A new numbered copy is made only when the file differs
    /// from its latest backup.
    /// </summary>
    private void BackupExistingFiles()
    {
      string backupPath = GetJobBackupDirectory(ScrText, JobName);
      foreach (var path in Directory.GetFiles(LocalDocumentDirectory)) {
        var saveThisFile = false;
        foreach (var ext in new[] { ".indd", ".indb", ".ini", ".txt", ".xml" }) {
          if (!path.EndsWith(ext, StringComparison.InvariantCultureIgnoreCase)) continue;
          saveThisFile = true;
          break;
        }

        if (!saveThisFile) continue;
        var fileName = Path.GetFileName(path);
        // The file's backups, lowest number first (their names in order: not every system lists a folder sorted)
        string[] Backups() => Directory.GetFiles(backupPath, fileName + ".*").OrderBy(backup => backup, StringComparer.Ordinal).ToArray();
        // A file's first backup gets the number 000000.
        var backups = Backups();
        if (!backups.Any())
          File.Copy(path, Path.Combine(backupPath, fileName + "." + "0".PadLeft(6, '0')));
        else {
          var lastBackup = backups.Last();
          var bookCore = lastBackup.Left(-6);
          // The last six characters of the newest backup are its number. A latest backup ending in
          // 000007 gives 8, so the new copy ends in 000008.
          var backupNumber = Parse(lastBackup.Right(6)) + 1;
          var newBackupName = bookCore + backupNumber.ToString().PadLeft(6, '0');
          // An unchanged file adds no backup, so repeated syncs do not pile up identical copies.
          if (!Paratext.Data.FileUtils.CompareFiles(path, lastBackup)) {
            File.Copy(path, newBackupName);
            // Once the limit is passed, the lowest numbers are deleted until 10 remain.
            while ((backups = Backups()).Length > 10) {
              var fileForDeletion = backups.First();
              new FileInfo(fileForDeletion).IsReadOnly = false;
              File.Delete(fileForDeletion);
            }
          }
        }
      }
    }

    /// <summary>
    /// Runs one send/receive. The book order is captured, verified and merged first, and job files
    /// are backed up. Without a valid working copy, the job is shared for the first time. Otherwise
    /// conflicting sets follow the user's choice, local changes are copied out and pushed, and the
    /// push is retried after a reset and pull whenever it is rejected. Finally remote changes are
    /// copied into base and local, and the catalog is updated.
    /// </summary>
    private void SendReceiveJob(List<SharedSetChangeInformation> setsToSync)
    {
      List<SharedSetChangeInformation> conflicts;
      // Both flags start true, and the user's answer clears one: Yes (local wins) clears
      // acceptRemote, and No (remote wins) clears acceptLocal.
      bool acceptLocal = true;
      bool acceptRemote = true;
      Trace.WriteLine("Send/Receive Sending:");
      if (setsToSync == null)
        Trace.WriteLine("   All");
      else if (setsToSync.Any(s => s.NeedsSending))
        Trace.WriteLine("   " + string.Join(", ", setsToSync.Where(s => s.NeedsSending).Select(s => s.TypeName)));
      Trace.WriteLine("Send/Receive Receiving:");
      if (setsToSync != null)
        if (setsToSync.Any(s => s.NeedsReceiving))
          Trace.WriteLine("   " + string.Join(", ", setsToSync.Where(s => s.NeedsReceiving).Select(s => s.TypeName)));
      // Update the book order.
      Book book = UpdateBookOrder();
      // Throws before any file is copied when a book document lies outside the job folder.
      VerifyBookDocuments(book);
      // The merged order is written to the local BookOrder.xml before copying, so it is sent as a
      // local change.
      MergeBookOrder();
      BackupExistingFiles();
      bool done;
      // With null, CreateLocalRepository either clones an existing cloud repository or creates one
      // from every local file.
      if (!LibGit2Sharp.Repository.IsValid(RemoteDirectory))
        CreateLocalRepository(null);
      else {
        // Step 1:  Copy Remote into Base and Local, even if that overwrites the local version
        conflicts = setsToSync?.Where(s => s.LocalChanges && s.RemoteChanges).ToList() ?? new List<SharedSetChangeInformation>();
        // Cancel in the conflict dialog ends the sync before anything is copied.
        if (AskForUsersConflictPreference()) return;
        // When remote is to win, conflicting sets are first overwritten locally with the remote
        // version, so their local edits are replaced before anything is sent.
        if (conflicts.Any() & acceptRemote) CopyRemoteIntoBaseAndLocal(conflicts);
        // Step 2:  Copy Local into Base and Remote
        var fileSyncList = CopyLocalIntoRemote(setsToSync);
        // Step 3:  Try to Push. NonFastForward means that while you have been doing your changes, someone else has pushed to the cloud. You need to merge. 
        using (var localRepo = InitializeOrGetLocalRepository(RemoteDirectory))
          do {
            // Each pass commits whatever the copy-out left in the working copy before trying to
            // push.
            CommitChangesToLocalRepository(localRepo, "Send/Receive");
            try {
              PushChanges(localRepo);
              done = true;
            } catch (LibGit2Sharp.NonFastForwardException) {
              // A rejected push pauses for a random time, which RandomPause is told depends on
              // administrator status. The loop then rebuilds the commit on the new remote tip.
              RandomPause(JobPermissions.IsAdministrator());
              done = false;
            }
            // In a do-while loop, continue jumps to the condition, which ends the loop once the
            // push has succeeded.
            if (done) continue;
            // Reset HEAD hard
            localRepo.Reset(LibGit2Sharp.ResetMode.Hard, LocalGuidOfRemoteTip(localRepo));
            // Get latest changes
            PullChanges(localRepo, LibGit2Sharp.CheckoutFileConflictStrategy.Theirs);
            // Sets changed remotely in the newly pulled commits are marked RemoteChanges so they
            // can count as conflicts.
            foreach (var remoteChange in DetectRemoteChanges()) 
              if (remoteChange.Value.Status != SharedDocumentStatus.Unchanged) {
                var setChange = setsToSync?.FirstOrDefault(s => s.SetName == remoteChange.Value.SetName);
                if (setChange != null) setChange.RemoteChanges = true;
              }
            // The user is asked again only if no choice was made earlier; a previous Yes or No
            // stands for all retries.
            if (acceptLocal & acceptRemote) {
              conflicts = setsToSync?.Where(s => s.LocalChanges && s.RemoteChanges).ToList() ?? new List<SharedSetChangeInformation>();
              if (AskForUsersConflictPreference()) return;
            }
            // As in the first pass, conflicting sets take the remote version only while
            // acceptRemote is true. Local changes are then copied out again for the next commit.
            if (conflicts.Any() & acceptRemote) CopyRemoteIntoBaseAndLocal(conflicts);
            CopyLocalIntoRemote(setsToSync);
          } while (!done);
        // After a successful push, remote changes for the selected sets go into base and local.
        // Then the files sent in the first copy-out are mirrored into base.
        CopyRemoteIntoBaseAndLocal(setsToSync);
        CopyRemoteIntoBase(fileSyncList);
        SharingCatalog.UpdateCatalogAndPush(this);
      }
      // The sync time is recorded only when the run gets this far; the cancel returns above skip
      // it.
      Configuration.UpdateLastSynchedTime();
      Configuration.Save();
      // Make sure that looking at your documents is a way of acknowledging remote changes.
      MakeDocumentsReadOnly();
      return;

      // Returns true only on Cancel, telling the caller to stop. It reads conflicts and writes the
      // two accept flags of the enclosing method.
      bool AskForUsersConflictPreference()
      {
        if (conflicts.Any()) {
          string englishMessage = @"There are local and remote changes in the following books: " + string.Join(", ", conflicts.Select(l => l.SetName)) + @"  Do you want to overwrite the remote changes with your local changes?";
          string message = Localizer.Str(@"There are local and remote changes in the following books:") + "\r\n" + string.Join(", ", conflicts.Select(l => l.SetName)) + "\r\n\r\n" + Localizer.Str("Do you want to overwrite the remote changes with your local changes?");
          var choice = UI.TestableMessageBox(englishMessage, message, Localizer.Str("Merge Conflicts"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
          if (choice == DialogResult.Cancel) return true;
          if (choice == DialogResult.No) acceptLocal = false;
          if (choice == DialogResult.Yes) acceptRemote = false;
        }
        return false;
      }
    }

    /// <summary>
    /// Checks that every document in the book sits directly in the job folder and throws a list of
    /// those that do not. With job folder C:\Jobs\A, C:\Jobs\A\01.indd passes.
    /// C:\Jobs\A\sub\01.indd fails on the extra separator. C:\Jobs\AB\01.indd fails because the
    /// rest, B\01.indd, does not start with a separator.
    /// </summary>
    public void VerifyBookDocuments(Book book)
    {
      if (bookDocumentsValidated) return;
      List<string> offendingDocuments = new List<string>();
      var separator = Path.DirectorySeparatorChar.ToString();
      foreach (BookContent bookContent in book.BookContents.IDToEnumerable()) {
        var fullName = bookContent.FullName;
        var isInJobDir = false;
        if (fullName.StartsWith(LocalDocumentDirectory, StringComparison.InvariantCultureIgnoreCase)) {
          var remainder = fullName.Substring(LocalDocumentDirectory.EnsureNotEndsWith(separator).Length);
          if (remainder.StartsWith(separator, StringComparison.InvariantCulture) && !remainder.Substring(1).Contains(separator))
            isInJobDir = true;
        }

        if (isInJobDir) continue;
        offendingDocuments.Add(fullName);
      }
      if (offendingDocuments.Any()) {
        var addition = "\r\n\r\n" + string.Join(", ", offendingDocuments);
        throw new InvalidPADataException(
          @"The following documents are not in the correct folder. You must resolve this problem before you can do a send/receive." + addition,
          Localizer.Str("The following documents are not in the correct folder. You must resolve this problem before you can do a send/receive.") + addition);
      }
      bookDocumentsValidated = true;
    }

    /// <summary>
    /// The progress form is closed and disposed when SendReceiveJob returns. If it throws, the
    /// using block still disposes the form.
    /// </summary>
    public void SendReceiveWithProgressBar(List<SharedSetChangeInformation> setsToSync = null)
    {
      using (var form = PAForms.ProgressForm.Reinitialize()) {
        form.Show();
        form.ProgressSetMax(-1, "Send/Receiving: " + FriendlyName, Localizer.Str("Send/Receiving: ") + FriendlyName);
        form.ProgressSetValue(0, false);
        SendReceiveJob(setsToSync);
        form.Close();
      }
    }

    /// <summary>
    /// Copies every remote file into base and local, then sets each document's write access from
    /// the user's permissions.
    /// </summary>
    public void UnPackGitRepo()
    {
      CopyRemoteIntoBaseAndLocal(null);
      MakeDocumentsReadOnly();
    }

    /// <summary>
    /// Each document in the job folder is made read-only unless the user may edit its book, and
    /// writable if they may.
    /// </summary>
    public void MakeDocumentsReadOnly()
    {
      var d = new DirectoryInfo(LocalDocumentDirectory);
      var files = d.EnumerateFiles("*.indd");
      foreach (var file in files) file.IsReadOnly = !HasPermissions(file.Name);
    }

    /// <summary>
    /// Copies Remote changes into Base and Local.
    /// </summary>
    private void CopyRemoteIntoBaseAndLocal(List<SharedSetChangeInformation> setsToSync)
    {
      // Copies pulled remote files into base and local. Null setsToSync means all sets, and an
      // empty list returns at once. Documents are replaced together with their import files, and
      // any open InDesign copy is closed first. Specification and template files are copied or
      // deleted by remote status. Finally the book is rebuilt and the stored hashes are refreshed.
      if (setsToSync != null && !setsToSync.Any()) return;
      MakeManyDirectories();
      // DetectRemoteChanges pulls first, so the list reflects the newest remote state. Only sets
      // marked NeedsReceiving are kept.
      var fileSyncList = DetectRemoteChanges().Where(x => setsToSync == null || setsToSync.Any(s => s.SetName == x.Value.SetName && s.NeedsReceiving)).ToList();
      var guidTuples = GetGuidTuples(Job.ScrText);
      // What documents need to be updated?
      var docsUnchangedLocally = new HashSet<string>(DetectLocalChanges().Where(x => x.Value.SetType == SharedSetType.Document && x.Value.Status == SharedDocumentStatus.Unchanged).Select(x => x.Key));
      // Documents unchanged locally are listed before any copying, so their hashes are refreshed
      // at the end even when they were not copied.
      var alreadyCopied = new HashSet<string>();
      foreach (var remoteChange in fileSyncList) {
        if (remoteChange.Value.SetType == SharedSetType.Document) {
          var bookToSync = remoteChange.Value.SetName;
          // This is true when all sets are copied, or when the matching set reports LocalChanges.
          // It forces the remote copy over the local one even when the remote status is Unchanged.
          bool remoteBookChanged = setsToSync == null || setsToSync.First(s => s.SetName == bookToSync).LocalChanges;
          // An open InDesign copy is closed unsaved before its file is deleted, and read-only is
          // cleared so the delete can succeed.
          if (remoteChange.Value.Status != SharedDocumentStatus.Unchanged || remoteBookChanged) {
            Paratext.Data.FileUtils.DeleteFiles(BaseImportDirectory, bookToSync + "*.*");
            Paratext.Data.FileUtils.DeleteFiles(LocalImportDirectory, bookToSync + "*.*");
            if (Directory.Exists(BaseImportDiglotDirectory)) Paratext.Data.FileUtils.DeleteFiles(BaseImportDiglotDirectory, bookToSync + "*.*");
            if (Directory.Exists(LocalImportDiglotDirectory)) Paratext.Data.FileUtils.DeleteFiles(LocalImportDiglotDirectory, bookToSync + "*.*");
            Paratext.Data.FileUtils.DeleteFile(Path.Combine(BaseDocumentDirectory, remoteChange.Key));
            var localPath = Path.Combine(LocalDocumentDirectory, remoteChange.Key);
            Document localDoc = null;
            if (IsIDAppRunning()) localDoc = PAGlobal.IDApp?.Documents.IDItemOrNull(localPath);
            if (File.Exists(localPath)) {
              localDoc?.Close(idSaveOptions.idNo);
              var fileInfo = new FileInfo(localPath);
              if (fileInfo.IsReadOnly) fileInfo.IsReadOnly = false;
              DeleteWithDelays(localPath);
            }
          }
          // A Removed document is not copied back, so the deletion above stands in base and local.
          if (remoteChange.Value.Status == SharedDocumentStatus.Modified || remoteChange.Value.Status == SharedDocumentStatus.Added || remoteBookChanged) {
            Paratext.Data.FileUtils.CopyFiles(RemoteImportDirectory, BaseImportDirectory, bookToSync + "*.*", true);
            Paratext.Data.FileUtils.CopyFiles(RemoteImportDirectory, LocalImportDirectory, bookToSync + "*.*", true);
            if (Directory.Exists(RemoteImportDiglotDirectory)) {
              Paratext.Data.FileUtils.CopyFiles(RemoteImportDiglotDirectory, BaseImportDiglotDirectory, bookToSync + "*.*", true);
              Paratext.Data.FileUtils.CopyFiles(RemoteImportDiglotDirectory, LocalImportDiglotDirectory, bookToSync + "*.*", true);
            }
            // Incoming import .ini files have the original guid replaced by this project's new
            // guid.
            foreach (var toSyncEntry in Directory.EnumerateFiles(LocalImportDirectory, bookToSync+"*.ini"))
              FixLocalGuid(toSyncEntry, guidTuples);
            if (Directory.Exists(LocalImportDiglotDirectory))
              foreach (var toSyncEntry in Directory.EnumerateFiles(LocalImportDiglotDirectory, bookToSync + "*.ini"))
                FixLocalGuid(toSyncEntry, guidTuples);
            Paratext.Data.FileUtils.CopyFile(Path.Combine(RemoteDocumentDirectory, remoteChange.Key), Path.Combine(BaseDocumentDirectory, remoteChange.Key), true);
            Paratext.Data.FileUtils.CopyFile(Path.Combine(RemoteDocumentDirectory, remoteChange.Key), Path.Combine(LocalDocumentDirectory, remoteChange.Key), true);
            alreadyCopied.Add(remoteChange.Key);
          }
        } else {
          var filePath = Path.Combine(LocalSpecificationsDirectory, remoteChange.Key);
          var basePath = Path.Combine(BaseSpecificationsDirectory, remoteChange.Key);
          var remotePath = Path.Combine(RemoteSpecificationsDirectory, remoteChange.Key);
          if (remoteChange.Value.SetMember == ".Template") {
            // Templates go into the same folder that they come from. This is why we need to maintain base and local directories.
            filePath = Path.Combine(LocalTemplateDirectory, remoteChange.Key);
            basePath = Path.Combine(BaseTemplateDirectory, remoteChange.Key);
            remotePath = Path.Combine(RemoteTemplateDirectory, remoteChange.Key);
          }
          // Unchanged files are copied too, so any local edit to a received specification or
          // template file is overwritten by the remote version.
          switch (remoteChange.Value.Status) {
          case SharedDocumentStatus.Added:
          case SharedDocumentStatus.Modified:
          case SharedDocumentStatus.Unchanged:
            Paratext.Data.FileUtils.CopyFile(remotePath, basePath, true);
            Paratext.Data.FileUtils.CopyFile(remotePath, filePath, true);
            // After JobSpecs.ini arrives, its guid is made local and the job reloads its specs, so
            // later steps see the received values.
            if (remoteChange.Value.FileName == "JobSpecs.ini") {
              FixLocalGuid(GetJobSpecsPath(Job.JobDirectory), guidTuples);
              Job.RefreshJobSpecs();
            }
            break;
          case SharedDocumentStatus.Removed:
            File.Delete(basePath);
            File.Delete(filePath);
            break;
          }
        }
      }
      PAGlobal.ProgressForm?.ProgressSetMax(-1, "Send/Receiving: " + FriendlyName, Localizer.Str("Send/Receiving: ") + FriendlyName);
      PAGlobal.ProgressForm?.ProgressSetValue(0, true);
      // The book is rebuilt after the documents arrive, so it lists them in BookOrder sequence.
      ReconstituteBook();
      // Stored hashes become those of the documents just copied plus those unchanged locally.
      UpdateSavedHashes(alreadyCopied, docsUnchangedLocally);
    }

    /// <summary>
    /// Pairs the project's original guid (Item1) with its new guid (Item2). FixRepositoryGuid maps
    /// new to original when sending, and FixLocalGuid maps original to new when receiving.
    /// </summary>
    private List<Tuple<string, string>> GetGuidTuples(ScrText jobScrText)
    {
      return new List<Tuple<string, string>> {
        new Tuple<string, string>(PAProjectSettings.GetOriginalProjectGuid(jobScrText).Id, PAProjectSettings.GetNewProjectGuid(jobScrText).Id)
      };
    }

    private void FixLocalGuid(string path, List<Tuple<string, string>> guidTuples)
    {
      var fileText = File.ReadAllText(path);
      foreach (var tuple in guidTuples)
        fileText = fileText.Replace(tuple.Item1, tuple.Item2);
      File.WriteAllText(path, fileText, UTF8);
    }

    /// <summary>
    /// Joins or starts sharing. If the cloud repository exists, it is cloned. Otherwise, unless a
    /// valid working copy already exists, local files are copied into the working copy and base,
    /// the repositories are created, and the catalog is updated.
    /// </summary>
    public void CreateLocalRepository(List<SharedSetChangeInformation> setsToSync)
    {
      if (CloudRepositoryExists(RepositoryName)) {
        // Someone else has already begun this shared job. We must clone it in.
        CloneRepository(this);
        return;
      } else {
        // We're creating a new shared job.
        if (LibGit2Sharp.Repository.IsValid(RemoteDirectory)) return;
        // The job's settings hold its guid, which names its repository: they are shared with it.
        Job.JobSettings.Save();
        MakeManyDirectories();
        // The list of files CopyLocalIntoRemote sent feeds CopyRemoteIntoBase, so base starts
        // equal to what is first pushed.
        CopyRemoteIntoBase(CopyLocalIntoRemote(setsToSync));
        CreateRepositories(RemoteDirectory, RepositoryName);
        SharingCatalog.UpdateCatalogAndPush(this);
      }
    }
    /// <summary>
    /// Refreshes stored hashes for the given names: the .indd names in docsToSync, plus
    /// unchangedDocs when given. A name still in the job folder gets its current hash, and a name
    /// no longer there is dropped from the configuration. After X.indd is deleted locally and sent,
    /// for example, its stored hash is removed.
    /// </summary>
    public void UpdateSavedHashes(HashSet<string> docsToSync, HashSet<string> unchangedDocs)
    {
      var localHashList = GenerateLocalHashList();
      var docsSynced = new HashSet<string>(docsToSync.Where(x => x.EndsWith(".indd", StringComparison.InvariantCultureIgnoreCase)));
      if (unchangedDocs != null) docsSynced.AddRange(unchangedDocs);
      foreach (var syncedDoc in docsSynced)
        if (localHashList.ContainsKey(syncedDoc))
          Configuration.DocumentHashes[syncedDoc] = localHashList[syncedDoc];
        else if (Configuration.DocumentHashes.ContainsKey(syncedDoc))
          Configuration.DocumentHashes.Remove(syncedDoc);
      Configuration.Save();
    }

    /// <summary>
    /// Replaces every stored hash with the current local list, specification files included.
    /// </summary>
    private void UpdateSavedHashes()
    {
      Configuration.DocumentHashes.Clear();
      GenerateLocalHashList().ToList().ForEach(x => Configuration.DocumentHashes.Add(x.Key, x.Value));
      Configuration.Save();
    }

    /// <summary>
    /// Finds what changed locally since the last sync. A document compares its current hash with
    /// the stored one; no stored hash means Added, and a base document with no local file means
    /// Removed. Specification and template files compare the job folder with base through
    /// CompareTextFiles, ignoring guid differences. The result is also traced with short hashes and
    /// read-only marks.
    /// </summary>
    public Dictionary<string, SharedFileChangeInformation> DetectLocalChanges()
    {
      var returnValue = new Dictionary<string, SharedFileChangeInformation>();
      var mostRecentHashList = new Dictionary<string, string>();
      foreach (var book in Directory.GetFiles(LocalDocumentDirectory, "*.indd")) {
        var fileName = Path.GetFileName(book);
        // Documents whose names fail ValidateBookDigitsAndName are skipped here and get no hash.
        if (!ValidateBookDigitsAndName(fileName)) continue;
        if (Configuration.DocumentHashes.TryGetValue(fileName, out var hash)) {
          mostRecentHashList[fileName] = HashFile(book);
          if (hash == mostRecentHashList[fileName])
            returnValue[fileName] = new SharedFileChangeInformation(fileName, SharedSetType.Document, "", SharedDocumentStatus.Unchanged, this);
          else
            returnValue[fileName] = new SharedFileChangeInformation(fileName, SharedSetType.Document, "", SharedDocumentStatus.Modified, this);
        } else
          returnValue[fileName] = new SharedFileChangeInformation(fileName, SharedSetType.Document, "", SharedDocumentStatus.Added, this);
      }

      if (Directory.Exists(BaseDocumentDirectory)) {
        foreach (var book in Directory.GetFiles(BaseDocumentDirectory, "*.indd")) {
          var fileName = Path.GetFileName(book);
          if (!returnValue.ContainsKey(fileName))
            returnValue[fileName] = new SharedFileChangeInformation(fileName, SharedSetType.Document, "", SharedDocumentStatus.Removed, this);
        }
      }

      var guidTuples = GetGuidTuples(Job.ScrText);
      foreach (var fileList in ShareableFiles()) {
        foreach (var shareableFile in fileList.Value) {
          Dictionary<string, string> baseFilePaths;
          Dictionary<string, string> remoteFilePaths;
          // Here remoteFilePaths holds the local files: templates from the shared styles folder,
          // specifications from the job folder.
          if (shareableFile == ".Template") {
            remoteFilePaths = new Dictionary<string, string>();
            baseFilePaths = new Dictionary<string, string>();
            if (Job.JobSpecs != null) {
              var template = Job.JobSpecs.GetValue("ppUseSavedStylesheet");
              if (!string.IsNullOrEmpty(template) && template != "None") {
                remoteFilePaths.AddRange(GetTemplateFamilyFiles(StylesAndTemplatesDirectory, template));
                baseFilePaths.AddRange(GetTemplateFamilyFiles(BaseTemplateDirectory, template));
              }
            }
          } else {
            // Before the first sync no base folder exists, so every local specification file reads
            // as Added.
            if (Directory.Exists(BaseSpecificationsDirectory))
              baseFilePaths = Directory.GetFiles(BaseSpecificationsDirectory, shareableFile).ToDictionary(Path.GetFileName, x => x);
            else
              baseFilePaths = new Dictionary<string, string>();
            remoteFilePaths = Directory.GetFiles(LocalSpecificationsDirectory, shareableFile).ToDictionary(Path.GetFileName, x => x);
          }
          foreach (var fileData in remoteFilePaths) {
            if (baseFilePaths.TryGetValue(fileData.Key, out var baseFilePath)) {
              if (CompareTextFiles(baseFilePath, fileData.Value, shareableFile, guidTuples))
                returnValue[fileData.Key] = new SharedFileChangeInformation(fileData.Key, fileList.Key, shareableFile, SharedDocumentStatus.Unchanged, this);
              else
                returnValue[fileData.Key] = new SharedFileChangeInformation(fileData.Key, fileList.Key, shareableFile, SharedDocumentStatus.Modified, this);
            } else
              returnValue[fileData.Key] = new SharedFileChangeInformation(fileData.Key, fileList.Key, shareableFile, SharedDocumentStatus.Added, this);
          }
          // Files found only in base were deleted locally.
          foreach (var fileData in baseFilePaths) {
            if (!returnValue.ContainsKey(fileData.Key)) {
              returnValue[fileData.Key] = new SharedFileChangeInformation(fileData.Key, fileList.Key, shareableFile, SharedDocumentStatus.Removed, this);
            }
          }
        }
      }
      Trace.TraceInformation("Local Changes - " + FriendlyName + @":");
      foreach (var kvp in returnValue) {
        var statusWithOutOfDateHash = @"             ";
        // Only documents hashed above get a hash column (its first 8 characters); other rows are
        // padded to line up.
        if (mostRecentHashList.TryGetValue(kvp.Key, out var hash))
          statusWithOutOfDateHash = "   " + hash.Substring(0, 8) + "  ";
        var filePath = Path.Combine(LocalDocumentDirectory, kvp.Key);
        var localFileRO = File.Exists(filePath) && new FileInfo(filePath).IsReadOnly;
        if (localFileRO) statusWithOutOfDateHash += "RO  ";
        else statusWithOutOfDateHash += "    ";
        Trace.WriteLine(statusWithOutOfDateHash + kvp.Value.Status.ToString().PadLeft(12) + ":  " + kvp.Key);
      }
      return returnValue;
    }

    /// <summary>
    /// Takes characters 2 to 4 of the name as the book id, so "41MAT.indd" gives "MAT", and checks
    /// it against the user's editable books. A user with no permission entry cannot edit.
    /// </summary>
    public bool HasPermissions(string setName)
    {
      var permissions = JobPermissions.Load(this);
      var localDocument = setName.Substring(2, 3);
      return permissions.MyPermissions() != null && permissions.MyPermissions().EditableBooks.IsSelected(Canon.BookIdToNumber(localDocument, true));
    }

    /// <summary>
    /// Documents use per-book permission, and every other set type needs an administrator.
    /// </summary>
    public bool HasPermissions(SharedChangeInformation information)
    {
      var permissions = JobPermissions.Load(this);
      if (information.SetType == SharedSetType.Document)
        return HasPermissions(information.SetName);
      else
        return permissions.IsAdministrator();
    }

    public JobPermissions GetPermissions()
    {
      return JobPermissions.Load(this);
    }

    /// <summary>
    /// Both catalog queries load the catalog of the registered default user.
    /// </summary>
    public List<string> GetUsersWithAccess()
    {
      SharingCatalog catalog = SharingCatalog.Load(Paratext.Data.Users.RegistrationInfo.DefaultUser.Name);
      return catalog.GetUsersWithAccess(this);
    }

    public bool IsArchived()
    {
      SharingCatalog catalog = SharingCatalog.Load(Paratext.Data.Users.RegistrationInfo.DefaultUser.Name);
      return catalog.IsArchived(this);
    }

    /// <summary>
    /// Hashes the original project guid text followed by the job guid, so the result does not use
    /// this machine's new project guid.
    /// </summary>
    public string GetMD5LookupHash()
    {
      return StringUtils.FindHashHex(PAProjectSettings.GetOriginalProjectGuid(ScrText).Id + JobGuid, 32);
    }

    /// <summary>
    /// Keeps only ASCII letters and digits and stops after maxLength of them. "A-b c!9" gives
    /// "Abc9", or "Ab" with maxLength 2.
    /// </summary>
    private static string CleanString(string s, int maxLength)
    {
      StringBuilder sb = new StringBuilder();
      int count = 0;
      foreach (var ch in s.Where(c => "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789".Contains(c))) {
        if (count >= maxLength) break;
        sb.Append(ch);
        count++;
      }
      return sb.ToString();
    }

    /// <summary>
    /// Removes the job from the catalog, then deletes its cloud repository; local files are left in
    /// place.
    /// </summary>
    public void DeleteFromServer()
    {
      var catalog = SharingCatalog.Load(Paratext.Data.Users.RegistrationInfo.DefaultUser.Name);
      catalog.GlobalRemoveJob(this);
      DeleteCloudRepository(this);
    }

    /// <summary>
    /// The catalog entry is found by the original project guid and the job guid, with the friendly
    /// name passed along.
    /// </summary>
    public void ArchiveActivateOnServer(bool archiveValue)
    {
      ErrorUtils.LogParameters("PAE-10338", "archive", archiveValue);
      var catalog = SharingCatalog.Load(Paratext.Data.Users.RegistrationInfo.DefaultUser.Name);
      ErrorUtils.LogParameters("PAE-10338", "catalog", catalog.ToDebugString());
      catalog.GlobalArchiveActivateJob(PAProjectSettings.GetOriginalProjectGuid(ScrText), JobGuid, FriendlyName, archiveValue);
    }

    public override string ToString()
    {
      return RepositoryName;
    }
  }
  #endregion SharedJob


}
