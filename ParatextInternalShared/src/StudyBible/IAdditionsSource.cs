/*
 * Declares a source that returns UsfmModify additions for a given text name and book number.
 */
using System.Collections.Generic;
using Paratext.Data.StudyBible;

namespace Paratext.InternalShared.StudyBible
{
	public interface IAdditionsSource
	{
		IEnumerable<UsfmModify> GetAdditions(string textName, int booknum);
	}
}
