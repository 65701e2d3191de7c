// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class MatchCharacterStylePreference : ModelObject
	{
		public CharacterStyle AppliedCharacterStyle { get => Get<CharacterStyle>(); set => Set(value); }
		public idChangeCaseOptions Changecase { get => Get<idChangeCaseOptions>(); set => Set(value); }
		public bool DeleteEndPunctuation { get => Get<bool>(); set => Set(value); }
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public idSearchStrategies SearchStrategy { get => Get<idSearchStrategies>(); set => Set(value); }
		public string TextAfter { get => Get<string>(); set => Set(value); }
		public string TextBefore { get => Get<string>(); set => Set(value); }
	}
}
