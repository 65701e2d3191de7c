// Replacement of outside code: a project's users, their roles, and its licence, written from the callers
// in this repo (scrText.Permissions.*, ProjectPermissionManager, ProjectLicense).
// Licence check stand-in: licences come from the registry server, which is never reachable here, so no
// project has a licence (ProjectLicenseType.NoLicense) unless a caller hands one to UpdateLicense.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using SIL.Scripture;

namespace Paratext.Data.Users
{
	public enum UserRoles
	{
		None,
		Observer,
		Consultant,
		TranslatorTeamMember,
		Administrator,
	}

	public enum ProjectLicenseType
	{
		NoLicense,
		Limited,
		Basic,
		Full,
	}

	public static class ProjectLicenseTypeExtensions
	{
		/// <summary>Registered with a licence (of any kind but none).</summary>
		public static bool IsValidRegisteredProject(this ProjectLicenseType type) => type != ProjectLicenseType.NoLicense;
	}

	/// <summary>Which permissions an edit check looks at.</summary>
	public enum PermissionSet
	{
		Merged,
		Owned,
		/// <summary>Permissions given by hand (not by the project's plan).</summary>
		Manual,
		/// <summary>What the user may do in the view being shown.</summary>
		View,
	}

	/// <summary>A project's licence (from the registry server).</summary>
	public class ProjectLicense
	{
		public ProjectLicense(HexId projectId, ProjectLicenseType type)
		{
			ProjectId = projectId;
			Type = type;
		}

		public HexId ProjectId { get; }
		public ProjectLicenseType Type { get; }
	}

	/// <summary>A user of a project and the books (all when none are named) the user may edit.</summary>
	public class UserPermission
	{
		public UserPermission(string name, UserRoles role)
		{
			Name = name;
			Role = role;
		}

		public string Name { get; }
		public string UserName => Name;
		public UserRoles Role { get; set; }
		public HashSet<int> EditableBooks { get; } = new HashSet<int>();
	}

	/// <summary>
	/// The users of a project and their roles, kept in ProjectUserAccess.xml in the project folder
	/// (&lt;ProjectUserAccess&gt;&lt;User Name=".." Role=".." Books="RUT JON"/&gt;...). A project without the file
	/// has no users defined: the registered user works on it as its administrator.
	/// </summary>
	public class ProjectPermissionManager
	{
		public const string FileName = "ProjectUserAccess.xml";
		private readonly ScrText scrText;
		private readonly List<UserPermission> users = new List<UserPermission>();

		public ProjectPermissionManager(ScrText scrText)
		{
			this.scrText = scrText;
			string file = Path.Combine(scrText.Directory, FileName);
			if (!File.Exists(file))
				return;
			foreach (var element in XDocument.Load(file).Root.Elements("User"))
			{
				Enum.TryParse((string)element.Attribute("Role"), out UserRoles role);
				var user = new UserPermission((string)element.Attribute("Name"), role);
				foreach (string book in ((string)element.Attribute("Books") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
					user.EditableBooks.Add(Canon.BookIdToNumber(book));
				users.Add(user);
			}
		}

		public ProjectLicense License { get; private set; }

		public ProjectLicenseType LicenseType => License?.Type ?? ProjectLicenseType.NoLicense;

		public bool HasPermissionsDefined => users.Count > 0;

		public IEnumerable<UserPermission> Users => users;

		private string Me => scrText.User.Name;

		/// <summary>The registered user's role: from the file, or administrator of a project without users.</summary>
		public UserRoles MyRole
		{
			get
			{
				if (Me.Length == 0)
					return UserRoles.None;
				if (!HasPermissionsDefined)
					return UserRoles.Administrator;
				return GetUser(Me)?.Role ?? UserRoles.None;
			}
		}

		public bool AmAdministrator => MyRole == UserRoles.Administrator || AmTemporaryAdmin;
		public bool AmConsultant => MyRole == UserRoles.Consultant;
		/// <summary>Whether a consultant has been given administrator rights for this session.</summary>
		public bool AmTemporaryAdmin { get; private set; }

		/// <summary>Gives a consultant administrator rights for this session, or takes them back.</summary>
		public void ToggleTemporaryAdmin() => AmTemporaryAdmin = !AmTemporaryAdmin && AmConsultant;
		public bool AmAdministratorOrTeamMember => MyRole == UserRoles.Administrator || MyRole == UserRoles.TranslatorTeamMember;
		public bool HaveAnyRole => MyRole != UserRoles.None;
		public bool HaveRoleNotObserver => HaveAnyRole && MyRole != UserRoles.Observer;

		/// <summary>Only projects in a shared repository are sent and received; none is here.</summary>
		public bool IsSendReceivable => false;
		public bool IsSendReceivableByUser => false;

		public UserPermission GetUser(string name) => users.FirstOrDefault(u => u.Name == name);

		public string GetAdministrator() => users.FirstOrDefault(u => u.Role == UserRoles.Administrator)?.Name ?? (HasPermissionsDefined ? null : Me);

		public bool IsAdministrator(string name) => GetUser(name)?.Role == UserRoles.Administrator || (!HasPermissionsDefined && name == Me);

		/// <summary>Whether the registered user may edit the book (or chapter): an administrator or team member of an editable project whose books are not limited, or include it.</summary>
		public bool CanEdit(int bookNum, int chapterNum = 0, ScrVers versification = null, PermissionSet set = PermissionSet.Merged)
		{
			if (!scrText.Settings.Editable || !AmAdministratorOrTeamMember)
				return false;
			var me = GetUser(Me);
			return me == null || me.Role == UserRoles.Administrator || me.EditableBooks.Count == 0 || me.EditableBooks.Contains(bookNum);
		}

		/// <summary>Whether the user may create or import the book (any book for 0): an administrator; otherwise writes why not when asked.</summary>
		public bool CanCreateOrImportBooks(int bookNum, bool showMessage)
		{
			if (AmAdministrator || (bookNum != 0 && CanEdit(bookNum)))
				return true;
			if (showMessage)
				System.Diagnostics.Trace.TraceWarning("You may not create or import books in project " + scrText.Name + ".");
			return false;
		}

		/// <summary>Editing is by whole books here.</summary>
		public bool MustEditByChapter(int bookNum, int chapterNum = 0, ScrVers versification = null) => false;

		public bool MustEditByChapter(int bookNum, ScrVers versification) => MustEditByChapter(bookNum, 0, versification);

		/// <summary>True for an administrator; for anybody else, writes why the action is refused.</summary>
		public bool WarnIfNotAdministrator()
		{
			if (AmAdministrator)
				return true;
			System.Diagnostics.Trace.TraceWarning("Only an administrator of project " + scrText.Name + " may do this.");
			return false;
		}

		/// <summary>Lets a user edit a book (giving the user the team-member role when the user has none).</summary>
		public void SetPermission(string userName, int bookNum, int chapterNum, ScrVers versification, bool canEdit)
		{
			var user = GetUser(userName);
			if (user == null)
				users.Add(user = new UserPermission(userName, UserRoles.TranslatorTeamMember));
			if (canEdit)
				user.EditableBooks.Add(bookNum);
			else
				user.EditableBooks.Remove(bookNum);
			Save();
		}

		public void SetPermission(string userName, int bookNum, int chapterNum, ScrVers versification, PermissionSet set, bool canEdit) =>
			SetPermission(userName, bookNum, chapterNum, versification, canEdit);

		/// <summary>Adds a user with the role (nothing when the user is there already).</summary>
		public void CreateUser(string userName, UserRoles role)
		{
			if (GetUser(userName) != null)
				return;
			users.Add(new UserPermission(userName, role));
			Save();
		}

		public void ChangeUserRole(string userName, UserRoles role)
		{
			var user = GetUser(userName);
			if (user == null)
				return;
			user.Role = role;
			Save();
		}

		/// <summary>Makes the registered user the administrator of a project that has no users yet.</summary>
		public void CreateFirstAdminUser()
		{
			if (HasPermissionsDefined || Me.Length == 0)
				return;
			users.Add(new UserPermission(Me, UserRoles.Administrator));
			Save();
		}

		/// <summary>Takes a licence for the project (the registry server's answer).</summary>
		public void UpdateLicense(ProjectLicense license, bool save, bool notify = false)
		{
			License = license;
		}

		public void Save()
		{
			new XDocument(new XElement("ProjectUserAccess", users.Select(u => new XElement("User",
				new XAttribute("Name", u.Name), new XAttribute("Role", u.Role),
				new XAttribute("Books", string.Join(" ", u.EditableBooks.OrderBy(b => b).Select(b => Canon.BookNumberToId(b)))))))).Save(Path.Combine(scrText.Directory, FileName));
		}
	}
}
