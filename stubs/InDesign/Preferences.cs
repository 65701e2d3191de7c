// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Globalization;

namespace InDesign
{
	public partial class ScriptPreference
	{
		/// <summary>The host's scripts folder: "Scripts" beside the host.</summary>
		public string ScriptsFolder => System.IO.Path.Combine(Application?.FilePath ?? "", "Scripts");

		/// <summary>The scripting version: set as a number or text, read as text such as "19.0".</summary>
		public object Version
		{
			get => Get<string>();
			set => Set(value is string s ? s : System.Convert.ToDouble(value, CultureInfo.InvariantCulture).ToString("0.0##", CultureInfo.InvariantCulture));
		}
	}
}
