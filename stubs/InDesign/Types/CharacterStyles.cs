// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class CharacterStyles : ObjectCollection<CharacterStyle>
	{
		/// <summary>
		/// Gives typed access to character styles by casting the base lookups.
		/// </summary>
		public new CharacterStyle this[object index] => (CharacterStyle)base[index];
		public new CharacterStyle ItemByName(string name) => (CharacterStyle)base.ItemByName(name);
		public new CharacterStyle FirstItem() => (CharacterStyle)base.FirstItem();
		public new CharacterStyle LastItem() => (CharacterStyle)base.LastItem();
		public new CharacterStyle AnyItem() => (CharacterStyle)base.AnyItem();
		public new CharacterStyle NextItem(object obj) => (CharacterStyle)base.NextItem(obj);
		public new CharacterStyle PreviousItem(object obj) => (CharacterStyle)base.PreviousItem(obj);
		/// <summary>
		/// Takes no properties argument, unlike the host's Add, which accepts optional initial
		/// properties.
		/// </summary>
		public CharacterStyle Add() => AddNew(new CharacterStyle());
	}
}
