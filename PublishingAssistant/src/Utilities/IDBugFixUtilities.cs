using System;
using System.Threading;
using InDesign;
using PublishingAssistant.Extensions;

namespace PublishingAssistant.Utilities
{
	public static partial class IDBugFixUtilities
	{
		public static void FixOverrideMasterPageItemBug(object masterPgItem, object targetItem, InDesign.Page pg)
		{
			// Does nothing for host releases before CS6.
			if(NeedToFixOverrideMasterPageItemsBug())
			{
				// An item with no parent page, or on a page of the other side than the master
				// item, is first moved to pg.
				if (IDO.ParentPage(targetItem) == null || 
					IDO.ParentPage(masterPgItem).Side != IDO.ParentPage(targetItem).Side)
				{
					IDO.MoveToPage(targetItem, pg);
				}

				// Only the top-left corner is compared; a differing width or height alone does not
				// reset the bounds.
				if ((IDO.GeometricBounds(masterPgItem)[1] != IDO.GeometricBounds(targetItem)[1] || 
					IDO.GeometricBounds(masterPgItem)[0] != IDO.GeometricBounds(targetItem)[0]))
				{
					IDO.SetGeometricBounds(targetItem, IDO.GeometricBounds(masterPgItem));
				}
			}
		}

		public static bool NeedToFixCS6MasterPageBug()
		{
			return PAGlobal.IDVersion.IDRelease >= IDReleases.CS6;
		}

		private static bool NeedToFixOverrideMasterPageItemsBug()
		{
			return PAGlobal.IDVersion.IDRelease >= IDReleases.CS6;
		}

		public static void FixCS6CrashIssue(object o)
		{
			// Applies only to CS6 exactly, unlike the other checks here, which cover CS6 and
			// later.
			if (PAGlobal.IDVersion.IDRelease == IDReleases.CS6)
			{
				if (o is TextFrame || o is EndnoteTextFrame)
				{
					var tf = new IDTextFrame(o, false);
					IDUtilities.WaitForFrameToSettle(tf);
				}
				else if (o is Document)
				{
					IDUtilities.WaitForDocToSettle((Document)o);
				}
				else if (o is InDesign.Page)
				{
					IDUtilities.WaitForPageToSettle((InDesign.Page)o);
				}
				else
				{
					// Other types are reported as a trace failure instead of throwing.
					PtxUtils.ErrorUtils.FirstTimeTraceFail("Wrong data type passed to FixCS6CrashIssue");
				}
			}
		}

		public static void FixTextFrameApplyObjectStyleWithOverridesBug(object obj, InDesign.Document iddoc)
		{
			var tf = new IDTextFrame(obj, true);
			if (tf.IsValid)
			{
				var objectStyle = IDO.AppliedObjectStyle(obj);

				//Can overridden object styles change the BaselineOffset or MinimumFirstBaselineOffset with an ObjectOverride?
				//InDesign API suggests that these cannot be overridden, so this bug probably only affects BaselineOffset, but this code handles both.
				//A similar fix must be done for styles that are overridden after applying the style.
				if (tf.TextFramePreferences.FirstBaselineOffset != objectStyle.TextFramePreferences.FirstBaselineOffset)
				{
					tf.TextFramePreferences.FirstBaselineOffset = objectStyle.TextFramePreferences.FirstBaselineOffset;
					tf.TextFramePreferences.MinimumFirstBaselineOffset = objectStyle.TextFramePreferences.MinimumFirstBaselineOffset;
				}


				//Can overridden object styles change the InsetSpacing with an ObjectOverride?
				//If InDesign ever fixes the bug where overriding the applied PA object style prevents changes of all the rest,
				//  then if the decision is made that styles cannot circumvent the InDesign API limitation that says that Inset cannot
				//  be overridden in ObjectOverride, then we should remove these lines relating to this bug.
				bool setInset = false;
				// The document's first object style is skipped.
				if (iddoc.ObjectStyles.IDFirst().Name != objectStyle.Name) //no reason to reapply to the PA base style
				{
					if (objectStyle.EnableTextFrameGeneralOptions)
					{
						// Inset spacing may be one value or an array, so array/array, mixed and
						// scalar/scalar are each compared in their own way.
						if (objectStyle.TextFramePreferences.InsetSpacing is Array && tf.TextFramePreferences.InsetSpacing is Array)
						{
							var ot1 = IDClassUtilities.DoubleArray((object)objectStyle.TextFramePreferences.InsetSpacing);
							var gbtf = IDClassUtilities.DoubleArray((object)tf.TextFramePreferences.InsetSpacing);

							// Arrays of different length always count as different.
							if (ot1.Length != gbtf.Length)
							{
								setInset = true;
							}
							else
							{
                                // The four-side tolerance compare assumes arrays of at least four
                                // entries.
                                setInset = !GeometryUtilities.GbsArePrettyDarnClose(ot1, gbtf);
							}
						}
						else if (objectStyle.TextFramePreferences.InsetSpacing is Array ||
								 tf.TextFramePreferences.InsetSpacing is Array)
						{
							// One side an array and the other not always counts as different.
							setInset = true;
						}
						else
						{
							setInset = !Equals((object)objectStyle.TextFramePreferences.InsetSpacing, (object)tf.TextFramePreferences.InsetSpacing);
						}
					}

					if (setInset)
					{
						tf.TextFramePreferences.InsetSpacing =
							objectStyle.TextFramePreferences.InsetSpacing;
					}
				}
			}
		}

		public static void IDSleep(int clicks)
		{
			Thread.Sleep(clicks);
		}
	}
}
