/*
 * Declares one operation that inserts an illustration group into a note and returns the resulting
 * study-note group.
 */
namespace PublishingAssistant.DocumentNotes.Interfaces
{
	interface INoteWithIllustration
	{
		Illustrations.IllustrationGroupInStudyNote InsertGroup(Illustrations.IllustrationGroup group, Illustrations.IllustrationInfo info, Extensions.IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, OperationOptions options);
	}
}
