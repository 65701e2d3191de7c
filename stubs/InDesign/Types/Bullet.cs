// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Bullet : ModelObject
	{
		public object BulletsFont { get => Get<object>(); set => Set(value); }
		public object BulletsFontStyle { get => Get<object>(); set => Set(value); }
		public object CharacterType { get => Get<object>(); set => Set(value); }
		public object CharacterValue { get => Get<object>(); set => Set(value); }
	}
}
