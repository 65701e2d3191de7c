using Paratext.Data.Users;

namespace PublishingAssistant
{
	public sealed class PARegistrationInfo : ParatextRegistrationInfo
	{
		protected override bool AcceptLicense(UserLicenseFlags licenseFlags)
		{
			// Returning true accepts any licence flags without showing the user a prompt.
			return true;
		}
	}
}
