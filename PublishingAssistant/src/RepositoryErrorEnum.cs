/*
 * None is zero, so the default value means no repository error.
 */
namespace PublishingAssistant
{
	public enum RepositoryErrorEnum
	{
		None,
		RemoteMissing,
		RemoteCorrupted,
		LocalMissing,
		LocalCorrupted
	}
}
