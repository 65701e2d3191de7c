using System.Drawing;
using Paratext.InternalShared.ProjectComments;

namespace Paratext.Base.ProjectComments
{
	/// <summary>
	/// UI for a comment annotation
	/// </summary>
	public static class CommentAnnotationUI
	{
		/// <summary>
		/// Initialize the font factory for the comment annotation.
		/// </summary>
		public static void Initialize()
		{
			CommentAnnotation.FontFactory = (fontName, fontSize) => new Font(fontName, (float)fontSize);
		}
	}
}
