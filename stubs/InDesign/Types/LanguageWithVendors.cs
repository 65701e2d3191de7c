// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LanguageWithVendors : ModelObject
	{
		public object DictionaryPaths { get => Get<object>(); set => Set(value); }
		public object DoubleQuotes { get => Get<object>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object HyphenationVendor { get => Get<object>(); set => Set(value); }
		public object HyphenationVendorList { get => Get<object>(); set => Set(value); }
		public string IcuLocaleName { get => Get<string>(); set => Set(value); }
		public int Index { get => Get<int>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public object SingleQuotes { get => Get<object>(); set => Set(value); }
		public object SpellingVendor { get => Get<object>(); set => Set(value); }
		public object SpellingVendorList { get => Get<object>(); set => Set(value); }
		public object ThesaurusVendor { get => Get<object>(); set => Set(value); }
	}
}
