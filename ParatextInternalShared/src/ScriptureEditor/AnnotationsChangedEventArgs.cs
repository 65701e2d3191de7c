using System;
using Paratext.Data;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// Tells the listeners of an annotation source which project's annotations changed.
	/// </summary>
	public class AnnotationsChangedEventArgs : EventArgs
	{
		public AnnotationsChangedEventArgs(ScrText scrText)
		{
			ScrText = scrText;
		}

		public ScrText ScrText { get; }
	}

	/// <summary>
	/// Carries the annotations map a converter has just filled (see UsfmXhtmlConverter.UsfmToXhtml).
	/// </summary>
	public class AnnotationsMappedEventArgs : EventArgs
	{
		public AnnotationsMappedEventArgs(System.Collections.Generic.Dictionary<string, Annotation> annotationsMap)
		{
			AnnotationsMap = annotationsMap;
		}

		public System.Collections.Generic.Dictionary<string, Annotation> AnnotationsMap { get; }
	}
}
