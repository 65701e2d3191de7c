// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LanguageWithVendors : ModelObject
	{
		public dynamic DictionaryPaths => Get<object>();
		public dynamic DoubleQuotes => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public dynamic HyphenationVendor => Get<object>();
		public dynamic HyphenationVendorList => Get<object>();
		public string IcuLocaleName => Get<string>();
		public string Name => Get<string>();
		public dynamic SingleQuotes => Get<object>();
		public dynamic SpellingVendor => Get<object>();
		public dynamic SpellingVendorList => Get<object>();
		public dynamic ThesaurusVendor => Get<object>();
	}
}
