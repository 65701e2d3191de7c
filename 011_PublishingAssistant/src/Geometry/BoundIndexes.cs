// The positions in InDesign's geometric bounds arrays ([top, left, bottom, right]) under the
// names the program's callers use for them (IDBound, IDGeometricBound take them).
namespace PublishingAssistant.Extensions
{
	public static class ObjectExtensions
	{
		public const int GB_TOP = 0;
		public const int GB_LEFT = 1;
		public const int GB_BOTTOM = 2;
		public const int GB_RIGHT = 3;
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
