/*
 * Yields UsfmModify values for a given verse reference.
 */
using Paratext.Data.StudyBible;
using SIL.Scripture;
using System.Collections.Generic;

namespace Paratext.Base.UsfmDiff
{
	public interface IGetAdditions
	{
		IEnumerable<UsfmModify> Get(VerseRef verseRef);
	}
}
