// The positions in InDesign's geometric bounds arrays ([top, left, bottom, right], PAGlobal.GB_*)
// under the other names the program's callers use for them (IDBound, IDGeometricBound take them).
namespace PublishingAssistant.Extensions
{
	public static class ObjectExtensions
	{
		public const int GB_TOP = PAGlobal.GB_TOP;
		public const int GB_LEFT = PAGlobal.GB_LEFT;
		public const int GB_BOTTOM = PAGlobal.GB_BOTTOM;
		public const int GB_RIGHT = PAGlobal.GB_RIGHT;
	}
}

namespace PublishingAssistant.Geometry
{
	public static class Bound
	{
		public const int Top = Extensions.ObjectExtensions.GB_TOP;
		public const int Left = Extensions.ObjectExtensions.GB_LEFT;
		public const int Bottom = Extensions.ObjectExtensions.GB_BOTTOM;
		public const int Right = Extensions.ObjectExtensions.GB_RIGHT;
	}
}

namespace InDesign
{
	/// <summary>The program's names for the positions of geometric bounds (not part of InDesign's API).</summary>
	public static class IdBounds
	{
		public const int IdTop = PublishingAssistant.Extensions.ObjectExtensions.GB_TOP;
		public const int IdLeft = PublishingAssistant.Extensions.ObjectExtensions.GB_LEFT;
		public const int IdBottom = PublishingAssistant.Extensions.ObjectExtensions.GB_BOTTOM;
		public const int IdRight = PublishingAssistant.Extensions.ObjectExtensions.GB_RIGHT;
	}
}

namespace PublishingAssistant
{
	/// <summary>The same positions as an enum, as CVDocument indexes bounds with (int)IDBounds.X.</summary>
	public enum IDBounds
	{
		Top = Extensions.ObjectExtensions.GB_TOP,
		Left = Extensions.ObjectExtensions.GB_LEFT,
		Bottom = Extensions.ObjectExtensions.GB_BOTTOM,
		Right = Extensions.ObjectExtensions.GB_RIGHT,
	}

	/// <summary>The same positions under the name IDBreakLineUtilities passes to IDGeometricBound.</summary>
	public static class IDIndex
	{
		public const int Top = Extensions.ObjectExtensions.GB_TOP;
		public const int Left = Extensions.ObjectExtensions.GB_LEFT;
		public const int Bottom = Extensions.ObjectExtensions.GB_BOTTOM;
		public const int Right = Extensions.ObjectExtensions.GB_RIGHT;
	}
}
