using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using NetLoc;

namespace Paratext.Base.Archiving
{
	/// <summary>
	/// A problem found in an entry's metadata, with the place it was found.
	/// </summary>
	public class ValidationError
	{
		public ValidationError(string xpath, string message)
		{
			XPath = xpath;
			Message = message;
		}

		public string XPath { get; }
		public string Message { get; }
	}

	/// <summary>
	/// Which parts of the metadata are checked: the entry's own, or those and the print format.
	/// </summary>
	public enum DBLSchemaSelections
	{
		BaseMetadata,
		FormatMetadata,
	}

	/// <summary>
	/// Checks of an entry's metadata before it is archived.
	/// </summary>
	public static class EntryUtils
	{
		private static readonly string[] baseFields = { "/DBLMetadata/@id", "/DBLMetadata/type/medium" };
		private static readonly string[] formatFields =
		{
			"/DBLMetadata/format/width", "/DBLMetadata/format/height", "/DBLMetadata/format/pageCount"
		};

		/// <summary>
		/// Lists each required value that the metadata lacks or leaves empty.
		/// </summary>
		public static List<ValidationError> ValidateMetadata(string metadataXml,
			DBLSchemaSelections selection = DBLSchemaSelections.BaseMetadata)
		{
			var errors = new List<ValidationError>();
			var doc = new XmlDocument();
			try
			{
				doc.LoadXml(metadataXml);
			}
			catch (XmlException e)
			{
				errors.Add(new ValidationError("/", e.Message));
				return errors;
			}
			var required = selection == DBLSchemaSelections.FormatMetadata ? baseFields.Concat(formatFields) : baseFields;
			foreach (string xpath in required)
			{
				var node = doc.SelectSingleNode(xpath);
				if (node == null || string.IsNullOrWhiteSpace(node.InnerText))
					errors.Add(new ValidationError(xpath, Localizer.Str("A value is required")));
			}
			return errors;
		}
	}

	/// <summary>
	/// Shows fields of an entry's metadata; each field holds the text at one XPath of
	/// the metadata kept in the project workspace.
	/// </summary>
	public abstract class EditMetadataControl : UserControl
	{
		protected readonly DBLUser user;
		protected readonly bool isExistingEntry;
		protected readonly ProjectWorkspaceManager workspaceManager;
		protected XmlDocument metadata;
		private readonly TableLayoutPanel fields = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoScroll = true };

		protected EditMetadataControl(DBLUser user, bool isExistingEntry, ProjectWorkspaceManager workspaceManager)
		{
			this.user = user;
			this.isExistingEntry = isExistingEntry;
			this.workspaceManager = workspaceManager;
			Controls.Add(fields);
		}

		/// <summary>
		/// Reads the workspace's metadata and builds the fields.
		/// </summary>
		protected override void OnLoad(System.EventArgs e)
		{
			base.OnLoad(e);
			metadata = workspaceManager.GetMetadata() ?? new XmlDocument();
			CreateControls();
		}

		/// <summary>
		/// Adds the fields; a subclass adds its own after the base ones.
		/// </summary>
		protected virtual void CreateControls()
		{
		}

		/// <summary>
		/// Adds a field showing the text at the XPath of the metadata.
		/// </summary>
		protected void AddTextField(string label, string xpath)
		{
			var box = new TextBox { Dock = DockStyle.Fill, Text = metadata?.SelectSingleNode(xpath)?.InnerText ?? "" };
			fields.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
			fields.Controls.Add(box);
		}

		protected abstract List<ValidationError> FindValidationErrors();
	}

	/// <summary>
	/// The metadata fields that every DBL entry has.
	/// </summary>
	public abstract class DBLEditMetadataControl : EditMetadataControl
	{
		protected DBLEditMetadataControl(DBLUser user, bool isExistingEntry, ProjectWorkspaceManager workspaceManager)
			: base(user, isExistingEntry, workspaceManager)
		{
		}

		protected override void CreateControls()
		{
			base.CreateControls();
			AddTextField(Localizer.Str("Name"), "/DBLMetadata/identification/name");
			AddTextField(Localizer.Str("Language code"), "/DBLMetadata/language/iso");
			AddTextField(Localizer.Str("Language name"), "/DBLMetadata/language/name");
			AddTextField(Localizer.Str("Comments"), "/DBLMetadata/archiveStatus/comments");
		}

		protected override List<ValidationError> FindValidationErrors()
		{
			return EntryUtils.ValidateMetadata(metadata.OuterXml);
		}
	}
}
