/*
 * Wraps one InDesign text frame, either a regular TextFrame or an EndnoteTextFrame, so callers can
 * use a single type without checking which kind they hold. Almost every member casts the stored
 * COM object with GetAsTextFrame and, when that gives null, sends the same call to
 * GetAsEndNoteTextFrame; setters branch the same way. IDContents, IDGeometricBounds,
 * IDStrokeInset, IDStrokeWeight, IDFillColorName, IDOverride, IDNextTextFrame and
 * IDPreviousTextFrame work only for regular frames and throw NotSupportedException for endnote
 * frames, and so do Bounds, SafeGeometricBounds and the StrokeWeight getter, which call them. The
 * backing object is fixed at construction; a wrapper built with the safe flag from an unusable
 * argument holds null, so callers should test IsValid before touching other members.
 */
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Geometry;
using PublishingAssistant.StudyBible;
using PublishingAssistant.Utilities;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;

namespace PublishingAssistant
{
    public class IDTextFrame
    {
        /// <summary>
        /// Typed as object because it holds one of two unrelated COM types, and readonly, so the
        /// kind chosen by the constructor holds for the wrapper's whole life; it is null only when
        /// the safe constructor path gave up.
        /// </summary>
        private readonly object textFrame;

        /// <summary>
        /// Each access casts the backing object again, so a regular frame is cast twice per read
        /// and an endnote frame is cast twice as well, once failing.
        /// </summary>
        public int Id => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Id : GetAsTextFrame().Id;
        public int Index => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Index : GetAsTextFrame().Index;
        /// <summary>
        /// Reads the text of the whole parent story, not just this frame, so a threaded frame with
        /// nothing in its own area still counts as non-empty when other frames in the story hold
        /// text.
        /// </summary>
        public bool IsEmptyOrWhitespace => ParentStory.IDContents().IsNullOrWhiteSpace();
        /// <summary>
        /// Unlike IsEmptyOrWhitespace, a story holding only spaces or line breaks counts as
        /// non-empty here.
        /// </summary>
        public bool IsEmpty => string.IsNullOrEmpty(ParentStory.IDContents()); // ImageCaption.IsEmpty reads it
        public AnchoredObjectSetting AnchoredObjectSettings => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().AnchoredObjectSettings : GetAsTextFrame().AnchoredObjectSettings;
        public int TextFrameIndex => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextFrameIndex : GetAsTextFrame().TextFrameIndex;
        public Lines Lines => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Lines : GetAsTextFrame().Lines;
        public Tables Tables => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Tables : GetAsTextFrame().Tables;
        public Paragraphs Paragraphs => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Paragraphs : GetAsTextFrame().Paragraphs;
        public HiddenTexts HiddenTexts => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().HiddenTexts : GetAsTextFrame().HiddenTexts;
        public TextColumns TextColumns => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextColumns : GetAsTextFrame().TextColumns;

        public Bounds FirstColumnBounds
        {
            get
            {
                var firstTextColumn = TextColumns.IDFirst();
                // The column's bounds are measured against the document that owns this frame,
                // found from the raw backing object.
                var bounds = IDObjectExtensions.GetBounds(firstTextColumn, IDUtilities.MyParentDocument(textFrame), null);
                return bounds;
            }
        }

        /// <summary>
        /// Read through TextFramePreferences, which already dispatches on the frame kind, so this
        /// works for both kinds.
        /// </summary>
        public double ColumnGutter => TextFramePreferences.IDTextColumnGutter();
        public TextStyleRanges TextStyleRanges => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextStyleRanges : GetAsTextFrame().TextStyleRanges;
        public TextWrapPreference TextWrapPreferences => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextWrapPreferences : GetAsTextFrame().TextWrapPreferences;
        public Characters Characters => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Characters : GetAsTextFrame().Characters;
        public Words Words => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Words : GetAsTextFrame().Words;
        public InsertionPoints InsertionPoints => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().InsertionPoints : GetAsTextFrame().InsertionPoints;
        public Texts Texts => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Texts : GetAsTextFrame().Texts;
        public Page ParentPage => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().ParentPage : GetAsTextFrame().ParentPage;
        public object Parent => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Parent : GetAsTextFrame().Parent;
        public bool Overflows => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Overflows : GetAsTextFrame().Overflows;
        public TextFramePreference TextFramePreferences => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextFramePreferences : GetAsTextFrame().TextFramePreferences;
        public Story ParentStory => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().ParentStory : GetAsTextFrame().ParentStory;
        /// <summary>
        /// Type.Missing leaves the optional COM argument unset.
        /// </summary>
        public object FindText => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().FindText(Type.Missing) : GetAsTextFrame().FindText(Type.Missing);
        /// <summary>
        /// Only checks that a backing object was stored; it does not check that the InDesign object
        /// still exists in the document.
        /// </summary>
        public bool IsValid => textFrame != null;
        public string Name { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Name : GetAsTextFrame().Name; set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().Name = value; else GetAsTextFrame().Name = value; } }
        public double AbsoluteRotationAngle { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().AbsoluteRotationAngle : GetAsTextFrame().AbsoluteRotationAngle; set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().AbsoluteRotationAngle = value; else GetAsTextFrame().AbsoluteRotationAngle = value; } }
        public ObjectStyle AppliedObjectStyle { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().AppliedObjectStyle : GetAsTextFrame().AppliedObjectStyle; set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().AppliedObjectStyle = value; else GetAsTextFrame().AppliedObjectStyle = value; } }
        public object Contents { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Contents : GetAsTextFrame().Contents; set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().Contents = value; else GetAsTextFrame().Contents = value; } }
        /// <summary>
        /// Builds a new list on every read, so changes to the returned list do not reach the frame.
        /// </summary>
        public List<Group> IDGroups => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Groups.IDToList() : GetAsTextFrame().Groups.IDToList();
        public double FillTint { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().FillTint : GetAsTextFrame().FillTint; set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().FillTint = value; else GetAsTextFrame().FillTint = value; } }
        public string Label { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Label : GetAsTextFrame().Label; set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().Label = value; else GetAsTextFrame().Label = value; } }
        public Layer ItemLayer => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().ItemLayer : GetAsTextFrame().ItemLayer;
        /// <summary>
        /// The getter returns the raw COM object, not a wrapper; the setter unwraps an IDTextFrame
        /// to its backing object because InDesign cannot accept the wrapper, while any other value
        /// is passed through as given.
        /// </summary>
        public object NextTextFrame { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().NextTextFrame : GetAsTextFrame().NextTextFrame; set { var nextTextFrame = value is IDTextFrame idTextFrame ? idTextFrame.GetBackingTextFrame() : value; if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().NextTextFrame = nextTextFrame; else GetAsTextFrame().NextTextFrame = nextTextFrame; } }
        public bool IsThreaded => this.IsFrameThreaded();
        /// <summary>
        /// Unwraps an IDTextFrame in the same way as NextTextFrame before assigning.
        /// </summary>
        public object PreviousTextFrame { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().PreviousTextFrame : GetAsTextFrame().PreviousTextFrame; set { var nextTextFrame = value is IDTextFrame idTextFrame ? idTextFrame.GetBackingTextFrame() : value; if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().PreviousTextFrame = nextTextFrame; else GetAsTextFrame().PreviousTextFrame = nextTextFrame; } }

        public object FillColor
        {
            get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().FillColor : GetAsTextFrame().FillColor;
            set
            {
                if (GetAsTextFrame() == null)
                    GetAsEndNoteTextFrame().FillColor = value;
                else
                    GetAsTextFrame().FillColor = value;
            }
        }

        /// <summary>
        /// Reading goes through IDGeometricBounds and so throws for endnote frames, while writing
        /// sets GeometricBounds, which dispatches and works for both kinds.
        /// </summary>
        public Bounds Bounds { get => Bounds.FromIDBounds(IDGeometricBounds()); set => GeometricBounds = value.ToArray(); }
        public object GeometricBounds { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().GeometricBounds : GetAsTextFrame().GeometricBounds; set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().GeometricBounds = value; else GetAsTextFrame().GeometricBounds = value; } }

        /// <summary>
        /// Returns null instead of throwing when InDesign reports COM error 30614, the same code
        /// InOverflow reads as the frame being in overflow; any other COM error is rethrown, and
        /// endnote frames still get NotSupportedException, which is not caught here.
        /// </summary>
        public double[] SafeGeometricBounds
        {
            get
            {
                try
                {
                    return IDGeometricBounds();
                }
                catch (COMException e)
                {
                    if (e.ErrorCode == 30614)
                        return null;

                    // A bare throw keeps the original stack trace of the COM error.
                    throw;
                }
            }
        }

        /// <summary>
        /// Marked as non-user code so a debugger using Just My Code does not stop on the COM
        /// exception that this method expects and handles.
        /// </summary>
        [DebuggerNonUserCode]
        public bool InOverflow()
        {
            try
            {
                // Reads the raw GeometricBounds property rather than IDGeometricBounds, so this
                // test works for endnote frames too; the value is discarded because only whether
                // the read throws matters.
                object test = GetAsTextFrame() == null ? GetAsEndNoteTextFrame().GeometricBounds : GetAsTextFrame().GeometricBounds;
                return false;
            }
            catch (COMException e)
            {
                if (e.ErrorCode == 30614)
                    return true;

                throw;
            }
        }

        public bool Visible { get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Visible : GetAsTextFrame().Visible; set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().Visible = value; else GetAsTextFrame().Visible = value; } }
        /// <summary>
        /// The getter throws for endnote frames because IDStrokeWeight does, but the setter
        /// dispatches and works for both kinds.
        /// </summary>
        public double StrokeWeight { get => IDStrokeWeight(); set { if (GetAsTextFrame() == null) GetAsEndNoteTextFrame().StrokeWeight = value; else GetAsTextFrame().StrokeWeight = value; } }

        #region Constructors
        /// <summary>
        /// A null argument raises ArgumentException, not ArgumentNullException.
        /// </summary>
        public IDTextFrame(InDesign.TextFrame tf)
        {
            textFrame = tf ?? throw new ArgumentException("IDTextFrame cannot be initialized with a null value.");
        }

        public IDTextFrame(InDesign.EndnoteTextFrame tf)
        {
            textFrame = tf ?? throw new ArgumentException("IDTextFrame cannot be initialized with a null value.");
        }

        /// <summary>
        /// Accepts a raw frame of either kind or another IDTextFrame; with safe set, a null or
        /// wrongly typed argument leaves the field null instead of throwing, so new
        /// IDTextFrame(null, true).IsValid is false.
        /// </summary>
        public IDTextFrame(object o, bool safe = false)
        {
            if (o == null)
            {
                if (safe) return;
                throw new ArgumentException("IDTextFrame cannot be initialized with a null value.");
            }
            if (o is InDesign.TextFrame || o is InDesign.EndnoteTextFrame)
            {
                textFrame = o;
            }
            else if (o is IDTextFrame t)
            {
                // Shares the other wrapper's backing object; if that wrapper was invalid, this one
                // stores null and is invalid too.
                textFrame = t.GetBackingTextFrame();
            }
            else
            {
                if (safe) return;
                // The rejected object is logged before throwing so its type can be traced.
                PADebug.LogObject(o);
                throw new ArgumentException("IDTextFrame can only be initialized with a TextFrame or an EndnoteTextFrame." +
                    " You passed in a " + o.GetTypeName());
            }
        }

        #endregion

        public object GetBackingTextFrame()
        {
            return textFrame;
        }

        /// <summary>
        /// The as cast never throws; for a valid wrapper exactly one of this and
        /// GetAsEndNoteTextFrame is non-null, and for an invalid one both are null.
        /// </summary>
        public InDesign.TextFrame GetAsTextFrame()
        {
            return textFrame as InDesign.TextFrame;
        }

        public InDesign.EndnoteTextFrame GetAsEndNoteTextFrame()
        {
            return textFrame as InDesign.EndnoteTextFrame;
        }

        public string IDContents()
        {
            if (GetAsTextFrame() == null)
            {
                throw new NotSupportedException("IDContents is not supported for EndnoteTextFrames.");
            }

            return GetAsTextFrame().IDContents();
        }

        /// <summary>
        /// Goes through the object constructor without the safe flag, so a null EndTextFrame raises
        /// ArgumentException.
        /// </summary>
        public IDTextFrame IDEndTextFrame()
        {
            return new IDTextFrame(GetAsTextFrame() == null ? GetAsEndNoteTextFrame().EndTextFrame : GetAsTextFrame().EndTextFrame);
        }

        public double[] IDGeometricBounds()
        {
            if (GetAsTextFrame() == null)
            {
                throw new NotSupportedException("IDGeometricBounds is not supported for EndnoteTextFrames.");
            }

            return GetAsTextFrame().IDGeometricBounds();
        }

        /// <summary>
        /// direction is used as a raw array index with no range check, so a value outside the array
        /// throws IndexOutOfRangeException.
        /// </summary>
        public double IDGeometricBound(int direction)
        {
            return IDGeometricBounds()[direction];
        }

        public double[] IDStrokeInset()
        {
            if (GetAsTextFrame() == null)
            {
                throw new NotSupportedException("IDStrokeInset is not supported for EndnoteTextFrames.");
            }

            return GetAsTextFrame().IDStrokeInset();
        }

        public double IDStrokeWeight()
        {
            if (GetAsTextFrame() == null)
            {
                throw new NotSupportedException("IDStrokeWeight is not supported for EndnoteTextFrames.");
            }

            return GetAsTextFrame().IDStrokeWeight();
        }

        public string IDFillColorName()
        {
            if (GetAsTextFrame() == null)
            {
                throw new NotSupportedException("IDFillColorName is not supported for EndnoteTextFrames.");
            }

            return GetAsTextFrame().IDFillColorName();
        }

        /// <summary>
        /// Only regular frames can be overridden onto the page; the result is wrapped through the
        /// TextFrame constructor, which throws ArgumentException if the override gives back null.
        /// </summary>
        public IDTextFrame IDOverride(InDesign.Page pg)
        {
            if (GetAsTextFrame() == null)
            {
                throw new NotSupportedException("IDOverride is not supported for EndnoteTextFrames.");
            }

            InDesign.TextFrame settingThread = GetAsTextFrame().IDOverride(pg);
            return new IDTextFrame(settingThread);
        }

        /// <summary>
        /// At the end of the thread: null, or with safe set a frame whose IsValid is false.
        /// </summary>
        public IDTextFrame IDNextTextFrame(bool safe = false)
        {
            // The local textFrame hides the field; the ?? throw does the cast and the endnote
            // check in one step.
            InDesign.TextFrame textFrame = GetAsTextFrame() ?? throw new NotSupportedException("IDNextTextFrame is not supported for EndnoteTextFrames.");
            // With safe set, the end of the thread yields an invalid wrapper instead of null, so
            // callers can test IsValid rather than checking for null.
            return textFrame.IDNextTextFrame() ?? (safe ? new IDTextFrame(null, true) : null);
        }

        public IDTextFrame IDPreviousTextFrame(bool safe = false)
        {
            InDesign.TextFrame textFrame = GetAsTextFrame() ?? throw new NotSupportedException("IDPreviousTextFrame is not supported for EndnoteTextFrames.");
            return textFrame.IDPreviousTextFrame() ?? (safe ? new IDTextFrame(null, true) : null);
        }

        /// <summary>
        /// Like IDEndTextFrame, a null StartTextFrame raises ArgumentException from the
        /// constructor.
        /// </summary>
        public IDTextFrame IDStartTextFrame()
        {
            return new IDTextFrame(GetAsTextFrame() == null ? GetAsEndNoteTextFrame().StartTextFrame : GetAsTextFrame().StartTextFrame);
        }

        /// <summary>
        /// Matching is done only on the frame's Label, so changing a label changes whether the
        /// frame counts as a notes frame.
        /// </summary>
        public bool IsEFNotesFrame(SBDocument sbDocument)
        {
            return sbDocument.SBPageDefinition.EFNoteFrameNames.Contains(Label);
        }

        /// <summary>
        /// Marked as non-user code so the debugger does not stop inside when InDesign throws while
        /// placing the file; the second argument is passed as false for both kinds.
        /// </summary>
        [DebuggerNonUserCode]
        public object Place(string fileName)
        {
            return GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Place(fileName, false) : GetAsTextFrame().Place(fileName, false);
        }

        /// <summary>
        /// idReplaceWith makes this frame the whole selection, dropping anything selected before.
        /// </summary>
        public void Select()
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().Select(idSelectionOptions.idReplaceWith);
            }
            else
            {
                GetAsTextFrame().Select(idSelectionOptions.idReplaceWith);
            }
        }

        public void Delete()
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().Delete();
            }
            else
            {
                GetAsTextFrame().Delete();
            }
        }

        public void Fit(idFitOptions fitOptions)
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().Fit(fitOptions);
            }
            else
            {
                GetAsTextFrame().Fit(fitOptions);
            }
        }

        /// <summary>
        /// Type.Missing omits the optional reference object, so the frame is moved relative to its
        /// whole layer stack.
        /// </summary>
        public void SendToBack()
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().SendToBack(Type.Missing);
            }
            else
            {
                GetAsTextFrame().SendToBack(Type.Missing);
            }
        }

        /// <summary>
        /// Type.Missing omits the optional reference object, as in SendToBack.
        /// </summary>
        public void BringToFront()
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().BringToFront(Type.Missing);
            }
            else
            {
                GetAsTextFrame().BringToFront(Type.Missing);
            }
        }

        public void Recompose()
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().Recompose();
            }
            else
            {
                GetAsTextFrame().Recompose();
            }
        }

        public void ApplyObjectStyle(ObjectStyle objectStyle, bool clearOverrides, bool clearOverridesThruRootStyle)
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().ApplyObjectStyle(objectStyle, clearOverrides, clearOverridesThruRootStyle);
            }
            else
            {
                GetAsTextFrame().ApplyObjectStyle(objectStyle, clearOverrides, clearOverridesThruRootStyle);
            }
        }

        /// <summary>
        /// Moves the frame onto the given page; Type.Missing leaves the optional second argument
        /// unset.
        /// </summary>
        public void Move(Page page)
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().Move(page, Type.Missing);
            }
            else
            {
                GetAsTextFrame().Move(page, Type.Missing);
            }
        }

        /// <summary>
        /// The location array is passed straight to InDesign; Type.Missing leaves the optional
        /// second argument unset.
        /// </summary>
        public void Move(double[] location)
        {
            if (GetAsTextFrame() == null)
            {
                GetAsEndNoteTextFrame().Move(location, Type.Missing);
            }
            else
            {
                GetAsTextFrame().Move(location, Type.Missing);
            }
        }

        /// <summary>
        /// COM collections are 1-based, so the loop runs from 1 to Count inclusive; an empty
        /// collection gives an empty list, and any item that is neither kind of frame makes the
        /// constructor throw, so no list is returned.
        /// </summary>
        public static List<IDTextFrame> IDTextFrames(Objects o)
        {
            List<IDTextFrame> textFrames = new List<IDTextFrame>();
            for (int i = 1; i <= o.Count; i++)
            {
                textFrames.Add(new IDTextFrame(o[i]));
            }
            return textFrames;
        }

        public override string ToString()
        {
            if (GetAsTextFrame() == null)
            {
                // Endnote frames call the IDContents extension on the COM object directly, which
                // this class's own IDContents refuses for them.
                return GetAsEndNoteTextFrame().Label + " " + GetAsEndNoteTextFrame().IDContents().TruncateString(50);
            }
            return GetAsTextFrame().Label + " " + GetAsTextFrame().IDContents().TruncateString(50);
        }

        /// <summary>
        /// Only builds the exception; callers must throw it themselves.
        /// </summary>
        public static NotSupportedException InvalidTextFrameException()
        {
            return new NotSupportedException("Publishing Assistant attempted to access a text frame that had not been initialized. Check the logic for how we got here.");
        }
    }
}
