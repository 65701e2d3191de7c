// Stand-in for the page-layout host program's COM API (generated surface: the members the program calls).
using System.Linq;

namespace InDesign
{
	[System.Serializable]
	public partial class Groups : PageItemCollection<Group>
	{
		public new Group this[object index] => (Group)base[index];
		public new Group ItemByName(string name) => (Group)base.ItemByName(name);
		public new Group FirstItem() => (Group)base.FirstItem();
		public new Group LastItem() => (Group)base.LastItem();
		public new Group AnyItem() => (Group)base.AnyItem();
		public new Group NextItem(object obj) => (Group)base.NextItem(obj);
		public new Group PreviousItem(object obj) => (Group)base.PreviousItem(obj);
		/// <summary>A new group of the given page items, which move into it.</summary>
		public Group Add(object GroupItems, object Layer = null, idLocationOptions At = idLocationOptions.idUnknown, object Reference = null, object WithProperties = null)
		{
			var group = Added(new Group(), Layer);
			foreach (var item in ((System.Collections.IEnumerable)GroupItems).OfType<PageItem>())
			{
				item.Container?.Remove(item);
				PageItemTree.StoreFor(group, item.GetType()).Adopt(item);
			}
			return group;
		}
	}
}
