using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml;
using InDesign;
using JetBrains.Annotations;
using NetLoc;
using PtxUtils;
using PtxUtils.Progress;
using Paratext.Data;
using Paratext.Data.ProblemReporter;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
    /// <summary>
    /// The font catalog is kept in a text file that contains the list of collated fonts.
    /// When Publishing Assistant begins to make use of the list, it starts a background
    /// typesetting-application.  Meanwhile, as Publishing Assistant uses the existing list
    /// in the text file, we use the background, Application object to gradually collect
    /// all the fonts that we don't have in our list.
    /// </summary>
    public static class FontCatalog
    {
        private static int currentIndex = 1;
        private static int fontCount;
        private static bool done;
        private static string filename = "";
        private static string md5Sum;
        private static Application application;
        private static Dictionary<string, FontFamilyItem> newCatalog = new Dictionary<string, FontFamilyItem>();
        public static Dictionary<string, FontFamilyItem> CurrentFontCatalog; // the latest complete catalog
        private static List<FontCatalogRegionItem> fullFontCatalog; // all the variation families
        private static BackgroundWorker backgroundWorker;
        private static bool backgroundWorkerIsRunning;
        private static bool justIdling = false;
        public static int waitForIdling = 0;
        public static bool JustIdling
        {
            set
            {
                justIdling = value;
                waitForIdling = 20000; // 20 seconds or so
            }
        }
        #region Init
        public static void Init(string path)
        {
            filename = Path.Combine(path, "FontCatalog7.xml");
            if (File.Exists(filename))
            {
                ErrorUtils.LogParameters("PAE-525", "path", path);
                fullFontCatalog = new List<FontCatalogRegionItem>();
                ErrorUtils.IgnoreErrors("Checking for font catalog - will recreate on error", () => ReadFontCatalog());
            }

            ErrorUtils.LogParameters("PAE-525");
            if (fullFontCatalog == null)
            {
                fullFontCatalog = new List<FontCatalogRegionItem>();
            }

            CurrentFontCatalog = fullFontCatalog.Count == 0
                ? new Dictionary<string, FontFamilyItem>()
                : fullFontCatalog.Last().Value;

            ForkBackgroundWorker();
        }

        private static void ForkBackgroundWorker()
        {
            backgroundWorker = new BackgroundWorker();
            backgroundWorker.DoWork += backgroundWorker_DoWork;
            backgroundWorkerIsRunning = false;
        }

        private static void ReadFontCatalog()
        {
            try
            {
                DataContractSerializer ser = new DataContractSerializer(typeof(List<FontCatalogRegionItem>));

                // Create an XmlReader
                XmlReader reader = XmlReader.Create(filename);

                fullFontCatalog = (List<FontCatalogRegionItem>)ser.ReadObject(reader);
                reader.Close();
            }
            catch (SerializationException ex)
            {
                fullFontCatalog = new List<FontCatalogRegionItem>();
                Trace.TraceError("##{0}", "# Error reading font catalog: " + ex.Message);
            }
        }

        /// <summary>
        /// The catalog of every version as the catalog file holds it (a backup's copy of the file).
        /// </summary>
        public static List<FontCatalogRegionItem> Load(byte[] data)
        {
            using (var reader = XmlReader.Create(new MemoryStream(data)))
                return (List<FontCatalogRegionItem>)new DataContractSerializer(typeof(List<FontCatalogRegionItem>)).ReadObject(reader);
        }

        #region FOR TESTING ONLY
        public static void TestInit()
        {
            fullFontCatalog = new List<FontCatalogRegionItem>();
            backgroundWorkerIsRunning = true;
        }

        #endregion FOR TESTING ONLY
        #endregion // Init

        #region UI code
        private static void backgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // The background thread executes this, just looping constantly until we're done; the
            // CollectNextFont function is called on the main thread because it directly accesses the
            // InDesign Application object.
            try
            {
                while (!done)
                {
                    if (waitForIdling > 0)
                    {
                        int waitTime = waitForIdling;
                        waitForIdling = 0;
                        Thread.Sleep(waitTime);
                    }
                    else
                    {
                        Thread.Sleep(1);
                    }

                    if (waitForIdling == 0 && justIdling && application != null)
                    {
                        ProgressUtils.InvokeOnUIThread(
                            () =>
                            {
                                if (justIdling && application != null)
                                {
                                    CollectNextFont();
                                }
                            });
                    }
                    else
                    {
                        Thread.Sleep(2000);
                    }
                }
            }
            catch (Exception ex)
            {
                ProgressUtils.InvokeLaterOnUIThread(
                    delegate
                    {
                        ErrorReporter.Default.ReportException(ex);
                    });
            }
            finally
            {
                backgroundWorkerIsRunning = false;
            }
        }

        private static void CollectNextFont()
        {
            ProgressUtils.AssertOnMainUiThread();
            try
            {
                if (currentIndex <= fontCount) // still some to do
                {
                    string name = "";
                    string fileName = "";
                    string fontFamily = "";
                    string fullName = "";
                    string fullNameNative = "";
                    string fontStyleName = "";
                    string fontStyleNameNative = "";
                    bool goToNextFont = true;
                    try
                    {
                        if (currentIndex % 100 == 0 && fontCount != application.Fonts.Count)
                        {
                            // Apparently, Adobe caches old fonts indefinitely, so we need to restart if number of fonts change
                            // If we don't restart, then if a user installs a new font, we won't be able to discover it.
                            Restart(application);
                            goToNextFont = false;
                        }
                        else
                        {
                            Font font = application.Fonts[currentIndex] as Font;
                            if (font != null)
                            {
                                name = font.Name;
                                fileName = font.Location;
                                fontFamily = font.FontFamily;
                                fullName = font.FullName;
                                try
                                {
                                    fullNameNative = font.FullNameNative;
                                }
                                catch (COMException e)
                                {
                                    if (e.ErrorCode == 15882)
                                    {
                                        Trace.TraceInformation("### Font \"{0}\" does not have a FullNativeName.", name);
                                    }
                                    else
                                    {
                                        throw;
                                    }
                                }
                                fontStyleName = font.FontStyleName;
                                fontStyleNameNative = font.FontStyleNameNative;

                                FontFamilyItem fontFamilyItem;
                                if (newCatalog.TryGetValue(fontFamily, out fontFamilyItem))
                                {
                                    newCatalog.Remove(fontFamily);
                                    // The fontFamilyItem will be added back in after it
                                    // has been updated with the new font.
                                }
                                else
                                {
                                    // New family.
                                    fontFamilyItem = new FontFamilyItem()
                                    {
                                        FontFamilyName = fontFamily,
                                        FullNameNative = fullNameNative,
                                        FontStyleList = new Dictionary<string, FontStyleItem>()
                                    };
                                }

                                if (Regex.IsMatch(name + fileName + fontFamily + fullName + fullNameNative
                                                  + fontStyleName + fontStyleNameNative, ""))
                                {
                                    // Some fonts (Monotype TypeEmbellishments Pi CJK, Ryumin-Light_Std
                                    // ResistanceCond, Ryumin-Light_Std Subhead Min for Japanese,
                                    // and probably a few others) appear to be corrupt in that they
                                    // return empty strings for several of these properties or are
                                    // non-responsive when a few of their properties are read.
                                    // These fonts are likely to cause an exception when used in a
                                    // typesetting run.
                                    // If we find one of these, we'll ignore it.  It won't be displayed
                                    // to the user.
                                    Trace.TraceInformation("### Font {0} at {1} is probably corrupted.", name, fileName);
                                }
                                else
                                {
                                    // Create an entry in the catalog lists:
                                    FontStyleItem newFontStyle = new FontStyleItem()
                                    {
                                        Name = name,
                                        FileName = fileName,
                                        FontFamily = fontFamily,
                                        FullName = fullName,
                                        FullNameNative = fullNameNative,
                                        FontStyleName = fontStyleName,
                                        FontStyleNameNative = fontStyleNameNative
                                    };

                                    // Add Font Catalog entry to font family.
                                    if (fontFamilyItem.FontStyleList.ContainsKey(fontStyleName))
                                    {
                                        Trace.TraceWarning("Duplicate font style name: {0}", fontStyleName);
                                        Trace.TraceInformation("Original font style: {0}", fontFamilyItem.FontStyleList[fontStyleName]);
                                        Trace.TraceInformation("Duplicate font style: {0}", newFontStyle);
                                    }
                                    else
                                    {
                                        fontFamilyItem.FontStyleList.Add(fontStyleName, newFontStyle);
                                    }

                                    // Add new family to font type catalog.
                                    try
                                    {
                                        newCatalog.Add(fontFamily, fontFamilyItem);
                                    }
                                    catch (ArgumentException ex)
                                    {
                                        ErrorUtils.LogException(ex);
                                        ErrorUtils.LogParameters(
                                            "idFontFamily=", fontFamily, "; fontFamilyItem=", fontFamilyItem);
                                        throw;
                                    }
                                }
                            }
                        }
                    }
                    catch (COMException ex)
                    {
                        ErrorUtils.LogException(ex);
                        Trace.TraceInformation("##{0} FontCatalog collection information: {1}, {2}, {3}, {4}, {5}, {6}, {7}",
                            "#",
                            name, fileName, fontFamily, fullName, fullNameNative, fontStyleName, fontStyleNameNative);
                        Trace.TraceInformation("##{0} FontCatalog collection information: {1}, {2}",
                            "#", fontCount, currentIndex);
                        ErrorUtils.IgnoreErrors("It's \"okay\" if ID is unresponsive.",
                                                () => Trace.TraceInformation(
                                                    "##{0} FontCatalog collection information: {1}",
                                                    "#", application.Fonts.Count));
                        if (ex.ErrorCode == 15875)
                        {
                            Trace.TraceInformation("##{0} Font {1} is not available.",
                                "#", ((Font)application.Fonts[currentIndex]).Name);
                        }
                        else if (ex.ErrorCode == -2147467259 &&
                            ex.ToString().Contains("get_Location"))
                        {
                            Trace.TraceInformation("##{0} Font {1} has a bad location.",
                                "#", ((Font)application.Fonts[currentIndex]).Name);
                        }
                        else if (ex.ErrorCode == 30475)
                        {
                            if (currentIndex > application.Fonts.Count)
                            {
                                Restart(application);
                                goToNextFont = false;
                            }
                            else
                            {
                                throw;
                            }
                        }
                        else
                        {
                            throw;
                        }
                    }
                    if (Math.Abs(currentIndex - fontCount) < 5)
                    {
                        ErrorUtils.LogParameters("PAE-525",
                            "currentIndex", currentIndex,
                            "FontCount", fontCount,
                            "done", done,
                            "versionKey", VersionKey(application));
                    }
                    if (goToNextFont)
                    {
                        currentIndex++;
                    }
                }
                else
                {
                    string key = VersionKey(application);
                    // At this time we know identifier and md5Sum (this is the key into the catalog).
                    done = true;
                    FontCatalogRegionItem oldCatalog =
                        fullFontCatalog.FirstOrDefault(x => x.Key == key);
                    if (oldCatalog == null)
                    {
                        ErrorUtils.LogParameters("PAE-525", "old Catalog is null");
                    }
                    else
                    {
                        ErrorUtils.LogParameters("PAE-525", "Key", oldCatalog.Key,
                            "MD5", oldCatalog.MD5, "Value.Count", oldCatalog.Value.Count);
                    }
                    if (oldCatalog == null)
                    {
                        fullFontCatalog.Add(new FontCatalogRegionItem()
                        {
                            Key = key,
                            MD5 = md5Sum,
                            Value = newCatalog
                        }
                        );
                    }
                    else
                    {
                        oldCatalog.MD5 = md5Sum;
                        oldCatalog.Value = newCatalog;
                    }

                    oldCatalog = fullFontCatalog.FirstOrDefault(x => x.Key == key);
                    if (oldCatalog == null)
                    {
                        ErrorUtils.LogParameters("PAE-525", "old Catalog is null");
                    }
                    else
                    {
                        ErrorUtils.LogParameters("PAE-525", "Key", oldCatalog.Key,
                            "MD5", oldCatalog.MD5, "Value.Count", oldCatalog.Value.Count);
                    }
                    WriteFontCatalog();
                    oldCatalog = fullFontCatalog.FirstOrDefault(x => x.Key == key);
                    if (oldCatalog == null)
                    {
                        ErrorUtils.LogParameters("PAE-525", "old Catalog is null");
                    }
                    else
                    {
                        ErrorUtils.LogParameters("PAE-525", "Key", oldCatalog.Key,
                            "MD5", oldCatalog.MD5, "Value.Count", oldCatalog.Value.Count);
                    }
                    ErrorUtils.LogParameters("PAE-525", "currentIndex", currentIndex,
                        "FontCount", fontCount,
                        "done", done,
                        "versionKey", VersionKey(application));
                }
            }
            catch (COMException e)
            {
                ErrorUtils.LogException(e);
                if (!PAUtilities.ObjectDisconnectedOrNoRPCServer(e))
                {
                    throw;
                }
                // But maybe it's due to the application having been
                // closed by the user, so we can write off this request
                // and not even record an exception.
                application = null;
            }
            catch (TargetException)
            {
                // This happens when ID is closed rudely; assume a loss of
                // access to the Application object.
                application = null;
            }
            catch (InvalidCastException)
            {
                // this happens when the application is closed on the PA side.
                application = null;
            }
        }

        private static void WriteFontCatalog()
        {
            DataContractSerializer ser = new DataContractSerializer(typeof(List<FontCatalogRegionItem>));

            // Create an XmlWriter
            XmlWriter writer = XmlWriter.Create(filename, new XmlWriterSettings { Indent = true });
            ser.WriteObject(writer, fullFontCatalog);
            writer.Close();
        }
        #endregion UI code

        #region methods private to FontCatalog

        /// <summary>
        /// Returns the key that identifies the version and feature set of the given
        /// InDesign application in the font catalog.
        /// </summary>
        /// <param name="idApplication"></param>
        /// <returns>Version key based on Version property
        /// (e.g., "4.0", "7.5", "8.0-J")</returns>
        private static string VersionKey(Application idApplication)
        {
            if (idApplication == null)
            {
                return "";
            }
            string version = idApplication.Version; // available in CS2
            if (version.StartsWith("7.5", StringComparison.Ordinal)) // we don't know which one this is!
            {
                version = "7.5";
            }
            else
            {
                int firstDotPos = version.IndexOf(".", StringComparison.Ordinal);
                version = version.Substring(0, firstDotPos) + ".0";
            }
            switch (idApplication.FeatureSet)
            {
                case idFeatureSetOptions.idJapanese:
                    version += "-J";
                    break;
                case idFeatureSetOptions.idRightToLeft:
                    version += "-ME";
                    break;
            }
            return version;
        }

        /// <summary>
        /// Enumerate all the files that a list of installed fonts is recorded across,
        /// for the given version of InDesign.
        /// </summary>
        /// <param name="version"></param>
        /// <returns></returns>
        private static List<string> FileListNames(string version)
        {
            string localPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
            string programFilesPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles);
            bool is64Bit = Platform.ApplicationArchitecture == 64;
            string programFilesX86Path = is64Bit ?
                Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) : programFilesPath;
            List<string> files= new List<string>();
            ErrorUtils.LogParameters("PAE-525", "version", version);
            switch (version)
            {
                case "4.0":
                case "4.0-J":
                case "4.0-ME":
                    files = FileListNames(localPath, @"Adobe\TypeSpt"); // as of CS2, no subfolders.
                    files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CS2\Required\fonts"));
                    break;

                case "5.0":
                case "5.0-ME":
                case "5.0-J":
                case "5.0-KR":
                    files = FileListNames(localPath, @"Adobe\TypeSupport");
                    files.AddRange(FileListNames(localPath, @"Adobe\TypeSupport\CMAPS"));
                    files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CS3\Required\fonts"));
                    break;

                case "6.0":
                case "6.0-J":
                case "6.0-ME":
                    files = FileListNames(localPath, @"Adobe\TypeSupport");
                    files.AddRange(FileListNames(localPath, @"Adobe\TypeSupport\CMAPS"));
                    files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CS4\Required\fonts"));
                    break;

                case "7.0":
                case "7.0-J":
                case "7.0-ME":
                    files.AddRange(FileListNames(localPath, @"Adobe\TypeSupport\CMAPS"));
                    files.AddRange(FileListNames(localPath, @"Adobe\TypeSupport\CS5"));
                    files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CS5\Required\fonts"));
                    break;

                case "7.5":
                case "7.5-J":
                case "7.5-ME":
                    files.AddRange(FileListNames(localPath, @"Adobe\TypeSupport\CS5"));
                    files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CS5.5\Required"));
                    break;

                case "8.0":
                case "8.0-J":
                case "8.0-ME":
                    files = FileListNames(localPath, @"Adobe\TypeSupport\CS6");
                    files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CS6\Required\fonts"));
                    break;

                case "9.0":
                case "9.0-J":
                case "9.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    if (is64Bit)
                    {
                        files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign CC (64 bit)\Required\Fonts"));
                    }
                    else
                    {
                        files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CC\Required\Fonts"));
                    }
                    break;

                case "10.0":
                case "10.0-J":
                case "10.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    if (is64Bit)
                    {
                        files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign CC 2014\Required\Fonts"));
                    }
                    else
                    {
                        files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CC 2014 (32-bit)\Required\Fonts"));
                    }
                    break;

                case "11.0":
                case "11.0-J":
                case "11.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    if (is64Bit)
                    {
                        files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign CC 2015\Resources\Required\Fonts"));
                    }
                    else
                    {
                        files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CC 2015 (32-bit)\Resources\Required\Fonts"));
                    }
                    break;

                case "12.0":
                case "12.0-J":
                case "12.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    if (is64Bit)
                    {
                        files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign CC 2017\Resources\Required\Fonts"));
                    }
                    else
                    {
                        files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CC 2017 (32-bit)\Resources\Required\Fonts"));
                    }
                    break;

                case "13.0":
                case "13.0-J":
                case "13.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    if (is64Bit)
                    {
                        files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign CC 2018\Resources\Required\Fonts"));
                    }
                    else
                    {
                        files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CC 2018 (32-bit)\Resources\Required\Fonts"));
                    }
                    break;

                case "14.0":
                case "14.0-J":
                case "14.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    if (is64Bit)
                    {
                        files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign CC 2019\Resources\Required\Fonts"));
                    }
                    else
                    {
                        files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign CC 2019 (32-bit)\Resources\Required\Fonts"));
                    }
                    break;

                case "15.0":
                case "15.0-J":
                case "15.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    if (is64Bit)
                    {
                        files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2020\Resources\Required\Fonts"));
                    }
                    else
                    {
                        files.AddRange(FileListNames(programFilesX86Path, @"Adobe\Adobe InDesign 2020 (32-bit)\Resources\Required\Fonts"));
                    }
                    break;

                case "16.0":
                case "16.0-J":
                case "16.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2021\Resources\Required\Fonts"));
                    break;

                case "17.0":
                case "17.0-J":
                case "17.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2022\Resources\Required\Fonts"));
                    break;

                case "18.0":
                case "18.0-J":
                case "18.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2023\Resources\Required\Fonts"));
                    break;

                case "19.0":
                case "19.0-J":
                case "19.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2024\Resources\Required\Fonts"));
                    break;

                case "20.0":
                case "20.0-J":
                case "20.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2025\Resources\Required\Fonts"));
                    files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2025 (Prerelease)\Resources\Required\Fonts"));
                    break;

                case "21.0":
                case "21.0-J":
                case "21.0-ME":
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2026\Resources\Required\Fonts"));
                    files.AddRange(FileListNames(programFilesPath, @"Adobe\Adobe InDesign 2026 (Prerelease)\Resources\Required\Fonts"));
                    break;

                default:
                    files = FileListNames(localPath, @"Adobe\InDesign\Version " + version);
                    ErrorUtils.LogParameters(version);
                    if (ErrorUtils.IsFirstTime())
                    {
                        Trace.Fail("Unrecognized ID version");
                    }
                    break;
            }
            foreach (string path in files)
            {
                Trace.TraceInformation("Font file name = " + path + " (" + File.GetLastWriteTime(path).ToString("u") + ")");
            }
            return files;
        }

        /// <summary>
        /// Collects a list of file names from the given folder (based on the combining of
        /// baseFolder and subFolder)
        /// </summary>
        /// <param name="baseFolder">Path to Folder where to find files</param>
        /// <param name="subFolder">Path to Folder where to find more files</param>
        /// <returns></returns>
        private static List<string> FileListNames(string baseFolder, string subFolder)
        {
            string path = Path.Combine(baseFolder, subFolder);

            if (!Directory.Exists(path))
            {
                return new List<string>();
            }

            IEnumerable<string> pathStrings = Directory.GetFiles(path, "adobefnt*.lst", SearchOption.AllDirectories);

            return pathStrings.ToList();
        }

        /// <summary>
        /// Harness to the big Application object that launches a repeated background-sweep of ID font catalog.
        /// </summary>
        /// <param name="idApplication"></param>
        public static void Start(Application idApplication)
        {
            ProgressUtils.AssertOnMainUiThread();
            md5Sum = GetFontsMD5(VersionKey(idApplication));
            application = idApplication;
            ErrorUtils.LogParameters("PAE-525",
                "fullFontCatalog.Count", fullFontCatalog.Count);
            // Is the catalog already fully up to date? If so, we don't need to do anything, and can just return.
            FontCatalogRegionItem oldCatalog =
                fullFontCatalog.FirstOrDefault(x => x.Key == VersionKey(application));

            if (oldCatalog != null && oldCatalog.MD5 == md5Sum)
            {
                ErrorUtils.LogParameters("PAE-525", "oldCatalog.Value.Count", oldCatalog.Value.Count);
                done = true;
                CurrentFontCatalog = oldCatalog.Value;
                return;
            }

            currentIndex = 1; // Indesign starts indexes at 1
            fontCount = application.Fonts.Count;
            newCatalog = new Dictionary<string, FontFamilyItem>();

            if (!backgroundWorkerIsRunning)
            {
                done = false;
                if (backgroundWorker.IsBusy)
                {
                    ForkBackgroundWorker();
                }
                backgroundWorker.RunWorkerAsync();
                backgroundWorkerIsRunning = true;
            }

            ErrorUtils.LogParameters("PAE-525",
                "currentIndex", currentIndex,
                "FontCount", fontCount,
                "done", done,
                "versionKey", VersionKey(idApplication));
        }

        /// <summary>
        /// Identifier for this collection of fonts
        /// </summary>
        private static string GetFontsMD5(string versionKey)
        {
            string allFiles = "";
            foreach (string file in FileListNames(versionKey))
            {
                allFiles += (File.ReadAllText(file));
            }
            string md5 = allFiles.FindHashHex();
            ErrorUtils.LogParameters("PAE-525", "versionKey", versionKey, "GetFontsMD5", md5);
            return md5;
        }

        /// <summary>
        /// Gets the complete font catalog for the specified version of Indesign.
        /// </summary>
        /// <param name="version"></param>
        /// <param name="isValid">Indicates whether the font catalog is up to date</param>
        /// <param name="isInstalled">Indicates whether font list files were found for
        /// this version of InDesign.</param>
        /// <returns></returns>
        public static Dictionary<string, FontFamilyItem> GetFontCatalog(string version,
            out bool isValid, out bool isInstalled)
        {
            ProgressUtils.AssertOnMainUiThread();
            ErrorUtils.LogParameters("PAE-525", "version", version);
            md5Sum = GetFontsMD5(version);
            isInstalled = md5Sum != "".FindHashHex();
            FontCatalogRegionItem oldCatalog =
                fullFontCatalog.FirstOrDefault(x => x.Key == version);
            if (oldCatalog == null)
            {
                ErrorUtils.LogParameters("PAE-525", "old Catalog is null");
            }
            else
            {
                ErrorUtils.LogParameters("PAE-525", "Key", oldCatalog.Key,
                    "MD5", oldCatalog.MD5, "Value.Count", oldCatalog.Value.Count);
            }
            if (oldCatalog != null)
            {
                isValid = oldCatalog.MD5 == md5Sum;
                return oldCatalog.Value;
            }
            isValid = false;
            return new Dictionary<string, FontFamilyItem>();
        }

        public static Dictionary<string, FontFamilyItem> GetLargestFontCatalog()
        {
            return GetLargestFontCatalog(fullFontCatalog);
        }

        /// <summary>
        /// Gets the complete font catalog for Indesign, but ignores the md5 and
        /// returns the largest catalog, even if is not completely current.
        /// </summary>
        /// <returns></returns>
        public static Dictionary<string, FontFamilyItem> GetLargestFontCatalog(List<FontCatalogRegionItem> fullCatalog)
        {
            Dictionary<string, FontFamilyItem> returnValue = new Dictionary<string, FontFamilyItem>();
            foreach (var catalog in fullCatalog)
            {
                if (catalog.Value.Count > returnValue.Count)
                {
                    returnValue = catalog.Value;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the complete font catalog for the version of the given
        /// Indesign application.
        /// </summary>
        public static Dictionary<string, FontFamilyItem> GetFontCatalog(Application idApplication, out bool isValid)
        {
            Trace.Assert(ProgressUtils.OnMainUiThread);
            Trace.TraceInformation("!!! FontCatalog 602 idApplication is {0}null",
                idApplication == null ? "" : "not ");
            bool isInstalled;
            return GetFontCatalog(VersionKey(idApplication), out isValid, out isInstalled);
        }

        /// <summary>
        /// Updates the font catalog and returns the complete font catalog for the
        /// specified version of Indesign.
        /// </summary>
        /// <param name="progressSetMax">Delegate for setting the length of a progress bar (number of steps)</param>
        /// <param name="setValue">Delegate for setting the next value of the progress bar (current step)</param>
        public static Dictionary<string, FontFamilyItem> GetFontCatalog(Application idApplication, out bool isValid,
            Action<int, string> progressSetMax, Func<int, bool> setValue)
        {
            ProgressUtils.AssertOnMainUiThread();
            Trace.TraceInformation("!!! FontCatalog 624 idApplication is {0}null",
                idApplication == null ? "" : "not ");
            Dictionary<string, FontFamilyItem> returnValue = GetFontCatalog(idApplication, out isValid);
            if (isValid)
            {
                return returnValue;
            }
            if (done) //force the catalog to start over
            {
                Restart(idApplication);
            }
            ErrorUtils.LogParameters("PAE-525",
                "currentIndex", currentIndex,
                "fontCount", fontCount, "done", done,
                "versionKey", VersionKey(application));
            int loopCount = 0;
            // Start progress display.
            progressSetMax(fontCount, Localizer.Str("Collecting InDesign fonts"));

            Trace.Assert(application == idApplication || application == null);
            while (!done && application != null)
            {
                if (!setValue(currentIndex))
                {
                    return new Dictionary<string, FontFamilyItem>();
                }
                JustIdling = false;
                CollectNextFont();
                loopCount++;
            }
            ErrorUtils.LogParameters("PAE-525", "loopCount", loopCount);
            returnValue = GetFontCatalog(idApplication, out isValid);
            return returnValue;
        }

        /// <summary>
        /// Starts collecting font information from the beginning.
        /// Used if errors are seen in the middle of a background font collection.
        /// </summary>
        private static void Restart(Application idApplication)
        {
            ErrorUtils.LogParameters("PAE-525",
                "currentIndex", currentIndex,
                "FontCount", fontCount,
                "done", done,
                "versionKey", VersionKey(idApplication));
            currentIndex = 1; // Indesign starts indexes at 1
            fontCount = application.Fonts.Count;
            newCatalog = new Dictionary<string, FontFamilyItem>();
            done = false;
        }

        #endregion Interface methods

    }

    #region Class FontFamilyCatalogItem
    public class FontFamilyItem
    {
        public string FontFamilyName;
        public string FullNameNative;
        public Dictionary<string, FontStyleItem> FontStyleList;
        public override string ToString()
        {
            return FontFamilyName;
        }
    }
    #endregion // Class FontFamilyCatalogItem

#if false // repeat: 011 FontStyleItem.cs holds the newer, fuller FontStyleItem
    #region Class FontStyleItem
    /// <summary>
    /// Describes a unique combination of font name, file name, and style name
    /// for a particular family.
    /// These are equivalent attributes of the InDesign Font.
    /// </summary>
    public class FontStyleItem
    {
        [UsedImplicitly]
        public string Name;
        public string FileName;
        [UsedImplicitly]
        public string FontFamily;
        [UsedImplicitly]
        public string FullName;
        [UsedImplicitly]
        public string FullNameNative;
        /// <summary>
        /// Font weightNames and italics/upright are all in different fields.
        /// For example: "Medium Italic"
        /// </summary>
        public string FontStyleName;
        public string FontStyleNameNative;
        public override string ToString()
        {
            return "Name: " + Name + "; FileName: " + FileName +
                "; Family: " + FontFamily +
                "; FullName: " + FullName + ": FullNameNative: " + FullNameNative +
                "; StyleName: " + FontStyleName +
                "; StyleNameNative: " + FontStyleNameNative;
        }
    }
    #endregion // Class FontStyleItem
#endif

    #region Class FontCatalogRegionItem
    public class FontCatalogRegionItem
    {
        public string Key; // identifier Indesign version
        public string MD5; // hash id of the font catalog
        public Dictionary<string, FontFamilyItem> Value; // font catalog
    }
    #endregion // Class FontCatalogRegionItem
}
