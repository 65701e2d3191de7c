/*
 * Keeps three kinds of helper state. BreakingChanges holds one yes/no flag per BreakingChangesEnum
 * member, read from and written to a NameValueCollection under "ppNew" plus member-name keys, or
 * read from an ini file. ChangesTable loads regex replacements from a changes file through
 * TextMapper and reloads them when the file gets newer. ChangesTables caches one table per file
 * and writes before and after copies of the mapped text to an import folder. ApplicationSettings
 * loads PublishingAssistant.ini from the writable data path, exposes options as public fields and
 * stores form bounds as "x/y/w/h" strings.
 */
using System;
using System.Data;
using System.Xml.XPath;
using System.Xml.Serialization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Specialized;
using System.Collections.Generic;
using Microsoft.Win32;
using System.Linq;
using NetLoc;
using PtxUtils;
using PtxUtils.UI;
using Paratext.Data;
using SIL.Scripture;
using SIL.WritingSystems;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	/// <summary>
	/// Instance members work on the private dictionary; static members read or write a collection
	/// or ini file directly.
	/// </summary>
	public class BreakingChanges
	{
		private readonly Dictionary<BreakingChangesEnum, bool> values = new Dictionary<BreakingChangesEnum, bool>();

		/// <summary>
		/// Built once from the enum, so every loop below covers each BreakingChangesEnum member.
		/// </summary>
		private static readonly IEnumerable<BreakingChangesEnum> keys =
			Enum.GetValues(typeof (BreakingChangesEnum)).Cast<BreakingChangesEnum>();

		/// <summary>
		/// Only absent or empty entries become "No"; existing answers are kept.
		/// </summary>
		public static void ResetMissingValues(NameValueCollection vrs)
		{
			foreach (var b in keys)
			{
				if (String.IsNullOrEmpty(vrs.Get("ppNew" + b)))
				{
					vrs["ppNew" + b] = "No";
				}
			}
		}

		public static bool GetValue(NameValueCollection vrs, BreakingChangesEnum key)
		{
			// A missing entry defaults to "no", so it reads as false; any value starting with y or
			// Y, such as "Yes" or "y", reads as true. The lower-case prefix finds "ppNew" keys
			// only if the collection compares keys case-insensitively, as a default
			// NameValueCollection does.
			return (vrs["ppnew" + key] ?? "no").StartsWith("y", StringComparison.InvariantCultureIgnoreCase);
		}

		public static bool GetValue(IniFile iniFile, BreakingChangesEnum key)
		{
			// Here the key is fully lower-cased, so a member named Foo is read from "ppnewfoo" in
			// the Settings section, defaulting to "No".
			return iniFile.Read("Settings", "ppnew" + key.ToString().ToLowerInvariant(), "No")
				.StartsWith("Y", StringComparison.InvariantCultureIgnoreCase);
		}

		public void AddValues(NameValueCollection vrs)
		{
			foreach (var b in keys)
			{
				// The dictionary indexer throws for a key that was never set, so SetValues,
				// ResetValues or a LoadValues overload must run before this.
				vrs.Set("ppNew" + b, values[b] ? "Yes" : "No");
			}
		}

		public void SetValues()
		{
			foreach (var b in keys)
			{
				values[b] = true;
			}
		}

		public static void SetValue(NameValueCollection vrs, BreakingChangesEnum key, bool value)
		{
			vrs["ppnew" + key] = value ? "Yes" : "No";
		}

		public void ResetValues()
		{
			foreach (var b in keys)
			{
				values[b] = false;
			}
		}

		public bool GetValue(BreakingChangesEnum breakingChange)
		{
			// Same precondition as AddValues: the flag must have been filled first.
			return values[breakingChange];
		}

		public void LoadValues(NameValueCollection vrs)
		{
			foreach (var b in keys)
			{
				values[b] = GetValue(vrs, b);
			}
		}

		public void LoadValues(IniFile iniFile)
		{
			foreach (var b in keys)
			{
				values[b] = GetValue(iniFile, b);
			}
		}
	}

	/// <summary>
	/// Wraps one changes file: init reads it into changesTable, and MapText applies those
	/// replacements to text.
	/// </summary>
	public class ChangesTable
	{
		private TextMapper textMapper;
		private List<RegexReplacement> changesTable;
		private DateTime changesFileDateTime;
		private readonly string changesFileSpecification;
		/// <summary>
		/// Must be false; the two-argument constructor throws otherwise, and it is passed on to
		/// TextMapper.
		/// </summary>
		private readonly bool python2Point4;

		/// <summary>
		/// Don't use this unless you will be overwriting one of the repos map/change files immediately since nothing will be done and no errors given.
		/// </summary>
		public ChangesTable()
		{
			// With no file specification, init only creates an empty table, and MapText returns
			// its input unchanged.
			init();
		}

		public ChangesTable(string changesFile, bool python2Point4)
		{
			if (python2Point4)
			{
				throw new Exception("This should always be false.");
			}

			changesFileSpecification = changesFile;
			this.python2Point4 = python2Point4;
			init();
		}

		/// <summary>
		/// On a reload the existing TextMapper is reused, so its error flag is cleared first;
		/// otherwise an earlier failure would make every later read throw.
		/// </summary>
		private void init()
		{
			if (textMapper == null)
			{
				textMapper = new TextMapper(python2Point4);
			}
			else
			{
				textMapper.errorsEncountered = false;
			}

			changesTable = new List<RegexReplacement>();
			if (changesFileSpecification != null)
			{
				// A map with errors raises InvalidPADataException with English and localized
				// messages. The timestamp is recorded only after a clean read, so a failed file is
				// read again on the next MapText call.
				changesTable = textMapper.ReadMap(changesFileSpecification, Encoding.UTF8);
				if (textMapper.errorsEncountered)
				{
					string errMsg = string.Format("There are errors in your change table ({0}). Fix them and try again.", changesFileSpecification);
					string locErrMsg = string.Format(Localizer.Str("There are errors in your change table ({0}). Fix them and try again."), changesFileSpecification);
					throw new InvalidPADataException(errMsg, locErrMsg);
				}

				changesFileDateTime = FileUtils.GetModificationDate(changesFileSpecification);
			}
		}

		public string MapText(string text)
		{
			if (changesFileSpecification == null)
			{
				return text;
			}

			// Reloads when the file's modification date is later than the one recorded at the last
			// load, so edits take effect without recreating the table.
			if (FileUtils.GetModificationDate(changesFileSpecification) > changesFileDateTime)
			{
				init();
			}

			return textMapper.MapText(changesTable, text);
		}
	}

	/// <summary>
	/// Cache key is the path plus the bool's text, e.g. changesPath "Job" and changesFile "Usfm"
	/// give "Job\Usfm.txt" and key "Job\Usfm.txtFalse".
	/// </summary>
	public static class ChangesTables
	{
		private static readonly Dictionary<string, ChangesTable> tables = new Dictionary<string, ChangesTable>();

		private static string MapText(string text, string changesFile, string importPath, string changesPath,
			string itemName, bool python2Point4)
		{
			var changesCorePath = Path.Combine(changesPath, changesFile + ".txt");
			// Without a changes file, the text comes back unchanged and no snapshot files are
			// written.
			if (!File.Exists(changesCorePath))
			{
				return text;
			}

			// Writes the input snapshot, such as "GEN.Usfm.Input.txt" for item GEN, before
			// mapping; File.WriteAllText does not create the import folder, so it must already
			// exist.
			File.WriteAllText(Path.Combine(importPath, itemName + "." + changesFile + ".Input.txt"), text, Encoding.UTF8);
			ChangesTable table;
			if (!tables.ContainsKey(changesCorePath + python2Point4))
			{
				table = new ChangesTable(changesCorePath, python2Point4);
				tables.Add(changesCorePath + python2Point4, table);
			}

			var outputText = tables[changesCorePath + python2Point4].MapText(text);
			File.WriteAllText(Path.Combine(importPath, itemName + "." + changesFile + ".Output.txt"), outputText, Encoding.UTF8);
			return outputText;
		}

		public static string MapText(string text, string changesFile, NameValueCollection vrs, string itemName)
		{
			// The collection variant looks for the changes file directly in the job folder and
			// writes snapshots to its Import subfolder.
			return MapText(text, changesFile, Path.Combine(vrs["ppJobFolder"], "Import"),
				vrs["ppJobFolder"], itemName, false);
		}

		public static string MapText(string text, string changesFile, Job job, string itemName)
		{
			// If the changes folder migration reports false, the text is returned unmapped.
			if (!MigrationUtilities.HandleNewChangesFolder(job))
			{
				return text;
			}

			return MapText(text, changesFile, job.ImportPath, job.ChangesPath, itemName, false);
		}
	}

	#region ApplicationSettings

	/// <summary>
	/// Public fields hold options in memory; they reach the ini file only through WriteAllSettings
	/// or the finalizer.
	/// </summary>
	public class ApplicationSettings
	{
		public bool AdjustAfterAddBooks = false;
		public bool ValidateAfterShrinkExpand = false;
		public bool ValidateHeadersWithPage = false;
		public bool AutoColumnBalance = false;
		public bool PreferShrinkFirst = false;
		public bool AutoAdjustImages = false;
		public string InterfaceLanguageId;
		public bool ShowSILGraphiteComposer;
		public bool UseOptionalFiguresFolder = false;
		public string OptionalFiguresFolder;
		public bool UpdateHeaderOnValidate;
		public bool UpdateGutterRuleOnValidate;
		public bool AttemptOpenCorrectIDVersion;

		/// <summary>
		/// Set by ForgetSettings to keep the finalizer from writing the fields back.
		/// </summary>
		bool forgetSettings = false;

		readonly IniFile applicationIniFile;

		public ApplicationSettings()
		{
			var settingsFile = Path.Combine(PathUtilities.WritableDataPath, "PublishingAssistant.ini");
			applicationIniFile = new IniFile(settingsFile);
			try
			{
				applicationIniFile.Load();
			}
			catch (FileNotFoundException)
			{
				// With no file loaded, ReadAllSettings gets only defaults, and WriteAllSettings
				// then saves them to disk; declining raises QuietPACancel.
				var locSettingsFileFound = String.Format(Localizer.Str("{0} is missing. Would you like PA to create a file with default settings?"), settingsFile);
				if (MessageBox.Show(locSettingsFileFound,
						Localizer.Str("Publishing Assistant"),
						MessageBoxButtons.YesNo,
						MessageBoxIcon.Question) == DialogResult.Yes)
				{
					ReadAllSettings();
					WriteAllSettings();
				}
				else
				{
					throw new QuietPACancel("Publishing Assistant needs a settings file and will exit.", Localizer.Str("Publishing Assistant needs a settings file and will exit."));
				}
			}
			
			// Test mode ignores the file and uses built-in defaults, which also blanks the last
			// project and job entries.
			if (UI.TestMode)
			{
				ResetSettings();
				return;
			}

			ReadAllSettings();
		}

		public void SetFormPosition(Form form, bool onlyTopLeft)
		{
			int x;
			int y;
			int w;
			int h;
			// Stored as "x/y/w/h"; fewer than four parts falls back to 0/0/80/407, and a
			// non-numeric part makes Convert.ToInt32 throw.
			var xywh = GetSetting("Current", form.Name, "0/0/80/407").Split('/');
			if (xywh.Length >= 4)
			{
				x = Convert.ToInt32(xywh[0]);
				y = Convert.ToInt32(xywh[1]);
				w = Convert.ToInt32(xywh[2]);
				h = Convert.ToInt32(xywh[3]);
			}
			else
			{
				x = 0;
				y = 0;
				w = 80;
				h = 407;
			}

			// A zero or negative size is replaced only when the size is applied; with onlyTopLeft
			// just the location is used.
			if ((!onlyTopLeft) && (w <= 0 || h <= 0))
			{
				x = 0;
				y = 0;
				w = 80;
				h = 407;
			}

			if (onlyTopLeft)
			{
				form.SetBounds(x, y, 0, 0, BoundsSpecified.Location);
			}
			else
			{
				form.SetBounds(x, y, w, h);
			}

			// The main form is left where stored; every other form is moved back onto the screen
			// if needed.
			if (form.Name != "frmPublishingAssistant")
			{
				// Fix the form bounds to the screen if they are not visible on two corners of the screen.
				DialogState.RestoreForm(form, form.Bounds, FormWindowState.Normal);
			}
		}

		public void SaveFormPosition(Form form)
		{
			// A form at Left 10, Top 20, Width 300, Height 200 is stored as "10/20/300/200".
			SaveSetting("Current", form.Name, form.Left + "/" + form.Top + "/" + form.Width + "/" + form.Height);
		}

		public string GetSetting(string section, string entry, string defaultValue)
		{
			return applicationIniFile.Read(section, entry, defaultValue);
		}

		public void SaveSetting(string section, string entry, string value)
		{
			// Every call saves the whole file at once, so WriteAllSettings saves once per entry.
			applicationIniFile.Write(section, entry, value);
			applicationIniFile.Save();
		}

		void ReadAllSettings()
		{
			// Only the exact string "1" gives true; any other stored value gives false.
			AdjustAfterAddBooks = GetSetting("Current", "AdjustAfterAddBooks", "1") == "1";
			ValidateAfterShrinkExpand = GetSetting("Current", "ValidateAfterShrinkExpand", "1") == "1";
			// This field is stored under the key ValidateHeadersWithNotes; WriteAllSettings uses
			// the same key, so change both together.
			ValidateHeadersWithPage = GetSetting("Current", "ValidateHeadersWithNotes", "1") == "1";
			AutoColumnBalance = GetSetting("Current", "AutoColumnBalance", "1") == "1";
			PreferShrinkFirst = GetSetting("Current", "PreferShrinkFirst", "1") == "1";
			AutoAdjustImages = GetSetting("Current", "AutoAdjustImages", "1") == "1";
			InterfaceLanguageId = GetSetting("Current", "InterfaceLanguageId", "en");
			ShowSILGraphiteComposer = GetSetting("Current", "ShowSILGraphiteComposer", "1") == "1";
			UseOptionalFiguresFolder = GetSetting("Current", "UseOptionalFiguresFolder", "0") == "1";
			OptionalFiguresFolder = GetSetting("Current", "OptionalFiguresFolder", "");
			UpdateHeaderOnValidate = GetSetting("Current", "UpdateHeaderOnValidate", "0") == "1";
			UpdateGutterRuleOnValidate = GetSetting("Current", "UpdateGutterRuleOnValidate", "0") == "1";
			AttemptOpenCorrectIDVersion = GetSetting("Current", "AttemptOpenCorrectIDVersion", "1") == "1";
		}

		/// <summary>
		/// Fields change only in memory; the two "Last" entries, though, are saved to the file at
		/// once.
		/// </summary>
		public void ResetSettings()
		{
			AdjustAfterAddBooks = true;
			ValidateAfterShrinkExpand = true;
			ValidateHeadersWithPage = true;
			AutoColumnBalance = true;
			PreferShrinkFirst = true;
			AutoAdjustImages = true;
			InterfaceLanguageId = "en";
			ShowSILGraphiteComposer = true;
			UseOptionalFiguresFolder = false;
			OptionalFiguresFolder = "";
			UpdateHeaderOnValidate = false;
			UpdateGutterRuleOnValidate = false;
			AttemptOpenCorrectIDVersion = true;
			SaveSetting("Current", "LastPtwProject", "");
			SaveSetting("Current", "LastTypesettingJob", "");
		}

		public void WriteAllSettings()
		{
			SaveSetting("Current", "AdjustAfterAddBooks", AdjustAfterAddBooks ? "1" : "0");
			SaveSetting("Current", "ValidateAfterShrinkExpand", ValidateAfterShrinkExpand ? "1" : "0");
			SaveSetting("Current", "ValidateHeadersWithNotes", ValidateHeadersWithPage ? "1" : "0");
			SaveSetting("Current", "AutoColumnBalance", AutoColumnBalance ? "1" : "0");
			SaveSetting("Current", "PreferShrinkFirst", PreferShrinkFirst ? "1" : "0");
			SaveSetting("Current", "AutoAdjustImages", AutoAdjustImages ? "1" : "0");
			// A blank language is replaced by "en" in the field as well as in the file.
			if (string.IsNullOrWhiteSpace(InterfaceLanguageId))
				InterfaceLanguageId = "en";
			SaveSetting("Current", "InterfaceLanguageId", InterfaceLanguageId);
			SaveSetting("Current", "UseOptionalFiguresFolder", UseOptionalFiguresFolder ? "1" : "0");
			SaveSetting("Current", "UpdateHeaderOnValidate", UpdateHeaderOnValidate ? "1" : "0");
			SaveSetting("Current", "UpdateGutterRuleOnValidate", UpdateGutterRuleOnValidate ? "1" : "0");
			SaveSetting("Current", "AttemptOpenCorrectIDVersion", AttemptOpenCorrectIDVersion ? "1" : "0");
			if (OptionalFiguresFolder == null)
				OptionalFiguresFolder = "";
			SaveSetting("Current", "OptionalFiguresFolder", OptionalFiguresFolder);
		}

		public void ForgetSettings()
		{
			forgetSettings = true;
		}

		/// <summary>
		/// Runs when the garbage collector finalizes the object, so the time of this last write is
		/// not fixed.
		/// </summary>
		~ApplicationSettings()
		{
			if (UI.TestMode)
				return;
			if (!forgetSettings)
			WriteAllSettings();
		}
	}

	#endregion ApplicationSettings
}
