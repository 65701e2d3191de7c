using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace PtxUtils
{
	/// <summary>
	/// The lines of an ini file ("[section]" headers and "key=value" lines), read and changed in
	/// place so that comments and order are kept. Section and key names ignore case.
	/// </summary>
	public class IniLines
	{
		private readonly List<string> lines = new List<string>();
		private DateTime loadedWriteTime;
		private long loadedLength = -1;
		private string loadedFile;

		public void Load(IEnumerable<string> iniLines)
		{
			lines.Clear();
			lines.AddRange(iniLines);
		}

		/// <summary>Loads the file unless it is the one last loaded and has not changed; true when loaded.</summary>
		public bool LoadIfChanged(string fileName)
		{
			var info = new FileInfo(fileName);
			if (!info.Exists)
				return false;
			if (fileName == loadedFile && info.LastWriteTimeUtc == loadedWriteTime && info.Length == loadedLength)
				return false;
			Load(File.ReadAllLines(fileName));
			loadedFile = fileName;
			loadedWriteTime = info.LastWriteTimeUtc;
			loadedLength = info.Length;
			return true;
		}

		public void Save(string fileName)
		{
			File.WriteAllLines(fileName, lines);
		}

		public IEnumerable<string> GetSections()
		{
			return lines.Select(SectionName).Where(s => s != null).ToList();
		}

		/// <summary>The value of the key, or defaultValue when the section or key is missing.</summary>
		public virtual string Read(string section, string key, string defaultValue = null)
		{
			int index = FindKey(section, key);
			return index < 0 ? defaultValue : SplitLine(lines[index]).Value;
		}

		/// <summary>The keys and values of the section, in file order (empty when there is no such section).</summary>
		public virtual IEnumerable<KeyValuePair<string, string>> ReadSection(string section)
		{
			int start = FindSection(section);
			if (start < 0)
				return Enumerable.Empty<KeyValuePair<string, string>>();
			var result = new List<KeyValuePair<string, string>>();
			for (int i = start + 1; i < lines.Count && SectionName(lines[i]) == null; i++)
				if (IsKeyLine(lines[i]))
					result.Add(SplitLine(lines[i]));
			return result;
		}

		/// <summary>Sets the key's value, adding the section and key where missing.</summary>
		public virtual void Write(string section, string key, string value)
		{
			int index = FindKey(section, key);
			if (index >= 0)
			{
				lines[index] = key + "=" + value;
				return;
			}
			lines.Insert(EndOfSection(section, true), key + "=" + value);
		}

		/// <summary>Replaces the whole section by the given keys and values.</summary>
		public void WriteSection(string section, IEnumerable<KeyValuePair<string, string>> values)
		{
			int start = FindSection(section);
			if (start >= 0)
				lines.RemoveRange(start + 1, EndOfSection(section, false) - start - 1);
			int at = EndOfSection(section, true);
			lines.InsertRange(at, values.Select(v => v.Key + "=" + v.Value));
		}

		public void Remove(string section, string key)
		{
			int index = FindKey(section, key);
			if (index >= 0)
				lines.RemoveAt(index);
		}

		public override string ToString()
		{
			return string.Join(Environment.NewLine, lines);
		}

		private static string SectionName(string line)
		{
			var trimmed = line.Trim();
			return trimmed.StartsWith("[") && trimmed.EndsWith("]") ? trimmed.Substring(1, trimmed.Length - 2).Trim() : null;
		}

		private static bool IsKeyLine(string line)
		{
			var trimmed = line.TrimStart();
			return trimmed.Contains("=") && !trimmed.StartsWith(";") && !trimmed.StartsWith("#");
		}

		private static KeyValuePair<string, string> SplitLine(string line)
		{
			int equals = line.IndexOf('=');
			return new KeyValuePair<string, string>(line.Substring(0, equals).Trim(), line.Substring(equals + 1));
		}

		private int FindSection(string section)
		{
			return lines.FindIndex(l => string.Equals(SectionName(l), section, StringComparison.OrdinalIgnoreCase));
		}

		private int FindKey(string section, string key)
		{
			int start = FindSection(section);
			if (start < 0)
				return -1;
			for (int i = start + 1; i < lines.Count && SectionName(lines[i]) == null; i++)
				if (IsKeyLine(lines[i]) && string.Equals(SplitLine(lines[i]).Key, key, StringComparison.OrdinalIgnoreCase))
					return i;
			return -1;
		}

		/// <summary>Index just after the section's last key (the section is added at the end if missing and create is set).</summary>
		private int EndOfSection(string section, bool create)
		{
			int start = FindSection(section);
			if (start < 0)
			{
				if (!create)
					return lines.Count;
				lines.Add("[" + section + "]");
				return lines.Count;
			}
			int end = start + 1;
			int lastKey = start + 1;
			for (; end < lines.Count && SectionName(lines[end]) == null; end++)
				if (lines[end].Trim().Length > 0)
					lastKey = end + 1;
			return lastKey;
		}
	}
}
