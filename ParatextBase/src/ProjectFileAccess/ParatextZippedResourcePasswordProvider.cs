using Paratext.Data.ProjectFileAccess;
using PtxUtils;

namespace Paratext.Base.ProjectFileAccess
{
	public class ParatextZippedResourcePasswordProvider : IZippedResourcePasswordProvider
	{
		public ParatextZippedResourcePasswordProvider() { }

		public string GetPassword()
		{
			// don't bother locking and having a static stringbuilder,
			// a very part of 2 threads calling this before it first gets cached is unlikely
			// and this only saves a very small amount of time/garbage if it is recalculated
			if (cachedValue == null)
			{
				cachedValue = StringUtils.DecryptStringFromBase64("", passwordHash);
			}
			return cachedValue;
		}

		private const string passwordHash = "ENCRYPTED_PASSWORD_PLACEHOLDER";
		string cachedValue;
	}
}
