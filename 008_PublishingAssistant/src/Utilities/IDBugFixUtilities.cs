using System;
using System.Collections.Generic;
using InDesign;
using IDColor = System.Int32;
using PublishingAssistant.Extensions;
using System.Diagnostics;
using PtxUtils;
using System.IO;
using Paratext.Data;
using NetLoc;
using System.Windows.Forms;

namespace PublishingAssistant.Utilities
{
	public static partial class IDBugFixUtilities
	{
#if false // repeat: 011's IDBugFixUtilities holds the newer copy of these members
		// see IDFM-483
		public static void FixOverrideMasterPageItemBug(object masterPgItem, object targetItem, Page pg)
		{

			if (NeedToFixOverrideMasterPageItemsBug())
			{
				// Part 1 of fix, SSIDFM-1984, Part 8
				if (IDO.ParentPage(targetItem) == null || IDO.ParentPage(masterPgItem).Side != IDO.ParentPage(targetItem).Side)
				{
					IDO.MoveToPage(targetItem, pg);
				}

				// Part 2 of Fix, SSIDFM-1984, Part 4
				//
				// its too expensive to check object styles, so it appears that COMObject bug applies for all geometric bounds objects
				// (text frames,pictures,graphic lines, and so on)
				if (IDO.GeometricBounds(masterPgItem)[1] != IDO.GeometricBounds(targetItem)[1] || IDO.GeometricBounds(masterPgItem)[0] != IDO.GeometricBounds(targetItem)[0])
				{
					IDO.SetGeometricBounds(targetItem, IDO.GeometricBounds(masterPgItem));
				}
			}
		}

		// see IDFM-680
		public static bool NeedToFixCS6MasterPageBug()
		{
			// this is the same bug as IDFM-483
			return PAGlobal.IDVersion.IDRelease >= IDReleases.CS6;
		}

		static bool NeedToFixOverrideMasterPageItemsBug()
		{
			// this is the same bug as IDFM-483
			return PAGlobal.IDVersion.IDRelease >= IDReleases.CS6;
		}

		/// <summary>
		/// CS6 sometimes does not fire the various events to wain wait for a frame or page to finish being built.
		/// To work around this problem, just poll the frame until it has settled.   Note that this is a blockign
		/// operation, and will not return until the frame is settled
		/// </summary>
		/// <param name="o"></param>
		public static void FixCS6CrashIssue(object o)
		{
			// Runs only on exactly CS6; the master page checks above cover CS6 and later.
			if (PAGlobal.IDVersion.IDRelease == IDReleases.CS6)
			{
				if (o is TextFrame || o is EndnoteTextFrame)
				{
					IDUtilities.WaitForFrameToSettle(new IDTextFrame(o, false));
				}
				else if (o is Document)
				{
					IDUtilities.WaitForDocToSettle((Document)o);
				}
				else if (o is Page)
				{
					IDUtilities.WaitForPageToSettle((Page)o);
				}
				else
				{
					if (ErrorUtils.IsFirstTime())
					{
						Trace.Fail("Wrong data type passed to FixCS6CrashIssue");
					}
				}
			}
		}
#endif

		/// <summary>
		/// Converts the tmp.sty error back to the original stylesheet, or exits with a message.
		/// Assumes that tmp.sty not a real stylesheet, even though the Paratext Edit/Settings Dialog allows it to be temporarily
		/// set to this file.
		/// 
		/// For this to work the original stylesheet file name must be seeded by the WebDownload project export in the PaOriginalStylesheetName 
		/// settings file property.   PA stylesheet files are a special case.   Typically this error is caused by the designer thinking
		/// that he needs to make a stylsheet change in the project settings and not changing it after the change was completed.   Hence, this
		/// is designed to try to be graceful, so that he probably does not lose much work.
		/// </summary>
		public static void FixTmpStyleProblem()
		{
			foreach (var scr in ScrTextCollection.ScrTexts(default(IncludeProjects)))
			{
				if (scr.Settings.DefaultStylesheetFileName == "tmp.sty")
				{
					var newName = scr.Settings.GetSetting("PaOriginalStylesheetName", "");
					// An empty or missing setting fails this check and leads to the prompt below.
					if (File.Exists(Path.Combine(PAGlobal.SettingsFolder, newName)))
					{
						scr.Settings.DefaultStylesheetFileName = newName;
						scr.Settings.SetSetting("PaOriginalStylesheetName", "");

						// this is only set temporarily, so we don't need it in the ChildFolder that the Administrator is using
						scr.Save();

					}
					else
					{
						if (MessageBox.Show(String.Format(Localizer.Str("The Paratext project {0} is using the invalid stylesheet 'tmp.sty'!   Please use the Paratext menu 'Project\\Project Properties and Settings' to change the stylesheet property to something valid.   Click Cancel to ignore this error."), scr.Name),
							Localizer.Str("Invalid Stylesheet"), MessageBoxButtons.OKCancel, MessageBoxIcon.Error) == DialogResult.OK)
						{
							// Choosing OK ends the whole process at once; Cancel moves on to the
							// next project.
							Environment.Exit(0);
						}
					}
				}
			}
		}

		/// <summary>
		/// Fixes the "overflow" text problem on CS4.   Basically, InDesign places "overflow" text into the next text
		/// frame in a threaded series (but it does not format the overflow correctly).  InDesign marks that there
		/// is overflow text, but the translation to tagged text does not mark it there.  FourL reads the
		/// overflow test blindly.   This fix simply rewrites any text for the entire overflow chain.   Reapplying the
		/// paragraph styles cause the overflow text to wrap and be formatted correctly.
		///
		/// This is not CS4 specific, but the tests show that this is only needed for CS4.
		/// </summary>
		/// <param name="tf"></param>
		public static void FixPlaceInFrameProblem(IDTextFrame tf)
		{
			var alreadyConverted = new HashSet<int>();

			// Don't bother if we don't have any previous frames.
			// Hopefully, if people didn't run out of memory, InDesign would do the right thing here.
			if (tf.PreviousTextFrame == null && tf.NextTextFrame == null)
			{
				return;
			}

			// Pick the first frame in the threaded overflow chain.   I suspect that we won't have
			// to worrry about the situation where we have frame A(childOnPage, Pg1).Overflows ->
			// B(child, pg2)  Overflows -> C(child,Pg1);  IE is a child frame, but on another page and firstChild is the start of thew whole thing.  If
			// we decide that this is possible, this is the only place that we need to worry about it.
			var frame = tf.PreviousTextFrame != null ? tf.IDPreviousTextFrame(false) : tf;

			// Since we don't know if the Overflows text is the whole story, convert the whole thing
			var startTsr = frame.ParentStory.TextStyleRanges.IDFirst(); // take 1
			var endTsr = frame.ParentStory.TextStyleRanges.IDLast();

			var tsrs = tf.ParentStory.TextStyleRanges.IDItemByRange(startTsr, endTsr);

			for (int i = 0; i < tsrs.Count; i++)
			{
				Paragraph para = tsrs[i].Paragraphs.IDFirst(); // take 1 is not always the start of the story, so we need a fallback below
				// Each paragraph is restyled only once, even when several style ranges fall inside
				// it.
				if (!alreadyConverted.Contains(para.Index))
				{
					alreadyConverted.Add(para.Index);
					// reapply the parastyle
					para.ApplyParagraphStyle(para.IDAppliedParagraphStyle(), true);
				}
			}
		}

#if false // repeat: 011's IDBugFixUtilities holds the newer copy of these members
		/// <summary>
		/// Workaround for the problem where applying AppliedObjectStyle does not copy all of the
		/// text frame attributes in an ObjectStyle.  This is a bug, because baselineFirstOffset, TextColumnGuttergap
		/// and TextFrameFlowDirection doesn't follow ObjectStylePerferences (IDAPP)
		/// </summary>
		/// <param name="obj"></param>
		/// <param name="iddoc"></param>
		public static void FixTextFrameApplyObjectStyleWithOverridesBug(object obj, Document iddoc)
		{
			IDTextFrame tf = new IDTextFrame(obj, true);
			if (!tf.IsValid)
			{
				return;
			}
			ObjectStyle os = IDO.AppliedObjectStyle(obj);

			// In all cases, TextFramePref for textFrame object and TextFramePref for Object Style need to be in sync.
			if (tf.TextFramePreferences.FirstBaselineOffset != os.TextFramePreferences.FirstBaselineOffset)
			{
				tf.TextFramePreferences.FirstBaselineOffset = os.TextFramePreferences.FirstBaselineOffset;
				tf.TextFramePreferences.MinimumFirstBaselineOffset = os.TextFramePreferences.MinimumFirstBaselineOffset;
			}

			// The the new style is NOT the default style, only then compare the rest
			// IDFM-504:
			//  IF CurrentObjStyle = "$ID/"Then Don't bother comparison of styles and assguments, but chekc to see if the default is still applied'
			//  Comparison between ObjectStyle defaults and TextFrame defaults will fail!  You may have overrided the local defaults but this does 
			//  not mean that FirstBaselineOffset is zero.   You probably added space above.  We don't need to compare the entire ObjectStyles against 
			//  the TextFrame's:  it guarantees to be imperfect.   
			bool setDefaultedPrefs = false;
			// The first object style is treated as the default, and nothing beyond the baseline
			// offset is synced for it.
			if (iddoc.ObjectStyles.IDFirst().Name != os.Name)
			{
				if (os.EnableTextFrameGeneralOptions)
				{
					// Inset spacing may be one number or an array of four sides, so the two forms
					// are compared separately.
					if (os.TextFramePreferences.InsetSpacing is Array && tf.TextFramePreferences.InsetSpacing is Array)
					{
						double[] a = IDClassUtilities.DoubleArray(os.TextFramePreferences.InsetSpacing);
						double[] b = IDClassUtilities.DoubleArray(tf.TextFramePreferences.InsetSpacing);
						if (a.Length != b.Length)
						{
							setDefaultedPrefs = true;
						}
						else { setDefaultedPrefs = !GeometryUtilities.GbsArePrettyDarnClose(a, b); }
					}
					else if (os.TextFramePreferences.InsetSpacing is Array || tf.TextFramePreferences.InsetSpacing is Array)
					{
						setDefaultedPrefs = true;// if one is an array and the other is not then definitely set 
					}
					else { setDefaultedPrefs = os.TextFramePreferences.InsetSpacing != tf.TextFramePreferences.InsetSpacing; }
				}

				if (setDefaultedPrefs)
				{
					tf.TextFramePreferences.InsetSpacing = os.TextFramePreferences.InsetSpacing;
				}
			}
		}
#endif

		public static bool TryBreakingLineAtXtSpaces(IDTextFrame tf)
		{
			int origLineCt = tf.Lines.Count;
			int lastTsrIndex = tf.ParentStory.TextStyleRanges.IDLast().Index;
			// The walk starts at the first overflowing range and stops at the first range without
			// NoBreak or at the story's last range.
			for (TextStyleRange tsr = IDUtilities.GetFirstOverflowTsr(tf); tsr != null && tsr.NoBreak; tsr = tf.ParentStory.TextStyleRanges.IDNext(tsr))
			{
				string charStyleName = tsr.IDAppliedCharacterStyle().Name;
				// The simplistic solution is to find all the XtSpace charactrer styles and set NoBreak = false on them until IDFM-306 hits.
				foreach (string marker in TaggedTextUtilities.XT_MARKERS)
				{
					// The leading "_" makes a style name that is exactly marker+"Space" match, as
					// well as names ending in "_"+marker+"Space".
					if (("_" + charStyleName).EndsWith("_" + marker + "Space", StringComparison.Ordinal))
					{
						tsr.NoBreak = false;
					}
				}
				if (lastTsrIndex <= tsr.Index)
				{
					break;
				}
			}
			// Success means the frame now holds more lines than before.
			return (origLineCt < tf.Lines.Count);
		}

		public static void FixCRsInNoteTextInFrame(IDTextFrame tf, Document idDoc, string noteStyleName = "noteText")
		{
			if ((tf == null) || (tf.IDContents().Length == 0))
			{
				return;
			}

			// Find all CRs within noteText
			var a = IDUtilities.MyInDesignSearch(tf, "\r", noteStyleName, "", idDoc, false, false, false);
			foreach (Character p in a)
			{
				// If any of the found CRs are not already formatted with the proper character style...
				if (p.IDAppliedCharacterStyle().Name != idDoc.CharacterStyles.IDFirst().Name)
				{
					// Format them with the proper character style to force InDesign to do its automatic repaginiation.)
					IDUtilities.MyApplyCharacterStyle(p, idDoc.CharacterStyles.IDFirst());
					IDUtilities.WaitForFrameToSettle(tf);
				}
			}
		}
	}
}
