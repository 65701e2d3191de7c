#nullable enable
using System;
using System.Collections.Generic;
using System.Linq;
using PtxUtils;
using PublishingAssistant.PAForms;
using PublishingAssistant.Interfaces;
using PublishingAssistant.Utilities;

namespace PublishingAssistant;

public class BreakingChanges
{
    /// <summary>
    /// The full set of keys for which there is a property.  This is important so that when
    /// we save settings the different properties are consecutive and there are the right number.
    /// </summary>
    public static readonly IEnumerable<BreakingChangesEnum> Keys = Enum.GetValues(typeof(BreakingChangesEnum)).Cast<BreakingChangesEnum>();

    /// <summary>
    /// These are breaking changes that are under development and are not intended to ever be used in released code.
    /// </summary>
    private static Dictionary<BreakingChangesEnum, bool>? underDevelopment;

    /// <summary>
    /// These are breaking changes that are implemented and are always used in released code.  However, for jobs currently
    /// being rendered in our test facility we are continuing to set these to false to avoid needing to check consistency
    /// after rendering in the new ways.
    /// </summary>
    private static Dictionary<BreakingChangesEnum, bool>? constantInTestingJobs;

    /// <summary>
    /// These are breaking changes that are under development and are not intended to ever be used in released code.
    /// </summary>
    public static Dictionary<BreakingChangesEnum, bool> UnderDevelopment => underDevelopment ??= new Dictionary<BreakingChangesEnum, bool> { { BreakingChangesEnum.RubyWorkAround, false } };

    /// <summary>
    /// These are breaking changes that are implemented and are always used in released code.  However, for jobs currently
    /// being rendered in our test facility we are continuing to set these to false to avoid needing to check consistency
    /// after rendering in the new ways.
    /// </summary>
    public static Dictionary<BreakingChangesEnum, bool> ConstantInTestingJobs => constantInTestingJobs ??= new Dictionary<BreakingChangesEnum, bool>
    {
        { BreakingChangesEnum.OverrideCallers, true },
        { BreakingChangesEnum.CallerFontFamily, true },
        { BreakingChangesEnum.CallerFontFamily2, true },
        { BreakingChangesEnum.FirstPageHeaders, true },
    };

    /// <summary>
    /// Set up the given dictionary of values to use the given value for any missing breaking change values.
    /// This is to be used when there are previous jobs that are in the pipeline that are in
    /// progress and should continue rendering with the old values rather than breaking existing
    /// published books.  For new jobs the breaking change dialog will be used to set the values.
    /// </summary>
    /// <param name="vrs"></param>
    public static void SetMissingValues(Dictionary<string, string> vrs, bool value)
    {
        foreach (var key in Keys)
        {
            var propName = "ppNew" + key;
            if (!vrs.ContainsKey(propName) || string.IsNullOrEmpty(vrs[propName]))
            {
                vrs[propName] = value ? "Yes" : "No";
            }
        }
    }

    /// <summary>
    /// Set up the given settings file to use the given value for any missing breaking change values.
    /// This is to be used when there are previous jobs that are in the pipeline that are in
    /// progress and should continue rendering with the old values rather than breaking existing
    /// published books.  For new jobs the breaking change dialog will be used to set the values.
    /// </summary>
    public static void SetMissingValues(IniFile iniFile, bool value)
    {
        var key = GetSectionName(iniFile);
        foreach (var bkKey in Keys)
        {
            var propName = "ppNew" + bkKey;
            if (string.IsNullOrEmpty(iniFile.Read(key, propName, "")))
            {
                iniFile.Write(key, propName, value ? "Yes" : "No");
            }
        }
    }

    public static bool GetValue(Dictionary<string, string> vrs, BreakingChangesEnum key)
    {
        return ( vrs["ppNew" + key] ?? "no" ).StartsWith("y", StringComparison.InvariantCultureIgnoreCase);
    }

    private static bool GetValue(IniLines iniFile, BreakingChangesEnum key)
    {
        var value = iniFile.Read(GetSectionName(iniFile), "ppNew" + key, "No");
        return value.StartsWith("Y", StringComparison.InvariantCultureIgnoreCase);
    }


    private readonly Dictionary<BreakingChangesEnum, bool> values = new Dictionary<BreakingChangesEnum, bool>();

    public BreakingChanges()
    {
    }

    public BreakingChanges(Dictionary<string, string> vrs)
    {
        foreach (var key in Keys)
        {
            values[key] = GetValue(vrs, key);
        }
    }

    public BreakingChanges(IDocPreferences docPreferences)
    {

        foreach (var key in Keys)
        {
            values[key] = docPreferences.BreakingChangeValue(key);
        }
    }

    /// <summary>
    /// This constructor is for testing purposes.
    /// </summary>
    /// <param name="values"></param>
    public BreakingChanges(Dictionary<BreakingChangesEnum, bool> values)
    {
        if (!UI.TestMode)
            "This is just for testing purposes.".FirstTimeTraceFail();
        foreach (var key in Keys)
        {
            if (values.TryGetValue(key, out var newValue))
            {
                this.values[key] = newValue;
            }
            else
            {
                this.values[key] = true;    // default to enabling new breaking changes
            }
        }
    }

    public bool this[BreakingChangesEnum key]
    {
        get => values[key];
        set => values[key] = value;
    }

    public void AddValues(Dictionary<string, string> vrs)
    {
        foreach (var key in Keys)
        {
            vrs["ppNew" + key] = this.values[key] ? "Yes" : "No";
        }
    }

    public void SetValues()
    {
        foreach (var key in Keys)
        {
            this.values[key] = true;
        }
    }

    public static void SetValue(Dictionary<string, string> vrs, BreakingChangesEnum key, bool value)
    {
        vrs["ppNew" + key] = value ? "Yes" : "No";
    }

    public static void SetValue(IniFile iniFile, BreakingChangesEnum key, bool value)
    {
        iniFile.Write(GetSectionName(iniFile), "ppNew" + key, value ? "Yes" : "No");
    }

    /// <summary>
    /// There should be either a section called Settings or a section called TypesettingSpecs for
    /// the section containing the breaking change properties.
    /// </summary>
    /// <param name="iniFile"></param>
    /// <returns></returns>
    private static string GetSectionName(IniLines iniFile)
    {
        if (iniFile.GetSections().Contains("Settings"))
        {
            if (iniFile.GetSections().Contains("TypesettingSpecs"))
                throw new ArgumentException("There should not be both Settings and TypesettingSpecs.");
            return "Settings";
        }
        if (iniFile.GetSections().Contains("TypesettingSpecs"))
        {
            return "TypesettingSpecs";
        }
        throw new ArgumentException("There should be either Settings or TypesettingSpecs.");
    }

    public void ResetValues()
    {
        foreach (var key in Keys)
        {
            values[key] = false;
        }
    }

    public void LoadValues(Dictionary<string, string> vrs)
    {
        foreach (var key in Keys)
        {
            values[key] = GetValue(vrs, key);
        }
    }

    public void LoadValues(IniFile iniFile)
    {
        foreach (var key in Keys)
        {
            values[key] = GetValue(iniFile, key);
        }
    }
}

public static class ChangesTables
{
    private static readonly Dictionary<string, ChangesTable> tables = new Dictionary<string, ChangesTable>();

    private static string MapText(string text, string changesFile, string importPath, string changesPath, string itemName)
    {
        var filePath = System.IO.Path.Combine(changesPath, changesFile + ".txt");
        if (!System.IO.File.Exists(filePath))
        {
            return text;
        }
        System.IO.File.WriteAllText(System.IO.Path.Combine(importPath, itemName + "." + changesFile + ".Input.txt"), text, System.Text.Encoding.UTF8);

        // find the text mapping table in the changes directory, create it locally if necessary
        if (!tables.ContainsKey(filePath))
        {
            var table = new ChangesTable(filePath);
            tables.Add(filePath, table);
        }
        // Update the content by processing it with these changes.
        var result = tables[filePath].MapText(text);
        System.IO.File.WriteAllText(System.IO.Path.Combine(importPath, itemName + "." + changesFile + ".Output.txt"), result, System.Text.Encoding.UTF8);
        return result;
    }

    public static string MapText(string text, string changesFile, Dictionary<string, string> vrs, string itemName)
    {
        return MapText(text, changesFile, System.IO.Path.Combine(vrs["ppJobFolder"], "Import"), vrs["ppJobFolder"], itemName);
    }

    public static string MapText(string text, string changesFile, Job job, string itemName)
    {
        return MapText(text, changesFile, job.ImportDirectory, job.ChangesDirectory, itemName);
    }
}

public class ApplicationSettings
{
    public bool AdjustAfterAddBooks;
    public bool ValidateAfterShrinkExpand;
    public bool ValidateHeadersWithPage;
    public bool AutoColumnBalance;
    public bool PreferShrinkFirst;
    public bool AutoAdjustImages;
    public bool AttemptOpenCorrectIDVersion; // from 008's ApplicationSettings (IDUtilities and the VB read it)
    public string InterfaceLanguageId;
    public string OptionalIllustrationsFolder = "";
    public bool ShowSILGraphiteComposer;
    public bool UseOptionalIllustrationsFolder;
    public bool UpdateHeaderOnValidate;
    public bool UpdateGutterRuleOnValidate;
    public bool AutomaticUpdates;
    public bool ShowHelpTexts;
    public bool EnableToolbarShortcuts;
    public string ProxyHost = "";
    public int ProxyPort = 80;
    public string ProxyUsername = "";
    public string ProxyPassword = "";
    public string TextEditorPath;
    private bool forgetSettings;
    private readonly IniFile applicationIniFile;

    public ApplicationSettings()
    {
        var fileName = System.IO.Path.Combine(PathUtilities.WritableDataDirectory, "PublishingAssistant.ini");
        applicationIniFile = new IniFile(fileName);
        try
        {
            applicationIniFile.Load();
        }
        catch (System.IO.FileNotFoundException)
        {
            var message = $"{fileName} is missing. Would you like PA to create a file with default settings?";
            var messageLoc = string.Format("{0} is missing. Would you like PA to create a file with default settings?".LocCurrent(), fileName);
            if (UI.TestableMessageBox(message, messageLoc, null, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
            {
                ReadAllSettings();
                WriteAllSettings();
            }
            else
            {
                throw new QuietPACancel("Publishing Assistant needs a settings file and will exit.", "Publishing Assistant needs a settings file and will exit.".LocCurrent());
            }
        }
        if (UI.TestMode)    // tests such as ApplicationSettingsTests must be able to set environment.
            ResetSettings();
        else
            ReadAllSettings();
        if (string.IsNullOrEmpty(TextEditorPath))
            TextEditorPath = DefaultTextEditorPath();
    }

    /// <summary>
    /// Either return the title of the program associated with .txt files or the Notepad program if there isn't one.
    /// </summary>
    /// <returns></returns>
    public static string DefaultTextEditorPath()
    {
        string extension = ".txt";
        var fileExtInfo = Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\\" + extension, "", null) as string;
        if (!string.IsNullOrEmpty(fileExtInfo))
        {
            var fileCommand = Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\\" + fileExtInfo + "\\shell\\open\\command", "", null) as string;
            if (!string.IsNullOrEmpty(fileCommand))
                if (fileCommand.StartsWith("\"", StringComparison.Ordinal))
                    return fileCommand.Split(new[] { '\"' })[1];
                else
                    return fileCommand.Split(new[] { ' ' })[0];
        }
        return "C:\\Windows\\System32\\Notepad.exe";
    }

    /// <summary>
    /// Restore the position, size, and state of a form.  Also, keep track of the form position,
    /// and save it to the settings file when the form is closed, just in case the application
    /// terminates in an unexpected way and does not properly save the settings at application end.
    /// </summary>
    /// <param name="form"></param>
    public void SetFormPosition(System.Windows.Forms.Form form, bool onlyTopLeft)
    {
        int left, top, width, height;
        var settingsSplit = GetSetting("Current", form.Name, "0/0/80/407").Split(new[] { '/' });
        if (settingsSplit.Length >= 4)
        {
            left = Convert.ToInt32(settingsSplit[0]);
            top = Convert.ToInt32(settingsSplit[1]);
            width = Convert.ToInt32(settingsSplit[2]);
            height = Convert.ToInt32(settingsSplit[3]);
        }
        else
        {
            left = 0;
            top = 0;
            width = 80;
            height = 407;
        }
        if (!onlyTopLeft)
        {
            if ((width <= 0) || (height <= 0))
            {
                left = 0;
                top = 0;
                width = 80;
                height = 407;
            }
        }
        if (onlyTopLeft)
            form.SetBounds(left, top, 0, 0, System.Windows.Forms.BoundsSpecified.Location);
        else
            form.SetBounds(left, top, width, height);
        if (!(form is PublishingAssistantForm))
            PtxUtils.UI.DialogState.RestoreForm(form, form.Bounds, System.Windows.Forms.FormWindowState.Normal);
        form.FormClosed += (sender, args) => DebugUtilities.CatchEventExceptions(() => SaveFormPosition(form));
    }

    public void SaveFormPosition(System.Windows.Forms.Form form)
    {
        SaveSetting("Current", form.Name,
            form.Left + "/" + form.Top + "/" + form.Width + "/" + form.Height);
    }

    public string GetSetting(string section, string entry, string defaultValue)
    {
       return applicationIniFile.Read(section, entry, defaultValue);
    }

    public void SaveSetting(string section, string entry, string value)
    {
        applicationIniFile.Write(section, entry, value);
        applicationIniFile.Save();
    }

    private void ReadAllSettings()
    {
        AdjustAfterAddBooks = GetSetting("Current", "AdjustAfterAddBooks", "1") == "1";
        ValidateAfterShrinkExpand = GetSetting("Current", "ValidateAfterShrinkExpand", "1") == "1";
        ValidateHeadersWithPage = GetSetting("Current", "ValidateHeadersWithPage", "1") == "1";
        AutoColumnBalance = GetSetting("Current", "AutoColumnBalance", "1") == "1";
        PreferShrinkFirst = GetSetting("Current", "PreferShrinkFirst", "1") == "1";
        AutoAdjustImages = GetSetting("Current", "AutoAdjustImages", "1") == "1";
        AttemptOpenCorrectIDVersion = GetSetting("Current", "AttemptOpenCorrectIDVersion", "1") == "1";
        InterfaceLanguageId = GetSetting("Current", "InterfaceLanguageId", "en");
        ShowSILGraphiteComposer = GetSetting("Current", "ShowSILGraphiteComposer", "1") == "1";
        UseOptionalIllustrationsFolder = GetSetting("Current", "UseOptionalIllustrationsFolder", "0") == "1";
        OptionalIllustrationsFolder = GetSetting("Current", "OptionalIllustrationsFolder", "");
        UpdateHeaderOnValidate = GetSetting("Current", "UpdateHeaderOnValidate", "0") == "1";
        UpdateGutterRuleOnValidate = GetSetting("Current", "UpdateGutterRuleOnValidate", "0") == "1";
        AutomaticUpdates = GetSetting("Current", "AutomaticUpdates", "1") == "1";
        ShowHelpTexts = GetSetting("Current", "ShowHelpTexts", "1") == "1";
        EnableToolbarShortcuts = GetSetting("Current", "EnableToolbarShortcuts", "0") == "1";
        ProxyHost = GetSetting("Current", "ProxyHost", "");
        ProxyPort = ParseUtilities.ParseInteger(GetSetting("Current", "ProxyPort", "80"));
        ProxyUsername = GetSetting("Current", "ProxyUsername", "");
        ProxyPassword = GetSetting("Current", "ProxyPassword", "");
        TextEditorPath = GetSetting("Current", "TextEditorPath", "");
    }

    /// <summary>
    /// Reset the settings to the defaults built into this class.  It is best to keep them in code both so
    /// the defaults can be changed without requiring the user reset the settings and also because it is
    /// handy during development and can be invoked from the debugger.
    /// </summary>
    public void ResetSettings()
    {
        AdjustAfterAddBooks = true;
        ValidateAfterShrinkExpand = true;
        ValidateHeadersWithPage = true;
        AutoColumnBalance = true;
        PreferShrinkFirst = true;
        AutoAdjustImages = true;
        AttemptOpenCorrectIDVersion = true;
        InterfaceLanguageId = "en";
        ShowSILGraphiteComposer = true;
        UseOptionalIllustrationsFolder = false;
        OptionalIllustrationsFolder = "";
        UpdateHeaderOnValidate = false;
        UpdateGutterRuleOnValidate = false;
        AutomaticUpdates = true;
        ShowHelpTexts = true;
        EnableToolbarShortcuts = false;
        TextEditorPath = "";
        SaveSetting("Current", "LastParatextProject", "");
        SaveSetting("Current", "LastParatextProjectGuid", "");
        SaveSetting("Current", "LastTypesettingJob", "");
    }

    public void WriteAllSettings()
    {
        SaveSetting("Current", "AdjustAfterAddBooks", AdjustAfterAddBooks ? "1" : "0");
        SaveSetting("Current", "ValidateAfterShrinkExpand", ValidateAfterShrinkExpand ? "1" : "0");
        SaveSetting("Current", "ValidateHeadersWithPage", ValidateHeadersWithPage ? "1" : "0");
        SaveSetting("Current", "AutoColumnBalance", AutoColumnBalance ? "1" : "0");
        SaveSetting("Current", "PreferShrinkFirst", PreferShrinkFirst ? "1" : "0");
        SaveSetting("Current", "AutoAdjustImages", AutoAdjustImages ? "1" : "0");
        SaveSetting("Current", "AttemptOpenCorrectIDVersion", AttemptOpenCorrectIDVersion ? "1" : "0");
        SaveSetting("Current", "AutomaticUpdates", AutomaticUpdates ? "1" : "0");
        SaveSetting("Current", "ShowHelpTexts", ShowHelpTexts ? "1" : "0");
        SaveSetting("Current", "EnableToolbarShortcuts", EnableToolbarShortcuts ? "1" : "0");
        if (string.IsNullOrWhiteSpace(InterfaceLanguageId))
            InterfaceLanguageId = "en";
        SaveSetting("Current", "InterfaceLanguageId", InterfaceLanguageId);
        SaveSetting("Current", "UseOptionalIllustrationsFolder", UseOptionalIllustrationsFolder ? "1" : "0");
        SaveSetting("Current", "UpdateHeaderOnValidate", UpdateHeaderOnValidate ? "1" : "0");
        SaveSetting("Current", "UpdateGutterRuleOnValidate", UpdateGutterRuleOnValidate ? "1" : "0");
        SaveSetting("Current", "OptionalIllustrationsFolder", OptionalIllustrationsFolder);
        SaveSetting("Current", "ProxyHost", ProxyHost);
        SaveSetting("Current", "ProxyPort", ProxyPort.ToString());
        SaveSetting("Current", "ProxyUsername", ProxyUsername);
        SaveSetting("Current", "ProxyPassword", ProxyPassword);
        SaveSetting("Current", "TextEditorPath", TextEditorPath);
    }

    /// <summary>
    /// Call this if you are making test calls to the application to prevent the current state (that is created during
    /// execution) being written when PA terminates.  The test then runs in a clean environment.
    /// NOTE: once this has been invoked, the original settings are permanently lost.
    /// </summary>
    public void ForgetSettings()
    {
        forgetSettings = true;
    }

    ~ApplicationSettings()
    {
        if (!UI.TestMode && !forgetSettings) // never want to write settings in unit tests
            WriteAllSettings();
    }

    /// <summary>
    /// Invoke the application program that is set up to edit text files.
    /// </summary>
    /// <param name="fileName"></param>
    public void EditTextFile(string fileName)
    {
        using (var runner = new Paratext.Data.ExeRunner())
        {
            runner.ExecutableFullPath = TextEditorPath;
            runner.ReturnWhileRunning = true; // don't wait for text editor to complete before PA proceeds.
            runner.Run(fileName);
        }
    }
}
