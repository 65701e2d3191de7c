/*
 * Applies a regex replacement table read from a changes file to text, rereading the file whenever
 * its modification date is newer than at the last load. With no file given, text passes through
 * unchanged. Read errors throw InvalidPADataException with plain and localized messages.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Paratext.Data;

namespace PublishingAssistant
{
	public class ChangesTable
	{
		TextMapper textMapper;
		List<RegexReplacement> changesTable;
		DateTime changesFileDateTime;
		readonly string changesFileSpecification;
		public ChangesTable()
		{
			Init();
		}
		public ChangesTable(string changesFile)
		{
			changesFileSpecification = changesFile;
			Init();
		}
		private void Init()
		{
			const string errorMessageTemplate = "There are errors in your change table ({0}). Fix them and try again.";
			if (textMapper == null)
			{
				textMapper = new TextMapper();
			}
			else
			{
				// On a reload the mapper is reused, so its error flag must be cleared or an
				// earlier error would reject a corrected file.
				textMapper.errorsEncountered = false;
			}
			changesTable = new List<RegexReplacement>();
			if (changesFileSpecification != null)
			{
				changesTable = textMapper.ReadMap(changesFileSpecification, Encoding.UTF8);
				if (textMapper.errorsEncountered)
				{
					var errorMessage = String.Format(errorMessageTemplate, changesFileSpecification);
					var errorLocalized = String.Format(NetLoc.Localizer.Str(errorMessageTemplate, ""), changesFileSpecification);
					throw new InvalidPADataException(errorMessage, errorLocalized);
				}
				// Recorded only after a read without errors; MapText compares against it.
				changesFileDateTime = FileUtils.GetModificationDate(changesFileSpecification);
			}
		}

		public string MapText(string text)
		{
			if (changesFileSpecification == null)
			{
				return text;
			}
			// Only a strictly newer date triggers Init, which may throw.
			if (FileUtils.GetModificationDate(changesFileSpecification) > changesFileDateTime)
			{
				Init();
			}
			return textMapper.MapText(changesTable, text);
		}
	}
}
