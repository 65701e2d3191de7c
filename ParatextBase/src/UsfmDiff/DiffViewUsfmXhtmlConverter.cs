/*
 * A ViewUsfmXhtmlConverter for diff display that always shows notes and turns USFM into USX
 * through a function the caller supplies, instead of the base conversion. It adds two localized
 * XSLT parameters, the text put before and after a chapter number to say the chapter is unchanged.
 * It can also be forced to report itself as not reversible, whatever the base class decides.
 */
using System;
using System.Collections.Generic;
using System.Xml.XPath;
using NetLoc;
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using SIL.Scripture;
using System.Xml;

namespace Paratext.Base.UsfmDiff
{
	/// <summary>
	/// This class is parallel to ViewUsfmXhtmlConverter but also handles Diff XML.
	/// </summary>
	class DiffViewUsfmXhtmlConverter : ViewUsfmXhtmlConverter
	{
		private readonly Func<string, XmlDocument> usfmToUsxDocument;
		private readonly bool forceNonReversible;

		/// <summary>
		/// Notes are fixed to ShowNotes.Always whatever the view would otherwise do.
		/// </summary>
		public DiffViewUsfmXhtmlConverter(ScriptureView view, List<AnnotationSource> annotationSources, ScrText scrText,
			VerseRef vRef, ScrStylesheet scrStylesheet, ScrVers versification, string defaultFont, string defaultFontFeature, string defaultHtmlLang, int defaultFontSize,
			string scrTextDirectory, string settingsDirectory, string footnoteCallers, string crossReferenceCallers, bool rightToLeft, bool vertical, Func<string, XmlDocument> usfmToUsxDocument, bool forceNonReversible)
			: base(view, annotationSources, ShowNotes.Always, scrText, vRef, scrStylesheet, versification, defaultFont, defaultFontFeature, defaultHtmlLang, defaultFontSize,
			scrTextDirectory, settingsDirectory, footnoteCallers, crossReferenceCallers, rightToLeft, vertical)
		{
			this.usfmToUsxDocument = usfmToUsxDocument;
			this.forceNonReversible = forceNonReversible;
			xslParams["UnchangedChapterPre"] = Localizer.Str("Chapter ");
			xslParams["UnchangedChapterPost"] = Localizer.Str(" unchanged");
		}

		/// <summary>
		/// Takes stylesheet, versification, font, direction and caller settings from scrText. An
		/// empty CrossReferenceCallers falls back to "†". It chains to the first constructor, so
		/// the fields and parameters end up with the same values.
		/// </summary>
		public DiffViewUsfmXhtmlConverter(ScriptureView view, ScrText scrText, VerseRef vRef, List<AnnotationSource> annotationSources, Func<string, XmlDocument> usfmToUsxDocument, bool forceNonReversible) :
			this(view, annotationSources, scrText, vRef, scrText.ScrStylesheet(vRef.BookNum), scrText.Settings.Versification, scrText.Language.FontName, scrText.Language.FontFeatures, scrText.Language.HtmlLang, scrText.Language.FontSize,
			scrText.Directory, scrText.SettingsDirectory,
			scrText.Language.FootnoteCallers, scrText.Language.CrossReferenceCallers != "" ? scrText.Language.CrossReferenceCallers : "†",
			scrText.RightToLeft, scrText.Settings.Vertical, usfmToUsxDocument, forceNonReversible)
		{
			this.usfmToUsxDocument = usfmToUsxDocument;
			this.forceNonReversible = forceNonReversible;
			xslParams["UnchangedChapterPre"] = Localizer.Str("Chapter ");
			xslParams["UnchangedChapterPost"] = Localizer.Str(" unchanged");
		}

		/// <summary>
		/// True only when the base converter is reversible and forceNonReversible is false.
		/// </summary>
		public override bool Reversible => base.Reversible & !forceNonReversible;

		/// <summary>
		/// The base conversion calls this, so every USX document comes from the supplied function.
		/// </summary>
		protected override XmlDocument ConvertUsfmToUsx(string usfm)
		{
			return usfmToUsxDocument(usfm);
		}

		/// <summary>
		/// Exposes the same dictionary the converter uses, so changes made through it reach the
		/// XSLT parameters.
		/// </summary>
		public Dictionary<string, object> XslParams { get { return xslParams; } }
	}
}
