// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Bullet : ModelObject
	{
		public object BulletsFont => Get<object>();
		public object BulletsFontStyle => Get<object>();
		public object CharacterType => Get<object>();
		public object CharacterValue => Get<object>();
	}
}
