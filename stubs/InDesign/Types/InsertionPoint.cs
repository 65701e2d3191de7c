// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class InsertionPoint : TextRange
	{
		public object AlignToBaseline => Get<object>();
		public object AppliedCharacterStyle { get => Get<object>(); set => Set(value); }
		public object AppliedNestedStyles => Get<object>();
		public object AppliedParagraphStyle { get => Get<object>(); set => Set(value); }
		public object AutoLeading => Get<object>();
		public object Capitalization => Get<object>();
		public object CharacterAlignment => Get<object>();
		public object CharacterRotation => Get<object>();
		public object DesiredGlyphScaling => Get<object>();
		public object DesiredWordSpacing => Get<object>();
		public object Leading => Get<object>();
		public int Length => Get<int>();
		public object MaximumGlyphScaling => Get<object>();
		public object MaximumWordSpacing => Get<object>();
		public object MinimumGlyphScaling => Get<object>();
		public object MinimumWordSpacing => Get<object>();
		public object NoBreak { get => Get<object>(); set => Set(value); }
		public object PointSize => Get<object>();
		public object Position => Get<object>();
		public object TextVariableInstances => Get<object>();
		public object Tracking => Get<object>();
	}
}
