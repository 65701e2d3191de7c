// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
namespace InDesign
{
	[System.Serializable]
	public partial class Conditions : ObjectCollection<Condition>
	{
		public Condition Add(object WithProperties = null) => AddNew(new Condition());
	}
}
