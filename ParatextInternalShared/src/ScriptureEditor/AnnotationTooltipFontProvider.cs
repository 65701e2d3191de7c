namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// This interface is used by ScriptureTextBox to make a better match its annotation tooltip with the surrounding text.
	/// If desired, the returned font will be used by the tooltip to match the font of the surrounding text.
	/// </summary>
	public interface AnnotationTooltipFontProvider
	{
		/// <summary>
		/// Gets the ScriptureTextBox's appropriate tooltip font or null if no matching font is available
		/// </summary>
		object Font { get; }

		/// <summary>
		/// Gets a value indicating whether writing direction is right-to-left.
		/// </summary>
		bool RightToLeft { get; }
	}
}
