// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class TextVariable : ModelObject
	{
		public EventListeners EventListeners => Get<EventListeners>();
		public Events Events => Get<Events>();
		public string Name { get => Get<string>(); set => Set(value); }
		public Preferences Preferences => Get<Preferences>();
		public dynamic VariableOptions { get => Get<object>(); set => Set((object)value); }
		public idVariableTypes VariableType { get => Get<idVariableTypes>(); set => Set(value); }
	}
}
