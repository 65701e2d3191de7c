// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LanguageWithVendors : ModelObject
	{
		public dynamic DictionaryPaths { get => Get<object>(); set => Set((object)value); }
		public dynamic DoubleQuotes { get => Get<object>(); set => Set((object)value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic HyphenationVendor { get => Get<object>(); set => Set((object)value); }
		public dynamic HyphenationVendorList { get => Get<object>(); set => Set((object)value); }
		public string IcuLocaleName { get => Get<string>(); set => Set(value); }
		public string Name { get => Get<string>(); set => Set(value); }
		public dynamic SingleQuotes { get => Get<object>(); set => Set((object)value); }
		public dynamic SpellingVendor { get => Get<object>(); set => Set((object)value); }
		public dynamic SpellingVendorList { get => Get<object>(); set => Set((object)value); }
		public dynamic ThesaurusVendor { get => Get<object>(); set => Set((object)value); }
	}
}
