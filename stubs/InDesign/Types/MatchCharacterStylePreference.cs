// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MatchCharacterStylePreference : ModelObject
	{
		public object AppliedCharacterStyle { get => Get<object>(); set => Set(value); }
		public object Changecase { get => Get<object>(); set => Set(value); }
		public bool DeleteEndPunctuation { get => Get<bool>(); set => Set(value); }
		public EventListeners EventListeners { get => Get<EventListeners>(); set => Set(value); }
		public Events Events { get => Get<Events>(); set => Set(value); }
		public object SearchStrategy { get => Get<object>(); set => Set(value); }
		public string TextAfter { get => Get<string>(); set => Set(value); }
		public string TextBefore { get => Get<string>(); set => Set(value); }
	}
}
