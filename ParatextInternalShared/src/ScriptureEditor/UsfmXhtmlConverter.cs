using System;
using System.Collections.Generic;
using System.Xml;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// Represents a class that converts an annotation usfm target into xhtml, possibly reversibly.
	/// </summary>
	public interface UsfmXhtmlConverter
	{
		/// <summary>
		/// Gets whether this converter is reversible.  Returns false for converters that would not
		/// round-trip back to Usfm if UsfmToXhtml is called followed by XhtmlToUsfm.
		/// </summary>
		bool Reversible { get; }

		/// <summary>
		/// Converts target usfm to xhtml.  It's the callers responsibility to break into verses and chapters as appropriate, doesn't happen here.
		/// </summary>
		/// <param name="usfm">public usfm, passed as object for backward compatibility because it used to be XUsfm</param>
		/// <param name="convertedUsx">
		/// When specified, it receives the converted Usx in the form of an XmlDocument.
		/// Converters are not required to do this, but they must do it if the value was provided by the caller,
		/// otherwise that Usx won't be available for caching in the caller.
		/// Caller can then iterate the doc to get all of the VerseSpans, for example.
		///
		/// It's up to the UsfmXhtmlConverter to (if desired) iterate the doc and convert the verses and chapters
		/// it encounters; the caller does not have to parse the Usfm into verses and chapters.
		///
		/// If the output of UsfmToXhtml has been inserted into the editing box, the Annotations associated with
		/// the added XHTML would not be refreshed until the next whole-project or whole-chapter refresh. If
		/// the caller modifies the text by inserting verses, the caller would refresh annotations for the
		/// inserted text immediately after adding the text to the WYSIWYG control..
		/// </param>
		/// <param name="annotationsMap">
		/// If this is provided by the caller, it is to be populated by the converter.
		/// The contents of the CSS class string of any annotated element will be the key to this dictionary,
		/// and the annotation itself the value in the dictionary.  This is so that the callback function
		/// can check for any CSS annotation classes in the element, and look up the annotation associated
		/// with them and remove them before they get to the XhtmlToUsfm coder.  Otherwise those CSS classes
		/// would get round-tripped into the USFM and might be saved, which is wrong.</param>
		/// <returns>xhtml representation of the given usfm, or empty if no portion of the usfm corresponds to xhtml</returns>
		string UsfmToXhtml(object usfm, XmlDocument convertedUsx = null, Dictionary<string, Annotation> annotationsMap = null);

		/// <summary>
		/// Converts target xhtml to usfm.  If callee handles only a portion of the provided xhtml, it
		/// should integrate the result into the existingUsfm and return the integration, otherwise
		/// it should just return usfmConvertedFromXhtml incorporating no otherUsfm.
		/// </summary>
		/// <param name="xhtml">xhtml to convert into usfm</param>
		/// <param name="existingUsfm">
		/// Existing usfm, used to integrate with result <c>usfmConvertedFromXhtml</c> if caller handles
		/// only a subset of the converted Xhtml.  May be null.
		/// </param>
		/// <returns>The integration of usfmConvertedFromXhtml with the existingUsfm, or usfmConvertedFromXhtml if existingUsfm null</returns>
		object XhtmlToUsfm(string xhtml, object existingUsfm);

		/// <summary>
		/// Gets css that should be embedded in the front of the converted Xhtml <paramref name="zoom"/>.
		/// Used only by UsfmXhtmlConverters that are associated with different fonts than the body text
		/// </summary>
		/// <param name="zoom">zoom (e.g. 1.0=100%)</param>
		/// <param name="fontFamilies">font family list</param>
		string GetCss(double zoom, IEnumerable<string> fontFamilies);

		/// <summary>
		/// Event for UsfmXhtmlConverter to announce the annotationsMap parameter
		/// (see <see cref="UsfmToXhtml"/>) has been updated.  The application
		/// can use this to update any structures it may have created to keep track of them.
		/// </summary>
		event EventHandler<AnnotationsMappedEventArgs> AnnotationsMapped;

		/// <summary>
		/// Last Usx that was mapped by the converter.  Callee is responsible for holding onto this
		/// </summary>
		XmlDocument LastUsx { get; set; }

		/// <summary>
		/// Last annotation map that was mapped by the converter.  Callee is responsible for holding onto this
		/// </summary>
		Dictionary<string, Annotation> LastAnnotationsMap { get; set; }
	}
}
