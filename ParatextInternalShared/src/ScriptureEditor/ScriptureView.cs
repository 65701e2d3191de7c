using System;
using System.Xml;

namespace Paratext.InternalShared.ScriptureEditor
{
	/// <summary>
	/// A way of showing Scripture in the editor: its name, the transforms that turn the text into what is
	/// shown (and back, for an editable view), its CSS and what may be inserted in it.
	/// </summary>
	public class ScriptureView
	{
		public ScriptureView(string name, string xsltForward, string xsltReverse, string css, ScriptureViewSettings settings)
		{
			Name = name;
			XsltForward = xsltForward;
			XsltReverse = xsltReverse;
			Css = css;
			Settings = settings ?? new ScriptureViewSettings();
		}

		public string Name { get; }

		/// <summary>The localization key of the view's name.</summary>
		public NetLoc.LocKey NameLocKey => new NetLoc.LocKey("ScriptureView/" + Name, Name);

		/// <summary>The transform from the text to what is shown.</summary>
		public string XsltForward { get; }

		/// <summary>The transform from what is shown back to the text; null for a read-only view.</summary>
		public string XsltReverse { get; }

		public string Css { get; }

		public ScriptureViewSettings Settings { get; }

		/// <summary>Finds the files the view's transforms include.</summary>
		public XmlResolver XmlResolver { get; set; }

		public bool Editable => XsltReverse != null;

		/// <summary>The view of ruby glosses (\rb), edited by chapter.</summary>
		public bool IsRubyView => Name.StartsWith("Ruby", StringComparison.Ordinal);

		/// <summary>The view of a Bible module's specification, whose raw text keeps every marker's attributes.</summary>
		public bool IsModuleSpecification => Name == "ModuleSpecification";

		/// <summary>The view that shows the markers as text.</summary>
		internal bool ShowsMarkers => Name == "Unformatted";

		public override string ToString() => Name;
	}

	/// <summary>What a view allows and how its text is read.</summary>
	public class ScriptureViewSettings
	{
		public bool PreserveWhitespace { get; set; }
		/// <summary>The text is mapped to the project's versification as it is read.</summary>
		public bool DoMapping { get; set; } = true;
		public bool AllowsInsertVerseNumbers { get; set; }
		public bool AllowsInsertNotes { get; set; }
		public bool AllowsUsfmInsert { get; set; }
	}

	/// <summary>Resolves the files a view's transforms refer to among the view source's resources.</summary>
	public class ScriptureViewXmlResolver : XmlUrlResolver
	{
		public ScriptureViewXmlResolver(ViewSourceBase viewSource)
		{
			ViewSource = viewSource;
		}

		public ViewSourceBase ViewSource { get; }
	}
}
