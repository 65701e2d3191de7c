// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System.Collections.Generic;
using System.Linq;

namespace InDesign
{
	/// <summary>
	/// The text variables shown in a story (kept by the story); a piece of text's are those at
	/// its places.
	/// </summary>
	[System.Serializable]
	public partial class TextVariableInstances : ObjectCollection<TextVariableInstance>
	{
		public new TextVariableInstance this[object index] => (TextVariableInstance)base[index];
		public new TextVariableInstance ItemByName(string name) => (TextVariableInstance)base.ItemByName(name);
		public new TextVariableInstance FirstItem() => (TextVariableInstance)base.FirstItem();
		public new TextVariableInstance LastItem() => (TextVariableInstance)base.LastItem();
		public new TextVariableInstance AnyItem() => (TextVariableInstance)base.AnyItem();
		public new TextVariableInstance NextItem(object obj) => (TextVariableInstance)base.NextItem(obj);
		public new TextVariableInstance PreviousItem(object obj) => (TextVariableInstance)base.PreviousItem(obj);
		private TextRange Text => (TextRange)Owner;

		internal override IList<TextVariableInstance> Items =>
			Text is Story ? base.Items : Text.OwnerStory.TextVariableInstances.Items.Where(i => i.At >= Text.TextStart && i.At <= Text.TextEnd).ToList();

		/// <summary>A variable shown at the beginning (or before) or at the end (or after) of a piece of text.</summary>
		public TextVariableInstance Add(idLocationOptions At = idLocationOptions.idAtEnd, object Reference = null)
		{
			var text = Reference as TextRange ?? Text;
			var instance = new TextVariableInstance
			{
				At = At == idLocationOptions.idAtBeginning || At == idLocationOptions.idBefore ? text.TextStart : text.TextEnd
			};
			return text.OwnerStory.TextVariableInstances.AddNew(instance);
		}
	}

	[System.Serializable]
	public partial class TextVariableInstance : ModelObject
	{
		internal int At { get; set; }

		public TextVariable AssociatedTextVariable { get => Get<TextVariable>(); set => Set(value); }
	}
}
