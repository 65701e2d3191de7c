// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System.Linq;

namespace InDesign
{
	/// <summary>
	/// A style's base: the style it is based on, or the host's text for none. It may be set to a
	/// style or to the name of one beside it.
	/// </summary>
	internal static class StyleBase
	{
		internal static object Get(ModelObject style, string none) =>
			style.TryGetValue(nameof(ParagraphStyle.BasedOn), out var basedOn) && basedOn != null ? basedOn : none;

		internal static void Set(ModelObject style, object value)
		{
			if (value is string name && style.Container?.Cast<object>().FirstOrDefault(s => ModelObject.NameOf(s) == name) is object named)
				value = named;
			style.Set(value, nameof(ParagraphStyle.BasedOn));
		}
	}

	public partial class ParagraphStyle
	{
		public dynamic BasedOn { get => StyleBase.Get(this, "[No paragraph style]"); set => StyleBase.Set(this, (object)value); }
	}

	public partial class CharacterStyle
	{
		public dynamic BasedOn { get => StyleBase.Get(this, "[None]"); set => StyleBase.Set(this, (object)value); }

		/// <summary>A Variant property that the style leaves unset reads as nothing (idNothing), as in the host.</summary>
		protected internal override T Get<T>([System.Runtime.CompilerServices.CallerMemberName] string name = null) =>
			typeof(T) == typeof(object) && !TryGetValue(name, out _) ? (T)(object)idNothingEnum.idNothing : base.Get<T>(name);
	}

	public partial class ObjectStyle
	{
		public dynamic BasedOn { get => StyleBase.Get(this, "[None]"); set => StyleBase.Set(this, (object)value); }

		/// <summary>An object style fills and strokes with the None swatch until set.</summary>
		protected internal override bool TryInherited(string name, out object value)
		{
			value = name == nameof(FillColor) || name == nameof(StrokeColor) ? OwnerDocument?.Swatches.Items.FirstOrDefault(s => s.Name == "None") : null;
			return value != null;
		}
	}
}
