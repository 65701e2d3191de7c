/*
 * Declares a two-value Direction and a Replace delegate over USFM tokens that returns a bool along
 * with first and count.
 */
using System.Collections.Generic;

using PtxUtils;

namespace Paratext.Base.UsfmDiff
{
	internal enum Direction
	{
		Forward = 0,
		Backward = 1
	}

	internal delegate bool Replace(List<Paratext.Data.UsfmToken> usfmTokens, string usfmMarker, uint duplicateIndex, bool markTokenAsTemporary,
			out int first, out int count);
}
