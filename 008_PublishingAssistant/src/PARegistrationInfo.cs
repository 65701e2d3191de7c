/*
 * Accepts a registration only when its license flags include ParatextPro.
 */
using Paratext.Data.Users;

namespace PublishingAssistant
{
	public sealed class PARegistrationInfo : ParatextRegistrationInfo
	{
		protected override bool AcceptLicense(UserLicenseFlags licenseFlags)
		{
			return licenseFlags.HasFlag(UserLicenseFlags.ParatextPro);
		}
	}
}
