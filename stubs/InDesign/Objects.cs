// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System.Linq;

namespace InDesign
{
	public partial class Objects
	{
		/// <summary>
		/// A list of the given objects (nulls left out), as the host answers some properties. The
		/// objects stay where they are: the list does not take them over.
		/// </summary>
		internal static Objects Of(params object[] items)
		{
			var result = new Objects();
			foreach (var item in items.Where(i => i != null))
				result.Items.Add(item);
			return result;
		}
	}
}
