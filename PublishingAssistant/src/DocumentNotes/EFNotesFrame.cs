using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.Illustrations;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using NetLoc;
using InDesign;
using PtxUtils;

namespace PublishingAssistant.DocumentNotes
{
	/// <summary>
	/// Encapsulates an Extended Footnote (EF) note frame content with selected properties & methods
	/// </summary>
	public class EFNotesFrame : NoteFrameWithIllustration
	{
		#region Properties

	    /// <summary>
	    /// Gutter between text columns
	    /// </summary>
	    public double ColumnGutter => IDTextFrame.ColumnGutter;

	    /// <summary>
	    /// Width of a text column
	    /// </summary>
	    public double ColumnWidth => this.IDTextFrame.TextFramePreferences.IDTextColumnFixedWidth();
		#endregion

		#region Constructor

		/// <summary>
		/// Construct from necessary objects. This constructor (and base) are intended for internal
		/// creations. Use the primary <see cref="Create(IDTextFrame, OperationOptions)"/> method if
		/// there is risk the frame doesn't already have a StudyBibleFrame in its label.
		/// </summary>
		public EFNotesFrame(IDTextFrame idTextFrame, SBPage parentPage) : base(idTextFrame, parentPage, idTextFrame.Label)
		{

		}
		/// <summary>
		/// Construct from necessary objects. This constructor is intended for external creations.
		/// </summary>
		public EFNotesFrame(SBFrame sbFrame, SBPage parentPage) : base(sbFrame, parentPage)
		{

		}
		#endregion

		public override string CalculateCategorySpecificImageGroupStyleName(IllustrationInfo info)
		{
			// An empty or null category gives "<SbfName>_ImageGroup"; otherwise the result is
			// "<SbfName>_ImageGroup_cat<category>".
			string category = info.FindCategoryLabel(this);
			if (string.IsNullOrEmpty(category))
				return CalculateEFNoteImageGroupObjectStyleName();
			else
				return CalculateEFNoteImageGroupObjectStyleName() + "_cat" + category;
		}

		/// <returns>
		/// <see cref="SbfName"/>_ImageGroup
		/// </returns>
		public string CalculateEFNoteImageGroupObjectStyleName()
		{
			return SbfName + "_ImageGroup";
		}

		public override string CalculateImageAnchorParagraphStyleName()
		{
			return SbfName + "_image_anchor";
		}

		public string CalculateVerseRefCharacterStyleName()
		{
			return SbfName + "_fr";
		}

		#region Find methods

		/// <returns>
		/// all <see cref="TextMetadata"/> items of the notes in the frame that hold the note itself
		/// as opposed to the things that have been removed from the text such as illustrations
		/// anchors and its figfields
		/// </returns>
		public TextMetadata[] FindEFNotes()
		{
			// Only Note metadata with subtype "ef" is kept. Anchors and fig fields pulled from the
			// same hidden text are dropped.
			return
				IDTextFrame.ExtractTextMetadata("HiddenNote", breakingChanges)
					.Where(m => m.Type == "Note" && m.Subtype == "ef")
					.ToArray();
		}

		/// <returns>
		/// all <see cref="IllustrationGroupInEF"/> in the collection filtered to have a one-to-one
		/// relationship with any <see cref="IllustrationGroup"/> that are in this frame, in the
		/// same order as they appear in the frame
		/// </returns>
		public IllustrationGroupInEF[] FindIllustrationGroupInEFs()
		{
			// The cast throws InvalidCastException for any group that is not an
			// IllustrationGroupInEF.
			return FindIllustrationGroups().Select(grp => (IllustrationGroupInEF)grp).ToArray();
		}

		/// <returns>
		/// all assets that have a one-to-one relationship with any <see cref="IllustrationGroup"/>
		/// that are in this frame, in the same order as they appear in the frame
		/// </returns>
		public IEnumerable<Asset> FindGroupsAsAssets()
		{
			// The groups are read when enumeration starts, and the library is then queried once
			// per group as items are consumed.
			var groups = FindIllustrationGroupInEFs();
			foreach (var group in groups)
			{
				var asset = ParentSBDocument.UsedItemsLibrary(false).AssetGet(group.FullLinkID);
				yield return asset;
			}
		}

		/// <summary>
		/// Locate the last line of the first note that references the specified illustration,
		/// where the search for the next note starts searching for figfields in the note to the left
		/// of the beginning of the note with the specified figfields, and ends with the last line of
		/// this notes frame.
		/// </summary>
		/// 
		/// <param name="fullLinkID">Full ID of the image that was referenced in a note that triggered the
		/// display of the image. Also, uniquely IDs the SBFRAME. </param>
		/// <param name="info">illustration info</param>
		public Line FindLastLineOfIllustrationNote(string fullLinkID, IllustrationInfo info)
		{
			var notes = FindEFNotes();
			try
			{
				// This finds the first note that starts after the illustration's fig field. The
				// line before that note's first line is the last line of the referring note.
				var note = notes.FirstOrDefault(note => note.StartOffset.Index > info.illustrationTextMetadata.StartOffset.Index);
				// When no note follows, the last line of the paragraph that holds the fig field is
				// used.
				if (note == null)
					return info.illustrationTextMetadata.StartOffset.Paragraphs.IDFirst().Lines.IDLast();
				var firstLineOfNextNote = note.StartOffset.Lines.IDFirst();
				return this.IDTextFrame.Lines.IDPrevious(firstLineOfNextNote);
			}
			catch (COMException)
			{
				// Any COM failure gives null, and InsertGroupIntoReferringNote turns that into
				// TargetLineNotFoundInNoteException.
				return null;
			}
		}

		/// <returns>
		/// all new figures in a collection of <see cref="IllustrationInfo"/> that do not have a
		/// one-to-one relationship with any <see cref="IllustrationGroup"/> in this frame
		/// </returns>
		private IllustrationCollection FindMissingIllustrations(IllustrationCollection figFields)
		{
			// ToDictionary throws ArgumentException if two groups share a FullLinkID.
			var groupDict = FindIllustrationGroupInEFs().ToDictionary(grp => grp.FullLinkID, grp => grp);
			return new IllustrationCollection(
				figFields
					.Where(figField => !groupDict.ContainsKey(figField.key))
					.ToDictionary(kvp => kvp.key, kvp => kvp.info)
			);
		}

		/// <returns>the notes frame before or after the current notes frame (in that order of
		/// preference), or null if there is none</returns>
		EFNotesFrame FindThreadedEFNotesFrame(OperationOptions options)
		{
			// The next frame is preferred. The previous frame is used only when there is no next
			// one.
			IDTextFrame frame = this.IDTextFrame.IDNextTextFrame() ?? this.IDTextFrame.IDPreviousTextFrame();
			if (frame == null)
				return null;

			// Return the SBFRAME of that frame
			if(frame.ParentPage == null)
				throw ParentPageNullException(frame);
			SBPage frameSBPage = SBPage.Create(this.ParentSBDocument, frame.ParentPage, false, false, options);
				
			return new EFNotesFrame(frame, frameSBPage);
		}

		#endregion


		#region Manipulator methods

		/// <summary>
		/// Place a library group that is being added on top of a new page in a threaded notes frame
		/// in the same place as its corresponding note so the text can be flowed around it.
		/// </summary>
		/// <param name="group">an image and possibly a caption that is being added on top of a new page in a threaded notes frame</param>
		/// <param name="info">figfields that are being added from the source text frame</param>
		public override IllustrationGroupInStudyNote InsertGroup(IllustrationGroup group, IllustrationInfo info, IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, OperationOptions options)
		{
			// The given info is used if there is one; otherwise the fig field is looked up in this
			// frame by the group's ID.
			var figFields = info ?? FindFigField(group.FullLinkID);
			if (figFields == null)
				throw FigFieldNotFoundException(group.FullLinkID);

			var groupInEF = new IllustrationGroupInEF(ApplyCategorySpecificImageGroupObjectStyle(group, figFields), figFields);
			// Place the new group in the same place as its corresponding note
			groupInEF = InsertGroupIntoReferringNote(groupInEF, figFields, adjustCycleStatus, options);

			// Counting starts at 0, so the full recursion budget is available.
			if (IllustrationsOverlap())
				ResolveOverlappingGroups(0);

			return groupInEF;
		}

		public override IllustrationGroup ApplyCategorySpecificImageGroupObjectStyle(
			IllustrationGroup group, IllustrationInfo info)
		{
			var objectStyle = GetOrCreateCategorySpecificImageGroupObjectStyle(
				info, "ImageGroup", ObjectStyleUtilities.ConfigureEFNoteImageGroupStyle);
			group.SetAppliedObjectStyle(objectStyle.Name);
			return group;
		}

		/// <summary>
		/// Inserts an illustration at the end of the final line of the last note paragraph
		/// </summary>
		public IllustrationGroupInEF InsertIllustrationGroupInParagraph(IllustrationGroupInEF group,
			Paragraph paragraph, IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, OperationOptions options)
		{
			return InsertGroupAfterLine(group, paragraph.Lines.IDLast(), adjustCycleStatus, group.GetInfo(options), options);
		}


		/// <summary>
		/// Named Anchor Illustration in NoteFrame
		/// </summary>
		public IllustrationGroupInStudyNote AnchorGroup(IllustrationGroupInStudyNote group, int characterIndex,
			AnchorProps? anchorProps, OperationOptions options)
		{
			IllustrationGroupInStudyNote AnchorToStart(IllustrationGroup grp)
			{
				return new IllustrationGroupInEF(AnchorGroupToFrameStart(grp, options));
			}
			
			// Anchor to the frame start when text frame and range don't have compatible lengths.
			// External changes can screw things up. So be resilient.
			if (characterIndex == 0)
				return AnchorToStart(group);

			if (characterIndex > this.IDTextFrame.Characters.Count)
				return AnchorToStart(group);

			var character = (Character)this.IDTextFrame.Characters[characterIndex];
			return (new IllustrationGroupInEF(
				this.AnchorGroup(group, character.InsertionPoints.IDFirst(), anchorProps))
			);
		}

		/// <summary>
		/// Inserts an illustration at the end of the final line of the note paragraph with its
		/// corresponding figure legend
		/// </summary>
		IllustrationGroupInEF InsertGroupIntoReferringNote(IllustrationGroupInEF group,
			IllustrationInfo info, IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, OperationOptions options)
		{
			var noteLine = FindLastLineOfIllustrationNote(group.FullLinkID, info);
			if (noteLine == null)
				throw TargetLineNotFoundInNoteException(group.FullLinkID);

			return InsertGroupAfterLine(group, noteLine, adjustCycleStatus, info, options);
		}

		/// <summary>
		/// Inserts an illustration at the end of the final line of the note with its
		/// corresponding figure legend
		/// </summary>
		public IllustrationGroupInEF InsertGroupAfterLine(IllustrationGroupInEF group,
			Line line, IDExtensionsForSBAssets.AdjustCycleStatusType adjustCycleStatus, IllustrationInfo info, OperationOptions options)
		{
			var insertionPoint = line.InsertionPoints.IDFirst();
			this.AnchorGroup(group, insertionPoint, null);

			// The size is reset except during an adjust cycle whose status is not None, so groups
			// marked InsertWithoutAsking or DoNotInsert keep their current size there.
			// ResetPagesFirst always forces a reset.
			if ((options.ResetPagesFirst || !options.InAdjust) ||
			    (options.InAdjust && adjustCycleStatus == IDExtensionsForSBAssets.AdjustCycleStatusType.None))
				group.ResetSize(options);
			// The position is always recomputed from the anchor, whether or not the size was
			// reset.
			group.ResetLocationFromAnchor();
			return group;
		}

		/// <summary>
		/// Remove one of group of Illustrations from the specified requested page
		/// </summary>
		/// 
		/// <param name="group">the specific IllustrationGroup, containing an image and a caption.
		/// This is the only reliable way to find the associated image within a side bar frame,
		/// which also has images from notes in previous frames.</param>
		/// 
		/// <returns>the library asset (the library that the IDLibraryItem is in), or nothing</returns>
		Asset RemoveGroup(IllustrationGroupInEF group)
		{
			Library usedItemsLibrary = ParentSBDocument.UsedItemsLibrary(true);
			Library availableItemsLibrary = ParentSBDocument.AvailableItemsLibrary(true);
			// Both libraries are needed: the group moves out of the used-items library into the
			// available-items library.
			if (usedItemsLibrary == null)
				throw LibraryUtilities.NoUsedItemsLibraryException();
			if (availableItemsLibrary == null)
				throw LibraryUtilities.NoAvailableItemsLibraryException();
			var returnAsset = group.RemoveToLibrary(usedItemsLibrary, availableItemsLibrary);

			// Don't ask again, since the asset is only being removed temporarily
			returnAsset.AdjustCycleStatusSet(IDExtensionsForSBAssets.AdjustCycleStatusType.InsertWithoutAsking);

			return returnAsset;
		}


		Asset InsertIllustrationAssetIfNeeded(Asset asset, OperationOptions options)
		{
			// During note frame threading, an asset marked InsertWithoutAsking is placed at once,
			// and its status is not checked.
			if (options.InNoteFrameThreading && asset.InNoteFrameThreadingStatusGet() == IDExtensionsForSBAssets.InNoteFrameThreadingStatusType.InsertWithoutAsking)
				return SBPage.PlaceLibraryItemOnPage(asset, options).asset;

			switch (asset.StatusGet())
			{
				// Assets already on the page, or replaced by another asset, are returned
				// unchanged.
				case IDExtensionsForSBAssets.AssetStatusTypes.OnPageAlready:
				case IDExtensionsForSBAssets.AssetStatusTypes.ReplacedByOtherAsset:
					break;
				case IDExtensionsForSBAssets.AssetStatusTypes.InsertionNeeded:
					var adjustCycleStatusType = asset.AdjustCycleStatusGet();

					// Outside an adjust cycle, the cycle status is cleared before the user is
					// asked, so the next adjust starts without a stored decision.
					if (!options.InAdjust)
					{
						asset.ResetAdjustCycleStatus();
						return SBPage.PromptUserToPlaceLibraryItemOnPage(asset, options).asset;
					}
					else
					{
						// Within an adjust cycle, the stored decision applies: None asks,
						// InsertWithoutAsking places silently, and DoNotInsert leaves the asset
						// out.
						switch (adjustCycleStatusType)
						{
							case IDExtensionsForSBAssets.AdjustCycleStatusType.None:
								return SBPage.PromptUserToPlaceLibraryItemOnPage(asset, options).asset;
							case IDExtensionsForSBAssets.AdjustCycleStatusType.InsertWithoutAsking:
								return SBPage.PlaceLibraryItemOnPage(asset, options).asset;
							case IDExtensionsForSBAssets.AdjustCycleStatusType.DoNotInsert:
								break;
						}
					}

					break;
			}

			// The input asset is returned whenever nothing was placed.
			return asset;
		}


		/// <summary>
		/// Inserts missing illustrations that are not found anywhere in the book, but that are
		/// available as library assets
		/// </summary>
		/// 
		/// <param name="figFields">figures that have been placed here, or that should be placed here</param>
		void InsertMissingIllustrationsIfNeeded(IllustrationCollection figFields, OperationOptions options)
		{
			// If there are no FigFields, return early
			if (!figFields.Any())
				return;

			// First update the available indesign library.
			ParentSBDocument.UpdateLibraries(options.InAdjust ? UserActionType.Adjust : UserActionType.PlaceNotes);

			// Then see if the file is there.
			var availableItemsLibrary = ParentSBDocument.AvailableItemsLibrary(false);
			// When there is no available-items library, nothing is inserted and no error is
			// raised.
			if (availableItemsLibrary == null)
				return;

			var dict = FindMissingIllustrations(figFields);
			var assets = availableItemsLibrary.Assets.IDToDict();
			foreach (var fullLinkID in dict.Keys)
			{
				// IDs with no asset in the library are skipped.
				assets.TryGetValue(fullLinkID, out var asset);
				if (asset == null) continue; 
				InsertIllustrationAssetIfNeeded(asset, options);
			}
		}

		#endregion

		#region Methods to determine whether any Illustration issues exist

		/// <returns>the index of the text box insertionpoint where the illustration should be
		/// anchored, or 0 if the group has no parent</returns>
		int FindAnchorCharacterIndex(IllustrationGroupInEF group)
		{
			// For the group's own text, this gives the frame-relative index of the character
			// before the parent. For example, parent 120 in a frame whose first character is 100
			// gives 19. A group without a parent uses the frame's last character.
			int parentCharIndex = FindParentCharacterIndex();
			var firstCharsOnThisFrame =
				this.IDTextFrame.Characters
					.IDToEnumerable()
					.ToArray()
					.SubArray(0, parentCharIndex);
			// When only anchor characters, or none at all, come before the parent, 0 is returned,
			// and AnchorGroup turns 0 into a frame-start anchor.
			if (firstCharsOnThisFrame.All(c => c.IsAnchor()) || firstCharsOnThisFrame.Length == 0)
				return 0;

			int FindParentCharacterIndex()
			{
				if (group.ParentCharacterIndex == null)
					return this.IDTextFrame.Characters.Count - 1;
				return group.ParentCharacterIndex.Value - this.IDTextFrame.Characters.IDFirst().Index - 1;
			}

			// Group is to be anchored after parent character (text insertion point)
			return group.ParentCharacterIndex - this.IDTextFrame.Characters.IDFirst().Index ?? 0;
		}


		/// <summary>
		/// This is the saved anchor of one group, used to restore it when the text has not changed.
		/// </summary>
		protected readonly struct IllustrationGroupAnchorInfo
		{
			public int CharacterIdx { get; }
			public IllustrationGroupInEF Group { get; }
			public AnchorProps AnchorProps { get; }

			public IllustrationGroupAnchorInfo(int characterIdx, IllustrationGroupInEF group, AnchorProps anchorProps)
			{
				this.CharacterIdx = characterIdx;
				this.Group = group;
				this.AnchorProps = anchorProps;
			}
		}

		/// <summary>
		/// This is a snapshot of the frame text hash plus every group's saved anchor, taken by
		/// ReleaseAnchors.
		/// </summary>
		protected readonly struct IllustrationGroupAnchorsInfo
		{
			public int TextHashCode { get; }
			public IllustrationGroupAnchorInfo[] GroupAnchorInfos { get; }

			public IllustrationGroupAnchorsInfo(int textHashCode, IllustrationGroupAnchorInfo[] groupAnchorInfos)
			{
				this.TextHashCode = textHashCode;
				this.GroupAnchorInfos = groupAnchorInfos;
			}
		}


		protected IllustrationGroupAnchorsInfo ReleaseAnchors(OperationOptions options)
		{
			var figFieldDict = this.FindFigFields();
			var groups = this.FindIllustrationGroupInEFs();

			if (figFieldDict.Any()) ParentSBDocument.UpdateLibraries(options.InAdjust ? UserActionType.Adjust : UserActionType.PlaceNotes);

			// This is a hash of the text as it was before the action. ReplaceAnchors compares it:
			// the same hash restores the saved character indices, and a different hash re-anchors
			// each group after its referring note.
			var hashCode = this.IDTextFrame.IDContents().GetHashCode();
			// Indices and anchor properties are all captured before any anchor is released, so
			// each one reflects the text as it was.
			var groupAnchorInfos =
				groups.Select(group =>
					new IllustrationGroupAnchorInfo(FindAnchorCharacterIndex(group), group, group.AnchorProps))
				.ToArray();

			foreach (var group in groups)
			{
				group.ReleaseAnchor();
			}

			return new IllustrationGroupAnchorsInfo(hashCode, groupAnchorInfos);
		}

		protected void ReplaceAnchors(IllustrationGroupAnchorsInfo groupAnchorsInfo, OperationOptions options)
		{
			// This is worked out once, before any group is re-anchored, so later re-anchoring in
			// this loop cannot change the decision.
			bool moveAssetsToNewPositions = this.IDTextFrame.IDContents().GetHashCode() != groupAnchorsInfo.TextHashCode;
			foreach (var info in groupAnchorsInfo.GroupAnchorInfos)
			{
				// Fig fields are read again for every group, so each lookup sees the text left by
				// the previous re-anchoring.
				var figFieldDict = this.FindFigFields();
				var figFields = figFieldDict.FindByFullLinkID(info.Group.FullLinkID);
				if (figFields != null)
				{
					if (moveAssetsToNewPositions)
						this.InsertGroupIntoReferringNote(info.Group, figFields, IDExtensionsForSBAssets.AdjustCycleStatusType.InsertWithoutAsking, options);
					else
						AnchorGroup(info.Group, info.CharacterIdx, info.AnchorProps, options);
				}
				else
				{
					// A group whose fig field no longer appears in the text goes back to the
					// library, marked to be inserted again without asking.
					RemoveGroup(info.Group);
				}
			}

			// After re-anchoring, any fig field that still has no group is filled from the
			// available-items library.
			var finalFigFields = this.FindFigFields();
			InsertMissingIllustrationsIfNeeded(finalFigFields, options);
		}

		protected void DoWithIllustrationAnchorsReleased(Action action, OperationOptions options)
		{
			// The threaded neighbour's anchors are released too, because the action can change the
			// text flowing through both frames. Both are restored after the action, this frame
			// first.
			var groupAnchorsInfo = this.ReleaseAnchors(options);
			var threadedEFNotesFrame = this.FindThreadedEFNotesFrame(options);
			var threadedGroupAnchorsInfo = threadedEFNotesFrame?.ReleaseAnchors(options);

			action();

			this.ReplaceAnchors(groupAnchorsInfo, options);

			if (threadedGroupAnchorsInfo != null)
			{
				threadedEFNotesFrame.ReplaceAnchors(threadedGroupAnchorsInfo.Value, options);
			}
		}

		protected override void PlaceNotes(bool isManualSideBarNote, bool catFound, OperationOptions options)
		{
			void DoPlaceNotesWithAnchorsReleased()
			{
				base.PlaceNotes(false, catFound, options);
			}

			DoWithIllustrationAnchorsReleased(DoPlaceNotesWithAnchorsReleased, options);
		}

		/// <returns>
		/// the point lying on the Y axis of the lowest
		/// illustration in this frame, or <c>null</c> if no illustrations are on the page
		/// </returns>
		public double? CalculateLowestIllustrationBottom()
		{
			var illustrations = this.FindIllustrationGroups();
			if (!illustrations.Any()) return null;
			return illustrations.Select(illustration => illustration.Bounds)
				.Select(bounds => bounds.Bottom)
				.Max();
		}

		/// <returns>
		/// the height of the frame based on the position of its ilustrations removing the last line
		/// of the last paragraph adding it back in when rendering text the wrap complexity. Will be
		/// <c>null</c> if no illustrations are on the page
		/// </returns>
		public double? CalculateSmallestFrameHeightBasedOnIllustrations()
		{
			var bottom = this.CalculateLowestIllustrationBottom();
			// When there are no illustrations, the null from CalculateLowestIllustrationBottom
			// carries through the subtraction.
			return bottom - this.Bounds.Top;
		}

		public bool IllustrationsOverflow()
		{
			var illusBottom = this.CalculateLowestIllustrationBottom();
			// There is no overflow when there are no illustrations. The comparison allows a small
			// tolerance at the frame bottom.
			return illusBottom != null && !illusBottom.Value.IsVeryCloseToOrLessThan(this.Bounds.Bottom);
		}

		/// <returns>
		/// true if any illustration overlap another, taking into account any intended textwrap
		/// offsets that are not taken into account by Indesign's overlap detection (to note, PA's
		/// text wrap offset is a modification of each asset's native Text Wrap Offset)
		/// </returns>
		public bool IllustrationsOverlap()
		{
			var illusGroups = this.FindIllustrationGroups();
			foreach (var groupA in illusGroups)
			{
				foreach (var groupB in illusGroups)
				{
					if (groupA.OverlapsWith(groupB)) return true;
				}
			}
			return false;
		}

		/// <returns>
		/// lists of <see cref="IllustrationGroup"/>s that overlap with each other, each list having
		/// the reference <see cref="IllustrationGroup"/> as its first item.. Does not list sets of
		/// length 1.
		/// </returns>
		public IllustrationGroup[][] FindOverlappingGroups()
		{
			var illustrations = this.FindIllustrationGroups();
			var list = new List<IllustrationGroup[]>();
			foreach (var groupA in illustrations)
			{
				var overlappingWithA = illustrations.Where(groupB => groupB.OverlapsWith(groupA)).ToArray();
				if (overlappingWithA.Length == 0) continue;
				var hold = new[] { groupA }.Concat(overlappingWithA).ToArray();
				list.Add(hold);
			}

			return list.ToArray();
		}

		/// <summary>
		/// Recursively moves overlapping illustrations so that they do not overlap, ensuring that
		/// the first instance of any illustration remains in place, so only subsequent instances
		/// move. The method is recursive because moving one group can cause it to overlap another,
		/// so subsequently a maximum iteration counter is necessary to avoid infinite recursion.
		/// </summary>
		/// <param name="iterationCounter">iterations so far</param>
		public void ResolveOverlappingGroups(int iterationCounter)
		{
			// Recursion stops after four levels (counters 0 to 3). Any overlap still left is kept
			// as it is, and ValidateIllustrationPositions then reports it.
			if (iterationCounter >= 4)
				return;
			
			foreach (var group in FindOverlappingGroups())
			{
				// Neighbouring entries are paired. The earlier group stays put, and the later one
				// is moved below it.
				for (int i = 1; i < group.Length; i++)
				{
					var lowerGroup = group[i];
					var upperGroup = group[i - 1];
					if (lowerGroup.OverlapsWith(upperGroup))
					{
						// Missing text-wrap offsets count as zero. For example, an upper bottom of
						// 200, an upper wrap bottom of 6 and a lower wrap top of 4 move the lower
						// group's top to 210, so the two wrap zones just touch.
						double bottomMigration = upperGroup.BoundingBoxTextWrapOffset?.Bottom ?? 0;
						double topMigration = lowerGroup.BoundingBoxTextWrapOffset?.Top ?? 0;
						double newBottom = upperGroup.Bounds.Bottom + topMigration + bottomMigration;
						var newBounds = lowerGroup.Bounds.TranslateWithTopAt(newBottom);
						// The offset is kept relative to the parent character's insertion point,
						// so the group holds its new place when re-anchored. It is null when there
						// is no such location.
						lowerGroup.AnchorOffset = lowerGroup.ParentCharacterInsertionPointLocation is {} anchor
							? (Vector?)(newBounds.TopLeft - anchor) : null;
						// The move is skipped when the group is already at the target within
						// tolerance.
						if (!lowerGroup.Bounds.TopLeft.IsVeryCloseTo(newBounds.TopLeft))
							lowerGroup.MoveTo(newBounds.TopLeft, true);
						// Moving one group can push it into another, so overlaps are checked again
						// one level deeper.
						if (IllustrationsOverlap())
							this.ResolveOverlappingGroups(iterationCounter + 1);
					}
				}
			}
		}
		

		/// <returns>
		/// true if illustrations neither overlap nor overflow the note's bottom
		/// </returns>
		public (bool success, string message) ValidateIllustrationPositions()
		{
			if (IllustrationsOverflow())
				return (false, "Illustrations overflow");
			if (IllustrationsOverlap())
				return (false, "Illustrations overlap");
			return (true, "Illustrations neither overflow nor overlap.");
		}
	
		public bool ValidatePlaceableAssets(IEnumerable<Asset> assets, bool showStatus, LocalizedString problemList, OperationOptions options)
		{
			// Only assets whose key matches a fig field in this frame are considered.
			var idsAndRefs = 
				assets
					.Where(a => ContainsFigField(a.KeyGet()))
					.Select(a => (id: a.KeyGet(), @ref: a.ReferenceGet()))
					.ToArray();
			var groups = this.FindIllustrationGroupInEFs();
			var illustrationIDs = groups.Select(grp => grp.FullLinkID).ToHashSet();
			var idsToBePlaced = idsAndRefs.Select(idAndRef => idAndRef.id).ToHashSet();
			// What is left is referenced in the text but has no group in the frame. Any such ID
			// marks the frame as in error.
			idsToBePlaced.ExceptWith(illustrationIDs);

			if (idsToBePlaced.Count == 0)
				return true;

			LogPlaceableAssetValidationError(idsAndRefs.Where(idAndRef => idsToBePlaced.Contains(idAndRef.id)), problemList, options);

			this.SetNoteFrameErrorStatus(true);

			return false;
		}

		void LogPlaceableAssetValidationError(IEnumerable<(string id, string @ref)> idsAndRefs, LocalizedString problemList, OperationOptions options)
		{
			// Each entry reads "id (ref)".
			var assetLabels = idsAndRefs.Select(idAndRef => idAndRef.id + " (" + idAndRef.@ref + ")").ToArray();
			var e =
				$"Illustrations in extended note frame \"{SbfName}\" have not been placed:\r\n {string.Join(Environment.NewLine, assetLabels)}";
			var e2 =
				string.Format(Localizer.Str("Illustrations in extended note frame \"{0}\" have not been placed:\r\n {1}"), SbfName,
					string.Join(Environment.NewLine, assetLabels).Trim());
			if (options.LogErrors)
				LogError(e, e2, options);

			if (problemList != null)
			{
				// A blank line separates each appended report.
				problemList.English += Environment.NewLine + e + Environment.NewLine + Environment.NewLine;
				problemList.Localized += Environment.NewLine + e2 + Environment.NewLine + Environment.NewLine;
			}
		}
		#endregion

		#region Properties to help create new illustrations
		/// <summary>
		/// Find the next paragraph on this frame, or null if there isn't one
		/// </summary>
		[DebuggerNonUserCode]
		public Paragraph FindNextParagraph(Paragraph paragraph)
		{
			try
			{
				// A COMException means there is no next item. DebuggerNonUserCode keeps a Just My
				// Code debugger from stopping here.
				return (Paragraph)Paragraphs.NextItem(paragraph);
			}
			catch (COMException)
			{
				return null;
			}
		}

		/// <summary>
		/// Find the next line on this frame, or null if there isn't one
		/// </summary>
		[DebuggerNonUserCode]
		public Line FindNextLine(Line line)
		{
			try
			{
				return (Line)this.IDTextFrame.Lines.NextItem(line);
			}
			catch (COMException)
			{
				return null;
			}
		}

		/// <summary>
		/// Find the first paragraph that contains the text style range whose content is the provided
		/// verse ref, or null if there isn't one
		/// </summary>
		/// <param name="verseRef">string to search for in content</param>
		/// <param name="categorySuffix">null if the spec style to be searched for applies to any
		/// category, or the suffix of the illustration category if a suffix is needed to refine the
		/// search to match the details of the category with where the image belongs according to
		/// the book-spec-specific category rules.</param>
		/// <returns>the first paragraph found that contains the text style range</returns>
		public Paragraph FindParagraphByVerseRef(string verseRef, string categorySuffix = null)
		{
			// The match is exact after trimming.
			var verseRefCharStyleTextsMatchingVerseRef =
				FindVerseRefTSRs()
				.Where(tsr => tsr.IDContents().Trim() == verseRef)
				.ToArray();

			// With no suffix, the first match under any verse-ref style wins.
			if (categorySuffix == null)
				return verseRefCharStyleTextsMatchingVerseRef.FirstOrDefault()?.Paragraphs.IDFirst();

			// With a suffix, the style must be exactly "<SbfName>_fr_<suffix>". FindVerseRefTSRs
			// also returns plain "<SbfName>_fr" ranges, because it matches on the prefix.
			string charStyleName = CalculateCategorySpecificVerseRefCharStyleName(categorySuffix);
			var tsr =
				verseRefCharStyleTextsMatchingVerseRef
					.FirstOrDefault(tsr => tsr.IDAppliedCharacterStyle().Name == charStyleName);
			return tsr?.Paragraphs.IDFirst();
		}

		TextStyleRange[] FindVerseRefTSRs()
		{
			return
					this.FindTextStyleRanges()
						.Where(tsr => tsr.IDAppliedCharacterStyle().Name.StartsWith(CalculateVerseRefCharacterStyleName(), StringComparison.Ordinal))
						.ToArray();
		}

		public string CalculateCategorySpecificVerseRefCharStyleName(string categoryLabel = null)
		{
			if (categoryLabel == null) return CalculateVerseRefCharacterStyleName();
			return CalculateVerseRefCharacterStyleName() + "_" + categoryLabel;
		}
		#endregion

		private InvalidPADataException VerseRefNotFoundInNoteException(string verseRef)
		{
			var message = $"Verse reference {verseRef} is not found in the EF note frame on the active page.";
			var localizedMessage = string.Format(Localizer.Str("Verse reference {0} is not found in the EF note frame on the active page."), verseRef);
			return new InvalidPADataException(message, localizedMessage);
		}

		private InvalidPADataException TargetLineNotFoundInNoteException(string fullLinkID)
		{
			var message = $"The final line of the note referring to illustration {fullLinkID} is not found in the EF note frame on the active page. So the illustration cannot be inserted.";
			var localizedMessage = string.Format(Localizer.Str("The final line of the note referring to illustration {0} is not found in the EF note frame on the active page. So the illustration cannot be inserted."), fullLinkID);
			return new InvalidPADataException(message, localizedMessage);
		}

		private InvalidPADataException ParentPageNullException(IDTextFrame tf)
		{
			// The snippet is capped at 50 characters, and the cap also keeps Substring in range
			// for shorter texts.
			var segmentLength = Math.Min(tf.IDContents().Length, 50);
			var substr = tf.IDContents().Substring(0, segmentLength);
			var message = $"The frame with text starting \"{substr} ...\" is not on a page. If Publishing Assistant did not create this frame, delete it; otherwise, place it on a page.";
			var localizedMessage = string.Format(Localizer.Str("The frame with text starting \"{0} ...\" is not on a page. If Publishing Assistant did not create this frame, delete it; otherwise, place it on a page."), substr);
			return new InvalidPADataException(message, localizedMessage);
		}
	}
}
