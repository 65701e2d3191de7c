/*
 * Parses an InDesign tagged-text style sheet into paragraph, character and other definition tables
 * keyed by marker code, and writes back a trimmed sheet. ParseStyleSheet must run first, since it
 * creates the tables and keeps the text before the first definition as a header. AsStr then
 * extends the set of used styles by following BasedOn and next-style links, pulling missing styles
 * from a primary stylesheet or creating placeholder styles with a warning. Finally it writes only
 * the used styles, after the header.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using PtxUtils;
using NetLoc;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
	public class InDesignStylesheet
	{
		/// <summary>
		/// Keyed by marker code; when a marker is defined twice, the later definition replaces the
		/// earlier one.
		/// </summary>
		public Dictionary<string, TaggedTextStyle> ParaStyles;
		public Dictionary<string, TaggedTextStyle> CharStyles;
		/// <summary>
		/// Holds every Define line that starts with neither "&lt;DefinePara" nor "&lt;DefineChar".
		/// </summary>
		public Dictionary<string, TaggedTextStyle> ConditionDefinitions;
		public Dictionary< string,TaggedTextStyle> Variables;
		/// <summary>
		/// Text before the first Define line, after comment lines are removed; MakeString puts it
		/// at the start of its output.
		/// </summary>
		private string header;
		protected Dictionary<string, string> vrs;
		/// <summary>
		/// Used, with jobName, only to prefix the warnings for styles that have no definition.
		/// </summary>
		protected internal string bookName;
		protected string jobName;
		public InDesignStylesheet(Dictionary<string, string> vrs, string bookName, string jobName)
		{
			this.vrs = vrs;
			this.bookName = bookName;
			this.jobName = jobName;
		}

		public void ParseStyleSheet(string stylesheet)
		{
			// Each call rebuilds all four tables, so a second parse discards the first.
			ParaStyles = new Dictionary<string, TaggedTextStyle>();
			CharStyles = new Dictionary<string, TaggedTextStyle>();
			ConditionDefinitions = new Dictionary<string, TaggedTextStyle>();
			Variables = new Dictionary<string, TaggedTextStyle>();

			// A '#' line is matched together with its newline, so a final comment line with no
			// trailing newline is kept.
			stylesheet = Regex.Replace(stylesheet, @"(?m)^\s*#.*\n", ""); // remove comment lines  beginning with #

			// The capture group keeps each Define line in the result, so index 0 is the header,
			// odd indexes are definition lines, and even indexes are the text between them.
			string[] splitStyles = Regex.Split(stylesheet, @"(<Define.*\n?)");
			header = splitStyles[0];

			for (int i = 1; i < splitStyles.Length; i += 2)
			{
				// Without '=', "<DefineCharStyle:xyz>" is cut at '>' to "<DefineCharStyle:xyz" and
				// gives "xyz". Every Define line needs a ':' before its '=' or '>', or index 1
				// does not exist.
				string markerCode = (splitStyles[i].Contains("=") ? splitStyles[i].Split('=')[0] : splitStyles[i].Split('>')[0]).Split(':')[1];
				// example: <DefinePara:idml2.icml_NewMarker=<cSize:26><cFont:Galatia SIL><cLeading:48dpt><pTextAlignment:CenterAlign><pSpaceAfter:24dpt>>
				// The markerCode is: idml2.icml_NewMarker
				if (splitStyles[i].StartsWith("<DefinePara", StringComparison.Ordinal))
				{
					ParaStyles[markerCode] = TaggedTextStyle.Create(splitStyles[i]);
					PALog.Progress("ParseStyleSheet", "ParaStyles[marker]", ParaStyles[markerCode].ToString());
				}
				else if (splitStyles[i].StartsWith("<DefineChar", StringComparison.Ordinal))
				{
					CharStyles[markerCode] = TaggedTextStyle.Create(splitStyles[i]);
					PALog.Progress("ParseStyleSheet", "CharStyles[marker]", CharStyles[markerCode].ToString());
				}
				else
				{
					ConditionDefinitions[markerCode] = TaggedTextStyle.Create(splitStyles[i]);
					PALog.Progress("ParseStyleSheet", "Conditions[marker]", ConditionDefinitions[markerCode].ToString());
				}
			}
		}

		/// <summary>
		/// Repeats passes until one changes nothing. Each change either marks a style used or adds
		/// a new key, so the loop ends.
		/// </summary>
		void SetUsed(Dictionary<string, TaggedTextStyle> styles, Dictionary<string, TaggedTextStyle> referenceStyles)
		{
			if (referenceStyles == null)
			{
				referenceStyles = new Dictionary<string, TaggedTextStyle>();
			}

			bool changed = true;
			while (changed)
			{
				changed = false;
				// New styles are collected here and merged after the foreach, because the
				// dictionary being enumerated cannot be changed inside it.
				var newStyles = new Dictionary<string, TaggedTextStyle>();

				foreach (var parastyle in styles)
				{
					var style = parastyle.Value;
					void CheckSubStyle(string subStyleName)
					{
						if (!string.IsNullOrEmpty(subStyleName))
						{
							if (styles.ContainsKey(subStyleName))
							{
								var subStyle = styles[subStyleName];
								if (!subStyle.Used)
								{
									subStyle.Used = true;
									changed = true;
								}
							}
							else if (!newStyles.ContainsKey(subStyleName))
							{
								// A style copied from the reference table is not marked used here.
								// On the next pass the style that names it finds it in styles and
								// sets Used.
								if (referenceStyles.ContainsKey(subStyleName))
								{
									newStyles[subStyleName] = referenceStyles[subStyleName];
								}
								else if (style.Definition[7] == 'P')
								{
									newStyles[subStyleName] = WarnForUnknownParagraphStyle(subStyleName);
									PALog.Progress("SetUsed", "style2", newStyles[subStyleName].ToString());
								}
								else
								{
									newStyles[subStyleName] = WarnForUnknownCharacterStyle(subStyleName, null);
								}
								changed = true;
							}
						}
					}

					// Only styles already marked used spread their links, so the first Used flags
					// must be set before AsStr is called.
					if (style.Used)
					{
						CheckSubStyle(style.BasedOnName);
						CheckSubStyle(style.NextStyle());
					}
				}

				foreach (var newStyle in newStyles)
				{
					styles[newStyle.Key] = newStyle.Value;
				}
			}
		}

		/// <summary>
		/// A name containing '&lt;' or '&gt;' is taken as markup that was misread as a style name
		/// and always throws. Otherwise a placeholder is returned.
		/// </summary>
		protected TaggedTextStyle WarnForUnknownCharacterStyle(string styleName, string text)
		{
			if (styleName.Contains("<") || styleName.Contains(">"))
			{
				// Show developer the source of the strange character style name
				if (!String.IsNullOrEmpty(text))
				{
					// When the source text is given, it is saved to a new file and opened, so the
					// exception message can point to a place to search.
					var textFilePath = PtxUtils.PathUtils.GetCyclicFileName( Path.Combine(PathUtilities.WritableDataDirectory,"TaggedText"), ".txt");
					File.WriteAllText(textFilePath, text);
					ShellUtilities.OpenFileInApplication(Path.GetFileName(textFilePath), PathUtilities.WritableDataDirectory, "");

					string guiMessageEng = $"It appears that \"{styleName}\" is used as a character style name. Check for mistakes in FinalChanges.txt. You can search for \"<CharStyle:{styleName}\" in \"{textFilePath}\" to see an example.";
					string guiMessageLoc = string.Format(Localizer.Str("It appears that \"{0}\" is used as a character style name. "
						+ "Check for mistakes in FinalChanges.txt. You can search for \"<CharStyle:{0}\" in \"{1}\" to see an example."), styleName, textFilePath);
					throw new InvalidPADataException(guiMessageEng, guiMessageLoc);
				}

				string logMessageEng = $"It appears that \"{styleName}\" is used as a character style name. Check for mistakes in FinalChanges.txt";
				string logMessageLoc = string.Format(Localizer.Str("It appears that \"{0}\" is used as a character style name. "
					+ "Check for mistakes in FinalChanges.txt"), styleName);
				throw new InvalidPADataException(logMessageEng, logMessageLoc);
			}

			PALog.Warning(
				$"{jobName}: {bookName} InDesign character style \"{styleName}\" has no defaults. You need to manually set the style attributes with InDesign once the document has been created.",
				string.Format(Localizer.Str("{0}: {1} InDesign character style \"{2}\" has no defaults. You need to manually set the style attributes with InDesign once the document has been created."), jobName, bookName, styleName));

			// The placeholder sets only a cColor and is marked used, so it appears in the output.
			TaggedTextStyle tts = TaggedTextStyle.Create(@"<DefineCharStyle:" + styleName + @"=<cColor:C=0 M=100 Y=0 K=0>>" + '\r' + '\n');
			tts.Used = true;
			return tts;
		}

		protected TaggedTextStyle WarnForUnknownParagraphStyle(string styleName)
		{
			if (styleName.Contains("<") || styleName.Contains(">"))
			{
				string guiMessageEng = $"It appears that \"{styleName}\" is used like a paragraph style. This is impossible. Check for mistakes in FinalChanges.txt";
				string guiMessageLoc = string.Format(Localizer.Str("It appears that \"{0}\" is used like a paragraph style. "
					+ "This is impossible. Check for mistakes in FinalChanges.txt"), styleName);
				throw new InvalidPADataException(guiMessageEng, guiMessageLoc);
			}

			PALog.Warning(
				$"{jobName}: {bookName} InDesign paragraph style \"{styleName}\" has no defaults. You need to manually set the style attributes with InDesign once the document has been created.",
				string.Format(Localizer.Str("{0}: {1} InDesign paragraph style \"{2}\" has no defaults. You need to manually set the style attributes with InDesign once the document has been created."), jobName, bookName, styleName));

			// The placeholder is based on "default" and names itself as its next style, so
			// following its links reaches nothing new.
			TaggedTextStyle tts = TaggedTextStyle.Create(@"<DefineParaStyle:" + styleName + @"=<BasedOn:default><Nextstyle:" + styleName + @"><cColor:C=0 M=100 Y=0 K=0>>" + '\r' + '\n');
			tts.Used = true;
			return tts;
		}

		/// <summary>
		/// Requires ParseStyleSheet to have run, because ParaStyles is null until then.
		/// </summary>
		public void CheckAndWarnForUnknownParagraphStyle(string styleName)
		{
			if (!ParaStyles.ContainsKey(styleName))
			{
				ParaStyles[styleName] = WarnForUnknownParagraphStyle(styleName);
			}
		}

		/// <summary>
		/// A null primaryStylesheet gives SetUsed a null reference table, which it replaces with an
		/// empty one. Condition definitions are not spread.
		/// </summary>
		public string AsStr(InDesignStylesheet primaryStylesheet)
		{
			SetUsed(ParaStyles, primaryStylesheet?.ParaStyles);
			SetUsed(CharStyles, primaryStylesheet?.CharStyles);

			// SetUsed marks all styles used by any style which is used.
			string styleText = MakeString(ParaStyles, CharStyles, ConditionDefinitions);
			return styleText;
		}

		/// <summary>
		/// Output order is header, then character styles, then paragraph styles, then conditions.
		/// Each group keeps only used entries, sorted by InDesignStyleComparison.
		/// </summary>
		private string MakeString(Dictionary<string, TaggedTextStyle> pStyles, Dictionary<string, TaggedTextStyle> cStyles, Dictionary<string, TaggedTextStyle> conditions)
		{
			var usedPStyles = pStyles.Where(s => s.Value.Used).Select(s => s.Value).ToList();
			usedPStyles.Sort(TaggedTextStyle.InDesignStyleComparison);
			var usedCStyles = cStyles.Where(s => s.Value.Used).Select(s => s.Value).ToList();
			usedCStyles.Sort(TaggedTextStyle.InDesignStyleComparison);
			var usedConditions = conditions.Where(s => s.Value.Used).Select(s => s.Value).ToList();
			usedConditions.Sort(TaggedTextStyle.InDesignStyleComparison);

			// Paragraph styles are written with EscapedDefinition; character styles and conditions
			// are written with their raw Definition.
			string paraText = string.Join("", usedPStyles.Select(s => s.EscapedDefinition));
			string styleText = string.Join("", usedCStyles.Select(s => s.Definition));
			styleText += paraText;
			styleText += string.Join("", usedConditions.Select(s => s.Definition));

			return header + styleText;
		}
	}
}
