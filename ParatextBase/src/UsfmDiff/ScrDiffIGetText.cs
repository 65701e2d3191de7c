using Paratext.Data;
using SIL.Scripture;

namespace Paratext.Base.UsfmDiff
{
	/// <summary>
	/// Wraps an IGetText for use in the scripture diff.
	/// </summary>
	class ScrDiffIGetText : NormalizingGetText
	{
		public ScrDiffIGetText(IGetText igetText, ScrText scrText, bool preserveWhitespace) : base(igetText, scrText, preserveWhitespace) { }

		/// <summary>
		/// Copies the reference before clearing its versification, so the caller's reference is left unchanged.
		/// </summary>
		public override string GetText(VerseRef vref, bool singleChapter, bool doMapIn)
		{
			// Only the clone is changed, so the caller's reference keeps its versification; a
			// default reference is passed through as it is.
			VerseRef clonedRef = vref.Clone();
			if (!clonedRef.IsDefault)
			{
				clonedRef.Versification = null;  // NormalizingGetText will look up the versification on the specified verse ref
			}
			// Passing the caller's reference here directly would let the versification change
			// below leak back to the caller.
			return base.GetText(clonedRef, singleChapter, doMapIn);
		}
	}
}
