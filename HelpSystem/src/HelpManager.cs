using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Xml;
using System.Xml.Xsl;
using quavitra;
using PtxUtils;

namespace HelpSystem
{
	/// <summary>
	/// The program's help topics and guides: kept in a local XML file, searched by words and tags,
	/// turned from wiki text into the HTML the help browser and the guides show, and synchronized
	/// with the help server.
	/// </summary>
	public class HelpManager
	{
		private const string SelectSql = "SELECT Id, Language, TranslationLink, Tags, Question, Answer, Keywords, CreatedBy, ModifiedBy, Modified FROM HelpItems";
		private readonly string applicationKey;
		private readonly string helpDataPath;
		private readonly XslCompiledTransform toHtml = new XslCompiledTransform();
		private WikiXmlConverter wikiConverter;

		public HelpManager(string applicationKey, string helpDataPath, bool internetDisabled)
		{
			this.applicationKey = applicationKey;
			this.helpDataPath = helpDataPath;
			InternetDisabled = internetDisabled;
			toHtml.Load(XmlReader.Create(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(), "HelpXmlToHtml.xslt")));
			if (File.Exists(helpDataPath))
				DataSet.ReadXml(helpDataPath, XmlReadMode.DiffGram);
		}

		/// <summary>The help system of the program; null until the program creates one.</summary>
		public static HelpManager Default { get; set; }

		public HelpDataSet DataSet { get; } = new HelpDataSet();

		public string User { get; set; } = Environment.UserName;

		public string Language { get; set; } = "en";

		/// <summary>The language shown where a topic has no translation.</summary>
		public string FallbackLanguage => "en";

		public bool GuidesEnabled { get; set; }

		public bool RightToLeft { get; set; }

		public bool InternetDisabled { get; }

		/// <summary>The icon of the help windows; null keeps their own.</summary>
		public Icon FormIcon { get; set; }

		private WikiXmlConverter WikiConverter => wikiConverter ?? (wikiConverter = new WikiXmlConverter());

		private IEnumerable<HelpDataSet.HelpItemsRow> LiveRows => DataSet.HelpItems.Where(r => r.RowState != DataRowState.Deleted);

		/// <summary>The rows in the current language, and those in the fallback language that have no translation.</summary>
		private IEnumerable<HelpDataSet.HelpItemsRow> VisibleRows
		{
			get
			{
				var rows = LiveRows.ToList();
				var translated = new HashSet<string>(rows.Where(r => r.Language == Language).Select(r => r.TranslationLink));
				return rows.Where(r => r.Language == Language || (r.Language == FallbackLanguage && !translated.Contains(r.TranslationLink)));
			}
		}

		/// <summary>
		/// The topics (guides left out) that carry any of the tags, when tags are given, and hold every
		/// word of the text in their question, keywords or answer; sorted by question.
		/// </summary>
		public List<HelpDataSet.HelpItemsRow> Search(string text, params string[] tags)
		{
			var words = (text ?? "").Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
			return VisibleRows
				.Where(r => !r.TagList.Any(t => t.StartsWith("guide:")))
				.Where(r => tags == null || tags.Length == 0 || r.TagList.Intersect(tags).Any())
				.Where(r => words.All(w => (r.Question + " " + r.Keywords + " " + r.Answer).IndexOf(w, StringComparison.CurrentCultureIgnoreCase) >= 0))
				.OrderBy(r => r.Question, StringComparer.CurrentCultureIgnoreCase)
				.ToList();
		}

		public HelpDataSet.HelpItemsRow FindHelpItemByTag(string tag) => PreferLanguage(VisibleRows.Where(r => r.TagList.Contains(tag)));

		/// <summary>The guide of the form: the topic tagged "guide:" and the form's name.</summary>
		public HelpDataSet.HelpItemsRow FindGuide(string formName) => FindHelpItemByTag("guide:" + formName);

		public HelpDataSet.HelpItemsRow FindHelpItemByLink(string link, string language, bool useFallbackLanguage = false)
		{
			var row = LiveRows.FirstOrDefault(r => r.TranslationLink == link && r.Language == language);
			if (row == null && useFallbackLanguage)
				row = LiveRows.FirstOrDefault(r => r.TranslationLink == link && r.Language == FallbackLanguage);
			return row;
		}

		public HelpDataSet.HelpItemsRow FindHelpItemByQuestion(string question) => PreferLanguage(VisibleRows.Where(r => r.Question == question));

		private HelpDataSet.HelpItemsRow PreferLanguage(IEnumerable<HelpDataSet.HelpItemsRow> rows)
		{
			var list = rows.ToList();
			return list.FirstOrDefault(r => r.Language == Language) ?? list.FirstOrDefault();
		}

		/// <summary>A new topic in the current language, not yet added to the table.</summary>
		public HelpDataSet.HelpItemsRow CreateHelpItem()
		{
			var row = DataSet.HelpItems.NewHelpItemsRow();
			row.Id = Guid.NewGuid().ToString();
			row.TranslationLink = Guid.NewGuid().ToString();
			row.Language = Language;
			row.Tags = row.Question = row.Answer = row.Keywords = "";
			row.CreatedBy = row.ModifiedBy = User;
			row.Modified = DateTime.Now;
			return row;
		}

		/// <summary>
		/// A new topic in the current language that translates the row, not yet added to the table. It
		/// starts with the row's texts; no translation service is reached, so an automatic translation
		/// leaves them for the translator.
		/// </summary>
		public HelpDataSet.HelpItemsRow CreateTranslation(HelpDataSet.HelpItemsRow row, bool autoTranslate)
		{
			var translation = CreateHelpItem();
			translation.TranslationLink = row.TranslationLink;
			translation.Tags = row.Tags;
			translation.Question = row.Question;
			translation.Answer = row.Answer;
			translation.Keywords = row.Keywords;
			return translation;
		}

		public void Save()
		{
			DataSet.WriteXml(helpDataPath, XmlWriteMode.DiffGram);
		}

		/// <summary>Takes in the topics of an installed help file; topics changed here keep their changes.</summary>
		public void UpdateHelpFile(string installedHelpPath)
		{
			if (!File.Exists(installedHelpPath))
				return;
			var installed = new HelpDataSet();
			installed.ReadXml(installedHelpPath, XmlReadMode.DiffGram);
			DataSet.Merge(installed, true);
			Save();
		}

		/// <summary>Receives the server's topics and, when asked, sends the changes made here.</summary>
		public void SyncHelp(bool sendChanges)
		{
			if (InternetDisabled)
				throw new InvalidOperationException("Internet access is disabled");
			var connection = new SqlConnectionStringBuilder(Properties.Settings.Default.HelpServerConnectionString) { InitialCatalog = applicationKey };
			new DataTableSynchronizer(DataSet.HelpItems, SelectSql, connection.ConnectionString, SqlClientFactory.Instance).SyncTable(sendChanges, true);
			Save();
		}

		public string WikiToAnswerXml(string wiki) => WikiConverter.ConvertToXml(wiki ?? "");

		/// <summary>The rows as &lt;HelpItems&gt; XML, each answer converted from wiki text.</summary>
		public string HelpItemsToXml(List<HelpDataSet.HelpItemsRow> rows)
		{
			var sb = new StringBuilder();
			using (var writer = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
			{
				writer.WriteStartElement("HelpItems");
				foreach (var row in rows)
				{
					writer.WriteStartElement("HelpItem");
					writer.WriteAttributeString("Id", row.Id);
					writer.WriteAttributeString("Link", row.TranslationLink);
					writer.WriteAttributeString("Language", row.Language);
					writer.WriteElementString("Question", row.Question);
					using (var answer = XmlReader.Create(new StringReader(WikiToAnswerXml(row.Answer))))
						writer.WriteNode(answer, false);
					writer.WriteEndElement();
				}
				writer.WriteEndElement();
			}
			return sb.ToString();
		}

		/// <summary>The help browser's page: the selected topic (or a single match) open, the others as links.</summary>
		public string HelpXmlToBrowserHtml(string xml, string initialSelectionLink, bool canEdit)
		{
			return Transform(xml, ("selection", initialSelectionLink ?? ""), ("canEdit", canEdit ? "1" : ""));
		}

		/// <summary>The page of an answer alone, as a guide shows it.</summary>
		public string HelpXmlToBrowserHtml(string answerXml) => Transform(answerXml);

		/// <summary>A page with every topic open, to save as a file.</summary>
		public string HelpXmlToExportHtml(string xml) => Transform(xml, ("export", "1"));

		private string Transform(string xml, params (string name, string value)[] parameters)
		{
			var args = new XsltArgumentList();
			args.AddParam("language", "", Language);
			args.AddParam("fallback", "", FallbackLanguage);
			args.AddParam("rtl", "", RightToLeft ? "1" : "");
			foreach (var p in parameters)
				args.AddParam(p.name, "", p.value);
			var sb = new StringBuilder();
			using (var writer = new StringWriter(sb))
				toHtml.Transform(XmlReader.Create(new StringReader(xml)), args, writer);
			return sb.ToString();
		}

		/// <summary>Targets that open the tooltip with the id of their query (http://somehost/showtooltip.php?id).</summary>
		public bool IsEventTargetShowTooltip(BeforeNavigateEventArgs e) => StringUtils.ParseUrl(e.Target, "showtooltip.php", out _);

		public bool IsEventTargetHideTooltip(BeforeNavigateEventArgs e) => StringUtils.ParseUrl(e.Target, "hidetooltip.php", out _);

		/// <summary>Opens or closes the tooltip a link names; other targets are left to the form.</summary>
		public void HandleBrowserNavigate(HtmlEditorAdaptor editor, BeforeNavigateEventArgs e)
		{
			bool show = StringUtils.ParseUrl(e.Target, "showtooltip.php", out string id);
			if (!show && !StringUtils.ParseUrl(e.Target, "hidetooltip.php", out id))
				return;
			e.Cancel = true;
			editor.DocumentHTML?.GetElementByID(id)?.style.SetAttribute("display", show ? "inline" : "none", 0);
		}
	}
}
