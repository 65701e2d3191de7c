/*
 * Values start at 1, so the default value 0 names no result.
 */
namespace PublishingAssistant
{
	public enum PyResultTypes
	{
		NoProblemsLogged = 1,
		ErrorsWereLogged = 2,
		WarningsWereLogged = 3
	}
}
