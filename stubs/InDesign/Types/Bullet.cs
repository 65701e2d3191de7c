// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Bullet : ModelObject
	{
		public dynamic BulletsFont { get => Get<object>(); set => Set((object)value); }
		public dynamic BulletsFontStyle { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterType { get => Get<object>(); set => Set((object)value); }
		public dynamic CharacterValue { get => Get<object>(); set => Set((object)value); }
	}
}
