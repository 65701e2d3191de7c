// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;

namespace InDesign
{
	public partial class TextFrame
	{
		/// <summary>The geometric bounds as numbers: top, left, bottom, right.</summary>
		internal double[] Bounds => GeometricBounds as double[] ?? new double[4];
	}
}
