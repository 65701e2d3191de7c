// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class LanguageWithVendors : ModelObject
	{
		public object DictionaryPaths => Get<object>();
		public object DoubleQuotes => Get<object>();
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public object HyphenationVendor => Get<object>();
		public object HyphenationVendorList => Get<object>();
		public string IcuLocaleName => Get<string>();
		public string Name => Get<string>();
		public object SingleQuotes => Get<object>();
		public object SpellingVendor => Get<object>();
		public object SpellingVendorList => Get<object>();
		public object ThesaurusVendor => Get<object>();
	}
}
