// Replacement of outside code: the user's registration, written from the callers in this repo
// (RegistrationInfo.DefaultUser.IsValid/Name/..., RegistrationInfo.UserName/IsValid, ParatextRegistrationInfo).
// Licence check stand-in: it validates no registration code and makes none. The user is not registered
// unless a test's own call to RegistrationInfo.SetRegistration gives a registration; no program path calls it.
using System;

namespace Paratext.Data.Users
{
	/// <summary>Licence kinds a registration may carry.</summary>
	[Flags]
	public enum UserLicenseFlags
	{
		None = 0,
		Paratext = 1,
		ParatextPro = 2,
		PublishingAssistant = 4,
	}

	/// <summary>A registered (or unregistered) user.</summary>
	public class ParatextUser
	{
		public ParatextUser(string name, string registrationCode = "", string emailAddress = "", string supportPerson = "",
			UserLicenseFlags licenses = UserLicenseFlags.None, bool isPAApproved = false)
		{
			Name = name ?? "";
			RegistrationCode = registrationCode ?? "";
			EmailAddress = emailAddress ?? "";
			SupportPerson = supportPerson ?? "";
			Licenses = licenses;
			IsPAApproved = isPAApproved;
		}

		/// <summary>Nobody: the user of a machine with no registration.</summary>
		public static readonly ParatextUser Unregistered = new ParatextUser("");

		public string Name { get; internal set; }
		public string RegistrationCode { get; }
		public string EmailAddress { get; internal set; }
		public string SupportPerson { get; internal set; }
		public UserLicenseFlags Licenses { get; }
		/// <summary>The registry says the user was trained to use the publishing program.</summary>
		public bool IsPAApproved { get; }

		/// <summary>Registered, and the program's registration rules accept the registration's licences.</summary>
		public bool IsValid => Name.Length > 0 && RegistrationInfo.Implementation.Accepts(this);

		public override string ToString() => Name;
	}

	/// <summary>The data a registration is changed with.</summary>
	public class RegistrationData
	{
		public RegistrationData(string name, string registrationCode)
		{
			Name = name;
			RegistrationCode = registrationCode;
		}

		public string Name { get; }
		public string RegistrationCode { get; }
		public string Email { get; set; }
		public string SupporterName { get; set; }
	}

	/// <summary>
	/// The registration of this machine's user. The program sets Implementation to its own rules (which
	/// licences it accepts); DefaultUser is the registered user, or Unregistered.
	/// </summary>
	public abstract class RegistrationInfo
	{
		private static RegistrationInfo implementation = new ParatextRegistrationInfo();
		private static ParatextUser user = ParatextUser.Unregistered;

		/// <summary>The registration rules in force.</summary>
		public static RegistrationInfo Implementation
		{
			get => implementation;
			set => implementation = value ?? new ParatextRegistrationInfo();
		}

		/// <summary>The registered user (Unregistered when there is no registration).</summary>
		public static ParatextUser DefaultUser => user;

		public static bool IsValid => DefaultUser.IsValid;
		public static string UserName => DefaultUser.Name;
		public static string EmailAddress => DefaultUser.EmailAddress;
		public static string RegistrationCode => DefaultUser.RegistrationCode;
		public static string SupportPerson => DefaultUser.SupportPerson;

		/// <summary>
		/// Gives the machine a registration. For tests' own calls: no path of the programs calls it, and it
		/// checks nothing, so it is no way to register.
		/// </summary>
		public static void SetRegistration(ParatextUser registeredUser)
		{
			user = registeredUser ?? ParatextUser.Unregistered;
		}

		/// <summary>
		/// Changes the e-mail address and supporter of the current registration. The name and code must be
		/// those of the registration; nothing else (and no validity) changes.
		/// </summary>
		public static void ChangeRegistrationData(RegistrationData data)
		{
			if (data == null || user.Name.Length == 0 || data.Name != user.Name || data.RegistrationCode != user.RegistrationCode)
				return;
			user.EmailAddress = data.Email ?? user.EmailAddress;
			user.SupportPerson = data.SupporterName ?? user.SupportPerson;
		}

		internal bool Accepts(ParatextUser registeredUser) => AcceptLicense(registeredUser.Licenses);

		/// <summary>Whether a registration with these licences may use the program.</summary>
		protected abstract bool AcceptLicense(UserLicenseFlags licenseFlags);
	}

	/// <summary>The standard rules: any registration that carries a licence.</summary>
	public class ParatextRegistrationInfo : RegistrationInfo
	{
		protected override bool AcceptLicense(UserLicenseFlags licenseFlags) => licenseFlags != UserLicenseFlags.None;
	}
}
