// Replacement of outside code: the icons of note tags, the icon kind of a note's status, and the filter of a
// list of notes, written from their callers in this repo (005 ProjectComments/CommentEditorForm.cs,
// CommentUtilsUI.cs, CommentHtmlBuilderUI.cs, Filters/ThreadDefineFilterForm.cs).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using Paratext.Data.Filters;
using Paratext.Data.ProjectComments.Filters;
using Paratext.Data.ProjectComments.TagIcons;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Data.ProjectComments.TagIcons
{
	/// <summary>Where a tag's icon is shown: beside a note (Tag), in the text (Text), or large (BigIcon, a note assigned to the user).</summary>
	public enum TagIconType
	{
		Tag,
		Text,
		BigIcon,
	}

	/// <summary>The images of a tag's icon.</summary>
	public interface ITagIcon
	{
		/// <summary>The icon in colour (for lists of tags).</summary>
		Image ColorIcon { get; }

		/// <summary>The image of the icon where it is shown.</summary>
		object GetIcon(TagIconType iconType);

		/// <summary>The file of the image of the icon where it is shown (for pages).</summary>
		string IconFile(TagIconType iconType);
	}

	/// <summary>
	/// The icons of tags: a PNG file "name.png" (or "name_Text.png", "name_BigIcon.png") in the "TagIcons" folder of the
	/// projects folder. A missing file gives a blank image (the host's icon set is not in the repository).
	/// </summary>
	public static class TagIconManager
	{
		public static ITagIcon GetIcon(string iconName, ScrText scrText) => new FileTagIcon(iconName);

		public static ITagIcon GetIcon(string iconName, Enum<ProjectType> projectType) => new FileTagIcon(iconName);

		private sealed class FileTagIcon : ITagIcon
		{
			private readonly string iconName;

			public FileTagIcon(string iconName)
			{
				this.iconName = iconName ?? "";
			}

			public Image ColorIcon => (Image)GetIcon(TagIconType.Tag);

			public object GetIcon(TagIconType iconType)
			{
				string file = IconFile(iconType);
				return File.Exists(file) ? Image.FromFile(file) : new Bitmap(16, 16);
			}

			public string IconFile(TagIconType iconType) => Path.Combine(ScrTextCollection.SettingsDirectory ?? "", "TagIcons",
				iconName + (iconType == TagIconType.Tag ? "" : "_" + iconType) + ".png");
		}
	}
}

namespace Paratext.Data.ProjectComments
{
	public static class CommentUtils
	{
		/// <summary>How a note of the status and assignment is shown: resolved as text, assigned to the user large, else as a tag.</summary>
		public static TagIconType GetIconType(Enum<NoteStatus> status, string assignedUser, ScrText scrText)
		{
			if ((NoteStatus)status == NoteStatus.Resolved)
				return TagIconType.Text;
			return !string.IsNullOrEmpty(assignedUser) && assignedUser == scrText.User.Name ? TagIconType.BigIcon : TagIconType.Tag;
		}

		public static TagIconType GetIconType(this NoteStatus status, string assignedUser, ScrText scrText) =>
			GetIconType((Enum<NoteStatus>)status, assignedUser, scrText);
	}
}

namespace Paratext.Data.Filters
{
	/// <summary>The verses a list of notes starts with.</summary>
	public enum FactoryLocationFilterType
	{
		AllVerses,
		/// <summary>The verses the notes pane shows (those of the current chapter).</summary>
		NotesPane,
		CurrentBook,
		CurrentChapter,
	}
}

namespace Paratext.Data.ProjectComments.Filters
{
	/// <summary>A tag of one of the projects of a list of notes.</summary>
	public class ProjectTag
	{
		public ProjectTag(CommentTag tag, ScrText scrText)
		{
			Tag = tag;
			ScrText = scrText;
		}

		public CommentTag Tag { get; }
		public ScrText ScrText { get; }
		public string Name => Tag.Name;
	}

	/// <summary>The dates a date filter accepts.</summary>
	public class DateRange
	{
		public DateRange(DateFilter.DateTypes dateType, DateTimeOffset startDate, DateTimeOffset endDate)
		{
			DateType = dateType;
			StartDate = startDate;
			EndDate = endDate;
		}

		public DateFilter.DateTypes DateType { get; }
		public DateTimeOffset StartDate { get; }
		public DateTimeOffset EndDate { get; }
	}

	/// <summary>
	/// The filter of a list of notes: the filter the user defines (text, status, tags, users, dates, as the settings of
	/// a CustomCompoundFilter) and the verses shown.
	/// </summary>
	public class ThreadFilterSelectionAdapter : FilterSelectionAdapter<CommentThread>
	{
		private readonly Func<LocationFilter<CommentThread>, List<ScrText>, IEnumerable<CustomFilterManager<CustomCompoundFilter>>, CustomCompoundFilter, IDefineFilterForm> createDefineFilterForm;

		public ThreadFilterSelectionAdapter(List<ScrText> scrTexts,
			Func<LocationFilter<CommentThread>, List<ScrText>, IEnumerable<CustomFilterManager<CustomCompoundFilter>>, CustomCompoundFilter, IDefineFilterForm> createDefineFilterForm)
			: base(scrTexts)
		{
			this.createDefineFilterForm = createDefineFilterForm;
		}

		/// <summary>The filter the user defined (the settings of the current compound filter).</summary>
		public CustomCompoundFilter CustomCompoundFilter
		{
			get => ConvertFromFilter(CompoundFilter);
			set => CompoundFilter = ConvertToFilter(value ?? new CustomCompoundFilter());
		}

		/// <summary>The verses the list starts with.</summary>
		public FactoryLocationFilterType FactoryLocationFilter { get; set; }

		protected internal override string AllItemsDescription => NetLoc.Localizer.Str("All notes");

		protected internal override string CompoundFiltersTooltip => NetLoc.Localizer.Str("Show the notes that match a filter");

		protected override string CompoundFilterAdapterKey => "NotesFilter";

		protected override IEnumerable<VerseRef> GetRefForItem(CommentThread item) => item.AllReferencedVerses();

		protected override string GetScrTextNameForItem(CommentThread item) => item.ScrTextName;

		protected internal override CompoundFilter<CommentThread> ConvertToFilter(CustomCompoundFilter filter) =>
			new CompoundFilter<CommentThread>(filter.IsFactoryFilter, null, filter.Description, new SettingsFilter(filter));

		protected internal override CustomCompoundFilter ConvertFromFilter(CompoundFilter<CommentThread> filter) =>
			filter?.GetFilterComponent<SettingsFilter>()?.Filter ?? new CustomCompoundFilter { Description = filter?.Description ?? "" };

		protected override IEnumerable<CompoundFilter<CommentThread>> GetFactoryFilters()
		{
			yield return ConvertToFilter(new CustomCompoundFilter { Description = AllItemsDescription, IsFactoryFilter = true });
			var unresolved = new CustomCompoundFilter { Description = NetLoc.Localizer.Str("Unresolved notes"), IsFactoryFilter = true };
			unresolved.Settings.Add(new FilterSetting("status", StatusFilter.StatusTypes.Unresolved.ToString()));
			yield return ConvertToFilter(unresolved);
		}

		protected internal override IDefineFilterForm GetDefineFilterForm(IEnumerable<CustomFilterManager<CustomCompoundFilter>> filterManagers,
			CustomCompoundFilter filter) => createDefineFilterForm(LocationFilter, scrTexts, filterManagers, filter);

		/// <summary>The settings of a user's filter as a part of a compound filter.</summary>
		private sealed class SettingsFilter : FilterComponent<CommentThread>
		{
			public SettingsFilter(CustomCompoundFilter filter)
			{
				Filter = filter;
			}

			public CustomCompoundFilter Filter { get; }
		}

		/// <summary>Whether the thread passes every part of the filter.</summary>
		public bool Accept(CommentThread thread)
		{
			foreach (var setting in CustomCompoundFilter.Settings)
			{
				switch (setting.Name)
				{
					case "findText":
						if (!thread.Comments.Any(c => (c.Contents?.InnerText ?? "").IndexOf(setting.Value, StringComparison.CurrentCultureIgnoreCase) >= 0))
							return false;
						break;
					case "status":
						if (!AcceptStatus(thread, EnumUtils.ParseString<StatusFilter.StatusTypes>(setting.Value)))
							return false;
						break;
					case "tags":
						var tags = GetTagsFromSetting(setting).Select(t => t.Id).ToList();
						if (!thread.TagIds.Any(tags.Contains))
							return false;
						break;
					case "users":
						var users = GetUsersFromSetting(setting, out var userType).ToList();
						if (!AcceptUser(thread, userType, users))
							return false;
						break;
					case "date":
						var dates = GetDatesFromSetting(setting);
						var date = dates.DateType == DateFilter.DateTypes.Created ? thread.Comments[0].DateTime : thread.LastComment.DateTime;
						if (date.Date < dates.StartDate.Date || date.Date > dates.EndDate.Date)
							return false;
						break;
				}
			}
			return GetRefForItem(thread).Any(LocationFilter.AcceptReference);
		}

		public bool AcceptReference(VerseRef verseRef) => LocationFilter.AcceptReference(verseRef);

		private static bool AcceptStatus(CommentThread thread, StatusFilter.StatusTypes status)
		{
			switch (status)
			{
				case StatusFilter.StatusTypes.Unresolved: return thread.Status != NoteStatus.Resolved;
				case StatusFilter.StatusTypes.Resolved: return thread.Status == NoteStatus.Resolved;
				case StatusFilter.StatusTypes.Unreviewed: return thread.SharedStatus == "unreviewed";
				case StatusFilter.StatusTypes.Accepted: return thread.SharedStatus == "accepted";
				case StatusFilter.StatusTypes.Declined: return thread.SharedStatus == "declined";
				default: return true;
			}
		}

		private static bool AcceptUser(CommentThread thread, UserFilter.UserActionType userType, List<string> users)
		{
			switch (userType)
			{
				case UserFilter.UserActionType.AssignedTo: return users.Contains(thread.AssignedUser);
				case UserFilter.UserActionType.WrittenBy: return thread.Comments.Any(c => users.Contains(c.User));
				case UserFilter.UserActionType.RepliedTo: return thread.Comments.Skip(1).Any(c => users.Contains(c.User));
				default: return true;
			}
		}

		/// <summary>The tags of the projects, each once by name.</summary>
		public static IEnumerable<ProjectTag> GetTags(List<ScrText> scrTexts) =>
			scrTexts.SelectMany(s => CommentTags.Get(s).GetAllTags(false, false, false).Select(t => new ProjectTag(t, s)))
				.GroupBy(t => t.Name).Select(g => g.First());

		public static FilterSetting CreateTagSetting(IEnumerable<CommentTag> tags) =>
			new FilterSetting("tags", string.Join(";", tags.Where(t => t != null).Select(t => t.Id + ":" + t.Name + ":" + t.Icon)));

		public static IEnumerable<CommentTag> GetTagsFromSetting(FilterSetting setting) =>
			setting.Value.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(t => t.Split(':'))
				.Select(p => new CommentTag(int.Parse(p[0]), p.Length > 1 ? p[1] : "", p.Length > 2 ? p[2] : ""));

		public static FilterSetting CreateUserSetting(UserFilter.UserActionType userType, IEnumerable<string> users) =>
			new FilterSetting("users", userType + "|" + string.Join("|", users));

		public static IEnumerable<string> GetUsersFromSetting(FilterSetting setting, out UserFilter.UserActionType userType)
		{
			string[] parts = setting.Value.Split('|');
			userType = EnumUtils.ParseString<UserFilter.UserActionType>(parts[0]);
			return parts.Skip(1).ToList();
		}

		public static FilterSetting CreateDateSetting(DateFilter.DateTypes dateType, DateTimeOffset start, DateTimeOffset end) =>
			new FilterSetting("date", dateType + "|" + start.ToString("o") + "|" + end.ToString("o"));

		public static DateRange GetDatesFromSetting(FilterSetting setting)
		{
			string[] parts = setting.Value.Split('|');
			if (parts.Length < 3)
				return null;
			return new DateRange(EnumUtils.ParseString<DateFilter.DateTypes>(parts[0]), DateTimeOffset.Parse(parts[1]), DateTimeOffset.Parse(parts[2]));
		}
	}
}
