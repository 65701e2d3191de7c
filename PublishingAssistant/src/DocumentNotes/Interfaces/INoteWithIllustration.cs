/*
 * Lets a note take an illustration group and return that group as placed in a study note.
 */
using PublishingAssistant.Geometry;
using PublishingAssistant.Illustrations;


namespace PublishingAssistant.DocumentNotes.Interfaces
{
	interface INoteWithIllustration
	{
		IllustrationGroupInStudyNote InsertGroup(IllustrationGroup group, IllustrationInfo info, Extensions.IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, OperationOptions options);
	}
}
