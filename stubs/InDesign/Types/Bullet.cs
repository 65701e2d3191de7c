// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Bullet : ModelObject
	{
		public dynamic BulletsFont => Get<object>();
		public dynamic BulletsFontStyle => Get<object>();
		public dynamic CharacterType => Get<object>();
		public dynamic CharacterValue => Get<object>();
	}
}
