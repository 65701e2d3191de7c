using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace PtxUtils
{
	/// <summary>
	/// An ini file on disk: Load reads it, the lines' Read/Write/Remove work on what was loaded
	/// (values going through Escape/Unescape) and Save writes them back to Filename.
	/// </summary>
	public class IniFile : IniLines
	{
		public IniFile(string filename)
		{
			Filename = filename;
		}

		public string Filename { get; set; }

		/// <summary>Reads the file (an absent file gives no lines).</summary>
		public void Load()
		{
			Load(File.Exists(Filename) ? File.ReadAllLines(Filename) : new string[0]);
		}

		public void Save()
		{
			Save(Filename);
		}

		/// <summary>Starts the section empty, replacing any keys it had.</summary>
		public void Create(string section)
		{
			WriteSection(section, Enumerable.Empty<KeyValuePair<string, string>>());
		}

		/// <summary>The value of the key in the section; defaultValue (null unless given) when it has none.</summary>
		public override string Read(string section, string key, string defaultValue = null)
		{
			var value = base.Read(section, key);
			return value == null ? defaultValue : Unescape(value);
		}

		public override void Write(string section, string key, string value)
		{
			base.Write(section, key, Escape(value ?? ""));
		}

		public override IEnumerable<KeyValuePair<string, string>> ReadSection(string section)
		{
			return base.ReadSection(section).Select(p => new KeyValuePair<string, string>(p.Key, Unescape(p.Value))).ToList();
		}

		protected virtual string Escape(string value) => value;

		protected virtual string Unescape(string value) => value;
	}

	/// <summary>
	/// An ini file whose values are escaped so that any text survives a line: backslash, line
	/// breaks, tabs, leading and trailing spaces and characters outside printable ASCII are
	/// written as \\-escapes (\s, \r, \n, \t, \uXXXX). With AlternateFunctionality set, values
	/// are written and read as they are, for files kept in the plain form.
	/// </summary>
	public class EscapedIniFile : IniFile
	{
		public EscapedIniFile(string filename) : base(filename)
		{
		}

		public bool AlternateFunctionality { get; set; }

		protected override string Escape(string value)
		{
			if (AlternateFunctionality)
				return value;
			var sb = new StringBuilder();
			for (int i = 0; i < value.Length; i++)
			{
				char c = value[i];
				if (c == ' ' && (i == 0 || i == value.Length - 1))
					sb.Append(@"\s");
				else if (c == '\r')
					sb.Append(@"\r");
				else if (c == '\n')
					sb.Append(@"\n");
				else if (c == '\t')
					sb.Append(@"\t");
				else if (c == '\\' || c < ' ' || c > '~')
					sb.Append(@"\u").Append(((int)c).ToString("x4"));
				else
					sb.Append(c);
			}
			return sb.ToString();
		}

		protected override string Unescape(string value)
		{
			if (AlternateFunctionality)
				return value;
			var sb = new StringBuilder();
			for (int i = 0; i < value.Length; i++)
			{
				char c = value[i];
				if (c != '\\' || i == value.Length - 1)
				{
					sb.Append(c);
					continue;
				}
				char next = value[++i];
				switch (next)
				{
					case 's': sb.Append(' '); break;
					case 'r': sb.Append('\r'); break;
					case 'n': sb.Append('\n'); break;
					case 't': sb.Append('\t'); break;
					case 'u':
						if (i + 4 < value.Length && int.TryParse(value.Substring(i + 1, 4), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out int code))
						{
							sb.Append((char)code);
							i += 4;
						}
						else
							sb.Append('\\').Append(next);
						break;
					default: sb.Append(next); break;
				}
			}
			return sb.ToString();
		}
	}
}
