// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
using System;
using System.Collections.Generic;
using System.Linq;

namespace InDesign
{
	public partial class Documents
	{
		/// <summary>
		/// A new document with one page, the host's default styles, swatches, layer and master,
		/// its page size and margins from the preset (else the application's document settings).
		/// </summary>
		public Document Add(bool ShowingWindow = true, DocumentPreset DocumentPreset = null, object WithProperties = null)
		{
			var document = AddNew(new Document { Visible = ShowingWindow });
			var preset = DocumentPreset ?? (Owner as Application)?.DocumentPresets.Items.FirstOrDefault();
			var settings = (Owner as Application)?.DocumentPreferences;
			document.DocumentPreferences.FacingPages = settings?.FacingPages ?? preset?.FacingPages ?? true;
			document.DocumentPreferences.PageWidth = Number(DocumentPreset, nameof(DocumentPreset.PageWidth), settings?.PageWidth ?? 612.0);
			document.DocumentPreferences.PageHeight = Number(DocumentPreset, nameof(DocumentPreset.PageHeight), settings?.PageHeight ?? 792.0);
			var margins = document.MarginPreferences;
			margins.Top = Number(preset, nameof(margins.Top), 36.0);
			margins.Bottom = Number(preset, nameof(margins.Bottom), 36.0);
			margins.Left = Number(preset, nameof(margins.Left), 36.0);
			margins.Right = Number(preset, nameof(margins.Right), 36.0);
			margins.ColumnCount = (int)Number(preset, nameof(margins.ColumnCount), 1);
			margins.ColumnGutter = Number(preset, nameof(margins.ColumnGutter), 12.0);
			document.SetUpDefaults();
			return document;
		}

		private static double Number(ModelObject settings, string name, double otherwise) =>
			settings != null && settings.TryGetValue(name, out var value) && value != null ? System.Convert.ToDouble(value) : otherwise;
	}

	public partial class Document
	{
		internal void SetUpDefaults()
		{
			ParagraphStyles.AddNew(new ParagraphStyle { Name = "[No Paragraph Style]" });
			ParagraphStyles.AddNew(new ParagraphStyle { Name = "[Basic Paragraph]" });
			CharacterStyles.AddNew(new CharacterStyle { Name = "[None]" });
			foreach (var name in new[] { "[None]", "[Basic Text Frame]", "[Basic Graphics Frame]" })
				ObjectStyles.AddNew(new ObjectStyle { Name = name });
			foreach (var name in new[] { "None", "Paper", "Black", "Registration" })
				Swatches.AddNew(new Swatch()).Set(name, nameof(Swatch.Name));
			var layer = Layers.AddNew(new Layer());
			layer.Name = "Layer 1";
			var master = MasterSpreads.AddNew(new MasterSpread());
			master.Named("A-Master");
			master.Pages.Add();
			// Facing pages: the master is a spread of a left and a right page
			if (DocumentPreferences.FacingPages)
			{
				master.Pages.Items[0].SetSide(idPageSideOptions.idLeftHand);
				master.Pages.Add().SetSide(idPageSideOptions.idRightHand);
			}
			Pages.Add();
		}
	}

	/// <summary>The pages of a document, a spread or a master spread.</summary>
	public partial class Pages
	{
		internal override IList<Page> Items =>
			Owner is Spread spread && spread.OwnerDocument != null
				? spread.OwnerDocument.Pages.Items.Where(p => p.Owner == spread).ToList()
				: base.Items;

		/// <summary>A new page at the end of the document (or of the master), in a spread of its own or its facing page's.</summary>
		public Page Add(idLocationOptions At = idLocationOptions.idAtEnd, object Reference = null, object WithProperties = null)
		{
			var document = Owner as Document ?? (Owner as Spread)?.OwnerDocument;
			if (document != null && Owner is Spread)
				return document.Pages.Add(At, Reference, WithProperties);
			var page = new Page();
			int at = base.Items.Count;
			if (At == idLocationOptions.idAtBeginning)
				at = 0;
			else if (Reference is Page reference && base.Items.Contains(reference))
				at = base.Items.IndexOf(reference) + (At == idLocationOptions.idBefore ? 0 : 1);
			Insert(at, page);
			if (document != null)
			{
				// Facing pages: a right-hand page after the first joins the left-hand page before it in its spread
				page.Owner = at > 0 && at % 2 == 0 && document.DocumentPreferences.FacingPages ? base.Items[at - 1].Owner : document.Spreads.AddNew(new Spread());
				page.AppliedMaster = document.MasterSpreads.Items.FirstOrDefault();
				document.Repaginate();
			}
			var margins = document?.MarginPreferences;
			page.MarginPreferences.Top = margins?.Top ?? 36.0;
			page.MarginPreferences.Bottom = margins?.Bottom ?? 36.0;
			page.MarginPreferences.Left = margins?.Left ?? 36.0;
			page.MarginPreferences.Right = margins?.Right ?? 36.0;
			page.MarginPreferences.ColumnCount = margins?.ColumnCount ?? 1;
			page.MarginPreferences.ColumnGutter = margins?.ColumnGutter ?? 12.0;
			if (document == null)
				page.Named("A");
			return page;
		}

		/// <summary>Pages are named by their number (in a book, on from its documents before); the document's odd pages are right-hand pages.</summary>
		internal void Renumber()
		{
			var pages = base.Items;
			int first = (Owner as Document)?.FirstPageNumber() ?? 1;
			for (int i = 0; i < pages.Count; i++)
			{
				pages[i].Named((first + i).ToString());
				pages[i].SetSide(i % 2 == 0 ? idPageSideOptions.idRightHand : idPageSideOptions.idLeftHand);
			}
		}
	}

	public partial class Page
	{
		internal void Named(string name) => Set(name, nameof(Name));
		internal void SetSide(idPageSideOptions side) => Set(side, nameof(Side));

		public int DocumentOffset => (OwnerDocument?.Pages.Items.IndexOf(this)).GetValueOrDefault();

		/// <summary>The page's bounds: top, left, bottom, right, from the document's page size.</summary>
		public object Bounds => PageBounds.Cast<object>().ToArray();

		internal double[] PageBounds
		{
			get
			{
				var preferences = OwnerDocument?.DocumentPreferences;
				double width = preferences == null || preferences.PageWidth == 0 ? 612 : preferences.PageWidth;
				double height = preferences == null || preferences.PageHeight == 0 ? 792 : preferences.PageHeight;
				return new double[] { 0, 0, height, width };
			}
		}

		/// <summary>
		/// Places a file on the page with its top left at a point: a text file in a new text frame
		/// as wide as the page's first column (its edges measured from the left margin), anything else
		/// as a graphic in a new rectangle. It answers what was placed.
		/// </summary>
		public object Place(string FileName, object PlacePoint = null, object DestinationLayer = null, bool ShowingOptions = false, bool Autoflowing = false, object WithProperties = null)
		{
			var margins = MarginPreferences;
			bool text = TaggedText.IsText(FileName);
			PageItem frame = text ? (PageItem)TextFrames.Add(DestinationLayer) : Rectangles.Add(DestinationLayer);
			var edges = text ? ((object[])margins.ColumnsPositions).Select(System.Convert.ToDouble).ToArray() : new[] { 0, PageBounds[3] - margins.Left - margins.Right };
			frame.ItemBounds = new double[] { margins.Top, margins.Left + edges[0], PageBounds[2] - margins.Bottom, margins.Left + edges[1] };
			if (PlacePoint != null)
				frame.Move(PlacePoint);
			return frame.Place(FileName, ShowingOptions, WithProperties);
		}

		/// <summary>The page goes with the items on it (a story's text runs on in the frames left).</summary>
		public override void Delete()
		{
			var document = OwnerDocument;
			foreach (var item in PageItemTree.Direct(this).ToList())
				item.Delete();
			base.Delete();
			if ((Owner as Spread)?.Pages.Count == 0)
				((Spread)Owner).Delete();
			document?.Repaginate();
		}
	}

	public partial class Spread
	{
		/// <summary>A spread's parent is its document.</summary>
		public new Document Parent => (Document)Owner;
	}

	public partial class MasterSpread
	{
		internal void Named(string name)
		{
			Set(name, nameof(Name));
			Set(name.Split('-')[0], nameof(NamePrefix));
			Set(name.Contains("-") ? name.Substring(name.IndexOf('-') + 1) : name, nameof(BaseName));
		}
	}

	public partial class TextFrames
	{
		/// <summary>A new empty frame with a story of its own (a document's new frames go on its first page).</summary>
		public TextFrame Add(object Layer = null, idLocationOptions At = idLocationOptions.idUnknown, object Reference = null, object WithProperties = null)
		{
			var frame = Added(new TextFrame(), Layer);
			var story = new Story();
			frame.OwnerDocument?.Stories.AddNew(story);
			story.Frames.Add(frame);
			frame.Set(story, nameof(TextFrame.ParentStory));
			return frame;
		}
	}

	public partial class Stories
	{
		/// <summary>The stories that still have a frame.</summary>
		internal override IList<Story> Items => base.Items.Where(s => s.FirstFrame != null).ToList();
	}

	public partial class TextFrame
	{
		/// <summary>The geometric bounds as numbers: top, left, bottom, right.</summary>
		internal double[] Bounds => ItemBounds;

		/// <summary>The stretch of its story that the frame shows (see Story.Compose).</summary>
		internal TextRange Shown
		{
			get
			{
				var span = ParentStory.Compose().Shown(this);
				return TextRange.Make<Text>(ParentStory, span.Item1, span.Item2);
			}
		}

		public object Contents
		{
			get => Shown.ContentText;
			set => Shown.Contents = value as string ?? value?.ToString() ?? "";
		}

		public Characters Characters => Shown.Characters;
		public Words Words => Shown.Words;
		public Lines Lines => Shown.Lines;
		/// <summary>A frame after the end of its story's text shows no paragraph nor text column.</summary>
		public Paragraphs Paragraphs => PastItsText ? new Paragraphs() : Shown.Paragraphs;
		public InsertionPoints InsertionPoints => Shown.InsertionPoints;
		public TextStyleRanges TextStyleRanges => Shown.TextStyleRanges;
		public TextColumns TextColumns => PastItsText ? new TextColumns() : Shown.TextColumns;
		private bool PastItsText => Shown.TextStart >= ParentStory.Text.Length;
		public Texts Texts => Shown.Texts;
		/// <summary>The last frame of a story overflows when some of the text finds no room.</summary>
		public bool Overflows => ParentStory.Frames.LastOrDefault(f => !f.Deleted) == this && ParentStory.Overflows;

		/// <summary>Places a file in the frame: its text becomes the story's text.</summary>
		public override object Place(string FileName, bool ShowingOptions = false, object WithProperties = null) =>
			ParentStory.Place(FileName, ShowingOptions, WithProperties);

		public object PreviousTextFrame
		{
			get => ParentStory.Frames.TakeWhile(f => f != this).LastOrDefault();
			set => Thread(value as TextFrame, this);
		}

		public object NextTextFrame
		{
			get => ParentStory.Frames.SkipWhile(f => f != this).Skip(1).FirstOrDefault();
			set => Thread(this, value as TextFrame);
		}

		public TextFrame StartTextFrame => ParentStory.FirstFrame;
		/// <summary>The frame's place in its story's thread, from 0.</summary>
		public new int TextFrameIndex => ParentStory.Frames.Where(f => !f.Deleted).ToList().IndexOf(this);
		public TextFrame EndTextFrame => ParentStory.Frames.Last();

		/// <summary>
		/// Links two frames: the second frame's story (with its text) joins the first frame's
		/// story after it. Linking to nothing cuts the thread after the first frame.
		/// </summary>
		private static void Thread(TextFrame first, TextFrame second)
		{
			if (first == null || second == null)
			{
				var frame = first ?? second;
				var story = frame.ParentStory;
				int at = story.Frames.IndexOf(frame) + (first != null ? 1 : 0);
				var rest = story.Frames.Skip(at).ToList();
				if (rest.Count == 0)
					return;
				story.Frames.RemoveRange(at, rest.Count);
				var newStory = new Story();
				frame.OwnerDocument?.Stories.AddNew(newStory);
				foreach (var f in rest)
					f.JoinStory(newStory);
				return;
			}
			var joined = second.ParentStory;
			var target = first.ParentStory;
			if (joined == target)
				return;
			target.Replace(target.Text.Length, 0, joined.Text);
			int index = target.Frames.IndexOf(first) + 1;
			foreach (var f in joined.Frames.ToList())
			{
				target.Frames.Insert(index++, f);
				f.Set(target, nameof(ParentStory));
			}
			joined.Frames.Clear();
		}

		private void JoinStory(Story story)
		{
			story.Frames.Add(this);
			Set(story, nameof(ParentStory));
		}

		public override void Delete()
		{
			base.Delete();
			ParentStory.Frames.Remove(this);
		}
	}
}
