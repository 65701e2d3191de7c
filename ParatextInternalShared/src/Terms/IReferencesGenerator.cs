/*
 * Declares a set of callbacks for building reference output. Paired Begin and End members bracket
 * the whole output, each reference, its cells and cell headers. Other members add verse text,
 * rendering status and links inside them, and ToOutputString returns the result as a string.
 */
using System.Collections.Generic;
using Paratext.Data;
using SIL.Scripture;

namespace Paratext.InternalShared.Terms
{
	public interface IReferencesGenerator
	{
		void Begin(List<ScrText> projects, IEnumerable<string> fontFamilies);

		void End(int outsideOfVerseRange, int outsideOfCreatedBooks, bool listOfReferencesTruncated);

		void BeginReference(VerseRef verseRef);

		void EndReference();

		void BeginProject(int projectNumber, ScrText scrText);

		void BeginCell(VerseRef vref);

		void EndCell();

		void BeginCellHeader();

		void EndCellHeader();

		void AddVerseText(string verseText);

		void AddReadonlyRenderingStatus(string status);

		void AddEditableRenderingStatus(VerseRef vref, string className);

		void AddLink(VerseRef verseref);

		void AddEditLink(VerseRef verseref);

		string ToOutputString();
	}
}
